' Provides the toolbox entry for the Pointer, the tool for selecting objects on the display,
' through the ICustomControl interface. Its name, description and image are fixed values. The
' interface's action methods have empty bodies, so calling them leaves this control unchanged. It
' exposes one ControlCommonHandler created with the instance.
Imports CALNELIA.Interfaces
Imports CALNELIA.Lib

Namespace CALNELIA.Controls
Partial Public Class CustomPointerControl
    Inherits System.Windows.Forms.UserControl
    Implements ICustomControl


#Region "Events"
    ''' <summary>
    ''' Declared to satisfy ICustomControl.
    ''' </summary>
    Public Event RefreshParent As System.EventHandler Implements ICustomControl.RefreshParent
    Public Event CenterHorizontally() Implements ICustomControl.CenterHorizontally
    Public Event CenterVertically() Implements ICustomControl.CenterVertically
    Public Event Delete() Implements ICustomControl.Delete
#End Region


#Region "Members"
    ''' <summary>
    ''' Created with the control and kept for its lifetime, so CommonHandler returns the same
    ''' instance on every call.
    ''' </summary>
    Private mCommonHandler As New ControlCommonHandler
#End Region


    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub


#Region "Properties"
    ''' <summary>
    ''' Fixed text and image; no instance state affects what the toolbox shows.
    ''' </summary>
    Public ReadOnly Property ToolBoxName() As String Implements ICustomControl.ToolBoxName
        Get
            Return "Pointer"
        End Get
    End Property

    Public ReadOnly Property ToolBoxDescription() As String Implements ICustomControl.ToolBoxDescription
        Get
            Return "Use the Pointer when you want to select objects on the display."
        End Get
    End Property


    Public ReadOnly Property ToolboxImage() As System.Drawing.Bitmap Implements ICustomControl.ToolboxImage
        Get
            Return My.Resources.Pointer
        End Get
    End Property

    Public ReadOnly Property CommonHandler() As ControlCommonHandler Implements ICustomControl.CommonHandler
        Get
            Return mCommonHandler
        End Get
    End Property
#End Region
#Region "Methods"

    Public Sub ModifyProperties() Implements ICustomControl.ModifyProperties


    End Sub

    ''' <summary>
    ''' The object passed in is not stored or read.
    ''' </summary>
    Public Sub InitializeWithObject(ByVal CustomObject As ControlBase) Implements ICustomControl.InitializeWithObject


    End Sub

    Public Sub PopulateTagWithNewObject() Implements ICustomControl.PopulateTagWithNewObject


    End Sub

    Public Sub SendControlToBack() Implements ICustomControl.SendControlToBack


    End Sub

    Public Sub BringControlToFront() Implements ICustomControl.BringControlToFront


    End Sub

    Public Sub CenterControlHorizontally() Implements ICustomControl.CenterControlHorizontally


    End Sub

    Public Sub CenterControlVertically() Implements ICustomControl.CenterControlVertically


    End Sub

    Public Sub DeleteControl() Implements ICustomControl.DeleteControl


    End Sub

    Public Sub RefreshControl(ByVal Sender As Object, ByVal e As System.EventArgs) Implements ICustomControl.RefreshControl


    End Sub
#End Region

End Class
End Namespace
