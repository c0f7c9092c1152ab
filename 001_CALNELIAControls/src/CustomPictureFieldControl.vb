' Shows a picture field on a form-design surface as a PictureBox and keeps it in step with a
' CustomPictureFieldObject that is held in both Tag and mCustomObject. InitializeWithObject copies
' the object's size and position onto the control, and PopulateTagWithNewObject does the reverse
' for a freshly placed control before opening the properties dialog. Move events go to the shared
' ControlCommonHandler, and its RefreshControl event comes back out as RefreshParent. Centering
' and delete requests only raise events, so the hosting container does the actual work.
Imports CALNELIA.Lib.Display
Imports System.ComponentModel

Namespace CALNELIA.Controls
<Designer(GetType(ControlDesigner))> _
Public Class CustomPictureFieldControl
    Inherits System.Windows.Forms.PictureBox
    Implements ICustomControl

    Public Event RefreshParent As System.EventHandler Implements ICustomControl.RefreshParent
    Public Event CenterHorizontally As ICustomControl.CenterHorizontallyEventHandler Implements ICustomControl.CenterHorizontally
    Public Event CenterVertically As ICustomControl.CenterVerticallyEventHandler Implements ICustomControl.CenterVertically
    Public Event Delete As ICustomControl.DeleteEventHandler Implements ICustomControl.Delete

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        AddHandler mCommonHandler.RefreshControl, AddressOf RefreshControl

    End Sub

#End Region

#Region "Declarations"

    Private mCustomObject As CustomPictureFieldObject
    Private WithEvents mCommonHandler As New ControlCommonHandler

#End Region
#Region "Interface Methods"

    Public Sub InitializeWithObject(ByVal CustomObject As CALNELIA.Lib.ControlBase) Implements ICustomControl.InitializeWithObject

        ' Any object other than a CustomPictureFieldObject fails this implicit conversion with an
        ' InvalidCastException.
        Dim picField As CustomPictureFieldObject = CustomObject

        ' Tag and mCustomObject point to the same instance, so the properties dialog and Refresh
        ' both work on the object loaded here.
        Tag = picField

        mCustomObject = picField

        Width = picField.WidthSize
        Height = picField.HeightSize
        ' Left and Top are set at once, as a Move between them would save the old Top.
        Location = New Point(picField.LeftLocation, picField.TopLocation)
        BorderStyle = BorderStyle.Fixed3D

    End Sub
    Public ReadOnly Property ToolBoxName() As String Implements ICustomControl.ToolBoxName
        Get
            ToolBoxName = "Picture Field"
        End Get
    End Property
    Public ReadOnly Property ToolBoxDescription() As String Implements ICustomControl.ToolBoxDescription
        Get
            ToolBoxDescription = "Picture Fields let you have record-specific graphics. For example, if you’re storing information about your employees, you might put a picture of each person in their record."
        End Get
    End Property
    Public ReadOnly Property ToolboxImage() As System.Drawing.Bitmap Implements ICustomControl.ToolboxImage
        Get
            ToolboxImage = My.Resources.Picture_Field
        End Get
    End Property
    Public ReadOnly Property CommonHandler() As ControlCommonHandler Implements ICustomControl.CommonHandler
        Get
            Return Me.mCommonHandler
        End Get
    End Property

#End Region

#Region "Event Procedures"

    Private Sub CustomPictureField_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Move
        ' Every position change is forwarded, including the one InitializeWithObject makes when it
        ' sets Location.
        mCommonHandler.HandleMove(Me)
    End Sub

#End Region

#Region "Interface Methods"

    Public Sub ModifyProperties() Implements ICustomControl.ModifyProperties

        ' The dialog receives the object from Tag, so its edits land directly on the instance this
        ' control reads from.
        Dim frm As New CustomPictureFieldProperties(Tag)
        frm.ShowDialog()

        ' Only an OK result redraws the control and notifies the parent, and Refresh re-reads the
        ' edited object.
        If frm.DialogResult = Windows.Forms.DialogResult.OK Then
            Refresh()
            RaiseEvent RefreshParent(Me, New EventArgs)
        End If
        ' A form shown with ShowDialog is not disposed when it closes, so it is released here.
        frm.Dispose()

    End Sub
    Public Overrides Sub Refresh()
        MyBase.Refresh()
        ' Any Refresh call also resets the size and location from Tag, so Tag must still hold a
        ' CustomPictureFieldObject.
        InitializeWithObject(Tag)
    End Sub
    Public Sub SendControlToBack() Implements ICustomControl.SendControlToBack
        SendToBack()
    End Sub
    Public Sub BringControlToFront() Implements ICustomControl.BringControlToFront
        BringToFront()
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
        ' The original sender is passed on, not this control.
        RaiseEvent RefreshParent(Sender, e)
    End Sub
    Private Sub PopulateTagWithNewObject() Implements ICustomControl.PopulateTagWithNewObject

        'Create a new custom picture field object and assign to the tag

        mCustomObject = CustomPictureFieldObject.CreateObject
        ' The new object takes the control's current geometry and Text. If the dialog is then
        ' cancelled, this object still stays in Tag.
        With mCustomObject
            .WidthSize = Me.Width
            .HeightSize = Me.Height
            .TopLocation = Me.Top
            .LeftLocation = Me.Left
            .LabelText = Me.Text
        End With
        Tag = mCustomObject

        'Show modify form

        ModifyProperties()

    End Sub

#End Region
End Class
End Namespace
