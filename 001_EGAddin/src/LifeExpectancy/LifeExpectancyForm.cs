using System;
using System.Drawing;
using System.Windows.Forms;

namespace EGAddin.LifeExpectancy
{
	/// <summary>
	/// Dialog for the life expectancy task: the age, the gender and whether to print a report. The
	/// caller sets the properties before showing it and reads them back after OK.
	/// </summary>
	public class LifeExpectancyForm : System.Windows.Forms.Form
	{
		private NumericUpDown nudAge;
		private RadioButton rbMale;
		private RadioButton rbFemale;
		private CheckBox chkReport;
		private Button btnOK;
		private Button btnCancel;

		public LifeExpectancyForm()
		{
			InitializeComponent();
		}

		public int Age
		{
			get { return (int)nudAge.Value; }
			set { nudAge.Value = Math.Max(nudAge.Minimum, Math.Min(nudAge.Maximum, value)); }
		}

		public LifeExpectancy.LEGender Gender
		{
			get { return rbFemale.Checked ? LifeExpectancy.LEGender.Female : LifeExpectancy.LEGender.Male; }
			set
			{
				rbFemale.Checked = value == LifeExpectancy.LEGender.Female;
				rbMale.Checked = !rbFemale.Checked;
			}
		}

		public bool ShowReport
		{
			get { return chkReport.Checked; }
			set { chkReport.Checked = value; }
		}

		private void InitializeComponent()
		{
			SuspendLayout();
			Controls.Add(new Label { Text = "&Age:", Location = new Point(12, 14), Size = new Size(60, 20) });
			nudAge = new NumericUpDown { Name = "nudAge", Maximum = 150, Location = new Point(76, 12), Size = new Size(60, 20) };
			rbMale = new RadioButton { Name = "rbMale", Text = "&Male", Location = new Point(12, 42), Size = new Size(80, 20), Checked = true };
			rbFemale = new RadioButton { Name = "rbFemale", Text = "&Female", Location = new Point(96, 42), Size = new Size(80, 20) };
			chkReport = new CheckBox { Name = "chkReport", Text = "&Print the table", Location = new Point(12, 70), Size = new Size(180, 20) };
			btnOK = new Button { Name = "btnOK", Text = "OK", DialogResult = DialogResult.OK, Location = new Point(44, 100) };
			btnCancel = new Button { Name = "btnCancel", Text = "Cancel", DialogResult = DialogResult.Cancel, Location = new Point(126, 100) };
			Controls.AddRange(new Control[] { nudAge, rbMale, rbFemale, chkReport, btnOK, btnCancel });
			AcceptButton = btnOK;
			CancelButton = btnCancel;
			ClientSize = new Size(212, 134);
			FormBorderStyle = FormBorderStyle.FixedDialog;
			MaximizeBox = false;
			MinimizeBox = false;
			StartPosition = FormStartPosition.CenterParent;
			Name = "LifeExpectancyForm";
			Text = "Life Expectancy";
			ResumeLayout(false);
		}
	}
}
