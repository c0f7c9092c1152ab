' Shows a CustomListFieldObject as a ComboBox on a layout surface. The object is kept in both Tag
' and mCustomObject, and InitializeWithObject copies its size, location, visibility, font and
' label text onto the control. Moves go to a ControlCommonHandler, and its RefreshControl event is
' passed on as RefreshParent. Centering and deleting are only raised as events for the parent to
' carry out. PopulateTagWithNewObject builds a new object from the control's current state and
' opens the properties dialog. On OK, ModifyProperties reapplies the object through Refresh and
' notifies the parent.
Imports CALNELIA.Lib.Enumerations
Imports CALNELIA.Lib.Display
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports CALNELIA.Lib
Imports CALNELIA.Interfaces

Namespace CALNELIA.Controls
<Designer(GetType(ControlDesigner))> _
Public Class CustomListFieldControl
    Inherits ComboBox
    Implements ICustomControl


#Region " ICustomObject Members "

    Public Event RefreshParent(ByVal sender As Object, ByVal e As EventArgs) Implements ICustomControl.RefreshParent
    Public Event CenterHorizontally() Implements ICustomControl.CenterHorizontally
    Public Event CenterVertically() Implements ICustomControl.CenterVertically
    Public Event Delete() Implements ICustomControl.Delete
    Private mCustomObject As CustomListFieldObject

    ''' <summary>
    ''' Each control gets its own handler. Its RefreshControl event is wired with AddHandler in the
    ''' constructor rather than with a Handles clause.
    ''' </summary>
    Private WithEvents mCommonHandler As New ControlCommonHandler

    Public Sub New()
        'This call is required by the Windows Form Designer.
        Me.InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        AddHandler Me.mCommonHandler.RefreshControl, AddressOf Me.RefreshControl
    End Sub 'New

    Public Sub InitializeWithObject(ByVal CustomObject As ControlBase) Implements ICustomControl.InitializeWithObject

        Me.Tag = CustomObject
        ' The parameter is typed ControlBase but is assigned to a CustomListFieldObject field. Any
        ' other ControlBase subtype therefore throws an InvalidCastException here, after Tag has
        ' already been set.
        Me.mCustomObject = CustomObject
        ' Size is applied before location, so the Move raised at the next step already sees the
        ' object's width and height.
        Me.Width = CustomObject.WidthSize
        Me.Height = CustomObject.HeightSize
        ' Setting the location raises Move, which runs HandleMove during initialization too.
        ' Left and Top are set at once, as a Move between them would save the old Top.
        Me.Location = New Point(CustomObject.LeftLocation, CustomObject.TopLocation)
        Me.Visible = CustomObject.IsVisible
        Me.Font = mCustomObject.TextFieldFont
        Me.Text = mCustomObject.LabelText

    End Sub 'InitializeWithObject

    Public ReadOnly Property ToolBoxName() As String Implements ICustomControl.ToolBoxName
        Get
            Return "List Field"
        End Get
    End Property

    Public ReadOnly Property ToolBoxDescription() As String Implements ICustomControl.ToolBoxDescription
        Get
            Return "List fields allow you to pre-configure a list of items that can be entered in the field. When users click on an arrow next to the field, the list appears. Selecting an option from the list places that item in the field, facilitating quick and consistent data entry."
        End Get
    End Property

    Public ReadOnly Property CommonHandler() As ControlCommonHandler Implements ICustomControl.CommonHandler
        Get
            Return Me.mCommonHandler
        End Get
    End Property

    Public ReadOnly Property ToolboxImage() As Drawing.Bitmap Implements ICustomControl.ToolboxImage
        Get
            Return My.Resources.Combo_Box
        End Get
    End Property

    Private Sub CustomListField_Move(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Move
        Me.mCommonHandler.HandleMove(Me)
    End Sub

    Public Sub ModifyProperties() Implements ICustomControl.ModifyProperties
        ' The dialog is given the object held in Tag, not a copy made here.
        Dim PropertiesBox As New CustomListFieldProperties(CType(Me.Tag, CustomListFieldObject))
        PropertiesBox.StartPosition = FormStartPosition.CenterScreen
        PropertiesBox.ShowDialog()

        ' Only on OK is the object's state copied back onto the control and the parent asked to
        ' refresh.
        If PropertiesBox.DialogResult = DialogResult.OK Then
            Me.Refresh()
            RaiseEvent RefreshParent(Me, New EventArgs)
        End If
        ' The dialog is disposed only after its DialogResult has been read.
        PropertiesBox.Dispose()

    End Sub 'ModifyProperties

    Public Overrides Sub Refresh()
        MyBase.Refresh()
        ' Mono's ComboBox constructor calls Refresh before any object is in Tag; there is nothing
        ' to reapply yet.
        If Me.Tag Is Nothing Then Exit Sub
        ' Every Refresh reapplies all values from the object. Any size or position set directly on
        ' the control, and not stored in the object, is overwritten.
        Me.InitializeWithObject(CType(Me.Tag, ControlBase))
    End Sub 'Refresh

    Public Sub SendControlToBack() Implements ICustomControl.SendControlToBack
        Me.SendToBack()
    End Sub 'SendControlToBack

    Public Sub BringControlToFront() Implements ICustomControl.BringControlToFront
        Me.BringToFront()
    End Sub 'BringControlToFront

    Public Sub CenterControlHorizontally() Implements ICustomControl.CenterControlHorizontally
        RaiseEvent CenterHorizontally()
    End Sub 'CenterControlHorizontally

    Public Sub CenterControlVertically() Implements ICustomControl.CenterControlVertically
        RaiseEvent CenterVertically()
    End Sub 'CenterControlVertically

    Public Sub DeleteControl() Implements ICustomControl.DeleteControl
        RaiseEvent Delete()
    End Sub 'DeleteControl

    Public Sub RefreshControl(ByVal sender As Object, ByVal e As System.EventArgs) Implements ICustomControl.RefreshControl
        ' The sender and arguments are passed on as Nothing, so RefreshParent handlers cannot rely
        ' on them for this route.
        RaiseEvent RefreshParent(Nothing, Nothing)
    End Sub

    Private Sub PopulateTagWithNewObject() Implements ICustomControl.PopulateTagWithNewObject

        ' The control's current geometry and text are copied into a fresh object. A control
        ' dropped at, for example, Left 40 and Top 25 keeps that position in the object.
        Me.mCustomObject = CustomListFieldObject.CreateObject()
        With Me.mCustomObject
            .WidthSize = Me.Width
            .HeightSize = Me.Height
            .TopLocation = Me.Top
            .LeftLocation = Me.Left
            .LabelText = Me.Text
        End With

        ' Tag must hold the new object before ModifyProperties, which reads the object back from
        ' Tag to build the dialog.
        Me.Tag = Me.mCustomObject

        Me.ModifyProperties()

    End Sub

#End Region

End Class
End Namespace
