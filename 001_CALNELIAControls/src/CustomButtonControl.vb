Namespace CALNELIA.Controls
<System.ComponentModel.Designer(GetType(ControlDesigner))> Partial Public Class CustomButtonControl
    Inherits System.Windows.Forms.Button
    Implements ICustomControl

#Region "Events and Declarations"
    ''' <summary>
    ''' Reference to the display object.
    ''' </summary>
    ''' <remarks></remarks>
    Private mCustomObject As CALNELIA.Lib.Display.CustomButtonObject

    ''' <summary>
    ''' Event to let the container control know to handle move activities.
    ''' </summary>
    ''' <remarks></remarks>
    Public Event RefreshParent(ByVal sender As Object, ByVal e As System.EventArgs) Implements ICustomControl.RefreshParent

    Public Event CenterHorizontally() Implements ICustomControl.CenterHorizontally
    Public Event CenterVertically() Implements ICustomControl.CenterVertically
    Public Event ControlChanged()
    Public Event Delete() Implements ICustomControl.Delete

    ''' <summary>
    ''' The handler's RefreshControl event is wired by hand in the constructor to RefreshControl
    ''' below, because that method has no Handles clause.
    ''' </summary>
    Private WithEvents mCommonHandler As New CALNELIA.Controls.ControlCommonHandler
#End Region

#Region "Constructor"
    ''' <summary>
    ''' Global constructor
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        AddHandler mCommonHandler.RefreshControl, AddressOf RefreshControl
    End Sub
#End Region

#Region "Methods"
    Public Sub InitializeWithObject(ByVal CustomObject As CALNELIA.Lib.ControlBase) Implements ICustomControl.InitializeWithObject
        Dim btnObject As CALNELIA.Lib.Display.CustomButtonObject

        ' CType throws InvalidCastException unless the object is a CustomButtonObject. A Nothing
        ' argument passes the cast but fails at the first member read below.
        btnObject = CType(CustomObject, CALNELIA.Lib.Display.CustomButtonObject)

        'Store the object reference in the tag property for later retrieval
        Me.Tag = btnObject
        ' Tag is set before the values are applied. A Move raised by the Left or Top assignments
        ' then saves into this same object.
        mCustomObject = btnObject

        'Set the values for the display elements
        With btnObject

            Me.Font = .Font
            Me.Text = .Text
            Me.Width = .WidthSize
            Me.Height = .HeightSize
            ' Setting the location raises Move. Once the control has a parent, HandleMove may
            ' clamp it and write the position back to the object before the remaining values are
            ' applied. Left and Top are set at once, as a Move between them would save the old Top.
            Me.Location = New Point(.LeftLocation, .TopLocation)
            Me.Visible = .IsVisible
            Me.BackColor = .BackColor

        End With
    End Sub

    Public ReadOnly Property ToolBoxName() As String Implements ICustomControl.ToolBoxName
        Get
            Return "Custom Button"
        End Get
    End Property

    Public ReadOnly Property ToolBoxDescription() As String Implements ICustomControl.ToolBoxDescription
        Get
            Return ""
        End Get
    End Property

    Public ReadOnly Property CommonHandler() As CALNELIA.Controls.ControlCommonHandler Implements ICustomControl.CommonHandler
        Get
            Return mCommonHandler
        End Get
    End Property

    Public ReadOnly Property ToolboxImage() As System.Drawing.Bitmap Implements ICustomControl.ToolboxImage
        Get
            Return My.Resources.Button
        End Get
    End Property

    Private Sub CustomButton_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Move
        mCommonHandler.HandleMove(Me)
    End Sub

    Public Sub ModifyProperties() Implements ICustomControl.ModifyProperties
        Dim pForm As CustomButtonProperties

        ' The dialog receives the object from Tag. PopulateTagWithNewObject relies on this by
        ' setting Tag before calling here.
        pForm = New CustomButtonProperties(CType(Me.Tag, CALNELIA.Lib.Display.CustomButtonObject))
        pForm.ShowDialog()

        If pForm.DialogResult = Windows.Forms.DialogResult.OK Then
            ' The overridden Refresh reloads every display value from Tag, so the dialog's edits
            ' become visible.
            Me.Refresh()

            ' The container is told only on OK. Cancelling raises nothing.
            RaiseEvent RefreshParent(Me, New System.EventArgs)
        End If
        pForm.Dispose()
    End Sub

    Public Overrides Sub Refresh()
        ' Every Refresh, including calls made by other code, reapplies position, size and text
        ' from Tag. An empty Tag fails here.
        InitializeWithObject(CType(Me.Tag, CALNELIA.Lib.ControlBase))

        MyBase.Refresh()
    End Sub

#End Region

#Region "Menu Items"
    Public Sub SendControlToBack() Implements ICustomControl.SendControlToBack
        MyBase.SendToBack()
    End Sub

    Public Sub BringControlToFront() Implements ICustomControl.BringControlToFront
        MyBase.BringToFront()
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
    Public Sub RefreshControl(ByVal Sender As Object, ByVal e As EventArgs) Implements ICustomControl.RefreshControl
        ' Forwards the handler's notification with Nothing sender and arguments, so listeners
        ' cannot use them.
        RaiseEvent RefreshParent(Nothing, Nothing)
    End Sub
#End Region

#Region "ICustomControl Implements"
    Private Sub PopulateTagWithNewObject() Implements ICustomControl.PopulateTagWithNewObject
        mCustomObject = CALNELIA.Lib.Display.CustomButtonObject.CreateObject
        ' The new object takes the control's size and place, which the Refresh after OK reapplies.
        With mCustomObject
            .WidthSize = Me.Width
            .HeightSize = Me.Height
            .TopLocation = Me.Top
            .LeftLocation = Me.Left
        End With
        Me.Tag = mCustomObject
        ' Opens the dialog straight away, so a new button is edited before it is shown.
        Me.ModifyProperties()
    End Sub


#End Region
End Class
End Namespace
