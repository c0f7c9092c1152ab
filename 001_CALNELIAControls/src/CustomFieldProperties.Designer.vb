Namespace CALNELIA.Controls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CustomFieldProperties
    Inherits CALNELIA.Interfaces.FormBase

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.dlgSelectFont = New System.Windows.Forms.FontDialog
        Me.lblFieldName = New System.Windows.Forms.Label
        Me.txtPrompt = New System.Windows.Forms.TextBox
        Me.chkDisplayPrompt = New System.Windows.Forms.CheckBox
        Me.lblPromptFont = New System.Windows.Forms.Label
        Me.btnSelectPromptFont = New System.Windows.Forms.Button
        Me.lblPromptFontSample = New System.Windows.Forms.Label
        Me.lblDataFont = New System.Windows.Forms.Label
        Me.btnSelectDataFont = New System.Windows.Forms.Button
        Me.lblDataFontSample = New System.Windows.Forms.Label
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblFieldName
        '
        Me.lblFieldName.AutoSize = True
        Me.lblFieldName.Location = New System.Drawing.Point(22, 14)
        Me.lblFieldName.Name = "lblFieldName"
        Me.lblFieldName.Size = New System.Drawing.Size(35, 13)
        Me.lblFieldName.TabIndex = 0
        Me.lblFieldName.Text = "Name"
        '
        'txtPrompt
        '
        Me.txtPrompt.Location = New System.Drawing.Point(86, 11)
        Me.txtPrompt.Name = "txtPrompt"
        Me.txtPrompt.Size = New System.Drawing.Size(160, 20)
        Me.txtPrompt.TabIndex = 1
        '
        'chkDisplayPrompt
        '
        Me.chkDisplayPrompt.AutoSize = True
        Me.chkDisplayPrompt.Checked = True
        Me.chkDisplayPrompt.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDisplayPrompt.Location = New System.Drawing.Point(86, 37)
        Me.chkDisplayPrompt.Name = "chkDisplayPrompt"
        Me.chkDisplayPrompt.Size = New System.Drawing.Size(136, 17)
        Me.chkDisplayPrompt.TabIndex = 2
        Me.chkDisplayPrompt.Text = "Show Name on Display"
        Me.chkDisplayPrompt.UseVisualStyleBackColor = True
        '
        'lblPromptFont
        '
        Me.lblPromptFont.AutoSize = True
        Me.lblPromptFont.Location = New System.Drawing.Point(12, 66)
        Me.lblPromptFont.Name = "lblPromptFont"
        Me.lblPromptFont.Size = New System.Drawing.Size(74, 13)
        Me.lblPromptFont.TabIndex = 3
        Me.lblPromptFont.Text = "Font for Name"
        Me.lblPromptFont.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnSelectPromptFont
        '
        Me.btnSelectPromptFont.Location = New System.Drawing.Point(111, 60)
        Me.btnSelectPromptFont.Name = "btnSelectPromptFont"
        Me.btnSelectPromptFont.Size = New System.Drawing.Size(25, 25)
        Me.btnSelectPromptFont.TabIndex = 4
        Me.btnSelectPromptFont.Text = "..."
        Me.btnSelectPromptFont.UseVisualStyleBackColor = True
        '
        'lblPromptFontSample
        '
        Me.lblPromptFontSample.AutoSize = True
        Me.lblPromptFontSample.Location = New System.Drawing.Point(149, 66)
        Me.lblPromptFontSample.Name = "lblPromptFontSample"
        Me.lblPromptFontSample.Size = New System.Drawing.Size(42, 13)
        Me.lblPromptFontSample.TabIndex = 5
        Me.lblPromptFontSample.Text = "Sample"
        Me.lblPromptFontSample.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblDataFont
        '
        Me.lblDataFont.AutoSize = True
        Me.lblDataFont.Location = New System.Drawing.Point(12, 98)
        Me.lblDataFont.Name = "lblDataFont"
        Me.lblDataFont.Size = New System.Drawing.Size(69, 13)
        Me.lblDataFont.TabIndex = 6
        Me.lblDataFont.Text = "Font for Data"
        Me.lblDataFont.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnSelectDataFont
        '
        Me.btnSelectDataFont.Location = New System.Drawing.Point(111, 92)
        Me.btnSelectDataFont.Name = "btnSelectDataFont"
        Me.btnSelectDataFont.Size = New System.Drawing.Size(25, 25)
        Me.btnSelectDataFont.TabIndex = 7
        Me.btnSelectDataFont.Text = "..."
        Me.btnSelectDataFont.UseVisualStyleBackColor = True
        '
        'lblDataFontSample
        '
        Me.lblDataFontSample.AutoSize = True
        Me.lblDataFontSample.Location = New System.Drawing.Point(149, 98)
        Me.lblDataFontSample.Name = "lblDataFontSample"
        Me.lblDataFontSample.Size = New System.Drawing.Size(42, 13)
        Me.lblDataFontSample.TabIndex = 8
        Me.lblDataFontSample.Text = "Sample"
        Me.lblDataFontSample.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnOK
        '
        Me.btnOK.Enabled = False
        Me.btnOK.Location = New System.Drawing.Point(90, 127)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 9
        Me.btnOK.Text = "&OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(171, 127)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 10
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'CustomFieldProperties
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(258, 162)
        Me.Controls.Add(Me.lblFieldName)
        Me.Controls.Add(Me.txtPrompt)
        Me.Controls.Add(Me.chkDisplayPrompt)
        Me.Controls.Add(Me.lblPromptFont)
        Me.Controls.Add(Me.btnSelectPromptFont)
        Me.Controls.Add(Me.lblPromptFontSample)
        Me.Controls.Add(Me.lblDataFont)
        Me.Controls.Add(Me.btnSelectDataFont)
        Me.Controls.Add(Me.lblDataFontSample)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents dlgSelectFont As System.Windows.Forms.FontDialog
    Friend WithEvents lblFieldName As System.Windows.Forms.Label
    Friend WithEvents txtPrompt As System.Windows.Forms.TextBox
    Friend WithEvents chkDisplayPrompt As System.Windows.Forms.CheckBox
    Friend WithEvents lblPromptFont As System.Windows.Forms.Label
    Friend WithEvents btnSelectPromptFont As System.Windows.Forms.Button
    Friend WithEvents lblPromptFontSample As System.Windows.Forms.Label
    Friend WithEvents lblDataFont As System.Windows.Forms.Label
    Friend WithEvents btnSelectDataFont As System.Windows.Forms.Button
    Friend WithEvents lblDataFontSample As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
End Namespace
