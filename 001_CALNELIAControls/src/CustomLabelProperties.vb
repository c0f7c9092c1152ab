' Edits the text and font of a CustomLabelObject in a modal dialog. The constructor stores the
' object and copies its values into the text box and the font sample label. The sample label holds
' the working font until OK writes the text and font back to the object. Cancel leaves the object
' untouched.
Namespace CALNELIA.Controls
Friend Class CustomLabelProperties
    Inherits CALNELIA.Interfaces.FormBase

    Public Sub New(ByVal CustomLabelObject As [Lib].Display.CustomLabelObject)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        Me.InitializeComponent()

        Me.mCustomLabelObject = CustomLabelObject
        Me.PopulateFormWithObjectProperties()
    End Sub

    Private mCustomLabelObject As [Lib].Display.CustomLabelObject
    Public ReadOnly Property CustomLabelObject() As [Lib].Display.CustomLabelObject
        Get
            Return Me.mCustomLabelObject
        End Get
    End Property

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.SaveChangesToObject()
        Me.DialogResult = Windows.Forms.DialogResult.OK
        ' OK hides the form, while Cancel closes it. In a modal dialog, either one ends ShowDialog
        ' with DialogResult already set.
        Me.Hide()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub FontSelectButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FontSelectButton.Click
        Me.dlgSelectFont.Font = Me.lblFontSample.Font
        Me.dlgSelectFont.ShowDialog()
        ' This is a reference comparison: the sample label takes the dialog's Font only when it is
        ' a different Font object from the one assigned at the line above.
        If Not Me.dlgSelectFont.Font Is Me.lblFontSample.Font Then
            Me.lblFontSample.Font = Me.dlgSelectFont.Font
            Me.lblFontSample.Text = Me.dlgSelectFont.Font.Name
        End If
    End Sub


    Private Sub LabelTextDisplay_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LabelTextDisplay.TextChanged
        ' OK is disabled while the text box is empty, so an empty label text cannot be saved.
        Me.btnOK.Enabled = Me.LabelTextDisplay.TextLength > 0
    End Sub

    Private Sub PopulateFormWithObjectProperties()
        ' When the object has no text yet, both Cancel and the title-bar control box are removed.
        ' The dialog can then be left only through OK, after some text has been entered.
        If Me.mCustomLabelObject.Text = "" Then
            Me.btnCancel.Enabled = False
            Me.ControlBox = False
        End If
        Me.LabelTextDisplay.Text = Me.mCustomLabelObject.Text
        Me.lblFontSample.Font = Me.mCustomLabelObject.Font
        Me.lblFontSample.Text = Me.mCustomLabelObject.Font.Name
    End Sub

    Private Sub SaveChangesToObject()
        Me.mCustomLabelObject.Text = Me.LabelTextDisplay.Text
        ' The saved font is the sample label's font, which FontSelectButton_Click replaces with
        ' the user's choice.
        Me.mCustomLabelObject.Font = Me.lblFontSample.Font
    End Sub
End Class
End Namespace
