' Lets the user edit the caption text and font of a group box object through a dialog. The
' constructor copies the object's values into the text box and the sample label, which then hold
' the pending edits. Only the OK handler writes them back into the same object instance, so Cancel
' leaves the object unchanged.
Namespace CALNELIA.Controls
Friend Class CustomGroupBoxControlProperties
    Private mCustomGroupObject As CALNELIA.Lib.Display.CustomGroupBoxObject

    Public Sub New(ByVal CustomGroupBoxObject As CALNELIA.Lib.Display.CustomGroupBoxObject)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        mCustomGroupObject = CustomGroupBoxObject
        PopulateFormWithObjectProperties()
    End Sub

    Public ReadOnly Property CustomGroupBoxObject() As CALNELIA.Lib.Display.CustomGroupBoxObject
        Get
            Return mCustomGroupObject
        End Get
    End Property

    ''' <summary>
    ''' Writes the edits into the object before setting OK, so a caller that checks DialogResult
    ''' reads the updated values through CustomGroupBoxObject.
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

    ''' <summary>
    ''' The sample label is where the chosen font is kept until OK; SaveChangesToObject reads it
    ''' from there.
    ''' </summary>
    Private Sub btnSelectFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectFont.Click
        Using lvDialog As New System.Windows.Forms.FontDialog

            If lvDialog.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub
            If Not lvDialog.Font Is lblFontSample.Font Then
                lblFontSample.Font = lvDialog.Font
                lblFontSample.Text = lvDialog.Font.Name
            End If
        End Using
    End Sub

    Private Sub PopulateFormWithObjectProperties()
        txtBoxText.Text = mCustomGroupObject.Text
        lblFontSample.Font = mCustomGroupObject.Font
        lblFontSample.Text = mCustomGroupObject.Font.Name
    End Sub

    Private Sub SaveChangesToObject()
        mCustomGroupObject.Text = txtBoxText.Text
        mCustomGroupObject.Font = lblFontSample.Font
    End Sub
End Class
End Namespace
