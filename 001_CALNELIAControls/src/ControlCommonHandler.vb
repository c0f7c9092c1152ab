Imports System.Drawing
Imports System.Windows.Forms

Namespace CALNELIA.Controls
''' <summary>
''' Keeps a control inside its parent's client area and copies its final size and position into the
''' object held in Tag.
''' </summary>
Public Class ControlCommonHandler

    ''' <summary>
    ''' Event that gets raised that notifies the parent container that the
    ''' control or child control(s) have been moved and a refresh is required.
    ''' </summary>
    ''' <remarks></remarks>
    Public Event RefreshControl As EventHandler

#Region "Event Method"
    ''' <summary>
    ''' Handles the Move event to set the object size and location for resize events.
    ''' </summary>
    ''' <param name="MovingControl">There are different controls for Label-base and 
    ''' non-Label-base so this signature should stay ByRef, ByVal will try to 
    ''' plug a native .Net control type into this routine and it will then not have all
    ''' the properties needed for the correct functioning of this method.</param>
    ''' <remarks></remarks>
    Public Sub HandleMove(ByRef MovingControl As Control)
        Dim c As Control
        Dim co As CALNELIA.Lib.ControlBaseWithLabel

        ' A control with no container is neither clamped nor saved.
        If MovingControl.Parent Is Nothing Then
            Exit Sub
        End If

        c = MovingControl

        ' Each check makes one correction and exits without saving. A Left or Top assignment
        ' raises Move again, so the next pass continues the checks.
        Try
            'Handle resize
            If c.Width > c.Parent.ClientRectangle.Width And (c.Left + c.Width) > c.Parent.ClientRectangle.Width Then
                ' The width shrinks to fit. For example, with a client width of 400 and a Left of
                ' 100, the Width becomes 300.
                c.Width = c.Parent.ClientSize.Width - c.Left
                RaiseEvent RefreshControl(Nothing, Nothing)

                Exit Sub
            End If

            If (c.Left + c.Width) > c.Parent.ClientRectangle.Width Then
                ' Shifts the control left instead. For example, with a client width of 400 and a
                ' Width of 100, the Left becomes 300.
                c.Left = c.Parent.ClientRectangle.Width - c.Width
                RaiseEvent RefreshControl(Nothing, Nothing)

                Exit Sub
            End If

            'handle move
            ' A control on the edge itself is inside; it passes these checks and is saved.
            If c.Left < c.Parent.ClientRectangle.Left And c.Top < c.Parent.ClientRectangle.Top Then
                c.Top = c.Parent.ClientRectangle.Top
                c.Left = c.Parent.ClientRectangle.Left
                RaiseEvent RefreshControl(Nothing, Nothing)

                Exit Sub
            End If

            If c.Left < c.Parent.ClientRectangle.Left Then
                c.Left = c.Parent.ClientRectangle.Left
                RaiseEvent RefreshControl(Nothing, Nothing)

                Exit Sub
            End If

            If c.Top < c.Parent.ClientRectangle.Top Then
                c.Top = c.Parent.ClientRectangle.Top
                RaiseEvent RefreshControl(Nothing, Nothing)

                Exit Sub
            End If

            If c.Height > c.Parent.ClientRectangle.Height Then
                c.Height = c.Parent.ClientRectangle.Height
                RaiseEvent RefreshControl(Nothing, Nothing)

                Exit Sub
            End If

            If c.Top + c.Height > c.Parent.ClientRectangle.Height Then
                ' For example, with a client height of 300 and a Height of 80, the Top becomes
                ' 220.
                c.Top = c.Parent.ClientRectangle.Height - c.Height
                RaiseEvent RefreshControl(Nothing, Nothing)

                Exit Sub
            End If

            ' With no object to save into, only the refresh is signalled.
            If MovingControl.Tag Is Nothing Then
                RaiseEvent RefreshControl(Nothing, Nothing)

                Exit Sub
            End If

            If TypeOf c Is CALNELIA.Controls.CustomLabelControl And Not TypeOf c.Tag Is CALNELIA.Lib.Display.CustomLabelObject Then
                co = c.Tag

                co.LabelWidth = c.Width
                co.LabelHeight = c.Height
                co.LabelTop = c.Top
                co.LabelLeft = c.Left

                co = Nothing
            Else
                ' Tag is an Object, so these are late-bound. A tag without these members throws
                ' and ends in the empty Catch, and nothing is saved.
                c.Tag.WidthSize = c.Width
                c.Tag.HeightSize = c.Height
                c.Tag.LeftLocation = c.Left
                c.Tag.TopLocation = c.Top
            End If
        Catch ex As Exception

        End Try

    End Sub

#End Region
#Region "Properties"

#End Region

#Region "New"

#End Region

End Class
End Namespace
