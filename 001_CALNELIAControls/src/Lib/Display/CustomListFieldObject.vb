Namespace CALNELIA.Lib.Display
''' <summary>
''' A text field entered from a drop-down list.
''' </summary>
Public Class CustomListFieldObject
    Inherits ControlBaseWithLabel

    Public Property TextFieldFont As Font = Control.DefaultFont

    Public Overrides ReadOnly Property VistaDBDataType() As String
        Get
            Return "VARCHAR"
        End Get
    End Property

    Public Shared Function CreateObject() As CustomListFieldObject
        Return New CustomListFieldObject
    End Function
End Class
End Namespace
