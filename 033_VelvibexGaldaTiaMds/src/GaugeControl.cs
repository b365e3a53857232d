/*
 * Shows a runtime variable on a half-circle dial that is redrawn whenever the variable changes.
 * Watch subscribes to the variable's value item and Unwatch unsubscribes, so at most one item is
 * watched at a time. Each value event only queues a repaint, and OnPaint reads the item's current
 * value and state. LoadConfig and SaveConfig move the variable, title and range through the
 * GaugeControl table, keyed by Guid. The context menu opens SelectVariable, which validates the
 * input before re-watching, or opens Delete.
 */
using System;
using System.Data;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Globalization;
using System.Linq;
using System.Windows.Forms;
using Velvibex.GaldaTia.GpClientIntf;
using Velvibex.GaldaTia.Mds.Common;
using Velvibex.GaldaTia.Types;

namespace Velvibex.GaldaTia.Mds
{
	/// <summary>
	/// A dial showing the live value of one runtime variable ("group:name") between a minimum and a maximum. Its
	/// context menu chooses the variable and the range, or deletes the gauge.
	/// </summary>
	public class GaugeControl : UserControl
	{
		readonly ApplicationIntf gp;
		/// <summary>
		/// Null while no "group:name" variable is watched; the dial then shows no needle.
		/// </summary>
		ValueItem item;
		string varName = "";
		string title = "";
		double minimum;
		/// <summary>
		/// Default range is 0 to 100 until a config or the dialog sets another.
		/// </summary>
		double maximum = 100;

		public Guid Guid { get; set; }
		public event EventHandler Deleted;

		public GaugeControl(ApplicationIntf gp)
		{
			this.gp = gp;
			// A new gauge gets a fresh Guid; LoadConfig replaces it with the saved one.
			Guid = Guid.NewGuid();
			DoubleBuffered = true;
			BackColor = Color.White;
			var menu = new ContextMenuStrip();
			menu.Items.Add("Select variable...", null, (s, e) => SelectVariable());
			menu.Items.Add("Delete gauge", null, (s, e) => Delete());
			ContextMenuStrip = menu;
		}

		public void LoadConfig(MdsConfigDb config, Guid guid)
		{
			var row = config.GaugeControl.FindByGuid(guid);
			Guid = row.Guid;
			title = row.Title ?? "";
			minimum = row.Minimum;
			maximum = row.Maximum;
			Watch(row.VarName ?? "");
		}

		public Guid SaveConfig(MdsConfigDb config)
		{
			config.GaugeControl.AddGaugeControlRow(Guid, varName, title, minimum, maximum);
			return Guid;
		}

		void Watch(string name)
		{
			// Drops the previous handler first; otherwise the old item would keep raising
			// repaints.
			Unwatch();
			varName = name;
			// Only a name with a group before the colon is subscribed: "grp:x" is watched, while
			// ":x" or "" leaves item null.
			if (varName.IndexOf(':') > 0)
			{
				item = gp.GetItemByNameGp(varName);
				item.OnValue += item_OnValue;
				item.Mode = ItemMode.SubOnChange;
			}
			Invalidate();
		}

		void Unwatch()
		{
			if (item == null) return;
			item.OnValue -= item_OnValue;
			item = null;
		}

		void item_OnValue(object sender, EventArgs e)
		{
			// BeginInvoke queues the repaint on the control's thread, whatever thread raises the
			// event; it needs a window handle, hence the check.
			if (IsHandleCreated) BeginInvoke((MethodInvoker)Invalidate);
		}

		/// <summary>Asks for the variable (from the runtime's list), a title and the range.</summary>
		void SelectVariable()
		{
			using (var form = new Form { Text = "Gauge", Size = new Size(360, 200), FormBorderStyle = FormBorderStyle.FixedDialog, StartPosition = FormStartPosition.CenterParent })
			{
				var names = new ComboBox { Left = 90, Top = 10, Width = 240, DropDownStyle = ComboBoxStyle.DropDown, Text = varName };
				DataTable items = gp.GetGroupItemsDataSet().Tables["Item"];
				// Offers every runtime item as "group:name", the form Watch accepts.
				names.Items.AddRange(items.Rows.Cast<DataRow>().Select(r => (object)(r["group"] + ":" + r["name"])).ToArray());
				var titleBox = new TextBox { Left = 90, Top = 40, Width = 240, Text = title };
				var minBox = new TextBox { Left = 90, Top = 70, Width = 90, Text = minimum.ToString(CultureInfo.CurrentCulture) };
				var maxBox = new TextBox { Left = 240, Top = 70, Width = 90, Text = maximum.ToString(CultureInfo.CurrentCulture) };
				var ok = new Button { Text = "OK", Left = 170, Top = 120, DialogResult = DialogResult.OK };
				var cancel = new Button { Text = "Cancel", Left = 255, Top = 120, DialogResult = DialogResult.Cancel };
				form.Controls.AddRange(new Control[] { new Label { Text = "Variable", Left = 10, Top = 13, AutoSize = true }, names,
					new Label { Text = "Title", Left = 10, Top = 43, AutoSize = true }, titleBox,
					new Label { Text = "Range", Left = 10, Top = 73, AutoSize = true }, minBox, new Label { Text = "to", Left = 200, Top = 73, AutoSize = true }, maxBox, ok, cancel });
				form.AcceptButton = ok;
				form.CancelButton = cancel;
				double min, max;
				if (form.ShowDialog(this) != DialogResult.OK)
					return;
				// Parses with the current culture, as the boxes were filled. A min of "10" with a
				// max of "5" is rejected, which keeps maximum minus minimum positive for OnPaint's
				// division.
				if (!double.TryParse(minBox.Text, out min) || !double.TryParse(maxBox.Text, out max) || min >= max)
				{
					MessageBox.Show(Resource.MBoxInvalidInput);
					return;
				}
				minimum = min;
				maximum = max;
				title = titleBox.Text;
				Watch(names.Text);
			}
		}

		void Delete()
		{
			// Dispose unsubscribes through Dispose(bool); Deleted then lets the owner drop the
			// gauge.
			Dispose();
			if (Deleted != null)
				Deleted(this, EventArgs.Empty);
		}

		protected override void OnPaint(PaintEventArgs e)
		{
			base.OnPaint(e);
			var g = e.Graphics;
			g.SmoothingMode = SmoothingMode.AntiAlias;
			// The diameter is the smaller of the width minus 20 and twice the height minus 50, but
			// at least 20: a 220x150 control gives min(200, 200) = 200. Starting at 180° and
			// sweeping 180° draws the upper half.
			int size = Math.Max(20, Math.Min(Width - 20, (Height - 50) * 2));
			var dial = new Rectangle((Width - size) / 2, 25, size, size);
			using (var pen = new Pen(Color.Gray, 6))
				g.DrawArc(pen, dial, 180, 180);
			g.DrawString(title != "" ? title : varName, Font, Brushes.Black, 5, 5);
			var center = new PointF(dial.X + size / 2f, dial.Y + size / 2f);
			g.DrawString(minimum.ToString("0.##"), Font, Brushes.Black, dial.Left, center.Y + 4);
			string maxText = maximum.ToString("0.##");
			g.DrawString(maxText, Font, Brushes.Black, dial.Right - g.MeasureString(maxText, Font).Width, center.Y + 4);
			// Without an item, or while its state is Invalid, only the frame and labels are drawn.
			object value = item == null || (item.State & ItemState.Invalid) == ItemState.Invalid ? null : item.Value;
			if (value == null)
				return;
			double v;
			try { v = Convert.ToDouble(value, CultureInfo.InvariantCulture); }
			catch (FormatException) { return; }
			// rel is clamped to 0..1 and mapped onto π..0. For the range 0..100 and a value of 25:
			// rel = 0.25, and the angle is 0.75π (135°), so the needle points up and to the left.
			// Y is subtracted because screen y grows downward.
			double rel = Math.Max(0, Math.Min(1, (v - minimum) / (maximum - minimum)));
			double angle = Math.PI * (1 - rel);
			using (var needle = new Pen(Color.Red, 3))
				g.DrawLine(needle, center, new PointF(center.X + (float)(Math.Cos(angle) * size / 2 * 0.9), center.Y - (float)(Math.Sin(angle) * size / 2 * 0.9)));
			string text = v.ToString("0.###");
			g.DrawString(text, Font, Brushes.Black, center.X - g.MeasureString(text, Font).Width / 2, center.Y + 4);
		}

		protected override void Dispose(bool disposing)
		{
			// Unsubscribes only on an explicit dispose, not from the finalizer path.
			if (disposing) Unwatch();
			base.Dispose(disposing);
		}
	}
}
