Namespace CALNELIA.Controls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class CustomPictureFieldProperties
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CustomPictureFieldProperties))
        Me.RadioButtonStretch = New System.Windows.Forms.RadioButton()
        Me.RadioButtonCenter = New System.Windows.Forms.RadioButton()
        Me.RadioButtonCrop = New System.Windows.Forms.RadioButton()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.grpSizeMode = New System.Windows.Forms.GroupBox()
        Me.SamplePicture = New System.Windows.Forms.PictureBox()
        Me.ContextHelp = New System.Windows.Forms.HelpProvider()
        Me.btnPromptFont = New System.Windows.Forms.Button()
        Me.cbkDisplayPrompt = New System.Windows.Forms.CheckBox()
        Me.txtPrompt = New System.Windows.Forms.TextBox()
        Me.lblFontPromptSample = New System.Windows.Forms.Label()
        Me.lblFontForPrompt = New System.Windows.Forms.Label()
        Me.lblName = New System.Windows.Forms.Label()
        Me.grpSizeMode.SuspendLayout()
        CType(Me.SamplePicture, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RadioButtonStretch
        '
        Me.RadioButtonStretch.AutoSize = True
        Me.RadioButtonStretch.Checked = True
        Me.RadioButtonStretch.Location = New System.Drawing.Point(46, 22)
        Me.RadioButtonStretch.Name = "RadioButtonStretch"
        Me.RadioButtonStretch.Size = New System.Drawing.Size(152, 17)
        Me.RadioButtonStretch.TabIndex = 0
        Me.RadioButtonStretch.TabStop = True
        Me.RadioButtonStretch.Text = "Stretch/Shrink to Fit Frame"
        Me.RadioButtonStretch.UseVisualStyleBackColor = True
        '
        'RadioButtonCenter
        '
        Me.RadioButtonCenter.AutoSize = True
        Me.RadioButtonCenter.Location = New System.Drawing.Point(46, 45)
        Me.RadioButtonCenter.Name = "RadioButtonCenter"
        Me.RadioButtonCenter.Size = New System.Drawing.Size(213, 17)
        Me.RadioButtonCenter.TabIndex = 1
        Me.RadioButtonCenter.Text = "Show Center of Picture and Crop Edges"
        Me.RadioButtonCenter.UseVisualStyleBackColor = True
        '
        'RadioButtonCrop
        '
        Me.RadioButtonCrop.AutoSize = True
        Me.RadioButtonCrop.Location = New System.Drawing.Point(46, 68)
        Me.RadioButtonCrop.Name = "RadioButtonCrop"
        Me.RadioButtonCrop.Size = New System.Drawing.Size(165, 17)
        Me.RadioButtonCrop.TabIndex = 2
        Me.RadioButtonCrop.Text = "Crop Right and Bottom Edges"
        Me.RadioButtonCrop.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Enabled = False
        Me.btnOK.Location = New System.Drawing.Point(160, 334)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 7
        Me.btnOK.Text = "&OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(241, 334)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 8
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'grpSizeMode
        '
        Me.grpSizeMode.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpSizeMode.Controls.Add(Me.SamplePicture)
        Me.grpSizeMode.Controls.Add(Me.RadioButtonStretch)
        Me.grpSizeMode.Controls.Add(Me.RadioButtonCenter)
        Me.grpSizeMode.Controls.Add(Me.RadioButtonCrop)
        Me.grpSizeMode.Location = New System.Drawing.Point(12, 95)
        Me.grpSizeMode.Name = "grpSizeMode"
        Me.grpSizeMode.Size = New System.Drawing.Size(304, 228)
        Me.grpSizeMode.TabIndex = 6
        Me.grpSizeMode.TabStop = False
        Me.grpSizeMode.Text = "If Picture and Frame are Different Sizes"
        '
        'SamplePicture
        '
        Me.SamplePicture.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SamplePicture.Image = CType(resources.GetObject("SamplePicture.Image"), System.Drawing.Image)
        Me.SamplePicture.Location = New System.Drawing.Point(96, 98)
        Me.SamplePicture.Name = "SamplePicture"
        Me.SamplePicture.Size = New System.Drawing.Size(115, 115)
        Me.SamplePicture.TabIndex = 3
        Me.SamplePicture.TabStop = False
        '
        'ContextHelp
        '
        Me.ContextHelp.HelpNamespace = "Documentation\Database_Oasis_Help.chm"
        '
        'btnPromptFont
        '
        Me.btnPromptFont.Location = New System.Drawing.Point(120, 64)
        Me.btnPromptFont.Name = "btnPromptFont"
        Me.btnPromptFont.Size = New System.Drawing.Size(27, 23)
        Me.btnPromptFont.TabIndex = 4
        Me.btnPromptFont.Text = "..."
        Me.btnPromptFont.UseVisualStyleBackColor = True
        '
        'cbkDisplayPrompt
        '
        Me.cbkDisplayPrompt.AutoSize = True
        Me.cbkDisplayPrompt.Checked = True
        Me.cbkDisplayPrompt.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbkDisplayPrompt.Location = New System.Drawing.Point(114, 38)
        Me.cbkDisplayPrompt.Name = "cbkDisplayPrompt"
        Me.cbkDisplayPrompt.Size = New System.Drawing.Size(136, 17)
        Me.cbkDisplayPrompt.TabIndex = 2
        Me.cbkDisplayPrompt.Text = "Show Name on Display"
        Me.cbkDisplayPrompt.UseVisualStyleBackColor = True
        '
        'txtPrompt
        '
        Me.txtPrompt.Location = New System.Drawing.Point(114, 12)
        Me.txtPrompt.Name = "txtPrompt"
        Me.txtPrompt.Size = New System.Drawing.Size(151, 20)
        Me.txtPrompt.TabIndex = 1
        '
        'lblFontPromptSample
        '
        Me.lblFontPromptSample.AutoSize = True
        Me.lblFontPromptSample.Location = New System.Drawing.Point(156, 69)
        Me.lblFontPromptSample.Name = "lblFontPromptSample"
        Me.lblFontPromptSample.Size = New System.Drawing.Size(42, 13)
        Me.lblFontPromptSample.TabIndex = 5
        Me.lblFontPromptSample.Text = "Sample"
        '
        'lblFontForPrompt
        '
        Me.lblFontForPrompt.AutoSize = True
        Me.lblFontForPrompt.Location = New System.Drawing.Point(35, 69)
        Me.lblFontForPrompt.Name = "lblFontForPrompt"
        Me.lblFontForPrompt.Size = New System.Drawing.Size(74, 13)
        Me.lblFontForPrompt.TabIndex = 3
        Me.lblFontForPrompt.Text = "Font for Name"
        '
        'lblName
        '
        Me.lblName.AutoSize = True
        Me.lblName.Location = New System.Drawing.Point(65, 15)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(35, 13)
        Me.lblName.TabIndex = 9
        Me.lblName.Text = "Name"
        '
        'CustomPictureFieldProperties
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(328, 367)
        Me.Controls.Add(Me.lblName)
        Me.Controls.Add(Me.btnPromptFont)
        Me.Controls.Add(Me.cbkDisplayPrompt)
        Me.Controls.Add(Me.txtPrompt)
        Me.Controls.Add(Me.lblFontForPrompt)
        Me.Controls.Add(Me.grpSizeMode)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.lblFontPromptSample)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.ContextHelp.SetHelpKeyword(Me, "ContextSensitive\Picture_Properties.htm")
        Me.ContextHelp.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Name = "CustomPictureFieldProperties"
        Me.ContextHelp.SetShowHelp(Me, True)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Picture Properties"
        Me.grpSizeMode.ResumeLayout(False)
        Me.grpSizeMode.PerformLayout()
        CType(Me.SamplePicture, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents RadioButtonStretch As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonCenter As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonCrop As System.Windows.Forms.RadioButton
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents grpSizeMode As System.Windows.Forms.GroupBox
    Friend WithEvents ContextHelp As System.Windows.Forms.HelpProvider
    Friend WithEvents btnPromptFont As System.Windows.Forms.Button
    Friend WithEvents cbkDisplayPrompt As System.Windows.Forms.CheckBox
    Friend WithEvents txtPrompt As System.Windows.Forms.TextBox
    Friend WithEvents lblFontPromptSample As System.Windows.Forms.Label
    Friend WithEvents lblFontForPrompt As System.Windows.Forms.Label
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents SamplePicture As System.Windows.Forms.PictureBox

End Class
End Namespace
