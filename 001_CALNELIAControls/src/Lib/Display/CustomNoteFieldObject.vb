Namespace CALNELIA.Lib.Display
''' <summary>
''' A field of several lines of text.
''' </summary>
Public Class CustomNoteFieldObject
    Inherits ControlBaseWithLabel

    Public Property TextFieldFont As Font = Control.DefaultFont
    Public Property TextBackColor As Color = SystemColors.Window

    Public Shared Function CreateObject() As CustomNoteFieldObject
        Return New CustomNoteFieldObject
    End Function
End Class
End Namespace
