using System;
using System.Linq;
using System.Windows.Forms;
using SeldaRio.BatchXpert.User.Administration;
using TestSupport;
using Xunit;

namespace SeldaRio.Tests
{
    /// <summary>The user administration dialog on the user tables of a Material database in the SQL Server stand-in.</summary>
    public class UserAdministrationTests : IDisposable
    {
        private readonly SqlStandIn _Sql = new SqlStandIn();

        public void Dispose()
        {
            _Sql.Dispose();
        }

        /// <summary>the grid bound to the table or relation, and the navigator above it</summary>
        private static DataGridView Grid(Control parent, string dataMember)
        {
            foreach (Control control in parent.Controls)
            {
                var grid = control as DataGridView;
                if (grid != null && ((BindingSource)grid.DataSource).DataMember == dataMember)
                    return grid;
                grid = Grid(control, dataMember);
                if (grid != null)
                    return grid;
            }
            return null;
        }

        /// <summary>Adds a row with the grid's navigator and enters the text (or chooses the item) in its cell.</summary>
        private static void AddRow(Control dialog, string dataMember, string text)
        {
            DataGridView grid = Grid(dialog, dataMember);
            grid.Parent.Controls.OfType<BindingNavigator>().Single().AddNewItem.PerformClick();
            grid.CurrentCell = grid.Rows[grid.Rows.Count - 1].Cells[0];
            grid.BeginEdit(true);
            var combo = grid.EditingControl as ComboBox;
            if (combo != null)
                combo.SelectedIndex = combo.FindStringExact(text);
            else
                grid.EditingControl.Text = text;
            grid.EndEdit();
        }

        [Fact]
        public void NewUserAndRole_AreSavedWithTheirRoleAndRights()
        {
            _Sql.CreateDatabases("Material");
            _Sql.Execute("Material", "INSERT INTO U_ROLE (ID, NAME) VALUES (1, 'Viewers')");
            using (var dialog = new UserAdministationDialog(new UserConfig(_Sql.ConnectionString("Material"))))
            {
                dialog.ShowRoleEditor();
                dialog.Show();
                AddRow(dialog, "U_ROLE", "Brewers");
                AddRow(dialog, "U_ROLE_U_ROLE_RIGHT", "MAT.EDIT_MATERIAL");
                AddRow(dialog, "U_ROLE_U_ROLE_RIGHT", "MAT.ADD_SUPPLIER");
                dialog.ShowUserEditor();
                AddRow(dialog, "U_USER", "carol");
                AddRow(dialog, "U_USER_U_USER_ROLE", "Brewers");
                dialog.Controls.OfType<FlowLayoutPanel>().Single().Controls.OfType<Button>().Single(b => b.Text == "OK").PerformClick();
            }

            Assert.Equal("Brewers", _Sql.Scalar("Material", "SELECT NAME FROM U_ROLE WHERE ID = (SELECT U_ROLE_ID FROM U_USER_ROLE WHERE U_USER_ID = (SELECT ID FROM U_USER WHERE USER_NAME = @p0))", "carol"));
            Assert.Equal(2, Convert.ToInt32(_Sql.Scalar("Material", "SELECT COUNT(*) FROM U_ROLE_RIGHT WHERE U_ROLE_ID = (SELECT ID FROM U_ROLE WHERE NAME = @p0)", "Brewers")));
        }

        [Fact]
        public void RoleThatIsNotTheLast_IsRenamedAsTheGridMovesOn()
        {
            _Sql.CreateDatabases("Material");
            _Sql.Execute("Material", "INSERT INTO U_ROLE (ID, NAME) VALUES (1, 'Keepers'), (2, 'Viewers')");
            using (var dialog = new UserAdministationDialog(new UserConfig(_Sql.ConnectionString("Material"))))
            {
                dialog.ShowRoleEditor();
                dialog.Show();
                DataGridView grid = Grid(dialog, "U_ROLE");
                grid.CurrentCell = grid.Rows[0].Cells[0];
                grid.BeginEdit(true);
                grid.EditingControl.Text = "KeepersZ";
                grid.CurrentCell = grid.Rows[1].Cells[0]; // on to the next row, as Enter or Tab moves
                dialog.Controls.OfType<FlowLayoutPanel>().Single().Controls.OfType<Button>().Single(b => b.Text == "OK").PerformClick();
            }

            Assert.Equal("KeepersZ", _Sql.Scalar("Material", "SELECT NAME FROM U_ROLE WHERE ID = @p0", 1));
        }
    }
}
