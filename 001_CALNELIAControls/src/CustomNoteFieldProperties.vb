' Edits the display settings of the note-field object passed to the constructor. The constructor
' copies the prompt text, prompt visibility, prompt and data fonts and background color into the
' controls. The font and color buttons change only the sample controls. OK checks that the prompt
' is not blank, copies the controls back into the stored object, sets DialogResult to OK and hides
' the form, so the caller can still read NoteFieldObject. Cancel closes the form without writing
' anything back.
Option Strict On
Namespace CALNELIA.Controls
Friend Class CustomNoteFieldProperties

    Public Sub New(ByVal CustomNoteFieldObject As [Lib].Display.CustomNoteFieldObject)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        mCustomNoteFieldObject = CustomNoteFieldObject
        ' This must run after InitializeComponent, because it writes into controls that
        ' InitializeComponent creates.
        PopulateFormWithObjectProperties()
    End Sub

#Region " SetProperties "
    Private mCustomNoteFieldObject As [Lib].Display.CustomNoteFieldObject
    Public ReadOnly Property NoteFieldObject() As [Lib].Display.CustomNoteFieldObject
        Get
            Return mCustomNoteFieldObject
        End Get
    End Property
#End Region

#Region " Control Event Handlers "
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        ' Validate Fields
        If Trim(Me.txtPrompt.Text) = "" Then
            MessageBox.Show("Please enter a prompt for the field.", "Unable to Save")
            Me.txtPrompt.Focus()
            Exit Sub
        End If

        ' Save changes back to object
        SaveChangesToObject()

        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnSelectPromptFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectPromptFont.Click
        ' Select a font
        Me.dlgSelectFont.Font = Me.lblPromptFontSample.Font
        Me.dlgSelectFont.ShowDialog()

        ' The comparison is made against lblPromptFont's font, not the sample's font, so any font
        ' the dialog holds that is a different instance replaces the sample.
        If Not (Me.dlgSelectFont.Font Is Me.lblPromptFont.Font) Then
            Me.lblPromptFontSample.Font = Me.dlgSelectFont.Font
            Me.lblPromptFontSample.Text = Me.dlgSelectFont.Font.Name
            Exit Sub
        End If
    End Sub

    Private Sub btnSelectDataFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectDataFont.Click
        ' Select a font
        Me.dlgSelectFont.Font = Me.lblDataFontSample.Font
        Me.dlgSelectFont.ShowDialog()

        If Not (Me.dlgSelectFont.Font Is Me.lblDataFont.Font) Then
            Me.lblDataFontSample.Font = Me.dlgSelectFont.Font
            Me.lblDataFontSample.Text = Me.dlgSelectFont.Font.Name
            Exit Sub
        End If
    End Sub

    Private Sub btnSelectColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectColor.Click
        ' Select the fields background color
        Me.dlgSelectColor.Color = Me.pnlColorSample.BackColor
        Me.dlgSelectColor.ShowDialog()

        ' The dialog result isn't checked, so the sample takes whatever color the dialog holds
        ' after it closes.
        Me.pnlColorSample.BackColor = Me.dlgSelectColor.Color
    End Sub

    Private Sub txtPrompt_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPrompt.TextChanged
        ' An empty prompt disables OK as you type. Whitespace-only text is caught later in
        ' btnOK_Click.
        Me.btnOK.Enabled = (Me.txtPrompt.TextLength > 0)
    End Sub
#End Region

#Region " Form Methods "
    Private Sub PopulateFormWithObjectProperties()
        ' An object with no prompt text gets no Cancel button and no control box. This removes
        ' both ways the form offers to dismiss it without saving.
        If Me.mCustomNoteFieldObject.LabelText = "" Then
            Me.btnCancel.Enabled = False
            Me.ControlBox = False
        End If

        Me.txtPrompt.Text = Me.mCustomNoteFieldObject.LabelText
        Me.chkDisplayPrompt.Checked = Me.mCustomNoteFieldObject.LabelVisible
        Me.lblDataFontSample.Font = Me.mCustomNoteFieldObject.TextFieldFont
        Me.lblDataFontSample.Text = Me.mCustomNoteFieldObject.TextFieldFont.Name
        Me.lblPromptFontSample.Font = Me.mCustomNoteFieldObject.LabelFont
        Me.lblPromptFontSample.Text = Me.mCustomNoteFieldObject.LabelFont.Name
        Me.pnlColorSample.BackColor = Me.mCustomNoteFieldObject.TextBackColor
    End Sub
    ''' <summary>
    ''' Only btnOK_Click calls this, after validation. The fonts come from the sample labels,
    ''' because the font buttons store the chosen fonts there.
    ''' </summary>
    Private Sub SaveChangesToObject()
        Me.mCustomNoteFieldObject.LabelText = Me.txtPrompt.Text
        Me.mCustomNoteFieldObject.LabelVisible = Me.chkDisplayPrompt.Checked
        Me.mCustomNoteFieldObject.LabelFont = Me.lblPromptFontSample.Font
        Me.mCustomNoteFieldObject.TextFieldFont = Me.lblDataFontSample.Font
        Me.mCustomNoteFieldObject.TextBackColor = Me.pnlColorSample.BackColor
    End Sub
#End Region
End Class
End Namespace
