' A TextBox-based numeric entry control for a form designer that mirrors a display object kept in
' both Tag and mCustomObject. InitializeWithObject copies size, position, visibility, font and
' text from that object onto the control, and Refresh and the properties dialog re-run it so edits
' to the object appear on screen. KeyPress limits typing to digits, one decimal point, backspace
' and a leading minus toggle. Z-order commands act directly, while centering, deletion and refresh
' requests are raised as events for the parent; moves and refreshes pass through the shared
' ControlCommonHandler.
Namespace CALNELIA.Controls
Public Class CustomNumericFieldControl
    Inherits TextBox
    Implements ICustomControl

    Public Event RefreshParent As System.EventHandler Implements ICustomControl.RefreshParent
    Public Event CenterHorizontally As ICustomControl.CenterHorizontallyEventHandler Implements ICustomControl.CenterHorizontally
    Public Event CenterVertically As ICustomControl.CenterVerticallyEventHandler Implements ICustomControl.CenterVertically
    Public Event Delete As ICustomControl.DeleteEventHandler Implements ICustomControl.Delete

    Private mCustomObject As [Lib].Display.CustomStringDisplayObject

    ''' <summary>
    ''' The AddHandler below works because mCommonHandler is created by its field initializer, which
    ''' VB runs before the constructor body even though the field is declared further down.
    ''' </summary>
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        AddHandler mCommonHandler.RefreshControl, AddressOf Me.RefreshControl
    End Sub

    Private WithEvents mCommonHandler As New ControlCommonHandler

    ''' <summary>
    ''' Tag and mCustomObject end up holding the same object, and the CType throws
    ''' InvalidCastException if the object passed in is not a CustomStringDisplayObject.
    ''' </summary>
    Public Sub InitializeWithObject(ByVal CustomObject As [Lib].ControlBase) Implements ICustomControl.InitializeWithObject
        Me.Tag = CustomObject
        mCustomObject = CType(CustomObject, [Lib].Display.CustomStringDisplayObject)
        With CustomObject
            Me.Width = .WidthSize
            Me.Height = .HeightSize
            ' Left and Top are set at once, as a Move between them would save the old Top.
            Me.Location = New Point(.LeftLocation, .TopLocation)
            Me.Visible = .IsVisible
        End With
        Me.Font = mCustomObject.TextFieldFont
        Me.Text = mCustomObject.LabelText
    End Sub

    Private Sub CustomNumericField_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        If Char.IsDigit(e.KeyChar) Then
            e.Handled = False
        Else
            e.Handled = True
            ' Code 46 is the period. Only one is allowed in the whole text, so with "3.5" a second
            ' period is rejected because InStr finds the first one at position 2.
            If Asc(e.KeyChar) = 46 Then
                If InStr(Me.Text, ".") = 0 Then
                    e.Handled = False
                    Exit Sub
                Else
                    e.Handled = True
                End If
            End If
            ' The minus key toggles a sign at the start of the text wherever the caret is, and the
            ' keystroke itself is always swallowed. The caret keeps its place among the digits.
            If Asc(e.KeyChar) = 45 Then
                Dim Caret As Integer = Me.SelectionStart
                If Not Me.Text.StartsWith("-", StringComparison.Ordinal) Then
                    Me.Text = "-" & Me.Text
                    ' The caret moves one place right to stay on the same digit, so "12" with the
                    ' caret at 1 becomes "-12" with the caret at 2.
                    Me.SelectionStart = Caret + 1
                Else
                    ' Mid from position 2 drops the leading minus, so "-12" with the caret at 3
                    ' becomes "12" with the caret at 2. Math.Max keeps the caret from going below
                    ' 0 when it sat before the sign.
                    Me.Text = Mid(Me.Text, 2, TextLength - 1)
                    Me.SelectionStart = Math.Max(Caret - 1, 0)
                End If
                e.Handled = True
            ElseIf Asc(e.KeyChar) = 8 Then
                e.Handled = False
            Else
                e.Handled = True
            End If
        End If
    End Sub

    Public ReadOnly Property ToolBoxName() As String Implements ICustomControl.ToolBoxName
        Get
            Return "Numeric Field"
        End Get
    End Property

    Public ReadOnly Property ToolBoxDescription() As String Implements ICustomControl.ToolBoxDescription
        Get
            Return "Numeric Fields are similar to text fields, except that they can only contain numbers. If you need to do math on a field, use a numeric field."
        End Get
    End Property

    Public ReadOnly Property CommonHandler() As ControlCommonHandler Implements ICustomControl.CommonHandler
        Get
            Return mCommonHandler
        End Get
    End Property

    Private Sub CustomNumericField_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Move
        mCommonHandler.HandleMove(Me)
    End Sub

    Public Sub ModifyProperties() Implements ICustomControl.ModifyProperties
        ' The dialog edits the object in Tag directly. Only an OK result re-applies it to the
        ' control and notifies the parent, and the dialog is disposed whichever way it closes.
        Dim Properties As New CustomNumericFieldProperties(CType(Me.Tag, [Lib].Display.CustomStringDisplayObject))
        Properties.ShowDialog()
        If Properties.DialogResult = Windows.Forms.DialogResult.OK Then
            Me.Refresh()
            RaiseEvent RefreshParent(Me, New EventArgs)
        End If
        Properties.Dispose()
    End Sub

    ''' <summary>
    ''' Refresh re-reads everything from Tag, so Tag must already hold a display object before this
    ''' is called.
    ''' </summary>
    Public Overrides Sub Refresh()
        MyBase.Refresh()
        InitializeWithObject(CType(Me.Tag, [Lib].ControlBase))
    End Sub

    Public Sub SendControlToBack() Implements ICustomControl.SendControlToBack
        Me.SendToBack()
    End Sub

    Public Sub BringControlToFront() Implements ICustomControl.BringControlToFront
        Me.BringToFront()
    End Sub

    Public Sub CenterControlHorizontally() Implements ICustomControl.CenterControlHorizontally
        RaiseEvent CenterHorizontally()
    End Sub

    Public Sub CenterControlVertically() Implements ICustomControl.CenterControlVertically
        RaiseEvent CenterVertically()
    End Sub

    Public Sub DeleteControl() Implements ICustomControl.DeleteControl
        RaiseEvent Delete()
    End Sub

    ''' <summary>
    ''' Relays the common handler's RefreshControl event as RefreshParent and keeps the original
    ''' sender.
    ''' </summary>
    Public Sub RefreshControl(ByVal Sender As Object, ByVal e As System.EventArgs) Implements ICustomControl.RefreshControl
        RaiseEvent RefreshParent(Sender, e)
    End Sub

    Public ReadOnly Property ToolboxImage() As System.Drawing.Bitmap Implements ICustomControl.ToolboxImage
        Get
            Return My.Resources.Numeric_Field
        End Get
    End Property

    ''' <summary>
    ''' Builds a new numeric field object from the control's current geometry and text, stores it in
    ''' Tag, then opens the properties dialog at once. If the dialog is cancelled, the object keeps
    ''' these captured values.
    ''' </summary>
    Private Sub ICustomControl_PopulateTagWithNewObject() Implements ICustomControl.PopulateTagWithNewObject
        mCustomObject = [Lib].Display.CustomNumericFieldObject.CreateObject()
        With mCustomObject
            .WidthSize = Me.Width
            .HeightSize = Me.Height
            .TopLocation = Me.Top
            .LeftLocation = Me.Left
            .LabelText = Me.Text
        End With
        Me.Tag = mCustomObject
        ModifyProperties()
    End Sub
End Class
End Namespace
