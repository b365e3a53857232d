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
            var table = new TableLayoutPanel { ColumnCount = 2, Dock = DockStyle.Left, AutoSize = true };
            for (int i = 0; i < Columns.Length; i++)
            {
                string column = Columns[i];
                if (!row.Table.Columns.Contains(column)) continue;
                var text = new TextBox { Width = 200, ReadOnly = readOnly };
                text.DataBindings.Add("Text", bindingSource, column, true);
                table.Controls.Add(new Label { Text = Captions[i], AutoSize = true, Anchor = AnchorStyles.Left });
                table.Controls.Add(text);
            }
            Controls.Add(table);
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
