Namespace CALNELIA.Controls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CustomColorListControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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

    'NOTE: The following procedure is required by the Window Form Designer
    'It can be modified using the Window Form Designer.  Do not modify it
    'using the code editor.
    Friend WithEvents cbxColorSelect As System.Windows.Forms.ComboBox
    Friend WithEvents pnlDisplayColor As System.Windows.Forms.Panel
    <DebuggerStepThrough()> _
   Private Sub InitializeComponent()
        Me.cbxColorSelect = New System.Windows.Forms.ComboBox
        Me.pnlDisplayColor = New System.Windows.Forms.Panel
        Me.SuspendLayout()
        '
        'cbxColorSelect
        '
        Me.cbxColorSelect.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxColorSelect.Items.AddRange(New Object() {"Black", "Dim Gray", "Gray", "Slate Gray", "Dark Gray", "Silver", "Light Gray", "White", "Tan", "Burly Wood", "Wheat", "Peach Puff", "Bisque", "Blanched Almond", "Antique White", "Ivory", "Maroon", "Brown", "Saddle Brown", "Sienna", "Peru", "Chocolate", "Tomato", "Coral", "Indian Red", "Dark Salmon", "Salmon", "Light Salmon", "Crimson", "Red", "Dark Orange", "Orange", "Yellow", "Gold", "Goldenrod", "Dark Goldenrod", "Pale Goldenrod", "Light Goldenrod Yellow", "Old Lace", "Rosy Brown", "Pale Violet Red", "Pink", "Misty Rose", "Lavender Blush", "Indigo", "Purple", "Dark Orchid", "Blue Violet", "Medium Purple", "Medium Orchid", "Medium Violet Red", "Deep Pink", "Magenta", "Hot Pink", "Orchid", "Plum", "Thistle", "Lavender", "Navy", "Dark Slate Blue", "Medium Blue", "Blue", "Royal Blue", "Slate Blue", "Steel Blue", "Cornflower Blue", "Dodger Blue", "Deep Sky Blue", "Light Sky Blue", "Light Steel Blue", "Light Blue", "Teal", "Cadet Blue", "Light Sea Green", "Medium Aquamarine", "Dark Turquoise", "Turquoise", "Cyan", "Aquamarine", "Pale Turquoise", "Light Cyan", "Azure", "Dark Green", "Green", "Dark Olive Green", "Olive", "Dark Khaki", "Olive Drab", "Sea Green", "Medium Sea Green", "Yellow Green", "Lime Green", "Lime", "Spring Green", "Green Yellow", "Dark Sea Green", "Light Green", "Honeydew"})
        Me.cbxColorSelect.Location = New System.Drawing.Point(21, 0)
        Me.cbxColorSelect.Name = "cbxColorSelect"
        Me.cbxColorSelect.Size = New System.Drawing.Size(121, 21)
        Me.cbxColorSelect.TabIndex = 0
        '
        'pnlDisplayColor
        '
        Me.pnlDisplayColor.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlDisplayColor.Location = New System.Drawing.Point(0, 0)
        Me.pnlDisplayColor.Name = "pnlDisplayColor"
        Me.pnlDisplayColor.Size = New System.Drawing.Size(21, 21)
        Me.pnlDisplayColor.TabIndex = 1
        '
        'CustomColorList
        '
        Me.Controls.Add(Me.pnlDisplayColor)
        Me.Controls.Add(Me.cbxColorSelect)
        Me.Name = "CustomColorList"
        Me.Size = New System.Drawing.Size(143, 21)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
