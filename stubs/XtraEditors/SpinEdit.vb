' Stand-in for DevExpress.XtraEditors (commercial, not served), written from the calls that
' 001_CALNELIAControls makes: a number box with up and down buttons, kept within MaxValue.

Imports DevExpress.XtraEditors.Repository

Namespace DevExpress.XtraEditors
Public Class SpinEdit
    Inherits NumericUpDown

    Public ReadOnly Property Properties As New RepositoryItemButtonEdit

    Public Sub New()
        Maximum = Decimal.MaxValue
        AddHandler Properties.Changed, AddressOf ApplyProperties
    End Sub

    ''' <summary>The value as an object; Nothing is zero.</summary>
    Public Property EditValue As Object
        Get
            Return Value
        End Get
        Set(ByVal value As Object)
            Me.Value = Math.Min(If(value Is Nothing, 0D, CDec(value)), Maximum)
        End Set
    End Property

    Private Sub ApplyProperties(ByVal sender As Object, ByVal e As EventArgs)
        Maximum = Properties.MaxValue
        DecimalPlaces = If(Properties.IsFloatValue, 2, 0)
    End Sub
End Class
End Namespace
