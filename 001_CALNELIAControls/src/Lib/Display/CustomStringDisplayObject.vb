Namespace CALNELIA.Lib.Display
''' <summary>
''' A one-line field shown in a text box: the base of the text and numeric fields.
''' </summary>
Public MustInherit Class CustomStringDisplayObject
    Inherits ControlBaseWithLabel

    Public Property TextFieldFont As Font = Control.DefaultFont
End Class
End Namespace
