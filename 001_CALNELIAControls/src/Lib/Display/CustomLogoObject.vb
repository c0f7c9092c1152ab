Namespace CALNELIA.Lib.Display
''' <summary>
''' A picture shown on every record of the display. No BackgroundImage marks a new logo.
''' </summary>
Public Class CustomLogoObject
    Inherits ControlBase

    Public Property SizeMode As Enums.LogoSizeMode = Enums.LogoSizeMode.Stretch
    Public Property BackgroundImage As Image

    Public Shared Function CreateObject() As CustomLogoObject
        Return New CustomLogoObject
    End Function
End Class
End Namespace
