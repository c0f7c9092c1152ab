' Hosts a calculated field on a design surface as a text box whose size, position, text, font and
' visibility mirror a CustomCalculatedFieldObject kept in both Tag and mCustomObject.
' InitializeWithObject copies the object onto the control, and Refresh reruns it so edits made
' through the properties dialog become visible. Moves go to the shared ControlCommonHandler, whose
' RefreshControl event comes back out as RefreshParent. Centering and deletion are not done here:
' the control only raises events for its container to act on.
Namespace CALNELIA.Controls
Partial Public Class CustomCalculatedFieldControl
    Inherits System.Windows.Forms.TextBox
    Implements ICustomControl

#Region " Component Designer generated code "

    Public Event RefreshParent As EventHandler Implements ICustomControl.RefreshParent

    Public Event CenterHorizontally As ICustomControl.CenterHorizontallyEventHandler Implements ICustomControl.CenterHorizontally

    Public Event CenterVertically As ICustomControl.CenterVerticallyEventHandler Implements ICustomControl.CenterVertically

    Public Event Delete As ICustomControl.DeleteEventHandler Implements ICustomControl.Delete

#End Region


#Region " Variables "

    Private mCustomObject As CALNELIA.Lib.Display.CustomCalculatedFieldObject

#End Region

#Region " ICommon Implementations "

    Sub New()

        ' Created before InitializeComponent so that a Move raised during designer setup finds a
        ' handler rather than a null reference in the Move handler.
        mCommonHandler = New ControlCommonHandler

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        AddHandler mCommonHandler.RefreshControl, AddressOf RefreshControl
    End Sub

    Public Sub InitializeWithObject(ByVal CustomObject As CALNELIA.Lib.ControlBase) Implements ICustomControl.InitializeWithObject
        Me.Tag = CustomObject
        ' Tag is set first; the cast then throws if the object is a different ControlBase type.
        mCustomObject = CType(CustomObject, CALNELIA.Lib.Display.CustomCalculatedFieldObject)
        ' sets this controls properties and uses them values to place the object at the propper location
        With mCustomObject
            Me.Width = .WidthSize
            Me.Height = .HeightSize
            ' Setting the location raises Move, so HandleMove also runs during initialization.
            ' Left and Top are set at once, as a Move between them would save the old Top.
            Me.Location = New Point(.LeftLocation, .TopLocation)
            Me.Text = .LabelText
            Me.Font = .TextFieldFont
            Me.Visible = .IsVisible

        End With
    End Sub

    Public ReadOnly Property ToolBoxName() As String Implements ICustomControl.ToolBoxName
        Get
            Return "Calculated Field"
        End Get
    End Property

    Public ReadOnly Property ToolBoxDescription() As String Implements ICustomControl.ToolBoxDescription
        Get
            Return "Calculated Fields are an advanced type of field. They let you perform a calculation in a field instead of just displaying static data. For example, you might want sum a group of numeric fields to get a total, put a first and last name together to display the full name, or calculate sales tax on the value in a numeric field."
        End Get
    End Property

    Private WithEvents mCommonHandler As ControlCommonHandler
    Public ReadOnly Property CommonHandler() As ControlCommonHandler Implements ICustomControl.CommonHandler
        Get
            Return mCommonHandler
        End Get
    End Property

    Public ReadOnly Property ToolboxImage() As System.Drawing.Bitmap Implements ICustomControl.ToolboxImage
        Get
            Return My.Resources.Calculated_Field
        End Get
    End Property

    Private Sub CustomCalculatedField_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Move
        ' The handler decides what to do with the new position; this control only forwards itself.
        mCommonHandler.HandleMove(Me)
    End Sub

    Public Sub ModifyProperties() Implements ICustomControl.ModifyProperties
        ' The dialog gets the same object held in Tag, so Refresh below can only show changes that
        ' the dialog wrote into that object.
        Dim CalculatedFieldProperties As New CustomCalculatedFieldProperties(Me.Parent, Me.Tag)
        CalculatedFieldProperties.ShowDialog()

        ' Cancel leaves both the control and the parent untouched.
        If CalculatedFieldProperties.DialogResult = DialogResult.OK Then

            ' make the properties take effect in this control
            Me.Refresh()

            ' raise an event to refresh the parent
            RaiseEvent RefreshParent(Me, New EventArgs)
        End If
        ' A form shown modally is not disposed when it closes, so it is released here explicitly.
        CalculatedFieldProperties.Dispose()

    End Sub

    ''' <summary>
    ''' Repaints, then reapplies the Tag object, which also sets Location and so raises Move again.
    ''' </summary>
    Public Overrides Sub Refresh()
        MyBase.Refresh()
        ' initialize this object with the TAG so that we can reflect what we changed we may have changed
        InitializeWithObject(Me.Tag)

    End Sub

    Public Sub SendControlToBack() Implements ICustomControl.SendControlToBack
        Me.SendToBack()
    End Sub

    Public Sub BringControlToFront() Implements ICustomControl.BringControlToFront
        Me.BringToFront()
    End Sub

    Public Sub CenterControlHorizontally() Implements ICustomControl.CenterControlHorizontally
        ' No arguments are passed; the container must know which control raised the event.
        RaiseEvent CenterHorizontally()
    End Sub

    Public Sub CenterControlVertically() Implements ICustomControl.CenterControlVertically
        RaiseEvent CenterVertically()
    End Sub

    Public Sub DeleteControl() Implements ICustomControl.DeleteControl
        RaiseEvent Delete()
    End Sub

    Public Sub RefreshControl(ByVal Sender As Object, ByVal e As System.EventArgs) Implements ICustomControl.RefreshControl
        ' Forwards the original sender, not this control, so listeners see the object that raised
        ' the refresh.
        RaiseEvent RefreshParent(Sender, e)

    End Sub

    ''' <summary>
    ''' Private, so reachable only through the ICustomControl interface.
    ''' </summary>
    Private Sub PopulateTagWithNewObject() Implements ICustomControl.PopulateTagWithNewObject
        ' The new object takes size, position and text from the control; font and visibility are
        ' left for the dialog to set.
        mCustomObject = CALNELIA.Lib.Display.CustomCalculatedFieldObject.CreateObject
        With mCustomObject
            .WidthSize = Me.Width
            .HeightSize = Me.Height
            .TopLocation = Me.Top
            .LeftLocation = Me.Left
            .LabelText = Me.Text
        End With

        Me.Tag = mCustomObject
        ' Tag already holds the new object, so it stays even if the dialog is cancelled.
        ModifyProperties()
    End Sub

#End Region

End Class
End Namespace
