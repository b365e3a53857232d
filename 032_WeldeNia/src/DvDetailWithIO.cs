using System.Data;
using System.Windows.Forms;

namespace WeldeNia
{
    /// <summary>The IO addresses of a control module row (IO_ADRESS, STATION_ADRESS, STATION_NAME) as text boxes.</summary>
    internal class IoAddressBox : GroupBox
    {
        private static readonly string[] Columns = { "IO_ADRESS", "STATION_ADRESS", "STATION_NAME" };
        private static readonly string[] Captions = { "IO address", "Station address", "Station name" };
        private readonly BindingSource bindingSource = new BindingSource();

        public IoAddressBox()
        {
            Text = "IO";
            Dock = DockStyle.Top;
            Height = 110;
        }

        public void Bind(DataRow row, bool readOnly)
        {
            bindingSource.DataSource = row;
            // The boxes are placed before they are bound: Mono binds a box when the binding is added or when its parent
            // gets a binding context, and this group may have its context already (the actuator view's designer).
            var table = new TableLayoutPanel { ColumnCount = 2, Dock = DockStyle.Left, AutoSize = true };
            Controls.Add(table);
            for (int i = 0; i < Columns.Length; i++)
            {
                string column = Columns[i];
                if (!row.Table.Columns.Contains(column)) continue;
                var text = new TextBox { Width = 200, ReadOnly = readOnly };
                table.Controls.Add(new Label { Text = Captions[i], AutoSize = true, Anchor = AnchorStyles.Left });
                table.Controls.Add(text);
                text.DataBindings.Add("Text", bindingSource, column, true);
            }
        }

        public void EndEdit()
        {
            bindingSource.EndEdit();
        }
    }

    /// <summary>A digital control module with its IO addresses.</summary>
    public class DvDetailDigitalWithIO : DvDetailDigital
    {
        /// <summary>The IO group in panel1 (derived views add their own IO fields to it).</summary>
        protected GroupBox groupBox4 = new IoAddressBox();

        public DvDetailDigitalWithIO()
        {
            panel1.Controls.Add(groupBox4);
        }

        public override void Init(CustomTreeNode node)
        {
            base.Init(node);
            ((IoAddressBox)groupBox4).Bind(node.Row, ReadOnly);
        }

        public override void SaveChanges()
        {
            base.SaveChanges();
            ((IoAddressBox)groupBox4).EndEdit();
        }
    }

    /// <summary>An analog control module with its IO addresses.</summary>
    public class DvDetailAnalogWithIO : DvDetailAnalog
    {
        private readonly IoAddressBox io = new IoAddressBox();

        public DvDetailAnalogWithIO()
        {
            panel1.Controls.Add(io);
        }

        public override void Init(CustomTreeNode node)
        {
            base.Init(node);
            io.Bind(node.Row, ReadOnly);
        }

        public override void SaveChanges()
        {
            base.SaveChanges();
            io.EndEdit();
        }
    }
}
