' Defines what each custom control must offer: setup from a ControlBase object, layering,
' centering, property editing and deletion commands, a ControlCommonHandler, and a toolbox name,
' description and image. Its events notify subscribers of centering, deletion and refresh.
Imports System.Drawing
Imports System.Windows.Forms
Imports CALNELIA.Lib
Imports CALNELIA.Lib.Common

Namespace CALNELIA.Controls
Public Interface ICustomControl

    Event CenterHorizontally()

    Event CenterVertically()

    Event Delete()

    Event RefreshParent As EventHandler

    Sub InitializeWithObject(ByVal CustomObject As ControlBase)

    Sub SendControlToBack()

    Sub BringControlToFront()

    Sub CenterControlHorizontally()

    Sub CenterControlVertically()

    Sub ModifyProperties()

    Sub DeleteControl()

    ''' <summary>
    ''' The signature matches EventHandler, so this method can be attached directly as an event
    ''' handler.
    ''' </summary>
    Sub RefreshControl(ByVal Sender As Object, ByVal e As EventArgs)

    Sub PopulateTagWithNewObject()

    ReadOnly Property CommonHandler() As ControlCommonHandler

    ReadOnly Property ToolBoxName() As String

    ReadOnly Property ToolBoxDescription() As String

    ReadOnly Property ToolboxImage() As Bitmap

End Interface

End Namespace
