Namespace CALNELIA.Lib.Display
''' <summary>
''' A button on the display. An empty Text marks a new button.
''' </summary>
Public Class CustomButtonObject
    Inherits ControlBase

    Public Property Text As String = ""
    Public Property Font As Font = Control.DefaultFont
    Public Property BackColor As Color = SystemColors.Control

    Public Shared Function CreateObject() As CustomButtonObject
        Return New CustomButtonObject
    End Function
End Class
End Namespace
