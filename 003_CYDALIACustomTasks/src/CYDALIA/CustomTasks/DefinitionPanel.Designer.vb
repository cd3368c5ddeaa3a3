Namespace CYDALIA.CustomTasks
Partial Class DefinitionPanel
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents colMask As System.Windows.Forms.ColumnHeader
    Friend WithEvents colStartValue As System.Windows.Forms.ColumnHeader
    Friend WithEvents colStartInclusive As System.Windows.Forms.ColumnHeader
    Friend WithEvents colEndValue As System.Windows.Forms.ColumnHeader
    Friend WithEvents colPrefix As System.Windows.Forms.ColumnHeader
    Friend WithEvents colFillChar As System.Windows.Forms.ColumnHeader
    Friend WithEvents colNoEdit As System.Windows.Forms.ColumnHeader
    Friend WithEvents colEndInclusive As System.Windows.Forms.ColumnHeader
    Friend WithEvents colMultiplier As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnTest As System.Windows.Forms.Button
    Friend WithEvents btnAddMask As System.Windows.Forms.Button
    Friend WithEvents btnRemoveMask As System.Windows.Forms.Button
    Friend WithEvents chkUseOtherLabel As System.Windows.Forms.CheckBox
    Friend WithEvents lblOtherLabel As System.Windows.Forms.Label
    Friend WithEvents txtOtherLabel As System.Windows.Forms.TextBox
    Friend WithEvents lvwRanges As System.Windows.Forms.ListView
    Friend WithEvents btnModifyMask As System.Windows.Forms.Button
    Friend WithEvents btnRemoveAllMasks As System.Windows.Forms.Button
    Friend WithEvents chkUseMissingLabel As System.Windows.Forms.CheckBox
    Friend WithEvents lblMissingLabel As System.Windows.Forms.Label
    Friend WithEvents txtMissingLabel As System.Windows.Forms.TextBox

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lvwRanges = New System.Windows.Forms.ListView
        Me.colStartValue = New System.Windows.Forms.ColumnHeader
        Me.colStartInclusive = New System.Windows.Forms.ColumnHeader
        Me.colEndValue = New System.Windows.Forms.ColumnHeader
        Me.colEndInclusive = New System.Windows.Forms.ColumnHeader
        Me.colMask = New System.Windows.Forms.ColumnHeader
        Me.colNoEdit = New System.Windows.Forms.ColumnHeader
        Me.colPrefix = New System.Windows.Forms.ColumnHeader
        Me.colFillChar = New System.Windows.Forms.ColumnHeader
        Me.colMultiplier = New System.Windows.Forms.ColumnHeader
        Me.btnTest = New System.Windows.Forms.Button
        Me.btnAddMask = New System.Windows.Forms.Button
        Me.btnRemoveMask = New System.Windows.Forms.Button
        Me.chkUseMissingLabel = New System.Windows.Forms.CheckBox
        Me.lblMissingLabel = New System.Windows.Forms.Label
        Me.txtMissingLabel = New System.Windows.Forms.TextBox
        Me.chkUseOtherLabel = New System.Windows.Forms.CheckBox
        Me.lblOtherLabel = New System.Windows.Forms.Label
        Me.txtOtherLabel = New System.Windows.Forms.TextBox
        Me.btnRemoveAllMasks = New System.Windows.Forms.Button
        Me.btnModifyMask = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lvwRanges
        '
        Me.lvwRanges.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvwRanges.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colStartValue, Me.colStartInclusive, Me.colEndValue, Me.colEndInclusive, Me.colMask, Me.colNoEdit, Me.colPrefix, Me.colFillChar, Me.colMultiplier})
        Me.lvwRanges.FullRowSelect = True
        Me.lvwRanges.HideSelection = False
        Me.lvwRanges.Location = New System.Drawing.Point(8, 8)
        Me.lvwRanges.MultiSelect = False
        Me.lvwRanges.Name = "lvwRanges"
        Me.lvwRanges.Size = New System.Drawing.Size(568, 160)
        Me.lvwRanges.TabIndex = 0
        Me.lvwRanges.View = System.Windows.Forms.View.Details
        '
        'colStartValue
        '
        Me.colStartValue.Text = "Start Value"
        Me.colStartValue.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.colStartValue.Width = 80
        '
        'colStartInclusive
        '
        Me.colStartInclusive.Text = "Incl."
        Me.colStartInclusive.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.colStartInclusive.Width = 40
        '
        'colEndValue
        '
        Me.colEndValue.Text = "End Value"
        Me.colEndValue.Width = 80
        '
        'colEndInclusive
        '
        Me.colEndInclusive.Text = "Incl."
        Me.colEndInclusive.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.colEndInclusive.Width = 40
        '
        'colMask
        '
        Me.colMask.Text = "Mask"
        Me.colMask.Width = 100
        '
        'colNoEdit
        '
        Me.colNoEdit.Text = "Label"
        Me.colNoEdit.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.colNoEdit.Width = 45
        '
        'colPrefix
        '
        Me.colPrefix.Text = "Prefix"
        Me.colPrefix.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.colPrefix.Width = 45
        '
        'colFillChar
        '
        Me.colFillChar.Text = "Fill"
        Me.colFillChar.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.colFillChar.Width = 45
        '
        'colMultiplier
        '
        Me.colMultiplier.Text = "Multiplier"
        Me.colMultiplier.Width = 65
        '
        'btnTest
        '
        Me.btnTest.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnTest.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnTest.Location = New System.Drawing.Point(504, 296)
        Me.btnTest.Name = "btnTest"
        Me.btnTest.Size = New System.Drawing.Size(72, 24)
        Me.btnTest.TabIndex = 11
        Me.btnTest.Text = "&Test..."
        '
        'btnAddMask
        '
        Me.btnAddMask.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnAddMask.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAddMask.Location = New System.Drawing.Point(8, 168)
        Me.btnAddMask.Name = "btnAddMask"
        Me.btnAddMask.Size = New System.Drawing.Size(80, 24)
        Me.btnAddMask.TabIndex = 1
        Me.btnAddMask.Text = "&Add..."
        '
        'btnRemoveMask
        '
        Me.btnRemoveMask.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnRemoveMask.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnRemoveMask.Location = New System.Drawing.Point(168, 168)
        Me.btnRemoveMask.Name = "btnRemoveMask"
        Me.btnRemoveMask.Size = New System.Drawing.Size(80, 24)
        Me.btnRemoveMask.TabIndex = 3
        Me.btnRemoveMask.Text = "&Remove"
        '
        'chkUseMissingLabel
        '
        Me.chkUseMissingLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkUseMissingLabel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkUseMissingLabel.Location = New System.Drawing.Point(8, 200)
        Me.chkUseMissingLabel.Name = "chkUseMissingLabel"
        Me.chkUseMissingLabel.Size = New System.Drawing.Size(568, 16)
        Me.chkUseMissingLabel.TabIndex = 5
        Me.chkUseMissingLabel.Text = "Specif&y a label to be used for missing values"
        '
        'lblMissingLabel
        '
        Me.lblMissingLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblMissingLabel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblMissingLabel.Location = New System.Drawing.Point(32, 224)
        Me.lblMissingLabel.Name = "lblMissingLabel"
        Me.lblMissingLabel.Size = New System.Drawing.Size(192, 16)
        Me.lblMissingLabel.TabIndex = 6
        Me.lblMissingLabel.Text = "La&bel for missing values:"
        '
        'txtMissingLabel
        '
        Me.txtMissingLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtMissingLabel.Location = New System.Drawing.Point(224, 222)
        Me.txtMissingLabel.Name = "txtMissingLabel"
        Me.txtMissingLabel.Size = New System.Drawing.Size(352, 20)
        Me.txtMissingLabel.TabIndex = 7
        Me.txtMissingLabel.Text = ""
        '
        'chkUseOtherLabel
        '
        Me.chkUseOtherLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkUseOtherLabel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkUseOtherLabel.Location = New System.Drawing.Point(8, 248)
        Me.chkUseOtherLabel.Name = "chkUseOtherLabel"
        Me.chkUseOtherLabel.Size = New System.Drawing.Size(568, 16)
        Me.chkUseOtherLabel.TabIndex = 8
        Me.chkUseOtherLabel.Text = "For all other values, &use a common label"
        '
        'lblOtherLabel
        '
        Me.lblOtherLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblOtherLabel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblOtherLabel.Location = New System.Drawing.Point(32, 272)
        Me.lblOtherLabel.Name = "lblOtherLabel"
        Me.lblOtherLabel.Size = New System.Drawing.Size(192, 16)
        Me.lblOtherLabel.TabIndex = 9
        Me.lblOtherLabel.Text = "Label for &other values:"
        '
        'txtOtherLabel
        '
        Me.txtOtherLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtOtherLabel.Location = New System.Drawing.Point(224, 270)
        Me.txtOtherLabel.Name = "txtOtherLabel"
        Me.txtOtherLabel.Size = New System.Drawing.Size(352, 20)
        Me.txtOtherLabel.TabIndex = 10
        Me.txtOtherLabel.Text = ""
        '
        'btnRemoveAllMasks
        '
        Me.btnRemoveAllMasks.AccessibleDescription = ""
        Me.btnRemoveAllMasks.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnRemoveAllMasks.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnRemoveAllMasks.Location = New System.Drawing.Point(272, 168)
        Me.btnRemoveAllMasks.Name = "btnRemoveAllMasks"
        Me.btnRemoveAllMasks.Size = New System.Drawing.Size(80, 24)
        Me.btnRemoveAllMasks.TabIndex = 4
        Me.btnRemoveAllMasks.Text = "Remo&ve All"
        '
        'btnModifyMask
        '
        Me.btnModifyMask.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnModifyMask.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnModifyMask.Location = New System.Drawing.Point(88, 168)
        Me.btnModifyMask.Name = "btnModifyMask"
        Me.btnModifyMask.Size = New System.Drawing.Size(80, 24)
        Me.btnModifyMask.TabIndex = 2
        Me.btnModifyMask.Text = "&Modify..."
        '
        'DefinitionPanel
        '
        Me.Controls.Add(Me.txtMissingLabel)
        Me.Controls.Add(Me.lblMissingLabel)
        Me.Controls.Add(Me.chkUseMissingLabel)
        Me.Controls.Add(Me.txtOtherLabel)
        Me.Controls.Add(Me.lblOtherLabel)
        Me.Controls.Add(Me.chkUseOtherLabel)
        Me.Controls.Add(Me.btnRemoveMask)
        Me.Controls.Add(Me.btnAddMask)
        Me.Controls.Add(Me.btnTest)
        Me.Controls.Add(Me.lvwRanges)
        Me.Controls.Add(Me.btnRemoveAllMasks)
        Me.Controls.Add(Me.btnModifyMask)
        Me.Name = "DefinitionPanel"
        Me.Size = New System.Drawing.Size(584, 328)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
