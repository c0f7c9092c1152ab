Imports System.ComponentModel

Namespace CALNELIA.Controls
Public Class CustomColorListControl
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Public Const ToolBoxName As String = "Custom Color List"

    Public Event ColorChanged()

    Public Property ColorName() As String
        Get
            ' Strips spaces so the item text matches a known color name, e.g. "Dim Gray" gives
            ' "DimGray".
            Return ParseString(cbxColorSelect.Text)
        End Get
        Set(ByVal Value As String)
            Dim curColor As String
            ' Items are compared in stripped form, so "DimGray" selects "Dim Gray". If nothing
            ' matches, the current selection stays as it is.
            For Each curColor In cbxColorSelect.Items
                If ParseString(curColor) = Value Then
                    cbxColorSelect.Text = curColor
                    Exit For
                End If
            Next
        End Set
    End Property

    Private Sub cbxColorSelect_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbxColorSelect.SelectedIndexChanged
        ' The stripped item text is a known color name, so Color.FromName returns that color for
        ' the swatch.
        Me.pnlDisplayColor.BackColor = Drawing.Color.FromName(ParseString(cbxColorSelect.Text))
        RaiseEvent ColorChanged()
    End Sub

    Private Sub mkColorList_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        RedrawControls()
    End Sub

    Private Sub RedrawControls()
        'First, make the height equal to the combos height
        If Me.ClientRectangle.Height <> cbxColorSelect.Height Then
            ' Changing the client size raises Resize again, and that second pass reaches the Else
            ' branch to lay out the combo.
            Me.SetClientSizeCore(Me.ClientRectangle.Width, cbxColorSelect.Height)
        Else

            ' The combo sits to the right of the swatch and fills the rest of the width, e.g. 143
            ' wide minus a 21 swatch gives x 21 and width 122.
            cbxColorSelect.SetBounds(pnlDisplayColor.Width, 0, Me.ClientRectangle.Width - pnlDisplayColor.Width, pnlDisplayColor.Height)

        End If
    End Sub

    Private Function ParseString(ByVal StringValue As String) As String
        'This function enables me to take strings from the combobox and get the color name to set those colors to
        Dim Results As String = ""
        Dim CharList() As Char
        Dim i As Integer
        CharList = StringValue.ToCharArray()

        For i = 0 To CharList.Length - 1
            If Char.IsLetterOrDigit(CharList(i)) Then
                Results += CharList(i)
            End If
        Next

        Return Results

    End Function


End Class
End Namespace
