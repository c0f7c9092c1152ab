' Stand-in for DevExpress.XtraEditors (commercial, not served), written from the calls that
' 001_CALNELIAControls makes: a text box whose numeric mask filters the keys typed.

Imports DevExpress.XtraEditors.Mask
Imports DevExpress.XtraEditors.Repository

Namespace DevExpress.XtraEditors
Public Class TextEdit
    Inherits TextBox

    Public ReadOnly Property Properties As New RepositoryItemButtonEdit

    Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
        If Properties.Mask.MaskType = MaskType.Numeric AndAlso Not Char.IsControl(e.KeyChar) Then
            Dim rest As String = Text.Remove(SelectionStart, SelectionLength)
            Select Case e.KeyChar
                Case "0"c To "9"c
                Case "."c
                    e.Handled = rest.Contains(".")
                Case "-"c
                    e.Handled = SelectionStart > 0 OrElse rest.StartsWith("-")
                Case Else
                    e.Handled = True
            End Select
        End If
        MyBase.OnKeyPress(e)
    End Sub
End Class
End Namespace
