/*
 * Shows a read-only help window whose rich text is loaded from an RTF resource embedded in this
 * assembly. The constructor builds the controls first, then fills the text box from the resource
 * stream. Pressing Escape closes the window.
 */
#region Using declarations
using System.Drawing;
using System.Windows.Forms;
using System.ComponentModel;
#endregion

namespace SAS.CustomTasks.MergeData
{
  /// <summary>
  /// Displays help information in a RichText control editing.
  /// </summary>
  public class MergeDataHelpForm2 : System.Windows.Forms.Form
  {
    #region Windows Component Designer generated class members
    // The controls listed in this section can be manipulated
    // using the Windows Forms Designer.  Don't manipulate
    // these controls code directly...
    private System.Windows.Forms.RichTextBox HelpRichTextBox;

    /// <summary> 
    /// Required designer variable.
    /// </summary>
    private System.ComponentModel.Container components = null;
    #endregion

    /// <summary>
    /// Initialize the help form, loading the RTF help file resource.
    /// </summary>
    public MergeDataHelpForm2()
    {
      // Must run before LoadFile, because it is what creates HelpRichTextBox.
      InitializeComponent();
      System.Reflection.Assembly myAssembly;
      myAssembly = System.Reflection.Assembly.GetExecutingAssembly();
      System.IO.Stream myStream;

      // The name must match the embedded resource's manifest name exactly, namespace prefix
      // included.
      myStream = myAssembly.GetManifestResourceStream("SAS.CustomTasks.MergeData.MergeDataHelp.rtf");
      HelpRichTextBox.LoadFile(myStream, RichTextBoxStreamType.RichText);
      // The form keeps no reference to the stream, so it is closed as soon as the text is loaded.
      myStream.Close();
    }

    /// <summary>
    /// Clean up any resources being used.
    /// </summary>
    protected override void Dispose(bool disposing)
    {
      if (disposing)
      {
        if (components != null) 
        {
          components.Dispose();
        }
      }
      // Runs whether or not disposing is true, so the base form always does its own cleanup.
      base.Dispose(disposing);
    }

    #region Windows Component Designer generated code
    private void InitializeComponent()
    {
      System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(MergeDataHelpForm2));
      HelpRichTextBox = new System.Windows.Forms.RichTextBox();
      SuspendLayout();
      // 
      // HelpRichTextBox
      // 
      HelpRichTextBox.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
      HelpRichTextBox.CausesValidation = false;
      HelpRichTextBox.Location = new System.Drawing.Point(0, 0);
      HelpRichTextBox.Name = "HelpRichTextBox";
      HelpRichTextBox.ReadOnly = true;
      HelpRichTextBox.Size = new System.Drawing.Size(691, 544);
      HelpRichTextBox.TabIndex = 0;
      HelpRichTextBox.Text = "";
      HelpRichTextBox.KeyUp += new KeyEventHandler(MergeDataHelpForm2_KeyUp);
      // 
      // MergeDataHelpForm2
      // 
      AutoScaleBaseSize = new System.Drawing.Size(5, 13);
      ClientSize = new System.Drawing.Size(692, 562);
      Controls.Add(HelpRichTextBox);
      Icon = (System.Drawing.Icon)resources.GetObject("$this.Icon");
      MaximizeBox = false;
      MinimizeBox = false;
      MinimumSize = new System.Drawing.Size(300, 300);
      Name = "MergeDataHelpForm2";
      ShowInTaskbar = false;
      Text = "MergeData Help";
      KeyUp += new KeyEventHandler(MergeDataHelpForm2_KeyUp);
      ResumeLayout(false);
    }
    #endregion

    /// <summary>
    /// Both the text box and the form have this handler on KeyUp, so Escape closes the window
    /// wherever the focus is.
    /// </summary>
    private void MergeDataHelpForm2_KeyUp(object sender, KeyEventArgs e)
    {
      if (e.KeyCode == Keys.Escape)
      {
        Close();
      }
    }
  }
}
