Imports System

Imports System.Diagnostics
Imports SAS.Shared.AddIns

Namespace MergeData

Public Class MergeDataTaskForm
	Inherits System.Windows.Forms.Form

#Region "Declarations"
	Private _LastServer As String = String.Empty

	Private _LastLibrary As String = String.Empty

	Private _Consumer As ISASTaskConsumer
#End Region

	Public Sub New()
		MyBase.New()

		InitializeComponent()


		' The list is empty at construction, so Remove starts disabled.
		UpdateRemoveDataButtonEnabledState()

		CommonMergeVariableComboBox.Text = "There are no common variables."
		CommonMergeVariableComboBox.Enabled = False

		AddDataButton.Select()

		' With fewer than two datasets, SASCodeValidity does not read taskModel. That lets the
		' constructor call it before taskModel is assigned.
		SASCodeValidity()

	End Sub

	Private Sub AddDataButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddDataButton.Click

		If Not _Consumer Is Nothing Then

			Dim consumer As ISASTaskConsumer2 = _Consumer

			If Not consumer Is Nothing Then

				'------------------------------------------------------------------------------------------------
				'The currently supported approach to opening a dialog to allow a user to select data is
				'to call the ShowInputDataSelector method first with the dialog owner, a selection mode of
				'DataEXOnly, a server mode of ConnectedServerOnly, the last server accessed by the user and the last library accessed by the user as parameters.
				'Call this message as the last-ditch effort to get data for the input variable.
				'------------------------------------------------------------------------------------------------

				'------------------------------------------------------------------------------------------------
				'Get the last server and library that the user accessed.
				'------------------------------------------------------------------------------------------------

				Const serverMode As ServerAccessMode = ServerAccessMode.ConnectedServerOnly
				' Server and library are seeded from the last input dataset only when the list
				' already has entries.
				If Not consumer.InputData Is Nothing AndAlso consumer.InputData.Length > 0 And _
					DataToMergeListBox.Items.Count > 0 Then
					Dim inputData As ISASTaskData = consumer.InputData(consumer.InputData.Length - 1)
					If Not inputData Is Nothing Then
						' The remembered server is taken from the data only once, while it is
						' still empty.
						If _LastServer = String.Empty Then
							_LastServer = inputData.Server
						End If

						' The library follows the last input whenever that input is on a different
						' server than the remembered one, or when no library is remembered.
						If inputData.Server <> _LastServer Or _LastLibrary = String.Empty Then
							_LastLibrary = inputData.Library
						End If
					End If
				End If


				'------------------------------------------------------------------------------------------------
				'Show the dialog to allow the user to select our input data
				'------------------------------------------------------------------------------------------------
				Const sSuggestedName As String = ""
				Dim suggestedSelections() As ISASTaskData
				Dim selectedName As String = String.Empty
				suggestedSelections = consumer.ShowInputDataSelector( _
					Me, _
					DataSelectionMode.DataEXOnly, _
					serverMode, _
					_LastServer, _
					_LastLibrary, _
					sSuggestedName, _
					selectedName)

				'------------------------------------------------------------------------------------------------
				'If we have no suggested selections then return to the caller
				'------------------------------------------------------------------------------------------------
				If suggestedSelections Is Nothing Then Return
				If suggestedSelections.Length <= 0 Then Return
				' Only the first selection is checked here. Its server and library become the
				' starting point for the next Add.
				If suggestedSelections(0) Is Nothing Then Return

				'------------------------------------------------------------------------------------------------
				'Store the last lib and server to keep track of what the last server and
				'library were. Keeping track of these puts up the dialog in the same spot
				'that the first time the dialog was brought up.
				'------------------------------------------------------------------------------------------------

				_LastServer = suggestedSelections(0).Server
				_LastLibrary = suggestedSelections(0).Library

				'------------------------------------------------------------------------------------------------
				'Add each selection to the consumer's collection of input data and to the list box,
				'selecting the newly added item.
				'------------------------------------------------------------------------------------------------
				Try
					Me.Cursor = Cursors.WaitCursor
					Dim i As Integer
					' Each selection is added to the consumer and to the list box in the same
					' order, so list index i and consumer.InputData(i) stay the same dataset.
					' RemoveDataButton_Click and UpdateCommonMergeVariableComboBox both depend on
					' this.
					For Each selection As ISASTaskData In suggestedSelections
						consumer.AddInputData(selection)

						i = DataToMergeListBox.Items.Add(selection.File)
						DataToMergeListBox.SelectedIndex = i

						' Common variables are recomputed after every added dataset. Adding n
						' datasets at once therefore reopens the earlier datasets n times.
						UpdateCommonMergeVariableComboBox()
						UpdateRemoveDataButtonEnabledState()

						SASCodeValidity()
					Next
				Catch
				Finally
					Me.Cursor = Cursors.Default
				End Try
			End If
		End If
	End Sub
	Private Sub RemoveDataButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveDataButton.Click

		Dim selectedLocation As Integer = DataToMergeListBox.SelectedIndex

		DataToMergeListBox.Items.RemoveAt(selectedLocation)

		Dim consumer As ISASTaskConsumer2 = _Consumer
		If Not consumer Is Nothing Then
			' The consumer entry is looked up by the same index the list box just lost. That index
			' is still valid here because the consumer's list has not changed yet.
			consumer.RemoveInputData(consumer.InputData(selectedLocation))
		End If

		'------------------------------------------------------------------------------------------------
		'Update the information being sent to the server in regards to the ID to merge on.
		'------------------------------------------------------------------------------------------------
		Dim nNumberOfItemsInMergeList As Integer = DataToMergeListBox.Items.Count
		If nNumberOfItemsInMergeList > 0 Then
			' Reselecting the first item keeps Remove enabled while any dataset remains.
			DataToMergeListBox.SelectedIndex = 0
		End If

		' UpdateCommonMergeVariableComboBox changes nothing with fewer than two datasets, so the
		' placeholder state is set here.
		If nNumberOfItemsInMergeList < 2 Then
			CommonMergeVariableComboBox.Text = "There are no common variables."
			CommonMergeVariableComboBox.Enabled = False
		End If

		UpdateCommonMergeVariableComboBox()
		UpdateRemoveDataButtonEnabledState()

		SASCodeValidity()

	End Sub

	''' <summary>
	''' Remove acts on SelectedIndex, so it is enabled only while an item is selected.
	''' </summary>
	Private Function UpdateRemoveDataButtonEnabledState()
		If DataToMergeListBox.SelectedIndex = -1 Then
			RemoveDataButton.Enabled = False
		Else
			RemoveDataButton.Enabled = True
		End If
	End Function


	''' <summary>
	''' Must be set before the form loads; PopulateMergeListBox and LoadServers read it during Load.
	''' </summary>
	Public WriteOnly Property Consumer() As ISASTaskConsumer
		Set(ByVal Value As ISASTaskConsumer)
			_Consumer = Value
		End Set
	End Property

	'***************************Datamine Code******************************************
	Public Property taskModel() As MergeDataTask
		Get
			taskModel = _taskModel
		End Get
		Set(ByVal Value As MergeDataTask)
			_taskModel = Value
		End Set
	End Property
	Private _taskModel As MergeDataTask

	Private Sub CommonMergeVariableComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CommonMergeVariableComboBox.SelectedIndexChanged
		' The merge variable is stored on the model as soon as it is picked.
		taskModel.sID = CommonMergeVariableComboBox.SelectedItem.ToString
		SASCodeValidity()
	End Sub

	''' <summary>
	''' Builds the merge-variable list from the column names shared by every dataset. The list takes
	''' the column order of the last dataset processed, and the last name is selected. Example: A
	''' {ID, X, Y}, B {Y, ID} gives [Y, ID]; adding C {ID, Z} gives [ID].
	''' </summary>
	Private Sub UpdateCommonMergeVariableComboBox()

		CommonMergeVariableComboBox.Items.Clear()
		'------------------------------------------------------------------------------------------------
		'Add the common variables to our drop-down list box.  Do not add the same variable name twice.
		'------------------------------------------------------------------------------------------------
		If DataToMergeListBox.Items.Count > 1 And CType(_Consumer, ISASTaskConsumer2).InputData.Length > 1 Then
			'Compare the first datasets variables to the rest of the datasets and if there are any
			'variables in the first that are also in the rest
			Dim alVariableList As New ArrayList


			Dim itd As ISASTaskData = Nothing
			Dim consumer As ISASTaskConsumer2 = _Consumer
			If consumer Is Nothing Then
				Return
			End If

			'Determine all variable names of all input data
			Dim nIndex As Integer
			Dim itdc As ISASTaskDataColumn = Nothing
			Dim nNumberOfColumnsInData As Integer
			Dim nCol As Integer

			' The loop is bounded by the list box count and indexes consumer.InputData by the same
			' positions.
			For nIndex = 0 To DataToMergeListBox.Items.Count - 1
				itd = consumer.InputData(nIndex)
				If itd Is Nothing Then
					Return
				End If
				itd.Accessor.Open()
				nNumberOfColumnsInData = itd.Accessor.ColumnCount
				If nIndex = 0 Then
					itdc = Nothing
					For nCol = 0 To nNumberOfColumnsInData - 1
						itdc = itd.Accessor.ColumnInfoByIndex(nCol)
						alVariableList.Add(itdc.Name)
					Next
					itd.Accessor.Close()

				Else
					Dim alTemp As New ArrayList
					For nCol = 0 To nNumberOfColumnsInData - 1
						itdc = itd.Accessor.ColumnInfoByIndex(nCol)
						' ArrayList.Contains uses case-sensitive string equality, so "Id" and "ID"
						' count as different variables.
						If Not itdc Is Nothing And alVariableList.Contains(itdc.Name) Then
							alTemp.Add(itdc.Name)
						End If
					Next
					itd.Accessor.Close()
					' Once the intersection is empty it can only stay empty, so the remaining
					' datasets are not opened.
					If alTemp.Count = 0 Then
						alVariableList.Clear()
						Exit For
					Else
						alVariableList.Clear()
						' The running list is replaced by this dataset's matches, so it only ever
						' shrinks.
						alVariableList.InsertRange(0, alTemp.GetRange(0, alTemp.Count))
					End If
				End If
			Next

			'Add all the common variables to the combo box
			If alVariableList.Count = 0 Then
				CommonMergeVariableComboBox.Items.Clear()
				CommonMergeVariableComboBox.Text = "There are no common variables."
				CommonMergeVariableComboBox.Enabled = False
			Else
				Dim nValIndex As Integer
				For nValIndex = 0 To alVariableList.Count - 1
					CommonMergeVariableComboBox.Items.Add(alVariableList.Item(nValIndex).ToString)
				Next
				' Setting SelectedIndex raises SelectedIndexChanged, which writes the chosen name
				' to taskModel.sID.
				CommonMergeVariableComboBox.SelectedIndex = alVariableList.Count - 1
				CommonMergeVariableComboBox.Enabled = True
				CommonMergeVariableLabel.Enabled = True
			End If
			SASCodeValidity()
		End If
	End Sub

	''' <summary>
	''' OK is enabled only with two or more datasets. For the three by-variable merge types, a
	''' non-empty merge variable must also be selected. Dataset order needs only the two datasets.
	''' </summary>
	Private Sub SASCodeValidity()
		Dim sMessage As String = String.Empty

		'Make sure we have at least 2 datasets to be able to merge.
		If DataToMergeListBox.Items.Count < 2 Then
			sMessage = "There must be at least 2 datasets to merge."
		Else
			'Variable requirements aren't met for certain avenues so handle each option here
			If taskModel.MergeType = MergeDataTask.eMergeType.CommonVariable Or _
					taskModel.MergeType = MergeDataTask.eMergeType.CommonVariableMergeOutputMatches Or _
					taskModel.MergeType = MergeDataTask.eMergeType.MasterAndTransaction Then
				' The "no common variables" text is not an item, so SelectedItem is Nothing and
				' validation fails while it shows.
				If CommonMergeVariableComboBox.SelectedItem Is Nothing Then
					sMessage = "A common variable to merge must be selected."
				Else
					If CommonMergeVariableComboBox.SelectedItem.ToString = String.Empty Then
						sMessage = "A common variable to merge must be selected."
					End If
				End If
			End If
		End If

		'If we made it through all of that we're finally good and we can carry on
		If sMessage = String.Empty Then
			' btnOK carries DialogResult.OK, so enabling it is what allows the dialog to close
			' with OK.
			btnOK.Enabled = True
			btnOK.Focus()
			MergeDataLabel.Text = String.Empty
			CommonMergeVariableComboBox.Enabled = True
			CommonMergeVariableLabel.Enabled = True
		Else
			btnOK.Enabled = False
			MergeDataLabel.Text = sMessage
		End If

	End Sub


	'***************************Datamine Code******************************************

	'###################################################################################################
	'Purpose:The MergeDataTaskForm_Load event retains the values shown in the dialog when the dialog
	'is brought back up.  This event handles the event that is thrown when the dialog is brought up.
	'
	'The general flow of the event is as follows:
	'	Handles the opening of the dialog for the first time (new debug instance) and the second time
	'	(after the new debug instance has been created).
	'
	'Inputs:sender As System.Object - The object instance that fired the event
	'		  e As System.EventArgs - The arguments associated with the event
	'
	'Returns:Void.
	'###################################################################################################
	Private Sub MergeDataTaskForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

		'#Debug.Correct#
		If taskModel Is Nothing Then Return
		'#End Debug#

		'Frame a list of dialog initialization procedures
		PopulateMergeListBox()

		' The common variables of the listed datasets are offered again, with the saved merge
		' variable selected.
		AttemptCommonIDAssignment()

		If LoadServers(taskModel.sOutputServer) Then
			LoadLibraries()
		End If

		' Setting Text raises TextChanged, which stores the trimmed name back into the model.
		OutputMemberTextBox.Text = taskModel.sOutputMemberName

		SetMergeTypeRadioButton()

		SASCodeValidity()

	End Sub

	'###################################################################################################
	'Purpose:Populates collected list of data in the EG UI.
	'
	'Inputs: Void
	'
	'Returns: Void
	'###################################################################################################
	Private Sub PopulateMergeListBox()
		Dim nIndex As Integer
		Dim cons As SAS.Shared.AddIns.ISASTaskConsumer2 = _Consumer
		If Not cons Is Nothing Then
			' The list box is filled in consumer order, which sets up the index pairing the
			' handlers rely on.
			For nIndex = 0 To cons.InputData.Length - 1
				DataToMergeListBox.Items.Add(cons.InputData(nIndex).File.ToString)
			Next
		End If
	End Sub

	'###################################################################################################
	'Purpose:Attempts to find a common ID to merge on and load it into the appropriate
	'combo box. This should be done AFTER all datasets have already been loaded
	' into the code and before the dialog is closed.
	'
	'Inputs: Void
	'
	'Returns: Void
	'###################################################################################################
	Private Sub AttemptCommonIDAssignment()
		Dim savedID As String = taskModel.sID
		UpdateCommonMergeVariableComboBox()
		If Not savedID = String.Empty Then
			Try
				' A saved variable that is not common to the datasets is still listed.
				If Not CommonMergeVariableComboBox.Items.Contains(savedID) Then CommonMergeVariableComboBox.Items.Add(savedID)
				' Selecting the item raises SelectedIndexChanged, which writes the same sID back
				' and reruns validation.
				CommonMergeVariableComboBox.SelectedItem = savedID
			Catch
			End Try
		End If
	End Sub

	Private Sub SetMergeTypeRadioButton()

		Select Case taskModel.MergeType
			Case MergeDataTask.eMergeType.CommonVariable
				CommonVariableMergeRadioButton.Checked = True
				CommonMergeVariableComboBox.Visible = True
				CommonMergeVariableLabel.Visible = True
			Case MergeDataTask.eMergeType.CommonVariableMergeOutputMatches
				CommonVariableMergeOutputMatchesRadioButton.Checked = True
				CommonMergeVariableComboBox.Visible = True
				CommonMergeVariableLabel.Visible = True
			Case MergeDataTask.eMergeType.MasterAndTransaction
				MasterTransactionRadioButton.Checked = True
				CommonMergeVariableComboBox.Visible = True
				CommonMergeVariableLabel.Visible = True
			' Any MergeType value other than the three by-variable types is shown as dataset
			' order. Checking the radio raises MergeOrderCheckedChanged, which writes the type
			' back to the model.
			Case Else	'Dataset Order
				DatasetOrderMergeRadioButton.Checked = True
				CommonMergeVariableComboBox.Visible = False
				CommonMergeVariableLabel.Visible = False
		End Select
	End Sub

	''' <summary>
	''' Runs for both the radio being cleared and the one being set. It reads the current Checked
	''' states, so the model ends on the checked radio's type. Any state with none of the first
	''' three checked maps to dataset order.
	''' </summary>
	Private Sub MergeOrderCheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CommonVariableMergeRadioButton.CheckedChanged, DatasetOrderMergeRadioButton.CheckedChanged, MasterTransactionRadioButton.CheckedChanged, CommonVariableMergeOutputMatchesRadioButton.CheckedChanged

		If CommonVariableMergeRadioButton.Checked Then
			taskModel.MergeType = MergeDataTask.eMergeType.CommonVariable
			CommonMergeVariableComboBox.Visible = True
			CommonMergeVariableLabel.Visible = True

		ElseIf CommonVariableMergeOutputMatchesRadioButton.Checked Then
			taskModel.MergeType = MergeDataTask.eMergeType.CommonVariableMergeOutputMatches
			CommonMergeVariableComboBox.Visible = True
			CommonMergeVariableLabel.Visible = True

		ElseIf MasterTransactionRadioButton.Checked Then
			taskModel.MergeType = MergeDataTask.eMergeType.MasterAndTransaction
			CommonMergeVariableComboBox.Visible = True
			CommonMergeVariableLabel.Visible = True

		Else 'Dataset Order

			taskModel.MergeType = MergeDataTask.eMergeType.Datasetorder
			CommonMergeVariableComboBox.Visible = False
			CommonMergeVariableLabel.Visible = False
		End If
		SASCodeValidity()

	End Sub


	'###################################################################################################
	'Purpose: Loads the servers into the output server edit box and sets the server that is being used to
	' be the current server. The return value tells the caller if the server readied is available to
	' the current session or not. This is important because if not server combo box has no server
	' from which to set the current server to.
	'
	'Inputs: newServer As String
	'
	'Returns: Boolean, True if the server was set appropriately, false if no server could be obtained
	'###################################################################################################
	Private Function LoadServers(ByVal newServer As String) As Boolean

		Dim servers() As String
		' Servers fills the array and returns the count. With no servers, both the server list and
		' the libraries stay empty.
		If _Consumer Is Nothing Or _Consumer.Servers(servers) <= 0 Then
			OutputServerComboBox.Items.Clear()
			Return False
		End If

		OutputServerComboBox.Items.Clear()

		Dim curServerIndex As Integer = -1
		Dim localServerIndex As Integer = -1
		Dim server As String
		For Each server In servers
			OutputServerComboBox.Items.Add(server.Trim)
			' The saved server is matched exactly after trimming. The LOCAL fallback below ignores
			' case.
			If server.Trim = newServer.Trim Then
				curServerIndex = OutputServerComboBox.Items.Count - 1
			End If

			If server.Trim.ToUpper = "LOCAL" Then
				localServerIndex = OutputServerComboBox.Items.Count - 1
			End If
		Next

		' Fallback order is the saved server, then LOCAL, then no selection. False means there is
		' no server to load libraries from.
		If curServerIndex = -1 Then
			If localServerIndex = -1 Then
				OutputServerComboBox.SelectedIndex = -1
				Return False       'No server to load libraries from.
			End If

			taskModel.sOutputServer = OutputServerComboBox.Items.Item(localServerIndex).ToString
			' Setting SelectedIndex raises SelectedIndexChanged, whose handler stores the trimmed
			' server and loads its libraries.
			OutputServerComboBox.SelectedIndex = localServerIndex
		Else
			taskModel.sOutputServer = newServer.Trim
			OutputServerComboBox.SelectedIndex = curServerIndex
		End If

		Return True

	End Function

	'###################################################################################################
	'Purpose: Loads all the libraries for the output server into the combo box for loading the
	' libraries.
	'
	'Inputs: Void
	'
	'Returns: Boolean
	'
	'Remarks: libTypes may be used to specify only certain library types be shown in the drop down.
	'	The call to Libraries may not return the list of librefs if EG is no longer connected
	'	to the server even though the server appears in the combo box.
	'###################################################################################################
	Private Function LoadLibraries() As Boolean

		If _Consumer Is Nothing Then
			Throw New Exception("No libraries are available.")
		End If

		Dim consumer As ISASTaskConsumer2 = _Consumer
		If (consumer Is Nothing) Then
			Throw New Exception("Unable to obtain an ISASTaskConsumer2 interface from the supplied consumer.")
		End If

		Dim librariesCount As Integer
		Dim libraries() As String

		Try
			' Only user-visible libraries are listed for the selected output server.
			librariesCount = consumer.Libraries(taskModel.sOutputServer, LibraryType.UserVisibleOnly, libraries)

			' Empty all the items in the combo box, if there were any to begin with.
			OutputLibraryComboBox.Items.Clear()

			Dim curLibIndex As Integer = -1
			Dim workLibIndex As Integer = -1
			Dim library As String
			For Each library In libraries
				OutputLibraryComboBox.Items.Add(library.Trim)
				If library.Trim.ToUpper = taskModel.sOutputLibrary Then
					curLibIndex = OutputLibraryComboBox.Items.Count - 1
				End If

				If library.Trim.ToUpper = "WORK" Then
					workLibIndex = OutputLibraryComboBox.Items.Count - 1
				End If
			Next

			' Attempt to set the "current index" of the item.
			If Not (curLibIndex = -1) Then
				OutputLibraryComboBox.SelectedIndex = curLibIndex
			Else
				OutputLibraryComboBox.SelectedIndex = workLibIndex
			End If

			If ((curLibIndex = -1) And (workLibIndex = -1)) Then Return False

		Catch exc As Exception
			' Failure to list libraries is reported in the status label instead of being thrown.
			OutputLibraryComboBox.Items.Clear()
			MergeDataLabel.Text = "Unable to access server and its libraries."
		End Try

		Return True
	End Function

	'###################################################################################################
	'Purpose:Brings up the help dialog
	'
	'Inputs:
	'		sender As System.Object
	'		e As System.EventArgs
	'
	'Returns: Void
	'###################################################################################################
	Private Sub HelpButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
		Dim dh As New MergeDataHelpForm2()
		dh.ShowDialog()
		dh.Dispose()
	End Sub

	Private Sub OutputServerComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OutputServerComboBox.SelectedIndexChanged

		' The server must be stored before LoadLibraries, which reads taskModel.sOutputServer.
		taskModel.sOutputServer = OutputServerComboBox.SelectedItem.ToString.Trim()
		LoadLibraries()

	End Sub

	Private Sub OutputLibraryComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OutputLibraryComboBox.SelectedIndexChanged

		'#Debug.OutputTypeControlEvents.Delete#

		Dim libraryName As String = OutputLibraryComboBox.SelectedItem.ToString.Trim()
		' An empty library name is stored as WORK.
		If libraryName = String.Empty Then
			taskModel.sOutputLibrary = "WORK"
		Else
			taskModel.sOutputLibrary = libraryName
		End If

	End Sub

	Private Sub OutputMemberTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OutputMemberTextBox.TextChanged

		'#Debug.Correct#
		If taskModel Is Nothing Then Return
		'#End Debug#
		taskModel.sOutputMemberName = OutputMemberTextBox.Text.ToString.Trim()

	End Sub

	Private Sub DataToMergeListBox_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataToMergeListBox.SelectedValueChanged

		If DataToMergeListBox.SelectedItems.Count > 0 Then
			RemoveDataButton.Enabled = True
		Else
			RemoveDataButton.Enabled = False
		End If

	End Sub

	Private Sub MergeDataTaskForm_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
		'#Debug.InputTypeKeyEvents.F1#
		If e.KeyCode = Keys.F1 Then
			' F1 opens the same help dialog as the Help button.
			HelpButton_Click(sender, e)
		End If
	End Sub

End Class
End Namespace
