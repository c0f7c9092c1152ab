Namespace CALNELIA.Controls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CustomCheckBoxControl
    Inherits System.Windows.Forms.CheckBox

    'Control overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the User Control Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the User Control Designer
    'It can be modified using the User Control Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        '
        'CustomCheckBoxControl
        '
        Me.components = New System.ComponentModel.Container
    End Sub

End Class
End Namespace
