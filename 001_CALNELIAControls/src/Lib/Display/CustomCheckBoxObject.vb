Namespace CALNELIA.Lib.Display
''' <summary>
''' A Yes/No box with its prompt. An empty Text marks a new check box.
''' </summary>
Public Class CustomCheckBoxObject
    Inherits ControlBase

    ''' <summary>Whether the box starts ticked.</summary>
    Public Property CheckedDefault As Boolean
    Public Property PromptFont As Font = Control.DefaultFont

    ''' <summary>
    ''' The prompt. It is the LabelText of the base, which a new element is given, under the name the
    ''' dialog edits.
    ''' </summary>
    Public Property Text() As String
        Get
            Return LabelText
        End Get
        Set(ByVal value As String)
            LabelText = value
        End Set
    End Property

    Public Shared Function CreateObject() As CustomCheckBoxObject
        Return New CustomCheckBoxObject
    End Function
End Class
End Namespace
