' Stand-in for DevExpress.XtraEditors (commercial, not served), written from the calls that
' 001_CALNELIAControls makes: a button shown at the right of an editor.

Namespace DevExpress.XtraEditors.Controls
Public Enum ButtonPredefines
    ''' <summary>An arrow that opens the editor's drop-down.</summary>
    DropDown
    ''' <summary>The button shows its Image.</summary>
    Glyph
End Enum

Public Class EditorButton
    Public Property Kind As ButtonPredefines = ButtonPredefines.DropDown
    Public Property Image As Image
End Class
End Namespace
