' Provides a panel for building an ordered list of value ranges. Each range is a ListView row
' whose Tag holds a RangeItem, and each can be given a picture mask, alongside optional missing
' and OTHER labels. Adding, modifying or removing a mask reworks the neighbouring undefined rows
' (blank mask, NoEdit off), so that adjacent rows keep meeting at shared boundary values. The edit
' handlers redraw changed rows with PopulateListItem, then call UpdateButtonStates, which resets
' the buttons and raises ParametersUpdated. DefinitionParams copies the rows, labels and test
' values out to a DefinitionParameters and back. The Test button turns that copy into SAS format
' code for the TestRanges dialog.
Namespace CYDALIA.CustomTasks
''' <summary>
''' The list is relied on to hold at least one row: several members index Items(0) directly, and
''' both the constructor and Remove All leave exactly one.
''' </summary>
Public Class DefinitionPanel
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Raised by UpdateButtonStates, by either label check box changing, and by a label text box
    ''' being validated while its box is ticked; it carries no data, so a listener has to read the
    ''' state back itself.
    ''' </summary>
    Public Event ParametersUpdated(ByVal sender As Object, ByVal ea As EventArgs)



    ''' <summary>
    ''' Only passed on to the TestRanges dialog in btnTest_Click; this panel itself never calls it.
    ''' </summary>
    Private _Consumer As SAS.Shared.AddIns.ISASTaskConsumer = Nothing
    ''' <summary>
    ''' Decides how PopulateListItem renders start and end values, and is handed to RangeEditor,
    ''' TestRanges and the SAS code builder.
    ''' </summary>
    Private _PictureType As Integer = PictureTypes.Numeric
    Private _ServerName As String = "Local"
    ''' <summary>
    ''' Handed to TestRanges; the DefaultWidth setter keeps it within 1 to 40.
    ''' </summary>
    Private _DefaultWidth As Integer = 12


    ''' <summary>
    ''' Values last entered in the test dialog; starts empty, is replaced by whatever TestRanges
    ''' returns, and travels in and out through DefinitionParams.
    ''' </summary>
    Private _TestValues As Double() = New Double() {}


    ''' <summary>
    ''' Resets the list to one fresh RangeItem row that starts selected. Tags are set to Nothing
    ''' before clearing, so the removed rows no longer reference their RangeItem objects.
    ''' </summary>
    Private Sub InitializeData()

        'Clear the list

        Dim listItem As ListViewItem
        For Each listItem In lvwRanges.Items
            listItem.Tag = Nothing
        Next
        lvwRanges.Items.Clear()

        'Create the initial list item. 
        Dim rangeItem As New RangeItem
        ' This default row is the single row the other members rely on existing.
        listItem = New ListViewItem
        listItem.Tag = rangeItem
        PopulateListItem(listItem)
        lvwRanges.Items.Add(listItem)
        listItem.Selected = True

    End Sub

    Public Property DefinitionParams() As DefinitionParameters
        Get

            Dim retVal As New DefinitionParameters

            'Just to be safe.
            retVal.RangeItems.Clear()

            Dim listItem As ListViewItem
            For Each listItem In lvwRanges.Items
                ' Each row is cloned, so changes made to the returned object do not reach the
                ' RangeItems still shown in the list.
                retVal.RangeItems.Add(CType(listItem.Tag, RangeItem).Clone)
            Next

            retVal.UseMissingLabel = chkUseMissingLabel.Checked
            retVal.MissingLabel = txtMissingLabel.Text
            retVal.UseOTHERLabel = chkUseOtherLabel.Checked
            retVal.OTHERLabel = txtOtherLabel.Text

            ' ReDim to length minus one sizes the copy exactly; an empty _TestValues gives an
            ' empty array, and the loop below then runs zero times.
            ReDim retVal.TestValues(_TestValues.GetLength(0) - 1)

            Dim i As Integer
            For i = 0 To _TestValues.GetLength(0) - 1
                retVal.TestValues(i) = _TestValues(i)
            Next i

            Return retVal
        End Get
        Set(ByVal Value As DefinitionParameters)

            'Clear the list

            Dim listItem As ListViewItem

            ' Rows are removed from the end backward, so RemoveAt never shifts an index still to
            ' be visited.
            For j As Integer = lvwRanges.Items.Count - 1 To 0 Step -1
                lvwRanges.Items(j).Tag = Nothing
                lvwRanges.Items.RemoveAt(j)
            Next

            Dim rangeItem As RangeItem
            ' The incoming RangeItem objects become the row tags uncloned, so edits that change a
            ' tag in place (removing or clearing a mask) also change the objects held by Value.
            For Each rangeItem In Value.RangeItems
                listItem = New ListViewItem
                listItem.Tag = rangeItem
                PopulateListItem(listItem)
                lvwRanges.Items.Add(listItem)
            Next


            chkUseMissingLabel.Checked = Value.UseMissingLabel
            txtMissingLabel.Text = Value.MissingLabel
            chkUseOtherLabel.Checked = Value.UseOTHERLabel
            txtOtherLabel.Text = Value.OTHERLabel


            ' Value.TestValues has to be an array, not Nothing; an empty one gives an empty copy,
            ' as in the getter.
            ReDim _TestValues(Value.TestValues.GetLength(0) - 1)

            Dim i As Integer

            For i = 0 To Value.TestValues.GetLength(0) - 1
                _TestValues(i) = Value.TestValues(i)
            Next i


            ' Requires Value to have held at least one range item; with none, Items(0) throws.
            lvwRanges.Items(0).Selected = True
            UpdateButtonStates()
        End Set
    End Property

    Public WriteOnly Property PictureType() As Integer
        Set(ByVal Value As Integer)

            ' Only 0 to 3 are accepted; anything else throws before any state changes.
            If Value < 0 Or Value > 3 Then
                Throw New System.Exception("PictureType value expected to be 0, 1, 2 or 3.")
            End If

            ' Start and end text depend on the picture type, so every row is redrawn, but only
            ' when the type really changes.
            If _PictureType <> Value Then
                Dim listItem As ListViewItem
                _PictureType = Value
                For Each listItem In lvwRanges.Items
                    PopulateListItem(listItem)
                Next
            End If
        End Set
    End Property

    Public WriteOnly Property ServerName() As String
        Set(ByVal Value As String)
            _ServerName = Value
        End Set
    End Property


    Public WriteOnly Property DefaultWidth() As Integer
        Set(ByVal Value As Integer)
            ' A value such as 0 or 41 throws and leaves the previous width in place.
            If Value < 1 Or Value > 40 Then
                Throw New System.Exception("Default width value expected to be betweeen 1 and 40 (inclusive).")
            End If
            _DefaultWidth = Value
        End Set
    End Property

    Public WriteOnly Property Consumer() As SAS.Shared.AddIns.ISASTaskConsumer
        Set(ByVal Value As SAS.Shared.AddIns.ISASTaskConsumer)
            _Consumer = Value
        End Set
    End Property

    Public ReadOnly Property IsAbleToBeRun() As Boolean
        Get
            ' True when there is something to format: more than one row, a single row that is not
            ' undefined, or either label in use. VB's Or evaluates every operand, so Items(0) is
            ' read even when Count > 1, and the list must not be empty here.
            Return (lvwRanges.Items.Count > 1 Or Not (CType(lvwRanges.Items(0).Tag, RangeItem)).IsUndefinedRange Or _
                    chkUseMissingLabel.Checked Or chkUseOtherLabel.Checked)
        End Get
    End Property

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        'Populate the list view with the initial values. 
        InitializeData()

        ' Must follow InitializeData, because it reads IsAbleToBeRun, which indexes the first row.
        UpdateButtonStates()

    End Sub

    ''' <summary>
    ''' Adds a mask to an undefined row. The editor returns a range lying within the selected one,
    ''' and the parts of the old row it does not cover stay as new undefined rows before and after
    ''' it. Example: the old row is Low–High and the new range is [10, 20). The result is Low to 10
    ''' excluding 10, then the new 10–20 row, then 20 inclusive to High.
    ''' </summary>
    Private Sub btnAddMask_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAddMask.Click

        Dim re As New RangeEditor
        ' SelectedIndices(0) assumes exactly one selected row; UpdateButtonStates disables this
        ' button otherwise.
        Dim index As Integer = lvwRanges.SelectedIndices(0)
        Dim existingRangeItem As RangeItem = CType(lvwRanges.Items(index).Tag, RangeItem)

        re.AddMode = True
        re.PictureType = _PictureType
        ' A clone goes in as the first argument and the live row as the second; afterwards only
        ' re.RangeItem is read.
        re.SetRanges(existingRangeItem.Clone, existingRangeItem)


        If (re.ShowDialog = DialogResult.OK) Then

            Dim rangeItem As RangeItem
            rangeItem = re.RangeItem


            'Need to think about if we need to add new range items or not. 

            If rangeItem.IsUndefinedRange Then
                'No change, nothing more needs to happen. 
                re.Dispose()
                Return
            End If

            ' A lower leftover is needed unless the new start matches the old one: both open at
            ' Low, or both at the same StartValue with the same inclusion. The leftover ends
            ' inclusive exactly when the new start is exclusive, so the boundary value lands in
            ' one row only.
            If Not ((existingRangeItem.Low = rangeItem.Low And existingRangeItem.Low) _
                    Or (existingRangeItem.Low = rangeItem.Low And Not existingRangeItem.Low _
                        And existingRangeItem.StartValue = rangeItem.StartValue _
                        And existingRangeItem.IncludeStartValue = rangeItem.IncludeStartValue)) Then

                Dim lowerRangItem As New RangeItem

                lowerRangItem.Low = existingRangeItem.Low
                lowerRangItem.StartValue = existingRangeItem.StartValue
                lowerRangItem.IncludeStartValue = existingRangeItem.IncludeStartValue
                lowerRangItem.High = False
                lowerRangItem.EndValue = rangeItem.StartValue
                lowerRangItem.IncludeEndValue = Not rangeItem.IncludeStartValue

                Dim listItem As New ListViewItem

                listItem.Tag = lowerRangItem
                PopulateListItem(listItem)

                ' Inserting at the selected position pushes the edited row down by one, which
                ' index += 1 follows.
                lvwRanges.Items.Insert(index, listItem)
                index += 1

            End If

            ' Mirror of the lower test for the end: a higher leftover is created unless both ends
            ' are High, or they share EndValue and inclusion.
            If Not ((existingRangeItem.High = rangeItem.High And existingRangeItem.High) _
                    Or (existingRangeItem.High = rangeItem.High And Not existingRangeItem.High _
                        And existingRangeItem.EndValue = rangeItem.EndValue _
                        And existingRangeItem.IncludeEndValue = rangeItem.IncludeEndValue)) Then

                Dim higherRangeItem As New RangeItem


                higherRangeItem.Low = False
                higherRangeItem.StartValue = rangeItem.EndValue
                higherRangeItem.IncludeStartValue = Not rangeItem.IncludeEndValue

                higherRangeItem.High = existingRangeItem.High
                higherRangeItem.EndValue = existingRangeItem.EndValue
                higherRangeItem.IncludeEndValue = existingRangeItem.IncludeEndValue

                Dim listItem As New ListViewItem
                listItem.Tag = higherRangeItem

                PopulateListItem(listItem)


                ' Appended when the edited row is last, otherwise inserted straight after it.
                If index + 1 >= lvwRanges.Items.Count Then
                    lvwRanges.Items.Add(listItem)
                Else
                    lvwRanges.Items.Insert(index + 1, listItem)
                End If
            End If

            ' The row's tag is swapped for the editor's RangeItem rather than updated in place;
            ' index already accounts for any lower leftover inserted above.
            lvwRanges.Items(index).Tag = rangeItem
            PopulateListItem(lvwRanges.Items(index))

            lvwRanges.Items(index).Selected = True
            UpdateButtonStates()
        End If


        ' Disposed on both the Cancel and the OK paths; the early return above disposes
        ' separately.
        re.Dispose()
    End Sub

    ''' <summary>
    ''' Selecting another row changes which per-row buttons apply.
    ''' </summary>
    Private Sub lvwRanges_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwRanges.SelectedIndexChanged
        UpdateButtonStates()
    End Sub

    ''' <summary>
    ''' Modifies a defined row. editRangeItem widens the row's start and end over any undefined
    ''' neighbour, giving the span the new range may occupy. After OK, those neighbours are
    ''' inserted, reshaped or removed so rows still meet at the new boundaries.
    ''' </summary>
    Private Sub btnModifyMask_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnModifyMask.Click

        Dim re As New RangeEditor
        Dim index As Integer = lvwRanges.SelectedIndices(0)
        Dim existingRangeItem As RangeItem = CType(lvwRanges.Items(index).Tag, RangeItem)
        Dim editRangeItem As RangeItem = existingRangeItem.Clone

        ' Only an undefined row directly before is absorbed; a defined neighbour keeps the start
        ' where it is.
        If index > 0 Then
            Dim lowerItem As RangeItem = CType(lvwRanges.Items(index - 1).Tag, RangeItem)
            If lowerItem.IsUndefinedRange Then
                editRangeItem.Low = lowerItem.Low
                editRangeItem.StartValue = lowerItem.StartValue
                editRangeItem.IncludeStartValue = lowerItem.IncludeStartValue
            End If
        End If

        ' Same widening for the end, using the row after.
        If index < lvwRanges.Items.Count - 1 Then
            Dim upperItem As RangeItem = CType(lvwRanges.Items(index + 1).Tag, RangeItem)
            If upperItem.IsUndefinedRange Then
                editRangeItem.High = upperItem.High
                editRangeItem.EndValue = upperItem.EndValue
                editRangeItem.IncludeEndValue = upperItem.IncludeEndValue
            End If
        End If


        re.AddMode = False
        re.PictureType = _PictureType
        re.SetRanges(editRangeItem, existingRangeItem)

        If (re.ShowDialog = DialogResult.OK) Then


            ' Clearing the mask returns the row to blank defaults, and it swallows any undefined
            ' neighbours so it does not sit beside another undefined row.
            If re.RangeItem.IsUndefinedRange Then
                existingRangeItem.Mask = String.Empty
                existingRangeItem.NoEdit = False
                existingRangeItem.UsePrefix = False
                existingRangeItem.Prefix = String.Empty
                existingRangeItem.UseFillChar = False
                existingRangeItem.FillChar = " "c
                existingRangeItem.UseMultiplier = False
                existingRangeItem.Multiplier = 1

                ' The widened end differs from the row's end only when the next row was undefined,
                ' so that row is merged in and removed. Ends are handled before starts because
                ' removing index + 1 leaves index valid, whereas removing index - 1 first would
                ' shift it.
                If Not existingRangeItem.IsEndEqualTo(editRangeItem) Then
                    existingRangeItem.High = editRangeItem.High
                    existingRangeItem.EndValue = editRangeItem.EndValue
                    existingRangeItem.IncludeEndValue = editRangeItem.IncludeEndValue
                    lvwRanges.Items(index + 1).Tag = Nothing
                    lvwRanges.Items.RemoveAt(index + 1)
                End If

                If Not existingRangeItem.IsStartEqualTo(editRangeItem) Then
                    existingRangeItem.Low = editRangeItem.Low
                    existingRangeItem.StartValue = editRangeItem.StartValue
                    existingRangeItem.IncludeStartValue = editRangeItem.IncludeStartValue
                    lvwRanges.Items(index - 1).Tag = Nothing
                    lvwRanges.Items.RemoveAt(index - 1)
                    ' The row moved up one place after the row above it was removed.
                    index -= 1
                End If

                PopulateListItem(lvwRanges.Items(index))

            Else

                'We need to determine if there has been. 
                If Not re.RangeItem.IsStartEqualTo(existingRangeItem) Then
                    ' Three cases for a changed start. If the widened start equals the old start,
                    ' there was no undefined row before, so one is inserted to cover the gap from
                    ' the old start to the new one.
                    If editRangeItem.IsStartEqualTo(existingRangeItem) Then
                        'Was no undefined range, now is:
                        Dim newItem As New RangeItem

                        newItem.Low = editRangeItem.Low
                        newItem.StartValue = editRangeItem.StartValue
                        newItem.IncludeStartValue = editRangeItem.IncludeStartValue
                        newItem.High = re.RangeItem.Low
                        newItem.EndValue = re.RangeItem.StartValue
                        newItem.IncludeEndValue = Not re.RangeItem.IncludeStartValue

                        Dim listItem As New ListViewItem
                        listItem.Tag = newItem

                        PopulateListItem(listItem)

                        lvwRanges.Items.Insert(index, listItem)
                        index += 1
                    ElseIf re.RangeItem.IsStartEqualTo(editRangeItem) Then
                        'Undefined range no longer needed - remove it. 
                        lvwRanges.Items(index - 1).Tag = Nothing
                        ' Reached when the new start equals the widened start, which is the
                        ' preceding undefined row's own start, so that row would cover nothing.
                        lvwRanges.Items.RemoveAt(index - 1)
                        index -= 1

                    Else
                        'Modify the undefined range. 
                        Dim nextItem As RangeItem = CType(lvwRanges.Items(index - 1).Tag, RangeItem)
                        ' The preceding undefined row is made to end just before the new start,
                        ' with inclusion flipped. Example: neighbour Low–10, row [10, 20) moved to
                        ' start 5 inclusive; the neighbour becomes Low to 5 excluding 5.
                        nextItem.High = re.RangeItem.Low
                        nextItem.EndValue = re.RangeItem.StartValue
                        nextItem.IncludeEndValue = Not re.RangeItem.IncludeStartValue
                        PopulateListItem(lvwRanges.Items(index - 1))

                    End If
                End If

                ' End handling mirrors the start on the row after index; index itself stays put
                ' because every change happens after it.
                If Not re.RangeItem.IsEndEqualTo(existingRangeItem) Then
                    If editRangeItem.IsEndEqualTo(existingRangeItem) Then
                        'Was no undefined range, now is:
                        Dim newItem As New RangeItem

                        newItem.Low = re.RangeItem.High
                        newItem.StartValue = re.RangeItem.EndValue
                        newItem.IncludeStartValue = Not re.RangeItem.IncludeEndValue

                        newItem.High = editRangeItem.High
                        newItem.EndValue = editRangeItem.EndValue
                        newItem.IncludeEndValue = editRangeItem.IncludeEndValue

                        Dim listItem As New ListViewItem
                        listItem.Tag = newItem
                        PopulateListItem(listItem)
                        ' Appended when the edited row is last, otherwise inserted just after it.
                        If index + 1 >= lvwRanges.Items.Count Then
                            lvwRanges.Items.Add(listItem)
                        Else
                            lvwRanges.Items.Insert(index + 1, listItem)
                        End If
                    ElseIf re.RangeItem.IsEndEqualTo(editRangeItem) Then
                        'Undefined range no longer needed - remove it. 
                        lvwRanges.Items(index + 1).Tag = Nothing
                        lvwRanges.Items.RemoveAt(index + 1)
                    Else
                        'Modify the undefined range. 
                        Dim nextItem As RangeItem = CType(lvwRanges.Items(index + 1).Tag, RangeItem)
                        nextItem.Low = re.RangeItem.High
                        nextItem.StartValue = re.RangeItem.EndValue
                        nextItem.IncludeStartValue = Not re.RangeItem.IncludeEndValue
                        PopulateListItem(lvwRanges.Items(index + 1))
                    End If
                End If


                ' The editor's result replaces the tag; existingRangeItem is left unchanged in
                ' this branch and drops out of the list.
                lvwRanges.Items(index).Tag = re.RangeItem
                PopulateListItem(lvwRanges.Items(index))

            End If

            ' Only the OK path refreshes the buttons and raises ParametersUpdated.
            UpdateButtonStates()
        End If
        re.Dispose()
    End Sub

    ''' <summary>
    ''' Clears the selected row's mask and merges it with any undefined neighbours into one
    ''' undefined span. Example: with rows Low–10 undefined, [10, 20) masked and 20–High undefined,
    ''' removing the middle mask leaves a single Low–High undefined row.
    ''' </summary>
    Private Sub btnRemoveMask_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRemoveMask.Click

        Dim index As Integer = lvwRanges.SelectedIndices(0)
        Dim removeItem As RangeItem = CType(lvwRanges.Items(index).Tag, RangeItem)
        Dim nextItem As RangeItem

        If index > 0 Then
            nextItem = CType(lvwRanges.Items(index - 1).Tag, RangeItem)
            If nextItem.IsUndefinedRange Then
                removeItem.Low = nextItem.Low
                removeItem.StartValue = nextItem.StartValue
                removeItem.IncludeStartValue = nextItem.IncludeStartValue
                lvwRanges.Items(index - 1).Tag = Nothing
                lvwRanges.Items.RemoveAt(index - 1)
                ' The removal above shifted the row up, so index points at it again before the row
                ' after is checked.
                index -= 1
            End If
        End If

        If index + 1 < lvwRanges.Items.Count Then
            nextItem = CType(lvwRanges.Items(index + 1).Tag, RangeItem)
            If nextItem.IsUndefinedRange Then
                removeItem.High = nextItem.High
                removeItem.EndValue = nextItem.EndValue
                removeItem.IncludeEndValue = nextItem.IncludeEndValue
                lvwRanges.Items(index + 1).Tag = Nothing
                lvwRanges.Items.RemoveAt(index + 1)
            End If
        End If

        ' An empty mask with NoEdit off is what PopulateListItem and UpdateButtonStates treat as
        ' an undefined row.
        removeItem.Mask = String.Empty
        removeItem.NoEdit = False
        removeItem.UsePrefix = False
        removeItem.Prefix = String.Empty
        removeItem.UseFillChar = False
        removeItem.FillChar = " "c
        removeItem.UseMultiplier = False
        removeItem.Multiplier = 1

        PopulateListItem(lvwRanges.Items(index))
        lvwRanges.Items(index).Selected = True

        UpdateButtonStates()

    End Sub

    Private Sub btnRemoveAllMasks_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRemoveAllMasks.Click
        'Delete all ranges except for index 0. 

        Dim i As Integer
        ' Counting down keeps RemoveAt from shifting rows not yet visited.
        For i = lvwRanges.Items.Count - 1 To 1 Step -1
            lvwRanges.Items(i).Tag = Nothing
            lvwRanges.Items.RemoveAt(i)
        Next
        ' Row 0 is reset in place rather than replaced, so the list keeps the one row the other
        ' members index.
        CType(lvwRanges.Items(0).Tag, RangeItem).Reset()
        PopulateListItem(lvwRanges.Items(0))

        lvwRanges.Items(0).Selected = True

        UpdateButtonStates()

    End Sub

    ''' <summary>
    ''' Builds SAS format code from a fresh copy of the current definition and opens TestRanges
    ''' modally. Test values are read back however the dialog closes, so entries made there carry
    ''' into the next test and into DefinitionParams.
    ''' </summary>
    Private Sub btnTest_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnTest.Click
        Dim tr As New TestRanges
        tr.Consumer = _Consumer
        tr.PictureType = _PictureType
        tr.ServerName = _ServerName
        tr.DefaultWidth = _DefaultWidth

        tr.TestValues = _TestValues

        ' The getter clones every row, so whatever the builder does with that object leaves the
        ' list's rows untouched.
        tr.FormatCode = PicFormat.BuildSASCodeForRange(Me.DefinitionParams, _PictureType)

        tr.ShowDialog(Me)

        _TestValues = tr.TestValues
        tr.Dispose()


    End Sub

    ''' <summary>
    ''' The text box is usable only while its check box is ticked. UpdateButtonStates already raises
    ''' ParametersUpdated, so listeners receive it twice for one click.
    ''' </summary>
    Private Sub chkUseOtherLabel_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkUseOtherLabel.CheckedChanged
        txtOtherLabel.Enabled = chkUseOtherLabel.Checked
        UpdateButtonStates()

        RaiseEvent ParametersUpdated(Me, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Fires on leaving the box; while the check box is clear the label is unused, so no event is
    ''' raised.
    ''' </summary>
    Private Sub txtOtherLabel_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtOtherLabel.Validating

        If chkUseOtherLabel.Checked Then
            RaiseEvent ParametersUpdated(Me, EventArgs.Empty)
        End If

    End Sub

    ''' <summary>
    ''' Same pattern as the OTHER label: enable the box, refresh the buttons, notify.
    ''' </summary>
    Private Sub chkUseMissingLabel_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkUseMissingLabel.CheckedChanged
        txtMissingLabel.Enabled = chkUseMissingLabel.Checked
        UpdateButtonStates()
        RaiseEvent ParametersUpdated(Me, EventArgs.Empty)
    End Sub

    Private Sub txtMissingLabel_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtMissingLabel.Validating

        If chkUseMissingLabel.Checked Then
            RaiseEvent ParametersUpdated(Me, EventArgs.Empty)
        End If

    End Sub

    ''' <summary>
    ''' Sets which buttons apply. Unless exactly one row is selected, no per-row button is usable.
    ''' An undefined row can only gain a mask, and a defined row can only be modified or cleared.
    ''' Every caller also notifies listeners through the event raised at the end.
    ''' </summary>
    Private Sub UpdateButtonStates()

        Dim selectedIndices As ListView.SelectedListViewItemCollection = lvwRanges.SelectedItems

        If selectedIndices.Count <> 1 Then
            btnAddMask.Enabled = False
            btnModifyMask.Enabled = False
            btnRemoveMask.Enabled = False
        Else
            Dim selectedRangeItem As RangeItem = CType(selectedIndices(0).Tag, RangeItem)

            ' Same undefined test as PopulateListItem: a blank or whitespace mask with NoEdit off.
            If selectedRangeItem.Mask.Trim() = String.Empty And Not selectedRangeItem.NoEdit Then
                btnAddMask.Enabled = True
                btnModifyMask.Enabled = False
                btnRemoveMask.Enabled = False
            Else
                btnAddMask.Enabled = False
                btnModifyMask.Enabled = True
                btnRemoveMask.Enabled = True
            End If
        End If

        ' Remove All only matters once a row has been split off.
        btnRemoveAllMasks.Enabled = (lvwRanges.Items.Count > 1)
        btnTest.Enabled = IsAbleToBeRun
        ' Every change to the ranges ends here, so the wizard's Finish button and preview follow it.
        RaiseEvent ParametersUpdated(Me, EventArgs.Empty)

    End Sub

    ''' <summary>
    ''' Fills the row's columns from its RangeItem tag: start, include start, end, include end,
    ''' mask, no edit, prefix, fill char and multiplier. Italics set placeholders (Low, High,
    ''' Undefined, None) apart from real values. Needs calling after any change to a tag or to
    ''' _PictureType.
    ''' </summary>
    Private Sub PopulateListItem(ByVal listViewItem As ListViewItem)

        Dim rangeItem As RangeItem = CType(listViewItem.Tag, RangeItem)
        Dim isUnDefinedRange As Boolean = rangeItem.Mask.Trim() = String.Empty And Not rangeItem.NoEdit
        ' Without this, WinForms draws every sub-item in the item's own font, and the per-column
        ' italics below would be ignored.
        listViewItem.UseItemStyleForSubItems = False

        ' A new ListViewItem has a single sub-item, so blanks are added up to the column count
        ' before the later columns are indexed.
        If listViewItem.SubItems.Count < lvwRanges.Columns.Count Then
            Dim j As Integer
            For j = listViewItem.SubItems.Count To lvwRanges.Columns.Count - 1
                listViewItem.SubItems.Add(String.Empty)
            Next
        End If


        If rangeItem.Low Then
            listViewItem.SubItems(0).Text = "Low"
            listViewItem.SubItems(0).Font = New Font(lvwRanges.Font, FontStyle.Italic)
        Else
            ' A date, time or datetime picture shows the value in that form, and anything else as a
            ' plain number. Date values go through CInt, so any fraction is rounded.
            Select Case _PictureType
                Case PictureTypes.SASDate
                    listViewItem.SubItems(0).Text = UtilityMethods.SASDateToString(CInt(rangeItem.StartValue), False)
                Case PictureTypes.SASTime
                    listViewItem.SubItems(0).Text = UtilityMethods.SASTimeToString(rangeItem.StartValue, False)
                Case PictureTypes.SASDateTime
                    listViewItem.SubItems(0).Text = UtilityMethods.SASDateTimeToString(rangeItem.StartValue, False)
                Case Else
                    listViewItem.SubItems(0).Text = rangeItem.StartValue.ToString()
            End Select

            listViewItem.SubItems(0).Font = lvwRanges.Font
        End If

        ' An open Low end has no inclusion to show, so the column stays blank.
        If rangeItem.Low Then
            listViewItem.SubItems(1).Text = String.Empty
        ElseIf rangeItem.IncludeStartValue Then
            listViewItem.SubItems(1).Text = "Yes"
        Else
            listViewItem.SubItems(1).Text = "No"
        End If


        If rangeItem.High Then
            listViewItem.SubItems(2).Text = "High"
            listViewItem.SubItems(2).Font = New Font(lvwRanges.Font, FontStyle.Italic)
        Else
            Select Case _PictureType
                Case PictureTypes.SASDate
                    listViewItem.SubItems(2).Text = UtilityMethods.SASDateToString(CInt(rangeItem.EndValue), False)
                Case PictureTypes.SASTime
                    listViewItem.SubItems(2).Text = UtilityMethods.SASTimeToString(rangeItem.EndValue, False)
                Case PictureTypes.SASDateTime
                    listViewItem.SubItems(2).Text = UtilityMethods.SASDateTimeToString(rangeItem.EndValue, False)
                Case Else
                    listViewItem.SubItems(2).Text = rangeItem.EndValue.ToString()
            End Select

            listViewItem.SubItems(2).Font = lvwRanges.Font
        End If

        If rangeItem.High Then
            listViewItem.SubItems(3).Text = String.Empty
        ElseIf rangeItem.IncludeEndValue Then
            listViewItem.SubItems(3).Text = "Yes"
        Else
            listViewItem.SubItems(3).Text = "No"
        End If

        If isUnDefinedRange Then
            listViewItem.SubItems(4).Text = "Undefined"
            listViewItem.SubItems(4).Font = New Font(lvwRanges.Font, FontStyle.Italic)
        Else
            listViewItem.SubItems(4).Text = rangeItem.Mask
            listViewItem.SubItems(4).Font = lvwRanges.Font
        End If

        ' Undefined rows carry no formatting, so the remaining attribute columns are left blank.
        If isUnDefinedRange Then
            listViewItem.SubItems(5).Text = String.Empty
        ElseIf rangeItem.NoEdit Then
            listViewItem.SubItems(5).Text = "Yes"
        Else
            listViewItem.SubItems(5).Text = "No"
        End If
        listViewItem.SubItems(5).Font = lvwRanges.Font

        If isUnDefinedRange Then
            listViewItem.SubItems(6).Text = String.Empty
            listViewItem.SubItems(6).Font = lvwRanges.Font

        ElseIf Not rangeItem.UsePrefix Or rangeItem.Prefix.Trim() = String.Empty Then
            ' A prefix that is switched off or only whitespace shows as None.
            listViewItem.SubItems(6).Text = "None"
            listViewItem.SubItems(6).Font = New Font(lvwRanges.Font, FontStyle.Italic)
        Else
            listViewItem.SubItems(6).Text = rangeItem.Prefix
            listViewItem.SubItems(6).Font = lvwRanges.Font
        End If

        If isUnDefinedRange Then
            listViewItem.SubItems(7).Text = String.Empty
            listViewItem.SubItems(7).Font = lvwRanges.Font

        ElseIf Not rangeItem.UseFillChar Or CStr(rangeItem.FillChar) = " " Then
            ' A fill char that is off or a space shows None; a space is what clearing a mask
            ' resets it to.
            listViewItem.SubItems(7).Text = "None"
            listViewItem.SubItems(7).Font = New Font(lvwRanges.Font, FontStyle.Italic)
        Else
            listViewItem.SubItems(7).Text = rangeItem.FillChar.ToString()
            listViewItem.SubItems(7).Font = lvwRanges.Font
        End If

        If isUnDefinedRange Then
            listViewItem.SubItems(8).Text = String.Empty
            listViewItem.SubItems(8).Font = lvwRanges.Font
        ElseIf Not rangeItem.UseMultiplier Or rangeItem.Multiplier = 1 Then
            ' A multiplier that is off or equal to 1 shows None; 1 is what clearing a mask sets.
            listViewItem.SubItems(8).Text = "None"
            listViewItem.SubItems(8).Font = New Font(lvwRanges.Font, FontStyle.Italic)
        Else
            listViewItem.SubItems(8).Text = rangeItem.Multiplier.ToString()
            listViewItem.SubItems(8).Font = lvwRanges.Font
        End If

    End Sub

End Class
End Namespace
