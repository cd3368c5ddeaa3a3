Imports System.IO
Imports CYDALIA.CustomTasks.CYDALIA.CustomTasks

Public Class PicFormatTests
    ''' <summary>A defined range as the range editor hands it to the definition panel.</summary>
    Private Shared Function Range(ByVal low As Double?, ByVal high As Double?, ByVal mask As String) As RangeItem
        ' A missing bound sets the Low or High flag, which marks an open end, and leaves that
        ' value field at its default. For example, Range(Nothing, 0, m) is LOW to 0.
        Dim item As New RangeItem With {.Mask = mask, .Low = Not low.HasValue, .High = Not high.HasValue}
        If low.HasValue Then item.StartValue = low.Value
        If high.HasValue Then item.EndValue = high.Value
        Return item
    End Function

    ''' <summary>
    ''' The names are read by reflection with GetField, so each must be a public field of RangeItem
    ''' rather than a property. Their order is the order of the saved elements.
    ''' </summary>
    Private Shared ReadOnly RangeFields As String() = {"Low", "StartValue", "IncludeStartValue", "High", "EndValue", "IncludeEndValue", "Mask", "NoEdit",
                                                       "UsePrefix", "Prefix", "UseFillChar", "FillChar", "UseMultiplier", "Multiplier"}

    ''' <summary>The saved state of a picture on the wizard's second page, as the host hands it back.</summary>
    Private Shared Function State(ByVal pictureType As PictureTypes, ByVal testValues As Double(), ByVal ParamArray ranges() As RangeItem) As String
        ' Page 2 makes the wizard reopen on its second page. Ranges and test values are saved as
        ' numbered elements (RangeItem0, TestValueItem0 and so on) after a count element. Field
        ' values go in as XElement content, which LINQ to XML writes in XML form (lowercase
        ' booleans, decimal points) whatever the current culture.
        Return (<PicFormat><CurrentPage>2</CurrentPage><FormatName>F</FormatName><PictureType><%= CInt(pictureType) %></PictureType>
                    <ServerName>Local</ServerName><LibraryName>WORK</LibraryName><UseDefaultWidth>false</UseDefaultWidth><DefaultWidth>12</DefaultWidth>
                    <UseMinimumWidth>false</UseMinimumWidth><MinimumWidth>1</MinimumWidth><UseMaximumWidth>false</UseMaximumWidth><MaximumWidth>40</MaximumWidth>
                    <RangeItems><RangeItemCount><%= ranges.Length %></RangeItemCount>
                        <%= ranges.Select(Function(r, i) <<%= "RangeItem" & i %>><%= RangeFields.Select(Function(f) New XElement(f, GetType(RangeItem).GetField(f).GetValue(r))) %></>) %>
                    </RangeItems>
                    <UseMissingLabel>false</UseMissingLabel><MissingLabel></MissingLabel><UseOTHERLabel>false</UseOTHERLabel><OTHERLabel></OTHERLabel>
                    <TestValueItems><TestValueItemCount><%= testValues.Length %></TestValueItemCount>
                        <%= testValues.Select(Function(v, i) <<%= "TestValueItem" & i %>><%= v %></>) %>
                    </TestValueItems></PicFormat>).ToString()
    End Function

    <Fact>
    Public Sub NumericAndDatePicturesBecomeProcFormatCode()
        ' UseDefaultWidth with a width of 8 yields (DEFAULT=8) after the picture name.
        Dim general As New GeneralParameters With {.FormatName = "PCT", .PictureType = PictureTypes.Numeric, .LibraryName = "MYLIB",
                                                    .UseDefaultWidth = True, .DefaultWidth = 8}
        Dim definition As New DefinitionParameters With {.UseMissingLabel = True, .MissingLabel = "n/a"}
        Dim percent As RangeItem = Range(0, 1, "009.9%")
        ' Excluding the end value turns the bound into 0-<1.
        percent.IncludeEndValue = False
        percent.UsePrefix = True
        percent.Prefix = "+"
        percent.UseMultiplier = True
        ' The prefix and multiplier go into the option list in parentheses, prefix first.
        percent.Multiplier = 1000
        ' A new DefinitionParameters already holds one range, so index 0 is replaced rather than
        ' added. This LOW-to-0 range with an empty mask has no line in the expected code.
        definition.RangeItems(0) = Range(Nothing, 0, "")
        definition.RangeItems.Add(percent)
        ' The apostrophe in the mask is doubled inside the single-quoted string.
        definition.RangeItems.Add(Range(1, Nothing, "it's 9"))
        ' The ranges follow in the order they were added, then the missing label appears as a
        ' NOEDIT entry for the dot value.
        Assert.Equal("PROC FORMAT LIBRARY=MYLIB;" & vbCrLf &
                     "    PICTURE PCT (DEFAULT=8)" & vbCrLf &
                     "        0-<1 = '009.9%' (PREFIX='+' MULTIPLIER=1000)" & vbCrLf &
                     "        1-HIGH = 'it''s 9'" & vbCrLf &
                     "        . = 'n/a' (NOEDIT)" & vbCrLf &
                     "        ;" & vbCrLf & "RUN;" & vbCrLf & vbCrLf, PicFormat.BuildSASCode(general, definition))

        ' A library of WORK leaves out the LIBRARY= option.
        general = New GeneralParameters With {.FormatName = "ISO", .PictureType = PictureTypes.SASDate, .LibraryName = "WORK"}
        definition = New DefinitionParameters()
        ' SAS day 21915 is 01JAN2020 (60 years of 365 days plus 15 leap days), and 22280 is 365
        ' days later, 31DEC2020. A date picture writes them as date constants, adds DATATYPE=DATE,
        ' and adds an OTHER entry with the mask shown.
        definition.RangeItems(0) = Range(21915, 22280, "%Y-%0m-%0d")
        Assert.Equal("PROC FORMAT;" & vbCrLf & "    PICTURE ISO" & vbCrLf &
                     "        '01JAN2020'd-'31DEC2020'd = '%Y-%0m-%0d' (DATATYPE=DATE)" & vbCrLf &
                     "        OTHER = '%0d%b%Y' (DATATYPE=DATE)" & vbCrLf &
                     "        ;" & vbCrLf & "RUN;" & vbCrLf & vbCrLf, PicFormat.BuildSASCode(general, definition))
    End Sub

    <Fact>
    Public Sub SASDatesTimesAndDatetimesConvertAndQuote()
        Assert.Equal("'01JAN1960'd", UtilityMethods.SASDateToString(0, True))
        Assert.Equal("31DEC1959", UtilityMethods.SASDateToString(-1, False))
        ' 49500 seconds is 13*3600 + 45*60.
        Assert.Equal("'13:45:00't", UtilityMethods.SASTimeToString(49500, True))
        Assert.Equal("'02JAN1960:13:45:00'dt", UtilityMethods.SASDateTimeToString(86400 + 49500, True))
        Assert.Equal(21915, UtilityMethods.DotNetDateTimeToSASDate(New Date(2020, 1, 1, 23, 0, 0)))
        ' The 700 milliseconds are floored away.
        Assert.Equal(49500.0, UtilityMethods.DotNetDateTimeToSASTime(New Date(2001, 5, 6, 13, 45, 0, 700)))
        ' The date comes from the first argument and the time of day only from the second, so the
        ' year 1999 plays no part.
        Assert.Equal(86400.0 + 49500, UtilityMethods.DotNetDateAndTimeToSASDateTime(New Date(1960, 1, 2), New Date(1999, 9, 9, 13, 45, 0)))
        Assert.Equal(New Date(2020, 1, 1), UtilityMethods.SASDateToDotNetDateTime(21915))
        Assert.Equal(New Date(1960, 1, 1, 13, 45, 0).TimeOfDay, UtilityMethods.SASTimeToDotNetDateTime(49500).TimeOfDay)
        ' Ten million days lies past the date picker's maximum, so the result is clamped to that
        ' maximum.
        Assert.Equal(DateTimePicker.MaximumDateTime, UtilityMethods.SASDateToDotNetDateTime(10000000))
        Assert.Equal(New Date(2001, 5, 6, 13, 45, 0), UtilityMethods.DotNetDateTimeDropMillisecs(New Date(2001, 5, 6, 13, 45, 0, 700)))
        Assert.Equal("'it''s %d'", UtilityMethods.QuoteString("it's %d", False))
        Assert.Equal("""say """"hi""""""", UtilityMethods.QuoteString("say ""hi""", True))
    End Sub

    <Fact>
    Public Sub FinishFollowsARangeAddedOnPageTwo()
        Dim state As String = Path.GetTempFileName()
        File.Delete(state)
        ' The consumer is kept in a variable so the server the run assigns can be read afterwards.
        Dim consumer As HostStandIn.Consumer = NewConsumer(Nothing)
        ' Each flag starts at the opposite of its expected value, so a pass shows the flag was
        ' really read.
        Dim finishBeforeRange As Boolean = True, finishAfterRange As Boolean = False, multiplierEnabled As Boolean = False
        Dim output As String = Run(New PicFormat(), consumer, state,
            Sub(wizard)
                Find(wizard, "txtFormatName").Text = "TENTHS"
                Choose(wizard, "combServer", "SASApp")
                Choose(wizard, "combLibrary", "SALESLIB")
                Press(wizard, "btnNext")
                finishBeforeRange = Find(wizard, "btnFinish").Enabled
                ' PerformClick returns only after the editor closes, because the editor action
                ' runs from Drive's timer while this click waits. The range therefore exists by
                ' the next line.
                Press(wizard, "btnAddMask")
                finishAfterRange = Find(wizard, "btnFinish").Enabled
                Press(wizard, "btnFinish")
            End Sub,
            Sub(editor)
                Press(editor, "btnShowOptions")
                Find(editor, "txtMaskString").Text = "009.9"
                CType(Find(editor, "chkUseMultiplier"), CheckBox).Checked = True
                multiplierEnabled = Find(editor, "txtMultiplier").Enabled
                Find(editor, "txtMultiplier").Text = "10"
                ' Leaving a box validates it, as a user's Tab does.
                Find(editor, "txtMaskString").Focus()
                Find(editor, "txtMultiplier").Focus()
                Find(editor, "btnAdd").Focus()
                Press(editor, "btnAdd")
            End Sub)

        Assert.False(finishBeforeRange)
        Assert.True(finishAfterRange)
        Assert.True(multiplierEnabled)
        ' The range added with no bounds is LOW-HIGH, and the multiplier is its only option.
        Assert.Equal("PROC FORMAT LIBRARY=SALESLIB;" & vbLf & "    PICTURE TENTHS" & vbLf & "        LOW-HIGH = '009.9' (MULTIPLIER=10)" & vbLf &
                     "        ;" & vbLf & "RUN;" & vbLf & vbLf & vbLf, output)
        ' The server chosen in the wizard reaches the host.
        Assert.Equal("SASApp", consumer.AssignedServer)

        Dim page As String = Nothing, range As String = Nothing
        Run(New PicFormat(), NewConsumer(Nothing), state,
            Sub(wizard)
                ' The reopened wizard starts on page 2, the page that was saved.
                page = Find(wizard, "lblPageNo").Text
                range = String.Join(" ", CType(Find(wizard, "lvwRanges"), ListView).Items(0).SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(s) s.Text))
                Press(wizard, "btnCancel")
            End Sub)
        Assert.Equal("2", page)
        ' The range row's columns are joined by spaces, so an empty column shows as two spaces in
        ' a row.
        Assert.Equal("Low  High  009.9 No None None 10", range)
    End Sub

    <Fact>
    Public Sub AnExistingDateRangeOpensOnItsOwnDates()
        Dim task As New PicFormat()
        ' The state is set before the run, so the wizard opens on page 2 with this date range.
        task.XmlState = State(PictureTypes.SASDate, {}, Range(21915, 22280, "%Y"))
        Dim shown As Date() = Nothing
        Run(task, NewConsumer(Nothing), Nothing,
            Sub(wizard)
                CType(Find(wizard, "lvwRanges"), ListView).Items(0).Selected = True
                ' The editor opens modally here, and Cancel on the wizard is pressed only after
                ' the editor action has closed it.
                Press(wizard, "btnModifyMask")
                Press(wizard, "btnCancel")
            End Sub,
            Sub(editor)
                shown = {CType(Find(editor, "dateStartValue"), DateTimePicker).Value, CType(Find(editor, "dateEndValue"), DateTimePicker).Value}
                Press(editor, "btnCancel")
            End Sub)
        ' The date pickers show days 21915 and 22280 converted back to dates.
        Assert.Equal({New Date(2020, 1, 1), New Date(2020, 12, 31)}, shown)
    End Sub

    ''' <summary>The Formatted Value column of the Test dialog opened on the wizard's second page.</summary>
    Private Shared Function FormattedTestValues(ByVal savedState As String) As String()
        Dim task As New PicFormat()
        task.XmlState = savedState
        Dim shown As String() = Nothing
        Run(task, NewConsumer(Nothing), Nothing,
            Sub(wizard)
                Press(wizard, "btnTest")
                Press(wizard, "btnCancel")
            End Sub,
            Sub(test)
                ' SubItems(1) is the second column, the formatted value.
                shown = CType(Find(test, "lvwTestValues"), ListView).Items.Cast(Of ListViewItem)().Select(Function(item) item.SubItems(1).Text).ToArray()
                Press(test, "btnClose")
            End Sub)
        Return shown
    End Function

    <Fact>
    Public Sub TheTestDialogShowsEachValueThroughThePictureAsDefined()
        ' LOW-<0 with a prefix of '-' writes the sign. For -12.3, the mask 000,009.99 gives 12.30,
        ' leaving out its unused leading positions.
        Dim negative As RangeItem = Range(Nothing, 0, "000,009.99")
        negative.IncludeEndValue = False
        negative.UsePrefix = True
        negative.Prefix = "-"
        Dim units As RangeItem = Range(0, 1000, "000,009.99")
        units.IncludeEndValue = False
        ' 1000-HIGH scales by 0.001, so 2500000 becomes 2500 and the mask 00,009K gives 2,500K.
        Dim thousands As RangeItem = Range(1000, Nothing, "00,009K")
        thousands.UseMultiplier = True
        thousands.Multiplier = 0.001
        ' 0 falls in the units range 0-<1000, where the 9 selectors give 0.00.
        Assert.Equal({"2,500K", "123.45", "-12.30", "0.00"}, FormattedTestValues(State(PictureTypes.Numeric, {2500000, 123.45, -12.3, 0}, negative, units, thousands)))

        ' 15DEC2026 falls in the range; 01JAN1960 falls to the OTHER entry written for date pictures.
        Assert.Equal({"15.12.2026", "01Jan1960"}, FormattedTestValues(State(PictureTypes.SASDate, {24455, 0}, Range(24000, 25000, "%0d.%0m.%Y"))))
    End Sub

    <Fact>
    Public Sub NumbersTooLargeForAnIntegerAreAnsweredNotThrown()
        Dim added As String() = Nothing
        Run(New PicFormat(), NewConsumer(Nothing), Nothing,
            Sub(wizard)
                Find(wizard, "txtFormatName").Text = "F"
                Press(wizard, "btnNext")
                Press(wizard, "btnAddMask")
                ' The list is read after the editor closes, one item per range, with each range's
                ' start shown in the first column.
                added = CType(Find(wizard, "lvwRanges"), ListView).Items.Cast(Of ListViewItem)().Select(Function(item) item.Text).ToArray()
                Press(wizard, "btnBack")
                CType(Find(wizard, "chkUseDefaultWidth"), CheckBox).Checked = True
                ' A trailing sign and a number past Integer's range each get the width message.
                For Each typed As String In {"5-", "99999999999"}
                    Find(wizard, "txtDefaultWidth").Text = typed
                    Find(wizard, "txtDefaultWidth").Focus()
                    Find(wizard, "txtFormatName").Focus()
                Next
                ' A valid width is typed last, so leaving the box raises no further message.
                Find(wizard, "txtDefaultWidth").Text = "8"
                Find(wizard, "txtFormatName").Focus()
                Press(wizard, "btnCancel")
            End Sub,
            Sub(editor)
                CType(Find(editor, "optUseStartValue"), RadioButton).Checked = True
                Find(editor, "txtStartValue").Text = "12345678901"
                Find(editor, "txtStartValue").Focus()
                Find(editor, "txtMaskString").Focus()
                Find(editor, "txtMaskString").Text = "9"
                Find(editor, "btnAdd").Focus()
                Press(editor, "btnAdd")
            End Sub)
        Assert.Equal({"Low", "12345678901"}, added)
        ' The one later action is spent on the editor, so Drive notes each message box's title and
        ' closes it. That is how the two width errors appear here.
        Assert.Equal({"Default Width Error", "Default Width Error"}, Opened)
    End Sub

    <Fact>
    Public Sub WidthsFromOutsideOneToFortyAreRefused()
        ' The lambda returns the caught exception so its ParamName can be checked; setting
        ' GeneralParams is what throws.
        Dim refuse = Function(params As GeneralParameters) Assert.Throws(Of ArgumentOutOfRangeException)(
            Sub()
                Dim panel As New GeneralPanel()
                panel.GeneralParams = params
            End Sub)
        ' 50 is over the maximum of 40, and a MinimumWidth of 0 is under 1.
        Assert.Equal("DefaultWidth", refuse(New GeneralParameters With {.DefaultWidth = 50}).ParamName)
        refuse.Invoke(New GeneralParameters With {.MinimumWidth = 0})
        refuse.Invoke(New GeneralParameters With {.MaximumWidth = 50})
    End Sub

    <Fact>
    Public Sub UnderACommaLocaleNumbersReachTheBoxesInTheFormTheyAreReadIn()
        Dim locale As Globalization.CultureInfo = Globalization.CultureInfo.CurrentCulture
        ' de-DE writes decimals with a comma.
        Globalization.CultureInfo.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            Dim task As New PicFormat()
            ' The state holds 1.5, 2.5 and 123.45 with decimal points.
            task.XmlState = State(PictureTypes.Numeric, {123.45}, Range(1.5, 2.5, "9.9"))
            Dim bounds As String() = Nothing, testValue As String = Nothing
            Run(task, NewConsumer(Nothing), Nothing,
                Sub(wizard)
                    CType(Find(wizard, "lvwRanges"), ListView).Items(0).Selected = True
                    Press(wizard, "btnModifyMask")
                    ' Test opens after the editor closes, so the two windows go to the later
                    ' actions in that order.
                    Press(wizard, "btnTest")
                    Press(wizard, "btnCancel")
                End Sub,
                Sub(editor)
                    bounds = {Find(editor, "txtStartValue").Text, Find(editor, "txtEndValue").Text}
                    Press(editor, "btnCancel")
                End Sub,
                Sub(test)
                    CType(Find(test, "lvwTestValues"), ListView).Items(0).Selected = True
                    testValue = Find(test, "txtTestValue").Text
                    Press(test, "btnClose")
                End Sub)
            ' The boxes show a decimal point, not the culture's comma.
            Assert.Equal({"1.5", "2.5"}, bounds)
            Assert.Equal("123.45", testValue)
        Finally
            ' Restoring the culture keeps later tests on this thread from running under de-DE.
            Globalization.CultureInfo.CurrentCulture = locale
        End Try
    End Sub
End Class
