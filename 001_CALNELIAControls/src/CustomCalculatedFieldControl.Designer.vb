Namespace CALNELIA.Controls
<System.ComponentModel.Designer(GetType(System.Windows.Forms.Design.ControlDesigner))> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
 Partial Class CustomCalculatedFieldControl
    Inherits System.Windows.Forms.TextBox

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Required method for Designer support - do not modify
    ''' the contents of this method with the code editor.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'CustomCalculatedFieldControl
        '
        Me.Size = New System.Drawing.Size(280, 20)
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
