Namespace CALNELIA.Controls
''' <summary>
''' Edits a button object in place: its text, font and back colour. The object is written only on
''' OK, so Cancel leaves it as it was.
''' </summary>
Friend Class CustomButtonProperties

    Private mCustomButtonObject As [Lib].Display.CustomButtonObject

    Public Sub New(ByVal CustomButtonObject As [Lib].Display.CustomButtonObject)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        mCustomButtonObject = CustomButtonObject
        PopulateFormWithObjectProperties()
    End Sub

#Region " Control Event Handlers "
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Validate Fields
        If Trim(Me.txtText.Text) = "" Then
            MessageBox.Show("Please enter the text for the button.", "Unable to Save")
            Me.txtText.Focus()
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

    Private Sub btnSelectColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectColor.Click
        Me.dlgSelectColor.Color = Me.pnlColorSample.BackColor
        If Me.dlgSelectColor.ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub
        Me.pnlColorSample.BackColor = Me.dlgSelectColor.Color
    End Sub

    Private Sub txtText_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtText.TextChanged
        ' A button can never be saved without text.
        Me.btnOK.Enabled = (Me.txtText.TextLength > 0)
    End Sub
#End Region

#Region " Form Methods "
    Private Sub PopulateFormWithObjectProperties()
        ' A button with no text yet is new: Cancel and the close box are removed, so the dialog
        ' ends only through OK with a text.
        If mCustomButtonObject.Text = "" Then
            Me.btnCancel.Enabled = False
            Me.ControlBox = False
        End If

        Me.txtText.Text = mCustomButtonObject.Text
        Me.lblFontSample.Font = mCustomButtonObject.Font
        Me.lblFontSample.Text = mCustomButtonObject.Font.Name
        Me.pnlColorSample.BackColor = mCustomButtonObject.BackColor
    End Sub

    Private Sub SaveChangesToObject()
        mCustomButtonObject.Text = Me.txtText.Text
        mCustomButtonObject.Font = Me.lblFontSample.Font
        mCustomButtonObject.BackColor = Me.pnlColorSample.BackColor
    End Sub
#End Region
End Class
End Namespace
