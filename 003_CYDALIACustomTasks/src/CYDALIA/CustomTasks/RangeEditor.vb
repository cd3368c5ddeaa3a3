' A Windows Forms dialog that edits one range of a picture format: its lower and upper bounds,
' each either open-ended or a value with an include flag, and its output options (mask, prefix,
' fill character, multiplier). SetRanges takes a limits range and an input range, rejects input
' that falls outside the limits, and loads the controls from a clone of the input. Each bound
' control checks its value against the limits in Validating and writes into the working RangeItem
' in Validated, mirroring the value across the text box and the date and time pickers. Set
' PictureType before SetRanges, because the load step chooses its date conversion from the current
' picture type. The Add button checks the finished item and returns OK, after which RangeItem
' holds the result.
Imports System.Globalization
Imports System.Windows.Forms


Namespace CYDALIA.CustomTasks
Public Class RangeEditor

    ''' <summary>
    ''' Mirrors whether the options group is visible; only ShowOptions writes it, and the
    ''' OptionsAreShown setter routes through ShowOptions so the form height follows.
    ''' </summary>
    Private _OptionsAreShown As Boolean = False
    ''' <summary>
    ''' Bounds that the edited range must stay inside; Low or High set means that side is unbounded
    ''' and is not checked.
    ''' </summary>
    Private _RangeLimits As RangeItem = New RangeItem
    ''' <summary>
    ''' The working item that every Validated and CheckedChanged handler writes into, and that the
    ''' RangeItem property returns.
    ''' </summary>
    Private _OutputRangeItem As RangeItem = New RangeItem
    ''' <summary>
    ''' Starts True, so on a new form only assigning False changes the captions.
    ''' </summary>
    Private _AddMode As Boolean = True
    ''' <summary>
    ''' -1 is not a valid picture type, so the first assignment of any valid value differs from it
    ''' and runs the whole setter body; the constructor relies on this.
    ''' </summary>
    Private _PictureType As Integer = -1

    Public Property OptionsAreShown() As Boolean
        Get
            ' Reads the field, which ShowOptions keeps in step with the group's visibility.
            Return _OptionsAreShown
        End Get
        Set(ByVal Value As Boolean)
            ' Always goes through ShowOptions, even when the value is unchanged, so the height is
            ' recomputed each time.
            ShowOptions(Value)
        End Set
    End Property

    Public ReadOnly Property RangeItem() As RangeItem
        Get
            ' Returns the working item rather than the item passed to SetRanges, so it reflects
            ' each edit as soon as its control has validated.
            Return _OutputRangeItem
        End Get
    End Property

    Public Property AddMode() As Boolean
        Get
            Return _AddMode
        End Get
        Set(ByVal Value As Boolean)
            ' Only acts on a real change; because _AddMode starts True, the Add captions come from
            ' the designer until False is assigned.
            If _AddMode <> Value Then
                _AddMode = Value
                If _AddMode Then
                    Me.Text = "Add New Range"
                    btnAdd.Text = "Add"
                Else
                    Me.Text = "Modify Existing Range"
                    btnAdd.Text = "Modify"
                End If
            End If
        End Set
    End Property

    Public Property PictureType() As Integer
        Get
            Return _PictureType
        End Get
        Set(ByVal Value As Integer)
            ' Values below 0 or above 3 are ignored without any error, leaving the previous
            ' picture type and control layout in place.
            If Value < 0 Or Value > 3 Then Exit Property

            ' Re-assigning the current type is a no-op, so no control state is refreshed in that
            ' case.
            If _PictureType <> Value Then
                _PictureType = Value
                ' The two digit-placeholder menu items only apply to numeric pictures.
                mitmLeadingSpace.Enabled = (Value = PictureTypes.Numeric)
                mitmLeadingZero.Enabled = (Value = PictureTypes.Numeric)
                ' Date codes are enabled for both date and datetime pictures; time codes below are
                ' enabled for both time and datetime pictures, so a datetime picture gets both
                ' sets.
                mitmAbbrvWkDayName.Enabled = ((Value = PictureTypes.SASDate) Or (Value = PictureTypes.SASDateTime))
                mitmFullWkDayName.Enabled = ((Value = PictureTypes.SASDate) Or (Value = PictureTypes.SASDateTime))
                mitmAbbrevMonthName.Enabled = ((Value = PictureTypes.SASDate) Or (Value = PictureTypes.SASDateTime))
                mitmFullMonthName.Enabled = ((Value = PictureTypes.SASDate) Or (Value = PictureTypes.SASDateTime))
                mitmYearWOCentury.Enabled = ((Value = PictureTypes.SASDate) Or (Value = PictureTypes.SASDateTime))
                mitmYearWCentury.Enabled = ((Value = PictureTypes.SASDate) Or (Value = PictureTypes.SASDateTime))
                mitmMonth.Enabled = ((Value = PictureTypes.SASDate) Or (Value = PictureTypes.SASDateTime))
                mitmDayOfMonth.Enabled = ((Value = PictureTypes.SASDate) Or (Value = PictureTypes.SASDateTime))
                mitmDayOfYear.Enabled = ((Value = PictureTypes.SASDate) Or (Value = PictureTypes.SASDateTime))
                mitmWeekday.Enabled = ((Value = PictureTypes.SASDate) Or (Value = PictureTypes.SASDateTime))
                mitmWeekNumber.Enabled = ((Value = PictureTypes.SASDate) Or (Value = PictureTypes.SASDateTime))
                mitmHour24.Enabled = ((Value = PictureTypes.SASTime) Or (Value = PictureTypes.SASDateTime))
                mitmHour12.Enabled = ((Value = PictureTypes.SASTime) Or (Value = PictureTypes.SASDateTime))
                mitmMinute.Enabled = ((Value = PictureTypes.SASTime) Or (Value = PictureTypes.SASDateTime))
                mitmSecond.Enabled = ((Value = PictureTypes.SASTime) Or (Value = PictureTypes.SASDateTime))
                mitmAMPM.Enabled = ((Value = PictureTypes.SASTime) Or (Value = PictureTypes.SASDateTime))
                ' The percent code is enabled for every picture type.
                mitmPercent.Enabled = True
                ' Only the inputs that match the type are visible: the text box for numeric, the
                ' date picker for date, the time picker for time, and both pickers for datetime.
                txtStartValue.Visible = (Value = PictureTypes.Numeric)
                dateStartValue.Visible = ((Value = PictureTypes.SASDate) Or (Value = PictureTypes.SASDateTime))
                timeStartValue.Visible = ((Value = PictureTypes.SASTime) Or (Value = PictureTypes.SASDateTime))
                txtEndValue.Visible = (Value = PictureTypes.Numeric)
                dateEndValue.Visible = ((Value = PictureTypes.SASDate) Or (Value = PictureTypes.SASDateTime))
                timeEndValue.Visible = ((Value = PictureTypes.SASTime) Or (Value = PictureTypes.SASDateTime))
                ' The multiplier is numeric-only; its text box also needs the checkbox, the same
                ' rule that chkUseMultiplier_CheckedChanged applies.
                chkUseMultiplier.Enabled = (Value = PictureTypes.Numeric)
                txtMultiplier.Enabled = ((Value = PictureTypes.Numeric) And chkUseMultiplier.Checked)
                ' Puts the visible pickers where the text box sits, so the bound inputs stay in
                ' one place whatever the type.
                Select Case Value
                    Case PictureTypes.SASDate
                        dateStartValue.Location = txtStartValue.Location
                        dateEndValue.Location = txtEndValue.Location
                    Case PictureTypes.SASTime
                        timeStartValue.Location = txtStartValue.Location
                        timeEndValue.Location = txtEndValue.Location
                    Case PictureTypes.SASDateTime
                        dateStartValue.Location = txtStartValue.Location
                        dateEndValue.Location = txtEndValue.Location
                        ' For datetime the time picker sits just right of the date picker: a date
                        ' picker at X=100 with Width=120 puts the time picker at X=220 on the same
                        ' row.
                        timeStartValue.Location = New Point(dateStartValue.Location.X + dateStartValue.Width, dateStartValue.Location.Y)
                        timeEndValue.Location = New Point(dateEndValue.Location.X + dateEndValue.Width, dateEndValue.Location.Y)
                    ' Numeric needs no moves, since the text boxes keep their designer positions.
                    Case Else
                End Select
            End If
        End Set
    End Property

    ''' <summary>
    ''' Validates the input against the limits, then loads the controls and locks the options the
    ''' limits forbid; the input is left untouched because the editor works on inputRange.Clone.
    ''' </summary>
    Public Sub SetRanges(ByVal rangeLimits As RangeItem, ByVal inputRange As RangeItem)
        ' A bounded lower limit rejects an input that is unbounded below, that starts lower, or
        ' that starts at the same value but includes it when the limits exclude it; for example,
        ' limits starting at 10 excluded and input starting at 10 included throws.
        If (Not rangeLimits.Low AndAlso (inputRange.Low Or rangeLimits.StartValue > inputRange.StartValue Or _
                (rangeLimits.StartValue = inputRange.StartValue And Not rangeLimits.IncludeStartValue And inputRange.IncludeStartValue))) Then
            Throw New Exception("There is a conflict between the start value in the range limits range and the input range.")
        End If
        ' Mirror of the start check for the end: with the upper limit bounded, an input that is
        ' unbounded above, ends higher, or includes an excluded equal end value throws.
        If (Not rangeLimits.High AndAlso (inputRange.High Or rangeLimits.EndValue < inputRange.EndValue Or _
                (rangeLimits.EndValue = inputRange.EndValue And Not rangeLimits.IncludeEndValue And inputRange.IncludeEndValue))) Then
            Throw New Exception("There is a conflict between the end value in the range limits range and the input range.")
        End If

        ' Both exceptions come before any assignment, so a failed call leaves the previous limits,
        ' item and controls unchanged.
        _RangeLimits = rangeLimits
        ' Assigned before UpdateControlValues, which reads every value from _OutputRangeItem.
        _OutputRangeItem = inputRange.Clone

        ' Loading the controls fires their CheckedChanged handlers, which can re-enable the
        ' include checkboxes, so the disabling below must come after this call.
        UpdateControlValues()

        ' A bounded lower limit means the start may not be open-ended, and if the limit excludes
        ' its value the include option is locked off; this lock is only set here and in the
        ' Validated handlers, and TextChanged can lift it again.
        If Not _RangeLimits.Low Then
            optLow.Enabled = False
            If Not _RangeLimits.IncludeStartValue Then
                chkIncludeStartValue.Enabled = False
            End If
        End If
        ' Same rule for the end: a bounded upper limit disables High, and an excluded limit value
        ' locks the end include checkbox.
        If Not _RangeLimits.High Then
            optHigh.Enabled = False
            If Not _RangeLimits.IncludeEndValue Then
                chkIncludeEndValue.Enabled = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' Builds the form, loads its icon from the embedded resource, forces the numeric layout and
    ''' collapses the options group.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Set the icon for the form....
        Me.Icon = New System.Drawing.Icon(System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("CYDALIA.CustomTasks.RangeEditor.ico"))
        ' Sets the caption of the button that opens the mask-code popup menu.
        btnMaskStringInsertCode.Text = ChrW(&H25BA)
        ' _PictureType is still -1 here, so this always applies the numeric layout through the
        ' property setter.
        If _PictureType = -1 Then
            PictureType = PictureTypes.Numeric
        End If
        ' Called directly because _OptionsAreShown starts False, so the form opens with the
        ' options group hidden and its height trimmed.
        ShowOptions(_OptionsAreShown)

    End Sub

#Region "Private event handling methods for controls..."
    ''' <summary>
    ''' Toggles the options group; ShowOptions updates the flag, the height and the button caption.
    ''' </summary>
    Private Sub btnShowOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShowOptions.Click
        ShowOptions(Not _OptionsAreShown)
    End Sub
    ''' <summary>
    ''' Checking Low makes the range open below, so every start input and its include flag are
    ''' disabled whatever the picture type.
    ''' </summary>
    Private Sub optLow_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optLow.CheckedChanged
        _OutputRangeItem.Low = optLow.Checked
        txtStartValue.Enabled = Not optLow.Checked
        dateStartValue.Enabled = Not optLow.Checked
        timeStartValue.Enabled = Not optLow.Checked
        chkIncludeStartValue.Enabled = Not optLow.Checked
    End Sub
    ''' <summary>
    ''' Same as for Low, applied to the end inputs when the range is open above.
    ''' </summary>
    Private Sub optHigh_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optHigh.CheckedChanged
        _OutputRangeItem.High = optHigh.Checked
        txtEndValue.Enabled = Not optHigh.Checked
        dateEndValue.Enabled = Not optHigh.Checked
        timeEndValue.Enabled = Not optHigh.Checked
        chkIncludeEndValue.Enabled = Not optHigh.Checked
    End Sub
    ''' <summary>
    ''' Accepts integer, decimal or exponent notation parsed with invariant culture, so "1.5e3" is
    ''' valid and "1,5" is not; cancelling keeps focus in the box until the value is fixed.
    ''' </summary>
    Private Sub txtStartValue_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtStartValue.Validating
        Dim tmpDouble As Double = Double.NaN
        If Not Double.TryParse(txtStartValue.Text, NumberStyles.Float, NumberFormatInfo.InvariantInfo, tmpDouble) Then
            e.Cancel = True
            ' Unparsable text, including an empty box, is rejected before any limit check.
            MessageBox.Show(Me, "The value entered in the Start Value field is invalid." & ControlChars.CrLf & _
                "It must consist of a single integer, floating point, or scientific notation value.", _
                "Invalid Numeric Value")
        Else
            ' Only the lower limit is tested here; with limits starting at 0, entering -1 is
            ' rejected and 0 is accepted.
            If Not _RangeLimits.Low And tmpDouble < _RangeLimits.StartValue Then
                e.Cancel = True
                Dim strInvalidMsg As String
                ' High on the limits means no upper bound, so the message states only the minimum;
                ' otherwise both bounds are quoted.
                If _RangeLimits.High Then
                    strInvalidMsg = String.Format("The value must be greater than or equal to {0}.", _
                        _RangeLimits.StartValue.ToString)
                Else
                    strInvalidMsg = String.Format("The value must be greater than or equal to {0} and less than or equal to {1}.", _
                        _RangeLimits.StartValue.ToString, _RangeLimits.EndValue.ToString)
                End If
                MessageBox.Show(Me, "The value entered in the Start Value field is out of range." & ControlChars.CrLf & strInvalidMsg, _
                    "Invalid Numeric Value")
            Else
                e.Cancel = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' Runs only after Validating passed, so the parse is expected to succeed; the throw marks a
    ''' broken event order.
    ''' </summary>
    Private Sub txtStartValue_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtStartValue.Validated
        Dim tmpDouble As Double = Double.NaN
        If Not Double.TryParse(txtStartValue.Text, NumberStyles.Float, NumberFormatInfo.InvariantInfo, tmpDouble) Then
            Throw New Exception("Somehow, we got to the Validated event handler for txtStartValue with an invalid double string. This would be one of those internal errors!")
        End If
        ' Stored as the raw double with no rounding, whatever the picture type.
        _OutputRangeItem.StartValue = tmpDouble
        ' The text box value is also pushed into the date and time pickers, so switching picture
        ' types shows the same value. The day is rounded half to even, so 2.5 becomes day 2 and 3.5
        ' becomes day 4.
        dateStartValue.Value = UtilityMethods.SASDateToDotNetDateTime(tmpDouble)
        timeStartValue.Value = dateStartValue.Value
        ' When the value lands exactly on an excluded limit start, the include flag is forced off
        ' and locked; for example, limits starting at 0 excluded and entry 0 clears and disables
        ' the checkbox.
        If tmpDouble = _RangeLimits.StartValue Then
            If Not _RangeLimits.IncludeStartValue Then
                ' Unchecking fires chkIncludeStartValue_CheckedChanged, which clears
                ' IncludeStartValue on the working item.
                If _OutputRangeItem.IncludeStartValue Then chkIncludeStartValue.Checked = False
                chkIncludeStartValue.Enabled = False
            End If
        Else
            ' Any other value unlocks the checkbox but keeps its checked state as the user left
            ' it.
            If Not chkIncludeStartValue.Enabled Then chkIncludeStartValue.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Gives keystroke-level feedback on the include checkbox before validation; it only toggles
    ''' Enabled and never changes the working item.
    ''' </summary>
    Private Sub txtStartValue_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtStartValue.TextChanged
        Dim tmpDouble As Double = Double.NaN
        If Not Double.TryParse(txtStartValue.Text, NumberStyles.Float, NumberFormatInfo.InvariantInfo, tmpDouble) Then
            ' Text that does not parse yet, such as "1e", unlocks the checkbox, since it cannot
            ' equal the limit.
            If Not chkIncludeStartValue.Enabled Then chkIncludeStartValue.Enabled = True
        Else
            If tmpDouble = _RangeLimits.StartValue Then
                ' Locks the checkbox only when the typed value equals an excluded limit start; the
                ' checked state is cleared later, in Validated.
                If Not _RangeLimits.IncludeStartValue And chkIncludeStartValue.Enabled Then chkIncludeStartValue.Enabled = False
            Else
                If Not chkIncludeStartValue.Enabled Then chkIncludeStartValue.Enabled = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' The include flag goes straight into the working item on every change, including changes made
    ''' by code.
    ''' </summary>
    Private Sub chkIncludeStartValue_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkIncludeStartValue.CheckedChanged
        _OutputRangeItem.IncludeStartValue = chkIncludeStartValue.Checked
    End Sub
    ''' <summary>
    ''' End-value counterpart of the start check: same parsing rules, tested only against the upper
    ''' limit.
    ''' </summary>
    Private Sub txtEndValue_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtEndValue.Validating
        Dim tmpDouble As Double = Double.NaN
        If Not Double.TryParse(txtEndValue.Text, NumberStyles.Float, NumberFormatInfo.InvariantInfo, tmpDouble) Then
            e.Cancel = True
            MessageBox.Show(Me, "The value entered in the End Value field is invalid." & ControlChars.CrLf & _
                "It must consist of a single integer, floating point, or scientific notation value.", _
                "Invalid Numeric Value")
        Else
            ' With limits ending at 100, entering 100.5 is rejected and 100 is accepted; an
            ' unbounded upper limit accepts anything that parses.
            If Not _RangeLimits.High And tmpDouble > _RangeLimits.EndValue Then
                e.Cancel = True
                Dim strInvalidMsg As String
                ' Low on the limits means no lower bound, so only the maximum is quoted.
                If _RangeLimits.Low Then
                    strInvalidMsg = String.Format("The value must be less than or equal to {0}.", _
                        _RangeLimits.EndValue.ToString)
                Else
                    strInvalidMsg = String.Format("The value must be greater than or equal to {0} and less than or equal to {1}.", _
                        _RangeLimits.StartValue.ToString, _RangeLimits.EndValue.ToString)
                End If
                MessageBox.Show(Me, "The value entered in the End Value field is out of range." & ControlChars.CrLf & strInvalidMsg, _
                    "Invalid Numeric Value")
            Else
                e.Cancel = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' Runs only after txtEndValue_Validating passed; stores the value, syncs the pickers and
    ''' applies the same include-flag lock as the start.
    ''' </summary>
    Private Sub txtEndValue_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtEndValue.Validated
        Dim tmpDouble As Double = Double.NaN
        If Not Double.TryParse(txtEndValue.Text, NumberStyles.Float, NumberFormatInfo.InvariantInfo, tmpDouble) Then
            Throw New Exception("Somehow, we got to the Validated event handler for txtEndValue with an invalid double string. This would be one of those internal errors!")
        End If
        _OutputRangeItem.EndValue = tmpDouble
        ' The end value is converted as a day count here, the same conversion the start text box
        ' uses.
        dateEndValue.Value = UtilityMethods.SASDateToDotNetDateTime(tmpDouble)
        timeEndValue.Value = dateEndValue.Value
        ' An end equal to an excluded limit end clears and locks the end include checkbox; any
        ' other value unlocks it.
        If tmpDouble = _RangeLimits.EndValue Then
            If Not _RangeLimits.IncludeEndValue Then
                If _OutputRangeItem.IncludeEndValue Then chkIncludeEndValue.Checked = False
                chkIncludeEndValue.Enabled = False
            End If
        Else
            If Not chkIncludeEndValue.Enabled Then chkIncludeEndValue.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Keystroke-level counterpart for the end include checkbox; only Enabled is changed.
    ''' </summary>
    Private Sub txtEndValue_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtEndValue.TextChanged
        Dim tmpDouble As Double = Double.NaN
        If Not Double.TryParse(txtEndValue.Text, NumberStyles.Float, NumberFormatInfo.InvariantInfo, tmpDouble) Then
            If Not chkIncludeEndValue.Enabled Then chkIncludeEndValue.Enabled = True
        Else
            If tmpDouble = _RangeLimits.EndValue Then
                If Not _RangeLimits.IncludeEndValue And chkIncludeEndValue.Enabled Then chkIncludeEndValue.Enabled = False
            Else
                If Not chkIncludeEndValue.Enabled Then chkIncludeEndValue.Enabled = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Writes the end include flag into the working item, also when code unchecks the box.
    ''' </summary>
    Private Sub chkIncludeEndValue_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkIncludeEndValue.CheckedChanged
        _OutputRangeItem.IncludeEndValue = chkIncludeEndValue.Checked
    End Sub
    ''' <summary>
    ''' Turns the date picker into a day count for date pictures, or into a combined datetime value
    ''' using the time picker, then tests it against the lower limit.
    ''' </summary>
    Private Sub dateStartValue_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles dateStartValue.Validating
        Dim tmpDouble As Double = Double.NaN
        Select Case _PictureType
            Case PictureTypes.SASDate
                tmpDouble = UtilityMethods.DotNetDateTimeToSASDate(dateStartValue.Value)
            Case PictureTypes.SASDateTime
                tmpDouble = UtilityMethods.DotNetDateAndTimeToSASDateTime(dateStartValue.Value, timeStartValue.Value)
            ' The date picker is only visible for date and datetime pictures, so any other type
            ' here throws.
            Case Else
                Throw New Exception("Somehow we managed to get into the dateStartValue_Validating " & _
                    "event with a non-date picture type.")
        End Select
        ' For a datetime picture the comparison uses date plus time, so changing only the date can
        ' still pass or fail depending on the time picker.
        If Not _RangeLimits.Low And tmpDouble < _RangeLimits.StartValue Then
            e.Cancel = True
            Dim strInvalidMsg As String
            If _RangeLimits.High Then
                Dim strTempValue As String
                If _PictureType = PictureTypes.SASDate Then
                    ' CInt rounds the limit to a whole day count before formatting, with halves
                    ' going to the even number: 10.5 shows as day 10 and 11.5 as day 12.
                    strTempValue = UtilityMethods.SASDateToString(CInt(_RangeLimits.StartValue), False)
                Else
                    strTempValue = UtilityMethods.SASDateTimeToString(_RangeLimits.StartValue, False)
                End If
                strInvalidMsg = String.Format("The value must be greater than or equal to {0}.", strTempValue)
            Else
                Dim strTempValue1 As String
                Dim strTempValue2 As String
                If _PictureType = PictureTypes.SASDate Then
                    strTempValue1 = UtilityMethods.SASDateToString(CInt(_RangeLimits.StartValue), False)
                    strTempValue2 = UtilityMethods.SASDateToString(CInt(_RangeLimits.EndValue), False)
                Else
                    strTempValue1 = UtilityMethods.SASDateTimeToString(_RangeLimits.StartValue, False)
                    strTempValue2 = UtilityMethods.SASDateTimeToString(_RangeLimits.EndValue, False)
                End If
                strInvalidMsg = String.Format("The value must be greater than or equal to {0} and less than or equal to {1}.", _
                    strTempValue1, strTempValue2)
            End If
            ' Cancelling keeps focus on the picker until the date is moved back inside the limits.
            MessageBox.Show(Me, "The value entered in the Start Value field is out of range." & ControlChars.CrLf & strInvalidMsg, _
                "Invalid Value")
        Else
            e.Cancel = False
        End If
    End Sub
    ''' <summary>
    ''' Stores the picker value in the working item and writes it back into txtStartValue in
    ''' invariant form, so the text box, the pickers and the item hold the same number.
    ''' </summary>
    Private Sub dateStartValue_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles dateStartValue.Validated
        Select Case _PictureType
            Case PictureTypes.SASDate
                _OutputRangeItem.StartValue = UtilityMethods.DotNetDateTimeToSASDate(dateStartValue.Value)
            Case PictureTypes.SASDateTime
                _OutputRangeItem.StartValue = UtilityMethods.DotNetDateAndTimeToSASDateTime(dateStartValue.Value, timeStartValue.Value)
            Case Else
                Throw New Exception("Somehow we managed to get into the dateStartValue_Validated " & _
                    "event with a non-date picture type.")
        End Select
        ' Setting Text fires txtStartValue_TextChanged, which recomputes the include checkbox lock
        ' before the explicit check below.
        txtStartValue.Text = _OutputRangeItem.StartValue.ToString(NumberFormatInfo.InvariantInfo)
        ' Same exclusion rule as the text box: landing exactly on an excluded limit start clears
        ' and locks the include flag.
        If _OutputRangeItem.StartValue = _RangeLimits.StartValue Then
            If Not _RangeLimits.IncludeStartValue Then
                If _OutputRangeItem.IncludeStartValue Then chkIncludeStartValue.Checked = False
                chkIncludeStartValue.Enabled = False
            End If
        Else
            If Not chkIncludeStartValue.Enabled Then chkIncludeStartValue.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Time-picker counterpart of the start check: a time picture converts the time of day alone,
    ''' while a datetime picture combines both pickers.
    ''' </summary>
    Private Sub timeStartValue_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles timeStartValue.Validating
        Dim tmpDouble As Double = Double.NaN
        Select Case _PictureType
            Case PictureTypes.SASTime
                tmpDouble = UtilityMethods.DotNetDateTimeToSASTime(timeStartValue.Value)
            Case PictureTypes.SASDateTime
                tmpDouble = UtilityMethods.DotNetDateAndTimeToSASDateTime(dateStartValue.Value, timeStartValue.Value)
            ' The time picker is only visible for time and datetime pictures, so other types
            ' throw.
            Case Else
                Throw New Exception("Somehow we managed to get into the timeStartValue_Validating " & _
                    "event with a non-time picture type.")
        End Select
        ' Lower-limit test on the converted value; an unbounded lower limit accepts any time.
        If Not _RangeLimits.Low And tmpDouble < _RangeLimits.StartValue Then
            e.Cancel = True
            Dim strInvalidMsg As String
            If _RangeLimits.High Then
                Dim strTempValue As String
                If _PictureType = PictureTypes.SASTime Then
                    ' Time limits are passed unrounded, since a time value is not a whole count.
                    strTempValue = UtilityMethods.SASTimeToString(_RangeLimits.StartValue, False)
                Else
                    strTempValue = UtilityMethods.SASDateTimeToString(_RangeLimits.StartValue, False)
                End If
                strInvalidMsg = String.Format("The value must be greater than or equal to {0}.", strTempValue)
            Else
                Dim strTempValue1 As String
                Dim strTempValue2 As String
                If _PictureType = PictureTypes.SASTime Then
                    strTempValue1 = UtilityMethods.SASTimeToString(_RangeLimits.StartValue, False)
                    strTempValue2 = UtilityMethods.SASTimeToString(_RangeLimits.EndValue, False)
                Else
                    strTempValue1 = UtilityMethods.SASDateTimeToString(_RangeLimits.StartValue, False)
                    strTempValue2 = UtilityMethods.SASDateTimeToString(_RangeLimits.EndValue, False)
                End If
                strInvalidMsg = String.Format("The value must be greater than or equal to {0} and less than or equal to {1}.", _
                    strTempValue1, strTempValue2)
            End If
            MessageBox.Show(Me, "The value entered in the Start Value field is out of range." & ControlChars.CrLf & strInvalidMsg, _
                "Invalid Value")
        Else
            e.Cancel = False
        End If
    End Sub
    ''' <summary>
    ''' Stores the converted time in the working item and mirrors it into txtStartValue, keeping all
    ''' three start inputs in step.
    ''' </summary>
    Private Sub timeStartValue_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles timeStartValue.Validated
        Select Case _PictureType
            Case PictureTypes.SASTime
                _OutputRangeItem.StartValue = UtilityMethods.DotNetDateTimeToSASTime(timeStartValue.Value)
            Case PictureTypes.SASDateTime
                _OutputRangeItem.StartValue = UtilityMethods.DotNetDateAndTimeToSASDateTime(dateStartValue.Value, timeStartValue.Value)
            Case Else
                Throw New Exception("Somehow we managed to get into the timeStartValue_Validated " & _
                    "event with a non-time picture type.")
        End Select
        txtStartValue.Text = _OutputRangeItem.StartValue.ToString(NumberFormatInfo.InvariantInfo)
        ' Applies the same locking of the start include checkbox when the time equals an excluded
        ' limit start.
        If _OutputRangeItem.StartValue = _RangeLimits.StartValue Then
            If Not _RangeLimits.IncludeStartValue Then
                If _OutputRangeItem.IncludeStartValue Then chkIncludeStartValue.Checked = False
                chkIncludeStartValue.Enabled = False
            End If
        Else
            If Not chkIncludeStartValue.Enabled Then chkIncludeStartValue.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' End-date counterpart: converts by picture type and rejects a value above a bounded upper
    ''' limit.
    ''' </summary>
    Private Sub dateEndValue_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles dateEndValue.Validating
        Dim tmpDouble As Double = Double.NaN
        Select Case _PictureType
            Case PictureTypes.SASDate
                tmpDouble = UtilityMethods.DotNetDateTimeToSASDate(dateEndValue.Value)
            Case PictureTypes.SASDateTime
                tmpDouble = UtilityMethods.DotNetDateAndTimeToSASDateTime(dateEndValue.Value, timeEndValue.Value)
            Case Else
                Throw New Exception("Somehow we managed to get into the dateEndValue_Validating " & _
                    "event with a non-date picture type.")
        End Select
        ' For datetime the combined date and time is compared, so the time picker also decides the
        ' outcome.
        If Not _RangeLimits.High And tmpDouble > _RangeLimits.EndValue Then
            e.Cancel = True
            Dim strInvalidMsg As String
            ' Low on the limits means only an upper bound exists, so only the maximum is quoted.
            If _RangeLimits.Low Then
                Dim strTempValue As String
                If _PictureType = PictureTypes.SASDate Then
                    strTempValue = UtilityMethods.SASDateToString(CInt(_RangeLimits.EndValue), False)
                Else
                    strTempValue = UtilityMethods.SASDateTimeToString(_RangeLimits.EndValue, False)
                End If
                strInvalidMsg = String.Format("The value must be less than or equal to {0}.", strTempValue)
            Else
                Dim strTempValue1 As String
                Dim strTempValue2 As String
                If _PictureType = PictureTypes.SASDate Then
                    strTempValue1 = UtilityMethods.SASDateToString(CInt(_RangeLimits.StartValue), False)
                    strTempValue2 = UtilityMethods.SASDateToString(CInt(_RangeLimits.EndValue), False)
                Else
                    strTempValue1 = UtilityMethods.SASDateTimeToString(_RangeLimits.StartValue, False)
                    strTempValue2 = UtilityMethods.SASDateTimeToString(_RangeLimits.EndValue, False)
                End If
                strInvalidMsg = String.Format("The value must be greater than or equal to {0} and less than or equal to {1}.", _
                    strTempValue1, strTempValue2)
            End If
            MessageBox.Show(Me, "The value entered in the End Value field is out of range." & ControlChars.CrLf & strInvalidMsg, _
                "Invalid Value")
        Else
            e.Cancel = False
        End If
    End Sub
    ''' <summary>
    ''' Writes the end date into the working item and the end text box, then applies the end
    ''' include-flag rule.
    ''' </summary>
    Private Sub dateEndValue_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles dateEndValue.Validated
        Select Case _PictureType
            Case PictureTypes.SASDate
                _OutputRangeItem.EndValue = UtilityMethods.DotNetDateTimeToSASDate(dateEndValue.Value)
            Case PictureTypes.SASDateTime
                _OutputRangeItem.EndValue = UtilityMethods.DotNetDateAndTimeToSASDateTime(dateEndValue.Value, timeEndValue.Value)
            Case Else
                Throw New Exception("Somehow we managed to get into the dateEndValue_Validated " & _
                    "event with a non-date picture type.")
        End Select
        ' Writing Text fires txtEndValue_TextChanged, which updates the end checkbox lock.
        txtEndValue.Text = _OutputRangeItem.EndValue.ToString(NumberFormatInfo.InvariantInfo)
        If _OutputRangeItem.EndValue = _RangeLimits.EndValue Then
            If Not _RangeLimits.IncludeEndValue Then
                If _OutputRangeItem.IncludeEndValue Then chkIncludeEndValue.Checked = False
                chkIncludeEndValue.Enabled = False
            End If
        Else
            If Not chkIncludeEndValue.Enabled Then chkIncludeEndValue.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' End-time counterpart: a time picture uses the time of day alone, a datetime picture uses
    ''' both end pickers.
    ''' </summary>
    Private Sub timeEndValue_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles timeEndValue.Validating
        Dim tmpDouble As Double = Double.NaN
        Select Case _PictureType
            Case PictureTypes.SASTime
                tmpDouble = UtilityMethods.DotNetDateTimeToSASTime(timeEndValue.Value)
            Case PictureTypes.SASDateTime
                tmpDouble = UtilityMethods.DotNetDateAndTimeToSASDateTime(dateEndValue.Value, timeEndValue.Value)
            Case Else
                Throw New Exception("Somehow we managed to get into the dateEndValue_Validating " & _
                    "event with a non-date picture type.")
        End Select
        ' Rejects an end above a bounded upper limit; an unbounded upper limit accepts any time.
        If Not _RangeLimits.High And tmpDouble > _RangeLimits.EndValue Then
            e.Cancel = True
            Dim strInvalidMsg As String
            If _RangeLimits.Low Then
                Dim strTempValue As String
                If _PictureType = PictureTypes.SASTime Then
                    strTempValue = UtilityMethods.SASTimeToString(_RangeLimits.EndValue, False)
                Else
                    strTempValue = UtilityMethods.SASDateTimeToString(_RangeLimits.EndValue, False)
                End If
                strInvalidMsg = String.Format("The value must be less than or equal to {0}.", strTempValue)
            Else
                Dim strTempValue1 As String
                Dim strTempValue2 As String
                If _PictureType = PictureTypes.SASTime Then
                    strTempValue1 = UtilityMethods.SASTimeToString(_RangeLimits.StartValue, False)
                    strTempValue2 = UtilityMethods.SASTimeToString(_RangeLimits.EndValue, False)
                Else
                    strTempValue1 = UtilityMethods.SASDateTimeToString(_RangeLimits.StartValue, False)
                    strTempValue2 = UtilityMethods.SASDateTimeToString(_RangeLimits.EndValue, False)
                End If
                strInvalidMsg = String.Format("The value must be greater than or equal to {0} and less than or equal to {1}.", _
                    strTempValue1, strTempValue2)
            End If
            MessageBox.Show(Me, "The value entered in the End Value field is out of range." & ControlChars.CrLf & strInvalidMsg, _
                "Invalid Value")
        Else
            e.Cancel = False
        End If
    End Sub
    ''' <summary>
    ''' Stores the end time and mirrors it into txtEndValue, then applies the end include-flag rule.
    ''' </summary>
    Private Sub timeEndValue_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles timeEndValue.Validated
        Select Case _PictureType
            Case PictureTypes.SASTime
                _OutputRangeItem.EndValue = UtilityMethods.DotNetDateTimeToSASTime(timeEndValue.Value)
            Case PictureTypes.SASDateTime
                _OutputRangeItem.EndValue = UtilityMethods.DotNetDateAndTimeToSASDateTime(dateEndValue.Value, timeEndValue.Value)
            Case Else
                Throw New Exception("Somehow we managed to get into the timeEndValue_Validated " & _
                    "event with a non-date picture type.")
        End Select
        txtEndValue.Text = _OutputRangeItem.EndValue.ToString(NumberFormatInfo.InvariantInfo)
        If _OutputRangeItem.EndValue = _RangeLimits.EndValue Then
            If Not _RangeLimits.IncludeEndValue Then
                If _OutputRangeItem.IncludeEndValue Then chkIncludeEndValue.Checked = False
                chkIncludeEndValue.Enabled = False
            End If
        Else
            If Not chkIncludeEndValue.Enabled Then chkIncludeEndValue.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' The mask is stored as typed, including an empty string; btnAdd_Click handles a blank mask.
    ''' </summary>
    Private Sub txtMaskString_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMaskString.Validated
        _OutputRangeItem.Mask = txtMaskString.Text
    End Sub
    ''' <summary>
    ''' With NoEdit checked, the code-insert button is disabled, so no picture codes can be inserted
    ''' into the mask.
    ''' </summary>
    Private Sub chkNoEdit_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkNoEdit.CheckedChanged
        _OutputRangeItem.NoEdit = chkNoEdit.Checked
        btnMaskStringInsertCode.Enabled = Not chkNoEdit.Checked
    End Sub
    Private Sub chkUsePrefix_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUsePrefix.CheckedChanged
        _OutputRangeItem.UsePrefix = chkUsePrefix.Checked
    End Sub
    ''' <summary>
    ''' The prefix is stored as typed; UsePrefix is kept separately, so clearing the checkbox does
    ''' not clear the text.
    ''' </summary>
    Private Sub txtPrefix_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPrefix.Validated
        _OutputRangeItem.Prefix = txtPrefix.Text
    End Sub
    Private Sub chkUseFillChar_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUseFillChar.CheckedChanged
        _OutputRangeItem.UseFillChar = chkUseFillChar.Checked
    End Sub
    ''' <summary>
    ''' Only the first character is kept, and an empty box stores a space; since UpdateControlValues
    ''' trims the shown value, a space fill displays as an empty box and reads back as a space.
    ''' </summary>
    Private Sub txtFillChar_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFillChar.Validated
        Dim tmpChar As Char() = txtFillChar.Text.ToCharArray
        If tmpChar.Length > 0 Then
            _OutputRangeItem.FillChar = tmpChar(0)
        Else
            _OutputRangeItem.FillChar = " "c
        End If
    End Sub
    ''' <summary>
    ''' Stores the flag and re-derives whether the multiplier box is editable, using the same rule
    ''' as the PictureType setter.
    ''' </summary>
    Private Sub chkUseMultiplier_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUseMultiplier.CheckedChanged
        _OutputRangeItem.UseMultiplier = chkUseMultiplier.Checked
        txtMultiplier.Enabled = ((_PictureType = PictureTypes.Numeric) And chkUseMultiplier.Checked)
    End Sub
    ''' <summary>
    ''' Rejects a blank, unparsable or zero multiplier; any other value, negatives included, passes.
    ''' Cancelling holds focus in the box.
    ''' </summary>
    Private Sub txtMultiplier_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtMultiplier.Validating
        Dim tmpDouble As Double
        Dim strInvalidMsg As String
        ' Whitespace-only text counts as blank, so "   " gets the no-value message rather than the
        ' invalid one.
        If txtMultiplier.Text.Trim.Length > 0 Then
            If Not Double.TryParse(txtMultiplier.Text, NumberStyles.Float, NumberFormatInfo.InvariantInfo, tmpDouble) Then
                e.Cancel = True
                strInvalidMsg = "The value entered in the Multiplier field is invalid."
            Else
                If tmpDouble <> 0 Then
                    e.Cancel = False
                Else
                    e.Cancel = True
                    strInvalidMsg = "The value entered in the Multiplier field is zero, which is invalid ."
                End If
            End If
        Else
            e.Cancel = True
            strInvalidMsg = "There is no value entered in the Multiplier field."
        End If
        ' One message box covers all three failures, with the specific reason put first.
        If e.Cancel Then
            MessageBox.Show(Me, strInvalidMsg & ControlChars.CrLf & _
                "The value  must consist of a single non-zero integer, floating point," & ControlChars.CrLf & _
                "or scientific notation value. Entering a value of 1 will display the" & ControlChars.CrLf & _
                "formatted value with the decimal position unaltered.", _
                 "Invalid Numeric Value")
        End If
    End Sub
    ''' <summary>
    ''' Runs only once Validating has accepted a non-zero number, so the parse is expected to
    ''' succeed here.
    ''' </summary>
    Private Sub txtMultiplier_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMultiplier.Validated
        Dim tmpDouble As Double
        If Not Double.TryParse(txtMultiplier.Text, NumberStyles.Float, NumberFormatInfo.InvariantInfo, tmpDouble) Then
            Throw New Exception("Somehow, we got to the Validated event handler for txtMultiplier with an invalid double string. This would be one of those internal errors!")
        End If
        _OutputRangeItem.Multiplier = tmpDouble
    End Sub
    ''' <summary>
    ''' Checks the finished item in two stages and only sets DialogResult when both pass; an early
    ''' Exit Sub keeps the dialog open.
    ''' </summary>
    Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        'Deal w/ the potential for input errors before giving the OK to the main dialog
        If _OutputRangeItem.IsUndefinedRange Then
            If MessageBox.Show(Me, "This range cannot be added to the format because the Mask field is blank" & ControlChars.CrLf & _
                    "without the option to treat the Mask value as a text string selected." & ControlChars.CrLf & _
                    "Do you want to the empty Mask value to be treated as a text string?", _
                    "Mask Settings Conflict", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.Yes Then
                chkNoEdit.Checked = True
            Else
                txtMaskString.Focus()
                Exit Sub
            End If
        End If
        ' Both sides bounded, equal values and both excluded leave no value in the range; for
        ' example, start 5 and end 5 with both include flags off is refused.
        If Not _OutputRangeItem.Low And Not _OutputRangeItem.High And _OutputRangeItem.StartValue = _OutputRangeItem.EndValue And _
                Not _OutputRangeItem.IncludeStartValue And Not _OutputRangeItem.IncludeEndValue Then
            MessageBox.Show(Me, "Because the Start Value and End Values are the same and both of the values have" & ControlChars.CrLf & _
                "been excluded from the range, the range, in effect, contains no values." & ControlChars.CrLf & _
                "Either modify the range or press the Cancel button to dismiss the dialog.", _
                "Empty Range", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            ' Returns focus to the first start input visible for the picture type; datetime
            ' focuses the date picker.
            Select Case _PictureType
                Case PictureTypes.Numeric
                    txtStartValue.Focus()
                Case PictureTypes.SASDate
                    dateStartValue.Focus()
                Case PictureTypes.SASTime
                    timeStartValue.Focus()
                Case PictureTypes.SASDateTime
                    dateStartValue.Focus()
            End Select
            Exit Sub
        End If
        ' Otherwise, tell the main form to go ahead and add thie item
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    ''' <summary>
    ''' Shows the help form modally, then disposes it, since a form shown with ShowDialog is not
    ''' disposed when it closes.
    ''' </summary>
    Private Sub btnMaskStringHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMaskStringHelp.Click
        Dim frmHelp As New RangesHelpForm
        frmHelp.ShowDialog(Me)
        frmHelp.Dispose()
    End Sub

    ''' <summary>
    ''' Opens the code menu at the button's right edge, level with its top, so it unfolds beside the
    ''' button.
    ''' </summary>
    Private Sub btnMaskStringInsertCode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMaskStringInsertCode.Click
        mnuMaskStringPopup.Show(Me, New Point(btnMaskStringInsertCode.Left + btnMaskStringInsertCode.Width, btnMaskStringInsertCode.Top))
    End Sub
#End Region

#Region "Private methods for updating form state and user interface..."
    ''' <summary>
    ''' Shows or hides the options group and resizes the form so its client area ends just below the
    ''' last visible group, keeping the button area's height.
    ''' </summary>
    Private Sub ShowOptions(ByVal Show As Boolean)
        grpOptions.Visible = Show
        _OptionsAreShown = Show
        If Show Then
            ' Height minus ClientSize.Height is the window frame; the rest is the new client
            ' height: the gap from btnAdd.Top to the client bottom, plus the options group's
            ' bottom, plus 10. With a frame of 30, client 300, btnAdd.Top 260 and options at top
            ' 200 and height 150, the client becomes 40 + 350 + 10 = 400 and Height 430.
            Me.Height = Me.Height - Me.ClientSize.Height + (Me.ClientSize.Height - btnAdd.Top) + grpOptions.Top + grpOptions.Height + 10
            btnShowOptions.Text = "<<< Hide Options"
            ' The form only grows when expanding, so only then is it moved up to keep its bottom
            ' inside the working area.
            If Me.Top + Me.Height > System.Windows.Forms.SystemInformation.WorkingArea.Bottom Then
                Me.Top = System.Windows.Forms.SystemInformation.WorkingArea.Bottom - Me.Height
            End If
        Else
            ' Collapsing uses the range group's bottom in the same formula, trimming the form to
            ' the bound controls.
            Me.Height = Me.Height - Me.ClientSize.Height + (Me.ClientSize.Height - btnAdd.Top) + grpRange.Top + grpRange.Height + 10
            btnShowOptions.Text = "Show Options >>>"
        End If
    End Sub
    ''' <summary>
    ''' Pushes every field of the working item into the controls; the control events this fires
    ''' write the same values back into the item.
    ''' </summary>
    Private Sub UpdateControlValues()
        If _OutputRangeItem.Low Then
            ' Selecting a bound option fires its CheckedChanged handler, which sets Low and
            ' enables or disables the start inputs.
            optLow.Select()
        Else
            optUseStartValue.Select()
        End If
        ' Invariant formatting matches the invariant parsing in the Validating handlers, so the
        ' text round-trips on any culture.
        txtStartValue.Text = _OutputRangeItem.StartValue.ToString(NumberFormatInfo.InvariantInfo)
        ' A date picture's value counts days; the others count seconds, which the datetime
        ' conversion takes. The time picker shows the time part of the same DateTime.
        dateStartValue.Value = If(_PictureType = PictureTypes.SASDate, UtilityMethods.SASDateToDotNetDateTime(_OutputRangeItem.StartValue), UtilityMethods.SASDateTimeToDotNetDateTime(_OutputRangeItem.StartValue))
        timeStartValue.Value = dateStartValue.Value
        chkIncludeStartValue.Checked = _OutputRangeItem.IncludeStartValue

        ' Same as the start: the selected option's handler sets High and the enabled state of the
        ' end inputs.
        If _OutputRangeItem.High Then
            optHigh.Select()
        Else
            optUseEndValue.Select()
        End If
        txtEndValue.Text = _OutputRangeItem.EndValue.ToString(NumberFormatInfo.InvariantInfo)
        ' End pickers use the same conversion choice as the start, based on the current picture
        ' type.
        dateEndValue.Value = If(_PictureType = PictureTypes.SASDate, UtilityMethods.SASDateToDotNetDateTime(_OutputRangeItem.EndValue), UtilityMethods.SASDateTimeToDotNetDateTime(_OutputRangeItem.EndValue))
        timeEndValue.Value = dateEndValue.Value
        chkIncludeEndValue.Checked = _OutputRangeItem.IncludeEndValue

        txtMaskString.Text = _OutputRangeItem.Mask
        chkNoEdit.Checked = _OutputRangeItem.NoEdit

        chkUsePrefix.Checked = _OutputRangeItem.UsePrefix
        txtPrefix.Text = _OutputRangeItem.Prefix

        chkUseFillChar.Checked = _OutputRangeItem.UseFillChar
        ' Trimmed so that the default space fill shows as an empty box.
        txtFillChar.Text = _OutputRangeItem.FillChar.ToString.Trim

        chkUseMultiplier.Checked = _OutputRangeItem.UseMultiplier
        ' The multiplier text also uses invariant formatting so txtMultiplier_Validating can parse
        ' it back.
        txtMultiplier.Text = _OutputRangeItem.Multiplier.ToString(NumberFormatInfo.InvariantInfo)
    End Sub
#End Region

#Region "Overridden methods in base class..."
    ''' <summary>
    ''' Moves focus to the mask each time the form becomes active, including on return from the help
    ''' form.
    ''' </summary>
    Protected Overrides Sub OnActivated(ByVal e As System.EventArgs)
        txtMaskString.Focus()
    End Sub
#End Region

#Region "Menu item handling methods..."
    ''' <summary>
    ''' Each menu handler replaces the mask's current selection, or inserts at the caret, with one
    ''' code, then refocuses the mask so typing can continue.
    ''' </summary>
    Private Sub mitmLeadingSpace_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mitmLeadingSpace.Click
        ' Inserts the code "0" into the mask.
        txtMaskString.SelectedText = "0"
        txtMaskString.Focus()
    End Sub
    Private Sub mitmLeadingZero_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mitmLeadingZero.Click
        ' Inserts the code "9" into the mask.
        txtMaskString.SelectedText = "9"
        txtMaskString.Focus()
    End Sub
    Private Sub mitmAbbrvWkDayName_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mitmAbbrvWkDayName.Click
        ' Date codes use a percent sign followed by one letter; these items are only enabled for
        ' date and datetime pictures.
        txtMaskString.SelectedText = "%a"
        txtMaskString.Focus()
    End Sub
    Private Sub mitmFullWkDayName_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mitmFullWkDayName.Click
        txtMaskString.SelectedText = "%A"
        txtMaskString.Focus()
    End Sub
    Private Sub mitmAbbrevMonthName_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mitmAbbrevMonthName.Click
        txtMaskString.SelectedText = "%b"
        txtMaskString.Focus()
    End Sub
    Private Sub mitmFullMonthName_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mitmFullMonthName.Click
        txtMaskString.SelectedText = "%B"
        txtMaskString.Focus()
    End Sub
    Private Sub mitmYearWOCentury_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mitmYearWOCentury.Click
        txtMaskString.SelectedText = "%y"
        txtMaskString.Focus()
    End Sub
    Private Sub mitmYearWCentury_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mitmYearWCentury.Click
        txtMaskString.SelectedText = "%Y"
        txtMaskString.Focus()
    End Sub
    Private Sub mitmMonth_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mitmMonth.Click
        txtMaskString.SelectedText = "%m"
        txtMaskString.Focus()
    End Sub
    Private Sub mitmDayOfMonth_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mitmDayOfMonth.Click
        txtMaskString.SelectedText = "%d"
        txtMaskString.Focus()
    End Sub
    Private Sub mitmDayOfYear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mitmDayOfYear.Click
        txtMaskString.SelectedText = "%j"
        txtMaskString.Focus()
    End Sub
    Private Sub mitmWeekday_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mitmWeekday.Click
        txtMaskString.SelectedText = "%w"
        txtMaskString.Focus()
    End Sub
    Private Sub mitmWeekNumber_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mitmWeekNumber.Click
        txtMaskString.SelectedText = "%U"
        txtMaskString.Focus()
    End Sub
    Private Sub mitmHour24_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mitmHour24.Click
        ' Time codes follow the same percent-letter form; these items are only enabled for time
        ' and datetime pictures.
        txtMaskString.SelectedText = "%H"
        txtMaskString.Focus()
    End Sub
    Private Sub mitmHour12_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mitmHour12.Click
        txtMaskString.SelectedText = "%I"
        txtMaskString.Focus()
    End Sub
    Private Sub mitmMinute_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mitmMinute.Click
        txtMaskString.SelectedText = "%M"
        txtMaskString.Focus()
    End Sub
    Private Sub mitmSecond_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mitmSecond.Click
        txtMaskString.SelectedText = "%S"
        txtMaskString.Focus()
    End Sub
    Private Sub mitmAMPM_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mitmAMPM.Click
        txtMaskString.SelectedText = "%p"
        txtMaskString.Focus()
    End Sub
    Private Sub mitmPercent_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mitmPercent.Click
        ' Inserts a doubled percent sign; the percent item stays enabled for every picture type.
        txtMaskString.SelectedText = "%%"
        txtMaskString.Focus()
    End Sub
#End Region

End Class
End Namespace
