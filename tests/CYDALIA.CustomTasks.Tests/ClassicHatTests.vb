Imports System.IO

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class ClassicHatTests
    <Fact>
    Public Sub TheSizeTypedMakesTheGridAndASecondRunStartsFromIt()
        ' GetTempFileName creates the file, so deleting it leaves a fresh path with no saved state
        ' until the first run writes there.
        Dim state As String = Path.GetTempFileName()
        File.Delete(state)
        Dim output As String = Run(New ClassicHat(), NewConsumer(Nothing), state,
            Sub(form)
                Find(form, "txtSize").Text = "3"
                Press(form, "btnOK")
            End Sub)
        ' A typed size of 3 sets both loop bounds to -3 and 3, stepped by .5.
        Assert.Contains("do x = -3 to 3 by .5;" & vbLf & "do y = -3 to 3 by .5;", output)

        Dim shown As String = Nothing
        output = Run(New ClassicHat(), NewConsumer(Nothing), state,
            Sub(form)
                ' The text is read before cancelling, because it is what the second run restored
                ' from the state file.
                shown = Find(form, "txtSize").Text
                Press(form, "btnCancel")
            End Sub)
        Assert.Equal("3", shown)
        Assert.Contains("cancelled", output)
    End Sub
End Class
