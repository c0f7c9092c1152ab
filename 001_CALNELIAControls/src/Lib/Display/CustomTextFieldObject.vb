Namespace CALNELIA.Lib.Display
''' <summary>
''' A text field.
''' </summary>
Public Class CustomTextFieldObject
    Inherits CustomStringDisplayObject

    ''' <summary>
    ''' Column type for this field. The numeric field, built on the same base, reports DECIMAL
    ''' instead.
    ''' </summary>
    Public Overrides ReadOnly Property VistaDBDataType() As String
        Get
            Return "VARCHAR"
        End Get
    End Property

    ''' <summary>
    ''' Factory used in place of New.
    ''' </summary>
    Public Shared Function CreateObject() As CustomTextFieldObject
        Return New CustomTextFieldObject
    End Function
End Class
End Namespace
