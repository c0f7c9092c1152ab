Namespace CALNELIA.Controls
''' <summary>
''' The list field's properties dialog: the field dialog, with TextFieldFont as the data font.
''' </summary>
Friend Class CustomListFieldProperties
    Inherits CustomFieldProperties

    Public Sub New(ByVal CustomObject As [Lib].Display.CustomListFieldObject)
        MyBase.New(CustomObject, "CustomListFieldProperties", "List Field Properties")
    End Sub

    Protected Overrides Property DataFont As Font
        Get
            Return CType(CustomObject, [Lib].Display.CustomListFieldObject).TextFieldFont
        End Get
        Set(ByVal value As Font)
            CType(CustomObject, [Lib].Display.CustomListFieldObject).TextFieldFont = value
        End Set
    End Property
End Class
End Namespace
