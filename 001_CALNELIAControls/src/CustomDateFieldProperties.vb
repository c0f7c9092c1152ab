Namespace CALNELIA.Controls
''' <summary>
''' The date field's properties dialog: the field dialog, with DateFont as the data font.
''' </summary>
Friend Class CustomDateFieldProperties
    Inherits CustomFieldProperties

    Public Sub New(ByVal CustomObject As [Lib].Display.CustomDateFieldObject)
        MyBase.New(CustomObject, "CustomDateFieldProperties", "Date Field Properties")
    End Sub

    Protected Overrides Property DataFont As Font
        Get
            Return CType(CustomObject, [Lib].Display.CustomDateFieldObject).DateFont
        End Get
        Set(ByVal value As Font)
            CType(CustomObject, [Lib].Display.CustomDateFieldObject).DateFont = value
        End Set
    End Property
End Class
End Namespace
