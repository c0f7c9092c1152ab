Namespace CALNELIA.Lib.Display
''' <summary>
''' A field that holds a number.
''' </summary>
Public Class CustomNumericFieldObject
    Inherits CustomStringDisplayObject

    ''' <summary>
    ''' Column type for this field: DECIMAL here and VARCHAR for the text field. Both override a
    ''' property declared higher up.
    ''' </summary>
    Public Overrides ReadOnly Property VistaDBDataType() As String
        Get
            Return "DECIMAL"
        End Get
    End Property

    ''' <summary>
    ''' Factory used in place of New.
    ''' </summary>
    Public Shared Function CreateObject() As CustomNumericFieldObject
        Return New CustomNumericFieldObject
    End Function
End Class
End Namespace
