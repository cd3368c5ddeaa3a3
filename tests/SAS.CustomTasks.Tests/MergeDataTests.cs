/*
 * Checks the MergeDataTask dialog and program. Tables are added through a second form driven by a
 * Select action, and each press of AddDataButton is paired with one such action. The common merge
 * variables offered are the columns shared by every added table. The tests cover the generated
 * macro variables, sort and merge steps, and restoring the settings from the state file.
 */
using System.IO;
using System.Windows.Forms;
using SAS.CustomTasks.MergeData;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

public class MergeDataTests
{
    /// <summary>
    /// Builds the action for the table selector form: library, then member, then OK.
    /// </summary>
    static System.Action<Form> Select(string library, string member)
    {
        return selector =>
        {
            selector.Choose("lstLibraries", library);
            selector.Choose("lstMembers", member);
            selector.Press("btnOK");
        };
    }

    [Fact]
    public void AKeyedMergeOfTwoTablesSortsAndMergesByTheCommonVariable()
    {
        string state = Path.GetTempFileName();
        File.Delete(state);
        string output = HostRun.Run(new MergeDataTask(), HostRun.Consumer("Local:MYLIB.CUSTOMERS"), state, form =>
        {
            // Adds MYLIB.ORDERS as the second table beside the consumer's MYLIB.CUSTOMERS.
            form.Press("AddDataButton");
            form.Choose("CommonMergeVariableComboBox", "ID");
            form.Choose("OutputLibraryComboBox", "MYLIB");
            form.Find<TextBox>("OutputMemberTextBox").Text = "JOINED";
            form.Press("btnOK");
        }, Select("MYLIB", "ORDERS"));

        // _DS1 is the consumer's table and _DS2 the added one; each is sorted into
        // WORK.SORTSortedDS1 or 2 by &_ID before the MERGE step.
        Assert.Contains("%let _DS1=MYLIB.CUSTOMERS;\n%let _DS2=MYLIB.ORDERS;\n%let _ID=ID;\n%let _OUTLIBRARY=MYLIB;\n%let _OUTMEMNAME=JOINED;\n", output);
        Assert.Contains("PROC SORT DATA=&_DS2 \n\tOUT=WORK.SORTSortedDS2(LABEL=\"Sorted &_DS2\");\n\tBY &_ID; \n", output);
        Assert.Contains("DATA &_OUTLIBRARY..&_OUTMEMNAME; \n\tMERGE WORK.SORTSortedDS1 WORK.SORTSortedDS2; \n\tBY &_ID; \nRUN; \n", output);
        Assert.Contains("Output data 0: MYLIB.JOINED", output);

        MergeDataTask restored = new MergeDataTask();
        // XmlState is set from the saved file directly, so the stored fields can be checked
        // without opening a form.
        restored.XmlState = File.ReadAllText(state);
        Assert.Equal(new[] { "ID", "MYLIB", "JOINED", "CommonVariable" },
            new[] { restored.sID, restored.sOutputLibrary, restored.sOutputMemberName, restored.MergeType.ToString() });

        // Reopened on the same two tables, the whole common variable list is offered again.
        var consumer = HostRun.Consumer("Local:MYLIB.CUSTOMERS");
        // This run gets both tables as input data, so it offers their shared columns without using
        // the selector.
        consumer.AddInputData(new HostStandIn.TaskData(HostStandIn.Consumer.DefaultDataRoot, "Local", "MYLIB", "ORDERS"));
        string[] variables = null;
        string chosen = null;
        HostRun.Run(new MergeDataTask(), consumer, state, form =>
        {
            variables = form.Items("CommonMergeVariableComboBox");
            chosen = form.Find<ComboBox>("CommonMergeVariableComboBox").Text;
            form.Press("btnCancel");
        });
        // ID and City are both offered again, and the saved ID is chosen.
        Assert.Equal(new[] { "ID", "City" }, variables);
        Assert.Equal("ID", chosen);
    }

    [Fact]
    public void TheCommonVariablesAreTheColumnsAllAddedTablesShare()
    {
        string[] afterTwo = null, afterThree = null, afterRemove = null;
        string messageWithOne = null;
        bool okWithOne = true;
        HostRun.Run(new MergeDataTask(), HostRun.Consumer("Local:MYLIB.CUSTOMERS"), null, form =>
        {
            // With only the consumer's table, the label asks for two data sets and OK stays
            // disabled.
            messageWithOne = form.Find<Label>("MergeDataLabel").Text;
            okWithOne = form.Find<Button>("btnOK").Enabled;
            form.Press("AddDataButton");
            afterTwo = form.Items("CommonMergeVariableComboBox");
            form.Press("AddDataButton");
            afterThree = form.Items("CommonMergeVariableComboBox");
            form.Choose("DataToMergeListBox", "WORK.SCORES");
            form.Press("RemoveDataButton");
            // After WORK.SCORES is removed, the list again matches CUSTOMERS and ORDERS alone, so
            // City is back.
            afterRemove = form.Items("CommonMergeVariableComboBox");
            form.Press("btnCancel");
        }, Select("MYLIB", "ORDERS"), Select("WORK", "SCORES"));

        Assert.False(okWithOne);
        Assert.Equal("There must be at least 2 datasets to merge.", messageWithOne);
        Assert.Equal(new[] { "ID", "City" }, afterTwo);
        // WORK.SCORES shares ID but not City with the other two, so the shared set shrinks to ID.
        Assert.Equal(new[] { "ID" }, afterThree);
        Assert.Equal(new[] { "ID", "City" }, afterRemove);
    }
}
