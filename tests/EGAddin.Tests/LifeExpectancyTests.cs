/*
 * Runs the LifeExpectancy task against the HTTP service from LifeExpectancyService. The
 * constructor starts that service on a free port and Dispose closes it, and xUnit builds a new
 * class instance for each test. The tests check the DATA step whose cards come from the returned
 * table, and the error lines written into the cards when a request is refused or fails. They also
 * check that saved state brings back the same cards after the service is closed.
 */
using System;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Windows.Forms;
using EGAddin.LifeExpectancy;
using Xunit;

public class LifeExpectancyTests : IDisposable
{
    readonly HttpListener service;

    /// <summary>Starts the service stand-in on a free local port and points the proxy's setting at it.</summary>
    public LifeExpectancyTests()
    {
        // Binding to port 0 lets the system pick a free port; the probe is stopped at once so the
        // service can take that port.
        TcpListener probe = new TcpListener(IPAddress.Loopback, 0);
        probe.Start();
        int port = ((IPEndPoint)probe.LocalEndpoint).Port;
        probe.Stop();
        service = LifeExpectancyService.Service.Start(port);
        EGAddin.Properties.Settings.Default["EGAddin_RemoteLE_XigniteRetirement"] = "http://127.0.0.1:" + port + "/xRetirement.asmx";
    }

    public void Dispose()
    {
        service.Close();
    }

    /// <summary>
    /// Builds the form action for one request: age, gender button and report checkbox, then OK.
    /// </summary>
    static Action<Form> Choose(int age, bool female, bool report)
    {
        return form =>
        {
            form.Find<NumericUpDown>("nudAge").Value = age;
            form.Find<RadioButton>(female ? "rbFemale" : "rbMale").Checked = true;
            form.Find<CheckBox>("chkReport").Checked = report;
            form.Press("btnOK");
        };
    }

    [Fact]
    public void TheTableForAnAgeAndGenderBecomesCardsThatTheStateKeeps()
    {
        string state = Path.GetTempFileName();
        File.Delete(state);
        // The cards are read by SAS list input, whatever decimal separator the user's locale has.
        CultureInfo locale = CultureInfo.CurrentCulture;
        // Under de-DE the decimal separator is a comma, so culture-dependent formatting of
        // DieThatYear would fail the invariant parse below.
        CultureInfo.CurrentCulture = new CultureInfo("de-DE");
        string output;
        try
        {
            output = HostRun.Run(new LifeExpectancy(), HostRun.Consumer(null), state, Choose(45, true, true));
        }
        finally
        {
            CultureInfo.CurrentCulture = locale;
        }

        Assert.StartsWith("/* Life Expectancy Table for Female - Age 45 */\n", output);
        Assert.Contains("DATA WORK.LEF45; \nlength Age 8 Alive 8 Dead 8 DieThatYear 8;\ninput Age Alive Dead DieThatYear; \ncards;\n45 100000 ", output);
        string[] cards = output.Split('\n').Where(l => l.Length > 0 && char.IsDigit(l[0])).ToArray();
        // The service's table runs from the requested age to its oldest age, 119, so age 45 gives
        // 75 rows, ages 45 to 119 in order.
        Assert.Equal(Enumerable.Range(45, 75).Select(a => a.ToString()), cards.Select(c => c.Split(' ')[0]));
        // The fourth field is the yearly probability of dying, 1 - exp(-hazard) below the oldest
        // age and exactly 1 at it, so it lies between 0 and 1.
        Assert.All(cards, c => Assert.InRange(double.Parse(c.Split(' ')[3], CultureInfo.InvariantCulture), 0, 1));
        Assert.Contains("\nRUN; \nPROC PRINT NOOBS LABEL;\n\n;\nRUN;\nOutput data 0: WORK.LEF45 (Life expectancy for Female, age 45) Ready", output);

        // The service is closed first, so matching cards in the second run show they were restored
        // from the state file, not fetched again.
        service.Close();
        string again = HostRun.Run(new LifeExpectancy(), HostRun.Consumer(null), state, form => form.Press("btnOK"));
        Assert.Equal(cards, again.Split('\n').Where(l => l.Length > 0 && char.IsDigit(l[0])).ToArray());
    }

    [Fact]
    public void RefusedAndFailedRequestsLeaveTheirReasonInTheCards()
    {
        // Age 130 is above the service's oldest age, 119, so it answers with Outcome RequestError,
        // and the cards hold only that error comment.
        string output = HostRun.Run(new LifeExpectancy(), HostRun.Consumer(null), null, Choose(130, false, false));
        Assert.Contains("DATA WORK.LEM130; \nlength Age 8 Alive 8 Dead 8 DieThatYear 8;\ninput Age Alive Dead DieThatYear; \ncards;\n" +
            "* Error: Request error occurred at web service;\n\n;\nRUN;", output);
        Assert.DoesNotContain("PROC PRINT", output);

        // With the service closed the HTTP request itself fails, which gives a different error
        // line from a refused request.
        service.Close();
        output = HostRun.Run(new LifeExpectancy(), HostRun.Consumer(null), null, Choose(30, false, false));
        Assert.Contains("cards;\n* Error: Web service request failed: ", output);
    }
}
