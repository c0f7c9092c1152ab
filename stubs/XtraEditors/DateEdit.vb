' Stand-in for DevExpress.XtraEditors (commercial, not served), written from the calls that
' 001_CALNELIAControls makes: a date box whose button drops down a calendar.

Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository

Namespace DevExpress.XtraEditors
Public Class DateEdit
    Inherits UserControl

    ''' <summary>Buttons(0) is the calendar button; its Kind and Image are read when the control is shown.</summary>
    Public ReadOnly Property Properties As New RepositoryItemButtonEdit

    Private ReadOnly mText As New TextBox With {.Dock = DockStyle.Fill}
    Private WithEvents mButton As New Button With {.Dock = DockStyle.Right, .Width = 22}
    Private WithEvents mCalendar As New MonthCalendar With {.MaxSelectionCount = 1}
    Private ReadOnly mDropDown As New ToolStripDropDown

    Public Sub New()
        Properties.Buttons.Add(New EditorButton)
        Controls.Add(mText)
        Controls.Add(mButton)
        mDropDown.Items.Add(New ToolStripControlHost(mCalendar))
        Size = New Size(100, 20)
    End Sub

    Protected Overrides Sub OnCreateControl()
        Dim b As EditorButton = Properties.Buttons(0)
        mButton.Image = If(b.Kind = ButtonPredefines.Glyph, b.Image, Nothing)
        mButton.Text = If(b.Kind = ButtonPredefines.Glyph AndAlso b.Image IsNot Nothing, "", "v")
        MyBase.OnCreateControl()
    End Sub

    Private Sub mButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mButton.Click
        Dim shown As Date
        If Date.TryParse(mText.Text, shown) Then mCalendar.SetDate(shown)
        mDropDown.Show(Me, New Point(0, Height))
    End Sub

    Private Sub mCalendar_DateSelected(ByVal sender As Object, ByVal e As DateRangeEventArgs) Handles mCalendar.DateSelected
        mText.Text = e.Start.ToShortDateString()
        mDropDown.Close()
    End Sub
End Class
End Namespace
