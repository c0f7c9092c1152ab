' Label control that the designer places on a display and binds to a data object held in Tag.
' InitializeWithObject copies the object's text, size, position and font into the control, and
' Refresh re-runs it so that edits made in a properties dialog appear on screen. ModifyProperties
' picks that dialog by the object's type name and raises RefreshParent when the dialog returns OK.
' Centering and deletion are only relayed as events for the host to act on, and refresh requests
' from the shared ControlCommonHandler are forwarded the same way.
Namespace CALNELIA.Controls
<System.ComponentModel.Designer(GetType(CALNELIA.Controls.ControlDesigner))> _
Partial Public Class CustomLabelControl
    Inherits System.Windows.Forms.Label
    Implements ICustomControl

#Region "OBJECTS"

    ''' <summary>
    ''' Holds the same object as Tag; both are set together in InitializeWithObject and
    ''' PopulateTagWithNewObject.
    ''' </summary>
    Private mCustomObject As Object
    Private WithEvents mCommonHandler As New ControlCommonHandler

#End Region

#Region "EVENTS"

    Public Event RefreshParent(ByVal sender As Object, ByVal e As System.EventArgs) Implements ICustomControl.RefreshParent
    Public Event CenterHorizontally() Implements ICustomControl.CenterHorizontally
    Public Event CenterVertically() Implements ICustomControl.CenterVertically
    Public Event Delete() Implements ICustomControl.Delete
#End Region

#Region "CONSTRUCTORS"

    Public Sub New()
        InitializeComponent()
        ' RefreshControl has no Handles clause, so this line is what routes the common handler's
        ' RefreshControl event out as RefreshParent.
        AddHandler mCommonHandler.RefreshControl, AddressOf RefreshControl
    End Sub

#End Region

#Region "PROPERTIES"

    Public Sub InitializeWithObject(ByVal CustomObject As CALNELIA.Lib.ControlBase) Implements ICustomControl.InitializeWithObject
        'Set the tag for this particular control to the object that
        'was passed to us.  This will be used to fill the properties
        'window with the basic properties of the base class, in
        'addition to those of the class that is inheriting the base
        Me.Tag = CustomObject
        mCustomObject = CustomObject

        'Is this object a subclass of the base class that this control
        'is based on.  
        If CustomObject.GetType.IsSubclassOf(GetType(CALNELIA.Lib.ControlBaseWithLabel)) Then
            'This object is actually a subclass of 
            'the base class on which this control was built
            'Populate the properties of the control directly
            'from the properties of the base class.

            Dim lvCustomObject As CALNELIA.Lib.ControlBaseWithLabel = _
                    CType(CustomObject, CALNELIA.Lib.ControlBaseWithLabel)

            ' Objects deriving from ControlBaseWithLabel keep separate label values, so the Label*
            ' properties are used here, and only this branch sets Visible. IsSubclassOf excludes
            ' the base type itself, so an object whose type is exactly ControlBaseWithLabel falls
            ' through to the next test.
            Text = lvCustomObject.LabelText
            Me.Width = lvCustomObject.LabelWidth
            Me.Height = lvCustomObject.LabelHeight
            ' Left and Top are set at once, as a Move between them would save the old Top.
            Me.Location = New Point(lvCustomObject.LabelLeft, lvCustomObject.LabelTop)
            Me.Font = lvCustomObject.LabelFont
            Me.Visible = lvCustomObject.LabelVisible

        ElseIf CustomObject.GetType Is GetType(CALNELIA.Lib.Display.CustomLabelObject) Then
            ' The type is compared with Is, so only the exact type CustomLabelObject is matched;
            ' any other type reaching this point throws.
            Dim lvCustomObject As CALNELIA.Lib.Display.CustomLabelObject = _
                    CType(CustomObject, CALNELIA.Lib.Display.CustomLabelObject)
            Text = lvCustomObject.Text
            Me.Width = lvCustomObject.WidthSize
            Me.Height = lvCustomObject.HeightSize
            Me.Location = New Point(lvCustomObject.LeftLocation, lvCustomObject.TopLocation)
            Me.Font = lvCustomObject.Font
        Else
            Throw New Exception("Unhandled type passed to CustomLabelControl")
        End If
    End Sub

    Public ReadOnly Property ToolBoxName() As String Implements ICustomControl.ToolBoxName
        Get
            Return "Label"
        End Get
    End Property

    Public ReadOnly Property ToolBoxDescription() As String Implements ICustomControl.ToolBoxDescription
        Get
            Return "The Label tool lets you put desriptive text on your display. This can be used to include a heading that describes sections of the display or to give special instructions."
        End Get
    End Property

    Public ReadOnly Property CommonHandler() As ControlCommonHandler Implements ICustomControl.CommonHandler
        Get
            Return mCommonHandler
        End Get
    End Property

    Public ReadOnly Property ToolboxImage() As System.Drawing.Bitmap Implements ICustomControl.ToolboxImage
        Get
            Return My.Resources.Label
        End Get
    End Property
#End Region

#Region "OTHER FUNCTIONS"

    ''' <summary>
    ''' Every move, including the Location assignment in InitializeWithObject, is passed to the
    ''' shared handler.
    ''' </summary>
    Private Sub CustomLabel_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Move
        mCommonHandler.HandleMove(Me)
    End Sub
#End Region

#Region "FUNCTIONS IMPLEMENTED FROM THE INTERFACE"

    ''' <summary>
    ''' The Select keys on the runtime type name of Tag, so a type that is not listed opens no
    ''' dialog and the method exits silently. Tag must already be set by InitializeWithObject or
    ''' PopulateTagWithNewObject, because Me.Tag.GetType fails on Nothing.
    ''' </summary>
    Public Sub ModifyProperties() Implements ICustomControl.ModifyProperties
        Dim lvFormToOpen As System.Windows.Forms.Form
        Select Case Me.Tag.GetType.Name
            Case "CustomCalculatedFieldObject"
                lvFormToOpen = New CustomCalculatedFieldProperties(Me.Parent, Me.Tag)
            Case "CustomListFieldObject"
                lvFormToOpen = New CustomListFieldProperties(Me.Tag)
            Case "CustomDateFieldObject"
                lvFormToOpen = New CustomDateFieldProperties(Me.Tag)
            Case "CustomLabelObject"
                lvFormToOpen = New CustomLabelProperties(Me.Tag)
            Case "CustomNoteFieldObject"
                lvFormToOpen = New CustomNoteFieldProperties(Me.Tag)
            Case "CustomNumericFieldObject"
                lvFormToOpen = New CustomNumericFieldProperties(Me.Tag)
            Case "CustomTextFieldObject"
                lvFormToOpen = New CustomStringDisplayProperties(Me.Tag)
            Case "CustomPictureFieldObject"
                lvFormToOpen = New CustomPictureFieldProperties(Me.Tag)
            Case Else
                Exit Sub
        End Select
        lvFormToOpen.ShowDialog()
        ' On OK, Refresh reloads this control from the edited object before the parent is told to
        ' redraw.
        If lvFormToOpen.DialogResult = System.Windows.Forms.DialogResult.OK Then
            Me.Refresh()
            RaiseEvent RefreshParent(Me, New System.EventArgs)
        End If
        ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here.
        lvFormToOpen.Dispose()
    End Sub

    ''' <summary>
    ''' Re-reading Tag first keeps the control in step with its object, so every caller of Refresh
    ''' also picks up changes made to the object.
    ''' </summary>
    Public Overrides Sub Refresh()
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
        RaiseEvent CenterHorizontally()
    End Sub

    Public Sub CenterControlVertically() Implements ICustomControl.CenterControlVertically
        RaiseEvent CenterVertically()
    End Sub

    Public Sub DeleteControl() Implements ICustomControl.DeleteControl
        RaiseEvent Delete()
    End Sub

    ''' <summary>
    ''' Passes refresh requests from the common handler on to RefreshParent listeners and keeps the
    ''' original sender.
    ''' </summary>
    Public Sub RefreshControl(ByVal Sender As Object, ByVal e As System.EventArgs) Implements ICustomControl.RefreshControl
        RaiseEvent RefreshParent(Sender, e)
    End Sub

    ''' <summary>
    ''' Builds a new object from the control's current geometry and text, stores it in Tag, then
    ''' opens its dialog. The type name then matches "CustomLabelObject" in ModifyProperties, so the
    ''' label dialog opens. The CType means CreateObject's result must derive from ControlBase.
    ''' </summary>
    Private Sub PopulateTagWithNewObject() Implements ICustomControl.PopulateTagWithNewObject
        mCustomObject = CALNELIA.Lib.Display.CustomLabelObject.CreateObject
        With CType(mCustomObject, CALNELIA.Lib.ControlBase)
            .WidthSize = Me.Width
            .HeightSize = Me.Height
            .TopLocation = Me.Top
            .LeftLocation = Me.Left
            .LabelText = Me.Text
        End With
        Me.Tag = mCustomObject

        'Allow them to modify the properties.
        Me.ModifyProperties()
    End Sub

#End Region


End Class
End Namespace
