Namespace CALNELIA.Lib.Display
''' <summary>
''' A field computed from other fields. DataSource holds the expression and CalculationType the
''' index of the builder that wrote it (CustomCalculatedFieldProperties.CalculationType).
''' </summary>
Public Class CustomCalculatedFieldObject
    Inherits ControlBaseWithLabel

    Public Property TextFieldFont As Font = Control.DefaultFont
    Public Property CalculationType As Integer

    Public Shared Function CreateObject() As CustomCalculatedFieldObject
        Return New CustomCalculatedFieldObject
    End Function
End Class
End Namespace
