Namespace CALNELIA.Lib.Enums
''' <summary>
''' How a logo fits its frame. CustomLogoControl assigns it straight to PictureBox.SizeMode, so each
''' value equals the PictureBoxSizeMode that does the same.
''' </summary>
Public Enum LogoSizeMode
    Crop = PictureBoxSizeMode.Normal
    Stretch = PictureBoxSizeMode.StretchImage
    Center = PictureBoxSizeMode.CenterImage
End Enum
End Namespace
