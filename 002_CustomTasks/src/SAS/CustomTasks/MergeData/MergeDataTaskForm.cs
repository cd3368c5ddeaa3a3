/*
 * Dialog that collects the settings of a SAS merge task and writes each change straight into the
 * MergeDataTask model: input datasets, merge type, common merge variable, and output server,
 * library and member name. The Consumer and taskModel properties must be set before the form
 * loads, because Load rebuilds every control from them. Datasets are added and removed through the
 * host's ISASTaskConsumer2, and the list box is kept in the same order as its InputData. Each
 * change to the datasets recomputes the column names common to all tables, and SASCodeValidity
 * then decides whether OK is enabled and which message the status label shows.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.IO;

using SAS;
using SAS.Shared.AddIns;
using SAS.CustomTasks;
using SAS.CustomTasks.MergeData;

namespace SAS.CustomTasks.MergeData
{
	/// <summary>
	/// Represents the default form for the custom SAS task.  Displays 
	/// variables and contains information that is added to the task definition
	/// </summary>
	public class MergeDataTaskForm : System.Windows.Forms.Form
	{
		private System.Windows.Forms.Button btnOK;
		private System.Windows.Forms.Button btnCancel;
		/// <summary>
		/// Holds only the column names shared by every listed table, or a disabled placeholder text
		/// when there are none.
		/// </summary>
		private System.Windows.Forms.ComboBox CommonMergeVariableComboBox;
		/// <summary>
		/// Positions in this list are used as indices into the consumer's InputData, so both must
		/// be appended and removed in the same order.
		/// </summary>
		private System.Windows.Forms.ListBox DataToMergeListBox;
		private System.Windows.Forms.Label CommonMergeVariableLabel;
		private System.Windows.Forms.Button AddDataButton;
		private System.Windows.Forms.Button RemoveDataButton;
		private System.Windows.Forms.RadioButton CommonVariableMergeRadioButton;
		private System.Windows.Forms.RadioButton DatasetOrderMergeRadioButton;
		private System.Windows.Forms.GroupBox groupBox1;
		private System.Windows.Forms.GroupBox DataToMergeGroupBox;
		private System.Windows.Forms.Button btnHelp;

		// A container to hold any controls created by the Windows Forms Designer
		private System.ComponentModel.Container components = null;
		/// <summary>
		/// Status line showing why OK is disabled or why the server could not be read; empty when
		/// the settings are valid.
		/// </summary>
		private System.Windows.Forms.Label MergeDataLabel;
		internal System.Windows.Forms.GroupBox OutputLocationGroupBox;
		internal System.Windows.Forms.Label OutputLibraryLabel;
		internal System.Windows.Forms.Label OutputServerLabel;
		internal System.Windows.Forms.ComboBox OutputLibraryComboBox;
		internal System.Windows.Forms.ComboBox OutputServerComboBox;
		internal System.Windows.Forms.Label OutputNameLabel;
		private System.Windows.Forms.RadioButton MasterTransactionRadioButton;
		private System.Windows.Forms.RadioButton CommonVariableMergeOutputMatchesRadioButton;
		private System.Windows.Forms.TextBox OutputMemberTextBox;

		// Private class variables
		private MergeDataTask _taskModel;
		/// <summary>
		/// Server and library of the last chosen dataset, used as the starting location the next
		/// time the data selector opens.
		/// </summary>
		private string _LastServer = string.Empty;
		private string _LastLibrary = string.Empty;
		private ISASTaskConsumer consumer = null;

		/// <summary>
		/// Form constructor
		/// </summary>
		public MergeDataTaskForm()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();

			// Nothing is selected yet, so Remove starts disabled.
			UpdateRemoveDataButtonEnabledState();

			this.CommonMergeVariableComboBox.Text = "There are no common variables.";
			this.CommonMergeVariableComboBox.Enabled = false;
			this.AddDataButton.Select();

			// The list is still empty here, so validation stops at the two-dataset rule and never
			// reads taskModel, which has not been assigned yet.
			SASCodeValidity();
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if (disposing)
			{
				// components is only set by designer code that adds components, so it can be null
				// here.
				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose (disposing);
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(MergeDataTaskForm));
			this.btnOK = new System.Windows.Forms.Button();
			this.btnCancel = new System.Windows.Forms.Button();
			this.CommonMergeVariableComboBox = new System.Windows.Forms.ComboBox();
			this.DataToMergeListBox = new System.Windows.Forms.ListBox();
			this.CommonMergeVariableLabel = new System.Windows.Forms.Label();
			this.AddDataButton = new System.Windows.Forms.Button();
			this.RemoveDataButton = new System.Windows.Forms.Button();
			this.CommonVariableMergeRadioButton = new System.Windows.Forms.RadioButton();
			this.DatasetOrderMergeRadioButton = new System.Windows.Forms.RadioButton();
			this.groupBox1 = new System.Windows.Forms.GroupBox();
			this.MasterTransactionRadioButton = new System.Windows.Forms.RadioButton();
			this.CommonVariableMergeOutputMatchesRadioButton = new System.Windows.Forms.RadioButton();
			this.DataToMergeGroupBox = new System.Windows.Forms.GroupBox();
			this.btnHelp = new System.Windows.Forms.Button();
			this.MergeDataLabel = new System.Windows.Forms.Label();
			this.OutputLocationGroupBox = new System.Windows.Forms.GroupBox();
			this.OutputMemberTextBox = new System.Windows.Forms.TextBox();
			this.OutputLibraryComboBox = new System.Windows.Forms.ComboBox();
			this.OutputLibraryLabel = new System.Windows.Forms.Label();
			this.OutputServerComboBox = new System.Windows.Forms.ComboBox();
			this.OutputServerLabel = new System.Windows.Forms.Label();
			this.OutputNameLabel = new System.Windows.Forms.Label();
			this.groupBox1.SuspendLayout();
			this.DataToMergeGroupBox.SuspendLayout();
			this.OutputLocationGroupBox.SuspendLayout();
			this.SuspendLayout();
			// 
			// btnOK
			// 
			this.btnOK.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK;
			this.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.btnOK.Location = new System.Drawing.Point(248, 520);
			this.btnOK.Name = "btnOK";
			this.btnOK.TabIndex = 3;
			this.btnOK.Text = "OK";
			this.btnOK.KeyUp += new System.Windows.Forms.KeyEventHandler(this.MergeDataTaskForm_KeyUp);
			// 
			// btnCancel
			// 
			this.btnCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.btnCancel.Location = new System.Drawing.Point(328, 520);
			this.btnCancel.Name = "btnCancel";
			this.btnCancel.TabIndex = 4;
			this.btnCancel.Text = "Cancel";
			this.btnCancel.KeyUp += new System.Windows.Forms.KeyEventHandler(this.MergeDataTaskForm_KeyUp);
			// 
			// CommonMergeVariableComboBox
			// 
			this.CommonMergeVariableComboBox.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this.CommonMergeVariableComboBox.Location = new System.Drawing.Point(16, 188);
			this.CommonMergeVariableComboBox.Name = "CommonMergeVariableComboBox";
			this.CommonMergeVariableComboBox.Size = new System.Drawing.Size(364, 21);
			this.CommonMergeVariableComboBox.TabIndex = 4;
			this.CommonMergeVariableComboBox.Text = "There are no common variables.";
			this.CommonMergeVariableComboBox.KeyUp += new System.Windows.Forms.KeyEventHandler(this.MergeDataTaskForm_KeyUp);
			this.CommonMergeVariableComboBox.SelectedIndexChanged += new System.EventHandler(this.CommonMergeVariableComboBox_SelectedIndexChanged);
			// 
			// DataToMergeListBox
			// 
			this.DataToMergeListBox.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
				| System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this.DataToMergeListBox.Location = new System.Drawing.Point(16, 24);
			this.DataToMergeListBox.Name = "DataToMergeListBox";
			this.DataToMergeListBox.Size = new System.Drawing.Size(364, 121);
			this.DataToMergeListBox.TabIndex = 2;
			this.DataToMergeListBox.KeyUp += new System.Windows.Forms.KeyEventHandler(this.MergeDataTaskForm_KeyUp);
			this.DataToMergeListBox.SelectedValueChanged += new System.EventHandler(this.DataToMergeListBox_SelectedValueChanged);
			// 
			// CommonMergeVariableLabel
			// 
			this.CommonMergeVariableLabel.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this.CommonMergeVariableLabel.Location = new System.Drawing.Point(16, 164);
			this.CommonMergeVariableLabel.Name = "CommonMergeVariableLabel";
			this.CommonMergeVariableLabel.Size = new System.Drawing.Size(364, 23);
			this.CommonMergeVariableLabel.TabIndex = 3;
			this.CommonMergeVariableLabel.Text = "Common &variable to merge:";
			// 
			// AddDataButton
			// 
			this.AddDataButton.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.AddDataButton.Location = new System.Drawing.Point(388, 24);
			this.AddDataButton.Name = "AddDataButton";
			this.AddDataButton.TabIndex = 0;
			this.AddDataButton.Text = "&Add...";
			this.AddDataButton.Click += new System.EventHandler(this.AddDataButton_Click);
			this.AddDataButton.KeyUp += new System.Windows.Forms.KeyEventHandler(this.MergeDataTaskForm_KeyUp);
			// 
			// RemoveDataButton
			// 
			this.RemoveDataButton.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.RemoveDataButton.Location = new System.Drawing.Point(388, 56);
			this.RemoveDataButton.Name = "RemoveDataButton";
			this.RemoveDataButton.TabIndex = 1;
			this.RemoveDataButton.Text = "&Remove";
			this.RemoveDataButton.Click += new System.EventHandler(this.RemoveDataButton_Click);
			this.RemoveDataButton.KeyUp += new System.Windows.Forms.KeyEventHandler(this.MergeDataTaskForm_KeyUp);
			// 
			// CommonVariableMergeRadioButton
			// 
			this.CommonVariableMergeRadioButton.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right));
			this.CommonVariableMergeRadioButton.Location = new System.Drawing.Point(8, 24);
			this.CommonVariableMergeRadioButton.Name = "CommonVariableMergeRadioButton";
			this.CommonVariableMergeRadioButton.Size = new System.Drawing.Size(460, 24);
			this.CommonVariableMergeRadioButton.TabIndex = 0;
			this.CommonVariableMergeRadioButton.Text = "Merge based on &common variable";
			this.CommonVariableMergeRadioButton.KeyUp += new System.Windows.Forms.KeyEventHandler(this.MergeDataTaskForm_KeyUp);
			this.CommonVariableMergeRadioButton.CheckedChanged += new System.EventHandler(this.MergeOrderCheckedChanged);
			// 
			// DatasetOrderMergeRadioButton
			// 
			this.DatasetOrderMergeRadioButton.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right));
			this.DatasetOrderMergeRadioButton.Location = new System.Drawing.Point(8, 96);
			this.DatasetOrderMergeRadioButton.Name = "DatasetOrderMergeRadioButton";
			this.DatasetOrderMergeRadioButton.Size = new System.Drawing.Size(460, 24);
			this.DatasetOrderMergeRadioButton.TabIndex = 1;
			this.DatasetOrderMergeRadioButton.Text = "Merge based on &dataset order";
			this.DatasetOrderMergeRadioButton.KeyUp += new System.Windows.Forms.KeyEventHandler(this.MergeDataTaskForm_KeyUp);
			this.DatasetOrderMergeRadioButton.CheckedChanged += new System.EventHandler(this.MergeOrderCheckedChanged);
			// 
			// groupBox1
			// 
			this.groupBox1.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right));
			this.groupBox1.Controls.Add(this.CommonVariableMergeRadioButton);
			this.groupBox1.Controls.Add(this.DatasetOrderMergeRadioButton);
			this.groupBox1.Controls.Add(this.MasterTransactionRadioButton);
			this.groupBox1.Controls.Add(this.CommonVariableMergeOutputMatchesRadioButton);
			this.groupBox1.Location = new System.Drawing.Point(8, 8);
			this.groupBox1.Name = "groupBox1";
			this.groupBox1.Size = new System.Drawing.Size(476, 128);
			this.groupBox1.TabIndex = 0;
			this.groupBox1.TabStop = false;
			this.groupBox1.Text = "Merge Type";
			// 
			// MasterTransactionRadioButton
			// 
			this.MasterTransactionRadioButton.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right));
			this.MasterTransactionRadioButton.Location = new System.Drawing.Point(8, 72);
			this.MasterTransactionRadioButton.Name = "MasterTransactionRadioButton";
			this.MasterTransactionRadioButton.Size = new System.Drawing.Size(460, 24);
			this.MasterTransactionRadioButton.TabIndex = 1;
			this.MasterTransactionRadioButton.Text = "Merge based on &master data set";
			this.MasterTransactionRadioButton.KeyUp += new System.Windows.Forms.KeyEventHandler(this.MergeDataTaskForm_KeyUp);
			this.MasterTransactionRadioButton.CheckedChanged += new System.EventHandler(this.MergeOrderCheckedChanged);
			// 
			// CommonVariableMergeOutputMatchesRadioButton
			// 
			this.CommonVariableMergeOutputMatchesRadioButton.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right));
			this.CommonVariableMergeOutputMatchesRadioButton.Location = new System.Drawing.Point(8, 48);
			this.CommonVariableMergeOutputMatchesRadioButton.Name = "CommonVariableMergeOutputMatchesRadioButton";
			this.CommonVariableMergeOutputMatchesRadioButton.Size = new System.Drawing.Size(460, 24);
			this.CommonVariableMergeOutputMatchesRadioButton.TabIndex = 0;
			this.CommonVariableMergeOutputMatchesRadioButton.Text = "Merge based on c&ommon variable, only outputting matches";
			// 
			// DataToMergeGroupBox
			// 
			this.DataToMergeGroupBox.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
				| System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right));
			this.DataToMergeGroupBox.Controls.Add(this.DataToMergeListBox);
			this.DataToMergeGroupBox.Controls.Add(this.AddDataButton);
			this.DataToMergeGroupBox.Controls.Add(this.CommonMergeVariableComboBox);
			this.DataToMergeGroupBox.Controls.Add(this.CommonMergeVariableLabel);
			this.DataToMergeGroupBox.Controls.Add(this.RemoveDataButton);
			this.DataToMergeGroupBox.Location = new System.Drawing.Point(8, 152);
			this.DataToMergeGroupBox.Name = "DataToMergeGroupBox";
			this.DataToMergeGroupBox.Size = new System.Drawing.Size(476, 224);
			this.DataToMergeGroupBox.TabIndex = 1;
			this.DataToMergeGroupBox.TabStop = false;
			this.DataToMergeGroupBox.Text = "Datasets to Merge";
			// 
			// btnHelp
			// 
			this.btnHelp.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this.btnHelp.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.btnHelp.Location = new System.Drawing.Point(408, 520);
			this.btnHelp.Name = "btnHelp";
			this.btnHelp.TabIndex = 5;
			this.btnHelp.Text = "&Help";
			this.btnHelp.Click += new System.EventHandler(this.btnHelp_Click);
			this.btnHelp.KeyUp += new System.Windows.Forms.KeyEventHandler(this.MergeDataTaskForm_KeyUp);
			// 
			// MergeDataLabel
			// 
			this.MergeDataLabel.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this.MergeDataLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
			this.MergeDataLabel.ForeColor = System.Drawing.SystemColors.InfoText;
			this.MergeDataLabel.Location = new System.Drawing.Point(1, 554);
			this.MergeDataLabel.Name = "MergeDataLabel";
			this.MergeDataLabel.Size = new System.Drawing.Size(476, 23);
			this.MergeDataLabel.TabIndex = 6;
			this.MergeDataLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// OutputLocationGroupBox
			// 
			this.OutputLocationGroupBox.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this.OutputLocationGroupBox.Controls.Add(this.OutputMemberTextBox);
			this.OutputLocationGroupBox.Controls.Add(this.OutputLibraryComboBox);
			this.OutputLocationGroupBox.Controls.Add(this.OutputLibraryLabel);
			this.OutputLocationGroupBox.Controls.Add(this.OutputServerComboBox);
			this.OutputLocationGroupBox.Controls.Add(this.OutputServerLabel);
			this.OutputLocationGroupBox.Controls.Add(this.OutputNameLabel);
			this.OutputLocationGroupBox.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.OutputLocationGroupBox.Location = new System.Drawing.Point(8, 392);
			this.OutputLocationGroupBox.Name = "OutputLocationGroupBox";
			this.OutputLocationGroupBox.Size = new System.Drawing.Size(476, 112);
			this.OutputLocationGroupBox.TabIndex = 2;
			this.OutputLocationGroupBox.TabStop = false;
			this.OutputLocationGroupBox.Text = "Output location";
			// 
			// OutputMemberTextBox
			// 
			this.OutputMemberTextBox.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this.OutputMemberTextBox.Location = new System.Drawing.Point(128, 76);
			this.OutputMemberTextBox.Name = "OutputMemberTextBox";
			this.OutputMemberTextBox.Size = new System.Drawing.Size(253, 20);
			this.OutputMemberTextBox.TabIndex = 5;
			this.OutputMemberTextBox.Text = "DataMerge";
			this.OutputMemberTextBox.TextChanged += new System.EventHandler(this.OutputMemberTextBox_TextChanged);
			this.OutputMemberTextBox.KeyUp += new System.Windows.Forms.KeyEventHandler(this.MergeDataTaskForm_KeyUp);
			// 
			// OutputLibraryComboBox
			// 
			this.OutputLibraryComboBox.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this.OutputLibraryComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.OutputLibraryComboBox.Location = new System.Drawing.Point(128, 48);
			this.OutputLibraryComboBox.Name = "OutputLibraryComboBox";
			this.OutputLibraryComboBox.Size = new System.Drawing.Size(253, 21);
			this.OutputLibraryComboBox.TabIndex = 3;
			this.OutputLibraryComboBox.KeyUp += new System.Windows.Forms.KeyEventHandler(this.MergeDataTaskForm_KeyUp);
			this.OutputLibraryComboBox.SelectedIndexChanged += new System.EventHandler(this.OutputLibraryComboBox_SelectedIndexChanged);
			// 
			// OutputLibraryLabel
			// 
			this.OutputLibraryLabel.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.OutputLibraryLabel.Location = new System.Drawing.Point(16, 50);
			this.OutputLibraryLabel.Name = "OutputLibraryLabel";
			this.OutputLibraryLabel.Size = new System.Drawing.Size(104, 16);
			this.OutputLibraryLabel.TabIndex = 2;
			this.OutputLibraryLabel.Text = "&Library:";
			// 
			// OutputServerComboBox
			// 
			this.OutputServerComboBox.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this.OutputServerComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.OutputServerComboBox.Location = new System.Drawing.Point(128, 20);
			this.OutputServerComboBox.Name = "OutputServerComboBox";
			this.OutputServerComboBox.Size = new System.Drawing.Size(253, 21);
			this.OutputServerComboBox.TabIndex = 1;
			this.OutputServerComboBox.KeyUp += new System.Windows.Forms.KeyEventHandler(this.MergeDataTaskForm_KeyUp);
			this.OutputServerComboBox.SelectedIndexChanged += new System.EventHandler(this.OutputServerComboBox_SelectedIndexChanged);
			// 
			// OutputServerLabel
			// 
			this.OutputServerLabel.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.OutputServerLabel.Location = new System.Drawing.Point(16, 22);
			this.OutputServerLabel.Name = "OutputServerLabel";
			this.OutputServerLabel.Size = new System.Drawing.Size(104, 16);
			this.OutputServerLabel.TabIndex = 0;
			this.OutputServerLabel.Text = "&Server:";
			// 
			// OutputNameLabel
			// 
			this.OutputNameLabel.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.OutputNameLabel.Location = new System.Drawing.Point(16, 78);
			this.OutputNameLabel.Name = "OutputNameLabel";
			this.OutputNameLabel.Size = new System.Drawing.Size(104, 16);
			this.OutputNameLabel.TabIndex = 4;
			this.OutputNameLabel.Text = "&Name:";
			// 
			// MergeDataTaskForm
			// 
			this.AcceptButton = this.btnOK;
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.CancelButton = this.btnCancel;
			this.ClientSize = new System.Drawing.Size(492, 578);
			this.Controls.Add(this.OutputLocationGroupBox);
			this.Controls.Add(this.MergeDataLabel);
			this.Controls.Add(this.DataToMergeGroupBox);
			this.Controls.Add(this.groupBox1);
			this.Controls.Add(this.btnCancel);
			this.Controls.Add(this.btnOK);
			this.Controls.Add(this.btnHelp);
			this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.MinimumSize = new System.Drawing.Size(500, 552);
			this.Name = "MergeDataTaskForm";
			this.ShowInTaskbar = false;
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = "Merge Data SAS Custom Task";
			this.Load += new System.EventHandler(this.MergeDataTaskForm_Load);
			this.KeyUp += new System.Windows.Forms.KeyEventHandler(this.MergeDataTaskForm_KeyUp);
			this.groupBox1.ResumeLayout(false);
			this.DataToMergeGroupBox.ResumeLayout(false);
			this.OutputLocationGroupBox.ResumeLayout(false);
			this.ResumeLayout(false);
		}
		#endregion

		private void AddDataButton_Click(object sender, System.EventArgs e)
		{
			// Without a consumer there is no way to pick or store input data, so the button does
			// nothing.
			if (this.consumer == null)
				return;

			// Test if the consumer implements the ISASTaskConsumer2 interface
			ISASTaskConsumer2 c = this.consumer as ISASTaskConsumer2;

			// If it does, use the interface to show the data selection dialog
			if (c != null) 
			{
				ServerAccessMode mode = ServerAccessMode.spdAccessInput;

				// If there are already data items added
				if (c.InputData != null && c.InputData.Length > 0 && this.DataToMergeListBox.Items.Count > 0) 
				{
					// Get the last added data item (which might not be at the end of the list)
					ISASTaskData d = c.InputData[c.InputData.Length - 1];
					// Example: with no remembered server and the last item on server S1 in library
					// L1, both are taken from it; if S1 is already remembered along with a
					// library, that library is kept.
					if (d != null) 
					{
						// Default server to current server
						if (this._LastServer == string.Empty)
							this._LastServer = d.Server;

						// If the dataset is already on the previous server, use that library; otherwise use the default, which should be "work"
						if (d.Server == this._LastServer && this._LastLibrary != string.Empty)
						{	// no-op
						} 
						else	// otherwise, use the default library
							this._LastLibrary = d.Library;
					}
				}
				
				string errorMessage = string.Empty;
				// Single-table selection normally returns at most one item, but the loop below
				// handles any number.
				ISASTaskData[] datum = c.ShowInputDataSelector(this, DataSelectionMode.spdSingleTableSelection, mode, this._LastServer, this._LastLibrary, "", ref errorMessage);
				
				// If data was selected, do something with it
				if (datum == null)
					return;
				
				// An empty array, like null or a null first item, is treated as no selection.
				if (datum.Length <= 0)
					return;
				
				// If the first data argument is null (the user canceled, etc.), do not continue
				if (datum[0] == null) 
					return;
				
				// Save these for when another dataset is added
				_LastServer = datum[0].Server;
				// Remembering the pick here means the defaults computed above only apply before
				// the first successful add.
				_LastLibrary = datum[0].Library;
				
				// The finally block restores the cursor even if adding the data or reading its
				// columns throws.
				try
				{
					this.Cursor = Cursors.WaitCursor;
					foreach (ISASTaskData data in datum)
					{
						// Add the new data as input
						c.AddInputData(data);
						// Display the data in the list box
						int j = this.DataToMergeListBox.Items.Add(data.File);
						// Selecting the new item raises SelectedValueChanged, which enables
						// Remove.
						this.DataToMergeListBox.SelectedIndex = j;
						// Update components
						UpdateCommonMergeVariableComboBox();
						UpdateRemoveDataButtonEnabledState();
						SASCodeValidity();

					}
				}
				finally
				{
					this.Cursor = Cursors.Default;
				} 
			}
		}

		private void RemoveDataButton_Click(object sender, System.EventArgs e)
		{
			// Remove the selected data from the input data list
			int i = this.DataToMergeListBox.SelectedIndex;

			// The selected position i is reused below as the InputData index, which relies on both
			// lists being in the same order.
			this.DataToMergeListBox.Items.RemoveAt(i);

			// Remove the data as input
			ISASTaskConsumer2 c = this.consumer as ISASTaskConsumer2;
			if (c != null)
				c.RemoveInputData(c.InputData[i]);


			// Update the list
			int j = this.DataToMergeListBox.Items.Count;

			// If there is at least one data item in the list box, select the first data item
			if (j > 0) 
			{
				// Keeps a selection after removal so Remove stays usable.
				this.DataToMergeListBox.SelectedIndex = 0;
			}

			// With fewer than two tables, the refresh below only clears the items, so the
			// placeholder text set here is what remains visible.
			if (j < 2)
			{
				this.CommonMergeVariableComboBox.Text = "There are no common variables.";
				this.CommonMergeVariableComboBox.Enabled = false;
			}

			// refresh controls
			UpdateCommonMergeVariableComboBox();
			UpdateRemoveDataButtonEnabledState();
			SASCodeValidity();
		}

		private void UpdateRemoveDataButtonEnabledState()
		{
			if (this.DataToMergeListBox.SelectedIndex == -1)
			{
				this.RemoveDataButton.Enabled = false;
			}
			else
			{
				this.RemoveDataButton.Enabled = true;
			}
		}

		#region Public interface

		/// <summary>
		/// Public property to access the task consumer interface
		/// </summary>
		public ISASTaskConsumer Consumer
		{
			// Write-only; every data, server and library query in the form goes through this
			// object.
			set { this.consumer = value; }
		}

		/// <summary>
		/// Handlers write user choices into this model directly, and Load returns early without it.
		/// </summary>
		public MergeDataTask taskModel
		{
			get { return this._taskModel; }
			set { this._taskModel = value; }
		}
		#endregion


		private void CommonMergeVariableComboBox_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			// Stores the chosen column name as the merge variable in the model.
			taskModel.sID = this.CommonMergeVariableComboBox.SelectedItem.ToString();
			SASCodeValidity();
		}

		private void UpdateCommonMergeVariableComboBox()
		{
			this.CommonMergeVariableComboBox.Items.Clear();
			// Needs at least two datasets both in the list and in InputData; otherwise the box is
			// just left empty.
			if (this.DataToMergeListBox.Items.Count > 1 && ((ISASTaskConsumer2)this.consumer).InputData.Length > 1)
			{
				ArrayList MatchVariableName = new ArrayList();
				ISASTaskConsumer2 c = this.consumer as ISASTaskConsumer2;
				if (c == null)
					return;

				// Get the variables of all the input data; factor out the common names
				ISASTaskData td = null;
				for (int i = 0; i < this.DataToMergeListBox.Items.Count; i++)
				{
					// Table i in the list corresponds to InputData[i]; a null entry ends the
					// update with the box left empty.
					td = c.InputData[i];
					if (td == null)
						return;

					// Each table's accessor is opened to read its column metadata and closed again
					// before the next table.
					td.Accessor.Open();
					int columns = td.Accessor.ColumnCount;
					
					// The first table seeds the candidate list with all of its column names.
					if (i == 0)
					{
						for (int d = 0; d < columns; d++)
						{
							ISASTaskDataColumn sgc = td.Accessor.ColumnInfoByIndex(d);
							MatchVariableName.Add(sgc.Name);
						}
						td.Accessor.Close();
					}
					else
					{
						ArrayList NewMatchVariableName = new ArrayList();
						
						for (int J = 0; J < columns; J++)
						{
							// For each column in the dataset, see if it's in the common list
							ISASTaskDataColumn d = td.Accessor.ColumnInfoByIndex(J);

							if (d != null)
							{
								string NameToCompare = d.Name;
								// ArrayList.Contains uses string equality, so names must match
								// exactly, including case.
								if (MatchVariableName.Contains(NameToCompare))
									NewMatchVariableName.Add(NameToCompare);
							}
						}
						td.Accessor.Close();

						// Check if any variable matched the first table.
						if (NewMatchVariableName.Count == 0)
						{
							// Once no names are shared, no later table can add one, so the loop
							// stops early.
							MatchVariableName.Clear();
							break;
						}
						else
						{
							// Create the overlap variable list
							MatchVariableName.Clear();
							// Candidates become the overlap in the current table's column order.
							// Example: A,B,C then B,C,D gives B,C; a third table with C,E leaves
							// only C.
							MatchVariableName.InsertRange(0,NewMatchVariableName.GetRange(0,NewMatchVariableName.Count));
						}
					} // i != 0
				}

				if (MatchVariableName.Count == 0)
				{
					this.CommonMergeVariableComboBox.Items.Clear();
					this.CommonMergeVariableComboBox.Text = "There are no common variables.";
					this.CommonMergeVariableComboBox.Enabled = false;
				}
				else
				{
					for (int j = 0; j < MatchVariableName.Count; j++)
						this.CommonMergeVariableComboBox.Items.Add(MatchVariableName[j].ToString());
					// Selecting the last common name raises SelectedIndexChanged, which stores it
					// in sID and revalidates.
					this.CommonMergeVariableComboBox.SelectedIndex = MatchVariableName.Count-1;
					this.CommonMergeVariableComboBox.Enabled=true;
					this.CommonMergeVariableLabel.Enabled=true;
				}

				SASCodeValidity();

			}
		}

		private void SASCodeValidity()
		{
			string result = string.Empty;

			// At least two datasets are required for every merge type; only the three
			// variable-based types also need a selected common variable, while dataset order needs
			// nothing more.
			if (this.DataToMergeListBox.Items.Count < 2)
				result = "There must be at least 2 datasets to merge.";
			else if (this.taskModel.MergeType == MergeDataTask.eMergeType.CommonVariable ||
				this.taskModel.MergeType == MergeDataTask.eMergeType.MasterAndTransaction || 
				this.taskModel.MergeType == MergeDataTask.eMergeType.CommonVariableMergeOutputMatches)
				if (CommonMergeVariableComboBox.SelectedItem == null) 
					result = "A common variable to merge must be selected.";
				else if (CommonMergeVariableComboBox.SelectedItem.ToString() == string.Empty)
					result = "A common variable to merge must be selected.";

			// When valid, OK is enabled and focused, the message is cleared, and the variable box
			// is re-enabled even if it is hidden for dataset-order merges.
			if (result == string.Empty)
			{
				this.btnOK.Enabled = true;
				this.btnOK.Focus();
				this.MergeDataLabel.Text = string.Empty;
				CommonMergeVariableComboBox.Enabled=true;
				CommonMergeVariableLabel.Enabled=true;
			}
			else
			{
				this.btnOK.Enabled = false;
				this.MergeDataLabel.Text = result;
			}
		}

		/// <summary>
		/// Handles initializing the task.
		/// </summary>
		private void MergeDataTaskForm_Load(object sender, System.EventArgs e)
		{
			if (taskModel == null)
				return;

			// don't want to do this _before_ form is loaded
			ISASTaskConsumer2 c = this.consumer as ISASTaskConsumer2;
			if (c != null)
			{
				// The list is rebuilt from the consumer in InputData order, which keeps list
				// positions and InputData indices aligned.
				for (int i = 0; i < c.InputData.Length; i++)
					this.DataToMergeListBox.Items.Add(c.InputData[i].File);
			}

			// The common variables of the listed tables are offered again, and the saved variable
			// is selected among them; one that is not common is added to the list. Selecting it
			// raises SelectedIndexChanged, which writes the same value back to sID.
			string savedID = taskModel.sID;
			UpdateCommonMergeVariableComboBox();
			if (savedID!="")	// if is a common merge variable selection, add it
			{
				// Any exception while restoring the saved variable is ignored, leaving the box as
				// the recomputation filled it.
				try
				{
					if (!this.CommonMergeVariableComboBox.Items.Contains(savedID))
						this.CommonMergeVariableComboBox.Items.Add(savedID);
					this.CommonMergeVariableComboBox.SelectedItem = savedID;	// set our cbox to this value
				}
				catch
				{}
			}

			// setup output server
			if (this.LoadServers(this.taskModel.sOutputServer))
				this.LoadLibraries();

			// setup output name
			this.OutputMemberTextBox.Text = this.taskModel.sOutputMemberName;

			// configure merge type
			if (this.taskModel.MergeType == MergeDataTask.eMergeType.CommonVariable)
			{
				// Setting Checked raises CheckedChanged, so MergeOrderCheckedChanged also runs and
				// writes the same merge type back to the model.
				this.CommonVariableMergeRadioButton.Checked = true;
				this.CommonMergeVariableComboBox.Visible = true;
				this.CommonMergeVariableLabel.Visible = true;
			}
			else if (this.taskModel.MergeType == MergeDataTask.eMergeType.CommonVariableMergeOutputMatches)
			{
				this.CommonVariableMergeOutputMatchesRadioButton.Checked = true;
				this.CommonMergeVariableComboBox.Visible = true;
				this.CommonMergeVariableLabel.Visible = true;
			}
			else if (this.taskModel.MergeType == MergeDataTask.eMergeType.MasterAndTransaction)
			{
				this.MasterTransactionRadioButton.Checked = true;
				this.CommonMergeVariableComboBox.Visible = true;
				this.CommonMergeVariableLabel.Visible = true;
			}
			else
			{
				// Any other stored merge type falls back to dataset order, which hides the
				// variable controls.
				this.DatasetOrderMergeRadioButton.Checked = true;
				this.CommonMergeVariableComboBox.Visible = false;
				this.CommonMergeVariableLabel.Visible = false;
			}

			// Runs last so the message and OK state reflect the restored list, variable and merge
			// type.
			SASCodeValidity();
			
		}

		/// <summary>
		/// Wired to three of the four radio buttons; choosing the output-matches option is still
		/// recorded here when the previously checked button unchecks and raises its own
		/// CheckedChanged.
		/// </summary>
		private void MergeOrderCheckedChanged(object sender, System.EventArgs e)
		{
			if (this.CommonVariableMergeRadioButton.Checked)
			{
				taskModel.MergeType = MergeDataTask.eMergeType.CommonVariable;
				this.CommonMergeVariableComboBox.Visible = true;
				this.CommonMergeVariableLabel.Visible = true;
			}
			else if (this.CommonVariableMergeOutputMatchesRadioButton.Checked)
			{
				taskModel.MergeType = MergeDataTask.eMergeType.CommonVariableMergeOutputMatches;
				this.CommonMergeVariableComboBox.Visible = true;
				this.CommonMergeVariableLabel.Visible = true;
			}
			else if (this.MasterTransactionRadioButton.Checked)
			{
				taskModel.MergeType = MergeDataTask.eMergeType.MasterAndTransaction;
				this.CommonMergeVariableComboBox.Visible = true;
				this.CommonMergeVariableLabel.Visible = true;
			}
			else
			{
				taskModel.MergeType = MergeDataTask.eMergeType.DatasetOrder;
				this.CommonMergeVariableComboBox.Visible = false;
				this.CommonMergeVariableLabel.Visible = false;
			}
			SASCodeValidity();
		}

		/// <summary>
		/// Fills the server list and selects the requested server if present, otherwise the LOCAL
		/// server; returns true only when a server ends up selected, and records it in the model.
		/// </summary>
		private bool LoadServers(string newServer)
		{
			// load up servers
			string[] servers = null;
			int count = 0;

			if (this.consumer != null)
				count = consumer.Servers(out servers);

			// No consumer or no servers leaves the list empty and reports that no server could be
			// selected.
			if (count <= 0)
			{
				this.OutputServerComboBox.Items.Clear();
				return false;
			}
			else
			{
				this.OutputServerComboBox.Items.Clear();

				// track the position of the new server in the list
				int newItem = -1;
				int localItem = -1;
				foreach (string s in servers)
				{
					this.OutputServerComboBox.Items.Add(s.Trim());
					// The requested name must match a trimmed server name exactly, while LOCAL is
					// found regardless of case. Example: servers " Local " and "SASApp" with
					// "Other" requested selects "Local" and stores it as the output server.
					if (s.Trim() == newServer.Trim())
						newItem = this.OutputServerComboBox.Items.Count - 1;

					if (s.Trim().ToUpper() == "LOCAL")
						localItem = this.OutputServerComboBox.Items.Count - 1;
				}

				// if we didn't find the new server in the list, default to "Local"
				if (newItem == -1)
				{
					if (localItem == -1)
					{
						// With neither the requested server nor LOCAL present, nothing is selected
						// and the model keeps its old server.
						this.OutputServerComboBox.SelectedIndex = -1;
						return false;
					}
					else
					{
						this.taskModel.sOutputServer = OutputServerComboBox.Items[localItem].ToString();
						// Setting SelectedIndex raises SelectedIndexChanged when the index
						// changes, and that handler loads the libraries too.
						this.OutputServerComboBox.SelectedIndex = localItem;
					}
				}
				else
				{
					this.taskModel.sOutputServer = newServer.Trim();
					this.OutputServerComboBox.SelectedIndex = newItem;
				}

				return true;
			}
		}

		// Based on information already provided in the server and dataset information, query the server for a list of available libraries and populate
		// the combo box with the result
		private bool LoadLibraries()
		{
			// Both checks throw instead of returning false, so callers see an exception when the
			// host lacks the second consumer interface.
			if (this.consumer == null)
				throw new Exception("No libraries are available!");

			// THis interface is necessary to get SAS server information
			ISASTaskConsumer2 c = this.consumer as ISASTaskConsumer2;
			if (c == null)
				throw new Exception("Unable to obtain an ISASTaskConsumer2 interface from the supplied consumer.");

			string[] libraries;
			int libraryCount=0;
			try
			{
				// Libraries are requested for the server stored in the model, so sOutputServer
				// must already be set.
				libraryCount = c.Libraries(this.taskModel.sOutputServer,LibraryType.spdLibInput,out libraries);

				// Clear and populate the library drop down box
				this.OutputLibraryComboBox.Items.Clear();

				int currentLibrary = -1;
				int workLibrary = -1;
				foreach (string l in libraries)
				{
					this.OutputLibraryComboBox.Items.Add(l.Trim());
					
					// The upper-cased library name is compared with sOutputLibrary as stored, so a
					// saved name only matches if it is held in upper case. Example: libraries Work
					// and SASHELP with SASHELP saved select index 1.
					if (l.Trim().ToUpper() == taskModel.sOutputLibrary)
						currentLibrary = this.OutputLibraryComboBox.Items.Count - 1;
					
					// WORK is matched case-insensitively and serves as the fallback selection.
					if (l.Trim().ToUpper() == "WORK")
						workLibrary =this.OutputLibraryComboBox.Items.Count - 1;
				}

				// Select the current library; otherwise, default to WORK
				if (currentLibrary != -1)
					this.OutputLibraryComboBox.SelectedIndex = currentLibrary;
				else
					this.OutputLibraryComboBox.SelectedIndex = workLibrary;

				// If neither default library is available, return
				if (currentLibrary == -1 && workLibrary == -1)
					return false;

				// Clear any errors
				this.MergeDataLabel.Text = string.Empty;

			}
			catch
			{
				// Any failure while listing libraries empties the list and shows a message instead
				// of throwing; the method still returns true afterwards.
				this.OutputLibraryComboBox.Items.Clear();
				this.MergeDataLabel.Text = "Unable to access server and its libraries.";
			}

			// Reached both on success and after the catch; only the no-match case above returns
			// false.
			return true;
		}

		#region Help button
		private void btnHelp_Click(object sender, System.EventArgs e)
		{
			// The help form is shown modally and disposed once it closes.
			MergeDataHelpForm2 mdhf = new MergeDataHelpForm2();
			mdhf.ShowDialog(); 
			mdhf.Dispose();
		}
		#endregion
 
		private void OutputServerComboBox_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			// Changing the server always reloads the library list for the new server.
			this.taskModel.sOutputServer = this.OutputServerComboBox.SelectedItem.ToString().Trim();

			this.LoadLibraries();
		}

		private void OutputLibraryComboBox_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			// Set the output library
			string l = OutputLibraryComboBox.SelectedItem.ToString().Trim(); 
			// An empty library name is stored as WORK.
			if (l == string.Empty)
				this.taskModel.sOutputLibrary = @"WORK";
			else
				this.taskModel.sOutputLibrary = l;
		}

		private void OutputMemberTextBox_TextChanged(object sender, System.EventArgs e)
		{
			// The member name is stored trimmed on every keystroke.
			this.taskModel.sOutputMemberName = this.OutputMemberTextBox.Text.Trim();
		}

		/// <summary>
		/// Keeps Remove enabled only while a dataset is selected.
		/// </summary>
		private void DataToMergeListBox_SelectedValueChanged(object sender, System.EventArgs e)
		{
			// Enable/disable remove button when a dataset is selected to remove
			if (this.DataToMergeListBox.SelectedItems.Count > 0)
				this.RemoveDataButton.Enabled = true;
			else
				this.RemoveDataButton.Enabled = false;
		}

		/// <summary>
		/// Every control's KeyUp is wired here, so F1 opens help wherever focus is.
		/// </summary>
		private void MergeDataTaskForm_KeyUp(object sender, System.Windows.Forms.KeyEventArgs e)
		{
			if (e.KeyCode == Keys.F1)	// F1
				this.btnHelp_Click(sender, e); 
		}
	}
}
