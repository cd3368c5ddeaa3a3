/*
 * Checks the PROC CONTENTS program that the Contents task writes for SASHELP.CLASS under different
 * option choices. It also checks the single error line that makes up the whole output when the
 * consumer offers no active table.
 */
using System.Windows.Forms;
using EGAddin.Contents;
using Xunit;

public class ContentsTests
{
    [Fact]
    public void DataSetOutputWithoutDetailsNamesTheOutputTable()
    {
        string output = HostRun.Run(new Contents(), HostRun.Consumer("Local:SASHELP.CLASS"), null, form =>
        {
            form.Find<CheckBox>("chkDetails").Checked = false;
            form.Find<CheckBox>("chkIgnoreCase").Checked = true;
            form.Find<RadioButton>("btnData").Checked = true;
            form.Press("btnOK");
        });
        // Unchecked details gives NODETAILS and ignoring case adds ORDER=IGNORECASE. The data set
        // choice gives NOPRINT and an OUT table named WORK.CTS plus the member name, CLASS here,
        // which is also reported as output data 0.
        Assert.Contains("PROC CONTENTS DATA=SASHELP.CLASS\n\tNODETAILS \n\tORDER=IGNORECASE \n\tNOPRINT \n\tOUT=WORK.CTSCLASS ; \n\tRUN;", output);
        Assert.Contains("Output data 0: WORK.CTSCLASS (Data set contents for SASHELP.CLASS) Ready", output);
    }

    [Fact]
    public void AReportAloneCreatesNoDataSet()
    {
        string output = HostRun.Run(new Contents(), HostRun.Consumer("Local:SASHELP.CLASS"), null, form =>
        {
            form.Find<RadioButton>("btnReport").Checked = true;
            form.Press("btnOK");
        });
        Assert.Contains("PROC CONTENTS DATA=SASHELP.CLASS\n\tDETAILS ; \n\tRUN;", output);
        Assert.DoesNotContain("OUT=", output);
        Assert.DoesNotContain("Output data", output);
    }

    [Fact]
    public void WithoutATableTheTasksErrorReachesTheUser()
    {
        // Closing the form without pressing OK still yields output, and here that output is only
        // the task's error text.
        string output = HostRun.Run(new Contents(), HostRun.Consumer(null), null, form => form.Close());
        Assert.Equal("The task reports: Cannot get to active data\n", output);
    }
}
