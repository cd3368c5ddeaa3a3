' A dialog that lets the user build a list of test values and see how each one renders through a
' temporary SAS PICTURE format built from caller-supplied range code. The caller sets Consumer,
' ServerName, FormatCode and PictureType, and optionally DefaultWidth and TestValues, before
' showing the form. OnLoad checks those settings, submits PROC FORMAT code for the temporary
' format, and fills in the formatted column for any values already listed. Each list item keeps
' its raw value in Tag and its formatted text in the second column, produced by GetFormattedValue
' through the workspace format service. The Add, Modify and Remove handlers edit the list, and
' OnClosing deletes the temporary format.
Imports System.ComponentModel
Imports SAS.Shared.AddIns
Imports SAS

Namespace CYDALIA.CustomTasks
Partial Public Class TestRanges
    Inherits System.Windows.Forms.Form

#Region " Internal variables "
    Private _consumer As ISASTaskConsumer = Nothing
    Private _serverName As String = String.Empty
    ''' <summary>
    ''' Chooses which input control is shown and how raw values are turned into display text; it
    ''' starts as numeric until the PictureType setter changes it.
    ''' </summary>
    Private _pictureType As Integer = PictureTypes.Numeric
    Private _defaultWidth As Integer = 12
    Private _formatCode As String = String.Empty
    ''' <summary>
    ''' Becomes True only after OnLoad submits the temporary format. GetFormattedValue returns an
    ''' empty string while it is False, and OnClosing deletes the format only when it is True.
    ''' </summary>
    Private tempFormatCreated As Boolean = False
#End Region

    Public WriteOnly Property Consumer() As ISASTaskConsumer
        Set(ByVal Value As ISASTaskConsumer)
            _consumer = Value
        End Set
    End Property
    Public WriteOnly Property ServerName() As String
        Set(ByVal Value As String)
            _serverName = Value
        End Set
    End Property
    Public WriteOnly Property PictureType() As Integer
        Set(ByVal Value As Integer)
            ' Only 0 through 3 are accepted, matching the four cases the Select blocks in this
            ' form handle.
            If Value < 0 Or Value > 3 Then
                Throw New ArgumentException("The value of PictureType must be 0, 1, 2 or 3.", "PictureType")
            End If

            _pictureType = Value
            ' The text box is shown only for numeric pictures. The date picker is shown for date
            ' and datetime pictures, and the time picker for time and datetime pictures. Each
            ' shown picker is moved to the text box's position, except that for datetime the time
            ' picker sits 8 pixels to the right of the date picker.
            txtTestValue.Visible = (_pictureType = PictureTypes.Numeric)
            dateTestValue.Visible = ((_pictureType = PictureTypes.SASDate) Or (_pictureType = PictureTypes.SASDateTime))
            timeTestValue.Visible = ((_pictureType = PictureTypes.SASTime) Or (_pictureType = PictureTypes.SASDateTime))

            If (_pictureType = PictureTypes.SASDate) Or (_pictureType = PictureTypes.SASDateTime) Then
                dateTestValue.Location = New Point(txtTestValue.Left, txtTestValue.Top)
            End If
            If _pictureType = PictureTypes.SASTime Then
                timeTestValue.Location = New Point(txtTestValue.Left, txtTestValue.Top)
            ElseIf _pictureType = PictureTypes.SASDateTime Then
                timeTestValue.Location = New Point(dateTestValue.Left + dateTestValue.Width + 8, txtTestValue.Top)
            End If
        End Set
    End Property
    Public WriteOnly Property FormatCode() As String
        Set(ByVal Value As String)
            _formatCode = Value
        End Set
    End Property
    Public WriteOnly Property DefaultWidth() As Integer
        Set(ByVal Value As Integer)
            ' The width is passed as the format length to the format service, so it is limited to
            ' 1 through 40.
            If Value < 1 Or Value > 40 Then
                Throw New ArgumentException("The value for DefaultWidth must be between 1 and 40 (inclusive).", "DefaultWidth")
            End If
            _defaultWidth = Value
        End Set
    End Property
    Public Property TestValues() As Double()
        Get
            ' An empty list gives ret(-1), which is a zero-length array.
            Dim ret(lvwTestValues.Items.Count - 1) As Double
            For i As Integer = 0 To lvwTestValues.Items.Count - 1
                'The tag of each item contains the value as a double
                ret(i) = CType(lvwTestValues.Items(i).Tag, Double)
            Next
            Return ret
        End Get
        Set(ByVal Value As Double())
            ' The incoming array must not be Nothing. If this setter runs before OnLoad,
            ' GetFormattedValue returns an empty string because the format does not exist yet, and
            ' OnLoad later fills the second column from each Tag.
            For Each currentItem As ListViewItem In lvwTestValues.Items
                currentItem.Tag = Nothing
            Next
            lvwTestValues.Items.Clear()

            Dim currentListViewItem As ListViewItem
            For i As Integer = 0 To Value.GetLength(0) - 1
                currentListViewItem = New ListViewItem()
                Select Case _pictureType
                    Case PictureTypes.Numeric
                        currentListViewItem.SubItems(0).Text = Value(i).ToString
                    Case PictureTypes.SASDate
                        currentListViewItem.SubItems(0).Text = UtilityMethods.SASDateToString(CInt(Value(i)), False)
                    Case PictureTypes.SASTime
                        currentListViewItem.SubItems(0).Text = UtilityMethods.SASTimeToString(Value(i), False)
                    Case PictureTypes.SASDateTime
                        currentListViewItem.SubItems(0).Text = UtilityMethods.SASDateTimeToString(Value(i), False)
                End Select

                'Get and display the formatted value, coming back from the SAS Server
                currentListViewItem.SubItems.Add(GetFormattedValue(Value(i)))

                currentListViewItem.Tag = Value(i)
                lvwTestValues.Items.Add(currentListViewItem)
            Next

            'Set the first item in the listbox as selected
            If lvwTestValues.Items.Count > 0 Then lvwTestValues.Items(0).Selected = True
        End Set
    End Property

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' The resource name must match the embedded resource exactly; otherwise
        ' GetManifestResourceStream yields Nothing and the Icon constructor fails.
        Icon = New Icon(System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("CYDALIA.CustomTasks.TestRanges.ico"))

        ' Both pickers start at the current moment with milliseconds dropped, and the time picker
        ' shares the same value.
        dateTestValue.Value = UtilityMethods.DotNetDateTimeDropMillisecs(Date.Now)
        timeTestValue.Value = dateTestValue.Value
    End Sub

#Region " Form Loading & Unloading "
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        ' These three checks make Consumer, ServerName and FormatCode mandatory before the form is
        ' shown.
        If _consumer Is Nothing Then Throw New Exception("Expected to have a valid ISASTaskConsumer at this point.")
        If _serverName.Length = 0 Then Throw New Exception("Expected to have a valid SAS server name at this point.")
        If _formatCode.Length = 0 Then Throw New Exception("Expected to have some PROC FORMAT range code at this point.")

        'Need to create a temporary format for formatting purposes, so that the format
        'crafted from the range definitions isn't disturbed
        _consumer.Submit.SubmitCode(String.Format("PROC FORMAT;{0}    PICTURE _EG_FMT_{0}{1};{0}RUN;{0}{0}", vbCrLf, _formatCode), _serverName, False)

        ' The submitted text is PROC FORMAT, then a PICTURE statement named _EG_FMT_ followed by
        ' FormatCode and a semicolon, then RUN, with each part separated by CR/LF. Setting the
        ' flag afterwards lets GetFormattedValue start working.
        tempFormatCreated = True

        'Now find the formatted value for each of the existing test values
        For Each currentItem As ListViewItem In lvwTestValues.Items
            ' Every item added by this form already has a second sub-item, so index 1 exists; this
            ' pass replaces the empty text left by earlier calls.
            currentItem.SubItems(1).Text = GetFormattedValue(CType(currentItem.Tag, Double))
        Next

        UpdateButtonStates()
    End Sub

    Protected Overloads Overrides Sub OnClosing(ByVal e As CancelEventArgs)
        If tempFormatCreated = True Then
            ' This removes the temporary format entry from the WORK.FORMATS catalog. Resetting the
            ' flag keeps a later close from submitting the delete again.
            _consumer.Submit.SubmitCode(String.Format("PROC CATALOG CAT=WORK.FORMATS;{0}    DELETE _EG_FMT_ / ENTRYTYPE=FORMAT;{0}RUN;{0}{0}", vbCrLf), _serverName, False)
            tempFormatCreated = False
        End If
    End Sub

#End Region

#Region " Internal Methods "

    ''' <summary>
    ''' Formats one value through the temporary format by building single-element arrays: format
    ''' type 0, name _EG_FMT_, length _defaultWidth, 0 decimals, and a missing flag of 0. It loads a
    ''' handle, formats, and unloads on every call. It returns an empty string when there is no
    ''' consumer or format yet, when there is no workspace, or when the load reports errors. It
    ''' throws when the service throws or reports a formatting error.
    ''' </summary>
    Private Function GetFormattedValue(ByVal value As Double) As String
        Dim fmtTypes() As Integer = {0}
        Dim fmtNames() As String = {"_EG_FMT_"}
        Dim fmtValues(,) As Double = {{value}}
        Dim fmtLengths() As Integer = {_defaultWidth}
        Dim fmtDecimals() As Integer = {0}
        Dim fmtMissing(,) As Byte = {{0}}

        Dim fmtHandles As System.Array = Nothing
        Dim loadErrors As System.Array = Nothing
        Dim formattedValues As System.Array = Nothing
        Dim formatErrors As System.Array = Nothing
        Dim errorIndices As System.Array = Nothing
        Dim errorCodes As System.Array = Nothing
        Dim errorMessages As System.Array = Nothing

        ' VB's Or evaluates both sides, but both operands here are plain field reads, so that
        ' causes no trouble.
        If _consumer Is Nothing Or Not tempFormatCreated = True Then
            Return String.Empty
        End If

        Try
            Dim workspace As IWorkspace = CType(_consumer.Workspace(_serverName), SAS.IWorkspace)
            If workspace Is Nothing Then Return String.Empty

            Call workspace.Utilities.FormatService.Load(fmtTypes, fmtNames, fmtHandles, loadErrors)
            If loadErrors.GetLength(0) <> 0 Then Return String.Empty

            Call workspace.Utilities.FormatService.FormatNumericValues(fmtHandles, fmtLengths, fmtDecimals, fmtValues, fmtMissing, formattedValues, formatErrors, errorIndices, errorCodes, errorMessages)
            Call workspace.Utilities.FormatService.Unload(fmtHandles)
        Catch exc As Exception
            Throw New Exception("An exception was thrown while attempting to format a test value.", exc)
        End Try

        If formatErrors.GetLength(0) <> 0 Then Throw New Exception("The SAS Server generated an exception while attempting to format a test value.")

        ' The results come back as a two-dimensional array, and the single value sits at position
        ' (0, 0).
        Return CType(formattedValues.GetValue(0, 0), String)
    End Function

    ''' <summary>
    ''' Modify and Remove both index SelectedItems(0), so they are enabled only while at least one
    ''' item is selected.
    ''' </summary>
    Private Sub UpdateButtonStates()
        Dim selectionExists As Object = (lvwTestValues.SelectedIndices.Count > 0)
        btnModify.Enabled = (selectionExists = True)
        btnRemove.Enabled = (selectionExists = True)
    End Sub

#End Region

#Region " Control Event Handlers "

    Private Sub lvwTestValues_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwTestValues.SelectedIndexChanged
        If lvwTestValues.SelectedIndices.Count <> 0 Then
            Select Case _pictureType
                Case PictureTypes.Numeric
                    ' The value is written with the invariant culture, so the invariant parse in
                    ' Validating, Add and Modify reads it back unchanged.
                    txtTestValue.Text = CType(lvwTestValues.SelectedItems(0).Tag, Double).ToString(System.Globalization.NumberFormatInfo.InvariantInfo)
                Case PictureTypes.SASDate
                    dateTestValue.Value = UtilityMethods.SASDateToDotNetDateTime(CType(lvwTestValues.SelectedItems(0).Tag, Double))
                Case PictureTypes.SASTime
                    timeTestValue.Value = UtilityMethods.SASTimeToDotNetDateTime(CType(lvwTestValues.SelectedItems(0).Tag, Double))
                Case PictureTypes.SASDateTime
                    ' For datetime, both pickers receive the same converted value; the date picker
                    ' supplies the date part and the time picker the time part.
                    dateTestValue.Value = UtilityMethods.SASDateTimeToDotNetDateTime(CType(lvwTestValues.SelectedItems(0).Tag, Double))
                    timeTestValue.Value = dateTestValue.Value
            End Select
        Else
            ' With no selection, the inputs reset to 0 and to the current moment without
            ' milliseconds.
            txtTestValue.Text = "0"
            dateTestValue.Value = UtilityMethods.DotNetDateTimeDropMillisecs(Date.Now)
            timeTestValue.Value = dateTestValue.Value
        End If
        UpdateButtonStates()
    End Sub

    Private Sub txtTestValue_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtTestValue.Validating
        Dim parsedNum As Double
        ' Parsing uses the invariant culture with optional surrounding white space, a leading
        ' sign, a decimal point and an exponent. For example, "-1.5E3" passes, but "1,000" fails
        ' because thousands separators are not allowed. Setting Cancel keeps focus in the field.
        If Double.TryParse(txtTestValue.Text, System.Globalization.NumberStyles.AllowLeadingWhite Or System.Globalization.NumberStyles.AllowTrailingWhite Or System.Globalization.NumberStyles.AllowExponent Or System.Globalization.NumberStyles.AllowDecimalPoint Or System.Globalization.NumberStyles.AllowLeadingSign, System.Globalization.NumberFormatInfo.InvariantInfo, parsedNum) = False Then
            e.Cancel = True
            MessageBox.Show(Me, "The value entered in the Test Value field is invalid." & Chr(13) & Chr(10) & "It must consist of a single integer, floating point, or scientific notation value.", "Invalid Numeric Value")
        Else
            e.Cancel = False
        End If
    End Sub

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        'Holds the value as a double
        Dim parsedNum As Double

        ' The raw value comes from whichever input control matches the picture type. Numeric input
        ' is parsed again, relying on Validating to have rejected bad text already.
        Dim currentItem As New ListViewItem()
        Select Case _pictureType
            Case PictureTypes.Numeric
                If Not Double.TryParse(txtTestValue.Text, System.Globalization.NumberStyles.AllowLeadingWhite Or System.Globalization.NumberStyles.AllowTrailingWhite Or System.Globalization.NumberStyles.AllowExponent Or System.Globalization.NumberStyles.AllowDecimalPoint Or System.Globalization.NumberStyles.AllowLeadingSign, System.Globalization.NumberFormatInfo.InvariantInfo, parsedNum) Then
                    Throw New Exception("The Test Value field contains an invalid number. We should not have reached this point if it did.")
                End If
                currentItem.SubItems(0).Text = parsedNum.ToString
            Case PictureTypes.SASDate
                parsedNum = UtilityMethods.DotNetDateTimeToSASDate(dateTestValue.Value)
                currentItem.SubItems(0).Text = UtilityMethods.SASDateToString(CInt(parsedNum), False)
            Case PictureTypes.SASTime
                parsedNum = UtilityMethods.DotNetDateTimeToSASTime(timeTestValue.Value)
                currentItem.SubItems(0).Text = UtilityMethods.SASTimeToString(parsedNum, False)
            Case PictureTypes.SASDateTime
                ' The date picker supplies the date part and the time picker the time part of a
                ' single SAS datetime value.
                parsedNum = UtilityMethods.DotNetDateAndTimeToSASDateTime(dateTestValue.value, timeTestValue.Value)
                currentItem.SubItems(0).Text = UtilityMethods.SASDateTimeToString(parsedNum, False)
        End Select

        ' Tag holds the raw number that TestValues and the selection handler read back, so it must
        ' be set for every picture type.
        currentItem.Tag = parsedNum
        currentItem.SubItems.Add(GetFormattedValue(parsedNum))
        lvwTestValues.Items.Add(currentItem)
        ' Selecting the new item raises SelectedIndexChanged, which refreshes the inputs and the
        ' button states.
        currentItem.Selected = True
    End Sub

    ''' <summary>
    ''' Uses the same conversions as Add, but overwrites the selected item's text, Tag and formatted
    ''' column in place. A selection is guaranteed because the button is enabled only when one
    ''' exists.
    ''' </summary>
    Private Sub btnModify_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnModify.Click
        'Holds the value as a double
        Dim parsedNum As Double

        Select Case _pictureType
            Case PictureTypes.Numeric
                If Not Double.TryParse(txtTestValue.Text, System.Globalization.NumberStyles.AllowLeadingWhite Or System.Globalization.NumberStyles.AllowTrailingWhite Or System.Globalization.NumberStyles.AllowExponent Or System.Globalization.NumberStyles.AllowDecimalPoint Or System.Globalization.NumberStyles.AllowLeadingSign, System.Globalization.NumberFormatInfo.InvariantInfo, parsedNum) Then
                    Throw New Exception("The Test Value field contains an invalid number. We should not have reached this point if it did.")
                End If
                lvwTestValues.SelectedItems(0).SubItems(0).Text = parsedNum.ToString
            Case PictureTypes.SASDate
                parsedNum = UtilityMethods.DotNetDateTimeToSASDate(dateTestValue.Value)
                lvwTestValues.SelectedItems(0).SubItems(0).Text = UtilityMethods.SASDateToString(CInt(parsedNum), False)
            Case PictureTypes.SASTime
                parsedNum = UtilityMethods.DotNetDateTimeToSASTime(timeTestValue.Value)
                lvwTestValues.SelectedItems(0).SubItems(0).Text = UtilityMethods.SASTimeToString(parsedNum, False)
            Case PictureTypes.SASDateTime
                parsedNum = UtilityMethods.DotNetDateAndTimeToSASDateTime(dateTestValue.value, timeTestValue.Value)
                lvwTestValues.SelectedItems(0).SubItems(0).Text = UtilityMethods.SASDateTimeToString(parsedNum, False)
        End Select

        lvwTestValues.SelectedItems(0).Tag = parsedNum
        lvwTestValues.SelectedItems(0).SubItems(1).Text = GetFormattedValue(parsedNum)
    End Sub

    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        ' The index is saved before removal so the selection can stay in place. For example,
        ' removing index 2 from three items leaves two, so the index is clamped to 1 and the new
        ' last item is selected.
        Dim selIndex As Integer = lvwTestValues.SelectedIndices(0)
        Dim target As ListViewItem = lvwTestValues.SelectedItems(0)
        target.Tag = Nothing
        target.Remove()
        If lvwTestValues.Items.Count > 0 Then
            If selIndex > lvwTestValues.Items.Count - 1 Then selIndex = lvwTestValues.Items.Count - 1
            lvwTestValues.Items(selIndex).Selected = True
        End If
    End Sub

#End Region

End Class
End Namespace
