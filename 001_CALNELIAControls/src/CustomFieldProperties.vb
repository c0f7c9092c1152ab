Namespace CALNELIA.Controls
''' <summary>
''' Edits a field object in place: its name, whether the name shows on the display, and the fonts of the
''' name and of the data. The object is written only on OK, so Cancel leaves it as it was. Each kind of
''' field names its dialog and tells where its data font is kept.
''' </summary>
Friend MustInherit Class CustomFieldProperties

    Private mCustomObject As [Lib].ControlBaseWithLabel

    Protected Sub New(ByVal CustomObject As [Lib].ControlBaseWithLabel, ByVal FormName As String, ByVal Title As String)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.Name = FormName
        Me.Text = Title
        mCustomObject = CustomObject
        PopulateFormWithObjectProperties()
    End Sub

    ''' <summary>
    ''' The font the field shows its data in.
    ''' </summary>
    Protected MustOverride Property DataFont As Font

    Protected ReadOnly Property CustomObject As [Lib].ControlBaseWithLabel
        Get
            Return mCustomObject
        End Get
    End Property

#Region " Control Event Handlers "
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Validate Fields
        If Trim(Me.txtPrompt.Text) = "" Then
            MessageBox.Show("Please enter a name for the field.", "Unable to Save")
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

    Private Sub btnSelectPromptFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectPromptFont.Click
        SelectFont(Me.lblPromptFontSample)
    End Sub

    Private Sub btnSelectDataFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectDataFont.Click
        SelectFont(Me.lblDataFontSample)
    End Sub

    Private Sub txtPrompt_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPrompt.TextChanged
        ' A field can never be saved without a name.
        Me.btnOK.Enabled = (Me.txtPrompt.TextLength > 0)
    End Sub
#End Region

#Region " Form Methods "
    ''' <summary>
    ''' Shows the chosen font on the sample label; the object takes it only on OK.
    ''' </summary>
    Private Sub SelectFont(ByVal Sample As Label)
        Me.dlgSelectFont.Font = Sample.Font
        If Me.dlgSelectFont.ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub
        Sample.Font = Me.dlgSelectFont.Font
        Sample.Text = Me.dlgSelectFont.Font.Name
    End Sub

    Private Sub PopulateFormWithObjectProperties()
        ' A field with no name yet is new: Cancel and the close box are removed, so the dialog
        ' ends only through OK with a name.
        If mCustomObject.LabelText = "" Then
            Me.btnCancel.Enabled = False
            Me.ControlBox = False
        End If

        Me.txtPrompt.Text = mCustomObject.LabelText
        Me.chkDisplayPrompt.Checked = mCustomObject.LabelVisible
        Me.lblPromptFontSample.Font = mCustomObject.LabelFont
        Me.lblPromptFontSample.Text = mCustomObject.LabelFont.Name
        Me.lblDataFontSample.Font = DataFont
        Me.lblDataFontSample.Text = DataFont.Name
    End Sub

    Private Sub SaveChangesToObject()
        mCustomObject.LabelText = Me.txtPrompt.Text
        mCustomObject.LabelVisible = Me.chkDisplayPrompt.Checked
        mCustomObject.LabelFont = Me.lblPromptFontSample.Font
        DataFont = Me.lblDataFontSample.Font
    End Sub
#End Region
End Class
End Namespace
