/*
 * Drives the paired-bar task's dialog through the test host, then checks the SAS macro variables
 * it prints and the state it saves. Each test sets some task fields and lets HostRun fill the form
 * and press its buttons. AcceptColour accepts the colour dialog unchanged. The test then copies
 * XmlState into a fresh task to check the round trip.
 */
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using SAS.CustomTasks.PairedBar;
using Xunit;

public class PairedBarTests
{
    /// <summary>Accepts the colour dialog with the colour it opened with.</summary>
    static void AcceptColour(Form dialog)
    {
        // Gathers the top-level controls and their direct children only, so the OK button must sit
        // at most one level down.
        Control[] all = dialog.Controls.Cast<Control>().SelectMany(c => new[] { c }.Concat(c.Controls.Cast<Control>())).ToArray();
        all.OfType<Button>().First(b => b.Text == "OK").PerformClick();
    }

    [Fact]
    public void ChosenColumnsColoursAndReferenceLinesGiveTheMacroVariablesAndTheProgram()
    {
        PairedBar task = new PairedBar();
        task.clrGroup1 = Color.FromArgb(200, 16, 5);
        // The colour dialog opened by btnColor1 is the second window, so it goes to AcceptColour
        // and the colour stays (200,16,5).
        string output = HostRun.Run(task, HostRun.Consumer("Local:SASHELP.SALES"), null, form =>
        {
            form.Choose("cmbChartVar", "Region");
            form.Choose("cmbGroup1Var", "Revenue");
            form.Choose("cmbGroup2Var", "Cost");
            form.Press("btnColor1");
            form.Find<NumericUpDown>("nudRefMax").Value = 200;
            form.Find<NumericUpDown>("nudIntervals").Value = 4;
            form.Find<TextBox>("txtTitle").Text = "Sam's revenue (and cost";
            form.Find<TextBox>("txtFootnote").Text = "In \"dollars\")";
            form.Find<CheckBox>("chk3D").Checked = true;
            form.Press("btnOK");
        }, AcceptColour);

        // Inside %STR, the apostrophe and the unbalanced parentheses and quotes each get a % in
        // front of them.
        Assert.StartsWith("%let _MYDATA=SASHELP.SALES;\n%let _MYCHARTVAR=Region;\n%let _MGROUP1VAL=Revenue;\n%let _MGROUP2VAL=Cost;\n" +
            "%let _TITLE_TEXT=%STR(Sam%'s revenue %(and cost);\n%let _FOOTNOTE_TEXT=%STR(In %\"dollars%\"%));\n", output);
        // (200,16,5) in hex is C8,10,05, giving CXC81005; the maximum 200 split into 4 intervals
        // gives 50; the 3D box yields HBAR3D.
        Assert.Contains("%let _GROUP1_COLOR=CXC81005;\n%let _GROUP2_COLOR=CX00CCFF;\n%let _MAX_REF_VALUE=200;\n%let _REF_INTERVAL=50;\n" +
            "%let _BAR_TYPE=HBAR3D;\n/* Paired-bar chart", output);

        PairedBar restored = new PairedBar();
        restored.XmlState = task.XmlState;
        Assert.True(restored.b3D);
    }

    [Fact]
    public void TheFormNamesAColourByItsTwoDigitHexValues()
    {
        PairedBar task = new PairedBar();
        task.sChartVar = "Region";
        task.sGroup1Var = "Units";
        task.sGroup2Var = "Cost";
        // Green 10 must print as 0A, not A, so the expected value is CX000AFF.
        task.clrGroup2 = Color.FromArgb(0, 10, 255);
        HostRun.Run(task, HostRun.Consumer("Local:SASHELP.SALES"), null, form =>
        {
            form.Press("btnColor2");
            form.Press("btnOK");
        }, AcceptColour);

        Assert.Equal("CX000AFF", task.sClr2);
        PairedBar restored = new PairedBar();
        restored.XmlState = task.XmlState;
        // The reference maximum 100 and the 10 intervals are what come back when this run leaves
        // those fields untouched.
        Assert.Equal(new object[] { "Units", "CX000AFF", Color.FromArgb(0, 10, 255).ToArgb(), 100L, 10 },
            new object[] { restored.sGroup1Var, restored.sClr2, restored.clrGroup2.ToArgb(), restored.i64RefMax, restored.iIntervals });
    }
}
