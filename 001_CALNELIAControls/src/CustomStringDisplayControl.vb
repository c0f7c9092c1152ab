' A TextBox serves as a placeable display field whose size, position, visibility, font and text
' come from a CustomStringDisplayObject held in both Tag and mCustomObject. InitializeWithObject
' copies those values onto the control, and Refresh reapplies them from Tag, so ModifyProperties
' can show the result of the dialog by calling Refresh. Move events go to a ControlCommonHandler,
' whose RefreshControl event is passed on as RefreshParent. Centering and deletion are only raised
' as events for the container to carry out.
Imports CALNELIA.Lib.Display
Imports CALNELIA.Lib
Namespace CALNELIA.Controls
<System.ComponentModel.Designer(GetType(ControlDesigner))> _
Public Class CustomStringDisplayControl

    Inherits TextBox
    Implements ICustomControl


    Public Event RefreshParent(ByVal sender As Object, ByVal e As EventArgs) Implements ICustomControl.RefreshParent

    Private mCustomObject As CustomStringDisplayObject
    Public Event CenterHorizontally() Implements ICustomControl.CenterHorizontally
    Public Event CenterVertically() Implements ICustomControl.CenterVertically
    Public Event Delete() Implements ICustomControl.Delete
    Private WithEvents mCommonHandler As New ControlCommonHandler
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' Each instance subscribes to its own handler, so refresh requests from that handler reach
        ' this control's RefreshParent listeners.
        AddHandler mCommonHandler.RefreshControl, AddressOf Me.RefreshControl
    End Sub

    ''' <summary>
    ''' The argument must really be a CustomStringDisplayObject, since it is implicitly converted
    ''' when stored in mCustomObject.
    ''' </summary>
    Public Sub InitializeWithObject(ByVal CustomObject As ControlBase) Implements ICustomControl.InitializeWithObject
        ' Tag keeps the object so that Refresh and ModifyProperties can read it again later.
        Me.Tag = CustomObject
        mCustomObject = CustomObject
        Me.Width = CustomObject.WidthSize
        Me.Height = CustomObject.HeightSize
        ' Setting the location raises Move, so the common handler's move handling also runs during
        ' initialization. Left and Top are set at once, as a Move between them would save the old
        ' Top.
        Me.Location = New Point(CustomObject.LeftLocation, CustomObject.TopLocation)
        Me.Visible = CustomObject.IsVisible
        Me.Font = mCustomObject.TextFieldFont

        Me.Text = mCustomObject.LabelText
    End Sub
    Public ReadOnly Property ToolboxImage() As System.Drawing.Bitmap Implements ICustomControl.ToolboxImage
        Get
            Return My.Resources.Text_Field
        End Get
    End Property

    Public ReadOnly Property ToolBoxName() As String Implements ICustomControl.ToolBoxName
        Get
            Return "Text Field"
        End Get
    End Property

    Public ReadOnly Property ToolBoxDescription() As String Implements ICustomControl.ToolBoxDescription
        Get
            Return "Fields are used to store your data." & Environment.NewLine & _
            "Text Fields are the most common type of field. They can contain characters, numbers, and symbols such as @ # {}. Unless you need to create a math calculation based on the field, it’s usually best to use a text field."
        End Get
    End Property

    Public ReadOnly Property CommonHandler() As ControlCommonHandler Implements ICustomControl.CommonHandler
        Get
            Return mCommonHandler
        End Get
    End Property

    Private Sub CustomTextField_Move(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Move
        mCommonHandler.HandleMove(Me)
    End Sub

    Public Sub ModifyProperties() Implements ICustomControl.ModifyProperties
        ' The dialog is given the object stored in Tag. When it returns OK, Refresh reapplies Tag
        ' to the control and the container is notified.
        Dim PropertiesBox As New CustomStringDisplayProperties(Me.Tag)
        PropertiesBox.StartPosition = Windows.Forms.FormStartPosition.CenterScreen
        PropertiesBox.ShowDialog()
        If PropertiesBox.DialogResult = DialogResult.OK Then
            Me.Refresh()
            RaiseEvent RefreshParent(Me, New System.EventArgs)
        End If
        ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here
        ' after DialogResult has been read.
        PropertiesBox.Dispose()
    End Sub

    Public Overrides Sub Refresh()
        MyBase.Refresh()
        ' After the base repaint, all values are reapplied from Tag, which also sets Location
        ' again and so raises Move.
        Me.InitializeWithObject(Me.Tag)
    End Sub

    Public Sub SendControlToBack() Implements ICustomControl.SendControlToBack
        Me.SendToBack()
    End Sub

    Public Sub BringControlToFront() Implements ICustomControl.BringControlToFront
        Me.BringToFront()
    End Sub


    ''' <summary>
    ''' The control does no centering itself. Whatever handles CenterHorizontally must do the work.
    ''' </summary>
    Public Sub CenterControlHorizontally() Implements ICustomControl.CenterControlHorizontally
        RaiseEvent CenterHorizontally()
    End Sub

    Public Sub CenterControlVertically() Implements ICustomControl.CenterControlVertically
        RaiseEvent CenterVertically()
    End Sub
    Public Sub DeleteControl() Implements ICustomControl.DeleteControl
        RaiseEvent Delete()
    End Sub

    Public Sub RefreshControl(ByVal sender As Object, ByVal e As System.EventArgs) Implements ICustomControl.RefreshControl
        ' Sender and e are Nothing here, unlike in ModifyProperties, so RefreshParent handlers
        ' must not depend on them.
        RaiseEvent RefreshParent(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' The backing object is built from the control's current geometry and text and stored in Tag
    ''' before the properties dialog opens.
    ''' </summary>
    Private Sub PopulateTagWithNewObject() Implements ICustomControl.PopulateTagWithNewObject

        mCustomObject = CustomTextFieldObject.CreateObject

        With mCustomObject
            .WidthSize = Me.Width
            .HeightSize = Me.Height
            .TopLocation = Me.Top
            .LeftLocation = Me.Left
            .LabelText = Me.Text
        End With
        Me.Tag = mCustomObject
        Me.ModifyProperties()
    End Sub
End Class
End Namespace
