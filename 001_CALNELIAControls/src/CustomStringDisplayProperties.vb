Namespace CALNELIA.Controls
''' <summary>
''' The text field's properties dialog: the field dialog, with TextFieldFont as the data font.
''' </summary>
Friend Class CustomStringDisplayProperties
    Inherits CustomFieldProperties

    Public Sub New(ByVal CustomObject As [Lib].Display.CustomStringDisplayObject)
        MyBase.New(CustomObject, "CustomStringDisplayProperties", "Text Field Properties")
    End Sub

    Protected Overrides Property DataFont As Font
        Get
            Return CType(CustomObject, [Lib].Display.CustomStringDisplayObject).TextFieldFont
        End Get
        Set(ByVal value As Font)
            CType(CustomObject, [Lib].Display.CustomStringDisplayObject).TextFieldFont = value
        End Set
    End Property
End Class
End Namespace
