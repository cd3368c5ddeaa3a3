Namespace CYDALIA.CustomTasks
Partial Class RangeEditor
    Inherits System.Windows.Forms.Form

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents grpRange As System.Windows.Forms.GroupBox
    Friend WithEvents grpStart As System.Windows.Forms.GroupBox
    Friend WithEvents txtStartValue As System.Windows.Forms.TextBox
    Friend WithEvents lblStartValue As System.Windows.Forms.Label
    Friend WithEvents optUseStartValue As System.Windows.Forms.RadioButton
    Friend WithEvents optLow As System.Windows.Forms.RadioButton
    Friend WithEvents chkIncludeStartValue As System.Windows.Forms.CheckBox
    Friend WithEvents grpEnd As System.Windows.Forms.GroupBox
    Friend WithEvents chkIncludeEndValue As System.Windows.Forms.CheckBox
    Friend WithEvents txtEndValue As System.Windows.Forms.TextBox
    Friend WithEvents lblEndValue As System.Windows.Forms.Label
    Friend WithEvents optUseEndValue As System.Windows.Forms.RadioButton
    Friend WithEvents optHigh As System.Windows.Forms.RadioButton
    Friend WithEvents lblMaskString As System.Windows.Forms.Label
    Friend WithEvents txtMaskString As System.Windows.Forms.TextBox
    Friend WithEvents chkNoEdit As System.Windows.Forms.CheckBox
    Friend WithEvents btnMaskStringHelp As System.Windows.Forms.Button
    Friend WithEvents btnShowOptions As System.Windows.Forms.Button
    Friend WithEvents grpOptions As System.Windows.Forms.GroupBox
    Friend WithEvents txtMultiplier As System.Windows.Forms.TextBox
    Friend WithEvents lblMultiplier As System.Windows.Forms.Label
    Friend WithEvents chkUseMultiplier As System.Windows.Forms.CheckBox
    Friend WithEvents txtFillChar As System.Windows.Forms.TextBox
    Friend WithEvents lblFillChar As System.Windows.Forms.Label
    Friend WithEvents chkUseFillChar As System.Windows.Forms.CheckBox
    Friend WithEvents lblPrefix As System.Windows.Forms.Label
    Friend WithEvents txtPrefix As System.Windows.Forms.TextBox
    Friend WithEvents chkUsePrefix As System.Windows.Forms.CheckBox
    Friend WithEvents btnMaskStringInsertCode As System.Windows.Forms.Button
    Friend WithEvents mitmAbbrvWkDayName As System.Windows.Forms.MenuItem
    Friend WithEvents mnuMaskStringPopup As System.Windows.Forms.ContextMenu
    Friend WithEvents mitmLeadingSpace As System.Windows.Forms.MenuItem
    Friend WithEvents mitmLeadingZero As System.Windows.Forms.MenuItem
    Friend WithEvents mitmFullWkDayName As System.Windows.Forms.MenuItem
    Friend WithEvents mitmAbbrevMonthName As System.Windows.Forms.MenuItem
    Friend WithEvents mitmFullMonthName As System.Windows.Forms.MenuItem
    Friend WithEvents mitmSepDate As System.Windows.Forms.MenuItem
    Friend WithEvents mitmYearWOCentury As System.Windows.Forms.MenuItem
    Friend WithEvents mitmYearWCentury As System.Windows.Forms.MenuItem
    Friend WithEvents mitmMonth As System.Windows.Forms.MenuItem
    Friend WithEvents mitmDayOfMonth As System.Windows.Forms.MenuItem
    Friend WithEvents mitmDayOfYear As System.Windows.Forms.MenuItem
    Friend WithEvents mitmWeekday As System.Windows.Forms.MenuItem
    Friend WithEvents mitmWeekNumber As System.Windows.Forms.MenuItem
    Friend WithEvents mitmSepTime As System.Windows.Forms.MenuItem
    Friend WithEvents mitmHour24 As System.Windows.Forms.MenuItem
    Friend WithEvents mitmHour12 As System.Windows.Forms.MenuItem
    Friend WithEvents mitmMinute As System.Windows.Forms.MenuItem
    Friend WithEvents mitmSecond As System.Windows.Forms.MenuItem
    Friend WithEvents mitmAMPM As System.Windows.Forms.MenuItem
    Friend WithEvents mitmSepSpecial As System.Windows.Forms.MenuItem
    Friend WithEvents mitmPercent As System.Windows.Forms.MenuItem
    Friend WithEvents dateEndValue As System.Windows.Forms.DateTimePicker
    Friend WithEvents timeEndValue As System.Windows.Forms.DateTimePicker
    Friend WithEvents dateStartValue As System.Windows.Forms.DateTimePicker
    Friend WithEvents timeStartValue As System.Windows.Forms.DateTimePicker

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblMaskString = New System.Windows.Forms.Label
        Me.txtMaskString = New System.Windows.Forms.TextBox
        Me.chkNoEdit = New System.Windows.Forms.CheckBox
        Me.btnMaskStringHelp = New System.Windows.Forms.Button
        Me.grpRange = New System.Windows.Forms.GroupBox
        Me.grpStart = New System.Windows.Forms.GroupBox
        Me.txtStartValue = New System.Windows.Forms.TextBox
        Me.lblStartValue = New System.Windows.Forms.Label
        Me.optUseStartValue = New System.Windows.Forms.RadioButton
        Me.optLow = New System.Windows.Forms.RadioButton
        Me.chkIncludeStartValue = New System.Windows.Forms.CheckBox
        Me.grpEnd = New System.Windows.Forms.GroupBox
        Me.chkIncludeEndValue = New System.Windows.Forms.CheckBox
        Me.txtEndValue = New System.Windows.Forms.TextBox
        Me.lblEndValue = New System.Windows.Forms.Label
        Me.optUseEndValue = New System.Windows.Forms.RadioButton
        Me.optHigh = New System.Windows.Forms.RadioButton
        Me.btnShowOptions = New System.Windows.Forms.Button
        Me.grpOptions = New System.Windows.Forms.GroupBox
        Me.txtMultiplier = New System.Windows.Forms.TextBox
        Me.lblMultiplier = New System.Windows.Forms.Label
        Me.chkUseMultiplier = New System.Windows.Forms.CheckBox
        Me.txtFillChar = New System.Windows.Forms.TextBox
        Me.lblFillChar = New System.Windows.Forms.Label
        Me.chkUseFillChar = New System.Windows.Forms.CheckBox
        Me.lblPrefix = New System.Windows.Forms.Label
        Me.txtPrefix = New System.Windows.Forms.TextBox
        Me.chkUsePrefix = New System.Windows.Forms.CheckBox
        Me.btnAdd = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnMaskStringInsertCode = New System.Windows.Forms.Button
        Me.mnuMaskStringPopup = New System.Windows.Forms.ContextMenu
        Me.mitmLeadingSpace = New System.Windows.Forms.MenuItem
        Me.mitmLeadingZero = New System.Windows.Forms.MenuItem
        Me.mitmSepDate = New System.Windows.Forms.MenuItem
        Me.mitmAbbrvWkDayName = New System.Windows.Forms.MenuItem
        Me.mitmFullWkDayName = New System.Windows.Forms.MenuItem
        Me.mitmAbbrevMonthName = New System.Windows.Forms.MenuItem
        Me.mitmFullMonthName = New System.Windows.Forms.MenuItem
        Me.mitmYearWOCentury = New System.Windows.Forms.MenuItem
        Me.mitmYearWCentury = New System.Windows.Forms.MenuItem
        Me.mitmMonth = New System.Windows.Forms.MenuItem
        Me.mitmDayOfMonth = New System.Windows.Forms.MenuItem
        Me.mitmDayOfYear = New System.Windows.Forms.MenuItem
        Me.mitmWeekday = New System.Windows.Forms.MenuItem
        Me.mitmWeekNumber = New System.Windows.Forms.MenuItem
        Me.mitmSepTime = New System.Windows.Forms.MenuItem
        Me.mitmHour24 = New System.Windows.Forms.MenuItem
        Me.mitmHour12 = New System.Windows.Forms.MenuItem
        Me.mitmMinute = New System.Windows.Forms.MenuItem
        Me.mitmSecond = New System.Windows.Forms.MenuItem
        Me.mitmAMPM = New System.Windows.Forms.MenuItem
        Me.mitmSepSpecial = New System.Windows.Forms.MenuItem
        Me.mitmPercent = New System.Windows.Forms.MenuItem
        Me.dateEndValue = New System.Windows.Forms.DateTimePicker
        Me.timeEndValue = New System.Windows.Forms.DateTimePicker
        Me.dateStartValue = New System.Windows.Forms.DateTimePicker
        Me.timeStartValue = New System.Windows.Forms.DateTimePicker
        Me.grpRange.SuspendLayout()
        Me.grpStart.SuspendLayout()
        Me.grpEnd.SuspendLayout()
        Me.grpOptions.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblMaskString
        '
        Me.lblMaskString.Location = New System.Drawing.Point(8, 8)
        Me.lblMaskString.Name = "lblMaskString"
        Me.lblMaskString.Size = New System.Drawing.Size(96, 16)
        Me.lblMaskString.TabIndex = 0
        Me.lblMaskString.Text = "Mask string:"
        '
        'txtMaskString
        '
        Me.txtMaskString.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtMaskString.Location = New System.Drawing.Point(104, 6)
        Me.txtMaskString.MaxLength = 40
        Me.txtMaskString.Name = "txtMaskString"
        Me.txtMaskString.Size = New System.Drawing.Size(174, 20)
        Me.txtMaskString.TabIndex = 1
        Me.txtMaskString.Text = ""
        '
        'chkNoEdit
        '
        Me.chkNoEdit.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkNoEdit.Location = New System.Drawing.Point(32, 30)
        Me.chkNoEdit.Name = "chkNoEdit"
        Me.chkNoEdit.Size = New System.Drawing.Size(328, 16)
        Me.chkNoEdit.TabIndex = 4
        Me.chkNoEdit.Text = "Treat the mask string as plain text, not a mask"
        '
        'btnMaskStringHelp
        '
        Me.btnMaskStringHelp.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
        Me.btnMaskStringHelp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnMaskStringHelp.Location = New System.Drawing.Point(306, 4)
        Me.btnMaskStringHelp.Name = "btnMaskStringHelp"
        Me.btnMaskStringHelp.Size = New System.Drawing.Size(54, 24)
        Me.btnMaskStringHelp.TabIndex = 3
        Me.btnMaskStringHelp.Text = "Help"
        '
        'grpRange
        '
        Me.grpRange.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpRange.Controls.Add(Me.grpStart)
        Me.grpRange.Controls.Add(Me.grpEnd)
        Me.grpRange.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpRange.Location = New System.Drawing.Point(8, 54)
        Me.grpRange.Name = "grpRange"
        Me.grpRange.Size = New System.Drawing.Size(352, 256)
        Me.grpRange.TabIndex = 5
        Me.grpRange.TabStop = False
        Me.grpRange.Text = "Range"
        '
        'grpStart
        '
        Me.grpStart.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpStart.Controls.Add(Me.timeStartValue)
        Me.grpStart.Controls.Add(Me.dateStartValue)
        Me.grpStart.Controls.Add(Me.txtStartValue)
        Me.grpStart.Controls.Add(Me.lblStartValue)
        Me.grpStart.Controls.Add(Me.optUseStartValue)
        Me.grpStart.Controls.Add(Me.optLow)
        Me.grpStart.Controls.Add(Me.chkIncludeStartValue)
        Me.grpStart.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpStart.Location = New System.Drawing.Point(8, 16)
        Me.grpStart.Name = "grpStart"
        Me.grpStart.Size = New System.Drawing.Size(336, 112)
        Me.grpStart.TabIndex = 0
        Me.grpStart.TabStop = False
        Me.grpStart.Text = "Start"
        '
        'txtStartValue
        '
        Me.txtStartValue.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtStartValue.Location = New System.Drawing.Point(120, 60)
        Me.txtStartValue.Name = "txtStartValue"
        Me.txtStartValue.Size = New System.Drawing.Size(200, 20)
        Me.txtStartValue.TabIndex = 3
        Me.txtStartValue.Text = ""
        '
        'lblStartValue
        '
        Me.lblStartValue.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblStartValue.Location = New System.Drawing.Point(24, 62)
        Me.lblStartValue.Name = "lblStartValue"
        Me.lblStartValue.Size = New System.Drawing.Size(96, 16)
        Me.lblStartValue.TabIndex = 2
        Me.lblStartValue.Text = "Start value:"
        '
        'optUseStartValue
        '
        Me.optUseStartValue.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.optUseStartValue.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optUseStartValue.Location = New System.Drawing.Point(8, 40)
        Me.optUseStartValue.Name = "optUseStartValue"
        Me.optUseStartValue.Size = New System.Drawing.Size(320, 16)
        Me.optUseStartValue.TabIndex = 1
        Me.optUseStartValue.Text = "Specify the start value"
        '
        'optLow
        '
        Me.optLow.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.optLow.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optLow.Location = New System.Drawing.Point(8, 20)
        Me.optLow.Name = "optLow"
        Me.optLow.Size = New System.Drawing.Size(320, 16)
        Me.optLow.TabIndex = 0
        Me.optLow.Text = "Low (the smallest possible value)"
        '
        'chkIncludeStartValue
        '
        Me.chkIncludeStartValue.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkIncludeStartValue.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkIncludeStartValue.Location = New System.Drawing.Point(32, 84)
        Me.chkIncludeStartValue.Name = "chkIncludeStartValue"
        Me.chkIncludeStartValue.Size = New System.Drawing.Size(296, 16)
        Me.chkIncludeStartValue.TabIndex = 4
        Me.chkIncludeStartValue.Text = "Include the start value within the range"
        '
        'grpEnd
        '
        Me.grpEnd.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpEnd.Controls.Add(Me.timeEndValue)
        Me.grpEnd.Controls.Add(Me.dateEndValue)
        Me.grpEnd.Controls.Add(Me.chkIncludeEndValue)
        Me.grpEnd.Controls.Add(Me.txtEndValue)
        Me.grpEnd.Controls.Add(Me.lblEndValue)
        Me.grpEnd.Controls.Add(Me.optUseEndValue)
        Me.grpEnd.Controls.Add(Me.optHigh)
        Me.grpEnd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpEnd.Location = New System.Drawing.Point(8, 136)
        Me.grpEnd.Name = "grpEnd"
        Me.grpEnd.Size = New System.Drawing.Size(336, 112)
        Me.grpEnd.TabIndex = 1
        Me.grpEnd.TabStop = False
        Me.grpEnd.Text = "End"
        '
        'chkIncludeEndValue
        '
        Me.chkIncludeEndValue.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkIncludeEndValue.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkIncludeEndValue.Location = New System.Drawing.Point(32, 84)
        Me.chkIncludeEndValue.Name = "chkIncludeEndValue"
        Me.chkIncludeEndValue.Size = New System.Drawing.Size(296, 16)
        Me.chkIncludeEndValue.TabIndex = 6
        Me.chkIncludeEndValue.Text = "Include the end value within the range"
        '
        'txtEndValue
        '
        Me.txtEndValue.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtEndValue.Location = New System.Drawing.Point(120, 60)
        Me.txtEndValue.Name = "txtEndValue"
        Me.txtEndValue.Size = New System.Drawing.Size(200, 20)
        Me.txtEndValue.TabIndex = 3
        Me.txtEndValue.Text = ""
        '
        'lblEndValue
        '
        Me.lblEndValue.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblEndValue.Location = New System.Drawing.Point(24, 62)
        Me.lblEndValue.Name = "lblEndValue"
        Me.lblEndValue.Size = New System.Drawing.Size(96, 16)
        Me.lblEndValue.TabIndex = 2
        Me.lblEndValue.Text = "End value:"
        '
        'optUseEndValue
        '
        Me.optUseEndValue.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.optUseEndValue.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optUseEndValue.Location = New System.Drawing.Point(8, 40)
        Me.optUseEndValue.Name = "optUseEndValue"
        Me.optUseEndValue.Size = New System.Drawing.Size(320, 16)
        Me.optUseEndValue.TabIndex = 1
        Me.optUseEndValue.Text = "Specify the end value"
        '
        'optHigh
        '
        Me.optHigh.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.optHigh.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optHigh.Location = New System.Drawing.Point(8, 20)
        Me.optHigh.Name = "optHigh"
        Me.optHigh.Size = New System.Drawing.Size(320, 16)
        Me.optHigh.TabIndex = 0
        Me.optHigh.Text = "High (the greatest possible value)"
        '
        'btnShowOptions
        '
        Me.btnShowOptions.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left)
        Me.btnShowOptions.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnShowOptions.Location = New System.Drawing.Point(8, 496)
        Me.btnShowOptions.Name = "btnShowOptions"
        Me.btnShowOptions.Size = New System.Drawing.Size(120, 24)
        Me.btnShowOptions.TabIndex = 7
        Me.btnShowOptions.Text = "<<< Hide Options"
        '
        'grpOptions
        '
        Me.grpOptions.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpOptions.Controls.Add(Me.txtMultiplier)
        Me.grpOptions.Controls.Add(Me.lblMultiplier)
        Me.grpOptions.Controls.Add(Me.chkUseMultiplier)
        Me.grpOptions.Controls.Add(Me.txtFillChar)
        Me.grpOptions.Controls.Add(Me.lblFillChar)
        Me.grpOptions.Controls.Add(Me.chkUseFillChar)
        Me.grpOptions.Controls.Add(Me.lblPrefix)
        Me.grpOptions.Controls.Add(Me.txtPrefix)
        Me.grpOptions.Controls.Add(Me.chkUsePrefix)
        Me.grpOptions.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpOptions.Location = New System.Drawing.Point(8, 320)
        Me.grpOptions.Name = "grpOptions"
        Me.grpOptions.Size = New System.Drawing.Size(352, 168)
        Me.grpOptions.TabIndex = 6
        Me.grpOptions.TabStop = False
        Me.grpOptions.Text = "Options"
        '
        'txtMultiplier
        '
        Me.txtMultiplier.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtMultiplier.Location = New System.Drawing.Point(212, 136)
        Me.txtMultiplier.Name = "txtMultiplier"
        Me.txtMultiplier.Size = New System.Drawing.Size(128, 20)
        Me.txtMultiplier.TabIndex = 8
        Me.txtMultiplier.Text = "1"
        '
        'lblMultiplier
        '
        Me.lblMultiplier.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblMultiplier.Location = New System.Drawing.Point(24, 138)
        Me.lblMultiplier.Name = "lblMultiplier"
        Me.lblMultiplier.Size = New System.Drawing.Size(184, 16)
        Me.lblMultiplier.TabIndex = 7
        Me.lblMultiplier.Text = "Multiplier:"
        '
        'chkUseMultiplier
        '
        Me.chkUseMultiplier.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkUseMultiplier.Location = New System.Drawing.Point(8, 120)
        Me.chkUseMultiplier.Name = "chkUseMultiplier"
        Me.chkUseMultiplier.Size = New System.Drawing.Size(328, 16)
        Me.chkUseMultiplier.TabIndex = 6
        Me.chkUseMultiplier.Text = "Multiply the value before applying the mask"
        '
        'txtFillChar
        '
        Me.txtFillChar.Location = New System.Drawing.Point(212, 88)
        Me.txtFillChar.MaxLength = 1
        Me.txtFillChar.Name = "txtFillChar"
        Me.txtFillChar.Size = New System.Drawing.Size(24, 20)
        Me.txtFillChar.TabIndex = 5
        Me.txtFillChar.Text = ""
        '
        'lblFillChar
        '
        Me.lblFillChar.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblFillChar.Location = New System.Drawing.Point(24, 90)
        Me.lblFillChar.Name = "lblFillChar"
        Me.lblFillChar.Size = New System.Drawing.Size(184, 16)
        Me.lblFillChar.TabIndex = 4
        Me.lblFillChar.Text = "Fill character:"
        '
        'chkUseFillChar
        '
        Me.chkUseFillChar.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkUseFillChar.Location = New System.Drawing.Point(8, 72)
        Me.chkUseFillChar.Name = "chkUseFillChar"
        Me.chkUseFillChar.Size = New System.Drawing.Size(328, 16)
        Me.chkUseFillChar.TabIndex = 3
        Me.chkUseFillChar.Text = "Fill leading spaces with a character"
        '
        'lblPrefix
        '
        Me.lblPrefix.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblPrefix.Location = New System.Drawing.Point(24, 42)
        Me.lblPrefix.Name = "lblPrefix"
        Me.lblPrefix.Size = New System.Drawing.Size(184, 16)
        Me.lblPrefix.TabIndex = 1
        Me.lblPrefix.Text = "Prefix string (2 chars max):"
        '
        'txtPrefix
        '
        Me.txtPrefix.Location = New System.Drawing.Point(212, 40)
        Me.txtPrefix.MaxLength = 2
        Me.txtPrefix.Name = "txtPrefix"
        Me.txtPrefix.Size = New System.Drawing.Size(32, 20)
        Me.txtPrefix.TabIndex = 2
        Me.txtPrefix.Text = ""
        '
        'chkUsePrefix
        '
        Me.chkUsePrefix.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkUsePrefix.Location = New System.Drawing.Point(8, 24)
        Me.chkUsePrefix.Name = "chkUsePrefix"
        Me.chkUsePrefix.Size = New System.Drawing.Size(328, 16)
        Me.chkUsePrefix.TabIndex = 0
        Me.chkUsePrefix.Text = "Add a prefix to the formatted value"
        '
        'btnAdd
        '
        Me.btnAdd.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right)
        Me.btnAdd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAdd.Location = New System.Drawing.Point(208, 496)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(72, 24)
        Me.btnAdd.TabIndex = 8
        Me.btnAdd.Text = "Add"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(288, 496)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(72, 24)
        Me.btnCancel.TabIndex = 9
        Me.btnCancel.Text = "Cancel"
        '
        'btnMaskStringInsertCode
        '
        Me.btnMaskStringInsertCode.AccessibleName = "Show mask string pop-up insert menu"
        Me.btnMaskStringInsertCode.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnMaskStringInsertCode.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.btnMaskStringInsertCode.Location = New System.Drawing.Point(280, 6)
        Me.btnMaskStringInsertCode.Name = "btnMaskStringInsertCode"
        Me.btnMaskStringInsertCode.Size = New System.Drawing.Size(20, 20)
        Me.btnMaskStringInsertCode.TabIndex = 2
        Me.btnMaskStringInsertCode.Text = "?"
        '
        'mnuMaskStringPopup
        '
        Me.mnuMaskStringPopup.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mitmLeadingSpace, Me.mitmLeadingZero, Me.mitmSepDate, Me.mitmAbbrvWkDayName, Me.mitmFullWkDayName, Me.mitmAbbrevMonthName, Me.mitmFullMonthName, Me.mitmYearWOCentury, Me.mitmYearWCentury, Me.mitmMonth, Me.mitmDayOfMonth, Me.mitmDayOfYear, Me.mitmWeekday, Me.mitmWeekNumber, Me.mitmSepTime, Me.mitmHour24, Me.mitmHour12, Me.mitmMinute, Me.mitmSecond, Me.mitmAMPM, Me.mitmSepSpecial, Me.mitmPercent})
        '
        'mitmLeadingSpace
        '
        Me.mitmLeadingSpace.Index = 0
        Me.mitmLeadingSpace.Text = "0   Show leading zero as space"
        '
        'mitmLeadingZero
        '
        Me.mitmLeadingZero.Index = 1
        Me.mitmLeadingZero.Text = "9   Show leading zero"
        '
        'mitmSepDate
        '
        Me.mitmSepDate.Index = 2
        Me.mitmSepDate.Text = "-"
        '
        'mitmAbbrvWkDayName
        '
        Me.mitmAbbrvWkDayName.Index = 3
        Me.mitmAbbrvWkDayName.Text = "%a   Locale's abbreviated weekday name"
        '
        'mitmFullWkDayName
        '
        Me.mitmFullWkDayName.Index = 4
        Me.mitmFullWkDayName.Text = "%A   Locale's full weekday name"
        '
        'mitmAbbrevMonthName
        '
        Me.mitmAbbrevMonthName.Index = 5
        Me.mitmAbbrevMonthName.Text = "%b   Locale's abbreviated month name"
        '
        'mitmFullMonthName
        '
        Me.mitmFullMonthName.Index = 6
        Me.mitmFullMonthName.Text = "%B   Locale's full month name"
        '
        'mitmYearWOCentury
        '
        Me.mitmYearWOCentury.Index = 7
        Me.mitmYearWOCentury.Text = "%y   Year without century as a decimal number (0-99), with no leading zero"
        '
        'mitmYearWCentury
        '
        Me.mitmYearWCentury.Index = 8
        Me.mitmYearWCentury.Text = "%Y   Year with century as a decimal number"
        '
        'mitmMonth
        '
        Me.mitmMonth.Index = 9
        Me.mitmMonth.Text = "%m   Month as a decimal number (1-12), with no leading zero"
        '
        'mitmDayOfMonth
        '
        Me.mitmDayOfMonth.Index = 10
        Me.mitmDayOfMonth.Text = "%d   Day of the month as a decimal number (1-31), with no leading zero"
        '
        'mitmDayOfYear
        '
        Me.mitmDayOfYear.Index = 11
        Me.mitmDayOfYear.Text = "%j   Day of the year as a decimal number (1-366), with no leading zero"
        '
        'mitmWeekday
        '
        Me.mitmWeekday.Index = 12
        Me.mitmWeekday.Text = "%w   Weekday as a decimal number (1= Sunday, 7=Saturday)"
        '
        'mitmWeekNumber
        '
        Me.mitmWeekNumber.Index = 13
        Me.mitmWeekNumber.Text = "%U   Week number of the year (Sunday as the first day of the week) as a decimal n" & _
        "umber (0-53), with no leading zero"
        '
        'mitmSepTime
        '
        Me.mitmSepTime.Index = 14
        Me.mitmSepTime.Text = "-"
        '
        'mitmHour24
        '
        Me.mitmHour24.Index = 15
        Me.mitmHour24.Text = "%H   Hour (24-hour clock) as a decimal number (0-23), with no leading zero"
        '
        'mitmHour12
        '
        Me.mitmHour12.Index = 16
        Me.mitmHour12.Text = "%I   Hour (12-hour clock) as a decimal number (1-12), with no leading zero"
        '
        'mitmMinute
        '
        Me.mitmMinute.Index = 17
        Me.mitmMinute.Text = "%M   Minute as a decimal number (0-59), with no leading zero"
        '
        'mitmSecond
        '
        Me.mitmSecond.Index = 18
        Me.mitmSecond.Text = "%S   Second as a decimal number (0-59), with no leading zero"
        '
        'mitmAMPM
        '
        Me.mitmAMPM.Index = 19
        Me.mitmAMPM.Text = "%p   Locale's equivalent of either AM or PM"
        '
        'mitmSepSpecial
        '
        Me.mitmSepSpecial.Index = 20
        Me.mitmSepSpecial.Text = "-"
        '
        'mitmPercent
        '
        Me.mitmPercent.Index = 21
        Me.mitmPercent.Text = "%%   % character"
        '
        'dateEndValue
        '
        Me.dateEndValue.Format = System.Windows.Forms.DateTimePickerFormat.[Long]
        Me.dateEndValue.Location = New System.Drawing.Point(120, 64)
        Me.dateEndValue.Name = "dateEndValue"
        Me.dateEndValue.Size = New System.Drawing.Size(96, 20)
        Me.dateEndValue.TabIndex = 4
        Me.dateEndValue.Visible = False
        '
        'timeEndValue
        '
        Me.timeEndValue.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.timeEndValue.Location = New System.Drawing.Point(216, 64)
        Me.timeEndValue.Name = "timeEndValue"
        Me.timeEndValue.ShowUpDown = True
        Me.timeEndValue.Size = New System.Drawing.Size(104, 20)
        Me.timeEndValue.TabIndex = 5
        Me.timeEndValue.Visible = False
        '
        'dateStartValue
        '
        Me.dateStartValue.Format = System.Windows.Forms.DateTimePickerFormat.[Long]
        Me.dateStartValue.Location = New System.Drawing.Point(120, 64)
        Me.dateStartValue.Name = "dateStartValue"
        Me.dateStartValue.Size = New System.Drawing.Size(96, 20)
        Me.dateStartValue.TabIndex = 5
        Me.dateStartValue.Visible = False
        '
        'timeStartValue
        '
        Me.timeStartValue.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.timeStartValue.Location = New System.Drawing.Point(216, 64)
        Me.timeStartValue.Name = "timeStartValue"
        Me.timeStartValue.ShowUpDown = True
        Me.timeStartValue.Size = New System.Drawing.Size(104, 20)
        Me.timeStartValue.TabIndex = 6
        Me.timeStartValue.Visible = False
        '
        'RangeEditor
        '
        Me.AcceptButton = Me.btnAdd
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(368, 526)
        Me.Controls.Add(Me.btnMaskStringInsertCode)
        Me.Controls.Add(Me.lblMaskString)
        Me.Controls.Add(Me.txtMaskString)
        Me.Controls.Add(Me.btnMaskStringHelp)
        Me.Controls.Add(Me.chkNoEdit)
        Me.Controls.Add(Me.grpRange)
        Me.Controls.Add(Me.btnShowOptions)
        Me.Controls.Add(Me.grpOptions)
        Me.Controls.Add(Me.btnAdd)
        Me.Controls.Add(Me.btnCancel)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "RangeEditor"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Add New Range"
        Me.grpRange.ResumeLayout(False)
        Me.grpStart.ResumeLayout(False)
        Me.grpEnd.ResumeLayout(False)
        Me.grpOptions.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
