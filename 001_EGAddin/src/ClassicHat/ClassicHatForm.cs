/*
 * Shows a small fixed-size dialog that asks for a whole-number hat size. HatSize fills the text
 * box when the form loads, and each edit that parses is written back to it. OK and Cancel close
 * the form through their DialogResult values.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

namespace EGAddin.ClassicHat
{
	public class ClassicHatForm : System.Windows.Forms.Form
	{
		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.TextBox txtSize;
		private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Button btnOK;
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.Container components = null;

        /// <summary>
        /// the hat size in our dialog.
        /// The txtSize.Text will be initialized to this value in OnLoad()
        /// </summary>
        public int HatSize = 5;

        public ClassicHatForm()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
		}
		protected override void OnLoad(EventArgs e)
		{
            // Setting Text here fires txtSize_TextChanged, which parses the same value back into
            // HatSize.
            txtSize.Text = HatSize.ToString();
            base.OnLoad(e);
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if (components != null) 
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
			System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(ClassicHatForm));
			this.label1 = new System.Windows.Forms.Label();
			this.txtSize = new System.Windows.Forms.TextBox();
			this.btnCancel = new System.Windows.Forms.Button();
			this.btnOK = new System.Windows.Forms.Button();
			this.SuspendLayout();
			// 
			// label1
			// 
			this.label1.Location = new System.Drawing.Point(9, 8);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(115, 23);
			this.label1.TabIndex = 0;
			this.label1.Text = "Enter your hat size:";
			// 
			// txtSize
			// 
			this.txtSize.Location = new System.Drawing.Point(127, 6);
			this.txtSize.Name = "txtSize";
			this.txtSize.Size = new System.Drawing.Size(64, 20);
			this.txtSize.TabIndex = 1;
			this.txtSize.Text = "";
			this.txtSize.TextChanged += new System.EventHandler(this.txtSize_TextChanged);
			// 
			// btnCancel
			// 
			this.btnCancel.Anchor = ((AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Right));
			this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.btnCancel.Location = new System.Drawing.Point(153, 38);
			this.btnCancel.Name = "btnCancel";
			this.btnCancel.TabIndex = 16;
			this.btnCancel.Text = "Cancel";
			// 
			// btnOK
			// 
			this.btnOK.Anchor = ((AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Right));
			this.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK;
			this.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.btnOK.Location = new System.Drawing.Point(68, 38);
			this.btnOK.Name = "btnOK";
			this.btnOK.TabIndex = 15;
			this.btnOK.Text = "OK";
			// 
			// ClassicHatForm
			// 
			this.AcceptButton = this.btnOK;
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.CancelButton = this.btnCancel;
			this.ClientSize = new System.Drawing.Size(234, 67);
			this.Controls.Add(this.btnCancel);
			this.Controls.Add(this.btnOK);
			this.Controls.Add(this.txtSize);
			this.Controls.Add(this.label1);
			this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			this.MaximizeBox = false;
			this.MaximumSize = new System.Drawing.Size(242, 101);
			this.MinimizeBox = false;
			this.MinimumSize = new System.Drawing.Size(242, 101);
			this.Name = "ClassicHatForm";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = "Haberdasher";
			this.ResumeLayout(false);

		}
		#endregion

		private void txtSize_TextChanged(object sender, System.EventArgs e)
		{
            try
            {
                // Text that Convert cannot turn into an int, such as empty text, "7x" or a value
                // past int range, throws and is swallowed, so HatSize keeps the last good value:
                // typing 7 and then x leaves 7.
                HatSize = Convert.ToInt32(txtSize.Text);
            }
            catch
            {
                // just ignore, and keep the current hat size
            }
		}
    }
}
