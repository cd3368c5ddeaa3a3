// Stand-in for the host application's data selector: a plain dialog with the servers, the
// libraries of the chosen server and the tables of the chosen library.
using System;
using System.Drawing;
using System.Windows.Forms;

namespace HostStandIn
{
    public class DataSelector : Form
    {
        private readonly Consumer consumer;
        private readonly ListBox lstServers = new ListBox { Name = "lstServers", Location = new Point(8, 8), Size = new Size(140, 200) };
        private readonly ListBox lstLibraries = new ListBox { Name = "lstLibraries", Location = new Point(156, 8), Size = new Size(140, 200) };
        private readonly ListBox lstMembers = new ListBox { Name = "lstMembers", Location = new Point(304, 8), Size = new Size(140, 200) };
        private readonly Button btnOK = new Button { Name = "btnOK", Text = "OK", DialogResult = DialogResult.OK, Location = new Point(288, 216) };
        private readonly Button btnCancel = new Button { Name = "btnCancel", Text = "Cancel", DialogResult = DialogResult.Cancel, Location = new Point(370, 216) };

        public DataSelector(Consumer consumer, string server, string library)
        {
            this.consumer = consumer;
            Text = "Select data";
            ClientSize = new Size(452, 248);
            Controls.AddRange(new Control[] { lstServers, lstLibraries, lstMembers, btnOK, btnCancel });
            AcceptButton = btnOK;
            CancelButton = btnCancel;
            lstServers.SelectedIndexChanged += delegate { Fill(lstLibraries, Libraries(), null); };
            lstLibraries.SelectedIndexChanged += delegate
            {
                Fill(lstMembers, lstLibraries.SelectedItem == null ? new string[0] :
                    consumer.Members(Server, (string)lstLibraries.SelectedItem), null);
            };
            lstMembers.SelectedIndexChanged += delegate { btnOK.Enabled = lstMembers.SelectedItem != null; };
            string[] servers;
            consumer.Servers(out servers);
            Fill(lstServers, servers, string.IsNullOrEmpty(server) ? consumer.AssignedServer : server);
            Fill(lstLibraries, Libraries(), library);
            btnOK.Enabled = false;
        }

        public string Server { get { return (string)lstServers.SelectedItem; } }

        /// <summary>The chosen table, or null when none is chosen.</summary>
        public TaskData Selected
        {
            get
            {
                return lstMembers.SelectedItem == null ? null :
                    new TaskData(consumer.DataRoot, Server, (string)lstLibraries.SelectedItem, (string)lstMembers.SelectedItem);
            }
        }

        private string[] Libraries()
        {
            string[] libraries;
            consumer.Libraries(Server, out libraries);
            return libraries;
        }

        private static void Fill(ListBox list, string[] items, string select)
        {
            list.Items.Clear();
            list.Items.AddRange(items);
            int index = Array.FindIndex(items, i => string.Equals(i, select, StringComparison.OrdinalIgnoreCase));
            list.SelectedIndex = index >= 0 ? index : (items.Length > 0 && select != null ? 0 : -1);
        }
    }
}
