Imports System.IO
Imports CYDALIA.CustomTasks.CYDALIA.Compare

Public Class CompareTests
    ''' <summary>
    ''' The variable is selected first, then the role, and only then is Assign pressed, with both
    ''' selections in place.
    ''' </summary>
    Private Shared Sub Assign(ByVal form As Form, ByVal variable As String, ByVal role As String)
        Choose(form, "lstVariables", variable)
        Choose(form, "cmbRoles", role)
        Press(form, "btnAssign")
    End Sub

    <Fact>
    Public Sub TwoAssignedColumnsGiveProcCompareAndComeBackFromTheState()
        Dim state As String = Path.GetTempFileName()
        File.Delete(state)
        ' The flag starts True, so a False result shows the button really was read as disabled
        ' with one column assigned.
        Dim okWithOne As Boolean = True
        Dim output As String = Run(New Compare(), NewConsumer("Local:SASHELP.CLASS"), state,
            Sub(form)
                Assign(form, "Height", "Reference column")
                okWithOne = Find(form, "btnOK").Enabled
                Assign(form, "Weight", "Compare with")
                CType(Find(form, "chkAllStats"), CheckBox).Checked = True
                CType(Find(form, "chkVerboseOutput"), CheckBox).Checked = False
                Press(form, "btnOK")
            End Sub)

        Assert.False(okWithOne)
        ' Unchecking verbose output yields BRIEFSUMMARY and checking all statistics yields
        ' ALLSTATS. Height becomes the VAR column and Weight the WITH column.
        Assert.Contains("PROC COMPARE DATA=SASHELP.CLASS" & vbLf & " BRIEFSUMMARY" & vbLf & " ALLSTATS" & vbLf &
                        " ;VAR Height;" & vbLf & "WITH Weight;" & vbLf & "RUN;", output)
        ' No further window opened for two numeric columns.
        Assert.Empty(Opened)

        Dim shown As String() = Nothing
        Run(New Compare(), NewConsumer("Local:SASHELP.CLASS"), state,
            Sub(form)
                ' The role lists are found by their role texts used as control names, and the
                ' reference list comes first.
                shown = Items(form, "Reference column").Concat(Items(form, "Compare with")).ToArray()
                Press(form, "btnCancel")
            End Sub)
        Assert.Equal({"Height", "Weight"}, shown)
    End Sub

    <Fact>
    Public Sub ACharacterAndANumericColumnAreMismatched()
        Dim output As String = Run(New Compare(), NewConsumer("Local:SASHELP.CLASS"), Nothing,
            Sub(form)
                Assign(form, "Name", "Reference column")
                Assign(form, "Age", "Compare with")
                Press(form, "btnOK")
            End Sub)

        ' Drive noted the mismatch message and closed it, and the code is still produced.
        Assert.Equal({"Mismatched column types"}, Opened)
        Assert.Contains(" ;VAR Name;" & vbLf & "WITH Age;", output)
    End Sub
End Class
