/*
 * Collects the settings for an area bar chart: a server, library and data set, then the variables
 * for the Category, Response, Width and optional Subgroup roles, plus a SUM or PERCENT statistic
 * for width and for subgroup. Selections cascade. A server change loads its libraries, a library
 * change queries its data sets over OLE DB, and a data set change reads its columns into the role
 * lists. After each choice SASCodeValidity checks the roles, then either enables OK or shows the
 * first problem in the status bar. The caller must set Consumer before the form loads, may preset
 * the string properties to restore earlier choices, and reads the same properties back afterwards.
 */
using System;
using System.Data;
using System.Data.OleDb;
using System.Drawing;
using System.Resources;
using System.Collections;
using System.Windows.Forms;
using SAS.Shared.AddIns;
using log4net;


namespace SAS.CustomTasks.AreaBar
{
	/// <summary>
	/// Summary description for Form of Task definition.
	/// </summary>
	public class AreaBarForm : System.Windows.Forms.Form
	{
		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.Label label2;
		private System.Windows.Forms.Label label3;
		private System.Windows.Forms.ComboBox cmbServers;
		private System.Windows.Forms.ComboBox cmbDatasets;
		private System.Windows.Forms.Button btnOK;
		private System.Windows.Forms.Button btnCancel;
		private System.Windows.Forms.ComboBox cmbLibs;
		private System.Windows.Forms.Label label4;
		private System.Windows.Forms.Label label5;
		private System.Windows.Forms.Label label6;
		private System.Windows.Forms.Label label7;
		private IconComboBox cmbCategoryVar;
		private IconComboBox cmbResponseVar;
		private IconComboBox cmbWidthVar;
		private System.Windows.Forms.RadioButton rbPercentageWidth;
		private System.Windows.Forms.RadioButton rbSumWidth;
		private System.Windows.Forms.GroupBox groupBox1;
		private System.Windows.Forms.CheckBox checkBox1;
		private System.Windows.Forms.Label label8;
		private System.Windows.Forms.GroupBox groupBox2;
		private System.Windows.Forms.RadioButton rbPercentageSubgroup;
		private IconComboBox cmbSubgroupVar;
		private System.Windows.Forms.RadioButton rbSumSubgroup;
		private System.Windows.Forms.StatusBar statusBar1;

		private string library;
		/// <summary>
		/// Role variables by name. The handlers copy combo text here, and PopulateVariableList uses
		/// these values to reselect earlier choices after the lists are refilled.
		/// </summary>
		private string categoryVar;
		private string responseVar;
		private string widthVar;
		private string subgroupVar;
		private bool bShowSubgroup;
		private System.ComponentModel.Container components = null;

		/// <summary>
		/// Host interface that supplies servers, libraries, workspaces and active data; it must be
		/// set through Consumer before Load runs.
		/// </summary>
		private SAS.Shared.AddIns.ISASTaskConsumer consumer =  null;

		private string currServer = string.Empty;
		private string dataset = string.Empty;
		/// <summary>
		/// Statistics for the width and subgroup roles. The radio handlers keep each one at either
		/// "SUM" or "PERCENT", and Load maps a preset value back onto the buttons.
		/// </summary>
		private string wstat = "SUM";
		private string rstat = "SUM";

		/// <summary>
		/// Declared in the same order SASCodeValidity builds its list, so a list index cast to Role
		/// names the role in the duplicate message.
		/// </summary>
		private enum Role {
			CATEGORY,
			RESPONSE,
			WIDTH,
			SUBGROUP
		};

		/// <summary>
		/// False while Load makes its first server selection, so the cascading handlers reload the
		/// preset library, data set and roles instead of clearing them. Once true, any user change
		/// clears every choice below it.
		/// </summary>
		private bool bUpdate = false;
		/// <summary>
		/// Shared by all four role lists; index 0 is the character icon and index 1 the numeric
		/// icon, in the order Load adds them.
		/// </summary>
		private System.Windows.Forms.ImageList imgList = new ImageList();

		public AreaBarForm()
		{
			InitializeComponent();
		}

		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(AreaBarForm));
			this.label1 = new System.Windows.Forms.Label();
			this.label2 = new System.Windows.Forms.Label();
			this.cmbServers = new System.Windows.Forms.ComboBox();
			this.cmbLibs = new System.Windows.Forms.ComboBox();
			this.label3 = new System.Windows.Forms.Label();
			this.cmbDatasets = new System.Windows.Forms.ComboBox();
			this.btnOK = new System.Windows.Forms.Button();
			this.btnCancel = new System.Windows.Forms.Button();
			this.label4 = new System.Windows.Forms.Label();
			this.label5 = new System.Windows.Forms.Label();
			this.label6 = new System.Windows.Forms.Label();
			this.label7 = new System.Windows.Forms.Label();
			this.cmbCategoryVar = new IconComboBox();
			this.cmbResponseVar = new IconComboBox();
			this.cmbWidthVar = new IconComboBox();
			this.rbPercentageWidth = new System.Windows.Forms.RadioButton();
			this.rbSumWidth = new System.Windows.Forms.RadioButton();
			this.groupBox1 = new System.Windows.Forms.GroupBox();
			this.checkBox1 = new System.Windows.Forms.CheckBox();
			this.label8 = new System.Windows.Forms.Label();
			this.cmbSubgroupVar = new IconComboBox();
			this.groupBox2 = new System.Windows.Forms.GroupBox();
			this.rbSumSubgroup = new System.Windows.Forms.RadioButton();
			this.rbPercentageSubgroup = new System.Windows.Forms.RadioButton();
			this.statusBar1 = new System.Windows.Forms.StatusBar();
			this.groupBox1.SuspendLayout();
			this.groupBox2.SuspendLayout();
			this.SuspendLayout();
			// 
			// label1
			// 
			this.label1.Location = new System.Drawing.Point(8, 12);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(120, 20);
			this.label1.TabIndex = 0;
			this.label1.Text = "Select a ser&ver:";
			// 
			// label2
			// 
			this.label2.Location = new System.Drawing.Point(8, 45);
			this.label2.Name = "label2";
			this.label2.Size = new System.Drawing.Size(120, 18);
			this.label2.TabIndex = 2;
			this.label2.Text = "Select a &library:";
			// 
			// cmbServers
			// 
			this.cmbServers.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cmbServers.Location = new System.Drawing.Point(128, 12);
			this.cmbServers.Name = "cmbServers";
			this.cmbServers.Size = new System.Drawing.Size(240, 21);
			this.cmbServers.TabIndex = 1;
			this.cmbServers.SelectedIndexChanged += new System.EventHandler(this.cmbServers_SelectedIndexChanged);
			// 
			// cmbLibs
			// 
			this.cmbLibs.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cmbLibs.Location = new System.Drawing.Point(128, 44);
			this.cmbLibs.Name = "cmbLibs";
			this.cmbLibs.Size = new System.Drawing.Size(240, 21);
			this.cmbLibs.TabIndex = 3;
			this.cmbLibs.SelectedIndexChanged += new System.EventHandler(this.cmbLibs_SelectedIndexChanged);
			// 
			// label3
			// 
			this.label3.Location = new System.Drawing.Point(8, 79);
			this.label3.Name = "label3";
			this.label3.Size = new System.Drawing.Size(112, 18);
			this.label3.TabIndex = 4;
			this.label3.Text = "Select a &data set:";
			// 
			// cmbDatasets
			// 
			this.cmbDatasets.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cmbDatasets.Location = new System.Drawing.Point(129, 78);
			this.cmbDatasets.Name = "cmbDatasets";
			this.cmbDatasets.Size = new System.Drawing.Size(240, 21);
			this.cmbDatasets.TabIndex = 5;
			this.cmbDatasets.SelectedIndexChanged += new System.EventHandler(this.cmbDatasets_SelectedIndexChanged);
			// 
			// btnOK
			// 
			this.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK;
			this.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.btnOK.Location = new System.Drawing.Point(200, 456);
			this.btnOK.Name = "btnOK";
			this.btnOK.Size = new System.Drawing.Size(80, 24);
			this.btnOK.TabIndex = 18;
			this.btnOK.Text = "OK";
			// 
			// btnCancel
			// 
			this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.btnCancel.Location = new System.Drawing.Point(288, 456);
			this.btnCancel.Name = "btnCancel";
			this.btnCancel.Size = new System.Drawing.Size(80, 24);
			this.btnCancel.TabIndex = 19;
			this.btnCancel.Text = "Cancel";
			// 
			// label4
			// 
			this.label4.Location = new System.Drawing.Point(8, 111);
			this.label4.Name = "label4";
			this.label4.Size = new System.Drawing.Size(144, 24);
			this.label4.TabIndex = 6;
			this.label4.Text = "Task Role Assignments";
			// 
			// label5
			// 
			this.label5.Location = new System.Drawing.Point(8, 141);
			this.label5.Name = "label5";
			this.label5.Size = new System.Drawing.Size(72, 24);
			this.label5.TabIndex = 7;
			this.label5.Text = "Cate&gory:";
			// 
			// label6
			// 
			this.label6.Location = new System.Drawing.Point(8, 171);
			this.label6.Name = "label6";
			this.label6.Size = new System.Drawing.Size(72, 24);
			this.label6.TabIndex = 9;
			this.label6.Text = "&Response:";
			// 
			// label7
			// 
			this.label7.Location = new System.Drawing.Point(8, 203);
			this.label7.Name = "label7";
			this.label7.Size = new System.Drawing.Size(72, 24);
			this.label7.TabIndex = 11;
			this.label7.Text = "&Width:";
			// 
			// cmbCategoryVar
			// 
			this.cmbCategoryVar.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
			this.cmbCategoryVar.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cmbCategoryVar.Location = new System.Drawing.Point(129, 143);
			this.cmbCategoryVar.Name = "cmbCategoryVar";
			this.cmbCategoryVar.Size = new System.Drawing.Size(240, 21);
			this.cmbCategoryVar.TabIndex = 8;
			this.cmbCategoryVar.SelectedIndexChanged += new System.EventHandler(this.cmbCategoryVar_SelectedIndexChanged);
			// 
			// cmbResponseVar
			// 
			this.cmbResponseVar.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
			this.cmbResponseVar.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cmbResponseVar.Location = new System.Drawing.Point(129, 173);
			this.cmbResponseVar.Name = "cmbResponseVar";
			this.cmbResponseVar.Size = new System.Drawing.Size(240, 21);
			this.cmbResponseVar.TabIndex = 10;
			this.cmbResponseVar.SelectedIndexChanged += new System.EventHandler(this.cmbResponseVar_SelectedIndexChanged);
			// 
			// cmbWidthVar
			// 
			this.cmbWidthVar.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
			this.cmbWidthVar.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cmbWidthVar.Location = new System.Drawing.Point(129, 205);
			this.cmbWidthVar.Name = "cmbWidthVar";
			this.cmbWidthVar.Size = new System.Drawing.Size(240, 21);
			this.cmbWidthVar.TabIndex = 12;
			this.cmbWidthVar.SelectedIndexChanged += new System.EventHandler(this.cmbWidthVar_SelectedIndexChanged);
			// 
			// rbPercentageWidth
			// 
			this.rbPercentageWidth.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.rbPercentageWidth.Location = new System.Drawing.Point(24, 24);
			this.rbPercentageWidth.Name = "rbPercentageWidth";
			this.rbPercentageWidth.Size = new System.Drawing.Size(96, 16);
			this.rbPercentageWidth.TabIndex = 0;
			this.rbPercentageWidth.Text = "&Percentage";
			this.rbPercentageWidth.CheckedChanged += new System.EventHandler(this.rbPercentageWidth_CheckedChanged);
			// 
			// rbSumWidth
			// 
			this.rbSumWidth.Checked = true;
			this.rbSumWidth.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.rbSumWidth.Location = new System.Drawing.Point(24, 48);
			this.rbSumWidth.Name = "rbSumWidth";
			this.rbSumWidth.Size = new System.Drawing.Size(96, 16);
			this.rbSumWidth.TabIndex = 1;
			this.rbSumWidth.TabStop = true;
			this.rbSumWidth.Text = "&Sum";
			this.rbSumWidth.CheckedChanged += new System.EventHandler(this.rbSumWidth_CheckedChanged);
			// 
			// groupBox1
			// 
			this.groupBox1.Controls.Add(this.rbPercentageWidth);
			this.groupBox1.Controls.Add(this.rbSumWidth);
			this.groupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.groupBox1.Location = new System.Drawing.Point(128, 232);
			this.groupBox1.Name = "groupBox1";
			this.groupBox1.Size = new System.Drawing.Size(136, 72);
			this.groupBox1.TabIndex = 13;
			this.groupBox1.TabStop = false;
			this.groupBox1.Text = "Specify Width as";
			// 
			// checkBox1
			// 
			this.checkBox1.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.checkBox1.Location = new System.Drawing.Point(8, 311);
			this.checkBox1.Name = "checkBox1";
			this.checkBox1.Size = new System.Drawing.Size(128, 24);
			this.checkBox1.TabIndex = 14;
			this.checkBox1.Text = "Speci&fy Subgroup";
			this.checkBox1.CheckedChanged += new System.EventHandler(this.checkBox1_CheckedChanged);
			// 
			// label8
			// 
			this.label8.Enabled = false;
			this.label8.Location = new System.Drawing.Point(8, 342);
			this.label8.Name = "label8";
			this.label8.Size = new System.Drawing.Size(88, 24);
			this.label8.TabIndex = 15;
			this.label8.Text = "Sub&group:";
			// 
			// cmbSubgroupVar
			// 
			this.cmbSubgroupVar.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
			this.cmbSubgroupVar.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cmbSubgroupVar.Enabled = false;
			this.cmbSubgroupVar.Location = new System.Drawing.Point(129, 344);
			this.cmbSubgroupVar.Name = "cmbSubgroupVar";
			this.cmbSubgroupVar.Size = new System.Drawing.Size(240, 21);
			this.cmbSubgroupVar.TabIndex = 16;
			this.cmbSubgroupVar.SelectedIndexChanged += new System.EventHandler(this.cmbSubgroupVar_SelectedIndexChanged);
			// 
			// groupBox2
			// 
			this.groupBox2.Controls.Add(this.rbSumSubgroup);
			this.groupBox2.Controls.Add(this.rbPercentageSubgroup);
			this.groupBox2.Enabled = false;
			this.groupBox2.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.groupBox2.Location = new System.Drawing.Point(128, 373);
			this.groupBox2.Name = "groupBox2";
			this.groupBox2.Size = new System.Drawing.Size(136, 72);
			this.groupBox2.TabIndex = 17;
			this.groupBox2.TabStop = false;
			this.groupBox2.Text = "Specify Subgroup as";
			// 
			// rbSumSubgroup
			// 
			this.rbSumSubgroup.Checked = true;
			this.rbSumSubgroup.Enabled = false;
			this.rbSumSubgroup.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.rbSumSubgroup.Location = new System.Drawing.Point(24, 43);
			this.rbSumSubgroup.Name = "rbSumSubgroup";
			this.rbSumSubgroup.Size = new System.Drawing.Size(96, 16);
			this.rbSumSubgroup.TabIndex = 1;
			this.rbSumSubgroup.TabStop = true;
			this.rbSumSubgroup.Text = "Su&m";
			this.rbSumSubgroup.CheckedChanged += new System.EventHandler(this.rbSumSubgroup_CheckedChanged);
			// 
			// rbPercentageSubgroup
			// 
			this.rbPercentageSubgroup.Enabled = false;
			this.rbPercentageSubgroup.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.rbPercentageSubgroup.Location = new System.Drawing.Point(24, 21);
			this.rbPercentageSubgroup.Name = "rbPercentageSubgroup";
			this.rbPercentageSubgroup.Size = new System.Drawing.Size(88, 16);
			this.rbPercentageSubgroup.TabIndex = 0;
			this.rbPercentageSubgroup.Text = "Percen&tage";
			this.rbPercentageSubgroup.CheckedChanged += new System.EventHandler(this.rbPercentageSubgroup_CheckedChanged);
			// 
			// statusBar1
			// 
			this.statusBar1.Location = new System.Drawing.Point(0, 494);
			this.statusBar1.Name = "statusBar1";
			this.statusBar1.Size = new System.Drawing.Size(376, 16);
			this.statusBar1.TabIndex = 20;
			// 
			// AreaBarForm
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.ClientSize = new System.Drawing.Size(376, 510);
			this.Controls.Add(this.statusBar1);
			this.Controls.Add(this.groupBox2);
			this.Controls.Add(this.cmbSubgroupVar);
			this.Controls.Add(this.label8);
			this.Controls.Add(this.checkBox1);
			this.Controls.Add(this.groupBox1);
			this.Controls.Add(this.cmbWidthVar);
			this.Controls.Add(this.cmbResponseVar);
			this.Controls.Add(this.cmbCategoryVar);
			this.Controls.Add(this.label7);
			this.Controls.Add(this.label6);
			this.Controls.Add(this.label5);
			this.Controls.Add(this.label4);
			this.Controls.Add(this.btnCancel);
			this.Controls.Add(this.btnOK);
			this.Controls.Add(this.cmbDatasets);
			this.Controls.Add(this.label3);
			this.Controls.Add(this.cmbLibs);
			this.Controls.Add(this.cmbServers);
			this.Controls.Add(this.label2);
			this.Controls.Add(this.label1);
			this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			this.MaximizeBox = false;
			this.MaximumSize = new System.Drawing.Size(384, 544);
			this.MinimizeBox = false;
			this.MinimumSize = new System.Drawing.Size(384, 544);
			this.Name = "AreaBarForm";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "Area Bar Chart";
			this.Load += new System.EventHandler(this.AreaBarForm_Load);
			this.groupBox1.ResumeLayout(false);
			this.groupBox2.ResumeLayout(false);
			this.ResumeLayout(false);

		}
		#endregion

		#region Property definitions

		/// <summary>
		/// Set-only; Load throws if this is still null.
		/// </summary>
		public SAS.Shared.AddIns.ISASTaskConsumer Consumer
		{
			set { consumer = value; }
		}

		/// <summary>
		/// When non-empty and present in the server list, Load selects this server instead of the
		/// host's assigned one.
		/// </summary>
		public string CurrentServer
		{
			get { return currServer; }
			set { currServer = value; }
		}

		public string Library
		{
			get { return library; }
			set { library = value; }
		}

		public string DataSetName
		{
			get { return dataset; }
			set { dataset = value; }
		}

		public string CategoryVar
		{
			get { return categoryVar;}
			set { categoryVar = value;}
		}

		public string ResponseVar
		{
			get { return responseVar;}
			set { responseVar = value;}
		}

		public string WidthVar
		{
			get { return widthVar;	}
			set { widthVar = value;}
		}

		/// <summary>
		/// Holds "SUM" or "PERCENT" as set by the width radio buttons; RSTAT does the same for the
		/// subgroup buttons.
		/// </summary>
		public string WSTAT
		{
			get { return wstat; }
			set { wstat = value; }
		}

		public string SubgroupVar
		{
			get { return subgroupVar;}
			set { subgroupVar = value;}
		}

		public bool ShowSubgroup
		{
			get { return bShowSubgroup;}
			set { bShowSubgroup = value;}
		}

		public string RSTAT
		{
			get { return rstat;}
			set { rstat = value;}
		}

		#endregion

		#region Event handlers

		/// <summary>
		/// Builds the icon list, fills the server list and selects a server, which starts the
		/// cascade through library, data set and variables.
		/// </summary>
		private void AreaBarForm_Load(object sender, System.EventArgs e)
		{
			//Image resources
			imgList.Images.Add(Global.GetImageFromResources("AreaBar.Type_Char.ico", new Size(16, 16)));
			imgList.Images.Add(Global.GetImageFromResources("AreaBar.Type_Num.ico", new Size(16, 16)));
			
			cmbCategoryVar.ImageList = imgList;
			cmbResponseVar.ImageList = imgList;
			cmbWidthVar.ImageList = imgList;
			cmbSubgroupVar.ImageList = imgList;

			if (consumer == null) {
				throw new Exception("Must set ISASTaskConsumer as Consumer property!");
			}

			string [] slist;
			consumer.Servers(out slist);

			// Throws when the host reports no servers.
			if (slist.Length == 0) {
				throw new Exception("No servers are available!");
			}

			cmbServers.Items.AddRange(slist);

			string cserver = consumer.AssignedServer;

			if (cserver.Length > 0)
			{
				// A caller-set currServer wins over the assigned server. Setting SelectedItem
				// raises cmbServers_SelectedIndexChanged while bUpdate is still false, so preset
				// choices are reloaded, not cleared.
				cmbServers.SelectedItem = currServer == string.Empty ? cserver : currServer;

				if (!bUpdate)
				{
					bUpdate = true; //Whether there is active data or not, bUpdate is always set to true

					// The host's active data chooses library and member only when no data set was
					// preset. These selections run with bUpdate already true and so reset the
					// roles.
					if (dataset == string.Empty)
					{
						ISASTaskData taskdata = consumer.ActiveData;
						if (taskdata != null)
						{
							cmbLibs.SelectedItem = taskdata.Library;
							cmbDatasets.SelectedItem = taskdata.Member;
						}
					}
				}
			}

			// With no assigned server, or one that is not listed, the first server is used.
			if (cmbServers.SelectedItem == null)
			{
				// Raises the server handler. bUpdate is still false here only when the host
				// reported no assigned server, so preset choices survive this selection too.
				cmbServers.SelectedIndex = 0;
				bUpdate = true;
			}
			currServer = cmbServers.SelectedItem.ToString();

			// Maps the stored statistics and subgroup flag onto the controls. Any change raises
			// their handlers, which store the same values back.
			rbSumWidth.Checked = (wstat == "SUM");
			rbPercentageWidth.Checked = (wstat == "PERCENT");

			checkBox1.Checked = bShowSubgroup;
			rbSumSubgroup.Checked = (rstat == "SUM");
			rbPercentageSubgroup.Checked = (rstat == "PERCENT");
		}

		private void cmbServers_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			try
			{
				// After startup, a new server invalidates the library, data set and role choices.
				if (bUpdate) 
				{
					library = string.Empty;
					cmbDatasets.Items.Clear();
					dataset = string.Empty;

					InitializeUI();
				}

				PopulateLibraryList();

				// currServer changes only once the libraries load, so the catch can go back to it.
				currServer = cmbServers.SelectedItem.ToString();

				SASCodeValidity();
			}
			catch
			{
				// The message names the server that failed. Selecting currServer again raises this
				// handler for the previous server.
				MessageBox.Show(string.Format("There was an error trying to connect to \"{0}\".", cmbServers.SelectedItem), "Connection error");
				cmbServers.SelectedItem = currServer;
			}
		}

		private void cmbLibs_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			// A user change of library clears the data set and roles; during the startup cascade
			// they are kept.
			if (bUpdate)
			{
				cmbDatasets.Items.Clear();

				dataset = string.Empty;

				InitializeUI();
			}

			library = cmbLibs.SelectedItem.ToString();

			// PopulateDatasetList reselects the stored data set if this library has it.
			PopulateDatasetList(library);

			SASCodeValidity();
		}

		private void cmbDatasets_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			if (bUpdate) InitializeUI();

			dataset = cmbDatasets.Text;

			PopulateVariableList();

			SASCodeValidity();
			this.Text = "Area Bar Chart for " + dataset;

			// Category lists every column and Response only numeric ones. So this first asks for
			// at least three columns, then for at least two numeric ones.
			if (cmbCategoryVar.Items.Count <= 2)
			{
				MessageBox.Show(this, "The data set does not contain enough columns to create an Area Bar chart.\nPlease select a different data set.","Invalid data",MessageBoxButtons.OK, MessageBoxIcon.Information);					
				cmbDatasets.Focus();
			}
			else if (cmbResponseVar.Items.Count < 2)
			{
				MessageBox.Show(this, "The data set contains less than two numeric columns.\nPlease select a different data set.","Invalid data",MessageBoxButtons.OK, MessageBoxIcon.Information);
				cmbDatasets.Focus();
			}
		}

		private void cmbCategoryVar_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			categoryVar = cmbCategoryVar.Text;

			SASCodeValidity();
		}

		private void cmbResponseVar_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			responseVar = cmbResponseVar.Text;

			SASCodeValidity();
		}

		private void cmbWidthVar_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			widthVar = cmbWidthVar.Text;
			// A chosen width re-enables its statistic group, which PopulateVariableList and
			// InitializeUI disable.
			groupBox1.Enabled = true;
			rbPercentageWidth.Enabled = true;
			rbSumWidth.Enabled = true;

			SASCodeValidity();
		}

		private void cmbSubgroupVar_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			subgroupVar = cmbSubgroupVar.Text;

			SASCodeValidity();
		}

		private void rbSumWidth_CheckedChanged(object sender, System.EventArgs e)
		{
			// When the choice switches, both handlers of a radio pair fire, and each writes the
			// same value.
			wstat = rbSumWidth.Checked ? "SUM" : "PERCENT";
		}

		private void rbPercentageWidth_CheckedChanged(object sender, System.EventArgs e)
		{
			wstat = rbPercentageWidth.Checked ? "PERCENT" : "SUM";
		}

		private void rbSumSubgroup_CheckedChanged(object sender, System.EventArgs e)
		{
			rstat = rbSumSubgroup.Checked ? "SUM" : "PERCENT";
		}

		private void rbPercentageSubgroup_CheckedChanged(object sender, System.EventArgs e)
		{
			rstat = rbPercentageSubgroup.Checked ? "PERCENT" : "SUM";
		}

		private void checkBox1_CheckedChanged(object sender, System.EventArgs e)
		{
			bShowSubgroup = checkBox1.Checked;

			// The subgroup controls follow the box, and SASCodeValidity then counts Subgroup as a
			// required role only while it is checked.
			if (bShowSubgroup)
			{
				label8.Enabled = true;
				cmbSubgroupVar.Enabled = true;
				groupBox2.Enabled = true;
				rbPercentageSubgroup.Enabled = true;
				rbSumSubgroup.Enabled = true;
			}
			else 
			{
				label8.Enabled = false;
				cmbSubgroupVar.Enabled = false;
				rbPercentageSubgroup.Enabled = false;
				rbSumSubgroup.Enabled = false;
				groupBox2.Enabled = false;
			}
	
			SASCodeValidity();
		}

		#endregion

		#region Private methods

		//Extracts a list of available libraries.
		private void PopulateLibraryList() 
		{
			// Shows a wait cursor while the host lists libraries; the earlier cursor is restored
			// before the empty-list throw and at the end.
			Cursor cursor = Cursor.Current;
			Cursor.Current = Cursors.WaitCursor;

			cmbLibs.Items.Clear();

			string [] liblist;
			consumer.Libraries(cmbServers.SelectedItem.ToString(), out liblist);

			if (liblist.Length == 0) 
			{
				Cursor.Current = cursor;
				throw new Exception("No libraries are available!");
			}

			cmbLibs.Items.AddRange(liblist);
			// Setting Sorted after AddRange sorts the loaded names alphabetically.
			cmbLibs.Sorted = true;

			// Keeps the previous library when the new server has it. Selecting it raises
			// cmbLibs_SelectedIndexChanged, which loads its data sets.
			if (cmbLibs.Items.Contains(library)) 
				cmbLibs.SelectedItem = library;
			else 
			{
				cmbLibs.Text = string.Empty;

				cmbDatasets.Items.Clear();

				dataset = string.Empty;
			}

			// Refills the role lists from the stored library and data set; if that query fails,
			// they stay empty.
			PopulateVariableList();

			Cursor.Current = cursor;
		}

		//Extracts a list of the available datasets from SASHELP.VSTABVW table
		private void PopulateDatasetList(string libname) 
		{
			Cursor cursor = Cursor.Current;
			Cursor.Current = Cursors.WaitCursor;

			cmbDatasets.Items.Clear();

			string cserver = string.Empty;
			Workspace workspace = null;
			try 
			{
				cserver = cmbServers.SelectedItem.ToString();
				// The as-cast yields null for any other type, which skips the query and leaves the
				// list empty.
				workspace = consumer.Workspace(cserver) as Workspace;
			} 
			catch (Exception e) 
			{
				throw new Exception("ISASTaskConsumer.Workspace is not usable!", e);
			}

			if (cserver.Length > 0 && workspace != null) 
			{
				OleDbConnection connection = new OleDbConnection ("Provider=sas.iomprovider.1; SAS Workspace ID=" + workspace.UniqueIdentifier);
				try 
				{
					connection.Open ();

					// Doubles single quotes so the name stays one SQL literal; A'B becomes A''B.
					string escapedLibname = libname == null ? null : libname.Replace("'", "''");
					string s_stmt = "select * from sashelp.vstabvw where libname='" + escapedLibname + "'";
					OleDbCommand comm = new OleDbCommand(s_stmt, connection);
					OleDbDataReader reader = comm.ExecuteReader(CommandBehavior.SequentialAccess);

					try 
					{
						string memname;

						while (reader.Read()) 
						{
							memname = reader["memname"].ToString();
							cmbDatasets.Items.Add(memname);
						}
					} 
					finally 
					{
						reader.Close();
					}
				} 
				catch 
				{
				} 
				finally 
				{
					// Errors while opening or reading are caught without a message, so the list
					// keeps any names read so far, possibly none. The connection is closed in
					// every case.
					connection.Close ();
				}
			}

			// Reselecting the stored data set raises cmbDatasets_SelectedIndexChanged, which loads
			// its variables.
			if (cmbDatasets.Items.Contains(dataset)) 
				cmbDatasets.SelectedItem = dataset;

			Cursor.Current = cursor;
		}

		//Extracts the variables from the selected dataset
		private void PopulateVariableList()
		{
			cmbCategoryVar.Items.Clear();
			cmbResponseVar.Items.Clear();
			cmbWidthVar.Items.Clear();
			cmbSubgroupVar.Items.Clear();
			// The width statistics stay disabled until a width variable is picked.
			groupBox1.Enabled = false;

			string cserver = string.Empty;
			Workspace workspace = null;

			try 
			{
				cserver = cmbServers.SelectedItem.ToString();
				workspace = consumer.Workspace(cserver) as Workspace;
			} 
			catch (Exception e) 
			{
				throw new Exception("ISASTaskConsumer.Workspace is not usable!", e);
			}

			if (cserver.Length > 0 && workspace != null) 
			{
				OleDbConnection connection = new OleDbConnection ("Provider=sas.iomprovider.1; SAS Workspace ID=" + workspace.UniqueIdentifier);
				try 
				{
					connection.Open ();

					// Two-level name, library then member, built from the stored fields.
					string dataSetName = library + "." + dataset;
					string s_stmt = "select * from " + dataSetName;
					OleDbCommand comm = new OleDbCommand (s_stmt, connection);

					OleDbDataReader reader = comm.ExecuteReader(CommandBehavior.SequentialAccess);

					try 
					{
						// Columns are only read when the data set has at least one row, so an
						// empty data set gives empty role lists.
						if (reader.HasRows)
						{
							for (int i = 0; i < reader.FieldCount; i++) 
							{
								string colName = reader.GetName(i);
								string colType = reader.GetDataTypeName(i);

								//Numeric
								if (!colType.EndsWith("CHAR")) //Not String type
								{
									// Types not ending in CHAR count as numeric: they get icon 1
									// and are offered for every role.
									IconComboBoxItem item = new IconComboBoxItem(colName, 1);
									cmbCategoryVar.Items.Add(item);
									cmbSubgroupVar.Items.Add(item);
									cmbResponseVar.Items.Add(item);
									cmbWidthVar.Items.Add(item);
								}
									//Alphanumeric
								else
								{
									// Character columns get icon 0 and can only be Category or
									// Subgroup.
									IconComboBoxItem item = new IconComboBoxItem(colName, 0);
									cmbCategoryVar.Items.Add(item);
									cmbSubgroupVar.Items.Add(item);
								}
							}
						}	
					} 
					finally 
					{
						reader.Close();
					}					
				} 
				catch
				{
				} 
				finally 
				{
					connection.Close();
				}
			}

			// Restores earlier role values that still exist. Setting Text selects the matching
			// item.
			int index = cmbCategoryVar.FindStringExact(categoryVar);
			if (index != -1) 
				cmbCategoryVar.Text = categoryVar;

			index = cmbResponseVar.FindStringExact(responseVar);
			if (index != -1) 
				cmbResponseVar.Text = responseVar;

			index = cmbWidthVar.FindStringExact(widthVar);
			if (index != -1) 
				cmbWidthVar.Text = widthVar;

			index = cmbSubgroupVar.FindStringExact(subgroupVar);
			if (index != -1) 
				cmbSubgroupVar.Text = subgroupVar;
		}

		/// <summary>
		/// Checks the role assignments in two stages: first duplicate names among the assigned
		/// roles, then the first missing selection in a fixed order.
		/// </summary>
		private void SASCodeValidity()
		{
			ArrayList slist = new ArrayList(4);
			slist.Add(categoryVar);
			slist.Add(responseVar);
			slist.Add(widthVar);

			// Subgroup joins the comparison only while the box is checked, keeping list positions
			// equal to Role values.
			if(checkBox1.Checked)
			{
				slist.Add(subgroupVar);
			}

			int count = slist.Count;

			int rindex = 0;
			int cindex = 0;

			bool bDuplicate = false;

			// Each entry is compared with every later entry. For example, with Category X,
			// Response Y and Width X, the check passes index 1, matches at index 2, and reports
			// Category and Width.
			while(rindex < count && !bDuplicate) 
			{
				string rval = slist[rindex].ToString();

				// All need to be assigned
				if (rval == string.Empty) 
					break;

				// No duplicates
				while (++cindex < count) 
				{
					string cval = slist[cindex].ToString();
					if (rval == cval) 
					{
						// List positions match the Role order, so the cast names both roles.
						string srole = EnumToString((Role) rindex);
						string crole = EnumToString((Role) cindex);
						string emsg = string.Format("The {0} and {1} cannot contain the same variable.\nThe task will not continue", srole, crole);
						MessageBox.Show(this, emsg, @"Duplication Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
						bDuplicate = true;
						break;
					}
				}

				rindex++;	
				// cindex restarts at rindex, and the pre-increment above makes the next inner loop
				// begin at rindex + 1.
				cindex = rindex;
			}

			string sHelp = string.Empty;

			if (bDuplicate)
				sHelp = "There are duplicate roles assigned.";
			else if (cmbLibs.Text == string.Empty)
				sHelp = "The Library is not assigned.";
			else if (cmbDatasets.Items.Count == 0)
				sHelp = string.Format("The library {0} contains no data sets.", library);
			else if (cmbDatasets.Text == string.Empty)
				sHelp = "The Data Set is not assigned.";
			else if (cmbCategoryVar.Text == string.Empty)
				sHelp = "The Category role is not assigned.";
			else if (cmbResponseVar.Text == string.Empty)
				sHelp = "The Response role is not assigned.";
			else if (cmbWidthVar.Text == string.Empty)
				sHelp = "The Width role is not assigned.";
			else if (checkBox1.Checked && cmbSubgroupVar.Text == string.Empty)
				sHelp = "The Subgroup role is not assigned.";
			else
			{
				// OK is enabled and the subgroup box unlocked only when every check passes;
				// InitializeUI disables the box again.
				btnOK.Enabled = true;
				btnOK.Focus();
				checkBox1.Enabled = true;

				statusBar1.Text = string.Empty;
			}

			if (sHelp != string.Empty)
			{
				// Any message means a missing or duplicate choice, so OK stays disabled until the
				// next check passes.
				btnOK.Enabled = false;
				statusBar1.Text = sHelp;
			}
	
		}

		/// <summary>
		/// Clears every role list and value. It also unchecks the subgroup box, which raises
		/// CheckedChanged and disables the subgroup controls.
		/// </summary>
		private void InitializeUI()
		{
			cmbCategoryVar.Items.Clear();
			categoryVar = string.Empty;
			cmbResponseVar.Items.Clear();
			responseVar = string.Empty;
			cmbWidthVar.Items.Clear();
			widthVar = string.Empty;
			cmbSubgroupVar.Items.Clear();
			subgroupVar = string.Empty;
	
			// The handler that runs on unchecking also calls SASCodeValidity with the roles just
			// emptied.
			checkBox1.Checked = false;
			checkBox1.Enabled = false;
			rbPercentageWidth.Enabled = false;
			rbSumWidth.Enabled = false;

			// Raises the radio handlers, which reset wstat and rstat to SUM.
			rbSumWidth.Checked = true;
			rbSumSubgroup.Checked = true;
		}

		/// <summary>
		/// Processes Windows messages.
		/// </summary>
		/// <param name="msg">The Windows <see cref="T:System.Windows.Forms.Message"/> to process.</param>
		/// <param name="keyData">One of the <see cref="T:System.Windows.Forms.Keys"/> values that represents the key to process.</param>
		/// <returns>
		/// true if the character was processed by the control; otherwise, false.
		/// </returns>
		protected override bool ProcessCmdKey(ref System.Windows.Forms.Message msg, System.Windows.Forms.Keys keyData) 
		{
			// Acts only on the two message codes tested here. Escape closes the form, and Enter
			// closes it from Cancel or otherwise moves focus to OK.
			if (msg.Msg == 0x100 || msg.Msg == 0x104)
			{
				switch (keyData) 
				{
					case Keys.Escape:
						this.Close();
						break;
					case Keys.Enter:
						if (btnCancel.Focused == true)
							this.Close();
						else
							btnOK.Select();
						break;
				}
			}
			// Always passes the key on to the base handler, including after the actions above.
			return base.ProcessCmdKey(ref msg, keyData);
		}

		/// <summary>
		/// Turns a role into the name used in duplicate messages; any other value gives null.
		/// </summary>
		private string EnumToString(Role role)
		{
			string str = string.Empty;

			switch(role)
			{
				case Role.CATEGORY:{str = "Category";break;}
				case Role.RESPONSE:{str = "Response";break;}
				case Role.WIDTH:{str = "Width";break;}
				case Role.SUBGROUP:{str = "Subgroup";break;}
				default:{str = null;break;}
			}

			return str;
		}

		#endregion
	}
}
