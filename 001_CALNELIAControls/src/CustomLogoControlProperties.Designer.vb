Namespace CALNELIA.Controls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CustomLogoControlProperties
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
        Me.RadioButtonStretch = New System.Windows.Forms.RadioButton
        Me.RadioButtonCenter = New System.Windows.Forms.RadioButton
        Me.RadioButtonCrop = New System.Windows.Forms.RadioButton
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.grpSizeMode = New System.Windows.Forms.GroupBox
        Me.btnSelectImage = New System.Windows.Forms.Button
        Me.lblSelectImage = New System.Windows.Forms.Label
        Me.txtImagePath = New System.Windows.Forms.TextBox
        Me.pictPreview = New System.Windows.Forms.PictureBox
        Me.ContextHelp = New System.Windows.Forms.HelpProvider
        Me.grpSizeMode.SuspendLayout()
        CType(Me.pictPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RadioButtonStretch
        '
        Me.RadioButtonStretch.AutoSize = True
        Me.RadioButtonStretch.Checked = True
        Me.RadioButtonStretch.Location = New System.Drawing.Point(48, 22)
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
        Me.RadioButtonCenter.Location = New System.Drawing.Point(48, 45)
        Me.RadioButtonCenter.Name = "RadioButtonCenter"
        Me.RadioButtonCenter.Size = New System.Drawing.Size(213, 17)
        Me.RadioButtonCenter.TabIndex = 1
        Me.RadioButtonCenter.Text = "Show Center of Picture and Crop Edges"
        Me.RadioButtonCenter.UseVisualStyleBackColor = True
        '
        'RadioButtonCrop
        '
        Me.RadioButtonCrop.AutoSize = True
        Me.RadioButtonCrop.Location = New System.Drawing.Point(48, 68)
        Me.RadioButtonCrop.Name = "RadioButtonCrop"
        Me.RadioButtonCrop.Size = New System.Drawing.Size(165, 17)
        Me.RadioButtonCrop.TabIndex = 2
        Me.RadioButtonCrop.Text = "Crop Right and Bottom Edges"
        Me.RadioButtonCrop.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Enabled = False
        Me.btnOK.Location = New System.Drawing.Point(86, 287)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 4
        Me.btnOK.Text = "&OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(167, 287)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'grpSizeMode
        '
        Me.grpSizeMode.Controls.Add(Me.RadioButtonCrop)
        Me.grpSizeMode.Controls.Add(Me.RadioButtonCenter)
        Me.grpSizeMode.Controls.Add(Me.RadioButtonStretch)
        Me.grpSizeMode.Location = New System.Drawing.Point(12, 57)
        Me.grpSizeMode.Name = "grpSizeMode"
        Me.grpSizeMode.Size = New System.Drawing.Size(304, 95)
        Me.grpSizeMode.TabIndex = 3
        Me.grpSizeMode.TabStop = False
        Me.grpSizeMode.Text = "If Logo and Frame are Different Sizes"
        '
        'btnSelectImage
        '
        Me.btnSelectImage.Location = New System.Drawing.Point(259, 26)
        Me.btnSelectImage.Name = "btnSelectImage"
        Me.btnSelectImage.Size = New System.Drawing.Size(25, 25)
        Me.btnSelectImage.TabIndex = 2
        Me.btnSelectImage.Text = "..."
        Me.btnSelectImage.UseVisualStyleBackColor = True
        '
        'lblSelectImage
        '
        Me.lblSelectImage.AutoSize = True
        Me.lblSelectImage.Location = New System.Drawing.Point(45, 9)
        Me.lblSelectImage.Name = "lblSelectImage"
        Me.lblSelectImage.Size = New System.Drawing.Size(69, 13)
        Me.lblSelectImage.TabIndex = 0
        Me.lblSelectImage.Text = "Select Image"
        '
        'txtImagePath
        '
        Me.txtImagePath.Location = New System.Drawing.Point(48, 28)
        Me.txtImagePath.Name = "txtImagePath"
        Me.txtImagePath.ReadOnly = True
        Me.txtImagePath.Size = New System.Drawing.Size(205, 20)
        Me.txtImagePath.TabIndex = 1
        Me.txtImagePath.TabStop = False
        '
        'pictPreview
        '
        Me.pictPreview.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pictPreview.Location = New System.Drawing.Point(104, 160)
        Me.pictPreview.Name = "pictPreview"
        Me.pictPreview.Size = New System.Drawing.Size(121, 121)
        Me.pictPreview.TabIndex = 6
        Me.pictPreview.TabStop = False
        '
        'ContextHelp
        '
        Me.ContextHelp.HelpNamespace = "Documentation\Database_Oasis_Help.chm"
        '
        'CustomLogoControlProperties
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(328, 322)
        Me.Controls.Add(Me.pictPreview)
        Me.Controls.Add(Me.txtImagePath)
        Me.Controls.Add(Me.lblSelectImage)
        Me.Controls.Add(Me.btnSelectImage)
        Me.Controls.Add(Me.grpSizeMode)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.ContextHelp.SetHelpKeyword(Me, "ContextSensitive\Logo_Properties.htm")
        Me.ContextHelp.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Name = "CustomLogoControlProperties"
        Me.ContextHelp.SetShowHelp(Me, True)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Logo Properties"
        Me.grpSizeMode.ResumeLayout(False)
        Me.grpSizeMode.PerformLayout()
        CType(Me.pictPreview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents RadioButtonStretch As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonCenter As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonCrop As System.Windows.Forms.RadioButton
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents grpSizeMode As System.Windows.Forms.GroupBox
    Friend WithEvents btnSelectImage As System.Windows.Forms.Button
    Friend WithEvents lblSelectImage As System.Windows.Forms.Label
    Friend WithEvents txtImagePath As System.Windows.Forms.TextBox
    Friend WithEvents pictPreview As System.Windows.Forms.PictureBox
    Friend WithEvents ContextHelp As System.Windows.Forms.HelpProvider
End Class
End Namespace
