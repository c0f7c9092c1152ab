' A DevExpress date editor for a form designer surface, whose layout is held in a
' CustomDateFieldObject kept in both Tag and mCustomObject. InitializeWithObject copies size,
' position and font from that object onto the control, and Refresh reapplies it from Tag before
' repainting. ModifyProperties lets the user edit the object in a dialog and, on OK, refreshes and
' raises RefreshParent for the host. Moves go to the shared ControlCommonHandler, whose
' RefreshControl event comes back as RefreshParent. Z-order commands act on the control directly,
' while centering and deleting are only raised as events for the host to carry out.
Imports System.ComponentModel

Namespace CALNELIA.Controls
<Designer(GetType(ControlDesigner))> Public Class CustomDateFieldControl
    Implements ICustomControl

	Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call
		AddHandler Me.mCommonHandler.RefreshControl, AddressOf Me.RefreshControl

		' The first editor button is switched to the Glyph kind so that it shows the shared image
		' assigned on the next line.
		CType(Me.Properties, DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit).Buttons(0).Kind = DevExpress.XtraEditors.Controls.ButtonPredefines.Glyph
		CType(Me.Properties, DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit).Buttons(0).Image = CALNELIA.Lib.Display.CustomDateFieldObject.ButtonImage
    End Sub

#Region " Raise Events Region"
    Public Event RefreshParent As System.EventHandler Implements ICustomControl.RefreshParent
    Public Event CenterHorizontally() Implements ICustomControl.CenterHorizontally
    Public Event CenterVertically() Implements ICustomControl.CenterVertically
    Public Event Delete() Implements ICustomControl.Delete
#End Region

#Region " CustomControl Implementation Region"

    ''' <summary>
    ''' The cast throws if the object is not a CustomDateFieldObject. Size is applied before
    ''' location, so the Move raised by the location change already sees the final size.
    ''' </summary>
    Public Sub InitializeWithObject(ByVal CustomObject As CALNELIA.Lib.ControlBase) Implements ICustomControl.InitializeWithObject
		Me.Tag = CustomObject
        mCustomObject = CustomObject
		With CType(CustomObject, CALNELIA.Lib.Display.CustomDateFieldObject)
			Me.Width = .WidthSize
			Me.Height = .HeightSize
			' Setting the location raises Move, so the common handler also sees this position
			' change. Left and Top are set at once, as a Move between them would save the old Top.
			Me.Location = New Point(.LeftLocation, .TopLocation)

			Me.Font = .DateFont
		End With
    End Sub

#End Region

#Region " ToolBoxRegion "

    Public ReadOnly Property ToolBoxName() As String Implements ICustomControl.ToolBoxName
		Get
			Return "Date Field"
		End Get
	End Property

	Public ReadOnly Property ToolBoxDescription() As String Implements ICustomControl.ToolBoxDescription
		Get
			Return "Date fields are used to store dates. When entering data in the field, you can select the date from a calendar. Database Oasis will recognize the value as a date, allowing you to sort records chronologically, or filter and search for records based on the selected date."
        End Get
    End Property
    Public ReadOnly Property CommonHandler() As ControlCommonHandler Implements ICustomControl.CommonHandler
        Get
            Return Me.mCommonHandler
        End Get
    End Property
    Public ReadOnly Property ToolboxImage() As System.Drawing.Bitmap Implements ICustomControl.ToolboxImage
		Get
			Return My.Resources.Date_Field
        End Get
    End Property
#End Region

#Region " Shared Functions Region"
    ''' <summary>
    ''' Runs for drags and also for location changes made by InitializeWithObject.
    ''' </summary>
    Private Sub CustomDateField_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Move

        'This Handles the case when control is moved by dragging
        mCommonHandler.HandleMove(Me)

    End Sub

    ''' <summary>
    ''' The dialog is built on the object in Tag. On OK, Refresh reads that object back onto the
    ''' control before the host is told. The form is disposed explicitly because ShowDialog leaves
    ''' it undisposed.
    ''' </summary>
    Public Sub ModifyProperties() Implements ICustomControl.ModifyProperties

        Dim PropertiesForm As CustomDateFieldProperties = New CustomDateFieldProperties(CType(Me.Tag, CALNELIA.Lib.Display.CustomDateFieldObject))
        PropertiesForm.ShowDialog()

        If PropertiesForm.DialogResult = System.Windows.Forms.DialogResult.OK Then
            Me.Refresh()
            RaiseEvent RefreshParent(Me, New System.EventArgs)
        End If
        PropertiesForm.Dispose()

    End Sub

#End Region

#Region "Control Function Shadowing"
    ''' <summary>
    ''' Tag must already hold the object, because InitializeWithObject dereferences it.
    ''' </summary>
    Public Overrides Sub Refresh()

        InitializeWithObject(CType(Me.Tag, CALNELIA.Lib.ControlBase))
        MyBase.Refresh()

    End Sub
#End Region

#Region "Control Commands"
    Public Sub SendControlToBack() Implements ICustomControl.SendControlToBack
        Me.SendToBack()
    End Sub

    Public Sub BringControlToFront() Implements ICustomControl.BringControlToFront
        Me.BringToFront()
    End Sub

    ''' <summary>
    ''' This control computes no position itself. The host handling CenterHorizontally or
    ''' CenterVertically decides where it goes.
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
#End Region

    ''' <summary>
    ''' The field initializer runs before the constructor body, so the handler exists when New
    ''' attaches RefreshControl.
    ''' </summary>
    Private WithEvents mCommonHandler As ControlCommonHandler = New ControlCommonHandler()
    Private mCustomObject As CALNELIA.Lib.Display.CustomDateFieldObject
    ''' <summary>
    ''' Passes the handler's own sender and arguments on unchanged.
    ''' </summary>
    Public Sub RefreshControl(ByVal Sender As Object, ByVal e As System.EventArgs) Implements ICustomControl.RefreshControl

        'Refresh a control exernally
        RaiseEvent RefreshParent(Sender, e)

    End Sub

#Region " Control Specific Events "
    ''' <summary>
    ''' The new object takes the control's current bounds, so a freshly placed control keeps its
    ''' size and position when the properties dialog opens.
    ''' </summary>
    Private Sub PopulateTagWithNewObject() Implements ICustomControl.PopulateTagWithNewObject

        mCustomObject = CALNELIA.Lib.Display.CustomDateFieldObject.CreateObject
        With mCustomObject
            .WidthSize = Me.Width
            .HeightSize = Me.Height
            .TopLocation = Me.Top
            .LeftLocation = Me.Left
        End With

        Me.Tag = mCustomObject
        'Display the Properties dialog for the object
        ModifyProperties()

    End Sub
#End Region

End Class
End Namespace
