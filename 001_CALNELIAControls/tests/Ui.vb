Imports System.Runtime.ExceptionServices
Imports CALNELIA.Controls
Imports CALNELIA.Lib

' The forms share one X display and one message loop at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What a step does once the window titled Title is the newest open modal window.
''' </summary>
Friend Class WindowStep
    Friend ReadOnly Title As String
    Friend ReadOnly Act As Action(Of Form)

    Friend Sub New(ByVal title As String, ByVal act As Action(Of Form))
        Me.Title = title
        Me.Act = act
    End Sub
End Class

''' <summary>
''' Plays the user's part in the modal windows that a call opens. One step runs per timer tick,
''' inside the open window's own message loop; buttons are pressed by posted clicks, so a click
''' that opens another window does not hold the steps up.
''' </summary>
Friend Module Ui

    Friend Function Upon(ByVal title As String, ByVal act As Action(Of Form)) As WindowStep
        Return New WindowStep(title, act)
    End Function

    ''' <summary>
    ''' Runs start and the steps. A failed step, or a window that no step waits for, is closed so
    ''' that the failure is reported instead of a hang.
    ''' </summary>
    Friend Sub Drive(ByVal start As Action, ByVal ParamArray steps() As WindowStep)
        Dim pending As New Queue(Of WindowStep)(steps)
        Dim failure As Exception = Nothing
        Dim waited As Integer
        Using timer As New Timer With {.Interval = 30}
            AddHandler timer.Tick,
                Sub()
                    Dim window As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Modal AndAlso f.Visible)
                    If window Is Nothing Then Exit Sub
                    If failure Is Nothing AndAlso pending.Count > 0 AndAlso window.Text = pending.Peek().Title Then
                        waited = 0
                        Try
                            pending.Dequeue().Act(window)
                        Catch ex As Exception
                            failure = ex
                        End Try
                    Else
                        waited += 1
                    End If
                    If failure IsNot Nothing OrElse waited > 100 Then window.Close()
                End Sub
            timer.Start()
            start()
            timer.Stop()
        End Using
        If failure IsNot Nothing Then ExceptionDispatchInfo.Capture(failure).Throw()
        Assert.True(pending.Count = 0, "No window came: " & String.Join(", ", pending.Select(Function(s) s.Title)))
    End Sub

    ''' <summary>Presses a button as a user does: nothing happens while it is disabled.</summary>
    Friend Sub Click(ByVal window As Form, ByVal name As String)
        window.BeginInvoke(New MethodInvoker(AddressOf Find(Of Button)(window, name).PerformClick))
    End Sub

    Friend Function Find(Of T As Control)(ByVal window As Control, ByVal name As String) As T
        Return CType(window.Controls.Find(name, True).Single(), T)
    End Function

    Friend Function All(Of T As Control)(ByVal parent As Control) As List(Of T)
        Dim found As New List(Of T)
        For Each child As Control In parent.Controls
            If TypeOf child Is T Then found.Add(CType(child, T))
            found.AddRange(All(Of T)(child))
        Next
        Return found
    End Function

    ''' <summary>
    ''' Edits the element in its dialog and presses OK, then checks; then opens the dialog again,
    ''' changes every text and tick in it and presses Cancel, and the same check must still hold.
    ''' </summary>
    Friend Sub OkThenCancel(ByVal element As ICustomControl, ByVal title As String, ByVal edit As Action(Of Form), ByVal check As Action)
        Drive(AddressOf element.ModifyProperties, Upon(title,
            Sub(f)
                edit(f)
                Click(f, "btnOK")
            End Sub))
        check()
        Drive(AddressOf element.ModifyProperties, Upon(title,
            Sub(f)
                For Each box As TextBox In All(Of TextBox)(f)
                    box.Text = "Cancelled"
                Next
                For Each tick As CheckBox In All(Of CheckBox)(f)
                    tick.Checked = Not tick.Checked
                Next
                Click(f, "btnCancel")
            End Sub))
        check()
    End Sub

    Friend Function Placed(Of T As ControlBase)(ByVal CustomObject As T, ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer) As T
        CustomObject.LeftLocation = x
        CustomObject.TopLocation = y
        CustomObject.WidthSize = width
        CustomObject.HeightSize = height
        Return CustomObject
    End Function
End Module
