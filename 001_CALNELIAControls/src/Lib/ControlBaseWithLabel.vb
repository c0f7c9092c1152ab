Namespace CALNELIA.Lib
''' <summary>
''' A field: the data control plus the prompt label that shows its name. The Label* values are the
''' prompt label's own geometry, font and visibility.
''' </summary>
Public MustInherit Class ControlBaseWithLabel
    Inherits ControlBase

    Public Property LabelWidth As Integer
    Public Property LabelHeight As Integer
    Public Property LabelLeft As Integer
    Public Property LabelTop As Integer
    Public Property LabelFont As Font = Control.DefaultFont
    Public Property LabelVisible As Boolean = True

    ''' <summary>
    ''' A field that has a column type can be used in a calculated field.
    ''' </summary>
    Public Overrides ReadOnly Property AllowUseInCalculatedField() As Boolean
        Get
            Return VistaDBDataType <> ""
        End Get
    End Property

End Class
End Namespace
