' Stand-in for DevExpress.XtraEditors (commercial, not served), written from the calls that
' 001_CALNELIAControls makes: the settings behind an editor's Properties. One class serves the
' text, spin and date editors.

Imports System.ComponentModel
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Mask

Namespace DevExpress.XtraEditors.Repository
Public Class RepositoryItemButtonEdit
    Implements ISupportInitialize

    ''' <summary>Raised by EndInit, so the editor takes the settings made between BeginInit and EndInit.</summary>
    Public Event Changed As EventHandler

    Public ReadOnly Property Buttons As New List(Of EditorButton)
    Public ReadOnly Property Mask As New MaskProperties
    Public Property MaxLength As Integer
    Public Property NullText As String = ""
    Public Property IsFloatValue As Boolean = True
    Public Property MaxValue As Decimal = Decimal.MaxValue

    Public Sub BeginInit() Implements ISupportInitialize.BeginInit
    End Sub

    Public Sub EndInit() Implements ISupportInitialize.EndInit
        RaiseEvent Changed(Me, EventArgs.Empty)
    End Sub
End Class
End Namespace
