using System;
using System.Drawing;
using System.Windows.Forms;
using SAS.Shared.AddIns;

namespace SAS.CustomTasks.PairedBar
{
	/// <summary>
	/// Dialog for the Paired-Bar Chart task: the category column, the two numeric bar columns, their
	/// colours, the reference lines and the titles. It reads the task's properties when it opens
	/// and writes them back on OK.
	/// </summary>
	public class PairedBarForm : System.Windows.Forms.Form
	{
		/// <summary>The host, whose active table supplies the columns.</summary>
		public ISASTaskConsumer consumer;
		/// <summary>The task whose settings the dialog edits.</summary>
		public PairedBar taskModel;

		private ComboBox cmbChartVar;
		private ComboBox cmbGroup1Var;
		private ComboBox cmbGroup2Var;
		private Button btnColor1;
		private Button btnColor2;
		private Label lblColor1;
		private Label lblColor2;
		private NumericUpDown nudRefMax;
		private NumericUpDown nudIntervals;
		private TextBox txtTitle;
		private TextBox txtFootnote;
		private CheckBox chk3D;
		private Button btnOK;
		private Button btnCancel;
		private ColorDialog colorDialog;
		private Color clrGroup1;
		private Color clrGroup2;

		public PairedBarForm()
		{
			InitializeComponent();
		}

		private void InitializeComponent()
		{
			SuspendLayout();
			colorDialog = new ColorDialog { FullOpen = true };
			cmbChartVar = AddCombo("cmbChartVar", "&Category (vertical axis):", 12);
			cmbGroup1Var = AddCombo("cmbGroup1Var", "&Left bars:", 40);
			cmbGroup2Var = AddCombo("cmbGroup2Var", "&Right bars:", 68);
			btnColor1 = new Button { Name = "btnColor1", Text = "Left colour...", Location = new Point(12, 100), Size = new Size(100, 23) };
			lblColor1 = new Label { Name = "lblColor1", Location = new Point(120, 100), Size = new Size(90, 23), TextAlign = ContentAlignment.MiddleCenter };
			btnColor2 = new Button { Name = "btnColor2", Text = "Right colour...", Location = new Point(220, 100), Size = new Size(100, 23) };
			lblColor2 = new Label { Name = "lblColor2", Location = new Point(328, 100), Size = new Size(90, 23), TextAlign = ContentAlignment.MiddleCenter };
			btnColor1.Click += new EventHandler(btnColor_Click);
			btnColor2.Click += new EventHandler(btnColor_Click);
			Controls.Add(new Label { Text = "Largest reference line:", Location = new Point(12, 136), Size = new Size(150, 20) });
			nudRefMax = new NumericUpDown { Name = "nudRefMax", Maximum = 1000000000000m, Location = new Point(166, 134), Size = new Size(100, 20) };
			Controls.Add(new Label { Text = "Intervals:", Location = new Point(276, 136), Size = new Size(64, 20) });
			// SasCode divides the largest line by the intervals, so zero is not offered.
			nudIntervals = new NumericUpDown { Name = "nudIntervals", Minimum = 1, Maximum = 1000, Location = new Point(344, 134), Size = new Size(74, 20) };
			Controls.Add(new Label { Text = "&Title:", Location = new Point(12, 168), Size = new Size(70, 20) });
			txtTitle = new TextBox { Name = "txtTitle", Location = new Point(86, 166), Size = new Size(332, 20) };
			Controls.Add(new Label { Text = "&Footnote:", Location = new Point(12, 196), Size = new Size(70, 20) });
			txtFootnote = new TextBox { Name = "txtFootnote", Location = new Point(86, 194), Size = new Size(332, 20) };
			chk3D = new CheckBox { Name = "chk3D", Text = "&3D bars", Location = new Point(12, 224), Size = new Size(120, 20) };
			btnOK = new Button { Name = "btnOK", Text = "OK", DialogResult = DialogResult.OK, Location = new Point(262, 256) };
			btnOK.Click += new EventHandler(btnOK_Click);
			btnCancel = new Button { Name = "btnCancel", Text = "Cancel", DialogResult = DialogResult.Cancel, Location = new Point(344, 256) };
			Controls.AddRange(new Control[] { btnColor1, lblColor1, btnColor2, lblColor2, nudRefMax, nudIntervals, txtTitle, txtFootnote, chk3D, btnOK, btnCancel });
			AcceptButton = btnOK;
			CancelButton = btnCancel;
			ClientSize = new Size(430, 290);
			FormBorderStyle = FormBorderStyle.FixedDialog;
			MaximizeBox = false;
			MinimizeBox = false;
			StartPosition = FormStartPosition.CenterParent;
			Name = "PairedBarForm";
			Load += new EventHandler(PairedBarForm_Load);
			ResumeLayout(false);
		}

		private ComboBox AddCombo(string name, string label, int top)
		{
			Controls.Add(new Label { Text = label, Location = new Point(12, top + 2), Size = new Size(150, 20) });
			ComboBox combo = new ComboBox { Name = name, DropDownStyle = ComboBoxStyle.DropDownList, Location = new Point(166, top), Size = new Size(252, 21) };
			combo.SelectedIndexChanged += delegate { UpdateOK(); };
			Controls.Add(combo);
			return combo;
		}

		private void PairedBarForm_Load(object sender, EventArgs e)
		{
			ISASTaskDataAccessor accessor = consumer.ActiveData.Accessor;
			accessor.Open();
			for (int i = 0; i < accessor.ColumnCount; i++)
			{
				ISASTaskDataColumn column = accessor.ColumnInfoByIndex(i);
				cmbChartVar.Items.Add(column.Name);
				if (column.Group == VariableGroup.Numeric)
				{
					cmbGroup1Var.Items.Add(column.Name);
					cmbGroup2Var.Items.Add(column.Name);
				}
			}
			accessor.Close();
			cmbChartVar.SelectedItem = taskModel.sChartVar;
			cmbGroup1Var.SelectedItem = taskModel.sGroup1Var;
			cmbGroup2Var.SelectedItem = taskModel.sGroup2Var;
			SetColor(1, taskModel.clrGroup1);
			SetColor(2, taskModel.clrGroup2);
			nudRefMax.Value = taskModel.i64RefMax;
			nudIntervals.Value = Math.Max(1, taskModel.iIntervals);
			txtTitle.Text = taskModel.sTitle;
			txtFootnote.Text = taskModel.sFootnote;
			chk3D.Checked = taskModel.b3D;
			UpdateOK();
		}

		private void btnColor_Click(object sender, EventArgs e)
		{
			int group = sender == btnColor1 ? 1 : 2;
			colorDialog.Color = group == 1 ? clrGroup1 : clrGroup2;
			if (colorDialog.ShowDialog(this) == DialogResult.OK)
				SetColor(group, colorDialog.Color);
		}

		/// <summary>
		/// Shows a group's colour and its SAS name: CX and the red, green and blue values in two
		/// upper-case hex digits each, so 51,153,102 is CX339966.
		/// </summary>
		private void SetColor(int group, Color color)
		{
			Label label = group == 1 ? lblColor1 : lblColor2;
			label.BackColor = color;
			label.Text = string.Format("CX{0:X2}{1:X2}{2:X2}", color.R, color.G, color.B);
			if (group == 1)
				clrGroup1 = color;
			else
				clrGroup2 = color;
		}

		/// <summary>OK needs the category and both bar columns.</summary>
		private void UpdateOK()
		{
			btnOK.Enabled = cmbChartVar.SelectedItem != null && cmbGroup1Var.SelectedItem != null && cmbGroup2Var.SelectedItem != null;
		}

		private void btnOK_Click(object sender, EventArgs e)
		{
			taskModel.sChartVar = (string)cmbChartVar.SelectedItem;
			taskModel.sGroup1Var = (string)cmbGroup1Var.SelectedItem;
			taskModel.sGroup2Var = (string)cmbGroup2Var.SelectedItem;
			taskModel.clrGroup1 = clrGroup1;
			taskModel.clrGroup2 = clrGroup2;
			taskModel.sClr1 = lblColor1.Text;
			taskModel.sClr2 = lblColor2.Text;
			taskModel.i64RefMax = (long)nudRefMax.Value;
			taskModel.iIntervals = (int)nudIntervals.Value;
			taskModel.sTitle = txtTitle.Text;
			taskModel.sFootnote = txtFootnote.Text;
			taskModel.b3D = chk3D.Checked;
		}
	}
}
