' Lets the user edit the prompt label and picture sizing of one CustomPictureFieldObject, which is
' passed to the constructor and kept in a field. The constructor copies the object's values into
' the controls. Edits then live only in the controls until OK copies them back into that same
' object, so Cancel leaves the object unchanged. The radio buttons also drive a preview
' PictureBox.
Namespace CALNELIA.Controls
Friend Class CustomPictureFieldProperties
    ''' <summary>
    ''' The instance being edited, not a copy; after OK, the caller's reference already holds the
    ''' new values.
    ''' </summary>
    Dim mCustomPictureFieldObject As CALNELIA.Lib.Display.CustomPictureFieldObject

    Public Sub New(ByVal CustomPictureFieldObject As CALNELIA.Lib.Display.CustomPictureFieldObject)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        mCustomPictureFieldObject = CustomPictureFieldObject
        ' Must follow InitializeComponent, because it writes to the designer-created controls.
        Me.PopulateFormWithObjectProperties()

    End Sub

    Private Sub PopulateFormWithObjectProperties()
        ' With no label text, the user cannot cancel or close from the title bar; OK, which needs
        ' a non-empty prompt, is the only way out.
        If mCustomPictureFieldObject.LabelText = "" Then
            Me.btnCancel.Enabled = False
            Me.ControlBox = False
        End If

        txtPrompt.Text = mCustomPictureFieldObject.LabelText
        cbkDisplayPrompt.Checked = mCustomPictureFieldObject.LabelVisible

        ' The sample label's Font is the working value; SaveChangesToObject reads it back from the
        ' label rather than from a separate field.
        lblFontPromptSample.Font = mCustomPictureFieldObject.LabelFont
        lblFontPromptSample.Text = mCustomPictureFieldObject.LabelFont.Name

        ' Maps the library size mode to a radio button and preview mode; Crop uses Normal, which
        ' draws the image at its own size from the top-left corner and clips what does not fit.
        Select Case mCustomPictureFieldObject.SizeMode
            Case [Lib].Display.PictureFieldSizeModes.Stretch
                RadioButtonStretch.Checked = True
                SamplePicture.SizeMode = PictureBoxSizeMode.StretchImage
            Case [Lib].Display.PictureFieldSizeModes.Center
                RadioButtonCenter.Checked = True
                SamplePicture.SizeMode = PictureBoxSizeMode.CenterImage
            Case [Lib].Display.PictureFieldSizeModes.Crop
                RadioButtonCrop.Checked = True
                SamplePicture.SizeMode = PictureBoxSizeMode.Normal
            ' An unrecognised mode shows Stretch selected.
            Case Else
                RadioButtonStretch.Checked = True
        End Select

    End Sub

    ''' <summary>
    ''' The only place the object is written, and it is called only from the OK handler.
    ''' </summary>
    Private Sub SaveChangesToObject()
        mCustomPictureFieldObject.LabelText = txtPrompt.Text
        mCustomPictureFieldObject.LabelVisible = cbkDisplayPrompt.Checked
        mCustomPictureFieldObject.LabelFont = lblFontPromptSample.Font

        ' If no radio button is checked, SizeMode keeps its previous value.
        If RadioButtonStretch.Checked = True Then
            mCustomPictureFieldObject.SizeMode = [Lib].Display.PictureFieldSizeModes.Stretch
        ElseIf RadioButtonCenter.Checked = True Then
            mCustomPictureFieldObject.SizeMode = [Lib].Display.PictureFieldSizeModes.Center
        ElseIf RadioButtonCrop.Checked = True Then
            mCustomPictureFieldObject.SizeMode = [Lib].Display.PictureFieldSizeModes.Crop
        End If
    End Sub

    Public ReadOnly Property PictureFieldObject() As CALNELIA.Lib.Display.CustomPictureFieldObject
        Get
            Return mCustomPictureFieldObject
        End Get
    End Property
    
    Private Sub btnPromptFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPromptFont.Click
        Dim MyDialog As New System.Windows.Forms.FontDialog

        ' The dialog opens on the current sample font.
        MyDialog.Font = lblFontPromptSample.Font
        MyDialog.ShowDialog()

        If Not IsNothing(MyDialog.Font) Then
            lblFontPromptSample.Font = MyDialog.Font
            lblFontPromptSample.Text = MyDialog.Font.Name
        End If

    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        SaveChangesToObject()
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub txtPrompt_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPrompt.TextChanged
        ' Clearing the box disables OK, and typing one character enables it again.
        btnOK.Enabled = txtPrompt.TextLength > 0
    End Sub

    ''' <summary>
    ''' Each change fires for both the button being unchecked and the one being checked, so the
    ''' handler reads the buttons' state rather than the sender.
    ''' </summary>
    Private Sub RadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonCrop.CheckedChanged, RadioButtonStretch.CheckedChanged, RadioButtonCenter.CheckedChanged
        If RadioButtonStretch.Checked = True Then
            SamplePicture.SizeMode = PictureBoxSizeMode.StretchImage
        ElseIf RadioButtonCenter.Checked = True Then
            SamplePicture.SizeMode = PictureBoxSizeMode.CenterImage
        ElseIf RadioButtonCrop.Checked = True Then
            SamplePicture.SizeMode = PictureBoxSizeMode.Normal
        Else
            SamplePicture.SizeMode = PictureBoxSizeMode.StretchImage
        End If
    End Sub

End Class
End Namespace
