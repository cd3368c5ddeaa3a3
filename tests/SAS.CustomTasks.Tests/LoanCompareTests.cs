/*
 * Checks the proc loan program that the LoanCompare task writes from up to four loan panels, each
 * addressed by a number suffix on its control names. It also checks the option flags that add or
 * drop proc loan options. Loans and flags are kept both in the state file, across separate task
 * objects, and in the same task object run twice.
 */
using System;
using System.IO;
using System.Windows.Forms;
using SAS.CustomTasks.LoanCompare;
using Xunit;

public class LoanCompareTests
{
    /// <summary>
    /// Sets amount, rate, life and start date on loan panel n, counted from 1.
    /// </summary>
    static void SetLoan(Form form, int n, decimal amount, decimal rate, decimal life, DateTime start)
    {
        form.Find<NumericUpDown>("nudAmount" + n).Value = amount;
        form.Find<NumericUpDown>("nudRate" + n).Value = rate;
        form.Find<NumericUpDown>("nudLife" + n).Value = life;
        form.Find<DateTimePicker>("dtpStart" + n).Value = start;
    }

    [Fact]
    public void TwoLoansGiveTheirStatementsAndTheComparison()
    {
        string state = Path.GetTempFileName();
        File.Delete(state);
        string output = HostRun.Run(new LoanCompare(), HostRun.Consumer(null), state, form =>
        {
            form.Find<NumericUpDown>("nudNumLoans").Value = 2;
            // Start dates become year:month, so 2027-01-15 gives start=2027:1, and 150000.50
            // prints as 150000.5.
            SetLoan(form, 1, 100000, 6.5m, 360, new DateTime(2027, 1, 15));
            SetLoan(form, 2, 150000.50m, 5.25m, 180, new DateTime(2027, 3, 1));
            form.Press("btnOK");
        });
        Assert.Equal("proc loan;\n\tfixed amount=100000 rate=6.5 life=360 start=2027:1 label='Loan 1';\n" +
            "\tfixed amount=150000.5 rate=5.25 life=180 start=2027:3 label='Loan 2';\n\tcompare;\n\n\n", output);

        // A new task reopened from the state file, with OK pressed at once, must give the
        // identical program.
        string reopened = HostRun.Run(new LoanCompare(), HostRun.Consumer(null), state, form => form.Press("btnOK"));
        Assert.Equal(output, reopened);
    }

    [Fact]
    public void TheOptionFlagsAndAFewerNumberOfLoansShapeTheProgram()
    {
        LoanCompare task = new LoanCompare();
        HostRun.Run(task, HostRun.Consumer(null), null, form =>
        {
            form.Find<NumericUpDown>("nudNumLoans").Value = 2;
            form.Press("btnOK");
        });
        // Even with default values, a second loan's code is built once two loans are chosen.
        Assert.NotEqual("", task.sLoan2Code);

        int shownLoans = 0;
        // The same task object runs again with no state file and still shows 2 loans, so the form
        // starts from the task's own settings.
        string output = HostRun.Run(task, HostRun.Consumer(null), null, form =>
        {
            shownLoans = (int)form.Find<NumericUpDown>("nudNumLoans").Value;
            form.Find<NumericUpDown>("nudNumLoans").Value = 1;
            // Unchecked basic info gives NOSUMMARYPRINT, the amortization table gives SCHEDULE,
            // the payment graph adds OUTSUM=work.pfj and a later set work.pfj, and unchecked
            // compare gives compare NOCOMPRINT.
            form.Find<CheckBox>("chkBasicInfo").Checked = false;
            form.Find<CheckBox>("chkAmortTable").Checked = true;
            form.Find<CheckBox>("chkPayGraph").Checked = true;
            form.Find<CheckBox>("chkCompare").Checked = false;
            form.Press("btnOK");
        });
        Assert.Equal(2, shownLoans);
        // Loan 1 keeps the default amount 100000, rate 6.5 and life 360.
        Assert.StartsWith("proc loan NOSUMMARYPRINT SCHEDULE OUTSUM=work.pfj;\n\tfixed amount=100000 rate=6.5 life=360 ", output);
        Assert.Contains("label='Loan 1';\n\tcompare NOCOMPRINT;\n\n", output);
        Assert.DoesNotContain("Loan 2", output);
        Assert.Contains("set work.pfj;", output);
        // With one loan, Loan2Code to Loan4Code are saved empty; only the state up to <StartL1> is
        // compared, leaving out the dates.
        Assert.Equal("<LoanCompare><BasicInfoFlag>False</BasicInfoFlag><AmortTableFlag>True</AmortTableFlag><CompareFlag>False</CompareFlag>" +
            "<PayGraphFlag>True</PayGraphFlag><NumLoans>1</NumLoans><Loan1Code>" + task.sLoan1Code + "</Loan1Code><Loan2Code /><Loan3Code /><Loan4Code /><StartL1>",
            task.XmlState.Substring(0, task.XmlState.IndexOf("<StartL1>") + 9));
    }
}
