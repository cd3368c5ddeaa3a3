Namespace MergeData

Partial Class MergeDataTaskForm

	''' <summary>
	''' Clean up any resources being used.
	''' </summary>
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If (disposing AndAlso components IsNot Nothing) Then
			components.Dispose()
		End If

		MyBase.Dispose(disposing)
	End Sub

	''' <summary>
	''' Required designer variable.
	''' </summary>
	Private components As System.ComponentModel.IContainer = Nothing

	''' <summary>
	''' Required method for Designer support - do not modify
	''' the contents of this method with the code editor.
	''' </summary>
	Private Sub InitializeComponent()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.OutputLocationGroupBox = New System.Windows.Forms.GroupBox()
        Me.OutputMemberTextBox = New System.Windows.Forms.TextBox()
        Me.OutputLibraryComboBox = New System.Windows.Forms.ComboBox()
        Me.OutputServerComboBox = New System.Windows.Forms.ComboBox()
        Me.OutputNameLabel = New System.Windows.Forms.Label()
        Me.OutputLibraryLabel = New System.Windows.Forms.Label()
        Me.OutputServerLabel = New System.Windows.Forms.Label()
        Me.DataToMergeGroupBox = New System.Windows.Forms.GroupBox()
        Me.DataToMergeListBox = New System.Windows.Forms.ListBox()
        Me.AddDataButton = New System.Windows.Forms.Button()
        Me.CommonMergeVariableComboBox = New System.Windows.Forms.ComboBox()
        Me.CommonMergeVariableLabel = New System.Windows.Forms.Label()
        Me.RemoveDataButton = New System.Windows.Forms.Button()
        Me.groupBox1 = New System.Windows.Forms.GroupBox()
        Me.CommonVariableMergeRadioButton = New System.Windows.Forms.RadioButton()
        Me.DatasetOrderMergeRadioButton = New System.Windows.Forms.RadioButton()
        Me.MasterTransactionRadioButton = New System.Windows.Forms.RadioButton()
        Me.CommonVariableMergeOutputMatchesRadioButton = New System.Windows.Forms.RadioButton()
        Me.MergeDataLabel = New System.Windows.Forms.Label()
        Me.OutputLocationGroupBox.SuspendLayout()
        Me.DataToMergeGroupBox.SuspendLayout()
        Me.groupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right)
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.Location = New System.Drawing.Point(248, 520)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.TabIndex = 3
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(328, 520)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "Cancel"
        '
        'btnHelp
        '
        Me.btnHelp.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right)
        Me.btnHelp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnHelp.Location = New System.Drawing.Point(408, 520)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.TabIndex = 5
        Me.btnHelp.Text = "&Help"
        '
        'OutputLocationGroupBox
        '
        Me.OutputLocationGroupBox.Anchor = ((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right)
        Me.OutputLocationGroupBox.Controls.Add(Me.OutputMemberTextBox)
        Me.OutputLocationGroupBox.Controls.Add(Me.OutputLibraryComboBox)
        Me.OutputLocationGroupBox.Controls.Add(Me.OutputServerComboBox)
        Me.OutputLocationGroupBox.Controls.Add(Me.OutputNameLabel)
        Me.OutputLocationGroupBox.Controls.Add(Me.OutputLibraryLabel)
        Me.OutputLocationGroupBox.Controls.Add(Me.OutputServerLabel)
        Me.OutputLocationGroupBox.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.OutputLocationGroupBox.Location = New System.Drawing.Point(8, 392)
        Me.OutputLocationGroupBox.Name = "OutputLocationGroupBox"
        Me.OutputLocationGroupBox.Size = New System.Drawing.Size(476, 112)
        Me.OutputLocationGroupBox.TabIndex = 2
        Me.OutputLocationGroupBox.TabStop = False
        Me.OutputLocationGroupBox.Text = "Output Location"
        '
        'OutputMemberTextBox
        '
        Me.OutputMemberTextBox.Anchor = ((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right)
        Me.OutputMemberTextBox.Location = New System.Drawing.Point(128, 76)
        Me.OutputMemberTextBox.Name = "OutputMemberTextBox"
        Me.OutputMemberTextBox.Size = New System.Drawing.Size(253, 20)
        Me.OutputMemberTextBox.TabIndex = 6
        Me.OutputMemberTextBox.Text = "DataMerge"
        '
        'OutputLibraryComboBox
        '
        Me.OutputLibraryComboBox.Anchor = ((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right)
        Me.OutputLibraryComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.OutputLibraryComboBox.Location = New System.Drawing.Point(128, 48)
        Me.OutputLibraryComboBox.Name = "OutputLibraryComboBox"
        Me.OutputLibraryComboBox.Size = New System.Drawing.Size(253, 21)
        Me.OutputLibraryComboBox.TabIndex = 4
        '
        'OutputServerComboBox
        '
        Me.OutputServerComboBox.Anchor = ((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right)
        Me.OutputServerComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.OutputServerComboBox.Location = New System.Drawing.Point(128, 20)
        Me.OutputServerComboBox.Name = "OutputServerComboBox"
        Me.OutputServerComboBox.Size = New System.Drawing.Size(253, 21)
        Me.OutputServerComboBox.TabIndex = 2
        '
        'OutputNameLabel
        '
        Me.OutputNameLabel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.OutputNameLabel.Location = New System.Drawing.Point(16, 78)
        Me.OutputNameLabel.Name = "OutputNameLabel"
        Me.OutputNameLabel.Size = New System.Drawing.Size(104, 16)
        Me.OutputNameLabel.TabIndex = 0
        Me.OutputNameLabel.Text = "&Name:"
        '
        'OutputLibraryLabel
        '
        Me.OutputLibraryLabel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.OutputLibraryLabel.Location = New System.Drawing.Point(16, 50)
        Me.OutputLibraryLabel.Name = "OutputLibraryLabel"
        Me.OutputLibraryLabel.Size = New System.Drawing.Size(104, 16)
        Me.OutputLibraryLabel.TabIndex = 0
        Me.OutputLibraryLabel.Text = "&Library:"
        '
        'OutputServerLabel
        '
        Me.OutputServerLabel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.OutputServerLabel.Location = New System.Drawing.Point(16, 22)
        Me.OutputServerLabel.Name = "OutputServerLabel"
        Me.OutputServerLabel.Size = New System.Drawing.Size(104, 16)
        Me.OutputServerLabel.TabIndex = 0
        Me.OutputServerLabel.Text = "&Server:"
        '
        'DataToMergeGroupBox
        '
        Me.DataToMergeGroupBox.Anchor = (((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right)
        Me.DataToMergeGroupBox.Controls.Add(Me.DataToMergeListBox)
        Me.DataToMergeGroupBox.Controls.Add(Me.AddDataButton)
        Me.DataToMergeGroupBox.Controls.Add(Me.CommonMergeVariableComboBox)
        Me.DataToMergeGroupBox.Controls.Add(Me.CommonMergeVariableLabel)
        Me.DataToMergeGroupBox.Controls.Add(Me.RemoveDataButton)
        Me.DataToMergeGroupBox.Location = New System.Drawing.Point(8, 152)
        Me.DataToMergeGroupBox.Name = "DataToMergeGroupBox"
        Me.DataToMergeGroupBox.Size = New System.Drawing.Size(476, 224)
        Me.DataToMergeGroupBox.TabIndex = 6
        Me.DataToMergeGroupBox.TabStop = False
        Me.DataToMergeGroupBox.Text = "Datasets to Merge"
        '
        'DataToMergeListBox
        '
        Me.DataToMergeListBox.Anchor = (((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right)
        Me.DataToMergeListBox.Location = New System.Drawing.Point(16, 24)
        Me.DataToMergeListBox.Name = "DataToMergeListBox"
        Me.DataToMergeListBox.Size = New System.Drawing.Size(364, 121)
        Me.DataToMergeListBox.TabIndex = 2
        '
        'AddDataButton
        '
        Me.AddDataButton.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
        Me.AddDataButton.Location = New System.Drawing.Point(388, 24)
        Me.AddDataButton.Name = "AddDataButton"
        Me.AddDataButton.TabIndex = 0
        Me.AddDataButton.Text = "&Add..."
        '
        'CommonMergeVariableComboBox
        '
        Me.CommonMergeVariableComboBox.Anchor = ((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right)
        Me.CommonMergeVariableComboBox.Location = New System.Drawing.Point(16, 188)
        Me.CommonMergeVariableComboBox.Name = "CommonMergeVariableComboBox"
        Me.CommonMergeVariableComboBox.Size = New System.Drawing.Size(364, 21)
        Me.CommonMergeVariableComboBox.TabIndex = 4
        Me.CommonMergeVariableComboBox.Text = "There are no common variables."
        '
        'CommonMergeVariableLabel
        '
        Me.CommonMergeVariableLabel.Anchor = ((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right)
        Me.CommonMergeVariableLabel.Location = New System.Drawing.Point(16, 164)
        Me.CommonMergeVariableLabel.Name = "CommonMergeVariableLabel"
        Me.CommonMergeVariableLabel.Size = New System.Drawing.Size(364, 23)
        Me.CommonMergeVariableLabel.TabIndex = 3
        Me.CommonMergeVariableLabel.Text = "Common &variable to merge:"
        '
        'RemoveDataButton
        '
        Me.RemoveDataButton.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
        Me.RemoveDataButton.Location = New System.Drawing.Point(388, 56)
        Me.RemoveDataButton.Name = "RemoveDataButton"
        Me.RemoveDataButton.TabIndex = 1
        Me.RemoveDataButton.Text = "&Remove"
        '
        'groupBox1
        '
        Me.groupBox1.Anchor = ((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right)
        Me.groupBox1.Controls.Add(Me.CommonVariableMergeRadioButton)
        Me.groupBox1.Controls.Add(Me.DatasetOrderMergeRadioButton)
        Me.groupBox1.Controls.Add(Me.MasterTransactionRadioButton)
        Me.groupBox1.Controls.Add(Me.CommonVariableMergeOutputMatchesRadioButton)
        Me.groupBox1.Location = New System.Drawing.Point(8, 8)
        Me.groupBox1.Name = "groupBox1"
        Me.groupBox1.Size = New System.Drawing.Size(476, 128)
        Me.groupBox1.TabIndex = 7
        Me.groupBox1.TabStop = False
        Me.groupBox1.Text = "Merge Type"
        '
        'CommonVariableMergeRadioButton
        '
        Me.CommonVariableMergeRadioButton.Anchor = ((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right)
        Me.CommonVariableMergeRadioButton.Location = New System.Drawing.Point(8, 24)
        Me.CommonVariableMergeRadioButton.Name = "CommonVariableMergeRadioButton"
        Me.CommonVariableMergeRadioButton.Size = New System.Drawing.Size(460, 24)
        Me.CommonVariableMergeRadioButton.TabIndex = 0
        Me.CommonVariableMergeRadioButton.Text = "Merge based on &common variable"
        '
        'DatasetOrderMergeRadioButton
        '
        Me.DatasetOrderMergeRadioButton.Anchor = ((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right)
        Me.DatasetOrderMergeRadioButton.Location = New System.Drawing.Point(8, 96)
        Me.DatasetOrderMergeRadioButton.Name = "DatasetOrderMergeRadioButton"
        Me.DatasetOrderMergeRadioButton.Size = New System.Drawing.Size(460, 24)
        Me.DatasetOrderMergeRadioButton.TabIndex = 1
        Me.DatasetOrderMergeRadioButton.Text = "Merge based on &dataset order"
        '
        'MasterTransactionRadioButton
        '
        Me.MasterTransactionRadioButton.Anchor = ((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right)
        Me.MasterTransactionRadioButton.Location = New System.Drawing.Point(8, 72)
        Me.MasterTransactionRadioButton.Name = "MasterTransactionRadioButton"
        Me.MasterTransactionRadioButton.Size = New System.Drawing.Size(460, 24)
        Me.MasterTransactionRadioButton.TabIndex = 1
        Me.MasterTransactionRadioButton.Text = "Merge based on &master data set"
        '
        'CommonVariableMergeOutputMatchesRadioButton
        '
        Me.CommonVariableMergeOutputMatchesRadioButton.Anchor = ((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right)
        Me.CommonVariableMergeOutputMatchesRadioButton.Location = New System.Drawing.Point(8, 48)
        Me.CommonVariableMergeOutputMatchesRadioButton.Name = "CommonVariableMergeOutputMatchesRadioButton"
        Me.CommonVariableMergeOutputMatchesRadioButton.Size = New System.Drawing.Size(460, 24)
        Me.CommonVariableMergeOutputMatchesRadioButton.TabIndex = 0
        Me.CommonVariableMergeOutputMatchesRadioButton.Text = "Merge based on c&ommon variable, only outputting matches"
        '
        'MergeDataLabel
        '
        Me.MergeDataLabel.Anchor = ((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right)
        Me.MergeDataLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.MergeDataLabel.ForeColor = System.Drawing.SystemColors.InfoText
        Me.MergeDataLabel.Location = New System.Drawing.Point(1, 554)
        Me.MergeDataLabel.Name = "MergeDataLabel"
        Me.MergeDataLabel.Size = New System.Drawing.Size(476, 23)
        Me.MergeDataLabel.TabIndex = 6
        Me.MergeDataLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MergeDataTaskForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(492, 578)
        Me.Controls.Add(Me.MergeDataLabel)
        Me.Controls.Add(Me.groupBox1)
        Me.Controls.Add(Me.DataToMergeGroupBox)
        Me.Controls.Add(Me.OutputLocationGroupBox)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(500, 552)
        Me.KeyPreview = True
        Me.Name = "MergeDataTaskForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Merge Data SAS Custom Task"
        Me.OutputLocationGroupBox.ResumeLayout(False)
        Me.DataToMergeGroupBox.ResumeLayout(False)
        Me.groupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents OutputNameLabel As System.Windows.Forms.Label
    Friend WithEvents OutputLibraryLabel As System.Windows.Forms.Label
    Friend WithEvents OutputServerLabel As System.Windows.Forms.Label
    Friend WithEvents OutputLocationGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents OutputServerComboBox As System.Windows.Forms.ComboBox
    Private WithEvents btnCancel As System.Windows.Forms.Button
    Private WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents OutputLibraryComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents OutputMemberTextBox As System.Windows.Forms.TextBox
    Friend WithEvents DataToMergeGroupBox As System.Windows.Forms.GroupBox
    Private WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents CommonVariableMergeOutputMatchesRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents MasterTransactionRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents DatasetOrderMergeRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents CommonVariableMergeRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents groupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents RemoveDataButton As System.Windows.Forms.Button
    Friend WithEvents CommonMergeVariableLabel As System.Windows.Forms.Label
    Friend WithEvents CommonMergeVariableComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents AddDataButton As System.Windows.Forms.Button
    Friend WithEvents DataToMergeListBox As System.Windows.Forms.ListBox
    Friend WithEvents MergeDataLabel As System.Windows.Forms.Label

End Class
End Namespace
