Imports System.Windows.Forms

Namespace CALNELIA.Controls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DesignerButtonMessage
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DesignerButtonMessage))
        Me.btnClose = New System.Windows.Forms.Button
        Me.chkDontShowMessage = New System.Windows.Forms.CheckBox
        Me.lblGeneralInfo = New System.Windows.Forms.Label
        Me.ContextHelp = New System.Windows.Forms.HelpProvider
        Me.SuspendLayout()
        '
        'btnClose
        '
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Location = New System.Drawing.Point(167, 92)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 1
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'chkDontShowMessage
        '
        Me.chkDontShowMessage.AutoSize = True
        Me.chkDontShowMessage.Location = New System.Drawing.Point(15, 69)
        Me.chkDontShowMessage.Name = "chkDontShowMessage"
        Me.chkDontShowMessage.Size = New System.Drawing.Size(175, 17)
        Me.chkDontShowMessage.TabIndex = 2
        Me.chkDontShowMessage.Text = "Don't show this message again."
        Me.chkDontShowMessage.UseVisualStyleBackColor = True
        '
        'lblGeneralInfo
        '
        Me.lblGeneralInfo.Location = New System.Drawing.Point(12, 9)
        Me.lblGeneralInfo.Name = "lblGeneralInfo"
        Me.lblGeneralInfo.Size = New System.Drawing.Size(380, 52)
        Me.lblGeneralInfo.TabIndex = 0
        Me.lblGeneralInfo.Text = resources.GetString("lblGeneralInfo.Text")
        '
        'ContextHelp
        '
        Me.ContextHelp.HelpNamespace = "Documentation\Database_Oasis_Help.chm"
        '
        'DesignerButtonMessage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(408, 123)
        Me.ControlBox = False
        Me.Controls.Add(Me.chkDontShowMessage)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.lblGeneralInfo)
        Me.ContextHelp.SetHelpKeyword(Me, "ContextSensitive\Display_Designer.htm")
        Me.ContextHelp.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Name = "DesignerButtonMessage"
        Me.ContextHelp.SetShowHelp(Me, True)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Designer Button Information"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents chkDontShowMessage As System.Windows.Forms.CheckBox
    Friend WithEvents lblGeneralInfo As System.Windows.Forms.Label
    Friend WithEvents ContextHelp As System.Windows.Forms.HelpProvider
End Class
End Namespace
