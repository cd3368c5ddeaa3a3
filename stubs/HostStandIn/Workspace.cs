// Stand-in for a SAS server's workspace (namespace SAS): it does not run SAS programs, but answers
// the SQL queries the tasks send (dictionary tables and whole tables) from the stand-in server's
// data folder, and formats values with the picture formats submitted to it. The OleDb and
// ADODB stand-ins find it by its UniqueIdentifier.
using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.Linq;
using System.Text.RegularExpressions;
using HostStandIn;

namespace SAS
{
    public interface IWorkspace
    {
        string UniqueIdentifier { get; }
        Utilities Utilities { get; }
    }

    public class Utilities
    {
        public FormatService FormatService { get; internal set; }
    }

    /// <summary>Formats values with the picture formats submitted to the server.</summary>
    public class FormatService
    {
        internal readonly Dictionary<string, PictureFormat> Formats = new Dictionary<string, PictureFormat>(StringComparer.OrdinalIgnoreCase);
        private readonly Dictionary<int, PictureFormat> loaded = new Dictionary<int, PictureFormat>();
        private int nextHandle;

        /// <summary>A handle for each known format name; an error for each name never submitted.</summary>
        public void Load(Array formatTypes, Array formatNames, out Array handles, out Array errors)
        {
            List<int> ids = new List<int>();
            List<string> failures = new List<string>();
            foreach (string name in formatNames)
            {
                PictureFormat format;
                if (!Formats.TryGetValue(name, out format))
                    failures.Add("ERROR: The format " + name + " was not found or could not be loaded.");
                loaded[nextHandle] = format;
                ids.Add(nextHandle++);
            }
            handles = ids.ToArray();
            errors = failures.ToArray();
        }

        /// <summary>values[i, j] written with the format of handles[i]; missing[i, j] nonzero marks a missing value.</summary>
        public void FormatNumericValues(Array handles, Array lengths, Array decimals, Array values, Array missing, out Array formatted,
            out Array errors, out Array errorIndices, out Array errorCodes, out Array errorMessages)
        {
            string[,] text = new string[values.GetLength(0), values.GetLength(1)];
            for (int i = 0; i < values.GetLength(0); i++)
                for (int j = 0; j < values.GetLength(1); j++)
                    text[i, j] = loaded[(int)handles.GetValue(i)].Format(Convert.ToDouble(values.GetValue(i, j)), Convert.ToInt32(missing.GetValue(i, j)) != 0);
            formatted = text;
            errors = errorIndices = errorCodes = errorMessages = new int[0];
        }

        public void Unload(Array handles)
        {
            foreach (int handle in handles)
                loaded.Remove(handle);
        }
    }

    public class Workspace : IWorkspace
    {
        private static readonly Dictionary<string, Workspace> all = new Dictionary<string, Workspace>();
        private readonly Consumer consumer;
        private readonly string server;

        public Workspace(Consumer consumer, string server)
        {
            this.consumer = consumer;
            this.server = server;
            UniqueIdentifier = Guid.NewGuid().ToString();
            Utilities = new Utilities { FormatService = new FormatService() };
            lock (all)
                all[UniqueIdentifier] = this;
        }

        public string UniqueIdentifier { get; private set; }
        public Utilities Utilities { get; private set; }

        /// <summary>Keeps the picture formats that a submitted PROC FORMAT creates; forgets those PROC CATALOG deletes.</summary>
        public void Submit(string code)
        {
            foreach (KeyValuePair<string, PictureFormat> format in PictureFormat.Parse(code))
                Utilities.FormatService.Formats[format.Key] = format.Value;
            foreach (Match m in Regex.Matches(code, @"\bDELETE\s+(\w+)\s*/\s*ENTRYTYPE\s*=\s*FORMAT", RegexOptions.IgnoreCase))
                Utilities.FormatService.Formats.Remove(m.Groups[1].Value);
        }

        /// <summary>The workspace named by "SAS Workspace ID=&lt;id&gt;" in a connection string.</summary>
        public static Workspace FromConnectionString(string connection)
        {
            Match m = Regex.Match(connection ?? "", @"SAS Workspace ID\s*=\s*([^;]+)", RegexOptions.IgnoreCase);
            Workspace workspace;
            lock (all)
                if (m.Success && all.TryGetValue(m.Groups[1].Value.Trim(), out workspace))
                    return workspace;
            throw new InvalidOperationException("No workspace in the connection string: " + connection);
        }

        /// <summary>
        /// Answers "select COLUMNS from sashelp.vmember (or sashelp.vstabvw) where libname='X' ..."
        /// with the library's members (libname, memname, memtype), and "select COLUMNS from LIB.MEMBER"
        /// with the table. Character columns are strings, numeric ones doubles.
        /// </summary>
        public DataTable Query(string sql)
        {
            Match m = Regex.Match(sql, @"^\s*select\s+(?<cols>.+?)\s+from\s+(?<lib>\w+)\.(?<mem>\w+)(\s+where\s+libname\s*=\s*'(?<libname>(?:[^']|'')*)'.*)?\s*;?\s*$",
                RegexOptions.IgnoreCase | RegexOptions.Singleline);
            if (!m.Success)
                throw new ArgumentException("The stand-in server does not answer: " + sql);
            string lib = m.Groups["lib"].Value.ToUpperInvariant(), mem = m.Groups["mem"].Value.ToUpperInvariant();
            DataTable table = new DataTable(lib + "." + mem);
            if (lib == "SASHELP" && (mem == "VMEMBER" || mem == "VSTABVW"))
            {
                string libname = m.Groups["libname"].Value.Replace("''", "'").ToUpperInvariant();
                foreach (string name in new[] { "libname", "memname", "memtype" })
                    table.Columns.Add(name, typeof(string));
                foreach (string member in consumer.Members(server, libname))
                    table.Rows.Add(libname, member, "DATA");
            }
            else
            {
                Table data = new TaskData(consumer.DataRoot, server, lib, mem).Read();
                for (int i = 0; i < data.Names.Length; i++)
                    table.Columns.Add(data.Names[i], data.Numeric[i] ? typeof(double) : typeof(string));
                foreach (string[] row in data.Rows)
                    table.Rows.Add(Enumerable.Range(0, data.Names.Length).Select(i => i >= row.Length || (data.Numeric[i] && row[i].Length == 0)
                        ? DBNull.Value : data.Numeric[i] ? (object)double.Parse(row[i], CultureInfo.InvariantCulture) : row[i]).ToArray());
            }
            string cols = m.Groups["cols"].Value.Trim();
            return cols == "*" ? table : new DataView(table).ToTable(table.TableName, false,
                cols.Split(',').Select(c => table.Columns[c.Trim()].ColumnName).ToArray());
        }

        /// <summary>The OLE DB type name of a column: a character column's ends in CHAR.</summary>
        public static string TypeName(DataColumn column)
        {
            return column.DataType == typeof(string) ? "DBTYPE_WCHAR" : "DBTYPE_R8";
        }
    }
}
