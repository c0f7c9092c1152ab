' A multi-line, vertically scrolling text box that shows and edits a note-field display object
' kept in its Tag. InitializeWithObject copies the object's size, position, visibility, back
' color, font and text onto the control. Refresh repeats that copy after the properties dialog
' changes the object. Moves go to a ControlCommonHandler, and its RefreshControl event is
' re-raised to the parent as RefreshParent.
Imports System.ComponentModel.Design
Imports System.ComponentModel

Namespace CALNELIA.Controls
<System.ComponentModel.Designer(GetType(ControlDesigner))> _
Public Class CustomNoteFieldControl
    Inherits TextBox
    Implements ICustomControl

    Public Event RefreshParent As EventHandler Implements ICustomControl.RefreshParent
    Public Event CenterHorizontally() Implements ICustomControl.CenterHorizontally
    Public Event CenterVertically() Implements ICustomControl.CenterVertically
    Public Event Delete() Implements ICustomControl.Delete

    ''' <summary>
    ''' After InitializeWithObject or PopulateTagWithNewObject this field and Tag refer to the same
    ''' object.
    ''' </summary>
    Dim mCustomObject As CALNELIA.Lib.Display.CustomNoteFieldObject
    Private WithEvents mCommonHandler As New ControlCommonHandler

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        Multiline = True
        ScrollBars = ScrollBars.Vertical

        ' Wired here so that refresh requests from the common handler reach the parent through
        ' RefreshControl.
        AddHandler mCommonHandler.RefreshControl, AddressOf RefreshControl
    End Sub

    Public Sub InitializeWithObject(ByVal CustomObject As CALNELIA.Lib.ControlBase) Implements ICustomControl.InitializeWithObject
        Me.Tag = CustomObject
        ' CustomObject must actually be a CustomNoteFieldObject, since this assignment converts
        ' the ControlBase implicitly and the color, font and text below come from that narrower
        ' type.
        mCustomObject = CustomObject

        Me.Width = CustomObject.WidthSize
        Me.Height = CustomObject.HeightSize
        ' Left and Top are set at once, as a Move between them would save the old Top.
        Me.Location = New Point(CustomObject.LeftLocation, CustomObject.TopLocation)
        Me.Visible = CustomObject.IsVisible

        Me.BackColor = mCustomObject.TextBackColor

        Me.Font = mCustomObject.TextFieldFont

        ' LabelText holds the note body, shown as the editable text.
        Me.Text = mCustomObject.LabelText

    End Sub

    Public ReadOnly Property ToolBoxName() As String Implements ICustomControl.ToolBoxName
        Get
            Return "Notes"
        End Get
    End Property

    Public ReadOnly Property ToolBoxDescription() As String Implements ICustomControl.ToolBoxDescription
        Get
            Return "Notes Fields are very similar to text fields, except that you can enter multiple lines of data. Where you would use a text field to store someone’s name, you might use a memo field to keep notes on conversations you’ve had with the person."
        End Get
    End Property

    Public ReadOnly Property CommonHandler() As ControlCommonHandler Implements ICustomControl.CommonHandler
        Get
            Return mCommonHandler
        End Get
    End Property

    Public ReadOnly Property ToolboxImage() As System.Drawing.Bitmap Implements ICustomControl.ToolboxImage
        Get
            Return My.Resources.Notes
        End Get
    End Property

    Private Sub CustomNoteField_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Move
        ' Every move goes to the shared handler, including the one raised when
        ' InitializeWithObject changes Location.
        mCommonHandler.HandleMove(Me)
    End Sub


    Public Sub ModifyProperties() Implements ICustomControl.ModifyProperties

        ' The dialog edits the object held in Tag, so Tag must be set before this is called.
        Dim oProperties As New CustomNoteFieldProperties(Me.Tag)

        oProperties.ShowDialog()

        ' Only an OK result reloads the control and asks the parent to refresh. The dialog is
        ' disposed either way, since a form shown with ShowDialog is not disposed on close.
        If oProperties.DialogResult = Windows.Forms.DialogResult.OK Then
            Me.Refresh()
            RaiseEvent RefreshParent(Me, New EventArgs)
        End If
        oProperties.Dispose()
    End Sub

    Public Overrides Sub Refresh()
        MyBase.Refresh()
        ' This reloads every display setting from Tag, so it fails if Tag was never set.
        InitializeWithObject(Me.Tag)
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

    Public Sub RefreshControl(ByVal Sender As Object, ByVal e As System.EventArgs) Implements ICustomControl.RefreshControl
        ' The original sender is passed on, so the parent sees the common handler's sender rather
        ' than this control.
        RaiseEvent RefreshParent(Sender, e)
    End Sub

    Private Sub PopulateTagWithNewObject() Implements ICustomControl.PopulateTagWithNewObject

        mCustomObject = CALNELIA.Lib.Display.CustomNoteFieldObject.CreateObject

        With mCustomObject
            .WidthSize = Me.Width
            .HeightSize = Me.Height
            .TopLocation = Me.Top
            .LeftLocation = Me.Left
            .LabelText = Me.Text
        End With

        ' Tag is set before ModifyProperties because the dialog and the reload after OK both read
        ' from it.
        Me.Tag = mCustomObject

        ModifyProperties()

    End Sub

End Class
End Namespace
