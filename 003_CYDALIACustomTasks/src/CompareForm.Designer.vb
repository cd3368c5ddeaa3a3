Partial Class CompareForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (Me.components Is Nothing) Then
                Me.components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents varSelector As SAS.EG.Controls.SASVariableSelector
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents chkAllStats As System.Windows.Forms.CheckBox
    Friend WithEvents chkVerboseOutput As System.Windows.Forms.CheckBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(CompareForm))
        Me.varSelector = New SAS.EG.Controls.SASVariableSelector
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.chkVerboseOutput = New System.Windows.Forms.CheckBox
        Me.chkAllStats = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'varSelector
        '
        Me.varSelector.Anchor = (((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right)
        Me.varSelector.CacheDirtyFlag = False
        Me.varSelector.CachePath = Nothing
        Me.varSelector.ColumnRolesTitle = ""
        Me.varSelector.ColumnsToAssignTitle = ""
        Me.varSelector.Location = New System.Drawing.Point(17, 57)
        Me.varSelector.Name = "varSelector"
        Me.varSelector.Size = New System.Drawing.Size(413, 168)
        Me.varSelector.SortVariablesBy = SAS.EG.Controls.VARSORT.Name
        Me.varSelector.SortVariablesOrder = System.Windows.Forms.SortOrder.Ascending
        Me.varSelector.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label1.Location = New System.Drawing.Point(13, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Step 1"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(13, 37)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(420, 18)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Select two columns to compare."
        '
        'Label3
        '
        Me.Label3.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left)
        Me.Label3.Location = New System.Drawing.Point(14, 263)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(420, 18)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Specify comparison options."
        '
        'Label4
        '
        Me.Label4.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left)
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label4.Location = New System.Drawing.Point(14, 241)
        Me.Label4.Name = "Label4"
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Step 2"
        '
        'btnOK
        '
        Me.btnOK.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right)
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.Location = New System.Drawing.Point(271, 361)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.TabIndex = 5
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(359, 361)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "Cancel"
        '
        'chkVerboseOutput
        '
        Me.chkVerboseOutput.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left)
        Me.chkVerboseOutput.Location = New System.Drawing.Point(32, 291)
        Me.chkVerboseOutput.Name = "chkVerboseOutput"
        Me.chkVerboseOutput.Size = New System.Drawing.Size(402, 24)
        Me.chkVerboseOutput.TabIndex = 7
        Me.chkVerboseOutput.Text = "Show detailed comparison summary"
        '
        'chkAllStats
        '
        Me.chkAllStats.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left)
        Me.chkAllStats.Location = New System.Drawing.Point(32, 322)
        Me.chkAllStats.Name = "chkAllStats"
        Me.chkAllStats.Size = New System.Drawing.Size(402, 24)
        Me.chkAllStats.TabIndex = 8
        Me.chkAllStats.Text = "Show table of summary statistics"
        '
        'CompareForm
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(444, 394)
        Me.Controls.Add(Me.chkAllStats)
        Me.Controls.Add(Me.chkVerboseOutput)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.varSelector)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(400, 400)
        Me.Name = "CompareForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Compare Columns"
        Me.ResumeLayout(False)

    End Sub

End Class
