Namespace CALNELIA.Controls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CustomCheckBoxProperties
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
        Me.lblPrompt = New System.Windows.Forms.Label
        Me.txtPrompt = New System.Windows.Forms.TextBox
        Me.chkCheckedDefault = New System.Windows.Forms.CheckBox
        Me.lblFont = New System.Windows.Forms.Label
        Me.btnSelectFont = New System.Windows.Forms.Button
        Me.lblFontSample = New System.Windows.Forms.Label
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblPrompt
        '
        Me.lblPrompt.AutoSize = True
        Me.lblPrompt.Location = New System.Drawing.Point(22, 14)
        Me.lblPrompt.Name = "lblPrompt"
        Me.lblPrompt.Size = New System.Drawing.Size(40, 13)
        Me.lblPrompt.TabIndex = 0
        Me.lblPrompt.Text = "Prompt"
        '
        'txtPrompt
        '
        Me.txtPrompt.Location = New System.Drawing.Point(86, 11)
        Me.txtPrompt.Name = "txtPrompt"
        Me.txtPrompt.Size = New System.Drawing.Size(160, 20)
        Me.txtPrompt.TabIndex = 1
        '
        'chkCheckedDefault
        '
        Me.chkCheckedDefault.AutoSize = True
        Me.chkCheckedDefault.Location = New System.Drawing.Point(86, 37)
        Me.chkCheckedDefault.Name = "chkCheckedDefault"
        Me.chkCheckedDefault.Size = New System.Drawing.Size(117, 17)
        Me.chkCheckedDefault.TabIndex = 2
        Me.chkCheckedDefault.Text = "Checked by Default"
        Me.chkCheckedDefault.UseVisualStyleBackColor = True
        '
        'lblFont
        '
        Me.lblFont.AutoSize = True
        Me.lblFont.Location = New System.Drawing.Point(12, 66)
        Me.lblFont.Name = "lblFont"
        Me.lblFont.Size = New System.Drawing.Size(28, 13)
        Me.lblFont.TabIndex = 3
        Me.lblFont.Text = "Font"
        Me.lblFont.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnSelectFont
        '
        Me.btnSelectFont.Location = New System.Drawing.Point(111, 60)
        Me.btnSelectFont.Name = "btnSelectFont"
        Me.btnSelectFont.Size = New System.Drawing.Size(25, 25)
        Me.btnSelectFont.TabIndex = 4
        Me.btnSelectFont.Text = "..."
        Me.btnSelectFont.UseVisualStyleBackColor = True
        '
        'lblFontSample
        '
        Me.lblFontSample.AutoSize = True
        Me.lblFontSample.Location = New System.Drawing.Point(149, 66)
        Me.lblFontSample.Name = "lblFontSample"
        Me.lblFontSample.Size = New System.Drawing.Size(42, 13)
        Me.lblFontSample.TabIndex = 5
        Me.lblFontSample.Text = "Sample"
        Me.lblFontSample.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnOK
        '
        Me.btnOK.Enabled = False
        Me.btnOK.Location = New System.Drawing.Point(90, 95)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 6
        Me.btnOK.Text = "&OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(171, 95)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'CustomCheckBoxProperties
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(258, 130)
        Me.Controls.Add(Me.lblPrompt)
        Me.Controls.Add(Me.txtPrompt)
        Me.Controls.Add(Me.chkCheckedDefault)
        Me.Controls.Add(Me.lblFont)
        Me.Controls.Add(Me.btnSelectFont)
        Me.Controls.Add(Me.lblFontSample)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "CustomCheckBoxProperties"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Check Box Properties"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents dlgSelectFont As System.Windows.Forms.FontDialog
    Friend WithEvents lblPrompt As System.Windows.Forms.Label
    Friend WithEvents txtPrompt As System.Windows.Forms.TextBox
    Friend WithEvents chkCheckedDefault As System.Windows.Forms.CheckBox
    Friend WithEvents lblFont As System.Windows.Forms.Label
    Friend WithEvents btnSelectFont As System.Windows.Forms.Button
    Friend WithEvents lblFontSample As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
End Namespace
