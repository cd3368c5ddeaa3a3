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

    ''' <summary>Runs the task as TaskHost does; drive gets the task's dialog. Returns what the host printed.</summary>
    Public Function Run(ByVal task As ISASTaskAddIn, ByVal consumer As Consumer, ByVal stateFile As String, ByVal driveForm As Action(Of Form)) As String
        Dim output As New StringWriter()
        Dim stdout As TextWriter = Console.Out
        Console.SetOut(output)
        Try
            Drive(Function() TaskHost.Program.Run(task, consumer, stateFile), driveForm)
        Finally
            Console.SetOut(stdout)
        End Try
        Return output.ToString().Replace(vbCrLf, vbLf)
    End Function

    ''' <summary>Calls show; the first window it opens goes to drive, later ones are noted in Opened and closed.</summary>
    Public Function Drive(Of T)(ByVal show As Func(Of T), ByVal driveForm As Action(Of Form)) As T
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
                        f.Close()
                    Next
                End If
                For Each f As Form In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Visible AndAlso Not seen.Contains(x)).ToList()
                    seen.Add(f)
                    If seen.Count > 1 Then
                        Opened.Add(f.Text)
                        f.Close()
                        Continue For
                    End If
                    Try
                        driveForm(f)
                    Catch e As Exception
                        failure = e
                        f.Close()
                    End Try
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
End Module
