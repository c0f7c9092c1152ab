' A group box on a display whose settings live in a CustomGroupBoxObject kept in Tag.
' InitializeWithObject copies that object's text, font, size, location and visibility onto the
' control, and Refresh runs it again so edits to the object show. The properties dialog edits the
' Tag object, and only an OK result refreshes the control and raises RefreshParent. Centering and
' deleting are not done here: they are raised as events for the parent to carry out. The common
' handler's RefreshControl event is relayed as RefreshParent.
Imports CALNELIA.Lib.Display
Imports CALNELIA.Lib
Namespace CALNELIA.Controls
<System.ComponentModel.Designer(GetType(CALNELIA.Controls.ControlDesigner))> _
Public Class CustomGroupBoxControl : Inherits System.Windows.Forms.GroupBox : Implements ICustomControl
    Public Event RefreshParent As System.EventHandler Implements ICustomControl.RefreshParent
    Public Event CenterHorizontally As ICustomControl.CenterHorizontallyEventHandler Implements ICustomControl.CenterHorizontally
    Public Event CenterVertically As ICustomControl.CenterVerticallyEventHandler Implements ICustomControl.CenterVertically
    Public Event Delete As ICustomControl.DeleteEventHandler Implements ICustomControl.Delete

    Private WithEvents mCustomObject As CustomGroupBoxObject
    ''' <summary>
    ''' Created together with the control, so the constructor can subscribe to its RefreshControl
    ''' event.
    ''' </summary>
    Private WithEvents mCommonHandler As New ControlCommonHandler

    Public Sub New()
        InitializeComponent()
        ' Relays the handler's refresh request to the parent as RefreshParent, passing on the
        ' original sender.
        AddHandler mCommonHandler.RefreshControl, AddressOf Me.RefreshControl
    End Sub

    Public Sub InitializeWithObject(ByVal CustomObject As CALNELIA.Lib.ControlBase) Implements ICustomControl.InitializeWithObject
        ' Tag and mCustomObject point at the same object, and Refresh and ModifyProperties read it
        ' back from Tag.
        Me.Tag = CustomObject
        mCustomObject = CustomObject
        Me.Text = mCustomObject.Text
        Me.Font = mCustomObject.Font
        Me.Height = mCustomObject.HeightSize
        Me.Width = mCustomObject.WidthSize
        ' Setting the location raises Move, so loading a definition also goes through the common
        ' move handling. Left and Top are set at once, as a Move between them would save the old
        ' Top.
        Me.Location = New Point(mCustomObject.LeftLocation, mCustomObject.TopLocation)
        Me.Visible = mCustomObject.IsVisible
    End Sub


    Public ReadOnly Property ToolBoxName() As String Implements ICustomControl.ToolBoxName
        Get
            Return "Box"
        End Get
    End Property

    Public ReadOnly Property ToolBoxDescription() As String Implements ICustomControl.ToolBoxDescription
        Get
            Return "The Box tool lets you draw a box on the display to help group common items. You can include text on the box to help identify the grouping, or have a plain box."
        End Get
    End Property
    
    Public ReadOnly Property CommonHandler() As ControlCommonHandler Implements ICustomControl.CommonHandler
        Get
            Return mCommonHandler
        End Get
    End Property

    Public ReadOnly Property ToolboxImage() As System.Drawing.Bitmap Implements ICustomControl.ToolboxImage
        Get
            Return My.Resources.Box
        End Get
    End Property


#Region "Event Handlers"
    Private Sub CustomGroupBox_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Move
        ' Every position change is handed to the shared handler along with the control itself.
        mCommonHandler.HandleMove(Me)
    End Sub

#End Region

#Region "ICustomControl Methods"
    Public Sub ModifyProperties() Implements ICustomControl.ModifyProperties
        ' The dialog gets the object in Tag rather than the control.
        Dim myForm As New CustomGroupBoxControlProperties(Me.Tag)
        myForm.ShowDialog()
        ' Cancel leaves the control as it was and raises nothing.
        If myForm.DialogResult = Windows.Forms.DialogResult.OK Then
            Me.Refresh()
            RaiseEvent RefreshParent(Me, New System.EventArgs)
        End If
        ' ShowDialog does not dispose the form, so it is released here.
        myForm.Dispose()
    End Sub

    Public Overrides Sub Refresh()
        ' Applies the Tag object's current values before repainting, so changes made to the object
        ' become visible.
        Me.InitializeWithObject(Me.Tag)
        MyBase.Refresh()
    End Sub

    Public Sub SendControlToBack() Implements ICustomControl.SendControlToBack
        Me.SendToBack()
    End Sub

    Public Sub BringControlToFront() Implements ICustomControl.BringControlToFront
        Me.BringToFront()
    End Sub
    Public Sub CenterControlHorizontally() Implements ICustomControl.CenterControlHorizontally
        ' The event carries no arguments; the parent decides the new position.
        RaiseEvent CenterHorizontally()
    End Sub

    Public Sub CenterControlVertically() Implements ICustomControl.CenterControlVertically
        RaiseEvent CenterVertically()
    End Sub

    Public Sub DeleteControl() Implements ICustomControl.DeleteControl
        RaiseEvent Delete()
    End Sub

    Public Sub RefreshControl(ByVal Sender As Object, ByVal e As System.EventArgs) Implements ICustomControl.RefreshControl
        RaiseEvent RefreshParent(Sender, e)
    End Sub

    Private Sub PopulateTagWithNewObject() Implements ICustomControl.PopulateTagWithNewObject
        ' The new object takes the size, position and text the control already has, so the dialog
        ' opens showing the box as drawn.
        mCustomObject = CustomGroupBoxObject.CreateObject()
        With mCustomObject
            .WidthSize = Me.Width
            .HeightSize = Me.Height
            .TopLocation = Me.Top
            .LeftLocation = Me.Left
            .LabelText = Me.Text
        End With
        Me.Tag = mCustomObject
        ' On OK, ModifyProperties refreshes the control from this new object.
        Me.ModifyProperties()
    End Sub
#End Region

End Class
End Namespace
