Imports System.IO
Imports CYDALIA.CustomTasks.MergeData

Public Class MergeDataTests
    ''' <summary>
    ''' Returns the action for the table selector that AddDataButton opens. Passed after the main
    ''' action, these actions are handed out in order, one per selector window.
    ''' </summary>
    Private Shared Function SelectTable(ByVal library As String, ByVal member As String) As Action(Of Form)
        Return Sub(selector)
                   Choose(selector, "lstLibraries", library)
                   Choose(selector, "lstMembers", member)
                   Press(selector, "btnOK")
               End Sub
    End Function

    <Fact>
    Public Sub AMasterAndTransactionMergeNamesTheMasterOnce()
        Dim state As String = Path.GetTempFileName()
        File.Delete(state)
        ' The active table CUSTOMERS is the first dataset, and the selector adds ORDERS as the
        ' second.
        Dim output As String = Run(New MergeDataTask(), NewConsumer("Local:MYLIB.CUSTOMERS"), state,
            Sub(form)
                Press(form, "AddDataButton")
                CType(Find(form, "MasterTransactionRadioButton"), RadioButton).Checked = True
                Choose(form, "CommonMergeVariableComboBox", "ID")
                Find(form, "OutputMemberTextBox").Text = "MASTERED"
                Press(form, "btnOK")
            End Sub, SelectTable("MYLIB", "ORDERS"))

        ' The output library stays WORK when only the member name is typed.
        Assert.Contains("%let _DS1=MYLIB.CUSTOMERS;" & vbLf & "%let _DS2=MYLIB.ORDERS;" & vbLf & "%let _ID=ID;" & vbLf &
                        "%let _OUTLIBRARY=WORK;" & vbLf & "%let _OUTMEMNAME=MASTERED;", output)
        ' Master and transaction mode flags master rows with IN=INMASTER and keeps only those
        ' rows. That is why only the first dataset carries the IN option.
        Assert.Contains(vbTab & "INMASTER=0;" & vbLf & vbTab & "MERGE WORK.SORTSortedDS1(IN=INMASTER) WORK.SORTSortedDS2; " & vbLf &
                        vbTab & "BY &_ID; " & vbLf & vbTab & "IF INMASTER; ", output)

        Dim restored As New MergeDataTask()
        ' The saved state is read straight through XmlState, without opening the dialog.
        restored.XmlState = File.ReadAllText(state)
        Assert.Equal(MergeDataTask.eMergeType.MasterAndTransaction, restored.MergeType)
        Assert.Equal("MASTERED", restored.sOutputMemberName)
        ' Reopened on the same two tables, the whole common variable list is offered again.
        Dim consumer As HostStandIn.Consumer = NewConsumer("Local:MYLIB.CUSTOMERS")
        ' ORDERS must be an input again for the common variables to be worked out on reopening.
        consumer.AddInputData(New HostStandIn.TaskData(HostStandIn.Consumer.DefaultDataRoot, "Local", "MYLIB", "ORDERS"))
        Dim variables As String() = Nothing, chosen As String = Nothing
        Run(New MergeDataTask(), consumer, state,
            Sub(form)
                variables = Items(form, "CommonMergeVariableComboBox")
                chosen = Find(form, "CommonMergeVariableComboBox").Text
                Press(form, "btnCancel")
            End Sub)
        ' Both columns the two tables share are offered again, not only the saved choice, and the
        ' saved ID is the one selected.
        Assert.Equal({"ID", "City"}, variables)
        Assert.Equal("ID", chosen)
    End Sub

    <Fact>
    Public Sub TheCommonVariablesAreTheColumnsAllAddedTablesShare()
        Dim afterTwo As String() = Nothing, afterThree As String() = Nothing, afterRemove As String() = Nothing
        Dim okWithOne As Boolean = True
        Run(New MergeDataTask(), NewConsumer("Local:MYLIB.CUSTOMERS"), Nothing,
            Sub(form)
                ' With only one table, OK is disabled.
                okWithOne = Find(form, "btnOK").Enabled
                Press(form, "AddDataButton")
                afterTwo = Items(form, "CommonMergeVariableComboBox")
                Press(form, "AddDataButton")
                ' Adding WORK.SCORES narrows the list to the columns all three tables share.
                afterThree = Items(form, "CommonMergeVariableComboBox")
                Choose(form, "DataToMergeListBox", "MYLIB.ORDERS")
                ' Once ORDERS is removed, the list is the one for CUSTOMERS and SCORES, which is
                ' still only ID.
                Press(form, "RemoveDataButton")
                afterRemove = Items(form, "CommonMergeVariableComboBox")
                Press(form, "btnCancel")
            End Sub, SelectTable("MYLIB", "ORDERS"), SelectTable("WORK", "SCORES"))

        Assert.False(okWithOne)
        Assert.Equal({"ID", "City"}, afterTwo)
        Assert.Equal({"ID"}, afterThree)
        Assert.Equal({"ID"}, afterRemove)
    End Sub

    <Fact>
    Public Sub ChoosingACommonVariableMergeWithNoCommonVariableDisablesOK()
        ' okByVariable starts True, so its False result is a real read.
        Dim okByOrder As Boolean = False, okByVariable As Boolean = True
        Run(New MergeDataTask(), NewConsumer("Local:MYLIB.CUSTOMERS"), Nothing,
            Sub(form)
                ' Merging by dataset order needs no shared column, so OK is enabled after adding
                ' SALES.
                CType(Find(form, "DatasetOrderMergeRadioButton"), RadioButton).Checked = True
                Press(form, "AddDataButton")
                okByOrder = Find(form, "btnOK").Enabled
                CType(Find(form, "CommonVariableMergeRadioButton"), RadioButton).Checked = True
                okByVariable = Find(form, "btnOK").Enabled
                Press(form, "btnCancel")
            End Sub, SelectTable("SASHELP", "SALES"))

        Assert.True(okByOrder)
        Assert.False(okByVariable)
    End Sub
End Class
