using System;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using SeldaRio.BatchXpert.User.Login;

namespace SeldaRio.BatchXpert.User.Administration
{
    /// <summary>
    /// Edits the users of the user database (name, password, roles) and the roles (name, rights). Saving needs the
    /// right USER.EDIT_USERS or USER.EDIT_ROLES, except while the database holds no user yet (the first user is set up).
    /// </summary>
    public class UserAdministationDialog : Form
    {
        private readonly UserConfig _UserConfig;
        private readonly TabControl _Tabs = new TabControl { Dock = DockStyle.Fill };
        private readonly TabPage _UserPage = new TabPage("Users");
        private readonly TabPage _RolePage = new TabPage("Roles");
        private readonly BindingSource _Users = new BindingSource();
        private readonly BindingSource _Roles = new BindingSource();
        private bool _FirstUser;

        public UserAdministationDialog(UserConfig UserConfig)
        {
            _UserConfig = UserConfig;
            _UserConfig.Load();
            _FirstUser = _UserConfig.Users.Rows.Count == 0;
            Text = "User administration";
            StartPosition = FormStartPosition.CenterParent;
            ClientSize = new Size(640, 420);

            _Users.DataSource = _UserConfig.DataSet;
            _Users.DataMember = "U_USER";
            // the DataSource property, not the constructor: only the property makes Mono's BindingSource follow the current user
            var userRoles = new BindingSource { DataSource = _Users, DataMember = "U_USER_U_USER_ROLE" };
            var roleColumn = new DataGridViewComboBoxColumn { CellTemplate = new RoleCell(), DataPropertyName = "U_ROLE_ID", HeaderText = "Role", DataSource = _UserConfig.Roles, ValueMember = "ID", DisplayMember = "NAME", AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill };
            var setPassword = new Button { Text = "Set password...", Dock = DockStyle.Bottom };
            setPassword.Click += (s, e) => SetPassword();
            _UserPage.Controls.Add(Split(Grid(_Users, new DataGridViewTextBoxColumn { DataPropertyName = "USER_NAME", HeaderText = "User name", AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill }),
                Grid(userRoles, roleColumn)));
            _UserPage.Controls.Add(setPassword);

            _Roles.DataSource = _UserConfig.DataSet;
            _Roles.DataMember = "U_ROLE";
            var roleRights = new BindingSource { DataSource = _Roles, DataMember = "U_ROLE_U_ROLE_RIGHT" };
            _RolePage.Controls.Add(Split(Grid(_Roles, new DataGridViewTextBoxColumn { DataPropertyName = "NAME", HeaderText = "Role", AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill }),
                Grid(roleRights, new DataGridViewTextBoxColumn { DataPropertyName = "RIGHT_NAME", HeaderText = "Right", AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill })));

            _Tabs.TabPages.Add(_UserPage);
            _Tabs.TabPages.Add(_RolePage);
            var buttons = new FlowLayoutPanel { Dock = DockStyle.Bottom, FlowDirection = FlowDirection.RightToLeft, Height = 35 };
            var ok = new Button { Text = "OK" };
            var cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel };
            ok.Click += (s, e) => SaveAndClose();
            buttons.Controls.AddRange(new Control[] { cancel, ok });
            Controls.Add(_Tabs);
            Controls.Add(buttons);
            CancelButton = cancel;
        }

        private static Control Grid(BindingSource Source, DataGridViewColumn Column)
        {
            // New rows come from the navigator's add button, not from the grid's own new row: under Mono that row
            // cancels a typed row as the next one starts and, in an empty list, adds a blank row besides.
            var grid = new DataGridView { Dock = DockStyle.Fill, AutoGenerateColumns = false, AllowUserToAddRows = false, DataSource = Source };
            // a new row joins its table when its cell is written (the dialog ends only the user and role lists' edits);
            // Mono's list then reports it as added a second time, and its grid shows it once only after a reset (a new
            // row's only: a reset while Enter or Tab moves on to the next row throws in Mono's grid)
            grid.CellEndEdit += (s, e) => { bool added = ((DataRowView)Source.Current).IsNew; Source.EndEdit(); if (added) Source.ResetBindings(false); };
            // a sorted list moves an edited row away, and Mono's grid then writes into the row that took its place
            Column.SortMode = DataGridViewColumnSortMode.NotSortable;
            grid.Columns.Add(Column);
            // a role's rights or a user's roles start as an empty stand-in list while no role or user exists, and Mono's
            // grid binds its column only when its data source is set
            Source.ListChanged += (s, e) =>
            {
                if (e.ListChangedType == ListChangedType.PropertyDescriptorChanged)
                {
                    grid.DataSource = null;
                    grid.DataSource = Source;
                }
            };
            var panel = new Panel { Dock = DockStyle.Fill };
            panel.Controls.Add(grid);
            var navigator = new BindingNavigator(Source) { Dock = DockStyle.Top };
            foreach (ToolStripItem item in navigator.Items)
                item.Visible = item == navigator.AddNewItem || item == navigator.DeleteItem;
            panel.Controls.Add(navigator);
            return panel;
        }

        /// <summary>
        /// A role chosen by its name: Mono's combo cell shows the stored ID and reads the chosen name back as an ID.
        /// </summary>
        private class RoleCell : DataGridViewComboBoxCell
        {
            protected override object GetFormattedValue(object value, int rowIndex, ref DataGridViewCellStyle cellStyle, TypeConverter valueTypeConverter, TypeConverter formattedValueTypeConverter, DataGridViewDataErrorContexts context)
            {
                foreach (DataRow role in ((DataTable)DataSource).Select())
                    if (Equals(role["ID"], value))
                        return role["NAME"];
                return base.GetFormattedValue(value, rowIndex, ref cellStyle, valueTypeConverter, formattedValueTypeConverter, context);
            }

            public override object ParseFormattedValue(object formattedValue, DataGridViewCellStyle cellStyle, TypeConverter formattedValueTypeConverter, TypeConverter valueTypeConverter)
            {
                foreach (DataRow role in ((DataTable)DataSource).Select())
                    if (Equals(role["NAME"], formattedValue))
                        return role["ID"];
                return base.ParseFormattedValue(formattedValue, cellStyle, formattedValueTypeConverter, valueTypeConverter);
            }
        }

        private static SplitContainer Split(Control Left, Control Right)
        {
            var split = new SplitContainer { Dock = DockStyle.Fill };
            split.Panel1.Controls.Add(Left);
            split.Panel2.Controls.Add(Right);
            return split;
        }

        public void ShowUserEditor()
        {
            _Tabs.SelectedTab = _UserPage;
        }

        public void ShowRoleEditor()
        {
            _Tabs.SelectedTab = _RolePage;
        }

        private void SetPassword()
        {
            var user = _Users.Current as System.Data.DataRowView;
            if (user == null)
                return;
            using (var dlg = new Form { Text = "Set password", FormBorderStyle = FormBorderStyle.FixedDialog, StartPosition = FormStartPosition.CenterParent, ClientSize = new Size(260, 75), MinimizeBox = false, MaximizeBox = false })
            {
                var password = new TextBox { Left = 12, Top = 12, Width = 236, UseSystemPasswordChar = true };
                var ok = new Button { Text = "OK", DialogResult = DialogResult.OK, Left = 173, Top = 42 };
                dlg.Controls.AddRange(new Control[] { password, ok });
                dlg.AcceptButton = ok;
                if (dlg.ShowDialog(this) == DialogResult.OK && password.Text.Length > 0)
                {
                    user.EndEdit();
                    UserConfig.SetPassword(user.Row, password.Text);
                }
            }
        }

        private void SaveAndClose()
        {
            Validate();
            _Users.EndEdit();
            _Roles.EndEdit();
            string right = _Tabs.SelectedTab == _UserPage ? "USER.EDIT_USERS" : "USER.EDIT_ROLES";
            if (!_FirstUser && !LoginManager.Instance.CheckUserRightWithDialog(right))
                return;
            _UserConfig.Save();
            DialogResult = DialogResult.OK;
        }
    }
}
