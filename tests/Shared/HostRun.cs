// Test helper: runs a task through the example host and drives the dialog it opens, as a user would.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using HostStandIn;
using SAS.Shared.AddIns;

public static class HostRun
{
    /// <summary>Titles of the further windows (message boxes, help) that opened while driving; each is closed.</summary>
    public static readonly List<string> Opened = new List<string>();

    public static Consumer Consumer(string active)
    {
        return new Consumer(HostStandIn.Consumer.DefaultDataRoot, active);
    }

    /// <summary>Runs the task as TaskHost does; drive gets the task's dialog. Returns what the host printed.</summary>
    public static string Run(ISASTaskAddIn task, Consumer consumer, string stateFile, Action<Form> drive)
    {
        StringWriter output = new StringWriter();
        TextWriter stdout = Console.Out, stderr = Console.Error;
        Console.SetOut(output);
        Console.SetError(output);
        try
        {
            Drive(() => TaskHost.Program.Run(task, consumer, stateFile), drive);
        }
        finally
        {
            Console.SetOut(stdout);
            Console.SetError(stderr);
        }
        return output.ToString().Replace("\r\n", "\n");
    }

    /// <summary>Calls show; the first window it opens goes to drive, later ones are noted in Opened and closed.</summary>
    public static T Drive<T>(Func<T> show, Action<Form> drive)
    {
        Opened.Clear();
        List<Form> seen = new List<Form>();
        Exception failure = null;
        int ticks = 0;
        Timer timer = new Timer { Interval = 50 };
        timer.Tick += delegate
        {
            if (++ticks > 600)
            {
                failure = failure ?? new TimeoutException("The dialog was not closed.");
                foreach (Form f in seen) f.Close();
            }
            foreach (Form f in Application.OpenForms.Cast<Form>().Where(f => f.Visible && !seen.Contains(f)).ToList())
            {
                seen.Add(f);
                if (seen.Count > 1)
                {
                    Opened.Add(f.Text);
                    f.Close();
                    continue;
                }
                try
                {
                    drive(f);
                }
                catch (Exception e)
                {
                    failure = e;
                    f.Close();
                }
            }
        };
        timer.Start();
        try
        {
            T result = show();
            if (failure != null)
                throw failure;
            return result;
        }
        finally
        {
            timer.Dispose();
        }
    }

    public static T Find<T>(this Control form, string name) where T : Control
    {
        return (T)form.Controls.Find(name, true).Single();
    }

    public static void Press(this Control form, string button)
    {
        form.Find<Button>(button).PerformClick();
    }
}
