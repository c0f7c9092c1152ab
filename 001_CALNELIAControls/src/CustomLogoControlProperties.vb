' A modal dialog that edits a logo object in place. The constructor fills the radio buttons and
' preview from the object, the user picks a size mode and an image file, and OK writes both back
' to the same object the caller passed in. The preview picture box holds the working image until
' then, so Cancel leaves the object untouched. When the object starts with no image, the dialog
' removes Cancel and the window's close box, which leaves OK as the only way out.
Imports CALNELIA.Controls

Namespace CALNELIA.Controls
Friend Class CustomLogoControlProperties
    Inherits CALNELIA.Interfaces.FormBase

    Private mCustomLogoObject As CALNELIA.Lib.Display.CustomLogoObject

    Public Sub New(ByVal CustomLogoFieldObject As CALNELIA.Lib.Display.CustomLogoObject)
        InitializeComponent()
        mCustomLogoObject = CustomLogoFieldObject

        PopulateFormWithObjectProperties()
    End Sub
    Public ReadOnly Property LogoFieldObject() As CALNELIA.Lib.Display.CustomLogoObject
        Get
            Return mCustomLogoObject
        End Get
    End Property

    ''' <summary>
    ''' Hide rather than Close keeps the form undisposed. Setting DialogResult ends the modal
    ''' ShowDialog, and the caller reads the result and then disposes the form.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        SaveChangesToObject()
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub SelectImage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSelectImage.Click
        SelectImage()
    End Sub
    ''' <summary>
    ''' The path box is filled only after an image has loaded, so this enables OK once a picture has
    ''' been chosen.
    ''' </summary>
    Private Sub txtImagePath_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtImagePath.TextChanged
        btnOK.Enabled = True
    End Sub
    ''' <summary>
    ''' This shared CheckedChanged handler also fires for the button being unchecked; that gives the
    ''' same result because it tests which button is checked. Crop maps to Normal, which draws the
    ''' image at its own size from the top-left corner and clips the rest.
    ''' </summary>
    Private Sub RadioButton(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonStretch.CheckedChanged, RadioButtonCrop.CheckedChanged, RadioButtonCenter.CheckedChanged
        If RadioButtonCrop.Checked = True Then
            pictPreview.SizeMode = PictureBoxSizeMode.Normal
        ElseIf RadioButtonCenter.Checked = True Then
            pictPreview.SizeMode = PictureBoxSizeMode.CenterImage
        ElseIf RadioButtonStretch.Checked = True Then
            pictPreview.SizeMode = PictureBoxSizeMode.StretchImage
        End If

        ' Assigning Nothing and then the same image makes the picture box lay the image out again
        ' under the new size mode.
        Dim TmpImage As Drawing.Image
        TmpImage = pictPreview.Image
        pictPreview.Image = Nothing
        pictPreview.Image = TmpImage
        pictPreview.Refresh()
        ' A new logo, which has no Cancel, takes OK only once it has an image.
        btnOK.Enabled = btnCancel.Enabled OrElse pictPreview.Image IsNot Nothing
    End Sub
    Private Sub PopulateFormWithObjectProperties()
        ' An unknown size mode falls back to Stretch, the same as the first case.
        Select Case mCustomLogoObject.SizeMode
            Case CALNELIA.Lib.Enums.LogoSizeMode.Stretch
                RadioButtonStretch.Checked = True
            Case CALNELIA.Lib.Enums.LogoSizeMode.Center
                RadioButtonCenter.Checked = True
            Case CALNELIA.Lib.Enums.LogoSizeMode.Crop
                RadioButtonCrop.Checked = True
            Case Else
                RadioButtonStretch.Checked = True
        End Select
        If mCustomLogoObject.BackgroundImage IsNot Nothing Then
            ' A failure while setting the preview is ignored, which leaves the preview empty.
            Try
                pictPreview.Image = mCustomLogoObject.BackgroundImage
            Catch
            End Try
        End If
        If mCustomLogoObject.BackgroundImage Is Nothing Then
            btnCancel.Enabled = False
            Me.ControlBox = False
        End If
    End Sub
    Private Sub SaveChangesToObject()
        ' If no radio button is checked, the object's existing size mode is kept.
        If RadioButtonStretch.Checked = True Then
            mCustomLogoObject.SizeMode = CALNELIA.Lib.Enums.LogoSizeMode.Stretch
        ElseIf RadioButtonCenter.Checked = True Then
            mCustomLogoObject.SizeMode = CALNELIA.Lib.Enums.LogoSizeMode.Center
        ElseIf RadioButtonCrop.Checked = True Then
            mCustomLogoObject.SizeMode = CALNELIA.Lib.Enums.LogoSizeMode.Crop
        End If
        ' The object gets the preview's image instance itself, which is why SelectImage never
        ' disposes the object's own image.
        mCustomLogoObject.BackgroundImage = pictPreview.Image
    End Sub
    Private Sub SelectImage()
        Using OFDialog As New OpenFileDialog
            OFDialog.Filter = "Image Files(*.BMP;*.JPG;*.GIF;*.PNG)|*.BMP;*.JPG;*.GIF;*.PNG"
            ' The dialog's result is not checked; the file name alone decides whether anything is
            ' loaded.
            OFDialog.ShowDialog()
            If OFDialog.FileName > "" Then
                Dim Replaced As Image = pictPreview.Image
                Try
                    ' Read from memory, so that the file is not held open.
                    pictPreview.Image = Image.FromStream(New IO.MemoryStream(IO.File.ReadAllBytes(OFDialog.FileName)))
                Catch ex As Exception
                    ' On a failed read, the preview keeps its previous image and the path box does
                    ' not change.
                    MessageBox.Show("The file could not be read as an image.", "Unable to Open")
                    Exit Sub
                End Try
                ' An image chosen earlier in this dialog is released; the object's own stays.
                If Replaced IsNot Nothing AndAlso Replaced IsNot mCustomLogoObject.BackgroundImage Then Replaced.Dispose()
                txtImagePath.Text = OFDialog.FileName
            End If
        End Using
    End Sub
End Class
End Namespace
