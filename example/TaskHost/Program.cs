// The start: a short program that does the host application's part. It finds the tasks in the
// three add-in assemblies, connects one to the host stand-in, shows it and prints what it made.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using HostStandIn;
using SAS.Shared.AddIns;

namespace TaskHost
{
    public static class Program
    {
        static readonly string[] AddInAssemblies = { "EGAddin.dll", "SAS.CustomTasks.dll", "CYDALIACustomTasks.dll" };

        [STAThread]
        public static int Main(string[] args)
        {
            List<Type> tasks = FindTasks();
            if (args.Length == 0)
            {
                foreach (Type t in tasks)
                {
                    ISASTaskAddIn task = (ISASTaskAddIn)Activator.CreateInstance(t);
                    Console.WriteLine("{0}\t{1}\t{2}", t.FullName, task.AddInName, task.Clsid);
                }
                return 0;
            }

            string data = null, stateFile = null;
            for (int i = 1; i < args.Length; i += 2)
            {
                if (i + 1 < args.Length && args[i] == "--data")
                    data = args[i + 1];
                else if (i + 1 < args.Length && args[i] == "--state")
                    stateFile = args[i + 1];
                else
                    return Fail("Usage: TaskHost [\"<task name or class>\" [--data SERVER:LIB.MEMBER] [--state FILE]]");
            }
            List<Type> found = tasks.Where(t => Matches(t, args[0])).ToList();
            if (found.Count != 1)
                return Fail(found.Count == 0 ? "No task is named " + args[0] : "Several tasks are named " + args[0] + ": " +
                    string.Join(", ", found.Select(t => t.FullName)));

            Application.EnableVisualStyles();
            Consumer consumer = new Consumer(Consumer.DefaultDataRoot, data);
            return Run((ISASTaskAddIn)Activator.CreateInstance(found[0]), consumer, stateFile);
        }

        /// <summary>Connects, initializes, restores, shows and reports one task, as the host does.</summary>
        public static int Run(ISASTaskAddIn task, Consumer consumer, string stateFile)
        {
            try
            {
                if (!task.Connect(consumer))
                    return Fail("The task refused to connect.");
                task.Initialize();
                if (stateFile != null && File.Exists(stateFile))
                    task.XmlState = File.ReadAllText(stateFile);

                ShowResult result = task.Show(null);
                if (result != ShowResult.OK && result != ShowResult.RunNow)
                {
                    Console.WriteLine("The task was cancelled.");
                    return 2;
                }
                Console.WriteLine(task.SasCode);
                for (int i = 0; i < task.OutputDataCount; i++)
                {
                    string source, label;
                    OutputData kind = task.OutputDataInfo(i, out source, out label);
                    Console.WriteLine("Output data {0}: {1} ({2}) {3}", i, source, label, kind);
                }
                foreach (string code in consumer.Submitted)
                    Console.WriteLine("Submitted program:" + Environment.NewLine + code);
                if (stateFile != null)
                    File.WriteAllText(stateFile, task.XmlState);
                return 0;
            }
            catch (AddInException e)
            {
                return Fail("The task reports: " + e.Message);
            }
            finally
            {
                task.Terminate();
                task.Disconnect();
            }
        }

        static List<Type> FindTasks()
        {
            List<Type> tasks = new List<Type>();
            foreach (string file in AddInAssemblies)
            {
                Type[] types;
                try
                {
                    types = Assembly.LoadFrom(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, file)).GetTypes();
                }
                catch (ReflectionTypeLoadException e)
                {
                    types = e.Types.Where(t => t != null).ToArray();
                }
                tasks.AddRange(types.Where(t => t.IsClass && !t.IsAbstract && typeof(ISASTaskAddIn).IsAssignableFrom(t)));
            }
            return tasks;
        }

        static bool Matches(Type t, string name)
        {
            ISASTaskAddIn task = (ISASTaskAddIn)Activator.CreateInstance(t);
            return new[] { t.FullName, t.Name, task.TaskName, task.AddInName }
                .Any(n => string.Equals(n, name, StringComparison.OrdinalIgnoreCase));
        }

        static int Fail(string message)
        {
            Console.Error.WriteLine(message);
            return 1;
        }
    }
}
