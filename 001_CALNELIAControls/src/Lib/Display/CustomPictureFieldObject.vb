Namespace CALNELIA.Lib.Display
''' <summary>
''' How a record's picture fits its frame.
''' </summary>
Public Enum PictureFieldSizeModes
    Stretch
    Center
    Crop
End Enum

''' <summary>
''' A field that holds a picture for each record.
''' </summary>
Public Class CustomPictureFieldObject
    Inherits ControlBaseWithLabel

    Public Property SizeMode As PictureFieldSizeModes = PictureFieldSizeModes.Stretch

    Public Shared Function CreateObject() As CustomPictureFieldObject
        Return New CustomPictureFieldObject
    End Function
End Class
End Namespace
