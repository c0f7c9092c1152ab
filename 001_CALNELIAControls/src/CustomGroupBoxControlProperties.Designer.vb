Namespace CALNELIA.Controls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CustomGroupBoxControlProperties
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
        Me.grpSetTitle = New System.Windows.Forms.GroupBox
        Me.lblBoxText = New System.Windows.Forms.Label
        Me.lblEmptyOKMessage = New System.Windows.Forms.Label
        Me.lblFontSample = New System.Windows.Forms.Label
        Me.lblFont = New System.Windows.Forms.Label
        Me.btnSelectFont = New System.Windows.Forms.Button
        Me.txtBoxText = New System.Windows.Forms.TextBox
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.ContextHelp = New System.Windows.Forms.HelpProvider
        Me.grpSetTitle.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpSetTitle
        '
        Me.grpSetTitle.Controls.Add(Me.lblBoxText)
        Me.grpSetTitle.Controls.Add(Me.lblEmptyOKMessage)
        Me.grpSetTitle.Controls.Add(Me.lblFontSample)
        Me.grpSetTitle.Controls.Add(Me.lblFont)
        Me.grpSetTitle.Controls.Add(Me.btnSelectFont)
        Me.grpSetTitle.Controls.Add(Me.txtBoxText)
        Me.grpSetTitle.Location = New System.Drawing.Point(13, 12)
        Me.grpSetTitle.Name = "grpSetTitle"
        Me.grpSetTitle.Size = New System.Drawing.Size(292, 111)
        Me.grpSetTitle.TabIndex = 0
        Me.grpSetTitle.TabStop = False
        Me.grpSetTitle.Text = "Box Text"
        '
        'lblBoxText
        '
        Me.lblBoxText.AutoSize = True
        Me.lblBoxText.Location = New System.Drawing.Point(14, 32)
        Me.lblBoxText.Name = "lblBoxText"
        Me.lblBoxText.Size = New System.Drawing.Size(49, 13)
        Me.lblBoxText.TabIndex = 0
        Me.lblBoxText.Text = "Box Text"
        '
        'lblEmptyOKMessage
        '
        Me.lblEmptyOKMessage.AutoSize = True
        Me.lblEmptyOKMessage.Location = New System.Drawing.Point(66, 52)
        Me.lblEmptyOKMessage.Name = "lblEmptyOKMessage"
        Me.lblEmptyOKMessage.Size = New System.Drawing.Size(138, 13)
        Me.lblEmptyOKMessage.TabIndex = 2
        Me.lblEmptyOKMessage.Text = "Leave blank for a plain box."
        '
        'lblFontSample
        '
        Me.lblFontSample.AutoSize = True
        Me.lblFontSample.Location = New System.Drawing.Point(138, 80)
        Me.lblFontSample.Name = "lblFontSample"
        Me.lblFontSample.Size = New System.Drawing.Size(66, 13)
        Me.lblFontSample.TabIndex = 5
        Me.lblFontSample.Text = "Font Sample"
        '
        'lblFont
        '
        Me.lblFont.AutoSize = True
        Me.lblFont.Location = New System.Drawing.Point(66, 80)
        Me.lblFont.Name = "lblFont"
        Me.lblFont.Size = New System.Drawing.Size(28, 13)
        Me.lblFont.TabIndex = 3
        Me.lblFont.Text = "Font"
        '
        'btnSelectFont
        '
        Me.btnSelectFont.Location = New System.Drawing.Point(100, 74)
        Me.btnSelectFont.Name = "btnSelectFont"
        Me.btnSelectFont.Size = New System.Drawing.Size(25, 25)
        Me.btnSelectFont.TabIndex = 4
        Me.btnSelectFont.Text = "..."
        Me.btnSelectFont.UseVisualStyleBackColor = True
        '
        'txtBoxText
        '
        Me.txtBoxText.Location = New System.Drawing.Point(69, 29)
        Me.txtBoxText.Name = "txtBoxText"
        Me.txtBoxText.Size = New System.Drawing.Size(210, 20)
        Me.txtBoxText.TabIndex = 1
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(148, 129)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "&OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(230, 129)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'ContextHelp
        '
        Me.ContextHelp.HelpNamespace = "Documentation\Database_Oasis_Help.chm"
        '
        'CustomGroupBoxControlProperties
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(318, 161)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.grpSetTitle)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.ContextHelp.SetHelpKeyword(Me, "ContextSensitive\Box_Properties.htm")
        Me.ContextHelp.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Name = "CustomGroupBoxControlProperties"
        Me.ContextHelp.SetShowHelp(Me, True)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Box Properties"
        Me.grpSetTitle.ResumeLayout(False)
        Me.grpSetTitle.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpSetTitle As System.Windows.Forms.GroupBox
    Friend WithEvents lblFontSample As System.Windows.Forms.Label
    Friend WithEvents lblFont As System.Windows.Forms.Label
    Friend WithEvents btnSelectFont As System.Windows.Forms.Button
    Friend WithEvents txtBoxText As System.Windows.Forms.TextBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblEmptyOKMessage As System.Windows.Forms.Label
    Friend WithEvents lblBoxText As System.Windows.Forms.Label
    Friend WithEvents ContextHelp As System.Windows.Forms.HelpProvider
End Class
End Namespace
