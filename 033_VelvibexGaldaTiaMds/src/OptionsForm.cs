/*
 * Shows the chart options in a modal dialog. The caller sets the internal fields, OnShown copies
 * them into the controls, and the OK handler copies the controls back into the fields. After
 * Cancel, the fields keep the values the caller set. The chart editor button opens a property grid
 * on the live chart. The reset button calls the owner's deleteTemplate delegate. Both buttons act
 * at once, whether or not the dialog ends with OK, and they set or clear hasUsedEditor.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Steema.TeeChart;
using Velvibex.GaldaTia.Mds.Common;

namespace Velvibex.GaldaTia.Mds
{
	/// <summary>
	/// The chart's options: title, refresh time, legend width and check boxes, annotation, where new value axes go and
	/// whether they draw a grid, immediate drawing; the chart editor (a property grid on the chart) and the removal
	/// of the saved chart template. The caller reads the public fields after OK.
	/// </summary>
	internal class OptionsForm : Form
	{
		/// <summary>
		/// These defaults stand until the caller assigns its own values before showing the form.
		/// </summary>
		internal string title = "";
		internal double refreshTime = 500;
		internal int legendWidth = 150;
		internal bool hasLegendCheckBoxes = true;
		internal bool hasAnnotation;
		internal AxesPosition defaultAxesPosition = AxesPosition.Left;
		internal bool defaultAxesGrid = true;
		internal bool drawPointsImmediatly;
		/// <summary>
		/// Set when the chart editor was opened, and cleared again by the layout reset.
		/// </summary>
		internal bool hasUsedEditor;
		internal Button tChartSettingsButton;

		readonly TChart tChart;
		/// <summary>
		/// Supplied by the owner, so the form needs no knowledge of where the template is kept.
		/// </summary>
		readonly Action deleteTemplate;
		readonly TextBox titleTextBox = new TextBox();
		/// <summary>
		/// The refresh time ranges from 50 to 60000 ms, in steps of 100.
		/// </summary>
		readonly NumericUpDown refreshNumeric = new NumericUpDown { Minimum = 50, Maximum = 60000, Increment = 100 };
		readonly NumericUpDown legendNumeric = new NumericUpDown { Minimum = 0, Maximum = 1000 };
		readonly CheckBox checkBoxesCheckBox = new CheckBox { Text = "Legend with check boxes", AutoSize = true };
		readonly CheckBox annotationCheckBox = new CheckBox { Text = "Annotation", AutoSize = true };
		readonly ComboBox axesComboBox = new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList };
		readonly CheckBox gridCheckBox = new CheckBox { Text = "Grid on new axes", AutoSize = true };
		readonly CheckBox immediateCheckBox = new CheckBox { Text = "Draw points immediately", AutoSize = true };

		internal OptionsForm(TChart tChart, Action deleteTemplate)
		{
			this.tChart = tChart;
			this.deleteTemplate = deleteTemplate;
			Text = "Options";
			FormBorderStyle = FormBorderStyle.FixedDialog;
			MaximizeBox = MinimizeBox = false;
			StartPosition = FormStartPosition.CenterParent;
			ClientSize = new Size(360, 330);
			// The items are boxed enum values, so SelectedItem can be cast straight back in
			// okButton_Click and matched by equality in OnShown.
			axesComboBox.Items.AddRange(new object[] { AxesPosition.Left, AxesPosition.Right });

			tChartSettingsButton = new Button { Text = "Chart editor...", AutoSize = true };
			tChartSettingsButton.Click += tChartSettingsButton_Click;
			var deleteTemplateButton = new Button { Text = "Reset chart layout", AutoSize = true };
			deleteTemplateButton.Click += deleteTemplateButton_Click;
			var okButton = new Button { Text = "OK", DialogResult = DialogResult.OK };
			var cancelButton = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel };
			// The Click handler runs before ShowDialog returns OK, so the fields are up to date
			// when the caller reads them.
			okButton.Click += okButton_Click;
			AcceptButton = okButton;
			CancelButton = cancelButton;

			var table = new TableLayoutPanel { Dock = DockStyle.Fill, ColumnCount = 2, Padding = new Padding(8) };
			// Each call fills one row of the two-column table, with the label on the left and the
			// control on the right. An empty label keeps check boxes and buttons in the right
			// column.
			Action<string, Control> row = (label, control) =>
			{
				table.Controls.Add(new Label { Text = label, AutoSize = true, Anchor = AnchorStyles.Left });
				table.Controls.Add(control);
			};
			row("Title", titleTextBox);
			row("Refresh time (ms)", refreshNumeric);
			row("Legend width (0 = none)", legendNumeric);
			row("New axes", axesComboBox);
			row("", checkBoxesCheckBox);
			row("", annotationCheckBox);
			row("", gridCheckBox);
			row("", immediateCheckBox);
			row("", tChartSettingsButton);
			row("", deleteTemplateButton);
			var buttons = new FlowLayoutPanel { FlowDirection = FlowDirection.RightToLeft, Dock = DockStyle.Bottom, Height = 36 };
			buttons.Controls.Add(cancelButton);
			buttons.Controls.Add(okButton);
			// The Fill table is added first, so the Bottom button panel is docked before it and
			// the table takes only the remaining space.
			Controls.Add(table);
			Controls.Add(buttons);
		}

		/// <summary>
		/// The values are copied here rather than in the constructor, because the caller assigns
		/// the fields after construction.
		/// </summary>
		protected override void OnShown(EventArgs e)
		{
			base.OnShown(e);
			titleTextBox.Text = title;
			// The value is clamped because NumericUpDown throws outside its Minimum and Maximum: a
			// refreshTime of 20 shows as 50, and 100000 shows as 60000.
			refreshNumeric.Value = Math.Max(refreshNumeric.Minimum, Math.Min(refreshNumeric.Maximum, (decimal)refreshTime));
			legendNumeric.Value = Math.Max(legendNumeric.Minimum, Math.Min(legendNumeric.Maximum, legendWidth));
			checkBoxesCheckBox.Checked = hasLegendCheckBoxes;
			annotationCheckBox.Checked = hasAnnotation;
			axesComboBox.SelectedItem = defaultAxesPosition;
			gridCheckBox.Checked = defaultAxesGrid;
			immediateCheckBox.Checked = drawPointsImmediatly;
		}

		void okButton_Click(object sender, EventArgs e)
		{
			title = titleTextBox.Text;
			refreshTime = (double)refreshNumeric.Value;
			legendWidth = (int)legendNumeric.Value;
			hasLegendCheckBoxes = checkBoxesCheckBox.Checked;
			hasAnnotation = annotationCheckBox.Checked;
			defaultAxesPosition = (AxesPosition)axesComboBox.SelectedItem;
			defaultAxesGrid = gridCheckBox.Checked;
			drawPointsImmediatly = immediateCheckBox.Checked;
		}

		/// <summary>Edits the chart's own properties; the chart is then saved as a template with the layout.</summary>
		void tChartSettingsButton_Click(object sender, EventArgs e)
		{
			// Asks for confirmation first; Cancel leaves the chart untouched.
			if (MessageBox.Show(Resource.MBoxTChartEdit, Text, MessageBoxButtons.OKCancel) != DialogResult.OK)
				return;
			using (var editor = new Form { Text = tChartSettingsButton.Text, Size = new Size(420, 560), StartPosition = FormStartPosition.CenterParent })
			{
				// The grid edits the chart object itself, so the changes take effect at once and
				// remain even if the Options dialog is cancelled.
				editor.Controls.Add(new PropertyGrid { Dock = DockStyle.Fill, SelectedObject = tChart });
				editor.ShowDialog(this);
			}
			hasUsedEditor = true;
			// Redraws the chart with the edited properties.
			tChart.Refresh();
		}

		void deleteTemplateButton_Click(object sender, EventArgs e)
		{
			if (MessageBox.Show(Resource.MBoxDeleteTChartConfig, Text, MessageBoxButtons.YesNo) != DialogResult.Yes)
				return;
			// Clears the flag after the delegate has run, so the state reads as if the editor had
			// not been used.
			deleteTemplate();
			hasUsedEditor = false;
		}
	}
}
