/*
 * Drives the CharacterizeData task's form through HostRun.Run and checks the text it returns and
 * the task's XmlState. One test picks a single table from the member grid, one switches to another
 * server's library, and one covers all tables with charts and an invalid count. The member grid is
 * read only after a library has been chosen, since its rows come from that library.
 */
using System.Data;
using System.Linq;
using System.Windows.Forms;
using EGAddin.CharacterizeData;
using Xunit;

public class CharacterizeDataTests
{
    [Fact]
    public void OneTableChosenFromTheLibrarysGridIsCharacterized()
    {
        string[] members = null;
        string chosen = null;
        string output = HostRun.Run(new CharacterizeData(), HostRun.Consumer(null), null, form =>
        {
            form.Choose("cmbLibs", "SASHELP");
            form.Find<CheckBox>("chkAllData").Checked = false;
            DataGrid grid = form.Find<DataGrid>("dgMembers");
            // The grid's DataSource is a DataSet whose "data" table has a memname column; for
            // SASHELP it holds CLASS then SALES, so row 1 is SALES.
            members = ((DataSet)grid.DataSource).Tables["data"].Rows.Cast<DataRow>().Select(r => (string)r["memname"]).ToArray();
            // Moving the current cell to row 1 copies SALES into txtData; the test then types
            // CLASS over it, so dsn in the program shows the typed name and not the grid choice.
            grid.CurrentCell = new DataGridCell(1, 0);
            chosen = form.Find<TextBox>("txtData").Text;
            form.Find<TextBox>("txtData").Text = "CLASS";
            form.Press("btnOK");
        });

        Assert.Equal(new[] { "CLASS", "SALES" }, members);
        Assert.Equal("SALES", chosen);
        // The program opens with the macro's header comment and ends with one %charact call built
        // from the form: lib is the chosen library, catobs stays 30 when the count is left alone,
        // and charts left unchecked produce no proc gchart.
        Assert.StartsWith("/* %charact(dsn=, lib=, catobs=)", output);
        Assert.Contains("%mend charact;\n\n%charact(dsn=CLASS,lib=SASHELP,catobs=30);\n\n", output);
        Assert.DoesNotContain("proc gchart", output);
    }

    [Fact]
    public void AnotherServersLibraryListsThatServersTables()
    {
        string[] members = null;
        HostRun.Run(new CharacterizeData(), HostRun.Consumer(null), null, form =>
        {
            form.Choose("cmbServers", "SASApp");
            form.Choose("cmbLibs", "SALESLIB");
            members = ((DataSet)form.Find<DataGrid>("dgMembers").DataSource).Tables["data"].Rows.Cast<DataRow>().Select(r => (string)r["memname"]).ToArray();
            form.Press("btnCancel");
        });
        Assert.Equal(new[] { "TARGETS" }, members);
    }

    [Fact]
    public void AllTablesWithChartsKeepTheLastValidCountAndTheSettings()
    {
        CharacterizeData task = new CharacterizeData();
        string output = HostRun.Run(task, HostRun.Consumer(null), null, form =>
        {
            form.Choose("cmbLibs", "MYLIB");
            form.Find<CheckBox>("chkCharts").Checked = true;
            form.Find<TextBox>("txtCatobs").Text = "50";
            // "5x" does not parse, so catobs keeps the last valid value, 50, both in the %charact
            // call and in the saved <CatObs>.
            form.Find<TextBox>("txtCatobs").Text = "5x";
            form.Press("btnOK");
        });

        // chkAllData is left as it starts, so dsn is _ALL_ and the state records AllMembers as
        // true.
        Assert.Contains("\n%charact(dsn=_ALL_,lib=MYLIB,catobs=50);\n/* Chart for the data sets that %charact described", output);
        Assert.Contains("<Library>MYLIB</Library>", task.XmlState);
        Assert.Contains("<ShowCharts>true</ShowCharts><AllMembers>true</AllMembers><CatObs>50</CatObs>", task.XmlState);
    }
}
