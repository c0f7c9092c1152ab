Namespace CALNELIA.Lib
''' <summary>
''' What every designer control keeps in its Tag: the element's size, place, visibility and name.
''' ControlCommonHandler writes the four geometry values back by late binding, so they stay public
''' and settable.
''' </summary>
Public MustInherit Class ControlBase

    Public Property WidthSize As Integer
    Public Property HeightSize As Integer
    Public Property LeftLocation As Integer
    Public Property TopLocation As Integer
    Public Property IsVisible As Boolean = True

    ''' <summary>
    ''' The element's name or caption. The dialogs take an empty one as a new element.
    ''' </summary>
    Public Property LabelText As String = ""

    ''' <summary>
    ''' The column a field stands for, or a calculated field's expression over such columns, each
    ''' written in brackets.
    ''' </summary>
    Public Property DataSource As String = ""

    ''' <summary>
    ''' The column type of a field ("VARCHAR", "DECIMAL", "DATETIME"); empty for an element that
    ''' holds no data.
    ''' </summary>
    Public Overridable ReadOnly Property VistaDBDataType() As String
        Get
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' Only a field with a prompt label can be offered to a calculated field.
    ''' </summary>
    Public Overridable ReadOnly Property AllowUseInCalculatedField() As Boolean
        Get
            Return False
        End Get
    End Property

End Class
End Namespace
