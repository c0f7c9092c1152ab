Namespace CALNELIA.Controls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CustomLabelProperties
    Inherits CALNELIA.Interfaces.FormBase

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents LabelTextDisplay As System.Windows.Forms.TextBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents FontSelectButton As System.Windows.Forms.Button
    Friend WithEvents LabelGroup As System.Windows.Forms.GroupBox
    Friend WithEvents lblFont As System.Windows.Forms.Label
    Friend WithEvents lblFontSample As System.Windows.Forms.Label

    <Global.System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.LabelTextDisplay = New System.Windows.Forms.TextBox
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.FontSelectButton = New System.Windows.Forms.Button
        Me.LabelGroup = New System.Windows.Forms.GroupBox
        Me.lblFontSample = New System.Windows.Forms.Label
        Me.lblFont = New System.Windows.Forms.Label
        Me.dlgSelectFont = New System.Windows.Forms.FontDialog
        Me.ContextHelp = New System.Windows.Forms.HelpProvider
        Me.LabelGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'LabelTextDisplay
        '
        Me.LabelTextDisplay.Location = New System.Drawing.Point(8, 16)
        Me.LabelTextDisplay.Multiline = True
        Me.LabelTextDisplay.Name = "LabelTextDisplay"
        Me.LabelTextDisplay.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.LabelTextDisplay.Size = New System.Drawing.Size(280, 64)
        Me.LabelTextDisplay.TabIndex = 0
        '
        'btnOK
        '
        Me.btnOK.Enabled = False
        Me.btnOK.Location = New System.Drawing.Point(144, 144)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "&OK"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(232, 144)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "&Cancel"
        '
        'FontSelectButton
        '
        Me.FontSelectButton.Location = New System.Drawing.Point(40, 88)
        Me.FontSelectButton.Name = "FontSelectButton"
        Me.FontSelectButton.Size = New System.Drawing.Size(25, 25)
        Me.FontSelectButton.TabIndex = 2
        Me.FontSelectButton.Text = "..."
        '
        'LabelGroup
        '
        Me.LabelGroup.Controls.Add(Me.lblFontSample)
        Me.LabelGroup.Controls.Add(Me.lblFont)
        Me.LabelGroup.Controls.Add(Me.FontSelectButton)
        Me.LabelGroup.Controls.Add(Me.LabelTextDisplay)
        Me.LabelGroup.Location = New System.Drawing.Point(11, 8)
        Me.LabelGroup.Name = "LabelGroup"
        Me.LabelGroup.Size = New System.Drawing.Size(296, 128)
        Me.LabelGroup.TabIndex = 0
        Me.LabelGroup.TabStop = False
        Me.LabelGroup.Text = "Label Text"
        '
        'lblFontSample
        '
        Me.lblFontSample.Location = New System.Drawing.Point(72, 96)
        Me.lblFontSample.Name = "lblFontSample"
        Me.lblFontSample.Size = New System.Drawing.Size(216, 23)
        Me.lblFontSample.TabIndex = 3
        Me.lblFontSample.Text = "Sample"
        '
        'lblFont
        '
        Me.lblFont.Location = New System.Drawing.Point(8, 96)
        Me.lblFont.Name = "lblFont"
        Me.lblFont.Size = New System.Drawing.Size(32, 23)
        Me.lblFont.TabIndex = 1
        Me.lblFont.Text = "Font"
        '
        'ContextHelp
        '
        Me.ContextHelp.HelpNamespace = "Documentation\Database_Oasis_Help.chm"
        '
        'CustomLabelProperties
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(318, 172)
        Me.Controls.Add(Me.LabelGroup)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.ContextHelp.SetHelpKeyword(Me, "ContextSensitive\Label_Properties.htm")
        Me.ContextHelp.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Name = "CustomLabelProperties"
        Me.ContextHelp.SetShowHelp(Me, True)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Label Properties"
        Me.LabelGroup.ResumeLayout(False)
        Me.LabelGroup.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents dlgSelectFont As System.Windows.Forms.FontDialog
    Friend WithEvents ContextHelp As System.Windows.Forms.HelpProvider
End Class
End Namespace
