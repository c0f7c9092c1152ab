Namespace CALNELIA.Lib.Display
''' <summary>
''' A label of free text on the display.
''' </summary>
Public Class CustomLabelObject
    Inherits ControlBase

    Public Property Font As Font = Control.DefaultFont

    ''' <summary>
    ''' The label's text. It is the LabelText of the base, which a new element is given, under the name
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

    Public Shared Function CreateObject() As CustomLabelObject
        Return New CustomLabelObject
    End Function
End Class
End Namespace
