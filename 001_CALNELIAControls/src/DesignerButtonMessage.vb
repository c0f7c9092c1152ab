' Dismisses a message dialog and tells its caller through DialogResult whether the checkbox was
' ticked: No if ticked, Yes if not.
Namespace CALNELIA.Controls
Public Class DesignerButtonMessage

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click

        If chkDontShowMessage.Checked = True Then
            Me.DialogResult = Windows.Forms.DialogResult.No
        Else
            Me.DialogResult = Windows.Forms.DialogResult.Yes
        End If

        ' DialogResult is set before closing, so the caller always receives No or Yes.
        Me.Close()

    End Sub
End Class
End Namespace
