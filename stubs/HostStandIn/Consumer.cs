// Stand-in for the host application's side of the add-in contract: an ISASTaskConsumer2 over the
// folder data/<SERVER>/<LIBRARY>/<MEMBER>.csv, which plays the part of the host's SAS servers.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using SAS.Shared.AddIns;

namespace HostStandIn
{
    /// <summary>A table read from one .csv file: a first row of names, then the rows.</summary>
    public class Table
    {
        public string[] Names;
        public bool[] Numeric;
        public List<string[]> Rows = new List<string[]>();

        public static Table Load(string path)
        {
            string[] lines = File.ReadAllLines(path).Where(l => l.Trim().Length > 0).ToArray();
            Table t = new Table();
            t.Names = lines[0].Split(',').Select(n => n.Trim()).ToArray();
            foreach (string line in lines.Skip(1))
                t.Rows.Add(line.Split(',').Select(v => v.Trim()).ToArray());
            double d;
            // A column is numeric when every non-empty value parses as a number.
            t.Numeric = Enumerable.Range(0, t.Names.Length).Select(i => t.Rows.All(r =>
                i >= r.Length || r[i].Length == 0 ||
                double.TryParse(r[i], NumberStyles.Float, CultureInfo.InvariantCulture, out d))).ToArray();
            return t;
        }
    }

    public class Column : ISASTaskDataColumn
    {
        public string Name { get; set; }
        public string Label { get { return Name; } }
        public string Format { get { return Group == VariableGroup.Numeric ? "BEST12." : "$" + Length + "."; } }
        /// <summary>The stand-in's tables are read with the format they are shown in.</summary>
        public string Informat { get { return Format; } }
        public int Length { get; set; }
        public VariableGroup Group { get; set; }
    }

    /// <summary>One table of the stand-in servers, with its own accessor.</summary>
    public class TaskData : ISASTaskData, ISASTaskDataAccessor
    {
        private readonly string path;

        public TaskData(string dataRoot, string server, string library, string member)
        {
            Server = server;
            Library = library.ToUpperInvariant();
            Member = member.ToUpperInvariant();
            path = Path.Combine(dataRoot, server, Library, Member + ".csv");
            if (!System.IO.File.Exists(path))
                throw new FileNotFoundException("No such table: " + server + ":" + File, path);
        }

        public string Server { get; private set; }
        public string Library { get; private set; }
        public string Member { get; private set; }
        public string File { get { return Library + "." + Member; } }
        public ISASTaskDataAccessor Accessor { get { return this; } }

        public Table Read()
        {
            return Table.Load(path);
        }

        // The columns are read from the file on each call, so they do not depend on Open.
        public void Open() { }
        public void Close() { }

        public int ColumnCount { get { return Read().Names.Length; } }

        public ISASTaskDataColumn ColumnInfoByIndex(int index)
        {
            return ColumnInfo(Read(), index);
        }

        public ISASTaskDataColumn ColumnInfoByName(string name)
        {
            Table t = Read();
            int index = Array.FindIndex(t.Names, n => string.Equals(n, name, StringComparison.OrdinalIgnoreCase));
            return index < 0 ? null : ColumnInfo(t, index);
        }

        private static ISASTaskDataColumn ColumnInfo(Table t, int index)
        {
            bool numeric = t.Numeric[index];
            int length = numeric ? 8 : Math.Max(1, t.Rows.Select(r => index < r.Length ? r[index].Length : 0).DefaultIfEmpty(1).Max());
            return new Column { Name = t.Names[index], Length = length, Group = numeric ? VariableGroup.Numeric : VariableGroup.Character };
        }
    }

    public class Consumer : ISASTaskConsumer2, ISASTaskSubmit
    {
        private readonly List<ISASTaskData> inputs = new List<ISASTaskData>();
        private readonly Dictionary<string, SAS.Workspace> workspaces = new Dictionary<string, SAS.Workspace>();

        /// <summary>The programs handed to Submit, in order, for the host to print.</summary>
        public readonly List<string> Submitted = new List<string>();

        public static string DefaultDataRoot
        {
            get { return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data"); }
        }

        /// <param name="active">"SERVER:LIB.MEMBER", or null to start with no table.</param>
        public Consumer(string dataRoot, string active)
        {
            DataRoot = dataRoot;
            string[] servers;
            Servers(out servers);
            AssignedServer = servers.Length > 0 ? servers[0] : "";
            if (!string.IsNullOrEmpty(active))
            {
                string[] parts = active.Split(':', '.');
                if (parts.Length != 3)
                    throw new ArgumentException("Expected SERVER:LIB.MEMBER, not " + active);
                string server = servers.FirstOrDefault(s => string.Equals(s, parts[0], StringComparison.OrdinalIgnoreCase)) ?? parts[0];
                ActiveData = new TaskData(dataRoot, server, parts[1], parts[2]);
                AssignedServer = server;
                inputs.Add(ActiveData);
            }
        }

        public string DataRoot { get; private set; }
        public ISASTaskData ActiveData { get; private set; }
        public string AssignedServer { get; set; }
        public ISASTaskSubmit Submit { get { return this; } }
        public ISASTaskData[] InputData { get { return inputs.ToArray(); } }

        public int Servers(out string[] names)
        {
            names = Directory.GetDirectories(DataRoot).Select(Path.GetFileName).OrderBy(n => n).ToArray();
            return names.Length;
        }

        public int Libraries(string server, out string[] names)
        {
            string dir = Path.Combine(DataRoot, server ?? "");
            names = Directory.Exists(dir) && (server ?? "").Length > 0
                ? Directory.GetDirectories(dir).Select(d => Path.GetFileName(d).ToUpperInvariant()).OrderBy(n => n).ToArray()
                : new string[0];
            return names.Length;
        }

        public int Libraries(string server, LibraryType type, out string[] names)
        {
            return Libraries(server, out names);
        }

        /// <summary>The tables (upper-case member names) of one library.</summary>
        public string[] Members(string server, string library)
        {
            string dir = Path.Combine(DataRoot, server, library);
            return Directory.Exists(dir)
                ? Directory.GetFiles(dir, "*.csv").Select(f => Path.GetFileNameWithoutExtension(f).ToUpperInvariant()).OrderBy(n => n).ToArray()
                : new string[0];
        }

        /// <summary>The server's workspace, one per server; null for a server the host does not have.</summary>
        public object Workspace(string server)
        {
            string[] servers;
            Servers(out servers);
            if (!servers.Contains(server))
                return null;
            if (!workspaces.ContainsKey(server))
                workspaces[server] = new SAS.Workspace(this, server);
            return workspaces[server];
        }

        public ISASTaskData[] ShowInputDataSelector(IWin32Window owner, DataSelectionMode selection, ServerAccessMode access,
            string server, string library, string suggestedName, ref string selectedName)
        {
            using (DataSelector selector = new DataSelector(this, server, library))
            {
                TaskData selected = selector.ShowDialog(owner) == DialogResult.OK ? selector.Selected : null;
                if (selected == null)
                    return null;
                selectedName = selected.File;
                return new ISASTaskData[] { selected };
            }
        }

        public void AddInputData(ISASTaskData data)
        {
            inputs.Add(data);
        }

        public void RemoveInputData(ISASTaskData data)
        {
            inputs.Remove(data);
        }

        /// <summary>
        /// The program is not run here, unlike the real host, which runs it on the SAS server. It
        /// is only recorded in Submitted and passed to the server's workspace, which keeps the
        /// picture formats it defines. For a server with no data folder, Workspace gives null, so
        /// the code is recorded but sent nowhere. The wait argument is not used.
        /// </summary>
        public void SubmitCode(string code, string server, bool wait)
        {
            Submitted.Add(code);
            SAS.Workspace workspace = Workspace(server) as SAS.Workspace;
            if (workspace != null)
                workspace.Submit(code);
        }
    }
}
