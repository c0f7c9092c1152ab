Namespace CALNELIA.Lib.Display
''' <summary>
''' A box drawn round a group of elements; an empty Text is a plain box.
''' </summary>
Public Class CustomGroupBoxObject
    Inherits ControlBase

    Public Property Font As Font = Control.DefaultFont

    ''' <summary>
    ''' The box's caption. It is the LabelText of the base, which a new element is given, under the name
    ''' the dialog edits.
    ''' </summary>
    Public Property Text() As String
        Get
            Return LabelText
        End Get
        Set(ByVal value As String)
            LabelText = value
        End Set
    End Property

    Public Shared Function CreateObject() As CustomGroupBoxObject
        Return New CustomGroupBoxObject
    End Function
End Class
End Namespace
