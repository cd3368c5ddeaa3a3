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

    /// <summary>
    /// Runs the task as TaskHost does; drive gets the task's dialog and then, in turn, the windows
    /// opened from it. Returns what the host printed.
    /// </summary>
    public static string Run(ISASTaskAddIn task, Consumer consumer, string stateFile, Action<Form> drive, params Action<Form>[] then)
    {
        StringWriter output = new StringWriter();
        TextWriter stdout = Console.Out, stderr = Console.Error;
        Console.SetOut(output);
        Console.SetError(output);
        try
        {
            Drive(() => TaskHost.Program.Run(task, consumer, stateFile), drive, then);
        }
        finally
        {
            Console.SetOut(stdout);
            Console.SetError(stderr);
        }
        // Mono's X11 back end may warn once, at a moment of its own, that it could not set the X
        // locale modifiers; that line is not the host's.
        return output.ToString().Replace("\r\n", "\n").Replace("Could not set X locale modifiers\n", "");
    }

    /// <summary>
    /// Calls show; the first window it opens goes to drive, later ones to the actions of then in
    /// turn; when those run out, a window is noted in Opened and closed.
    /// </summary>
    public static T Drive<T>(Func<T> show, Action<Form> drive, params Action<Form>[] then)
    {
        Queue<Action<Form>> actions = new Queue<Action<Form>>(then);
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
                foreach (Form f in seen) f.DialogResult = DialogResult.Cancel;
            }
            foreach (Form f in Application.OpenForms.Cast<Form>().Where(f => f.Visible && !seen.Contains(f)).ToList())
            {
                seen.Add(f);
                Action<Form> action = seen.Count == 1 ? drive : actions.Count > 0 ? actions.Dequeue() : null;
                if (action == null)
                {
                    Opened.Add(f.Text);
                    f.Close();
                    continue;
                }
                // Run outside the tick, so that the timer goes on while the action opens another window.
                Form form = f;
                form.BeginInvoke((MethodInvoker)delegate
                {
                    try
                    {
                        action(form);
                    }
                    catch (Exception e)
                    {
                        failure = e;
                        form.DialogResult = DialogResult.Cancel;
                    }
                });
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

    /// <summary>Selects the item whose text is given in a list or combo box.</summary>
    public static void Choose(this Control form, string list, string item)
    {
        ListControl control = form.Find<ListControl>(list);
        int index = control is ComboBox ? ((ComboBox)control).FindStringExact(item) : ((ListBox)control).FindStringExact(item);
        if (index < 0)
            throw new ArgumentException(item + " is not in " + list);
        control.SelectedIndex = index;
    }

    /// <summary>The texts of the items of a list or combo box.</summary>
    public static string[] Items(this Control form, string list)
    {
        Control control = form.Find<Control>(list);
        IEnumerable<object> items = control is ComboBox ? ((ComboBox)control).Items.Cast<object>() : ((ListBox)control).Items.Cast<object>();
        return items.Select(i => i.ToString()).ToArray();
    }
}
