/*
 * Drives the AreaBar task's form to check the proc gareabar statement built from the chosen table
 * and roles, and the restoring of those choices from the state file. It also checks the server,
 * library and table lists, the role checks shown in the status bar, and that changing the table
 * drops the subgroup. Roles are chosen in category, response, width order. HostRun.Opened lists
 * the dialogs a run opened.
 */
using System.IO;
using System.Windows.Forms;
using SAS.CustomTasks.AreaBar;
using Xunit;

public class AreaBarTests
{
    [Fact]
    public void TheChosenTableAndRolesGiveProcGareabarAndComeBackFromTheState()
    {
        string state = Path.GetTempFileName();
        File.Delete(state);
        bool sumPreselected = false;
        string output = HostRun.Run(new AreaBar(), HostRun.Consumer("Local:SASHELP.SALES"), state, form =>
        {
            // Before the user picks anything, both statistic groups stand on the Sum option.
            sumPreselected = form.Find<RadioButton>("rbSumWidth").Checked && form.Find<RadioButton>("rbSumSubgroup").Checked;
            form.Choose("cmbCategoryVar", "Region");
            form.Choose("cmbResponseVar", "Revenue");
            form.Choose("cmbWidthVar", "Units");
            // Percentage width gives wstat=PERCENT, while the response statistic left on Sum gives
            // rstat=SUM.
            form.Find<RadioButton>("rbPercentageWidth").Checked = true;
            // checkBox1 is checked before a subgroup is chosen; the restored run then shows the
            // subgroup combo enabled.
            form.Find<CheckBox>("checkBox1").Checked = true;
            form.Choose("cmbSubgroupVar", "Product");
            form.Press("btnOK");
        });

        Assert.True(sumPreselected);
        // Category and width join as Region*Units, and the response becomes sumvar=Revenue.
        Assert.Contains("proc gareabar data=SASHELP.SALES;\n\tvbar Region*Units / sumvar=Revenue cframe=white wstat=PERCENT rstat=SUM discrete " +
            "subgroup=Product des=\"\" name=\"&name\";\nrun;\n", output);

        string[] restored = null;
        // This run is given SASHELP.CLASS, yet the form shows SASHELP.SALES and the saved roles,
        // so the state file takes precedence over the consumer's table.
        HostRun.Run(new AreaBar(), HostRun.Consumer("Local:SASHELP.CLASS"), state, form =>
        {
            restored = new[] { form.Find<ComboBox>("cmbLibs").Text, form.Find<ComboBox>("cmbDatasets").Text, form.Find<ComboBox>("cmbCategoryVar").Text,
                form.Find<ComboBox>("cmbWidthVar").Text, form.Find<ComboBox>("cmbSubgroupVar").Text, form.Find<RadioButton>("rbPercentageWidth").Checked.ToString(),
                form.Find<ComboBox>("cmbSubgroupVar").Enabled.ToString() };
            form.Press("btnCancel");
        });
        Assert.Equal(new[] { "SASHELP", "SALES", "Region", "Units", "Product", "True", "True" }, restored);
    }

    [Fact]
    public void WithNoAssignedServerTheFirstIsChosenAndAnotherServersTablesAreListed()
    {
        var consumer = HostRun.Consumer(null);
        // An empty assigned server leaves the choice to the task, which the test expects to be
        // Local, the first server.
        consumer.AssignedServer = "";
        string server = null;
        string[] tables = null;
        HostRun.Run(new AreaBar(), consumer, null, form =>
        {
            server = form.Find<ComboBox>("cmbServers").Text;
            form.Choose("cmbServers", "SASApp");
            form.Choose("cmbLibs", "SALESLIB");
            // SALESLIB on SASApp holds the single table TARGETS.
            tables = form.Items("cmbDatasets");
            form.Press("btnCancel");
        });
        Assert.Equal("Local", server);
        Assert.Equal(new[] { "TARGETS" }, tables);
    }

    [Fact]
    public void TheRoleListsComeFromTheTablesColumnsAndARoleMayNotRepeatAnother()
    {
        string[] categories = null, responses = null;
        string firstMissing = null, duplicate = null;
        bool okWithDuplicate = true;
        HostRun.Run(new AreaBar(), HostRun.Consumer("Local:SASHELP.SALES"), null, form =>
        {
            categories = form.Items("cmbCategoryVar");
            responses = form.Items("cmbResponseVar");
            firstMissing = form.Find<StatusBar>("statusBar1").Text;
            form.Choose("cmbCategoryVar", "Cost");
            form.Choose("cmbResponseVar", "Revenue");
            // Cost is already the category, so using it as width is a duplicate: the status bar
            // reports it, OK is disabled and one Duplication Error dialog is recorded.
            form.Choose("cmbWidthVar", "Cost");
            duplicate = form.Find<StatusBar>("statusBar1").Text;
            okWithDuplicate = form.Find<Button>("btnOK").Enabled;
            form.Press("btnCancel");
        });

        // Category offers all five SALES columns in table order, while response offers only three
        // of them.
        Assert.Equal(new[] { "Region", "Product", "Units", "Revenue", "Cost" }, categories);
        Assert.Equal(new[] { "Units", "Revenue", "Cost" }, responses);
        // Before any role is set, the status bar names the first unassigned role, Category.
        Assert.Equal("The Category role is not assigned.", firstMissing);
        Assert.Equal("There are duplicate roles assigned.", duplicate);
        Assert.False(okWithDuplicate);
        Assert.Equal(new[] { "Duplication Error" }, HostRun.Opened);
    }

    [Fact]
    public void ChoosingAnotherTableDropsTheSubgroup()
    {
        string output = HostRun.Run(new AreaBar(), HostRun.Consumer("Local:SASHELP.SALES"), null, form =>
        {
            form.Find<CheckBox>("checkBox1").CheckState = CheckState.Checked; // as a click does
            form.Choose("cmbSubgroupVar", "Product");
            // Switching to CLASS after Product was picked clears the subgroup, so the statement
            // has no subgroup= clause.
            form.Choose("cmbDatasets", "CLASS");
            form.Choose("cmbCategoryVar", "Name");
            form.Choose("cmbResponseVar", "Height");
            form.Choose("cmbWidthVar", "Age");
            form.Press("btnOK");
        });

        Assert.Contains("vbar Name*Age / sumvar=Height ", output);
        Assert.DoesNotContain("subgroup=", output);
    }
}
