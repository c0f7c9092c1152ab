Namespace CALNELIA.Lib.Display
''' <summary>
''' A field that holds a date, picked from a calendar.
''' </summary>
Public Class CustomDateFieldObject
    Inherits ControlBaseWithLabel

    ''' <summary>The picture on the date field's calendar button.</summary>
    Public Shared ReadOnly ButtonImage As Image = My.Resources.Date_Field

    Public Property DateFont As Font = Control.DefaultFont

    Public Overrides ReadOnly Property VistaDBDataType() As String
        Get
            Return "DATETIME"
        End Get
    End Property

    Public Shared Function CreateObject() As CustomDateFieldObject
        Return New CustomDateFieldObject
    End Function
End Class
End Namespace
