/*
 * Dialog that lets the user pick a SAS server, one of its libraries and either all members or a
 * single data set, plus a chart flag and a record limit. The host sets Consumer and the option
 * properties before showing it, then reads the properties back afterward; while it is shown, the
 * fields change only through control events. On load the server list fills. The chosen server's
 * library list fills next, and selecting a library queries that server's workspace through ADO for
 * the library's members and binds them to the grid. Clicking a grid row copies the member name
 * into the text box, and that name is what DataSet returns.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

using SAS.Shared.AddIns;
using ADODB;
using System.Data.OleDb;
using SAS;
using System.Data;

namespace EGAddin.CharacterizeData
{
	public class CharacterizeDataForm : System.Windows.Forms.Form
	{
        private System.Windows.Forms.Label lblLib;
        private System.Windows.Forms.Button btnOK;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.ComboBox cmbServers;
        private System.Windows.Forms.ComboBox cmbLibs;
        private string library;
        private System.Windows.Forms.CheckBox chkCharts;
        private System.Windows.Forms.CheckBox chkAllData;
        private System.Windows.Forms.DataGrid dgMembers;
        private System.Windows.Forms.TextBox txtData;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.TextBox txtCatobs;
        private System.Windows.Forms.Label lblData;

        /// <summary>
        /// Write-only, and it must be set before the form loads: the Load handler throws when it is
        /// null, and every server, library and member query goes through it.
        /// </summary>
        public ISASTaskConsumer Consumer
        {
            set
            {
                consumer = value;
            }
        }

        // this form will track and keep up to date all this stuff.
        public string Library
        {
            get
            {
                return library;
            }
            set
            {
                library = value;
            }
        }

        public bool IncludeCharts
        {
            get
            {
                return bCharts;
            }
            set
            {
                bCharts = value;
            }
        }

        public bool AllMembers
        {
            get
            {
                return bAllData;
            }
            set
            {
                bAllData = value;
            }
        }

        public string DataSet
        {
            get
            {
                return dataset;
            }
            set
            {
                dataset = value;
            }
        }

        public int Catobs
        {
            get
            {
                return catobs;
            }
            set
            {
                catobs = value;
            }
        }


        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.Container components = null;

        // local consumer object we'll use to get local information about the SAS
        // environment.
        ISASTaskConsumer consumer = null;

        // track the current settings
        bool bCharts = false;

        /// <summary>
        /// Mirrors the all-data-sets checkbox; when true the grid and name box are disabled, but
        /// dataset keeps its value.
        /// </summary>
        bool bAllData = false;

        string dataset = "";

        /// <summary>
        /// Last value parsed from the record-limit box; text that does not parse leaves the
        /// previous value here.
        /// </summary>
        int catobs = 30;

        // track our current server for recovery from errors
        string currServer = "";

		public CharacterizeDataForm()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}

			base.Dispose( disposing );
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
            System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(CharacterizeDataForm));
            this.lblLib = new System.Windows.Forms.Label();
            this.btnOK = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.label1 = new System.Windows.Forms.Label();
            this.cmbServers = new System.Windows.Forms.ComboBox();
            this.cmbLibs = new System.Windows.Forms.ComboBox();
            this.chkCharts = new System.Windows.Forms.CheckBox();
            this.chkAllData = new System.Windows.Forms.CheckBox();
            this.dgMembers = new System.Windows.Forms.DataGrid();
            this.lblData = new System.Windows.Forms.Label();
            this.txtData = new System.Windows.Forms.TextBox();
            this.label3 = new System.Windows.Forms.Label();
            this.txtCatobs = new System.Windows.Forms.TextBox();
            ((System.ComponentModel.ISupportInitialize)(this.dgMembers)).BeginInit();
            this.SuspendLayout();
            // 
            // lblLib
            // 
            this.lblLib.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.lblLib.Location = new System.Drawing.Point(9, 44);
            this.lblLib.Name = "lblLib";
            this.lblLib.Size = new System.Drawing.Size(166, 23);
            this.lblLib.TabIndex = 2;
            this.lblLib.Text = "Select a library to analyze:";
            // 
            // btnOK
            // 
            this.btnOK.Anchor = ((AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Right));
            this.btnOK.DialogResult = DialogResult.OK;
            this.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.btnOK.Location = new System.Drawing.Point(225, 358);
            this.btnOK.Name = "btnOK";
            this.btnOK.TabIndex = 11;
            this.btnOK.Text = "OK";
            // 
            // btnCancel
            // 
            this.btnCancel.Anchor = ((AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Right));
            this.btnCancel.DialogResult = DialogResult.Cancel;
            this.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.btnCancel.Location = new System.Drawing.Point(310, 358);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.TabIndex = 12;
            this.btnCancel.Text = "Cancel";
            // 
            // label1
            // 
            this.label1.Location = new System.Drawing.Point(9, 12);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(167, 23);
            this.label1.TabIndex = 0;
            this.label1.Text = "Select a SAS server to use:";
            // 
            // cmbServers
            // 
            this.cmbServers.Anchor = ((AnchorStyles)((AnchorStyles.Top | AnchorStyles.Left) 
                | AnchorStyles.Right));
            this.cmbServers.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbServers.Location = new System.Drawing.Point(179, 11);
            this.cmbServers.Name = "cmbServers";
            this.cmbServers.Size = new System.Drawing.Size(201, 21);
            this.cmbServers.TabIndex = 1;
            this.cmbServers.SelectedIndexChanged += new System.EventHandler(this.cmbServers_SelectedIndexChanged);
            // 
            // cmbLibs
            // 
            this.cmbLibs.Anchor = ((AnchorStyles)((AnchorStyles.Top | AnchorStyles.Left) 
                | AnchorStyles.Right));
            this.cmbLibs.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbLibs.Location = new System.Drawing.Point(178, 42);
            this.cmbLibs.Name = "cmbLibs";
            this.cmbLibs.Size = new System.Drawing.Size(203, 21);
            this.cmbLibs.TabIndex = 3;
            this.cmbLibs.SelectedIndexChanged += new System.EventHandler(this.cmbLibs_SelectedIndexChanged);
            // 
            // chkCharts
            // 
            this.chkCharts.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Left) 
                | AnchorStyles.Right));
            this.chkCharts.Location = new System.Drawing.Point(17, 293);
            this.chkCharts.Name = "chkCharts";
            this.chkCharts.Size = new System.Drawing.Size(197, 24);
            this.chkCharts.TabIndex = 8;
            this.chkCharts.Text = "Include charts in the report";
            this.chkCharts.CheckedChanged += new System.EventHandler(this.chkCharts_CheckedChanged);
            // 
            // chkAllData
            // 
            this.chkAllData.Location = new System.Drawing.Point(12, 75);
            this.chkAllData.Name = "chkAllData";
            this.chkAllData.Size = new System.Drawing.Size(364, 20);
            this.chkAllData.TabIndex = 4;
            this.chkAllData.Text = "Analyze all data sets in the selected library";
            this.chkAllData.CheckedChanged += new System.EventHandler(this.chkAllData_CheckedChanged);
            // 
            // dgMembers
            // 
            this.dgMembers.Anchor = ((AnchorStyles)((((AnchorStyles.Top | AnchorStyles.Bottom) 
                | AnchorStyles.Left) 
                | AnchorStyles.Right)));
            this.dgMembers.CaptionFont = new System.Drawing.Font("Verdana", 8F);
            this.dgMembers.CaptionText = "Select the data set to analyze:";
            this.dgMembers.ColumnHeadersVisible = false;
            this.dgMembers.DataMember = "";
            this.dgMembers.HeaderForeColor = System.Drawing.SystemColors.ControlText;
            this.dgMembers.Location = new System.Drawing.Point(184, 106);
            this.dgMembers.Name = "dgMembers";
            this.dgMembers.Size = new System.Drawing.Size(204, 183);
            this.dgMembers.TabIndex = 7;
            this.dgMembers.CurrentCellChanged += new System.EventHandler(this.OnCurrentDataCellChanged);
            // 
            // lblData
            // 
            this.lblData.Location = new System.Drawing.Point(16, 108);
            this.lblData.Name = "lblData";
            this.lblData.Size = new System.Drawing.Size(100, 16);
            this.lblData.TabIndex = 5;
            this.lblData.Text = "Selected data:";
            // 
            // txtData
            // 
            this.txtData.Location = new System.Drawing.Point(18, 130);
            this.txtData.Name = "txtData";
            this.txtData.Size = new System.Drawing.Size(154, 20);
            this.txtData.TabIndex = 6;
            this.txtData.Text = "";
            this.txtData.TextChanged += new System.EventHandler(this.txtData_TextChanged);
            // 
            // label3
            // 
            this.label3.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Left) 
                | AnchorStyles.Right));
            this.label3.Location = new System.Drawing.Point(18, 324);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(221, 16);
            this.label3.TabIndex = 9;
            this.label3.Text = "Max records to analyze in each data set:";
            // 
            // txtCatobs
            // 
            this.txtCatobs.Location = new System.Drawing.Point(247, 320);
            this.txtCatobs.Name = "txtCatobs";
            this.txtCatobs.Size = new System.Drawing.Size(70, 20);
            this.txtCatobs.TabIndex = 10;
            this.txtCatobs.Text = "30";
            this.txtCatobs.TextChanged += new System.EventHandler(this.txtCatobs_TextChanged);
            // 
            // CharacterizeDataForm
            // 
            this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
            this.ClientSize = new System.Drawing.Size(395, 388);
            this.Controls.Add(this.txtCatobs);
            this.Controls.Add(this.txtData);
            this.Controls.Add(this.label3);
            this.Controls.Add(this.lblData);
            this.Controls.Add(this.dgMembers);
            this.Controls.Add(this.chkAllData);
            this.Controls.Add(this.chkCharts);
            this.Controls.Add(this.cmbLibs);
            this.Controls.Add(this.cmbServers);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.lblLib);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.MinimumSize = new System.Drawing.Size(403, 368);
            this.Name = "CharacterizeDataForm";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Characterize Data";
            this.Load += new System.EventHandler(this.CharacterizeDataForm_Load);
            ((System.ComponentModel.ISupportInitialize)(this.dgMembers)).EndInit();
            this.ResumeLayout(false);

        }
		#endregion

        #region Private methods

        private void CharacterizeDataForm_Load(object sender, System.EventArgs e)
        {
            if (consumer == null)
                throw(new Exception("Must set ISASTaskConsumer as Consumer property!"));

            string[] servers;
            consumer.Servers(out servers);
            if (servers.Length == 0)
                throw(new Exception("No servers are available!"));

            cmbServers.Items.AddRange(servers);

            // the currently assigned server will be selected.
            if (consumer.AssignedServer.Length > 0)
                cmbServers.SelectedItem = consumer.AssignedServer;

            // otherwise fall back to the first server in the list.
            if (cmbServers.SelectedItem == null)
                cmbServers.SelectedIndex = 0;

            // currServer must hold a working server before any failed server switch can roll back
            // to it.
            currServer = cmbServers.SelectedItem.ToString();
            // Loading libraries selects one, which fires cmbLibs_SelectedIndexChanged and so also
            // fills the member grid.
            PopulateLibraryList();

            // Assigning these controls can raise their change handlers, which write the same
            // values back to the fields.
            chkCharts.Checked = bCharts;
            chkAllData.Checked = bAllData;
            txtCatobs.Text = catobs.ToString();
            txtData.Text = dataset;

            UpdateControls();
        }

        private void PopulateLibraryList()
        {
            // The old cursor is restored both on normal exit and before the empty-list throw.
            System.Windows.Forms.Cursor oldCurs = System.Windows.Forms.Cursor.Current;
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor;

            // we're about to clear the in use list - make sure we're not talking to the user
            cmbLibs.Items.Clear();

            // get all libraries, including empty ones - we want everyone's data!
            string[] libs;
            // Libraries come from the server selected in the combo, not from currServer, so a
            // switch is tried before currServer is updated.
            consumer.Libraries(cmbServers.SelectedItem.ToString(), out libs);
            if (libs.Length == 0)
            {
                // restore cursor and throw
                System.Windows.Forms.Cursor.Current = oldCurs;
                throw(new Exception("No libraries are available!"));
            }

            cmbLibs.Items.AddRange(libs);
            // Keeps the library the host passed in when the server has it, e.g. WORK; otherwise
            // the first listed library is chosen. Either selection fires
            // cmbLibs_SelectedIndexChanged, which overwrites library with the chosen name.
            if (cmbLibs.Items.Contains(library))
                cmbLibs.SelectedItem = library;
            else
                cmbLibs.SelectedIndex = 0;

            System.Windows.Forms.Cursor.Current = oldCurs;
        }

        /// <summary>
        /// The members are read through the server picked in the combo, the one the library list
        /// came from; if that server has no workspace, the grid keeps its old contents.
        /// </summary>
        private void PopulateDatasetList(string libname)
        {
            // Get the current SAS object from the consumer.
			string selectedServer = "";
			IWorkspace selectedWorkspace = null;
			
			// Get the selected servername and its workspace.
			try
			{
				selectedServer = cmbServers.SelectedItem.ToString();
				// The as cast yields null when the result is not an IWorkspace, which skips the
				// query below instead of throwing.
				selectedWorkspace = consumer.Workspace(selectedServer) as IWorkspace;
			}
			catch (Exception e)
			{
				throw (new Exception("ISASTaskConsumer.Workspace is not usable!", e));
			}

			if (selectedServer.Length > 0 && selectedWorkspace != null)
            {
                ADODB.Recordset rs = new ADODB.RecordsetClass();
                ADODB.Connection connection = new ADODB.ConnectionClass();
                try
                {
                    string iomprov = "sas.iomprovider.1";
                    connection.Open("Provider=" + iomprov + "; SAS Workspace ID=" + 
                        selectedWorkspace.UniqueIdentifier, "","",0);
                    // Single quotes in the name are doubled so it stays one SQL literal, e.g. O'X
                    // becomes 'O''X'; a null name queries for an empty libname. Only tables and
                    // views are listed, and memname comes first, which OnCurrentDataCellChanged
                    // relies on.
                    string sql = "select memname, memtype from sashelp.vmember where libname='" + 
                        (libname ?? "").Replace("'", "''") + "' and memtype in ('DATA', 'VIEW')";
                    rs.Open(sql, connection, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockReadOnly, 1);

                    OleDbDataAdapter da = new OleDbDataAdapter();
                    DataSet ds = new DataSet();
                    // The adapter copies the ADO recordset into a table named data, the same name
                    // the grid binds to on the next line.
                    da.Fill(ds, rs, "data");
                    dgMembers.SetDataBinding(ds, "data");
                }
                catch
                {
                    // No members are shown rather than those of the previous library.
                    dgMembers.DataSource = null;
                }
                finally
                {
                    // Closing in finally releases the connection when filling fails; a connection
                    // that never opened cannot be closed.
                    if (connection.State == (int)ObjectStateEnum.adStateOpen)
                        connection.Close();
                }
            }
        }

        private void UpdateControls()
        {
            // A single data set typed or picked here only matters when all members are not being
            // analyzed.
            dgMembers.Enabled = !bAllData;
            txtData.Enabled = !bAllData;
            lblData.Enabled = !bAllData;
        }

        #endregion

        #region Event handlers

        private void cmbServers_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            // this routine loads a new list of library names for the new server. 

            // the tests of changing to a server that isn't running will cause
            // connection errors. They won't take down SAS, but we'll tell the
            // users that the server is down and set things back to the current
            // value of the server in the combo and permit the process to repeat
            // if necessary.

            try
            {
                // currServer is updated only after the libraries load, so on failure it still
                // names the last server that worked.
                PopulateLibraryList();
                currServer = cmbServers.SelectedItem.ToString();
            }
            catch
            {
                MessageBox.Show(string.Format("There was an error trying to connect to \"{0}\".", 
                    cmbServers.SelectedItem), "Connection error");
                // Restoring the selection changes the combo again, which reloads the libraries of
                // the previous server.
                cmbServers.SelectedItem = currServer;
            }
        }

        private void cmbLibs_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            // going to a new library causes us to change the list of data sets to analyze.
            library = cmbLibs.SelectedItem.ToString();
            // Runs on each library selection, including the one made while PopulateLibraryList
            // fills the combo.
            PopulateDatasetList(library);
        }

        private void chkCharts_CheckedChanged(object sender, System.EventArgs e)
        {
            bCharts = chkCharts.Checked;
        }

        private void chkAllData_CheckedChanged(object sender, System.EventArgs e)
        {
            bAllData = chkAllData.Checked;
            UpdateControls();
        }

        private void OnCurrentDataCellChanged(object sender, System.EventArgs e)
        {
            // when the user selects a different data set, update the thing
            try
            {
                DataSet ds = dgMembers.DataSource as DataSet;
                // Column 0 is memname from the vmember query; when the grid has no DataSet bound
                // or no current cell, the exception is ignored and the name box is left unchanged.
                txtData.Text = ds.Tables[0].Rows[dgMembers.CurrentCell.RowNumber].ItemArray.GetValue(0).ToString();
                dataset = txtData.Text;
            }
            catch
            {
            }
        }


        private void txtData_TextChanged(object sender, System.EventArgs e)
        {
            // A name typed into the box is the data set chosen, as is one picked in the grid.
            dataset = txtData.Text;
        }

        private void txtCatobs_TextChanged(object sender, System.EventArgs e)
        {
            try
            {
                // For example 50 is stored, while an empty box or 5x throws and is ignored,
                // keeping the previous limit; negative numbers are accepted as typed.
                catobs = System.Convert.ToInt32(txtCatobs.Text);
            }
            catch
            {
            }
        }
        #endregion
    }
    
}
