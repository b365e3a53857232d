/*
 * Shows live and historical time-series values for the selected variables in a TeeChart chart
 * hosted in a user control. A timer keeps the bottom time axis ending just after "now" unless the
 * chart is paused. A current-value provider and one historical provider per archive push points
 * through events that marshal onto the UI thread and hold tChartLock. Navigation, zoom, the date
 * pickers and the time span box move the bottom axis; UpdateSeries then compares the new range
 * with the last requested one (oldAxisMin/oldAxisMax), trims points and asks RequestData only for
 * the uncovered part. A cleanup timer thins stored points per pixel column, and
 * LoadConfig/SaveConfig round-trip the layout, selection and custom spans through a config dataset
 * plus a template file named after the chart Guid.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Steema.TeeChart.Tools;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.IO;
using System.Linq;
using System.Threading;
using System.Reflection;
using System.Data;
using System.Runtime.InteropServices;
using Steema.TeeChart.Drawing;
using Steema.TeeChart;
using Steema.TeeChart.Styles;
using System.Timers;
using Velvibex.GaldaTia.Mds.Common;
using Microsoft.Win32;

namespace Velvibex.GaldaTia.Mds
{
	/// <summary>
	/// Represents a control that is able to display an interactive chart for data from one or
	/// more artefacts within a measurement.
	/// </summary>
	public partial class ChartControl : UserControl
	{
		#region Static Members

        /// <summary>
        /// One dialog instance is shared by every chart; its result replaces the static
        /// customTimeSpans, so an edit in one chart changes the span list of all charts.
        /// </summary>
        private static readonly CustomTimeSpanForm timeSpanForm;
        /// <summary>
        /// Read once when the class is initialized; timeSpanComboBox_MouseUp compares the gap
        /// between two releases against it to detect a double click by hand.
        /// </summary>
        private static TimeSpan systemdoubleClickTime = TimeSpan.FromMilliseconds((double)SystemInformation.DoubleClickTime);
        /// <summary>
        /// Static and shared by all charts. Keys are either resource names, shown localized when a
        /// resource exists, or user labels; LoadConfig may clear and refill it.
        /// </summary>
        internal static readonly Dictionary<string, TimeSpan> customTimeSpans;

        /// <summary>
        /// Seeds five default spans keyed by resource names. A "month" is fixed at 31 days here,
        /// whatever the calendar month.
        /// </summary>
        static ChartControl()
        {
            timeSpanForm = new CustomTimeSpanForm();
            customTimeSpans = new Dictionary<string, TimeSpan>();
            customTimeSpans.Add("TimeSpanMinute", new TimeSpan(0, 1, 0));
            customTimeSpans.Add("TimeSpanHour", new TimeSpan(1, 0, 0));
            customTimeSpans.Add("TimeSpanDay", new TimeSpan(1, 0, 0, 0));
            customTimeSpans.Add("TimeSpanWeek", new TimeSpan(7, 0, 0, 0));
            customTimeSpans.Add("TimeSpanMonth", new TimeSpan(31, 0, 0, 0));
        }

		#endregion

		/// <summary>
		/// Besides identifying the chart, the Guid is the file name of the chart template under the
		/// config path (LoadConfig, SaveConfig and the delete callback given to optionsForm all
		/// combine it with that path).
		/// </summary>
		public Guid Guid
        {
            get { return guid; }
            set { guid = value; }
        }

        /// <summary>
        /// Only readable here; LoadConfig and the options dialog are the only places that set the
        /// backing field.
        /// </summary>
        public string Title
        {
            get { return title; }
        }

		/// <summary>
		/// Forwards to the options form's flag; while it is true, SaveConfig writes a chart
		/// template file even if none existed before.
		/// </summary>
		public bool HasTChartConfigChanges
        {
            get { return optionsForm.hasUsedEditor; }
            set { optionsForm.hasUsedEditor = value; }
        }

		#region private fields

		private const int MAX_POINTS_PER_SERIES = 2000;

		private Guid guid;

        /// <summary>
        /// While true, refreshTimer_Elapsed leaves the bottom axis where the user put it; Play and
        /// Pause are the only methods that flip it.
        /// </summary>
        private bool paused;
        /// <summary>
        /// Width of the visible time window, 10 minutes by default. The refresh timer keeps the
        /// axis at this width; the combo box, the date pickers and zooming change it through
        /// UpdateTimeSpanControl.
        /// </summary>
        private TimeSpan timeSpan = new TimeSpan(TimeSpan.TicksPerMinute * 10);
        /// <summary>
        /// Holds one provider per archive that has at least one selected variable; InitSeries
        /// disposes and rebuilds the list.
        /// </summary>
        private List<HistoricalDataProvider> historicalDataProviders = new List<HistoricalDataProvider>(10);
        /// <summary>
        /// Each entry links a selected variable to its series through SeriesIndex; InitSeries
        /// replaces the list with a new one on every rebuild.
        /// </summary>
        private List<VariableInfo> varInfos = new List<VariableInfo>(10);
        /// <summary>
        /// Guards series point lists and axis ranges, which are touched by the UI thread,
        /// thread-pool requests and both timers. Monitor locks are reentrant, so nested locks taken
        /// by the same thread, as in UpdateSeries, do not block.
        /// </summary>
        private readonly object tChartLock = new object();
        /// <summary>
        /// Only protects the check-and-set of isInAfterDraw; the drawing itself runs outside this
        /// lock.
        /// </summary>
        private readonly object afterDrawLock = new object();
        /// <summary>
        /// The bottom-axis range data was last requested for. double.MaxValue for both means
        /// nothing is loaded: the width is then 0, so UpdateSeries falls into the branch where the
        /// new maximum is at or below oldAxisMin and requests the full range.
        /// </summary>
        private double oldAxisMin = double.MaxValue;
        private double oldAxisMax = double.MaxValue;
        /// <summary>
        /// The first current value after InitSeries triggers UpdateSeries and PositionAxes, so
        /// history for the new series is loaded once live data starts.
        /// </summary>
        private bool isFirstAdd = true;
        private DateTimePicker dateTimePicker1;
        private DateTimePicker dateTimePicker2;
        private ToolStripButton dateTimeApplyToolStripButton;
        /// <summary>
        /// Axis ranges saved when zooming starts; tChart1_UndoneZoom restores them in insertion
        /// order and clears the list.
        /// </summary>
        private LinkedList<SavedAxisMinMax> originalAxesMinMax = new LinkedList<SavedAxisMinMax>();
        /// <summary>
        /// A snapshot of one axis. It keeps a reference to the axis itself, so Restore still writes
        /// back into that axis even when called on a copy of the struct, as happens in a foreach
        /// loop.
        /// </summary>
        private struct SavedAxisMinMax
        {
            public Axis Axis { get; set; }
            public double Min { get; set; }
            public double Max { get; set; }
            public bool AutoMin { get; set; }
            public bool AutoMax { get; set; }

            public SavedAxisMinMax(Axis axis)
                : this()
            {
                this.Axis = axis;
                this.Min = axis.Minimum;
                this.Max = axis.Maximum;
                this.AutoMin = axis.AutomaticMinimum;
                this.AutoMax = axis.AutomaticMaximum;
            }

            /// <summary>
            /// Puts back the saved range first and then the automatic flags, so the axis ends up
            /// with both the old limits and the old auto-scaling setting.
            /// </summary>
            public void Restore()
            {
                Axis.SetMinMax(Min, Max);
                Axis.AutomaticMinimum = AutoMin;
                Axis.AutomaticMaximum = AutoMax;
            }
        }
        /// <summary>
        /// A vertical cursor that follows the mouse. It stays inactive until the crosshairs button
        /// is checked; while active, the legend shows interpolated values at the cursor and the
        /// header shows the cursor time.
        /// </summary>
        private CursorTool cursorTool;
        private Steema.TeeChart.Tools.Annotation annotationTool;
        /// <summary>
        /// A System.Timers timer, so Elapsed runs on a thread-pool thread; the handler marshals to
        /// the UI thread and adapts Interval to how long a refresh actually takes.
        /// </summary>
        private System.Timers.Timer refreshTimer = new System.Timers.Timer(500); // ms
        /// <summary>
        /// Every 60 seconds cleanUpTimer_Elapsed thins the stored points to a few per pixel column.
        /// </summary>
        private System.Timers.Timer cleanUpTimer = new System.Timers.Timer(60000); // ms
        private Random rnd = new Random();
        /// <summary>
        /// Cleared whenever a point is added and set again by tChart1_AfterDraw; Application_Idle
        /// uses it to repaint only when new points are pending.
        /// </summary>
        private volatile bool allPointsDrawn = true;
        private CurrentDataProvider currentDataProvider;
        private VarSelectionForm varSelectionForm;
        private OptionsForm optionsForm;
        private FileChangedListener fileChangedListener;
        private DataSet mrsConfig;
        private string title = "";
        /// <summary>
        /// Counts RequestData work items in flight, changed with Interlocked; the loading image
        /// stays visible while it is above zero.
        /// </summary>
        private int hdRequestCount;
        /// <summary>
        /// True from the first zoom step until the zoom is undone, so axis ranges are saved only
        /// once per zoom session.
        /// </summary>
        private bool isZoomed;
        /// <summary>
        /// Stops tChart1_AfterDraw from running again while it is already drawing.
        /// </summary>
        private bool isInAfterDraw;
        /// <summary>
        /// True when LoadConfig found a template file; the options dialog then leaves axis side and
        /// grid alone because the template defines them.
        /// </summary>
        private bool useTChartConfig;
        private Rights rights;
        /// <summary>
        /// Set before the UI-thread refresh starts and cleared in finally, so timer ticks that
        /// arrive during a refresh are skipped instead of queuing up.
        /// </summary>
        private volatile bool refreshing;
        /// <summary>
        /// Allows only one seek loop at a time, whichever seek button started it.
        /// </summary>
        private volatile bool isSeeking;
        /// <summary>
        /// Set by the public Dispose; RequestData stops calling providers once it is true, and
        /// Dispose(bool) uses it to decide whether to run the public Dispose first.
        /// </summary>
        private volatile bool isDisposed;

        /// <summary>
        /// Maps each variable Guid to its Record flag as read from mrsConfig.xml;
        /// UpdateRecordingStates compares varInfos against it.
        /// </summary>
        private SortedList<Guid, bool> recordingStates = new SortedList<Guid, bool>(100);
        /// <summary>
        /// A single tooltip shown by hand above toolbar items, because every strip has
        /// ShowItemToolTips turned off.
        /// </summary>
        private readonly ToolTip currentToolTip = new ToolTip();

        #endregion

		#region Ctors 

		/// <summary>
		/// InitializeComponent must come first: everything below uses the controls the designer
		/// creates.
		/// </summary>
		public ChartControl(string configPath)
		{
			InitializeComponent();

			// Make this entry visible in HKLM to mark this system as a development environment:
			bool isDev = false;
			// Only an integer value of 1 shows the dump button; a missing value returns the
			// default 0 and, like any other value, keeps the button hidden.
			object value = Registry.GetValue("HKEY_LOCAL_MACHINE\\SOFTWARE\\VELVIBEX\\GaldaTia\\8.9\\Module\\MeasurementView", "DumpDebugDataEnabled", 0);
			if (value is Int32 && ((Int32)value) == 1) isDev = true;

			dumpToolStripButton.Visible = isDev;

			guid = Guid.NewGuid();
			// The search starts at Length - 2, so one trailing backslash is skipped: "C:\cfg\sub\"
			// and "C:\cfg\sub" both give "C:\cfg". The relative name "mrsConfig.xml" used in
			// mrsConfig_FileChanged is resolved against this directory.
			Environment.CurrentDirectory = configPath.Substring(0, configPath.LastIndexOf('\\', configPath.Length - 2)); // Set WorkingDirectory to patch-data folder
			varSelectionForm = new VarSelectionForm(configPath);
            // The callback reads the guid field when it runs, so it deletes the template of
            // whatever Guid the chart has at that moment.
            optionsForm = new OptionsForm(tChart1, delegate() { File.Delete(Path.Combine(configPath, guid.ToString())); });

			// With automatic repainting off, the chart only repaints on explicit Refresh calls
			// from the refresh timer, Application_Idle, RequestData and the cursor handler.
			tChart1.AutoRepaint = false;
			tChart1.Legend.AutoSize = false;
			fileChangedListener = new FileChangedListener("mrsConfig.xml");
			fileChangedListener.FileChanged += new EventHandler(mrsConfig_FileChanged);
			// Called once directly so the recording states are loaded before any change event
			// arrives.
			mrsConfig_FileChanged(null, EventArgs.Empty);

			timeSpanComboBox.Text = timeSpan.ToString();
			refreshTimer.Elapsed += new ElapsedEventHandler(refreshTimer_Elapsed);
			// The timers start before the control has a handle; refreshTimer_Elapsed returns early
			// until IsHandleCreated is true.
			refreshTimer.Start();
			cleanUpTimer.Elapsed += new ElapsedEventHandler(cleanUpTimer_Elapsed);
			cleanUpTimer.Start();

			// Created here but only added to the chart by ChartControl_Load or
			// AfterLoadTChartconfig, which clear the chart's tools and add this tool and the
			// cursor back.
			annotationTool = new Steema.TeeChart.Tools.Annotation();		// <− Initialize Annotation
			annotationTool.AllowEdit = true;
			annotationTool.AutoSize = true;
			annotationTool.Position = Steema.TeeChart.Tools.AnnotationPositions.RightTop;
			annotationTool.Active = false;

			cursorTool = new Steema.TeeChart.Tools.CursorTool();
			cursorTool.FollowMouse = true;
			cursorTool.Style = Steema.TeeChart.Tools.CursorToolStyles.Vertical;
			cursorTool.Active = false;

			cursorTool.Change += new Steema.TeeChart.Tools.CursorChangeEventHandler(cursorTool_Change);
			ToolStripLabel toolStripLabel6 = new ToolStripLabel(Images.to);
			dateTimePicker1 = new DateTimePicker();
			dateTimePicker2 = new DateTimePicker();
			// The apply button stays disabled until one of the pickers gets focus, see
			// dateTimePicker_GotFocus.
			dateTimeApplyToolStripButton = new ToolStripButton(Images.accept);

			dateTimePicker1.CustomFormat = "dd.MM.yyyy HH:mm:ss";
			dateTimePicker1.Format = DateTimePickerFormat.Custom;
			dateTimePicker1.ShowUpDown = true;
			dateTimePicker1.Size = new System.Drawing.Size(140, dateTimePicker1.Size.Height);

			dateTimePicker2.CustomFormat = "dd.MM.yyyy HH:mm:ss";
			dateTimePicker2.Format = DateTimePickerFormat.Custom;
			dateTimePicker2.ShowUpDown = true;
			dateTimePicker2.Size = new System.Drawing.Size(140, dateTimePicker2.Size.Height);

			dateTimeApplyToolStripButton.Enabled = false;
			dateTimeApplyToolStripButton.Click += new EventHandler(dateTimeApplyToolStripButton_Click);

			// Enter in either picker applies the range just as the apply button does.
			dateTimePicker1.KeyPress += new KeyPressEventHandler(dateTimePicker_KeyPress);
			dateTimePicker1.GotFocus += new EventHandler(dateTimePicker_GotFocus);
			dateTimePicker2.KeyPress += new KeyPressEventHandler(dateTimePicker_KeyPress);
			dateTimePicker2.GotFocus += new EventHandler(dateTimePicker_GotFocus);

			// The pickers are plain WinForms controls, so each one is wrapped in a
			// ToolStripControlHost to sit inside the date strip.
			dateTimeToolStrip.Items.Add(new ToolStripControlHost(dateTimePicker1));
			dateTimeToolStrip.Items.Add(toolStripLabel6);
			dateTimeToolStrip.Items.Add(new ToolStripControlHost(dateTimePicker2));
			dateTimeToolStrip.Items.Add(dateTimeApplyToolStripButton);

			tChart1.Scroll += new EventHandler(tChart1_Scroll);
			tChart1.UndoneZoom += new EventHandler(tChart1_UndoneZoom);
			tChart1.Zoomed += new EventHandler(tChart1_Zoomed);
            tChart1.GotFocus += tChart1_GotFocus;
            tChart1.LostFocus += tChart1_LostFocus;

			// Attach event handler to all toolstrip buttons' dropdown menu items that can be used many times, e.g. [skip ►], [seek <<], [play/pause], [<< seek], [skip ◄]:
			foreach (Control control in this.toolStripContainer1.Controls)
				if (control is ToolStripPanel)
					foreach (ToolStrip toolStrip in control.Controls)
                        foreach (ToolStripItem item in toolStrip.Items)
                            if (item is ToolStripSplitButton)
                            {
                                ((ToolStripSplitButton)item).DropDownItemClicked += navigateToolStrip_DropDownItemClicked;
                            }

			// Attach mouse down event handlers for seek forward and seek backward buttons:
			seekBackwardToolStripSplitButton.MouseDown += new MouseEventHandler(seekBackwardToolStripSplitButton_MouseDown);
			// The seek buttons react to MouseDown rather than ButtonClick because they keep
			// scrolling for as long as the button is held.
			seekForwardToolStripSplitButton.MouseDown += new MouseEventHandler(seekForwardToolStripSplitButton_MouseDown);

			timeSpanComboBox.SelectedIndexChanged += new EventHandler(timeSpanComboBox_SelectedIndexChanged);
			timeSpanComboBox.KeyPress += new KeyPressEventHandler(timeSpanComboBox_KeyPress);
            timeSpanComboBox.DropDown += timeSpanComboBox_DropDown;
            timeSpanComboBox.MouseUp += timeSpanComboBox_MouseUp;

			tChart1.MouseDoubleClick += new MouseEventHandler(tChart1_MouseDoubleClick);
			tChart1.AfterDraw += new PaintChartEventHandler(tChart1_AfterDraw);
			tChart1.GetLegendText += new GetLegendTextEventHandler(tChart1_GetLegendText);
            tChart1.MouseDown += tChart1_MouseDown;
            tChart1.MouseUp += tChart1_MouseUp;
			// Application.Idle is a static event, so ChartControl_Disposed removes this handler;
			// otherwise the static event would keep the control referenced.
			this.Disposed += new EventHandler(ChartControl_Disposed);
			Application.Idle += new EventHandler(Application_Idle);

			// Positions the loading image from the plot rectangle; tChart1_Layout and LoadConfig
			// repeat this after size changes.
			loadingPictureBox.CenterOn( tChart1.Chart.ChartRect );
		}

        /// <summary>
        /// The one-pixel bevel set in tChart1_GotFocus serves as the focus indicator; it is removed
        /// here.
        /// </summary>
        void tChart1_LostFocus(object sender, EventArgs e)
        {
            tChart1.Panel.Bevel.Width = 0;
        }

        void tChart1_GotFocus(object sender, EventArgs e)
        {
            tChart1.Panel.Bevel.Width = 1;
        }

        /// <summary>
        /// Double clicks are detected by hand: a left release within the system double-click time
        /// of the previous release opens the span dialog. With 500 ms, releases at 0 and 300 ms
        /// open it; at 0 and 700 ms only the time stamp is updated.
        /// </summary>
        void timeSpanComboBox_MouseUp(object sender, MouseEventArgs e)
        {
            if (e.Button != MouseButtons.Left || (DateTime.Now - lastTimeSpanComboBoxClick) > systemdoubleClickTime)
            {
                lastTimeSpanComboBoxClick = DateTime.Now;
                return;
            }
            lastTimeSpanComboBoxClick = DateTime.Now;
            
			if (ShowDialogWhileFormNotTopMost(timeSpanForm.ShowDialog) != DialogResult.OK)
				return;
            // On OK, the static dictionary is emptied and refilled from the dialog, so every chart
            // sees the new list the next time its box drops down.
            customTimeSpans.Clear();
            foreach (KeyValuePair<string, TimeSpan> kv in timeSpanForm.TimeSpans)
            {
                customTimeSpans.Add(kv.Key, kv.Value);
            }
        }

        /// <summary>
        /// Rebuilt on every drop-down so edits to customTimeSpans show up; a key with no resource
        /// string is shown as-is, which lets SelectedIndexChanged find it again by key.
        /// </summary>
        void timeSpanComboBox_DropDown(object sender, EventArgs e)
        {
            timeSpanComboBox.Items.Clear();
            foreach (string key in customTimeSpans.Keys)
            {
                timeSpanComboBox.Items.Add(Resource.ResourceManager.GetString(key) ?? key);
            }
        }
 
        /// <summary>
        /// A single right click pauses and turns automatic repainting on, so panning with the right
        /// button is drawn live while the button is held.
        /// </summary>
        private void tChart1_MouseDown(object sender, MouseEventArgs e)
        {
            if (e.Button == MouseButtons.Right && e.Clicks == 1)
            {
                this.Pause();
                tChart1.AutoRepaint = true;
            }
        }

        /// <summary>
        /// On release, repainting goes back to manual unless points are drawn immediately, and
        /// UpdateSeries loads the data for the range panned to.
        /// </summary>
        private void tChart1_MouseUp(object sender, MouseEventArgs e)
        {
            if (e.Button == MouseButtons.Right && e.Clicks == 1)
            {
                if (!optionsForm.drawPointsImmediatly) tChart1.AutoRepaint = false;
                PositionAxes();
                UpdateSeries();
            }
        }

	#endregion

		#region EventHandler Implementations
		/// <summary>
		/// Runs from the file listener and once from the constructor. The new dataset is only
		/// assigned after a successful read, so a failed read keeps the previous configuration.
		/// </summary>
		private void mrsConfig_FileChanged(object sender, EventArgs e)
		{
			DataSet tmp = GaldaTiaInterface.CreateMrsConfigDataSet();

			// An IOException usually means another process still holds the file; up to 10 reads
			// 200 ms apart are tried, and after the tenth failure the method returns without
			// touching the recording states. Other exceptions are not caught here.
			for (int i = 0; i < 10; i++) // try for max 2 seconds
				try
				{
					tmp.ReadXml("mrsConfig.xml");
					mrsConfig = tmp;
					break;
				}
				catch (IOException)
				{
					if (i == 9) return; // give up
					Thread.Sleep(200);
				}

            // Guid and Record are read as strings; a Guid that appears twice in the table makes
            // SortedList.Add throw.
            recordingStates.Clear();
			foreach (DataRow r in tmp.Tables["MrsVariableConfig"].Rows)
                recordingStates.Add(new Guid((string)r["Guid"]), bool.Parse((string)r["Record"]));
            // Passing true breaks each changed variable's line at the current time.
            UpdateRecordingStates(true);
		}

        /// <summary>
        /// Brings each variable's Record flag into line with the file. A variable missing from the
        /// file counts as not recording. When drawNullPointIfAppropriate is true, a changed flag
        /// adds a null point at "now" to that variable's series, which breaks the line.
        /// </summary>
        private void UpdateRecordingStates(bool drawNullPointIfAppropriate)
        {
            for (int i = 0; i < varInfos.Count; i++)
            {
                // Example: a variable has Record true but the file says false, so the flag flips
                // and update stays true; a variable absent from the file that is already not
                // recording needs no change.
                bool update = true;
                if (!recordingStates.ContainsKey(varInfos[i].Guid))
                {
                    // There is no recordingState for this Id
                    if (varInfos[i].Record)
                        varInfos[i].Record = false;
                    else
                        update = false;
                }
                else if (varInfos[i].Record != recordingStates[varInfos[i].Guid])
                    varInfos[i].Record = !varInfos[i].Record;
                else
                    update = false;

                // The non-short-circuit & evaluates both flags, which is harmless here. The null
                // point at DateTime.Now is not painted by lines created with CreateNewLine
                // (TreatNulls DontPaint), so the line shows a gap there.
                if (drawNullPointIfAppropriate & update)
                    lock (tChartLock)
                        tChart1.Series[varInfos[i].SeriesIndex].Add(DateTime.Now, null);
            }
        }

		/// <summary>
		/// Works in three passes per series under tChartLock: trim points left of the axis, trim
		/// points right of it, then keep only a handful of points per pixel column.
		/// </summary>
		private void cleanUpTimer_Elapsed(object sender, ElapsedEventArgs e)
		{
			// Thinning runs on the UI thread so that it never overlaps with painting.
			if (tChart1.InvokeRequired)
			{
				if (!this.Disposing && tChart1.IsHandleCreated)
					tChart1.Invoke((MethodInvoker)delegate() { cleanUpTimer_Elapsed(sender, e); });
				return;
			}

            double axisMin = tChart1.Axes.Bottom.Minimum; // temporary fix for crashes in the loop below
            double axisMax = tChart1.Axes.Bottom.Maximum;
            // Axis units per pixel. Example: a window of 0.01 days drawn over 500 pixels gives
            // 0.00002 days per column.
            int axisLenPixel = tChart1.Axes.Bottom.CalcXPosValue(axisMax) - tChart1.Axes.Bottom.CalcXPosValue(axisMin);
            double xStepSize = (axisMax - axisMin) / axisLenPixel;

            // A collapsed or inverted axis has nothing to thin, so the method leaves before taking
            // the lock.
            if (axisLenPixel < 1) return;
			lock (tChartLock)
			{
				foreach (Series series in tChart1.Series)
				{
					int firstPointToStore = 0;

					// If older than axis.Begin, remove old points:
					int tmpIndex = series.GetIndexOfNearestPointBelowOrEqualTo(axisMin);
					// Delete(0, tmpIndex) removes the points before the last one at or below
					// axisMin, so that point stays and the line still enters from the left edge.
					// Example: X = 1,2,3,4 and axisMin 2.5 gives tmpIndex 1, so only X=1 goes.
					if (tmpIndex > 0) series.Delete(firstPointToStore, tmpIndex);

					// If newer than axis.End, remove time stamps that are down the road:
					firstPointToStore = series.GetIndexOfNearestPointBelowOrEqualTo(axisMax);
					// Deletion starts two past the last point at or below axisMax. Example: 10
					// points with index 5 the last inside, start 7, count 10-7-1 = 2, so 7 and 8
					// go while 6, just past the edge, and 9, the newest, stay. With no point
					// inside (-1) the start is 0 and nothing is deleted.
					firstPointToStore = (firstPointToStore == -1 ? 0 : firstPointToStore + 2);
					tmpIndex = series.Count - firstPointToStore - 1;

					if (firstPointToStore > 1 && tmpIndex > 0) series.Delete(firstPointToStore, tmpIndex);


					// For every pixel step of the axis: keep only first, second, extreme and gap border points
					double deleteEnd = axisMin + xStepSize;
					int? indexFirstPoint = null;
					int? indexSecondPoint = null;
					int? indexMinY = null;
					int? indexMaxY = null;
					bool isGap = false;
					var pointListInGap = new List<int>();
					for (int i = 0; i < series.Count; i++)
					{

						// Reaching a point beyond the bucket closes the bucket: everything between
						// the kept indexes is deleted before the new bucket starts.
						if (series.XValues[i] >= deleteEnd)
						{
							// Delete all points until current point:
							if (!indexFirstPoint.HasValue)
							{
								// No point in this deleteRange
								if (i > 1)
									series.Delete(1, i - 1);

							}
							else
							{

								// Kept indexes sorted in descending order, so each deletion only
								// affects indexes above those still to be processed.
								int[] idxExtremaPoint = new int?[] { indexFirstPoint, indexSecondPoint, indexMinY, indexMaxY, }.Where(p => p.HasValue).Select(i2 => i2.Value).Concat(pointListInGap)
										.Distinct().OrderByDescending(j => j).Select(k => k).ToArray();

								for (int j = 0; j < idxExtremaPoint.Length - 1; j++)
								{
									// Example: kept [9, 6, 5, 2] deletes 7-8, nothing between 6
									// and 5, then 3-4; i drops by 4 so it still points at the same
									// point after the shift.
									int deleteCountPoint = idxExtremaPoint[j] - idxExtremaPoint[j + 1] - 1;

									if (deleteCountPoint < 1)
										continue;

									{ series.Delete(idxExtremaPoint[j + 1] + 1, deleteCountPoint); i -= deleteCountPoint; }



								}
							}

							indexFirstPoint = null;
							indexSecondPoint = null;
							indexMinY = null;
							indexMaxY = null;
							pointListInGap.Clear();
							isGap = false;

							//Calculate new deleteEnd:
							do
								deleteEnd += xStepSize;
							while (series.XValues[i] >= deleteEnd);
						}

						// First point in this deleteRange
						if (!indexFirstPoint.HasValue)
							indexFirstPoint = i;
						// Second point in this deleteRange
						else indexSecondPoint = i;

						// Gap Begin/ End
						if (series.YValues[i] == series.DefaultNullValue && series.Colors[i] == Color.Transparent)
						{
							if (!isGap)
							{
								isGap = true;
								pointListInGap.Add(i);
							}
						}

						// Point
						else
						{
							// Gap End
							if (isGap)
							{
								isGap = false;
								pointListInGap.Add(i - 1);
							}

							if (indexMinY.HasValue)
							{
								if (series.YValues[indexMinY.Value] > series.YValues[i])
									indexMinY = i;
							}
							else
								indexMinY = i;


							if (indexMaxY.HasValue)
							{
								if (series.YValues[indexMaxY.Value] < series.YValues[i])
									indexMaxY = i;
							}
							else
								indexMaxY = i;
						}


					}


				}
			}
		}

		/// <summary>
		/// Called on a timer thread and also directly by Play with e null. The refreshing flag is
		/// set before Invoke and cleared in finally; Invoke blocks until the UI work ends, so the
		/// flag covers the whole refresh.
		/// </summary>
		private void refreshTimer_Elapsed(object sender, ElapsedEventArgs e)
		{
			if ( this.Disposing || !this.IsHandleCreated || refreshing )
				return;

			// upper border of the time axis, one refresh interval ahead
			DateTime upperBorder = DateTime.Now.AddMilliseconds(refreshTimer.Interval);
			refreshing = true;

			try
			{
				tChart1.Invoke((MethodInvoker)delegate()
				{
					DateTime begin = DateTime.Now;

					if (!paused)
					{
						lock (tChartLock)
						{
							tChart1.Axes.Bottom.SetMinMax(upperBorder - timeSpan, upperBorder);
							// Only real timer ticks advance the last requested range. A call from
							// Play leaves it, so the UpdateSeries right after sees the jump and
							// requests the data between the old position and now.
							if (e != null)
							{
                                oldAxisMin = tChart1.Axes.Bottom.Minimum;
                                oldAxisMax = tChart1.Axes.Bottom.Maximum;
							}
						}
                        UpdateDateTimeControl();
						UpdateTimeLabels();
					}

					PositionLegend();
					tChart1.Refresh();

					// A refresh slower than the interval widens it to 110% of the time taken. A
					// clearly faster one (time × 1.2 below the interval) shrinks it, but never
					// below the configured refreshTime. Example: refreshTime 500, interval 1100,
					// took 300 ms: max(330, 500) = 500. Taking 1000 ms at 500 gives 1100.
					var elapsed = (DateTime.Now - begin).TotalMilliseconds;
					if (elapsed > refreshTimer.Interval)
						refreshTimer.Interval = elapsed * 1.1;
					else if (elapsed > 0 && refreshTimer.Interval > optionsForm.refreshTime && elapsed * 1.2 < refreshTimer.Interval) // if current calls are faster than declared calling rate, reduce refreshTimer.Interval
						refreshTimer.Interval = elapsed * 1.1 > optionsForm.refreshTime ? elapsed * 1.1 : optionsForm.refreshTime;
				}
				);
			}
			finally
			{
				refreshing = false;
			}
		}

		/// <summary>
		/// Application.Idle is raised on the UI thread, so this Invoke runs the repaint directly;
		/// it only happens with the draw-immediately option and while new points are pending.
		/// </summary>
		void Application_Idle(object sender, EventArgs e)
		{
			if (optionsForm.drawPointsImmediatly && !allPointsDrawn && !this.Disposing && tChart1.IsHandleCreated)
				tChart1.Invoke((MethodInvoker)delegate() { tChart1.Refresh(); });
		}

		private void tChart1_GetLegendText(object sender, GetLegendTextEventArgs e)
		{
			// Only legend entries for existing series in series style get a value appended.
			if (tChart1.Legend.LegendStyle != LegendStyles.Series || e.Index < 0 || e.Index >= tChart1.Series.Count) return;

			// Value at the cursor position, interpolated between neighbouring points
			if (cursorTool != null && cursorTool.Active)
			{
                lock (tChartLock)
                {
                    Series s = tChart1.Series[e.Index];
                    double timestamp = cursorTool.XValue;
                    int lastPointIdx = s.GetIndexOfNearestPointBelowOrEqualTo(timestamp);
                    // No value is shown when the cursor lies before the first point or after the
                    // last point of the series.
                    if (lastPointIdx < 0 || lastPointIdx == s.Count - 1 && s.XValues[lastPointIdx] < timestamp)
                        return;

                    SeriesXYPoint lastPoint = s[lastPointIdx];
                    // A transparent point on either side marks a gap, so nothing is interpolated
                    // across it.
                    if (lastPoint.Color == Color.Transparent)
                        return;
                    if (lastPoint.X == timestamp)
                    {
                        e.Text += " " + lastPoint.Y.ToString("0.###");
                        return;
                    }
                    SeriesXYPoint nextPoint = s[lastPointIdx + 1];
                    if (nextPoint.Color == Color.Transparent)
                        return;

                    // Straight-line interpolation between the two neighbours. Example: (10, 2) and
                    // (14, 6) with the cursor at 11 give m = 1, b = -8, result 3.
                    double m = (lastPoint.Y - nextPoint.Y) / (lastPoint.X - nextPoint.X);
                    double b = lastPoint.Y - m * lastPoint.X;
                    double result = m * timestamp + b;
                    e.Text += " " + result.ToString("0.###");
                }
			}
			// Current value behaviour
			else
				e.Text += " " + tChart1.Chart.FormattedValueLegend( tChart1.Series[ e.Index ], (int)( tChart1.Series[e.Index].Count - 1 ) );
		}

		/// <summary>
		/// Marks all points as drawn, then for every custom axis draws its unit title above the
		/// plot and a coloured stub per attached series along the axis line.
		/// </summary>
		private void tChart1_AfterDraw(object sender, Steema.TeeChart.Drawing.Graphics3D g)
		{
			lock (afterDrawLock)
			{
				if (isInAfterDraw) return;
				isInAfterDraw = true;
			}
			try
			{
				if (!allPointsDrawn)
					allPointsDrawn = true;

				// Draw custom axes stubs:
				Rectangle r = tChart1.Chart.ChartRect;
				foreach (Axis axis in tChart1.Axes.Custom)
				{
					// Draw title:
					float relativePosition = 0f;

					// RelativePosition is negative for stacked axes (see PositionAxes), so
					// left-side titles move further left and right-side titles further right.
					if (!axis.Horizontal && !axis.OtherSide)
						g.RotateLabel(r.Left + (int)axis.RelativePosition - 10, r.Top - 25, axis.Title.Text, 0);
					else if (!axis.Horizontal && axis.OtherSide)
						g.RotateLabel(r.Right - (int)axis.RelativePosition + 10, r.Top - 25, axis.Title.Text, 0);
					else if (!axis.Horizontal && axis.OtherSide)
						g.RotateLabel(r.Left - 25, r.Bottom - (int)axis.RelativePosition + 10, axis.Title.Text, 0);
					else
						g.RotateLabel(r.Left - 25, r.Top + (int)axis.RelativePosition - 10, axis.Title.Text, 0);

					int NumOfSeries = 0;
					foreach (Series series in axis.Chart.Series)
						if (series.CustomVertAxis == axis)
							NumOfSeries++;
					if (NumOfSeries >= 1)
					{
						// The axis length is shared evenly among its series in integer pixels.
						// Example: an axis from 50 to 350 with three series gives 100-pixel stubs;
						// a 301-pixel axis would also give 100, leaving one pixel undrawn.
						float space = (axis.IEndPos - axis.IStartPos) / NumOfSeries;
						foreach (Series series in axis.Chart.Series)
						{
							if (series.CustomVertAxis == axis)
							{
								GraphicsPath path;
								if (!axis.Horizontal && !axis.OtherSide)
									path = new GraphicsPath(new PointF[] { new PointF(r.Left + (int)axis.RelativePosition, axis.IStartPos + relativePosition), new PointF(r.Left + (int)axis.RelativePosition, axis.IStartPos + relativePosition + space) }, new byte[] { 0, 1 });
								else if (!axis.Horizontal && axis.OtherSide)
									path = new GraphicsPath(new PointF[] { new PointF(r.Right - (int)axis.RelativePosition, axis.IStartPos + relativePosition), new PointF(r.Right - (int)axis.RelativePosition, axis.IStartPos + relativePosition + space) }, new byte[] { 0, 1 });
								else if (!axis.Horizontal && axis.OtherSide)
									path = new GraphicsPath(new PointF[] { new PointF(axis.IStartPos + relativePosition, r.Bottom - (int)axis.RelativePosition), new PointF(axis.IStartPos + relativePosition + space, r.Bottom - (int)axis.RelativePosition) }, new byte[] { 0, 1 });
								else
									path = new GraphicsPath(new PointF[] { new PointF(axis.IStartPos + relativePosition, r.Top + (int)axis.RelativePosition), new PointF(axis.IStartPos + relativePosition + space, r.Top + (int)axis.RelativePosition) }, new byte[] { 0, 1 });

								// Each stub uses the series colour and the axis pen width; the pen
								// is disposed by using and the path right after drawing.
								using (Pen pen = new Pen(series.Color, axis.AxisPen.Width))
									g.DrawPath(pen, path);
								path.Dispose();
								relativePosition += space;
							}
						}
					}
				}
			}
			finally
			{
				lock (afterDrawLock)
				{
					isInAfterDraw = false;
				}
			}
		}

		private void tool_SnapChange(object sender, CursorChangeEventArgs e)
		{
			timeSpanComboBox.Text = DateTime.FromOADate(((CursorTool)sender).XValue).ToLongTimeString() + " / " + ((CursorTool)sender).YValue;
		}

		/// <summary>
		/// Focusing a picker pauses the chart; otherwise the next timer tick would overwrite the
		/// picker values through UpdateDateTimeControl while the user is typing.
		/// </summary>
		private void dateTimePicker_GotFocus(object sender, EventArgs e)
		{
			Pause();
			dateTimeApplyToolStripButton.Enabled = true;
		}

		private void dateTimePicker_KeyPress(object sender, KeyPressEventArgs e)
		{
			if (e.KeyChar == '\r') dateTimeApplyToolStripButton_Click(sender, EventArgs.Empty);
		}
		
		/// <summary>
		/// Removes the static Idle handler and releases the historical providers when the control
		/// is disposed.
		/// </summary>
		private void ChartControl_Disposed(object sender, EventArgs e)
		{
			Application.Idle -= new EventHandler(Application_Idle);

			foreach (HistoricalDataProvider hdp in historicalDataProviders)
				hdp.Dispose();
		}

		/// <summary>
		/// Invoke blocks the provider's thread until the point is in the series. The
		/// non-short-circuit | evaluates both conditions before returning.
		/// </summary>
		void hdp_ValueAdded(object sender, ValueEventArgs e)
		{
			if(this.Disposing | !tChart1.IsHandleCreated)
				return;

			tChart1.Invoke((MethodInvoker)delegate()
			{
				lock (tChartLock)
				{
					tChart1.Series[e.SeriesIndex].Add(e.Data.timeStamp, e.Data.value, e.Data.flags);
					allPointsDrawn = false;
				}
			}
			);
		}

		/// <summary>
		/// Replaces the newest point of the series: the last one is deleted, if any, and the new
		/// value appended; on an empty series it is just added.
		/// </summary>
		void hdp_ValueReplaced(object sender, ValueEventArgs e)
		{
			if (this.Disposing | !tChart1.IsHandleCreated)
				return;

			tChart1.Invoke((MethodInvoker)delegate()
			{
				lock (tChartLock)
				{
					if (tChart1.Series[e.SeriesIndex].Count > 0)
						tChart1.Series[e.SeriesIndex].Delete(tChart1.Series[e.SeriesIndex].Count - 1);

					tChart1.Series[e.SeriesIndex].Add(e.Data.timeStamp, e.Data.value, e.Data.flags);
					allPointsDrawn = false;
				}

            }
			);
		}

		/// <summary>
		/// BeginInvoke queues the add without blocking the provider. The index check runs before
		/// queuing, so values for series that no longer exist are dropped.
		/// </summary>
		void currentDataProvider_NewValue(object sender, CurrentValueEventArgs e)
		{
			if (tChart1.Series.Count <= e.SeriesIndex || !tChart1.IsHandleCreated) return;
            
			tChart1.BeginInvoke((MethodInvoker)delegate()
			{
				lock (tChartLock)
				{
					try
					{
						tChart1.Series[e.SeriesIndex].Add(e.TimeStamp, e.Value);
						allPointsDrawn = false;
						if (isFirstAdd)
						{
							isFirstAdd = false;
							UpdateSeries();
							PositionAxes();
						}
					}
					catch (Exception ex)
					{
						// Any failure while adding is logged with its message instead of reaching
						// the UI thread's message loop.
						GaldaTiaInterface.CurrentInstance.Log("Error in charting component: Failed to add current value. " + ex.Message, 17);
					}
				}
			}
			);
		}
		private void dumpToolStripButton_Click(object sender, EventArgs e)
		{
			DumpDebugData();
		}

		/// <summary>
		/// Gathers, per series, the last plotted Y and the matching live variable's values into
		/// text lines, then asks where to save them.
		/// </summary>
		private void DumpDebugData()
		{
			List<string> text = new List<string>(tChart1.Series.Count);

			lock (tChartLock)
			{
				for (int i = 0; i < tChart1.Series.Count; i++)
				{
					Series series = tChart1.Series[i];
					object lastSeriesValue = null;
					object currentPreprocessedValue = null;
					object currentGpValue = null;
					object preprocessingExpression = null;

					if (series.Count > 0)
						lastSeriesValue = series[series.Count - 1].Y;

					var v = currentDataProvider.Variables.FirstOrDefault(j => j.SeriesIndex == i);
					if (v != null)
					{
						// Reading the live values may throw; a failure simply leaves the entry
						// printed as "(null)".
						try { currentPreprocessedValue = v.PreprocessedValue; }
						catch (Exception) { }
						try { currentGpValue = v.ValueItem.Value; }
						catch (Exception) { }
						preprocessingExpression = v.VarInfo.PreprocessingExpression;
					}

					text.Add(String.Format("name: {0}, lastSeriesValue: {1}, currentPreprocessedValue: {2}, currentGpValue: {3}, preprocessingExpression: {4}",
						series.Title, lastSeriesValue ?? "(null)", currentPreprocessedValue ?? "(null)", currentGpValue ?? "(null)", preprocessingExpression ?? "(null)"));
				}
			}

			// The dialog runs after the lock is released, so data providers are not held up while
			// the user picks a file.
			var sfd = new SaveFileDialog() { DefaultExt = "txt" };
			sfd.Filter = "Textdateien (*.txt)|*.txt";

			if (sfd.ShowDialog() != System.Windows.Forms.DialogResult.OK)
				return;

			File.WriteAllLines(sfd.FileName, text.ToArray());
		}

		/// <summary>
		/// Attached to every split button in the panels. Example: choosing the X-only entry under
		/// zoom in copies its tag "x" and image to the split button, so its next ButtonClick zooms
		/// only the time axis.
		/// </summary>
		private void navigateToolStrip_DropDownItemClicked(object sender, ToolStripItemClickedEventArgs e)
		{
			ToolStripMenuItem selectedItem = (ToolStripMenuItem)e.ClickedItem;
			string action = (string)selectedItem.Tag;

			switch (action)
			{
			case "skip to end":
				Pause();
				// Scrolling by MaxXValue minus Maximum moves the axis so its right edge meets the
				// newest X value in the data; the beginning case does the same on the left.
				tChart1.Axes.Bottom.Scroll((tChart1.Axes.Bottom.MaxXValue - tChart1.Axes.Bottom.Maximum), false);
				UpdateSeries();
				break;
			case "skip to beginning":
				Pause();
				tChart1.Axes.Bottom.Scroll((tChart1.Axes.Bottom.MinXValue - tChart1.Axes.Bottom.Minimum), false);
				UpdateSeries();
				break;
			default:
				// Carry the selected index over to the newly selected dropdown item:
				selectedItem.OwnerItem.Tag = selectedItem.Tag;
				selectedItem.OwnerItem.Image = selectedItem.Image;
				break;
			}
		}

		/// <summary>
		/// The button is disabled first, so a second Enter or click needs the picker to be focused
		/// again. A reversed or empty range shows a message and leaves the axis unchanged.
		/// </summary>
		private void dateTimeApplyToolStripButton_Click(object sender, EventArgs e)
		{
			dateTimeApplyToolStripButton.Enabled = false;
			Pause();

			if (dateTimePicker1.Value >= dateTimePicker2.Value)
			{
				MessageBox.Show(Resource.MBoxInvalidDateRange);
				return;
			}
			tChart1.Axes.Bottom.Minimum = dateTimePicker1.Value.ToOADate();
			tChart1.Axes.Bottom.Maximum = dateTimePicker2.Value.ToOADate();

			// The new width becomes the span, and UpdateSeries loads whatever the new range lacks.
			UpdateTimeSpanControl();
			UpdateSeries();
		}

		/// <summary>
		/// Text that does not parse as a number does nothing. Each 40 ms step scrolls value/30 of
		/// the window width: with 1 that is 1/30 per step, about 25 steps or 0.83 windows per
		/// second.
		/// </summary>
		private void seekForwardToolStripSplitButton_MouseDown(object sender, MouseEventArgs e)
		{
			if (isSeeking) return;
			double value;
			if (!double.TryParse(seekForwardsToolStripTextBox.Text, out value)) return;
			isSeeking = true;
			Pause();
			ThreadPool.QueueUserWorkItem(delegate(object obj)
			{
				ToolStripSplitButton but = (ToolStripSplitButton)sender;
				double speed = value / 30;

				// ButtonPressed is polled from the worker thread; every scroll step runs on the UI
				// thread through Invoke, and one final UpdateSeries after release loads the end
				// position.
				while (but.ButtonPressed)
				{
					this.Invoke((MethodInvoker)delegate()
					{
						Application.DoEvents(); // to ensure that while MouseButton is still pressed the corresponding mouseUp event is not fired
						tChart1.Axes.Bottom.Scroll((tChart1.Axes.Bottom.Maximum - tChart1.Axes.Bottom.Minimum) * speed, false);
						UpdateSeries();
					});
					Thread.Sleep(40);
				}

				this.Invoke((MethodInvoker)delegate()
				{
					UpdateSeries();
				});

				isSeeking = false;
			});
		}

		/// <summary>
		/// Same loop as the forward seek with a negated step, sharing the same isSeeking guard.
		/// </summary>
		private void seekBackwardToolStripSplitButton_MouseDown(object sender, MouseEventArgs e)
		{

			if (isSeeking) return;
			double value;
			if (!double.TryParse(seekBackwardsToolStripTextBox.Text, out value)) return;
			isSeeking = true;
			Pause();

			ThreadPool.QueueUserWorkItem(delegate(Object obj)
			{
				ToolStripSplitButton but = (ToolStripSplitButton)sender;
				double speed = value / 30;

				while (but.ButtonPressed)
				{
					this.Invoke((MethodInvoker)delegate()
					{
						Application.DoEvents(); // to ensure that while MouseButton is still pressed the corresponding mouseUp event is not fired
						tChart1.Axes.Bottom.Scroll(-(tChart1.Axes.Bottom.Maximum - tChart1.Axes.Bottom.Minimum) * speed, false);
						UpdateSeries();
					});
					Thread.Sleep(40);
				}

				this.Invoke((MethodInvoker)delegate()
				{
					UpdateSeries();
				});

				isSeeking = false;
			});
		}

		private void skipBackwardToolStripSplitButton_ButtonClick(object sender, EventArgs e)
		{
			Pause();
			tChart1.Axes.Bottom.Scroll(-(tChart1.Axes.Bottom.Maximum - tChart1.Axes.Bottom.Minimum) * Convert.ToDouble(skipBackwardsToolStripTextBox.Text), false);
			UpdateSeries();
		}

		private void skipForwardToolStripSplitButton_ButtonClick(object sender, EventArgs e)
		{
			Pause();
			tChart1.Axes.Bottom.Scroll((tChart1.Axes.Bottom.Maximum - tChart1.Axes.Bottom.Minimum) * Convert.ToDouble(skipForwardsToolStripTextBox.Text), false);
			UpdateSeries();
		}
		
		/// <summary>
		/// The tag ("x", "y" or "xy") chooses the axes. Cutting a quarter off each side halves the
		/// width: 0..8 becomes 2..6.
		/// </summary>
		private void zoomInToolStripSplitButton_ButtonClick(object sender, EventArgs e)
		{
			string action = (string)((ToolStripSplitButton)sender).Tag;

			Pause();
			if (!isZoomed)
			{
				// Ranges are saved only before the first zoom step, so undo returns to the view
				// from before zooming began.
				SaveAxes();
				isZoomed = true;
			}
			if (action.Contains("x"))
			{
				double diff = (tChart1.Axes.Bottom.Maximum - tChart1.Axes.Bottom.Minimum) * 0.25;
				tChart1.Axes.Bottom.SetMinMax(tChart1.Axes.Bottom.Minimum + diff, tChart1.Axes.Bottom.Maximum - diff);
			}
			if (action.Contains("y"))
				foreach (Axis axis in tChart1.Axes.Custom)
				{
					double diff = (axis.Maximum - axis.Minimum) * 0.25;
					axis.SetMinMax(axis.Minimum + diff, axis.Maximum - diff);
				}
			UpdateTimeSpanControl();
			PositionAxes();
			UpdateSeries();
		}

		private void zoomOutToolStripSplitButton_ButtonClick(object sender, EventArgs e)
		{
			string action = (string)((ToolStripSplitButton)sender).Tag;

			Pause();
			if (!isZoomed)
			{
				SaveAxes();
				isZoomed = true;
			}
			if (action.Contains("x"))
			{
				// A diff of minus half the width adds half a width on each side, doubling it: 2..6
				// becomes 0..8.
				double diff = (tChart1.Axes.Bottom.Maximum - tChart1.Axes.Bottom.Minimum) * -0.5;
				tChart1.Axes.Bottom.SetMinMax(tChart1.Axes.Bottom.Minimum + diff, tChart1.Axes.Bottom.Maximum - diff);
			}
			if (action.Contains("y"))
				foreach (Axis axis in tChart1.Axes.Custom)
				{
					double diff = (axis.Maximum - axis.Minimum) * -0.5;
					axis.SetMinMax(axis.Minimum + diff, axis.Maximum - diff);
				}
			UpdateTimeSpanControl();
			PositionAxes();
			UpdateSeries();
		}

		private void undoZoomToolStripButton_Click(object sender, EventArgs e)
		{
			// The chart's undo raises UndoneZoom, and tChart1_UndoneZoom, subscribed in the
			// constructor, restores the saved ranges.
			tChart1.Zoom.Undo();
		}

		private void playToolStripButton_Click(object sender, EventArgs e)
		{
			if (paused) Play(); else Pause();
		}
		
		private void tChart1_UndoneZoom(object sender, EventArgs e)
		{
			// Without a zoom started by this control there is nothing saved to restore.
			if (!isZoomed) return;
			foreach (var saved in originalAxesMinMax)
                saved.Restore();
			originalAxesMinMax.Clear();
            
			UpdateTimeSpanControl();
			PositionAxes();
			UpdateSeries();
			isZoomed = false;
		}
				
		private void tChart1_Scroll(object sender, EventArgs e)
		{
		}

		/// <summary>
		/// After a mouse drag-zoom, the custom value axes are set from the zoom rectangle's
		/// vertical pixels y0 and y1. This path saves only the custom axes, unlike SaveAxes, which
		/// also saves the bottom axis.
		/// </summary>
		private void tChart1_Zoomed(object sender, EventArgs e)
		{
			Pause();

            if (!isZoomed)
            {
                lock (tChartLock)
                {
                    foreach (Axis axis in tChart1.Axes.Custom)
                        originalAxesMinMax.AddLast(new SavedAxisMinMax(axis));
                }
                isZoomed = true;
            }
            lock (tChartLock)
            {
                foreach (Axis axis in tChart1.Axes.Custom)
                    axis.SetMinMax(axis.CalcPosPoint(tChart1.Zoom.y0), axis.CalcPosPoint(tChart1.Zoom.y1));
            }
			UpdateTimeSpanControl();
			PositionAxes();
			UpdateSeries();
		}

        /// <summary>
        /// Saves every custom axis and then the bottom axis, so undoing a button zoom restores time
        /// and values together.
        /// </summary>
        private void SaveAxes()
        {
            lock (tChartLock)
            {
                foreach (Axis axis in tChart1.Axes.Custom)
                {
                    originalAxesMinMax.AddLast(new SavedAxisMinMax(axis));
                }
                originalAxesMinMax.AddLast(new SavedAxisMinMax(this.tChart1.Axes.Bottom));
            }
        }

		private void tChart1_MouseDoubleClick(object sender, MouseEventArgs e)
		{
			if (e.Button == MouseButtons.Right)
				contextMenuStrip.Show(this, e.Location);
		}

		/// <summary>
		/// On Enter the text is parsed as a TimeSpan and the axis keeps its right edge. Example:
		/// "01:30:00" with the maximum at 12:00 gives 10:30 to 12:00.
		/// </summary>
		private void timeSpanComboBox_KeyPress(object sender, KeyPressEventArgs e)
		{
			ToolStripComboBox cbo = (ToolStripComboBox)sender;

			if (e.KeyChar == '\r')
			{
				TimeSpan newTimeSpan;
				if (TimeSpan.TryParse(cbo.Text, out newTimeSpan))
				{
					this.timeSpan = newTimeSpan; 
					lock (tChartLock)
                    {
                        tChart1.Axes.Bottom.SetMinMax(DateTime.FromOADate(tChart1.Axes.Bottom.Maximum) - timeSpan, DateTime.FromOADate(tChart1.Axes.Bottom.Maximum));
                    }
					UpdateSeries();
				} else MessageBox.Show(Resource.MBoxInvalidTimeSpanFormat);
			}
		}

        /// <summary>
        /// Time of the last mouse release in the span box; it starts at DateTime.MinValue, so the
        /// first release never counts as a double click.
        /// </summary>
        private DateTime lastTimeSpanComboBoxClick;
		private void timeSpanComboBox_SelectedIndexChanged(object sender, EventArgs e)
		{
			ToolStripComboBox cbo = (ToolStripComboBox)sender;

			// The five built-in names are matched against their localized strings first, then the
			// custom keys; unknown text returns with nothing changed.
			if (cbo.Text == Resource.ResourceManager.GetString("TimeSpanMinute")) timeSpan = new TimeSpan(0, 1, 0);
			else if (cbo.Text == Resource.ResourceManager.GetString("TimeSpanHour")) timeSpan = new TimeSpan(1, 0, 0);
			else if (cbo.Text == Resource.ResourceManager.GetString("TimeSpanDay")) timeSpan = new TimeSpan(1, 0, 0, 0);
			else if (cbo.Text == Resource.ResourceManager.GetString("TimeSpanWeek")) timeSpan = new TimeSpan(7, 0, 0, 0);
			else if (cbo.Text == Resource.ResourceManager.GetString("TimeSpanMonth")) timeSpan = new TimeSpan(31, 0, 0, 0);
            else if (customTimeSpans.ContainsKey(cbo.Text)) timeSpan = customTimeSpans[cbo.Text];
			else return;

            // Queuing to the pool and then using Invoke replaces the box text with the span after
            // this handler returns, not during the selection change.
            ThreadPool.QueueUserWorkItem(delegate(object state)
            {
                this.Invoke((MethodInvoker)delegate()
                {
                    timeSpanComboBox.Text = timeSpan.ToString();
                });
            }); 
			lock (tChartLock)
			{
				tChart1.Axes.Bottom.SetMinMax(DateTime.FromOADate(tChart1.Axes.Bottom.Maximum) - timeSpan, DateTime.FromOADate(tChart1.Axes.Bottom.Maximum));
			}
			UpdateSeries();
		}

		/// <summary>
		/// The context menu's check marks toggle the strips; contextMenuStrip_Opening syncs them
		/// with the real visibility before showing.
		/// </summary>
		public void navigateToolStripMenuItem_Click(object sender, EventArgs e)
		{
			ToolStripMenuItem mi = (ToolStripMenuItem)sender;
			navigateToolStrip.Visible = mi.Checked;
		}

		public void zoomToolStripMenuItem_Click(object sender, EventArgs e)
		{
			ToolStripMenuItem mi = (ToolStripMenuItem)sender;
			zoomToolStrip.Visible = mi.Checked;
		}

		public void dateTimeToolStripMenuItem_Click(object sender, EventArgs e)
		{
			ToolStripMenuItem mi = (ToolStripMenuItem)sender;
			dateTimeToolStrip.Visible = mi.Checked;
		}
		
		public void timeSpanToolStripMenuItem_Click(object sender, EventArgs e)
		{
			ToolStripMenuItem mi = (ToolStripMenuItem)sender;
			timeSpanToolStrip.Visible = mi.Checked;
		}

		public void settingsToolStripMenuItem_Click(object sender, EventArgs e)
		{
			ToolStripMenuItem mi = (ToolStripMenuItem)sender;
			settingsToolStrip.Visible = mi.Checked;
		}

		#endregion

    #region Pausing, selecting & options

		/// <summary>
		/// Turns off the crosshair cursor, which only makes sense on a paused chart, then runs one
		/// refresh at once; since the call passes null, the last requested range is kept and
		/// UpdateSeries fetches the data up to now.
		/// </summary>
		public void Play()
		{
			if (paused)
			{
				if (crosshairsToolStripButton.Checked) crosshairsToolStripButton.Checked = cursorTool.Active = false;
				playToolStripButton.Image = Images.media_playback_pause;
				playToolStripButton.ToolTipText = Resource.ResourceManager.GetString("TTipPause");
				paused = false;
				refreshTimer_Elapsed(this, null);
				UpdateSeries();
			}
		}

		/// <summary>
		/// Only flips the flag and the button; the axis stays where it is until the user moves it
		/// or plays again.
		/// </summary>
		public void Pause()
		{
			if (!paused)
			{
				playToolStripButton.Image = Images.media_playback_start;
				playToolStripButton.ToolTipText = Resource.ResourceManager.GetString("TTipPlay");
				paused = true;
			}
		}

		/// <summary>
		/// On OK, all series, axes and providers are rebuilt from the checked tree nodes.
		/// </summary>
		public void selectChannelsToolStripMenuItem_Click(object sender, EventArgs e)
		{
			if (ShowDialogWhileFormNotTopMost(varSelectionForm.ShowDialog) != DialogResult.OK)
				return;

			foreach (TreeNode archiveNode in varSelectionForm.treeView.Nodes)
				foreach (TreeNode varNode in archiveNode.Nodes)
					if (varNode.Checked)
					{
						Guid selectedGuid = new Guid(varNode.Name);
					}
			InitSeries();
			UpdateSeries();
		}

		/// <summary>
		/// Runs entirely under tChartLock. The old providers are released and the previous varInfos
		/// is kept as oldVarInfos, so template series indexes saved with each variable can still be
		/// looked up.
		/// </summary>
		private void InitSeries()
		{
			lock (tChartLock)
			{
				// Destroy old series and data providers:
				var oldVarInfos = varInfos;
				foreach (HistoricalDataProvider hdp in historicalDataProviders)
				{
					hdp.ValueAdded -= new EventHandler<ValueEventArgs>(hdp_ValueAdded);
					hdp.ValueReplaced -= new EventHandler<ValueEventArgs>(hdp_ValueReplaced);
					hdp.Dispose();
				}
				if (currentDataProvider != null)
				{
					currentDataProvider.NewValue -= new EventHandler<CurrentValueEventArgs>(currentDataProvider_NewValue);
					currentDataProvider.Dispose();
				}
				historicalDataProviders.Clear();
				varInfos = new List<VariableInfo>(oldVarInfos.Count);
				isFirstAdd = true;
				isZoomed = false;
				oldAxisMax = oldAxisMin = double.MaxValue;

				// Remove all series and custom axes
                using (var ms = new MemoryStream())
                {
                    // remove points form template which create problems with huge amount of data
                    tChart1.Export.Template.IncludeData = false;
                    // The chart is saved to a template without data and reloaded, so the series
                    // and axes of the template come back empty but styled; a template series index
                    // equals its TChartConfigIndex.
                    tChart1.Export.Template.Save(ms);

                    ms.Position = 0;

                    tChart1.Series.Clear();
                    tChart1.Axes.Custom.Clear();

                    //!!!Load the .xml, but do not draw the points inside of it!!!
                    tChart1.Import.Template.Load(ms);

                    //Reset settings (set correct layout)
                    AfterLoadTChartconfig();

                    //Workaround: Remove all CustomVertAxis
                    foreach (Series series in tChart1.Series)
                        series.CustomVertAxis = null;

                    //Workaround: Reset the range of the axes
                    foreach (Axis axis in tChart1.Axes.Custom)
                    {
                        axis.Maximum = axis.Minimum = 0;
                        axis.Automatic = true;
                    }

                    tChart1.AutoRepaint = false;
                }

				// Marks which template series are taken; the ones left unmarked are removed
				// further down.
				bool[] used = new bool[tChart1.Series.Count];

				Dictionary<ArchiveInfo, SortedList<short, int>> archives = new Dictionary<ArchiveInfo, SortedList<short, int>>();
				foreach (TreeNode archiveNode in varSelectionForm.treeView.Nodes)
				{
					SortedList<short, int> selectedArchive = new SortedList<short, int>();
					foreach (TreeNode varNode in archiveNode.Nodes)
					{
						if (varNode.Checked)
						{
							VariableInfo varInfo = (VariableInfo)varNode.Tag;
							Series series = null;

							bool varExists = false;
							// varInfos is the new list here, so this only finds a variable checked
							// earlier in this pass, for example the same Guid under two archives,
							// which then shares one series.
							foreach (VariableInfo oldInfo in varInfos)
							{
								if (oldInfo.Guid == varInfo.Guid)
								{
									series = tChart1.Series[oldInfo.SeriesIndex];
									varInfo.SeriesIndex = oldInfo.SeriesIndex;
									varExists = true;
									break;
								}
							}

							if (!varExists)
							{
                                VariableInfo oldVarInfo = oldVarInfos.FirstOrDefault(oldInfo=>oldInfo.Guid == varInfo.Guid);
                                int tmpId = oldVarInfo == null ? -1 : oldVarInfo.TChartConfigIndex;
                                
								// Example: a variable saved with template index 2 gets series 2 if
								// it exists and is still free; otherwise a new line is appended
								// and both indexes point at it.
								if (tmpId > -1 && tmpId < used.Length && used[tmpId] == false)
								{
                                    // Take series from custom tChartConfig
                            
									used[tmpId] = true;
									series = tChart1.Series[tmpId];
									varInfo.TChartConfigIndex = tmpId;
									varInfo.SeriesIndex = tmpId;
								}
								else
								{
									series = tChart1.Series.Add(CreateNewLine());
									varInfo.TChartConfigIndex = tChart1.Series.Count - 1;
									varInfo.SeriesIndex = tChart1.Series.Count - 1;
								}
							}
							// Per archive, the variable's id in that archive maps to its series
							// index; this list goes to the archive's HistoricalDataProvider.
							selectedArchive[varInfo.IdInArchive] = varInfo.SeriesIndex;

							if (!varExists)
							{
								varInfos.Add(varInfo);

								// Overriding values in varInfo
								if (mrsConfig != null && mrsConfig.Tables.Contains("MRSVariableConfig"))
								{
									DataTable dataTable = mrsConfig.Tables["MRSVariableConfig"];
									DataRow[] rows = dataTable.Select("Guid = '" + varInfo.Guid.ToString() + "'");

									if (rows.Length > 0)
									{
										VariableInfo vi = new VariableInfo(rows[0]);
										varInfo.Unit = vi.Unit;
										varInfo.MinDisplayValue = vi.MinDisplayValue;
										varInfo.MaxDisplayValue = vi.MaxDisplayValue;
										varInfo.PreprocessingExpression = vi.PreprocessingExpression;
										varInfo.Name = vi.Name;
										varInfo.DisplayColor = vi.DisplayColor;
									}
								}

								series.Title = varInfo.Name;
								if (varInfo.DisplayColor != null)
                                    series.Color = (Color)varInfo.DisplayColor;

								// A series joins every axis whose title equals its unit, ending on
								// the last one. Limits are set by the last variable: on a new axis
								// given max 10, a second "bar" variable with max 6 sets it to 6,
								// as the axis is no longer automatic.
								foreach (Axis axis in tChart1.Axes.Custom)
									if (axis.Title.Text == varInfo.Unit)
									{
										series.CustomVertAxis = axis;

										if (varInfo.MaxDisplayValue != null && (!axis.AutomaticMaximum || varInfo.MaxDisplayValue > axis.Maximum))
											axis.Maximum = (double)varInfo.MaxDisplayValue;
										if (axis.AutomaticMaximum)
											axis.AutomaticMaximum = false;
										if (varInfo.MinDisplayValue != null && (!axis.AutomaticMinimum || varInfo.MinDisplayValue < axis.Minimum))
											axis.Minimum = (double)varInfo.MinDisplayValue;
										if (axis.AutomaticMinimum)
											axis.AutomaticMinimum = false;
									}

								if (series.CustomVertAxis == null)
								{ // Does not exist a corresponding axis yet -> create one
									// A new axis gets a 5-pixel offset, positions in pixels, and
									// side and grid from the option defaults; its title is hidden
									// because tChart1_AfterDraw draws the title itself.
									Axis newAxis = tChart1.Axes.Custom.New();
									newAxis.MaximumOffset = newAxis.MinimumOffset = 5;
									newAxis.Automatic = true;
									newAxis.PositionUnits = PositionUnits.Pixels;
									newAxis.OtherSide = optionsForm.defaultAxesPosition == AxesPosition.Right;
									newAxis.Grid.Visible = optionsForm.defaultAxesGrid;
									if (varInfo.MaxDisplayValue != null)
									{
										newAxis.AutomaticMaximum = false;
										newAxis.Maximum = (double)varInfo.MaxDisplayValue;
									}
									if (varInfo.MinDisplayValue != null)
									{
										newAxis.AutomaticMinimum = false;
										newAxis.Minimum = (double)varInfo.MinDisplayValue;
									}
									newAxis.Title.Visible = false;
									newAxis.Title.Text = varInfo.Unit;
									series.CustomVertAxis = newAxis;
								}
							}
						}
					}
					if (selectedArchive.Count > 0)
					{
						archives.Add((ArchiveInfo)archiveNode.Tag, selectedArchive);
					}


				}

				// Remove the series of the template that are no longer used
				{
					// removed shifts the index as the collection shrinks. Example: four template
					// series with used = [true, false, true, false]: index 1 is removed, later
					// series move down one, then the last one is removed at 3 - 1 = 2.
					int removed = 0;
					for (int i = 0; i < used.Length; i++)
					{
						if (used[i] == false)
						{
							((SeriesCollection)tChart1.Series).RemoveAt(i - removed);
                            
                            // Every stored series index above the removed one moves down by one,
                            // in varInfos and in the archive maps that feed the providers.
                            for (int j = 0; j < varInfos.Count; j++)
                            {
                                if (varInfos[j].SeriesIndex > i - removed)
                                {
                                    varInfos[j].SeriesIndex--;
                                    if (varInfos[j].TChartConfigIndex > -1)
                                        varInfos[j].TChartConfigIndex = varInfos[j].SeriesIndex;
                                }
                            }
                            foreach (SortedList<short, int> list in archives.Values)
                                for (int j = 0; j < list.Count; j++)
                                {
                                    short key = list.Keys[j];
                                    if (list[key] > i - removed)
                                        list[key]--;
                                }
							removed++;
						}
					}
				}

				// Remove all axes that have no series attached
				for (int i = 0; i < tChart1.Axes.Custom.Count; i++)
				{
					// After removing an axis with no series, i is decremented so the next axis,
					// now at the same index, is not skipped.
					Axis axis = tChart1.Axes.Custom[i];
					bool hasSeries = false;
					foreach (Series series in tChart1.Series)
					{
						if (axis == series.CustomVertAxis)
						{
							hasSeries = true;
							break;
						}
					}
					if (!hasSeries)
					{
						tChart1.Axes.Custom.Remove(axis);
						i--;
					}
				}

				// Initialize data providers for every archive
				foreach (KeyValuePair<ArchiveInfo, SortedList<short, int>> kvpArchive in archives)
				{
					HistoricalDataProvider hdp;
					if (kvpArchive.Value.Count < 1) continue;
					ArchiveInfo archiveInfo = kvpArchive.Key;

					try
					{
						// An ExternalException from opening an archive shows a message and skips
						// only that archive.
						hdp = new HistoricalDataProvider(archiveInfo.Uri, archiveInfo.StorageMode, kvpArchive.Value);
					}
					catch (ExternalException ex)
					{
						MessageBox.Show(Resource.MBoxErrorOccurred + ex.Message);
						continue;
					}
					hdp.ValueAdded += new EventHandler<ValueEventArgs>(hdp_ValueAdded);
					hdp.ValueReplaced += new EventHandler<ValueEventArgs>(hdp_ValueReplaced);
					historicalDataProviders.Add(hdp);
				}

				// Syncs the Record flags without adding null points, since the series were just
				// rebuilt.
				UpdateRecordingStates(false);

				// Created after the series exist, with the new varInfos so that its values go to
				// the right series indexes.
				currentDataProvider = new CurrentDataProvider(tChart1, varInfos);
				currentDataProvider.NewValue += new EventHandler<CurrentValueEventArgs>(currentDataProvider_NewValue);
				currentDataProvider.Start();

				PositionLegend();
			}
		}

		/// <summary>
		/// Marshals itself to the UI thread when needed. The legend height is measured with
		/// AutoSize on; for side legends the configured width and measured height are then fixed,
		/// and a width of 0 or less hides the legend.
		/// </summary>
		void PositionLegend()
		{
			if( tChart1.InvokeRequired )
			{
				tChart1.BeginInvoke((MethodInvoker)PositionLegend);
				return;
			}
			tChart1.Legend.AutoSize = true;
			PositionAxes();
			int legendHeight = tChart1.Legend.Height;
			tChart1.Legend.AutoSize = false;

			if (optionsForm.legendWidth <= 0)
				tChart1.Legend.Visible = false;
			else
			{
                tChart1.Legend.Visible = true;

                if (tChart1.Legend.Alignment == LegendAlignments.Right || tChart1.Legend.Alignment == LegendAlignments.Left)
                {
                    tChart1.Legend.Width = optionsForm.legendWidth;
                    tChart1.Legend.Height = legendHeight;
                }
                else
                    tChart1.Legend.AutoSize = true;
				
			}
		}

		/// <summary>
		/// Drawing once into a 1×1 bitmap sets label sizes so MaxLabelsWidth returns real values.
		/// </summary>
		private void PositionAxes()
		{
			if( tChart1.InvokeRequired )
			{
				tChart1.BeginInvoke((MethodInvoker)PositionAxes);
				return;
			}

			int left = 0, right = 0;
			lock (tChartLock)
			{
				// Draw to init all axis coordinates before calling Axis.CalcXPosValue(double):
				Bitmap measureBitmap = new Bitmap(1, 1);
				Graphics measureGraphics = Graphics.FromImage(measureBitmap);
				tChart1.Draw(measureGraphics);

				foreach (Axis axis in tChart1.Axes.Custom)
				{
					// space for axis and cover space - contains tmpAxis -> MaxLabelsWidth() and Title.TextWidth():
					int space = (int)Math.Round((float)(Math.Max(axis.MaxLabelsWidth(), tChart1.Graphics3D.TextWidth(axis.Title.Text)))) + 10;
					if (!axis.OtherSide)
					{
						axis.RelativePosition = left;
						left -= space;
					}
					else
					{
						axis.RelativePosition = right;
						right -= space;
					}
				}
				measureGraphics.Dispose();
				measureBitmap.Dispose();

                // adjust Chart rect to fit axes exactly
                if (tChart1.Legend.Alignment == LegendAlignments.Right)
                {
                    tChart1.Panel.MarginLeft = (21 + left * -1);
                    tChart1.Legend.HorizMargin = (right * -1);
                }
                else if (tChart1.Legend.Alignment == LegendAlignments.Left)
                {
                    tChart1.Panel.MarginRight = (21 + right * -1);
                    tChart1.Legend.HorizMargin = (left * -1);
                }
                else
                {
                    tChart1.Panel.MarginLeft = (21 + left * -1);
                    tChart1.Panel.MarginRight = (21 + right * -1);
                }

				
			}
		}

		/// <summary>
		/// Creates a line with a random colour (each channel 0 to 254), date-time X values kept in
		/// ascending order, and nulls left unpainted, which is what makes the null points elsewhere
		/// show as gaps.
		/// </summary>
		private Steema.TeeChart.Styles.Line CreateNewLine()
		{
			Steema.TeeChart.Styles.Line line = new Steema.TeeChart.Styles.Line();
			line.ColorEach = false;
			line.Color = Color.FromArgb(rnd.Next(255), rnd.Next(255), rnd.Next(255));
			line.Marks.Callout.ArrowHead = Steema.TeeChart.Styles.ArrowHeadStyles.None;
			line.Marks.Callout.ArrowHeadSize = 8;
			line.Marks.Callout.Brush.Color = Color.Black;
			line.Marks.Callout.Distance = 0;
			line.Marks.Callout.Draw3D = false;
			line.Marks.Callout.Length = 10;
			line.Marks.Callout.Style = Steema.TeeChart.Styles.PointerStyles.Rectangle;
			line.Marks.Callout.Visible = false;
			line.Title = "line";
			line.TreatNulls = Steema.TeeChart.Styles.TreatNullsStyle.DontPaint;
			line.XValues.DateTime = true;
			line.XValues.DataMember = "X";
			line.XValues.Order = Steema.TeeChart.Styles.ValueListOrder.Ascending;
			line.YValues.DataMember = "Y";
			return line;
		}

		#endregion

		#region Axis and TimeSpan/DateTime synchronization

		/// <summary>
		/// Derives the span from the bottom axis. Example: 10:30 to 12:00 gives 01:30:00 in the
		/// box.
		/// </summary>
		private void UpdateTimeSpanControl()
		{
			if (this.InvokeRequired)
			{
				this.BeginInvoke((MethodInvoker)UpdateTimeSpanControl);
				return;
			}
            DateTime from = DateTime.FromOADate(tChart1.Axes.Bottom.Minimum);
            DateTime to = DateTime.FromOADate(tChart1.Axes.Bottom.Maximum);
			timeSpan = to - from;
			timeSpanComboBox.Text = timeSpan.ToString();
		}

		/// <summary>
		/// Copies the bottom-axis range into both pickers; it marshals to the UI thread when called
		/// from elsewhere.
		/// </summary>
		private void UpdateDateTimeControl()
		{
			if (this.InvokeRequired)
			{
				this.BeginInvoke((MethodInvoker)UpdateDateTimeControl);
				return;
			}
            DateTime from = DateTime.FromOADate(tChart1.Axes.Bottom.Minimum);
            DateTime to = DateTime.FromOADate(tChart1.Axes.Bottom.Maximum);
			dateTimePicker1.Value = from;
			dateTimePicker2.Value = to;

		}

		/// <summary>
		/// OADate units are days, so a window up to one day shows times only; wider windows add the
		/// date.
		/// </summary>
		private void UpdateTimeLabels()
		{
			if (tChart1.Axes.Bottom.Maximum - tChart1.Axes.Bottom.Minimum <= 1)
				tChart1.Axes.Bottom.Labels.DateTimeFormat = "HH:mm:ss";
			else
				tChart1.Axes.Bottom.Labels.DateTimeFormat = "dd.MM. HH:mm";
			// While the cursor is active the header is left alone, because cursorTool_Change
			// writes the cursor time there.
			if (cursorTool != null && cursorTool.Active)
				return;
			tChart1.Header.Text = title + "   " + DateTime.FromOADate(tChart1.Axes.Bottom.Minimum).ToString() + " - " + DateTime.FromOADate(tChart1.Axes.Bottom.Maximum).ToString();
		}

		/// <summary>
		/// Removes points that are not displayed by the panel and requests the missing data.
		/// </summary>
		private void UpdateSeries()
		{
			if (tChart1.InvokeRequired)
			{
				tChart1.BeginInvoke((MethodInvoker)UpdateSeries);
				return;
			}
            UpdateDateTimeControl();
			UpdateTimeLabels();
			tChart1.Refresh();
            try
            {
                Monitor.Enter(tChartLock);
                // Example with a last request of 10:00 to 10:10: a narrower window lands here.
                // Each series keeps only its newest point (Delete(0, Count - 1)) and the full
                // range is requested again.
                if (oldAxisMax - oldAxisMin > tChart1.Axes.Bottom.Maximum - tChart1.Axes.Bottom.Minimum) // no overlapping points, so we can delete instead of replacing
                {
                    foreach (Series series in tChart1.Series)
                        if (series.Count > 1)
                            series.Delete(0, series.Count - 1);
                    RequestData(tChart1.Axes.Bottom.Minimum, tChart1.Axes.Bottom.Maximum, true, true, true);
                }
                else
                {
                    // 09:50 to 10:00 lies wholly before the old range: points are cleared, running
                    // requests are stopped, and the full range is loaded searching backwards.
                    if (tChart1.Axes.Bottom.Maximum <= oldAxisMin) // completely new range
                    {
                        lock (tChartLock)
                        {
                            foreach (Series series in tChart1.Series)
                                if (series.Count > 1)
                                    series.Delete(0, series.Count - 1);
                        }
                        foreach (HistoricalDataProvider hdp in historicalDataProviders)
                            hdp.Stop();
                        RequestData(tChart1.Axes.Bottom.Minimum, tChart1.Axes.Bottom.Maximum, true, true, true);
                    }
                    else if (tChart1.Axes.Bottom.Minimum >= oldAxisMax) // completely new range
                    {
                        lock (tChartLock)
                        {
                            foreach (Series series in tChart1.Series)
                                if (series.Count > 1)
                                    series.Delete(0, series.Count - 1);
                        }
                        foreach (HistoricalDataProvider hdp in historicalDataProviders)
                            hdp.Stop();
                        RequestData(tChart1.Axes.Bottom.Minimum, tChart1.Axes.Bottom.Maximum, true, true, false);
                    }
                    else if (tChart1.Axes.Bottom.Minimum < oldAxisMin && tChart1.Axes.Bottom.Maximum <= oldAxisMax) // seek historic
                    {
                        lock (tChartLock)
                        {
                            foreach (Series series in tChart1.Series)
                                if (series.Count > 1)
                                {
                                    int tmp = series.GetIndexOfNearestPointBelowOrEqualTo(tChart1.Axes.Bottom.Maximum);
                                    if (tmp >= 0 && tmp < series.Count - 3) series.Delete(tmp + 2, series.Count - tmp - 3);
                                }
                        }
                        RequestData(tChart1.Axes.Bottom.Minimum, oldAxisMin, true, false, true);
                    }
                    else if (tChart1.Axes.Bottom.Maximum > oldAxisMax && tChart1.Axes.Bottom.Minimum >= oldAxisMin) // seek current
                    {
                        lock (tChartLock)
                        {
                            foreach (Series series in tChart1.Series)
                                if (series.Count > 1)
                                {
                                    int tmp = series.GetIndexOfNearestPointBelowOrEqualTo(tChart1.Axes.Bottom.Minimum);
                                    if (tmp > 0) series.Delete(0, tmp);
                                }
                        }
                        RequestData(oldAxisMax, tChart1.Axes.Bottom.Maximum, false, true, false);
                    }
                    else if (tChart1.Axes.Bottom.Minimum < oldAxisMin && tChart1.Axes.Bottom.Maximum > oldAxisMax) //zoom out / wide range
                    {
                        RequestData(tChart1.Axes.Bottom.Minimum, oldAxisMin, true, false, true);
                        RequestData(oldAxisMax, tChart1.Axes.Bottom.Maximum, false, true, false);
                    }
                    else //zoom in / narrow range
                    {
                        // With the earlier checks, this is reached when the range equals the last
                        // requested one, so there is nothing to load and the stored range stays as
                        // it was.
                        return;
                    }
                }
                oldAxisMin = tChart1.Axes.Bottom.Minimum;
                oldAxisMax = tChart1.Axes.Bottom.Maximum;
            }
            finally
            {
                Monitor.Exit(tChartLock);
            }
		}

		/// <summary>
		/// Navigates to the specified time interval [from;to].
		/// </summary>
                public void GoTo(DateTime from, DateTime to)
		{
			Pause();
			lock (tChartLock)
			{
				tChart1.Axes.Bottom.SetMinMax(from, to);
			}
			UpdateTimeSpanControl();
			UpdateSeries();
		}

		/// <summary>
		/// Retreives data from all archives.
		/// </summary>
		/// <param name="fromOADate">Start time stamp of the chart's axis in OADate</param>
		/// <param name="toOADate">End time stamp of the chart's axis in OADate</param>
		private void RequestData(double fromOADate, double toOADate, bool includePointBeforeRange, bool includePointAfterRange, bool seekBackwards)
		{
			ThreadPool.QueueUserWorkItem(delegate(Object o)
			{
				DateTime from = DateTime.FromOADate(fromOADate);
				DateTime to = DateTime.FromOADate(toOADate);
				int pixelLen = tChart1.Axes.Bottom.CalcXPosValue(toOADate) - tChart1.Axes.Bottom.CalcXPosValue(fromOADate);
				try
				{
					Interlocked.Increment(ref hdRequestCount);
					if (loadingPictureBox.IsHandleCreated)
					{
						loadingPictureBox.Invoke((MethodInvoker)delegate()
						{
							loadingPictureBox.Visible = true;
						});
					}
                    DateTime?[] aInterimBlackPointTimestamps;
                    lock (tChartLock)
                    {
                        // Add interim black points to improve perceived responsiveness:
                        aInterimBlackPointTimestamps = new DateTime?[tChart1.Series.Count];
                        for (int i = 0; i < tChart1.Series.Count && i < aInterimBlackPointTimestamps.Length; i++)
                        {
                            Series series = tChart1.Series[i];
                            int upperPointIdx = series.GetIndexOfNearestPointBelowOrEqualTo(toOADate) + 1;
                            // Example: X values 1 to 12, from 0, to 10, middle 5. The walk starts
                            // at X=11 and stops at X=4, the first value below 5; the ++ then lands
                            // on X=5, and a null point goes 1 ms before it.
                            for (int n = 0; n < 10 && upperPointIdx >= 0 && upperPointIdx < series.Count; upperPointIdx--, n++)
                            // Go back 10 data points start looking for a suiting UNIX timestamp after the middle of the from-to span
                            // (necessary because cleanUpTimer performs the respective removal of data):
                            {
                                if (series.XValues[upperPointIdx] < fromOADate + (toOADate - fromOADate) / 2)
                                    break;
                            }
                            upperPointIdx++;
                            // ... -> series[afterPoint] -> to -> series[afterPoint+1]
                            if (upperPointIdx >= 0 && upperPointIdx < series.Count)
                            {
                                aInterimBlackPointTimestamps[i] = DateTime.FromOADate(series.XValues[upperPointIdx]).AddMilliseconds(-1);
                                series.Add(aInterimBlackPointTimestamps[i].Value, null);
                            }
                        }
                    }
					try
					{
						// The index is a short, and the loop stops as soon as the chart is
						// disposed.
						for (short i = 0; i < historicalDataProviders.Count && !isDisposed; i++) // disposing of chart is main reason why hdp could be removed from list
                        {
                            try
                            {
                                if (!historicalDataProviders[i].IsDisposed) 
                                    historicalDataProviders[i].GetHistoricalData(from, to, includePointBeforeRange, includePointAfterRange, seekBackwards, pixelLen);
                            }
                            catch (InvalidOperationException) // can happen when an artefact is terminated while trying to load historical data of that one, e.g. by Remote-Shell
                            {}
                        }
					}
					finally
					{
                        // Each interim point is found again by its exact X value and deleted; the
                        // length check covers series count changes in between.
                        lock (tChartLock)
                        {
                            // Delete interim black points:
                            for (int i = 0; i < tChart1.Series.Count && i < aInterimBlackPointTimestamps.Length; i++)
                                if (aInterimBlackPointTimestamps[i].HasValue)
                                {
                                    Series series = tChart1.Series[i];
                                    double xvalue = aInterimBlackPointTimestamps[i].Value.ToOADate();
                                    int idx = series.GetIndexOfNearestPointBelowOrEqualTo(xvalue);
                                    if (idx != -1 && series.XValues[idx] == xvalue)
                                        series.Delete(idx);
                                }
                        }
						if (tChart1.IsHandleCreated)
							tChart1.BeginInvoke((MethodInvoker)delegate() { tChart1.Refresh(); });
						// Only the request that brings the counter back to zero hides the loading
						// image.
						Interlocked.Decrement(ref hdRequestCount);
						if (hdRequestCount == 0 && loadingPictureBox.IsHandleCreated)
						{
							loadingPictureBox.Invoke((MethodInvoker)delegate()
							{
								loadingPictureBox.Visible = false;
							}
							);
						}
					}
				}
				catch (System.Exception ex)
				{
					// Anything else thrown while loading is logged with its message; the work item
					// ends quietly.
					GaldaTiaInterface.CurrentInstance.Log("Failed to load data from archive: " + ex.Message, 17);
				}

			}
			);

		}

		#endregion End Axis and TimeSpan/DateTime synchronization
        
        /// <summary>
        /// isDisposed is set first, so the Dispose(true) at the end goes straight to freeing
        /// components instead of routing back here. Timers are stopped and unhooked before
        /// disposal, and the control removes itself from its parent.
        /// </summary>
        public void Dispose()
		{
			isDisposed = true;

			fileChangedListener.Dispose();
			refreshTimer.Stop();
			cleanUpTimer.Stop();
			refreshTimer.Elapsed -= new ElapsedEventHandler(refreshTimer_Elapsed);
			cleanUpTimer.Elapsed -= new ElapsedEventHandler(cleanUpTimer_Elapsed);

			refreshTimer.Dispose();
			cleanUpTimer.Dispose();
			if (Parent != null)
				Parent.Controls.Remove(this);
			foreach (HistoricalDataProvider hdp in historicalDataProviders)
				hdp.Dispose();
			if (currentDataProvider != null)
				currentDataProvider.Dispose();

			this.Dispose(true);
			GC.SuppressFinalize(this);
		}

		/// <summary>
		/// Raised after the control has been disposed, from Delete.
		/// </summary>
		public event EventHandler Deleted;

		private void Delete()
		{
			Dispose();
			if (Deleted != null)
				Deleted(this, EventArgs.Empty);
		}

		public void deleteToolStripMenuItem_Click(object sender, EventArgs e)
		{
			// Asks for confirmation first; only Yes disposes the chart and raises Deleted.
			if (MessageBox.Show(Resource.ResourceManager.GetString("MBoxDeleteChart"), "", MessageBoxButtons.YesNo) == DialogResult.Yes)
				Delete();
		}

		/// <summary>
		/// Loading a template replaces the chart's tools, so the cursor and annotation are added
		/// back, and zoom and pan are allowed only with the zoom right.
		/// </summary>
		private void AfterLoadTChartconfig()
		{
			// Initialize cursor and annotation tool
			tChart1.Tools.Clear();
			tChart1.Tools.Add(cursorTool);
			tChart1.Tools.Add(annotationTool);

			// Disable Pan/Zoom for users in the observer group
			if ((rights & Rights.PostpChangeZoom) == Rights.PostpChangeZoom)
			{
				tChart1.Zoom.Allow = true;
				tChart1.Panning.Allow = ScrollModes.Both;
			}
			else
			{
				tChart1.Zoom.Allow = false;
				tChart1.Panning.Allow = ScrollModes.None;
			}
		}

		/// <summary>
		/// Order matters: template and options first, then strips, play state and custom spans,
		/// then the variables checked in the selection form, then InitSeries, and last the time
		/// range and data request.
		/// </summary>
		public void LoadConfig(MdsConfigDb config, Guid chartGuid, int configVersion)
		{
			string filter = "ChartControlGuid = '" + chartGuid + "'";
			var chartControlRow = config.ChartControl.FindByGuid(chartGuid);
			var toolStripRows = ExtensionMethods.Select<MdsConfigDb.ToolStripRow>(config.ToolStrip, filter);
			var seriesRows = ExtensionMethods.Select<MdsConfigDb.SeriesRow>(config.Series, filter);
			var archiveRows = ExtensionMethods.Select<MdsConfigDb.AdditionalArchiveRow>(config.AdditionalArchive, filter);
            // Custom spans are not filtered by chart, so every chart's rows are read.
            var customTimeSpanRow = ExtensionMethods.Select<MdsConfigDb.CustomTimeSpanRow>(config.CustomTimeSpan, "");

			guid = chartControlRow.Guid;
            optionsForm.title = title = chartControlRow.Title;
			optionsForm.refreshTime = refreshTimer.Interval = chartControlRow.RefreshInterval;
			optionsForm.drawPointsImmediatly = chartControlRow.DrawPointsImmediatly;

			// Load chart appearance from the chart template file
			string tChartPath = Path.Combine(GaldaTiaInterface.CurrentInstance.ConfigPath, guid.ToString());
			if (File.Exists(tChartPath))
			{
				tChart1.Import.Template.Load(tChartPath);
				AfterLoadTChartconfig();
                // Templates do not store axis offsets, so the same 5 pixels InitSeries uses are
                // set again.
                foreach (Axis axis in tChart1.Axes.Custom)
                { 
                     //set offset, because tchartconfig do not include offsets
                    axis.MaximumOffset = axis.MinimumOffset = 5; 

                }
				useTChartConfig = true;
			}
			else
			{
				useTChartConfig = false;
			}
			// Each optional column is applied only when the row has a value; otherwise the option
			// keeps its current setting.
			if (!chartControlRow.IsNull("LegendWidth")) optionsForm.legendWidth = chartControlRow.LegendWidth;
			if (!chartControlRow.IsNull("HasLegendCheckBoxes")) tChart1.Legend.CheckBoxes = optionsForm.hasLegendCheckBoxes = chartControlRow.HasLegendCheckBoxes;
			if (!chartControlRow.IsNull("DefaultAxesPosition")) optionsForm.defaultAxesPosition = chartControlRow.DefaultAxesPosition;
			if (!chartControlRow.IsNull("DefaultAxesGrid")) optionsForm.defaultAxesGrid = chartControlRow.DefaultAxesGrid;
			if (!chartControlRow.IsNull("HasAnnotation")) annotationTool.Active = optionsForm.hasAnnotation = chartControlRow.HasAnnotation;

			// Add ToolStrips to ToolStripContainers
			foreach (MdsConfigDb.ToolStripRow tsRow in toolStripRows)
			{
				ToolStrip curStrip;
                ToolStripMenuItem menu;
                switch (tsRow.Type)
				{
                    // Custom strips are skipped; an unknown type or panel throws and stops the
                    // load.
                    case ToolStripType.Custom:
                        continue;
                    case ToolStripType.DateTime:
                        curStrip = dateTimeToolStrip;
                        menu = dateTimeToolStripMenuItem;
                        break;
                    case ToolStripType.TimeSpan:
                        curStrip = timeSpanToolStrip;
                        menu = timeSpanToolStripMenuItem;
                        break;
                    case ToolStripType.Zoom:
                        curStrip = zoomToolStrip;
                        menu = zoomToolStripMenuItem;
                        break;
                    case ToolStripType.Navigate:
                        curStrip = navigateToolStrip;
                        menu = navigateToolStripMenuItem;
                        break;
                    case ToolStripType.Settings:
                        curStrip = settingsToolStrip;
                        menu = settingsToolStripMenuItem;
                        break;
                    default:
                        throw new System.Exception("Unkown ToolStripType: " + tsRow.Type.ToString());
				}

                // remove the strip from its current parent
                curStrip.Parent.Controls.Remove(curStrip);

                // Toggle Checked status of menuItem and visibility of ToolStrip:
                curStrip.Visible = menu.Checked = tsRow.IsVisible;

				switch (tsRow.Panel)
				{
				case ToolStripPanelType.Top:
					toolStripContainer1.TopToolStripPanel.Controls.Add(curStrip);
					break;

				case ToolStripPanelType.Bottom:
					toolStripContainer1.BottomToolStripPanel.Controls.Add(curStrip);
					break;

				case ToolStripPanelType.Left:
					toolStripContainer1.LeftToolStripPanel.Controls.Add(curStrip);
					break;

				case ToolStripPanelType.Right:
					toolStripContainer1.RightToolStripPanel.Controls.Add(curStrip);
					break;
                default:
					throw new System.Exception("Unkown ToolStripPanel: " + tsRow.Panel.ToString());
				}
				curStrip.Location = tsRow.Location;
			}

			if (chartControlRow.IsPaused) Pause(); else Play();

            // Delete all default custom TimeSpans before loading user defined stuff
            if(configVersion > 0)
                customTimeSpans.Clear();

            foreach (MdsConfigDb.CustomTimeSpanRow tsRow in customTimeSpanRow)
            {
                if(!customTimeSpans.ContainsKey(tsRow.Name))
                    customTimeSpans.Add(tsRow.Name, tsRow.TimeSpan);
            }


			// for every archive that has been used add additional archive rows
			foreach (MdsConfigDb.AdditionalArchiveRow aaRow in archiveRows)
			{
				varSelectionForm.dsForm.AddArchive(aaRow.Uri);
			}
			varSelectionForm.ReloadAdditionalArchiveUris();

			// Checkbox selected items
			foreach (MdsConfigDb.SeriesRow sRow in seriesRows)
			{
				VariableInfo vi = varSelectionForm.GetVariable(sRow.VarGuid);
				if (vi != null)
				{
					varSelectionForm.CheckVariable(sRow.VarGuid);
					vi.TChartConfigIndex = sRow.IsTChartSeriesIDNull() ? -1 : sRow.TChartSeriesID;
					// With a template in use, the variable is put into varInfos so InitSeries
					// finds its saved template index among the old entries.
					if (useTChartConfig && !varInfos.Any(varInfo => varInfo.Guid == vi.Guid)) varInfos.Add(vi);
				}
			}

			// Initialize series with selected variables
			InitSeries();

			// Adopt time section
			timeSpan = chartControlRow.MaxTimeAxis - chartControlRow.MinTimeAxis;
			// A paused chart gets its saved range back; a live chart keeps the saved width but
			// ends at now.
			if (paused)
				tChart1.Axes.Bottom.SetMinMax(chartControlRow.MinTimeAxis, chartControlRow.MaxTimeAxis);
			else
				tChart1.Axes.Bottom.SetMinMax(DateTime.Now - timeSpan, DateTime.Now);
			tChart1.Draw(Graphics.FromImage(new Bitmap(1, 1))); // necessary to update axis positions before axis.CalcXPosValue() is called in UpdateSeries()

			// Update Series, DateTimePicker and TimeSpanComboBox
			UpdateSeries();
			UpdateTimeSpanControl();

			// Redraw everything
			this.Invalidate(true);
			this.PerformLayout();
			loadingPictureBox.CenterOn( tChart1.Chart.ChartRect );
		}

		/// <summary>
		/// Adds this chart's rows to the dataset and returns its Guid.
		/// </summary>
		public Guid SaveConfig(MdsConfigDb config)
		{
			// Add Table to config xml

			var chartControlRow = config.ChartControl.AddChartControlRow(guid, title, optionsForm.refreshTime,
				paused, DateTime.FromOADate(tChart1.Axes.Bottom.Minimum), DateTime.FromOADate(tChart1.Axes.Bottom.Maximum), 
				optionsForm.drawPointsImmediatly, optionsForm.legendWidth, optionsForm.hasLegendCheckBoxes, 
				optionsForm.hasAnnotation, optionsForm.defaultAxesPosition, optionsForm.defaultAxesGrid);


			// Save the chart appearance in the chart template file
			string tChartPath = Path.Combine(GaldaTiaInterface.CurrentInstance.ConfigPath, guid.ToString());
			bool customTChartConfig = false;
			// A template is written only after the editor was used or when one already exists. All
			// points are cleared first and the range reset; the data request UpdateSeries queues
			// has to wait for tChartLock until the save is done.
			if (optionsForm.hasUsedEditor || System.IO.File.Exists(tChartPath))
			{
				// remove points form template which create problems with huge amount of data
				tChart1.Export.Template.IncludeData = false;
				lock (tChartLock)
				{
                    // clear series before export
					foreach (Series series in tChart1.Series)
						series.Clear();

					oldAxisMin = oldAxisMax = double.MaxValue;
					UpdateSeries();

                    // Saves the series and all customaxes
                    tChart1.Export.Template.Save(tChartPath);
				}
				customTChartConfig = true;
			}

			// Save toolstrips
			SaveToolStrip(dateTimeToolStrip, config, ToolStripType.DateTime);
			SaveToolStrip(timeSpanToolStrip, config, ToolStripType.TimeSpan);
			SaveToolStrip(navigateToolStrip, config, ToolStripType.Navigate);
			SaveToolStrip(zoomToolStrip, config, ToolStripType.Zoom);
			SaveToolStrip(settingsToolStrip, config, ToolStripType.Settings);
			
			// Save all the series that have been selected from the archives
			foreach (VariableInfo varInfo in varInfos)
			{
                // Without a template the saved index is -1, so LoadConfig does not bind the
                // variable to a template series.
                config.Series.AddSeriesRow(chartControlRow, varInfo.Guid, customTChartConfig ? varInfo.TChartConfigIndex : -1);
			}

			// Save all additional archives that have been used so far in AdditionalArchiveRow
			foreach (ArchiveOptions key in varSelectionForm.dsForm.listBox.Items)
			{
                config.AdditionalArchive.AddAdditionalArchiveRow(chartControlRow, key.Uri);
			}

            foreach (KeyValuePair<string, TimeSpan> kV in customTimeSpans)
            {
                // Names the table already contains, by its primary key, are not added again.
                if (!config.CustomTimeSpan.Rows.Contains(kV.Key))
                {
                    config.CustomTimeSpan.AddCustomTimeSpanRow(kV.Key, kV.Value);
                }
            }

            return guid;
		}

		/// <summary>
		/// The panel is read from the strip's parent. The location is always saved as (0,0), so
		/// LoadConfig places each strip at its panel's origin.
		/// </summary>
		private void SaveToolStrip(ToolStrip toolStrip, MdsConfigDb config, ToolStripType type)
		{
			var tsRow = config.ToolStrip.NewToolStripRow();
			tsRow.ChartControlGuid = guid;
			tsRow.Type = type;
			tsRow.IsVisible = toolStrip.Visible;
			if (toolStrip.Parent == toolStripContainer1.TopToolStripPanel)
				tsRow.Panel = ToolStripPanelType.Top;
			else if (toolStrip.Parent == toolStripContainer1.BottomToolStripPanel)
				tsRow.Panel = ToolStripPanelType.Bottom;
			else if (toolStrip.Parent == toolStripContainer1.LeftToolStripPanel)
				tsRow.Panel = ToolStripPanelType.Left;
			else if (toolStrip.Parent == toolStripContainer1.RightToolStripPanel)
				tsRow.Panel = ToolStripPanelType.Right;
			tsRow.Location = new Point(0, 0);
			config.ToolStrip.AddToolStripRow(tsRow);

		}

		public void optionsToolStripMenuItem_Click(object sender, EventArgs e)
		{
			try
			{
				tChart1.Invalidated += new InvalidateEventHandler(tChart1_Invalidated);
				if (ShowDialogWhileFormNotTopMost(optionsForm.ShowDialog) != DialogResult.OK)
					return;
			}
			finally
			{
				tChart1.Invalidated -= new InvalidateEventHandler(tChart1_Invalidated);
			}
			// Runs only after OK. Axes of series missing from the custom axis collection are added
			// back, and side and grid follow the defaults only when no template controls them.
			PositionLegend();
			refreshTimer.Interval = optionsForm.refreshTime;

            title = optionsForm.title;
			annotationTool.Active = optionsForm.hasAnnotation;
			tChart1.Legend.CheckBoxes = optionsForm.hasLegendCheckBoxes;
			foreach (Series series in tChart1.Series)
				if (!tChart1.Axes.Custom.Contains(series.CustomVertAxis))
					tChart1.Axes.Custom.Add(series.CustomVertAxis);

			if (!useTChartConfig)
				foreach (Axis axis in tChart1.Axes.Custom)
				{
					axis.OtherSide = optionsForm.defaultAxesPosition == AxesPosition.Right;
					axis.Grid.Visible = optionsForm.defaultAxesGrid;
				}


			PositionAxes();
		} 

		void tChart1_Invalidated(object sender, InvalidateEventArgs e)
		{
			
		}


		public void Print()
		{
			tChart1.Printer.Print();
		}

		public void PrintDlg()
		{
			ShowWhileFormNotTopMost(() => { tChart1.Printer.Preview(); });
		}

		private void ShowWhileFormNotTopMost(Action show)
		{
			ShowDialogWhileFormNotTopMost(delegate { show(); return DialogResult.None; });
		}

		/// <summary>
		/// Temporarily lowers a TopMost parent so the dialog is not hidden behind it, restores it
		/// afterwards and repaints.
		/// </summary>
		private DialogResult ShowDialogWhileFormNotTopMost(Func<DialogResult> showDialog)
		{
			bool setBack = false;

			// Because of the possibility of Form.TopMost being set to true, we need to set it
			// to false while the object is visible (otherwise the form still remains on top).
			if (ParentForm.TopMost)
			{
				ParentForm.TopMost = false;
				setBack = true;
			}

			DialogResult dlgResult = DialogResult.None;

			if (showDialog != null)
				dlgResult = showDialog();

			// Show the form again on top if needed
			if (setBack)
			{
				ParentForm.TopMost = true;
				this.Invalidate(true);
			}

			return dlgResult;

		}

		public void Export(string fileUri)
		{
			// Everything after the last dot is the extension, and it is compared case-sensitively:
			// "a.csv" saves text, "a.JPG" and a name without a dot both throw.
			string fileExtension = fileUri.Substring(fileUri.LastIndexOf('.') + 1);

			switch(fileExtension)
			{
			case "jpg":
			case "jpeg":
				tChart1.Export.Image.JPEG.Save(fileUri);
				break;
			case "xls":
				tChart1.Export.Data.Excel.Save(fileUri);
				break;
			case "txt":
			case "csv":
				tChart1.Export.Data.Text.Save(fileUri);
				break;
			default:
                throw new Exception();
			}
		}

		public void ExportDlg()
		{
			ShowWhileFormNotTopMost(tChart1.Export.ShowExportDialog);
		}

		/// <summary>
		/// The rights are stored for AfterLoadTChartconfig and ChartControl_Load; without the zoom
		/// right the navigation, zoom, date and span strips and the crosshairs are disabled.
		/// </summary>
		public void ApplyRights(Rights rights)
		{
			this.rights = rights;

			if ((rights & Rights.PostpChangeViewSettings) == Rights.PostpChangeViewSettings)
				selectChannelsToolStripMenuItem.Enabled = true;
			else 
				selectChannelsToolStripMenuItem.Enabled = false;

			if ((rights & Rights.PostpChangeChartProperties) == Rights.PostpChangeChartProperties)
				optionsToolStripMenuItem.Enabled = true;
			else
				optionsToolStripMenuItem.Enabled = false;

			if ((rights & Rights.PostpChangeTChartProperties) == Rights.PostpChangeTChartProperties)
				optionsForm.tChartSettingsButton.Enabled = true;
			else
				optionsForm.tChartSettingsButton.Enabled = false;

			// Disable Pan/Zoom for users in the observer group
			if ((this.rights & Rights.PostpChangeZoom) == Rights.PostpChangeZoom)
			{
				tChart1.Zoom.Allow = true;
				tChart1.Panning.Allow = ScrollModes.Both;
                navigateToolStrip.Enabled = zoomToolStrip.Enabled = dateTimeToolStrip.Enabled = timeSpanToolStrip.Enabled = crosshairsToolStripButton.Enabled = true;
			}
			else
			{
				tChart1.Zoom.Allow = false;
				tChart1.Panning.Allow = ScrollModes.None;
                navigateToolStrip.Enabled = zoomToolStrip.Enabled = dateTimeToolStrip.Enabled = timeSpanToolStrip.Enabled = crosshairsToolStripButton.Enabled = false;
			}

			// disable adding new archives in dialog if not enough rights
			varSelectionForm.ApplyRights(rights);
		}

		private void tChart1_Layout(object sender, LayoutEventArgs e)
		{
			loadingPictureBox.CenterOn( tChart1.Chart.ChartRect );
		}

		/// <summary>
		/// Turning the cursor on pauses the chart; turning it off puts the range back into the
		/// header.
		/// </summary>
		private void crosshairsToolStripButton_Click(object sender, EventArgs e)
		{
			if (cursorTool == null) return;
			cursorTool.Active = crosshairsToolStripButton.Checked;
			if (cursorTool.Active)
				Pause();
			else
				UpdateTimeLabels();
		}

		/// <summary>
		/// Adds the cursor and annotation tools and applies the zoom right, as
		/// AfterLoadTChartconfig does.
		/// </summary>
		private void ChartControl_Load(object sender, EventArgs e)
		{
			tChart1.Tools.Clear();
			tChart1.Tools.Add(cursorTool);
			tChart1.Tools.Add(annotationTool);

            // Disable Pan/Zoom for users in the observer group
            if ((rights & Rights.PostpChangeZoom) == Rights.PostpChangeZoom)
            {
                tChart1.Zoom.Allow = true;
                tChart1.Panning.Allow = ScrollModes.Both;
            }
            else
            {
                tChart1.Zoom.Allow = false;
                tChart1.Panning.Allow = ScrollModes.None;
            }

			tChart1.PerformLayout();
		}

		private void cursorTool_Change(object sender, CursorChangeEventArgs e)
		{
			// Automatic repainting is off, so the header change needs an explicit Refresh to be
			// visible.
			tChart1.Header.Text = title + "   " + DateTime.FromOADate(e.XValue).ToString();
			tChart1.Refresh();
		}

		private void menuPictureBox_Click(object sender, EventArgs e)
		{
			// Opens the context menu at the chart's top-right corner, its right edge aligned with
			// the chart.
			contextMenuStrip.Show(tChart1, new Point(tChart1.Width - contextMenuStrip.Width, 0));
		}

		/// <summary>
		/// Strips can be shown or hidden elsewhere, for example by LoadConfig, so the check marks
		/// are refreshed before the menu opens.
		/// </summary>
		private void contextMenuStrip_Opening(object sender, System.ComponentModel.CancelEventArgs e)
		{
            navigateToolStripMenuItem.Checked = navigateToolStrip.Visible;
            zoomToolStripMenuItem.Checked = zoomToolStrip.Visible;
            dateTimeToolStripMenuItem.Checked = dateTimeToolStrip.Visible;
            timeSpanToolStripMenuItem.Checked = timeSpanToolStrip.Visible;
            settingsToolStripMenuItem.Checked = settingsToolStrip.Visible;
		}
		
		public void ChangeLanguage(int languageId)
		{
			// 7 activates the German TeeChart texts; every other id activates English.
			if (languageId == 7)
				Steema.TeeChart.Languages.German.Activate();
			else
				Steema.TeeChart.Languages.English.Activate();
		}

		private void printToolStripButton_Click(object sender, EventArgs e)
		{
			this.PrintDlg();
		}

		private void ToolStripItem_MouseEnter(object sender, EventArgs e)
		{
			ToolStripItem item = (ToolStripItem)sender;
			// Shown 20 pixels above the item, at its X position in the owning strip.
			currentToolTip.Show(item.ToolTipText, item.Owner, item.Bounds.X, -20);
		}

		private void ToolStripItem_MouseLeave(object sender, EventArgs e)
		{
			ToolStripItem item = (ToolStripItem)sender;
			currentToolTip.Hide(item.Owner);
		} 

        public static class ObjectHelper<T>
        {
            /// <summary>
            /// Compares public writable properties, then public fields, both instance and static;
            /// the first non-zero result wins. Members whose value on x is null or not IComparable
            /// are skipped, and 0 means no compared member differed.
            /// </summary>
            public static int Compare(T x, T y)
            {
                var type = typeof(T);
                var properties = type.GetProperties(BindingFlags.Instance | BindingFlags.Static | BindingFlags.Public);
                var fields = type.GetFields(BindingFlags.Instance | BindingFlags.Static | BindingFlags.Public);

                int result = 0;

                foreach (var property in properties)
                {
                    if (property.CanWrite)
                    {
                        var comparable = property.GetValue(x, null) as IComparable;
                        if (comparable != null)
                        {
                            var rhs = property.GetValue(y, null);
                            result = comparable.CompareTo(rhs);
                            if (result != 0)
                                return result;
                        }
                    }
                }

                foreach (var field in fields)
                {
                    var comparable = field.GetValue(x) as IComparable;
                    if (comparable != null)
                    {
                        var rhs = field.GetValue(y);
                        result = comparable.CompareTo(rhs);
                        if (result != 0)
                            return result;
                    }
                }

                return result;
            }
        }
	}
}
