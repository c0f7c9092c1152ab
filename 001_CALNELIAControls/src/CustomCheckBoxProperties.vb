Namespace CALNELIA.Controls
''' <summary>
''' Edits a check box object in place: its prompt, the prompt's font and whether the box starts
''' ticked. The object is written only on OK, so Cancel leaves it as it was.
''' </summary>
Friend Class CustomCheckBoxProperties

    Private mCustomCheckBoxObject As [Lib].Display.CustomCheckBoxObject

    Public Sub New(ByVal CustomCheckBoxObject As [Lib].Display.CustomCheckBoxObject)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        mCustomCheckBoxObject = CustomCheckBoxObject
        PopulateFormWithObjectProperties()
    End Sub

#Region " Control Event Handlers "
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Validate Fields
        If Trim(Me.txtPrompt.Text) = "" Then
            MessageBox.Show("Please enter a prompt for the check box.", "Unable to Save")
            Me.txtPrompt.Focus()
            Exit Sub
        End If

        ' Save changes back to object
        SaveChangesToObject()

        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub btnSelectFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectFont.Click
        ' The object takes the chosen font only on OK.
        Me.dlgSelectFont.Font = Me.lblFontSample.Font
        If Me.dlgSelectFont.ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub
        Me.lblFontSample.Font = Me.dlgSelectFont.Font
        Me.lblFontSample.Text = Me.dlgSelectFont.Font.Name
    End Sub

    Private Sub txtPrompt_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPrompt.TextChanged
        ' A check box can never be saved without a prompt.
        Me.btnOK.Enabled = (Me.txtPrompt.TextLength > 0)
    End Sub
#End Region

#Region " Form Methods "
    Private Sub PopulateFormWithObjectProperties()
        ' A check box with no prompt yet is new: Cancel and the close box are removed, so the
        ' dialog ends only through OK with a prompt.
        If mCustomCheckBoxObject.Text = "" Then
            Me.btnCancel.Enabled = False
            Me.ControlBox = False
        End If

        Me.txtPrompt.Text = mCustomCheckBoxObject.Text
        Me.chkCheckedDefault.Checked = mCustomCheckBoxObject.CheckedDefault
        Me.lblFontSample.Font = mCustomCheckBoxObject.PromptFont
        Me.lblFontSample.Text = mCustomCheckBoxObject.PromptFont.Name
    End Sub

    Private Sub SaveChangesToObject()
        mCustomCheckBoxObject.Text = Me.txtPrompt.Text
        mCustomCheckBoxObject.CheckedDefault = Me.chkCheckedDefault.Checked
        mCustomCheckBoxObject.PromptFont = Me.lblFontSample.Font
    End Sub
#End Region
End Class
End Namespace
