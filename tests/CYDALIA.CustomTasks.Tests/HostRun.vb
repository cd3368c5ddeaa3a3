' Test helper: runs a task through the example host and drives the dialog it opens, as a user would.
Imports System.IO
Imports HostStandIn
Imports SAS.Shared.AddIns

Public Module HostRun
    ''' <summary>Titles of the further windows (message boxes, help) that opened while driving; each is closed.</summary>
    Public ReadOnly Opened As New List(Of String)

    Public Function NewConsumer(ByVal active As String) As Consumer
        Return New Consumer(Consumer.DefaultDataRoot, active)
    End Function

    ''' <summary>
    ''' Runs the task as TaskHost does; driveForm gets the task's dialog and then, in turn, the windows
    ''' opened from it. Returns what the host printed.
    ''' </summary>
    Public Function Run(ByVal task As ISASTaskAddIn, ByVal consumer As Consumer, ByVal stateFile As String, ByVal driveForm As Action(Of Form), ByVal ParamArray later() As Action(Of Form)) As String
        Dim output As New StringWriter()
        Dim stdout As TextWriter = Console.Out
        Console.SetOut(output)
        Try
            Drive(Function() TaskHost.Program.Run(task, consumer, stateFile), driveForm, later)
        Finally
            Console.SetOut(stdout)
        End Try
        Return output.ToString().Replace(vbCrLf, vbLf)
    End Function

    ''' <summary>
    ''' Calls show; the first window it opens goes to driveForm, later ones to the actions of later in
    ''' turn; when those run out, a window is noted in Opened and closed.
    ''' </summary>
    Public Function Drive(Of T)(ByVal show As Func(Of T), ByVal driveForm As Action(Of Form), ByVal ParamArray later() As Action(Of Form)) As T
        Dim actions As New Queue(Of Action(Of Form))(later)
        Opened.Clear()
        Dim seen As New List(Of Form)
        Dim failure As Exception = Nothing
        Dim ticks As Integer = 0
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick,
            Sub()
                ticks += 1
                If ticks > 600 Then
                    If failure Is Nothing Then failure = New TimeoutException("The dialog was not closed.")
                    For Each f As Form In seen
                        f.DialogResult = DialogResult.Cancel
                    Next
                End If
                For Each f As Form In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Visible AndAlso Not seen.Contains(x)).ToList()
                    seen.Add(f)
                    Dim action As Action(Of Form) = If(seen.Count = 1, driveForm, If(actions.Count > 0, actions.Dequeue(), Nothing))
                    If action Is Nothing Then
                        Opened.Add(f.Text)
                        f.Close()
                        Continue For
                    End If
                    ' Run outside the tick, so that the timer goes on while the action opens another window.
                    Dim form As Form = f
                    form.BeginInvoke(CType(
                        Sub()
                            Try
                                action(form)
                            Catch e As Exception
                                failure = e
                                form.DialogResult = DialogResult.Cancel
                            End Try
                        End Sub, MethodInvoker))
                Next
            End Sub
        timer.Start()
        Try
            Dim result As T = show()
            If failure IsNot Nothing Then Throw failure
            Return result
        Finally
            timer.Dispose()
        End Try
    End Function

    Public Function Find(ByVal form As Control, ByVal name As String) As Control
        Return form.Controls.Find(name, True).Single()
    End Function

    Public Sub Press(ByVal form As Control, ByVal button As String)
        CType(Find(form, button), Button).PerformClick()
    End Sub

    ''' <summary>Selects the item whose text is given in a list or combo box.</summary>
    Public Sub Choose(ByVal form As Control, ByVal list As String, ByVal item As String)
        Dim control As Object = Find(form, list)
        Dim index As Integer = control.FindStringExact(item)
        If index < 0 Then Throw New ArgumentException(item & " is not in " & list)
        control.SelectedIndex = index
    End Sub

    ''' <summary>The texts of the items of a list or combo box.</summary>
    Public Function Items(ByVal form As Control, ByVal list As String) As String()
        Dim control As Object = Find(form, list)
        Return CType(control.Items, IList).Cast(Of Object)().Select(Function(i) i.ToString()).ToArray()
    End Function
End Module
