Namespace CALNELIA.Controls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CustomButtonProperties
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
        Me.dlgSelectColor = New System.Windows.Forms.ColorDialog
        Me.lblText = New System.Windows.Forms.Label
        Me.txtText = New System.Windows.Forms.TextBox
        Me.lblFont = New System.Windows.Forms.Label
        Me.btnSelectFont = New System.Windows.Forms.Button
        Me.lblFontSample = New System.Windows.Forms.Label
        Me.lblColor = New System.Windows.Forms.Label
        Me.btnSelectColor = New System.Windows.Forms.Button
        Me.pnlColorSample = New System.Windows.Forms.Panel
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblText
        '
        Me.lblText.AutoSize = True
        Me.lblText.Location = New System.Drawing.Point(22, 14)
        Me.lblText.Name = "lblText"
        Me.lblText.Size = New System.Drawing.Size(28, 13)
        Me.lblText.TabIndex = 0
        Me.lblText.Text = "Text"
        '
        'txtText
        '
        Me.txtText.Location = New System.Drawing.Point(86, 11)
        Me.txtText.Name = "txtText"
        Me.txtText.Size = New System.Drawing.Size(160, 20)
        Me.txtText.TabIndex = 1
        '
        'lblFont
        '
        Me.lblFont.AutoSize = True
        Me.lblFont.Location = New System.Drawing.Point(12, 46)
        Me.lblFont.Name = "lblFont"
        Me.lblFont.Size = New System.Drawing.Size(28, 13)
        Me.lblFont.TabIndex = 2
        Me.lblFont.Text = "Font"
        Me.lblFont.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnSelectFont
        '
        Me.btnSelectFont.Location = New System.Drawing.Point(111, 40)
        Me.btnSelectFont.Name = "btnSelectFont"
        Me.btnSelectFont.Size = New System.Drawing.Size(25, 25)
        Me.btnSelectFont.TabIndex = 3
        Me.btnSelectFont.Text = "..."
        Me.btnSelectFont.UseVisualStyleBackColor = True
        '
        'lblFontSample
        '
        Me.lblFontSample.AutoSize = True
        Me.lblFontSample.Location = New System.Drawing.Point(149, 46)
        Me.lblFontSample.Name = "lblFontSample"
        Me.lblFontSample.Size = New System.Drawing.Size(42, 13)
        Me.lblFontSample.TabIndex = 4
        Me.lblFontSample.Text = "Sample"
        Me.lblFontSample.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblColor
        '
        Me.lblColor.AutoSize = True
        Me.lblColor.Location = New System.Drawing.Point(12, 78)
        Me.lblColor.Name = "lblColor"
        Me.lblColor.Size = New System.Drawing.Size(92, 13)
        Me.lblColor.TabIndex = 5
        Me.lblColor.Text = "Background Color"
        Me.lblColor.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnSelectColor
        '
        Me.btnSelectColor.Location = New System.Drawing.Point(111, 72)
        Me.btnSelectColor.Name = "btnSelectColor"
        Me.btnSelectColor.Size = New System.Drawing.Size(25, 25)
        Me.btnSelectColor.TabIndex = 6
        Me.btnSelectColor.Text = "..."
        Me.btnSelectColor.UseVisualStyleBackColor = True
        '
        'pnlColorSample
        '
        Me.pnlColorSample.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlColorSample.Location = New System.Drawing.Point(152, 72)
        Me.pnlColorSample.Name = "pnlColorSample"
        Me.pnlColorSample.Size = New System.Drawing.Size(46, 25)
        Me.pnlColorSample.TabIndex = 7
        '
        'btnOK
        '
        Me.btnOK.Enabled = False
        Me.btnOK.Location = New System.Drawing.Point(90, 107)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 8
        Me.btnOK.Text = "&OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(171, 107)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 9
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'CustomButtonProperties
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(258, 142)
        Me.Controls.Add(Me.lblText)
        Me.Controls.Add(Me.txtText)
        Me.Controls.Add(Me.lblFont)
        Me.Controls.Add(Me.btnSelectFont)
        Me.Controls.Add(Me.lblFontSample)
        Me.Controls.Add(Me.lblColor)
        Me.Controls.Add(Me.btnSelectColor)
        Me.Controls.Add(Me.pnlColorSample)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "CustomButtonProperties"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Button Properties"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents dlgSelectFont As System.Windows.Forms.FontDialog
    Friend WithEvents dlgSelectColor As System.Windows.Forms.ColorDialog
    Friend WithEvents lblText As System.Windows.Forms.Label
    Friend WithEvents txtText As System.Windows.Forms.TextBox
    Friend WithEvents lblFont As System.Windows.Forms.Label
    Friend WithEvents btnSelectFont As System.Windows.Forms.Button
    Friend WithEvents lblFontSample As System.Windows.Forms.Label
    Friend WithEvents lblColor As System.Windows.Forms.Label
    Friend WithEvents btnSelectColor As System.Windows.Forms.Button
    Friend WithEvents pnlColorSample As System.Windows.Forms.Panel
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
End Namespace
