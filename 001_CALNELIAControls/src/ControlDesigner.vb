' Gives the custom controls their design-surface behaviour: a default action and a right-click
' menu. Each handler casts the designed control to ICustomControl and calls one of its methods, so
' the control does the work. A control that does not implement ICustomControl makes these casts
' throw InvalidCastException. The class also declares the IComponentChangeService events and
' methods.
Imports System.Windows.Forms.Design
Imports System.Windows.Forms.Design.Behavior
Imports System.ComponentModel.Design

Namespace CALNELIA.Controls
Class ControlDesigner
    Inherits System.Windows.Forms.Design.ControlDesigner
    Implements System.ComponentModel.Design.IComponentChangeService

    ''' <summary>
    ''' Triggered when someone clicks on the control in the design surface.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub DoDefaultAction()
        ' The default action and the "Modify Object Properties" menu item both reach the same
        ' ModifyProperties call. On the custom button, that call opens the properties dialog and
        ' refreshes the control after OK.
        CType(MyBase.Control, ICustomControl).ModifyProperties()
    End Sub

    ''' <summary>
    ''' Handles right-click events on the control in the design surface.
    ''' </summary>
    ''' <param name="x"></param>
    ''' <param name="y"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub OnContextMenu(ByVal x As Integer, ByVal y As Integer)
        ' A new menu is built on each right-click, so the items and their handlers are always
        ' bound to the current control.
        Dim cm As New ContextMenu
        Dim drPoint As New Point

        cm.MenuItems.Add("Bring To Front", AddressOf Me.OnBringToFront)
        cm.MenuItems.Add("Send To Back", AddressOf Me.OnSendToBack)
        cm.MenuItems.Add("Center Horizontally", AddressOf Me.OnCenterHorizontally)
        cm.MenuItems.Add("Center Vertically", AddressOf Me.OnCenterVertically)
        ' A "-" caption makes this item a separator line between the layout items and the edit
        ' items.
        cm.MenuItems.Add("-")
        cm.MenuItems.Add("Modify Object Properties", AddressOf Me.OnModifyProperties)
        cm.MenuItems.Add("Delete", AddressOf Me.OnDeleteControl)

        ' The x and y of the click are not used. The menu opens at the control's top-right corner
        ' in the control's own coordinates. For a control 120 pixels wide, it opens at (120, 0).
        drPoint = New Point(MyBase.Control.Width, 0)
        cm.Show(MyBase.Control, drPoint)
    End Sub

#Region "Menu Methods"
    Private Sub OnBringToFront(ByVal sender As Object, ByVal e As EventArgs)
        CType(MyBase.Control, ICustomControl).BringControlToFront()
    End Sub

    Private Sub OnSendToBack(ByVal sender As Object, ByVal e As EventArgs)
        CType(MyBase.Control, ICustomControl).SendControlToBack()
    End Sub

    Private Sub OnCenterHorizontally(ByVal sender As Object, ByVal e As EventArgs)
        ' The designer does not move the control here. On the custom button, this raises
        ' CenterHorizontally, so the control's container must handle that event to do the
        ' centering.
        CType(MyBase.Control, ICustomControl).CenterControlHorizontally()
    End Sub

    Private Sub OnCenterVertically(ByVal sender As Object, ByVal e As EventArgs)
        CType(MyBase.Control, ICustomControl).CenterControlVertically()
    End Sub

    Private Sub OnModifyProperties(ByVal sender As Object, ByVal e As EventArgs)
        CType(MyBase.Control, ICustomControl).ModifyProperties()
    End Sub

    Private Sub OnDeleteControl(ByVal sender As Object, ByVal e As EventArgs)
        ' The designer does not remove the component itself. On the custom button, this only
        ' raises Delete for the container to handle.
        CType(MyBase.Control, ICustomControl).DeleteControl()
    End Sub
#End Region

#Region "Event Methods"
    ''' <summary>
    ''' Implementing IComponentChangeService because we need to know when
    ''' the properties on the component have changed so that we can 
    ''' redraw the control.
    ''' </summary>
    ''' <remarks></remarks>
    Public Event ComponentAdded As System.ComponentModel.Design.ComponentEventHandler Implements System.ComponentModel.Design.IComponentChangeService.ComponentAdded
    Public Event ComponentAdding As System.ComponentModel.Design.ComponentEventHandler Implements System.ComponentModel.Design.IComponentChangeService.ComponentAdding
    Public Event ComponentChanged As System.ComponentModel.Design.ComponentChangedEventHandler Implements System.ComponentModel.Design.IComponentChangeService.ComponentChanged
    Public Event ComponentChanging As System.ComponentModel.Design.ComponentChangingEventHandler Implements System.ComponentModel.Design.IComponentChangeService.ComponentChanging
    Public Event ComponentRemoved As System.ComponentModel.Design.ComponentEventHandler Implements System.ComponentModel.Design.IComponentChangeService.ComponentRemoved
    Public Event ComponentRemoving As System.ComponentModel.Design.ComponentEventHandler Implements System.ComponentModel.Design.IComponentChangeService.ComponentRemoving
    Public Event ComponentRename As System.ComponentModel.Design.ComponentRenameEventHandler Implements System.ComponentModel.Design.IComponentChangeService.ComponentRename

#End Region

#Region "Event Triggered Methods"
    Public Sub OnComponentChanged(ByVal component As Object, ByVal member As System.ComponentModel.MemberDescriptor, ByVal oldValue As Object, ByVal newValue As Object) Implements IComponentChangeService.OnComponentChanged

    End Sub
    Public Sub OnComponentChanging(ByVal component As Object, ByVal member As System.ComponentModel.MemberDescriptor) Implements IComponentChangeService.OnComponentChanging

    End Sub
#End Region
End Class
End Namespace
