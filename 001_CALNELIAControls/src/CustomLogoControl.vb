' A picture control for a design surface that shows a logo object's background image at the
' object's stored size and position, and hands editing to a modal properties dialog. The logo
' object is kept both in a field and in Tag. InitializeWithObject copies the object's geometry,
' size mode and image onto the control, and the overridden Refresh rereads Tag through it, so a
' change made in the dialog appears once Refresh runs. Centring and deletion are not done here but
' raised as events for the hosting container. Refresh requests from the shared common handler are
' passed up as RefreshParent.
Imports System.ComponentModel
Imports CALNELIA.Interfaces
Imports CALNELIA.Controls

Namespace CALNELIA.Controls
<Designer(GetType(CALNELIA.Controls.ControlDesigner))> _
Public Class CustomLogoControl
    Implements ICustomControl

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' The WithEvents field is created by its initializer before this body runs, so the handler
        ' can be attached here. Each RefreshControl from the common handler then comes back out as
        ' RefreshParent with the same sender.
        AddHandler mCommonHandler.RefreshControl, AddressOf RefreshControl

        'Add any initialization after the InitializeComponent() call

    End Sub

    Public Event RefreshParent As System.EventHandler Implements ICustomControl.RefreshParent
    Public Event CenterHorizontally() Implements ICustomControl.CenterHorizontally
    Public Event CenterVertically() Implements ICustomControl.CenterVertically
    Public Event Delete() Implements ICustomControl.Delete
    Private WithEvents mCommonHandler As New ControlCommonHandler
    Private mCustomObject As CALNELIA.Lib.Display.CustomLogoObject

    ''' <summary>
    ''' The parameter is typed as the base class but is stored in a logo-object field, so an
    ''' argument of another ControlBase type fails at this assignment.
    ''' </summary>
    Public Sub InitializeWithObject(ByVal CustomObject As CALNELIA.Lib.ControlBase) Implements ICustomControl.InitializeWithObject

        mCustomObject = CustomObject
        MyBase.Tag = mCustomObject
        With mCustomObject
            Width = .WidthSize
            Height = .HeightSize
            ' Left and Top are set at once, as a Move between them would save the old Top.
            Location = New Point(.LeftLocation, .TopLocation)
            SizeMode = mCustomObject.SizeMode
            Image = mCustomObject.BackgroundImage
        End With
    End Sub
    Public ReadOnly Property ToolBoxName() As String Implements ICustomControl.ToolBoxName
        Get
            Return "Logo"
        End Get
    End Property
    Public ReadOnly Property ToolBoxDescription() As String Implements ICustomControl.ToolBoxDescription
        Get
            Return "The Logo tool lets you decorate your display by adding pictures, such as your logo, to the background of the display. These pictures will appear for every record in the display. You can also use it to draw lines, boxes, and place any other graphical elements on your display. Database Oasis comes with a selection of sample graphics for use with this tool in the \templates\graphics folder under your installation path " + Environment.NewLine + """c:\program files\database oasis""" + " by default."""
        End Get
    End Property
    Public ReadOnly Property CommonHandler() As ControlCommonHandler Implements ICustomControl.CommonHandler
        Get
            Return mCommonHandler
        End Get
    End Property
    ''' <summary>
    ''' Every move of the control, whether by drag or by setting Location, is passed to the common
    ''' handler along with this control.
    ''' </summary>
    Private Sub CustomLogoField_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Move
        mCommonHandler.HandleMove(Me)
    End Sub
    Public Sub ModifyProperties() Implements ICustomControl.ModifyProperties
        ' The dialog gets the same object that sits in Tag, not a copy. It writes to that object
        ' only when OK is pressed, so Cancel leaves the object as it was.
        Dim PropertiesForm As New CustomLogoControlProperties(CType(Me.Tag, CALNELIA.Lib.Display.CustomLogoObject))
        PropertiesForm.ShowDialog()
        If PropertiesForm.DialogResult = DialogResult.OK Then
            ' Refresh rereads the just-edited object from Tag before repainting, and the parent is
            ' then told to redraw.
            Me.Refresh()
            RaiseEvent RefreshParent(Me, New System.EventArgs)
        End If
        PropertiesForm.Dispose()
    End Sub
    Public Overrides Sub Refresh()
        InitializeWithObject(CType(Me.Tag, CALNELIA.Lib.ControlBase))
        MyBase.Refresh()

    End Sub
    Public Sub SendControlToBack() Implements ICustomControl.SendControlToBack
        Me.SendToBack()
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

    Public Sub RefreshControl(ByVal Sender As Object, ByVal e As System.EventArgs) Implements ICustomControl.RefreshControl
        RaiseEvent RefreshParent(Sender, e)
    End Sub

    ''' <summary>
    ''' A newly placed logo gets a fresh object built from the control's current bounds and text,
    ''' and the properties dialog opens at once. Because that object has no image yet, the dialog
    ''' offers no Cancel.
    ''' </summary>
    Private Sub ICustomControl_PopulateTagWithNewObject() Implements ICustomControl.PopulateTagWithNewObject
        mCustomObject = CALNELIA.Lib.Display.CustomLogoObject.CreateObject
        With mCustomObject
            .WidthSize = Width
            .HeightSize = Height
            .TopLocation = Top
            .LeftLocation = Left
            .LabelText = Text
        End With
        Me.Tag = mCustomObject
        Me.ModifyProperties()
    End Sub

    Public ReadOnly Property ToolboxImage() As System.Drawing.Bitmap Implements ICustomControl.ToolboxImage
        Get
            Return My.Resources.Logo
        End Get
    End Property

End Class
End Namespace
