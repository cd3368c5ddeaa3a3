' A dialog lets the user pick a reference column and a compare-with column from the active data
' set and set two output options, writing each change straight into the Compare task object.
' Compare.Show sets Consumer and TaskModel before showing it, and the Load handler depends on
' both. Load fills the column list, defines two single-column roles and restores earlier choices.
' After that, the selector's assign and deassign events keep the model in step and call
' UpdateControls, which enables OK only when both roles hold a column.
Imports SAS.Shared.AddIns

Public Class CompareForm

    ' The Consumer will provide the variables of current data set.
    Public WriteOnly Property Consumer() As SAS.Shared.AddIns.ISASTaskConsumer
        Set(ByVal Value As SAS.Shared.AddIns.ISASTaskConsumer)
            _consumer = Value
        End Set
    End Property

    Public WriteOnly Property TaskModel() As Global.CYDALIA.CustomTasks.CYDALIA.Compare.Compare
        Set(ByVal Value As Global.CYDALIA.CustomTasks.CYDALIA.Compare.Compare)
            _taskModel = Value
        End Set
    End Property

    Private _consumer As SAS.Shared.AddIns.ISASTaskConsumer
    Private _taskModel As Global.CYDALIA.CustomTasks.CYDALIA.Compare.Compare
    ''' <summary>
    ''' These role names are both display text and keys. Load, UpdateControls and the event handlers
    ''' all match on these exact strings.
    ''' </summary>
    Private refRole As String = "Reference column"
    Private withRole As String = "Compare with"

    Public Sub New()
        ' The Me.InitializeComponent call is required for Windows Forms designer support.
        Me.InitializeComponent()
    End Sub

    Private Sub CompareForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim i As Integer
        Dim colInfo As SAS.Shared.AddIns.ISASTaskDataColumn
        Dim varParams As SAS.EG.Controls.SASVariableSelector.AddVariableParams
        Dim roleParams As SAS.EG.Controls.SASVariableSelector.AddRoleParams

        varSelector.ColumnsToAssignTitle = "Available columns:"
        varSelector.ColumnRolesTitle = "Columns to compare:"

        ' The accessor is opened only while columns are listed and roles are defined. It is closed
        ' before saved choices are restored.
        With _consumer.ActiveData
            .Accessor.Open()

            ' This code will add all of the columns from your selected table.
            ' Note that we are taking both numeric and character columns.

            For i = 0 To .Accessor.ColumnCount - 1
                colInfo = .Accessor.ColumnInfoByIndex(i)
                varParams = GetVarParms(colInfo)
                varSelector.AddVariable(varParams)
            Next i

            ' set up the task's roles and role types
            roleParams = New SAS.EG.Controls.SASVariableSelector.AddRoleParams
            roleParams.Name = refRole
            roleParams.Type = SAS.EG.Controls.SASVariableSelector.ROLETYPE.ALL
            ' A minimum and maximum of 1 limit each role to exactly one column, matching the
            ' single name the model stores per role.
            roleParams.MinNumVars = 1
            roleParams.MaxNumVars = 1
            roleParams.Unique = True
            varSelector.AddRole(roleParams)

            roleParams = New SAS.EG.Controls.SASVariableSelector.AddRoleParams
            roleParams.Name = withRole
            roleParams.Type = SAS.EG.Controls.SASVariableSelector.ROLETYPE.ALL
            roleParams.MinNumVars = 1
            roleParams.MaxNumVars = 1
            roleParams.Unique = True
            varSelector.AddRole(roleParams)

            .Accessor.Close()

            ' Setting Checked can raise CheckedChanged, which writes the same value back to the
            ' model. Verbose is shown as the inverse of BriefSummary.
            chkAllStats.Checked = _taskModel.AllStats
            chkVerboseOutput.Checked = Not _taskModel.BriefSummary

            ' Assign the variables from your XML state to the correct roles.
            If _taskModel.ReferenceVar <> "" Then
                Try
                    colInfo = .Accessor.ColumnInfoByName(_taskModel.ReferenceVar)

                    If Not colInfo Is Nothing Then _
                        varSelector.AssignVariable(refRole, _taskModel.ReferenceVar)
                Catch ex As Exception
                End Try
            End If
            If _taskModel.WithVar <> "" Then
                Try
                    colInfo = .Accessor.ColumnInfoByName(_taskModel.WithVar)

                    If Not colInfo Is Nothing Then _
                        varSelector.AssignVariable(withRole, _taskModel.WithVar)
                Catch ex As Exception
                End Try
            End If
        End With

        ' Apply business rules.
        UpdateControls()

    End Sub

    ''' <summary>
    ''' Copies a column's metadata into parameters for the selector. Any group other than Character
    ''' is listed as numeric.
    ''' </summary>
    Private Function GetVarParms( _
        ByVal colInfo As SAS.Shared.AddIns.ISASTaskDataColumn) _
        As SAS.EG.Controls.SASVariableSelector.AddVariableParams

        ' this function is used to fill the parameters for adding a variable to
        ' the variable list control

        Dim varParams As New SAS.EG.Controls.SASVariableSelector.AddVariableParams
        varParams.Name = colInfo.Name
        varParams.Label = colInfo.Label
        varParams.Format = colInfo.Format
        varParams.Informat = colInfo.Informat
        varParams.MaxLength = colInfo.Length

        If colInfo.Group = VariableGroup.Character Then
            varParams.Type = SAS.EG.Controls.VARTYPE.CHARACTER
        Else
            varParams.Type = SAS.EG.Controls.VARTYPE.NUMERIC
        End If

        Return varParams

    End Function

    Private Sub UpdateControls()

        Try
            ' Both counts must be exactly 1 to enable OK. For example, counts of 1 and 0 leave OK
            ' disabled.
            If varSelector.GetNumberOfAssignedVariables(refRole) = 1 And _
                varSelector.GetNumberOfAssignedVariables(withRole) = 1 Then
                btnOK.Enabled = True
            Else
                btnOK.Enabled = False
            End If

        Catch ex As Exception
            ' no reason to react - invalid cast will happen when controls are initializing and 
            ' they are not filled in with reasonable values yet
            btnOK.Enabled = False
        End Try

    End Sub

    ''' <summary>
    ''' Only character versus non-character is compared. Two columns from any two non-character
    ''' groups count as the same type.
    ''' </summary>
    Private Function AreVarsSameType(ByVal var1 As String, ByVal var2 As String) As Boolean
        Dim var1Char As Boolean = _consumer.ActiveData.Accessor.ColumnInfoByName(var1).Group = VariableGroup.Character
        Dim var2Char As Boolean = _consumer.ActiveData.Accessor.ColumnInfoByName(var2).Group = VariableGroup.Character

        If var1Char = var2Char Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' UpdateControls runs before the model changes, which does not matter because it reads the
    ''' counts from the selector, not from the model.
    ''' </summary>
    Private Sub varSelector_VariableAssigned(ByVal sender As Object, ByVal ea As SAS.EG.Controls.VariableAssignedEventArgs) Handles varSelector.VariableAssigned
        UpdateControls()

        If ea.RoleName = refRole Then
            _taskModel.ReferenceVar = ea.VarName
        ElseIf ea.RoleName = withRole Then
            _taskModel.WithVar = ea.VarName
        End If

        ' The type check runs only once both names are set. A mismatch shows a warning and leaves
        ' the state of OK to UpdateControls.
        If _taskModel.ReferenceVar <> "" And _taskModel.WithVar <> "" Then
            If Not AreVarsSameType(_taskModel.ReferenceVar, _taskModel.WithVar) Then
                MessageBox.Show("These two columns are of different types.  Please select different columns to compare.", "Mismatched column types")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Resetting the name to "" marks the role as empty. This is the same test Load uses before it
    ''' restores a saved choice.
    ''' </summary>
    Private Sub varSelector_VariableDeassigned(ByVal sender As Object, ByVal ea As SAS.EG.Controls.VariableDeassignedEventArgs) Handles varSelector.VariableDeassigned
        UpdateControls()

        If ea.RoleName = refRole Then
            _taskModel.ReferenceVar = ""
        ElseIf ea.RoleName = withRole Then
            _taskModel.WithVar = ""
        End If
    End Sub

    Private Sub chkVerboseOutput_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkVerboseOutput.CheckedChanged
        ' The checkbox asks for verbose output, so it is stored as the inverse. Checked gives
        ' BriefSummary False, and no BRIEFSUMMARY option is emitted.
        _taskModel.BriefSummary = Not chkVerboseOutput.Checked
    End Sub

    Private Sub chkAllStats_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAllStats.CheckedChanged
        ' Copied directly, so checked adds ALLSTATS to the generated PROC statement.
        _taskModel.AllStats = chkAllStats.Checked
    End Sub

End Class
