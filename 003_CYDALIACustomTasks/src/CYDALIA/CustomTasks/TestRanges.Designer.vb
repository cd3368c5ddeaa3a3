Namespace CYDALIA.CustomTasks
Partial Class TestRanges

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents lvwTestValues As System.Windows.Forms.ListView
    Friend WithEvents colHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents colHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblTestValue As System.Windows.Forms.Label
    Friend WithEvents txtTestValue As System.Windows.Forms.TextBox
    Friend WithEvents dateTestValue As System.Windows.Forms.DateTimePicker
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents timeTestValue As System.Windows.Forms.DateTimePicker
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents btnModify As System.Windows.Forms.Button
    Friend WithEvents btnRemove As System.Windows.Forms.Button
    Friend WithEvents lblInfoText As System.Windows.Forms.Label
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lvwTestValues = New System.Windows.Forms.ListView()
        Me.colHeader1 = New System.Windows.Forms.ColumnHeader()
        Me.colHeader2 = New System.Windows.Forms.ColumnHeader()
        Me.lblTestValue = New System.Windows.Forms.Label()
        Me.txtTestValue = New System.Windows.Forms.TextBox()
        Me.dateTestValue = New System.Windows.Forms.DateTimePicker()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.btnModify = New System.Windows.Forms.Button()
        Me.btnRemove = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.timeTestValue = New System.Windows.Forms.DateTimePicker()
        Me.lblInfoText = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'lvwTestValues
        '
        Me.lvwTestValues.AccessibleName = "Test values list"
        Me.lvwTestValues.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvwTestValues.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colHeader1, Me.colHeader2})
        Me.lvwTestValues.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvwTestValues.HideSelection = False
        Me.lvwTestValues.Location = New System.Drawing.Point(8, 88)
        Me.lvwTestValues.MultiSelect = False
        Me.lvwTestValues.Name = "lvwTestValues"
        Me.lvwTestValues.Size = New System.Drawing.Size(344, 136)
        Me.lvwTestValues.TabIndex = 0
        Me.lvwTestValues.View = System.Windows.Forms.View.Details
        '
        'colHeader1
        '
        Me.colHeader1.Text = "Test Value"
        Me.colHeader1.Width = 160
        '
        'colHeader2
        '
        Me.colHeader2.Text = "Formatted Value"
        Me.colHeader2.Width = 160
        '
        'lblTestValue
        '
        Me.lblTestValue.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblTestValue.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblTestValue.Location = New System.Drawing.Point(8, 240)
        Me.lblTestValue.Name = "lblTestValue"
        Me.lblTestValue.Size = New System.Drawing.Size(96, 16)
        Me.lblTestValue.TabIndex = 1
        Me.lblTestValue.Text = "Test &value:"
        '
        'txtTestValue
        '
        Me.txtTestValue.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtTestValue.Location = New System.Drawing.Point(104, 238)
        Me.txtTestValue.Name = "txtTestValue"
        Me.txtTestValue.Size = New System.Drawing.Size(144, 20)
        Me.txtTestValue.TabIndex = 2
        Me.txtTestValue.Text = "0"
        '
        'dateTestValue
        '
        Me.dateTestValue.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.dateTestValue.CustomFormat = ""
        Me.dateTestValue.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.dateTestValue.Location = New System.Drawing.Point(40, 296)
        Me.dateTestValue.Name = "dateTestValue"
        Me.dateTestValue.Size = New System.Drawing.Size(112, 20)
        Me.dateTestValue.TabIndex = 3
        Me.dateTestValue.Visible = False
        '
        'btnAdd
        '
        Me.btnAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnAdd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAdd.Location = New System.Drawing.Point(88, 264)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(56, 24)
        Me.btnAdd.TabIndex = 5
        Me.btnAdd.Text = "&Add"
        '
        'btnModify
        '
        Me.btnModify.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnModify.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnModify.Location = New System.Drawing.Point(152, 264)
        Me.btnModify.Name = "btnModify"
        Me.btnModify.Size = New System.Drawing.Size(56, 24)
        Me.btnModify.TabIndex = 6
        Me.btnModify.Text = "&Modify"
        '
        'btnRemove
        '
        Me.btnRemove.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnRemove.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnRemove.Location = New System.Drawing.Point(216, 264)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(56, 24)
        Me.btnRemove.TabIndex = 7
        Me.btnRemove.Text = "&Remove"
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.CausesValidation = False
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnClose.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnClose.Location = New System.Drawing.Point(288, 296)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(64, 24)
        Me.btnClose.TabIndex = 8
        Me.btnClose.Text = "&Close"
        '
        'timeTestValue
        '
        Me.timeTestValue.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.timeTestValue.Location = New System.Drawing.Point(160, 296)
        Me.timeTestValue.Name = "timeTestValue"
        Me.timeTestValue.ShowUpDown = True
        Me.timeTestValue.Size = New System.Drawing.Size(104, 20)
        Me.timeTestValue.TabIndex = 4
        '
        'lblInfoText
        '
        Me.lblInfoText.AccessibleName = "Information"
        Me.lblInfoText.Location = New System.Drawing.Point(8, 0)
        Me.lblInfoText.Name = "lblInfoText"
        Me.lblInfoText.Size = New System.Drawing.Size(344, 88)
        Me.lblInfoText.TabIndex = 9
        Me.lblInfoText.Text = "Entering values in this dialog will cause them to be passed to the SAS server to b" & _
            "e formatted using the format as it is currently defined. The formatted value ret" & _
            "urned from the server will be displayed in the second column, beside the origina" & _
            "l value, within the list."
        Me.lblInfoText.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TestRanges
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(360, 326)
        Me.Controls.Add(Me.lblInfoText)
        Me.Controls.Add(Me.timeTestValue)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnAdd)
        Me.Controls.Add(Me.dateTestValue)
        Me.Controls.Add(Me.txtTestValue)
        Me.Controls.Add(Me.lblTestValue)
        Me.Controls.Add(Me.lvwTestValues)
        Me.Controls.Add(Me.btnModify)
        Me.Controls.Add(Me.btnRemove)
        Me.Name = "TestRanges"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Test Current Range Definition"
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
