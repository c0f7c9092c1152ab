' A check box for a form designer that mirrors a CustomCheckBoxObject held in Tag.
' InitializeWithObject copies that object's size, position, checked state, font and text onto the
' control, and Refresh re-applies it. ModifyProperties edits the same object in a dialog and, on
' OK, redraws and raises RefreshParent. Center and delete requests are only raised as events for
' the hosting container to act on, and the shared handler's RefreshControl event is passed on as
' RefreshParent.
Imports CALNELIA.Lib.Properties
Imports CALNELIA.Lib
Imports CALNELIA.Lib.Display

Namespace CALNELIA.Controls
<System.ComponentModel.Designer(GetType(CALNELIA.Controls.ControlDesigner))> Partial Public Class CustomCheckBoxControl
    Inherits System.Windows.Forms.CheckBox
    Implements ICustomControl

    Event RefreshParent(ByVal Sender As Object, ByVal e As EventArgs) Implements ICustomControl.RefreshParent
    Event CenterHorizontally() Implements ICustomControl.CenterHorizontally
    Event CenterVertically() Implements ICustomControl.CenterVertically
    Event Delete() Implements ICustomControl.Delete

    Private mCustomObject As CustomCheckBoxObject

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' VB runs field initialisers before the rest of the constructor body, so mCommonHandler
        ' already exists here.
        AddHandler mCommonHandler.RefreshControl, AddressOf RefreshControl

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private WithEvents mCommonHandler As New ControlCommonHandler

    ''' <summary>
    ''' The object must be a CustomCheckBoxObject, or the cast below fails.
    ''' </summary>
    Public Sub InitializeWithObject(ByVal CustomObject As ControlBase) Implements ICustomControl.InitializeWithObject
        Me.Tag = CustomObject

        mCustomObject = CustomObject

        With CType(CustomObject, CustomCheckBoxObject)
            Me.Width = .WidthSize
            Me.Height = .HeightSize
            ' Setting the location raises Move, so HandleMove also runs during initialisation.
            ' Left and Top are set at once, as a Move between them would save the old Top.
            Me.Location = New Point(.LeftLocation, .TopLocation)
            Checked = .CheckedDefault
            Font = .PromptFont

            Text = .Text
        End With

    End Sub

    Public ReadOnly Property ToolBoxName() As String Implements ICustomControl.ToolBoxName
        Get
            Return "Check Box"
        End Get
    End Property

    Public ReadOnly Property ToolBoxDescription() As String Implements ICustomControl.ToolBoxDescription
        Get
            Return "The Check Box is a Yes/No flag that is displayed as a box. A mark in the box means yes. If the box is unmarked, it means No."
        End Get
    End Property

    Public ReadOnly Property CommonHandler() As ControlCommonHandler Implements ICustomControl.CommonHandler
        Get
            Return mCommonHandler
        End Get
    End Property


    Public ReadOnly Property ToolboxImage() As System.Drawing.Bitmap Implements ICustomControl.ToolboxImage
        Get
            Return My.Resources.Check_Box
        End Get
    End Property

    Private Sub CustomCheckbox_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Move
        mCommonHandler.HandleMove(Me)
    End Sub

    Public Sub ModifyProperties() Implements ICustomControl.ModifyProperties
        ' The dialog works on the object in Tag, so any edits it makes are already in place when
        ' Refresh re-reads it.
        Dim frm As New CustomCheckBoxProperties(Me.Tag)
        frm.ShowDialog()

        If frm.DialogResult = System.Windows.Forms.DialogResult.OK Then

            Me.Refresh()
            RaiseEvent RefreshParent(Me, New EventArgs)

        End If
        ' The form is disposed only after its DialogResult has been read.
        frm.Dispose()
    End Sub

    ''' <summary>
    ''' Re-initialising from Tag first means a plain Refresh also picks up changes made to the
    ''' object.
    ''' </summary>
    Public Overrides Sub Refresh()
        InitializeWithObject(Me.Tag)
        MyBase.Refresh()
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
    ''' Forwards the common handler's refresh request upward, keeping the original sender.
    ''' </summary>
    Public Sub RefreshControl(ByVal Sender As Object, ByVal e As System.EventArgs) Implements ICustomControl.RefreshControl
        RaiseEvent RefreshParent(Sender, e)
    End Sub

    ''' <summary>
    ''' Builds a fresh object from the control's current geometry and text, then opens the
    ''' properties dialog. If the dialog is cancelled, the new object still stays in Tag.
    ''' </summary>
    Private Sub PopulateTagWithNewObject() Implements ICustomControl.PopulateTagWithNewObject
        mCustomObject = CustomCheckBoxObject.CreateObject()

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
