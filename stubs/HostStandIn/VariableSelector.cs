// Stand-in for the host application's variable selector control (namespace SAS.EG.Controls): the
// table's variables on one side, one list per role on the other, and buttons to assign the selected
// variable to the chosen role and to remove it.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace SAS.EG.Controls
{
    public enum VARTYPE { CHARACTER, NUMERIC }

    public enum VARSORT { Name }

    public class VariableAssignedEventArgs : EventArgs
    {
        public string RoleName { get; set; }
        public string VarName { get; set; }
    }

    public class VariableDeassignedEventArgs : EventArgs
    {
        public string RoleName { get; set; }
        public string VarName { get; set; }
    }

    public class SASVariableSelector : UserControl
    {
        public enum ROLETYPE { ALL }

        public class AddVariableParams
        {
            public string Name;
            public string Label;
            public string Format;
            public string Informat;
            public int MaxLength;
            public VARTYPE Type;
        }

        public class AddRoleParams
        {
            public string Name;
            public ROLETYPE Type;
            public int MinNumVars;
            public int MaxNumVars;
            /// <summary>A variable in a unique role may not stand in another role too.</summary>
            public bool Unique;
        }

        private readonly Label lblVariables = new Label { Location = new Point(0, 0), Size = new Size(160, 16) };
        private readonly ListBox lstVariables = new ListBox { Name = "lstVariables", Location = new Point(0, 18), Size = new Size(160, 140) };
        private readonly ComboBox cmbRoles = new ComboBox { Name = "cmbRoles", DropDownStyle = ComboBoxStyle.DropDownList, Location = new Point(166, 18), Size = new Size(80, 21) };
        private readonly Button btnAssign = new Button { Name = "btnAssign", Text = ">", Location = new Point(186, 46), Size = new Size(40, 23) };
        private readonly Button btnRemove = new Button { Name = "btnRemove", Text = "<", Location = new Point(186, 76), Size = new Size(40, 23) };
        private readonly Label lblRoles = new Label { Location = new Point(252, 0), Size = new Size(160, 16) };
        private readonly Panel pnlRoles = new Panel { Location = new Point(252, 18), Size = new Size(160, 140), AutoScroll = true };
        private readonly List<AddVariableParams> variables = new List<AddVariableParams>();
        private readonly List<AddRoleParams> roles = new List<AddRoleParams>();
        private readonly Dictionary<string, ListBox> roleLists = new Dictionary<string, ListBox>();

        public event EventHandler<VariableAssignedEventArgs> VariableAssigned;
        public event EventHandler<VariableDeassignedEventArgs> VariableDeassigned;

        public SASVariableSelector()
        {
            Controls.AddRange(new Control[] { lblVariables, lstVariables, cmbRoles, btnAssign, btnRemove, lblRoles, pnlRoles });
            SortVariablesOrder = SortOrder.None;
            btnAssign.Click += delegate
            {
                if (lstVariables.SelectedItem != null && cmbRoles.SelectedItem != null)
                    AssignVariable((string)cmbRoles.SelectedItem, (string)lstVariables.SelectedItem);
            };
            btnRemove.Click += delegate
            {
                ListBox list = cmbRoles.SelectedItem == null ? null : roleLists[(string)cmbRoles.SelectedItem];
                if (list != null && list.SelectedItem != null)
                    DeassignVariable((string)cmbRoles.SelectedItem, (string)list.SelectedItem);
            };
        }

        public bool CacheDirtyFlag { get; set; }
        public string CachePath { get; set; }
        public VARSORT SortVariablesBy { get; set; }
        public SortOrder SortVariablesOrder { get; set; }
        public string ColumnsToAssignTitle { get { return lblVariables.Text; } set { lblVariables.Text = value; } }
        public string ColumnRolesTitle { get { return lblRoles.Text; } set { lblRoles.Text = value; } }

        public void AddVariable(AddVariableParams variable)
        {
            variables.Add(variable);
            IEnumerable<string> names = variables.Select(v => v.Name);
            if (SortVariablesOrder == SortOrder.Ascending)
                names = names.OrderBy(n => n, StringComparer.OrdinalIgnoreCase);
            else if (SortVariablesOrder == SortOrder.Descending)
                names = names.OrderByDescending(n => n, StringComparer.OrdinalIgnoreCase);
            lstVariables.Items.Clear();
            lstVariables.Items.AddRange(names.ToArray());
        }

        public void AddRole(AddRoleParams role)
        {
            roles.Add(role);
            int top = (roles.Count - 1) * 70;
            string count = role.MinNumVars == role.MaxNumVars ? role.MinNumVars.ToString() : role.MinNumVars + "-" + role.MaxNumVars;
            pnlRoles.Controls.Add(new Label { Text = role.Name + " (" + count + ")", Location = new Point(0, top), Size = new Size(150, 16) });
            ListBox list = new ListBox { Name = role.Name, Location = new Point(0, top + 18), Size = new Size(150, 48) };
            list.SelectedIndexChanged += delegate { if (list.SelectedItem != null) cmbRoles.SelectedItem = role.Name; };
            pnlRoles.Controls.Add(list);
            roleLists[role.Name] = list;
            cmbRoles.Items.Add(role.Name);
            if (cmbRoles.SelectedIndex < 0)
                cmbRoles.SelectedIndex = 0;
        }

        /// <summary>Assigns a variable to a role, unless the role is full, already holds it, or a unique role forbids it.</summary>
        public void AssignVariable(string roleName, string varName)
        {
            AddRoleParams role = roles.First(r => r.Name == roleName);
            ListBox list = roleLists[roleName];
            bool elsewhere = roles.Any(r => r.Name != roleName && roleLists[r.Name].Items.Contains(varName) && (r.Unique || role.Unique));
            if (list.Items.Contains(varName) || list.Items.Count >= role.MaxNumVars || elsewhere ||
                !variables.Any(v => v.Name == varName))
                return;
            list.Items.Add(varName);
            if (VariableAssigned != null)
                VariableAssigned(this, new VariableAssignedEventArgs { RoleName = roleName, VarName = varName });
        }

        public void DeassignVariable(string roleName, string varName)
        {
            roleLists[roleName].Items.Remove(varName);
            if (VariableDeassigned != null)
                VariableDeassigned(this, new VariableDeassignedEventArgs { RoleName = roleName, VarName = varName });
        }

        public int GetNumberOfAssignedVariables(string roleName)
        {
            return roleLists[roleName].Items.Count;
        }
    }
}
