/*
 * Shows selected variables as time-series lines in a Steema TeeChart user control, fed by one
 * CurrentDataProvider for live values and one HistoricalDataProvider per archive. A 500 ms refresh
 * timer slides the time axis to now unless the chart is paused, and a 60 s clean-up timer thins
 * stored points to about pixel resolution. Navigation actions pause the chart, move the axis and
 * call UpdateSeries, which trims points and queues RequestData loads on the thread pool.
 * tChartLock serialises series changes across the UI, timer and worker threads. InitSeries
 * rebuilds series, value axes and providers after the selection changes, and LoadConfig and
 * SaveConfig keep state in MdsConfigDb and a Guid-named template file.
 */
using Velvibex.GaldaTia.Mds.Common;
using Microsoft.Win32;
using Steema.TeeChart;
using Steema.TeeChart.Export;
using Steema.TeeChart.Import;
using Steema.TeeChart.Styles;
using Steema.TeeChart.Tools;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Threading;
using System.Timers;
using System.Windows.Forms;
using Axis = Steema.TeeChart.Axis;
using Series = Steema.TeeChart.Styles.Series;
using Timer = System.Timers.Timer;

namespace Velvibex.GaldaTia.Mds
{
    /// <summary>
    /// Construct with the configuration folder path, then call LoadConfig or let the user pick
    /// channels; both paths end in InitSeries. The public Dispose hides the inherited parameterless
    /// Dispose and is the full teardown path; Dispose(bool) redirects to it.
    /// </summary>
    public class ChartControl : UserControl
    {
        # region Members

        #region Global

        /// <summary>
        /// Raised by Delete after the control has already been disposed, so handlers receive a
        /// disposed control as sender.
        /// </summary>
        public event EventHandler Deleted;

        /// <summary>
        /// Identifies the chart in MdsConfigDb rows and names its template file in the config
        /// folder. The constructor creates a fresh Guid, and LoadConfig replaces it with the stored
        /// one.
        /// </summary>
        private Guid guid;
        private string title = "";

        public Guid Guid
        {
            get
            {
                return guid;
            }

            set
            {
                guid = value;
            }
        }

        /// <summary>
        /// Read-only here. LoadConfig and the options dialog set it, and UpdateTimeLabels and
        /// cursorTool_Change put it in front of the chart header.
        /// </summary>
        public string Title
        {
            get
            {
                return title;
            }
        }

        /// <summary>
        /// Mirrors the options form's editor flag. While it is true, SaveConfig writes the TeeChart
        /// template file even if none existed yet.
        /// </summary>
        public bool HasTChartConfigChanges
        {
            get { return optionsForm.hasUsedEditor; }
            set { optionsForm.hasUsedEditor = value; }
        }

        /// <summary>
        /// Width of the visible time window. The refresh timer places the bottom axis at [now +
        /// interval − timeSpan, now + interval], and UpdateTimeSpanControl recomputes the width
        /// from the axis after manual range changes.
        /// </summary>
        private TimeSpan timeSpan = TimeSpan.FromMinutes(10);
        private const int MAX_POINTS_PER_SERIES = 2000;
        #endregion

        # region GUI-controls
        /// <summary>
        /// While true, refresh ticks leave the bottom axis where it is. Only Pause and Play change
        /// this flag.
        /// </summary>
        private bool paused = false;
        private DateTimePicker dateTimePicker1;
        private DateTimePicker dateTimePicker2;
        private ToolStripButton dateTimeApplyToolStripButton;
        private CursorTool cursorTool;
        private Annotation annotationTool;
        private ToolTip currentToolTip = new ToolTip();
        #endregion

        #region Data structures / Managers

        /// <summary>
        /// One provider per archive that has selected variables, built by InitSeries. Each provider
        /// reports points through ValueAdded and ValueReplaced, carrying the index of the target
        /// series.
        /// </summary>
        private List<HistoricalDataProvider> historicalDataProviders = new List<HistoricalDataProvider>(10);
        private CurrentDataProvider currentDataProvider;
        /// <summary>
        /// Selected variables. SeriesIndex points into tChart1.Series, and TChartConfigIndex points
        /// into the series of the saved template (-1 if there is none).
        /// </summary>
        private List<VariableInfo> varInfos = new List<VariableInfo>(10);
        /// <summary>
        /// Axis ranges captured on the first zoom step. tChart1_UndoneZoom restores them and then
        /// clears the list.
        /// </summary>
        private LinkedList<SavedAxisMinMax> originalAxesMinMax = new LinkedList<SavedAxisMinMax>();
        #endregion

        #region Database
        #endregion

        #region Screen related
        private VarSelectionForm varSelectionForm;
        private OptionsForm optionsForm;
        private FileChangedListener fileChangedListener;
        private DataSet mrsConfig;
        #endregion

        #region Timers
        /// <summary>
        /// System.Timers timers raise Elapsed on thread-pool threads, so both handlers marshal to
        /// the UI thread before they touch the chart.
        /// </summary>
        private Timer refreshTimer = new Timer(500);
        private Timer cleanUpTimer = new Timer(60000);
        #endregion

        #region State
        private Random rnd = new Random();
        /// <summary>
        /// Guards series contents and axis ranges across the UI thread, timer callbacks and
        /// RequestData workers. Monitor locks are reentrant per thread, so the nested locks inside
        /// UpdateSeries and SaveConfig do not block a thread that already holds this one.
        /// </summary>
        private readonly object tChartLock = new object();
        /// <summary>
        /// Protects only the isInAfterDraw flag. tChart1_AfterDraw never takes tChartLock.
        /// </summary>
        private readonly object afterDrawLock = new object();
        /// <summary>
        /// Number of RequestData jobs in progress, changed with Interlocked. The loading picture is
        /// hidden when the count drops back to zero.
        /// </summary>
        private int hdRequestCount = 0;
        /// <summary>
        /// Set on the first zoom step so the pre-zoom ranges are saved only once.
        /// tChart1_UndoneZoom and InitSeries clear it.
        /// </summary>
        private bool isZoomed = false;
        /// <summary>
        /// Bottom-axis range whose data is already in the series. Double.MaxValue in both fields
        /// means nothing is loaded: UpdateSeries then finds Maximum ≤ oldAxisMin for any real axis
        /// and reloads the whole window.
        /// </summary>
        private double oldAxisMin = Double.MaxValue;
        private double oldAxisMax = Double.MaxValue;
        /// <summary>
        /// After InitSeries, the first live value triggers UpdateSeries and PositionAxes once.
        /// </summary>
        private bool isFirstAdd = true;
        /// <summary>
        /// Cleared whenever a point is added and set again in tChart1_AfterDraw. While it is false
        /// and immediate drawing is enabled, Application_Idle repaints the chart.
        /// </summary>
        private volatile bool allPointsDrawn = true;
        /// <summary>
        /// Re-entry guard for tChart1_AfterDraw. A draw that starts while the handler is running
        /// skips the custom-axis decoration.
        /// </summary>
        private bool isInAfterDraw = false;
        /// <summary>
        /// True when LoadConfig found a template file. The options dialog then leaves axis sides
        /// and grids alone, and LoadConfig pre-fills varInfos so InitSeries can reuse the
        /// template's series.
        /// </summary>
        private bool useTChartConfig = false;
        /// <summary>
        /// Flags set by ApplyRights. ZoomAndScroll also decides mouse zoom and panning each time
        /// the tools are reinstalled.
        /// </summary>
        private Rights rights;
        # endregion

        # region State after load
        /// <summary>
        /// Set while a refresh tick runs on the UI thread, so overlapping ticks are dropped instead
        /// of queued.
        /// </summary>
        private volatile bool refreshing = false;
        /// <summary>
        /// Allows only one seek loop at a time. The worker clears it when the button is released or
        /// the speed text does not parse.
        /// </summary>
        private volatile bool isSeeking = false;
        /// <summary>
        /// Set first in the public Dispose. RequestData stops calling further providers once it is
        /// set, and Dispose(bool) uses it to tell a redirected call from the final one.
        /// </summary>
        private volatile bool isDisposed = false;

        /// <summary>
        /// Maps each variable Guid to its Record flag as last read from mrsConfig.xml.
        /// </summary>
        private SortedList<Guid, bool> recordingStates = new SortedList<Guid, bool>(100);
        #endregion
        #endregion Members
        public ChartControl(string configPath)
        {
            InitializeComponent();

            // Registry.GetValue returns the given default 0 when the value is missing and null
            // when the key is missing. The type test covers both cases, so the dump button appears
            // only when the value is an int equal to 1.
            object defaultPath = Registry.GetValue(@"HKEY_LOCAL_MACHINE\SOFTWARE\VELVIBEX\GaldaTia\8\Module\MeasurementView", "DumpDebugDataEnabled", 0);
            this.dumpToolStripButton.Visible = defaultPath is int ? (int)defaultPath == 1 : false;
            this.guid = Guid.NewGuid();
            // Sets the process-wide working directory to the parent of the config folder.
            // Searching for '\' from Length − 2 skips a trailing separator, so "C:\data\cfg\"
            // gives "C:\data". The relative name "mrsConfig.xml" below is resolved against this
            // directory.
            Environment.CurrentDirectory = configPath.Substring(0, configPath.LastIndexOf('\\', configPath.Length - 2));
            varSelectionForm = new VarSelectionForm(configPath);
            // The delete callback reads the guid field only when it runs. After LoadConfig it
            // therefore removes the template file of the loaded chart, not the file for the Guid
            // created just above.
            optionsForm = new OptionsForm(tChart1, () => File.Delete(Path.Combine(configPath, guid.ToString())));
            // With AutoRepaint off, data changes appear only on explicit Refresh calls: from the
            // timer, Application_Idle, UpdateSeries, RequestData and the right-button handlers.
            tChart1.AutoRepaint = false;
            tChart1.Legend.AutoSize = false;
            this.fileChangedListener = new FileChangedListener("mrsConfig.xml");
            this.fileChangedListener.FileChanged += mrsConfig_FileChanged;
            // Called once by hand so the current file is read before any change notification
            // arrives; no series exist yet, so no null points are added.
            this.mrsConfig_FileChanged(null, EventArgs.Empty);
            // TimeSpan.ToString shows the default span as "00:10:00".
            timeSpanComboBox.Text = timeSpan.ToString();
            refreshTimer.Elapsed += refreshTimer_Elapsed;
            // The timers start before LoadConfig runs. refreshTimer_Elapsed returns at once until
            // the window handle exists.
            refreshTimer.Start();
            cleanUpTimer.Elapsed += cleanUpTimer_Elapsed;
            cleanUpTimer.Start();
            // The annotation and cursor tools are created inactive. ChartControl_Load and
            // AfterLoadTChartconfig attach them to the chart when they rebuild the Tools list.
            annotationTool = new Annotation();
            annotationTool.AllowEdit = true;
            annotationTool.AutoSize = true;
            annotationTool.Position = AnnotationPositions.RightTop;
            annotationTool.Active = false;
            cursorTool = new CursorTool();
            cursorTool.FollowMouse = true;
            cursorTool.Style = CursorToolStyles.Vertical;
            cursorTool.Active = false;
            cursorTool.Change += cursorTool_Change;

            // The two pickers and the apply button are built in code. They are hosted in
            // dateTimeToolStrip through ToolStripControlHost.
            ToolStripLabel toLabel = new ToolStripLabel(Images.to);
            this.dateTimePicker1 = new DateTimePicker();
            this.dateTimePicker2 = new DateTimePicker();
            this.dateTimeApplyToolStripButton = new ToolStripButton(Images.accept);

            this.dateTimePicker1.CustomFormat = "dd.MM.yyyy HH:mm:ss";
            this.dateTimePicker1.Format = DateTimePickerFormat.Custom;
            this.dateTimePicker1.ShowUpDown = true;
            this.dateTimePicker1.Size = new Size(140, this.dateTimePicker1.Size.Height);
            this.dateTimePicker2.CustomFormat = "dd.MM.yyyy HH:mm:ss";
            this.dateTimePicker2.Format = DateTimePickerFormat.Custom;
            this.dateTimePicker2.ShowUpDown = true;
            this.dateTimePicker2.Size = new Size(140, this.dateTimePicker2.Size.Height);
            // Stays disabled until a picker gets focus, which also pauses the chart.
            this.dateTimeApplyToolStripButton.Enabled = false;
            this.dateTimeApplyToolStripButton.Click += dateTimeApplyToolStripButton_Click;
            this.dateTimePicker1.KeyPress += dateTimePicker_KeyPress;
            this.dateTimePicker1.GotFocus += dateTimePicker_GotFocus;
            this.dateTimePicker2.KeyPress += dateTimePicker_KeyPress;
            this.dateTimePicker2.GotFocus += dateTimePicker_GotFocus;

            this.dateTimeToolStrip.Items.Add(new ToolStripControlHost(this.dateTimePicker1));
            this.dateTimeToolStrip.Items.Add(toLabel);
            this.dateTimeToolStrip.Items.Add(new ToolStripControlHost(this.dateTimePicker2));
            this.dateTimeToolStrip.Items.Add(this.dateTimeApplyToolStripButton);
            this.tChart1.Scroll += tChart1_Scroll;
            this.tChart1.UndoneZoom += tChart1_UndoneZoom;
            this.tChart1.Zoomed += tChart1_Zoomed;
            this.tChart1.GotFocus += tChart1_GotFocus;
            this.tChart1.LostFocus += tChart1_LostFocus;

            // Every split button found in a ToolStripPanel at this point gets the same drop-down
            // handler, zoom buttons included. That handler turns the chosen item into the button's
            // default action. Strips that LoadConfig moves later keep these subscriptions.
            foreach (Control toolStripPanelControl in this.toolStripContainer1.Controls)
            {
                if (toolStripPanelControl is ToolStripPanel)
                {
                    foreach (ToolStrip toolStrip in toolStripPanelControl.Controls)
                    {
                        foreach (ToolStripItem item in toolStrip.Items)
                        {
                            if (item is ToolStripSplitButton)
                            {
                                (item as ToolStripSplitButton).DropDownItemClicked += navigateToolStrip_DropDownItemClicked;
                            }
                        }
                    }
                }
            }

            // Seeking runs while the mouse button is held down, so these buttons react to
            // MouseDown instead of ButtonClick.
            this.seekBackwardToolStripSplitButton.MouseDown += seekBackwardToolStripSplitButton_MouseDown;
            this.seekForwardToolStripSplitButton.MouseDown += seekForwardToolStripSplitButton_MouseDown;

            this.timeSpanComboBox.SelectedIndexChanged += timeSpanComboBox_SelectedIndexChanged;
            this.timeSpanComboBox.KeyPress += timeSpanComboBox_KeyPress;
            this.timeSpanComboBox.DropDown += timeSpanComboBox_DropDown;
            this.timeSpanComboBox.MouseUp += timeSpanComboBox_MouseUp;
            this.tChart1.MouseDoubleClick += tChart1_MouseDoubleClick;
            this.tChart1.AfterDraw += tChart1_AfterDraw;
            this.tChart1.GetLegendText += tChart1_GetLegendText;
            this.tChart1.MouseDown += tChart1_MouseDown;
            this.tChart1.MouseUp += tChart1_MouseUp;
            this.Disposed += ChartControl_Disposed;
            // Application.Idle is a static event. ChartControl_Disposed unsubscribes from it, so a
            // disposed control stops receiving idle calls.
            Application.Idle += Application_Idle;
        }

        /// <summary>
        /// The panel bevel serves as a focus marker: width 1 with focus, 0 without.
        /// </summary>
        private void tChart1_LostFocus(object sender, EventArgs e)
        {
            tChart1.Panel.Bevel.Width = 0;
        }

        private void tChart1_GotFocus(object sender, EventArgs e)
        {
            tChart1.Panel.Bevel.Width = 1;
        }

        /// <summary>
        /// Time of the previous mouse-up on the time-span box, used to detect a double click by
        /// hand.
        /// </summary>
        private DateTime lastTimeSpanComboBoxClick;
        /// <summary>
        /// Read once per process from the system double-click setting.
        /// </summary>
        private static readonly TimeSpan systemdoubleClickTime = TimeSpan.FromMilliseconds(SystemInformation.DoubleClickTime);
        /// <summary>
        /// A single dialog instance shared by every chart.
        /// </summary>
        private static readonly CustomTimeSpanForm timeSpanForm = new CustomTimeSpanForm();
        /// <summary>
        /// Static, so every ChartControl shares and edits the same set. Keys are either the
        /// resource names of the five built-in spans or user-defined labels, and
        /// timeSpanComboBox_DropDown turns them into display text.
        /// </summary>
        internal static readonly Dictionary<string, TimeSpan> customTimeSpans = new Dictionary<string, TimeSpan>();

        /// <summary>
        /// Seeds the shared set with the five built-in spans. A month counts as 31 days.
        /// </summary>
        static ChartControl()
        {
            ChartControl.customTimeSpans.Add("TimeSpanMinute", new TimeSpan(0, 1, 0));
            ChartControl.customTimeSpans.Add("TimeSpanHour", new TimeSpan(1, 0, 0));
            ChartControl.customTimeSpans.Add("TimeSpanDay", new TimeSpan(1, 0, 0, 0));
            ChartControl.customTimeSpans.Add("TimeSpanWeek", new TimeSpan(7, 0, 0, 0));
            ChartControl.customTimeSpans.Add("TimeSpanMonth", new TimeSpan(31, 0, 0, 0));
        }

        /// <summary>
        /// Treats a left mouse-up within the system double-click time of the previous mouse-up as a
        /// double click and opens the custom time-span dialog. With a 500 ms double-click time, two
        /// mouse-ups 300 ms apart open it, while mouse-ups 700 ms apart only record the new time.
        /// </summary>
        private void timeSpanComboBox_MouseUp(object sender, MouseEventArgs e)
        {
            if (e.Button != MouseButtons.Left || DateTime.Now - lastTimeSpanComboBoxClick > systemdoubleClickTime)
            {
                lastTimeSpanComboBoxClick = DateTime.Now;
                return;
            }

            lastTimeSpanComboBoxClick = DateTime.Now;

            if (this.ShowDialogWhileFormNotTopMost(timeSpanForm.ShowDialog) != System.Windows.Forms.DialogResult.OK) { return; }

            // On OK the shared dictionary is replaced wholesale by the dialog's list. This changes
            // the choices offered in every chart.
            ChartControl.customTimeSpans.Clear();
            foreach (var ts in timeSpanForm.TimeSpans)
            {
                ChartControl.customTimeSpans.Add(ts.Key, ts.Value);
            }
        }

        /// <summary>
        /// Rebuilds the items each time the list opens. A key that has a resource string shows that
        /// text; otherwise the key itself is shown.
        /// </summary>
        private void timeSpanComboBox_DropDown(object sender, EventArgs e)
        {
            (sender as ToolStripComboBox).Items.Clear();
            foreach (var key in ChartControl.customTimeSpans.Keys)
            {
                (sender as ToolStripComboBox).Items.Add(Resource.ResourceManager.GetString(key) ?? key);
            }
        }

        /// <summary>
        /// A single right-button press pauses the chart and turns on automatic repainting, so the
        /// chart redraws itself during the right-button gesture.
        /// </summary>
        private void tChart1_MouseDown(object sender, MouseEventArgs e)
        {
            if (e.Button == MouseButtons.Right && e.Clicks == 1)
            {
                this.Pause();
                this.tChart1.AutoRepaint = true;
            }
        }

        /// <summary>
        /// When the right button is released, automatic repainting is switched off again unless
        /// immediate drawing is configured. The axes are then re-laid out, and UpdateSeries loads
        /// data for whatever range the gesture left.
        /// </summary>
        private void tChart1_MouseUp(object sender, MouseEventArgs e)
        {
            if (e.Button == MouseButtons.Right && e.Clicks == 1)
            {
                if (!optionsForm.drawPointsImmediatly)
                {
                    this.tChart1.AutoRepaint = false;
                }
                this.PositionAxes();
                this.UpdateSeries();
            }
        }

        /// <summary>
        /// Reloads the recording flags whenever mrsConfig.xml changes. Reading is retried up to 10
        /// times, 200 ms apart, while it throws an IOException. After the tenth failure the handler
        /// returns, and the previous mrsConfig and flags stay in effect.
        /// </summary>
        private void mrsConfig_FileChanged(object sender, EventArgs e)
        {
            DataSet configSet = GaldaTiaInterface.CreateMrsConfigDataSet();
            for (int i = 0; i < 10; i++)
            {
                try
                {
                    configSet.ReadXml("mrsConfig.xml");
                    mrsConfig = configSet;
                    break;
                }
                catch (IOException)
                {
                    if (i == 9) { return; }
                    Thread.Sleep(200);
                }
            }

            this.recordingStates.Clear();
            // The flags are rebuilt from scratch. SortedList.Add throws if a Guid appears twice in
            // the file, and bool.Parse throws on any Record text other than true or false (case
            // ignored).
            foreach (DataRow varConfig in configSet.Tables["MrsVariableConfig"].Rows)
            {
                this.recordingStates.Add(new System.Guid((string)varConfig["Guid"]), bool.Parse((string)varConfig["Record"]));
            }

            // The argument true means every variable whose flag flips gets a null point at the
            // current time.
            this.UpdateRecordingStates(true);
        }

        /// <summary>
        /// Copies recording flags onto the selected variables; a variable missing from
        /// recordingStates counts as not recorded. When drawNullPointIfAppropriate is set, each
        /// variable whose flag actually changed gets a null point at DateTime.Now, which the
        /// DoNotPaint setting from CreateNewLine shows as a gap. Example: Record is true and the
        /// Guid is gone from the file, so Record becomes false and one null point is appended. If
        /// Record was already false and the Guid is absent, nothing happens.
        /// </summary>
        private void UpdateRecordingStates(bool drawNullPointIfAppropriate)
        {
            for (int i = 0; i < this.varInfos.Count; i++)
            {
                bool stateChanged = true;
                if (!this.recordingStates.ContainsKey(this.varInfos[i].Guid))
                {
                    // variable has gone
                    if (this.varInfos[i].Record)
                    {
                        this.varInfos[i].Record = false;
                    }
                    else
                    {
                        stateChanged = false;
                    }
                }
                else if (this.varInfos[i].Record != this.recordingStates[this.varInfos[i].Guid])
                {
                    // state changed
                    this.varInfos[i].Record = !this.varInfos[i].Record;
                }
                else
                {
                    stateChanged = false;
                }

                if (drawNullPointIfAppropriate)
                {
                    if (stateChanged)
                    {
                        // The null point is added under tChartLock, like every other series change
                        // in this class.
                        lock (this.tChartLock)
                        {
                            this.tChart1.Series[this.varInfos[i].SeriesIndex].Add(DateTime.Now, null);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Runs every 60 s and thins every series so it holds about one
        /// pixel's worth of points. It deletes points outside the visible range, then per pixel
        /// column keeps only the first, last and two extreme points plus the edges of null gaps.
        /// Series changes happen under tChartLock, on the UI thread so they never overlap painting.
        /// </summary>
        private void cleanUpTimer_Elapsed(object sender, ElapsedEventArgs e)
        {
            // Re-runs itself synchronously on the UI thread. If the control is disposing or the
            // chart has no handle yet, this tick is skipped.
            if (this.tChart1.InvokeRequired)
            {
                if (!this.Disposing && this.tChart1.IsHandleCreated)
                {
                    this.tChart1.Invoke((MethodInvoker)(() => this.cleanUpTimer_Elapsed(sender, e)));
                }
                return;
            }

            // diffPerPixel is axis units (days, as OLE Automation dates) per screen pixel. For a
            // 10-minute window 694 px wide: 0.006944 / 694 ≈ 0.00001 days, about 0.86 s per pixel
            // column.
            double min = this.tChart1.Axes.Bottom.Minimum;
            double max = this.tChart1.Axes.Bottom.Maximum;
            var length = this.tChart1.Axes.Bottom.CalcXPosValue(max) - this.tChart1.Axes.Bottom.CalcXPosValue(min);
            var diffPerPixel = (max - min) / length;

            // A window narrower than one pixel, for example one that is not laid out yet, leaves
            // the series untouched.
            if (length < 1)
            {
                return;
            }

            lock (this.tChartLock)
            {
                foreach (Series series in this.tChart1.Series)
                {
                    var firstIndex = 0;
                    // Deletes every point before the last one at or below min. One point is kept
                    // left of the window, so the line still enters from the edge. With X values 1,
                    // 2, 3, 4, 5 and min 3.5, the index is 2, and points 1 and 2 are deleted.
                    var firstIndexToDelete = series.GetIndexOfNearestPointBelowOrEqualTo(min);
                    if (firstIndexToDelete > 0)
                    {
                        series.Delete(firstIndex, firstIndexToDelete);
                    }

                    // Keeps the last point at or below max and the one after it, then deletes
                    // everything up to, but not including, the newest point. With 10 points and
                    // index 5: the start is 7 and the count is 10 − 7 − 1 = 2, so indices 7 and 8
                    // go while 0–6 and 9 stay. When no point lies at or below max, the start
                    // becomes 0 and the > 1 test skips deletion.
                    firstIndexToDelete = series.GetIndexOfNearestPointBelowOrEqualTo(max);
                    firstIndexToDelete = firstIndexToDelete == -1 ? 0 : firstIndexToDelete + 2;
                    var count = series.Count - firstIndexToDelete - 1;
                    if (firstIndexToDelete > 1 && count > 0)
                    {
                        series.Delete(firstIndexToDelete, count);
                    }

                    // Upper bound of the current pixel column. The scan below assigns points with
                    // X below this bound to that column.
                    var nextCellStart = min + diffPerPixel;

                    int? firstInCell = null,
                    lastInCell = null,
                    maxInCell = null,
                    minInCell = null;
                    bool inMissing = false;
                    var missingBounds = new List<int>();
                    for (var j = 0; j < series.Count; j++)
                    {
                        // The point at j lies past the current column, so the column just finished
                        // is thinned before j is assigned to a new column.
                        if (series.XValues[j] >= nextCellStart)
                        {
                            if (!firstInCell.HasValue)
                            {
                                if (j > 1)
                                {
                                    series.Delete(1, j - 1);
                                }
                            }
                            else
                            {
                                // The candidate indices (first, last, both extremes and the edges
                                // of null gaps) are sorted descending without duplicates. The runs
                                // between neighbours are deleted from the highest index down, so
                                // lower indices stay valid, and j drops by each run so it still
                                // points at the same point. Example: keeping {9, 7, 3} deletes
                                // index 8 (1 point), then 4–6 (3 points), and j falls by 4.
                                var valsInCell = new int?[] { firstInCell, maxInCell, minInCell, lastInCell };
                                var distinctPoints = valsInCell.Where(i => i.HasValue).Select(i => i.Value).Concat(missingBounds).OrderByDescending(i => i).Distinct().ToArray();
                                for (var k = 0; k < distinctPoints.Length - 1; k++)
                                {
                                    var pointsToRemove = distinctPoints[k] - distinctPoints[k + 1] - 1;
                                    if (pointsToRemove >= 1)
                                    {
                                        series.Delete(distinctPoints[k + 1] + 1, pointsToRemove);

                                        j -= pointsToRemove;
                                    }
                                }
                            }

                            firstInCell = null;
                            lastInCell = null;
                            maxInCell = null;
                            minInCell = null;
                            missingBounds.Clear();
                            inMissing = false;
                            // Advances the boundary in whole pixel steps until it passes the
                            // current point, skipping empty columns. With a step of 1, boundary 5
                            // and X 7.5, the boundary moves to 6, then 7, then 8.
                            do
                            {
                                nextCellStart += diffPerPixel;
                            } while (series.XValues[j] >= nextCellStart);
                        }

                        // The first point of a column is recorded once; every later point in the
                        // same column becomes lastInCell.
                        if (!firstInCell.HasValue)
                        {
                            firstInCell = j;
                        }
                        else
                        {
                            lastInCell = j;
                        }

                        // A null point is stored with the default null value and a transparent
                        // colour. The first index of each null run and the last index before the
                        // next real point are both kept, so gaps keep their edges after thinning.
                        if (series.YValues[j] == series.DefaultNullValue && series.Colors[j] == Color.Transparent)
                        {
                            if (!inMissing)
                            {
                                inMissing = true;
                                missingBounds.Add(j);
                            }
                        }
                        else
                        {
                            if (inMissing)
                            {
                                inMissing = false;
                                missingBounds.Add(j - 1);
                            }
                            // Together, maxInCell and minInCell hold the indices of the smallest
                            // and the largest Y value among the column's non-null points.
                            if (maxInCell.HasValue)
                            {
                                if (series.YValues[maxInCell.Value] > series.YValues[j])
                                {
                                    maxInCell = j;
                                }
                            }
                            else
                            {
                                maxInCell = j;
                            }

                            if (minInCell.HasValue)
                            {
                                if (series.YValues[minInCell.Value] < series.YValues[j])
                                {
                                    minInCell = j;
                                }
                            }
                            else
                            {
                                minInCell = j;
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Skips the tick while disposing, before a handle exists, or while the previous tick is
        /// still running.
        /// </summary>
        private void refreshTimer_Elapsed(object sender, ElapsedEventArgs e)
        {
            if (this.Disposing || !this.IsHandleCreated || this.refreshing) { return; }

            // The right edge is set one interval ahead, so the window does not lag behind the
            // clock until the next tick. With a 500 ms interval, a 10-minute span and the time
            // 12:00:00, the axis runs from 11:50:00.5 to 12:00:00.5.
            var upperBorder = DateTime.Now.AddMilliseconds(refreshTimer.Interval);

            // Invoke is synchronous, so the flag stays set until the UI work has finished; the
            // finally block below then clears it.
            this.refreshing = true;
            try
            {
                this.tChart1.Invoke((MethodInvoker)(() =>
                {
                    var invokeStartTime = DateTime.Now;

                    if (!paused)
                    {
                        lock (this.tChartLock)
                        {
                            this.tChart1.Axes.Bottom.SetMinMax(upperBorder - this.timeSpan, upperBorder);

                            // Play calls this method with e null, which leaves the loaded range
                            // unchanged; the following UpdateSeries then sees the jump to now and
                            // requests the missing data. On a timer tick, the loaded range follows
                            // the sliding window instead.
                            if (e != null)
                            {
                                this.oldAxisMin = tChart1.Axes.Bottom.Minimum;
                                this.oldAxisMax = tChart1.Axes.Bottom.Maximum;
                            }
                        }
                        this.UpdateDateTimeControl();
                        this.UpdateTimeLabels();
                    }

                    // The legend is re-laid out and the chart repainted on every tick, paused or
                    // not, because AutoRepaint is off.
                    this.PositionLegend();

                    tChart1.Refresh();

                    // Adapts the interval to the measured UI time. If a tick took longer than the
                    // interval, the interval becomes 1.1 × that time. Otherwise, while the
                    // interval is above the configured refresh time and the work took under 1/1.2
                    // of it, it shrinks to max(1.1 × time, refresh time). Example with 500 ms
                    // configured: an 800 ms tick sets 880 ms, and a later 300 ms tick sets
                    // max(330, 500) = 500 ms.
                    var invokeTime = (DateTime.Now - invokeStartTime).TotalMilliseconds;

                    if (invokeTime > refreshTimer.Interval)
                    {
                        refreshTimer.Interval = invokeTime * 1.1;
                        return;
                    }

                    if (invokeTime > 0 && refreshTimer.Interval > optionsForm.refreshTime)
                    {
                        if (invokeTime*1.2 < refreshTimer.Interval)
                        {
                            refreshTimer.Interval = (invokeTime * 1.1) > optionsForm.refreshTime ? (invokeTime * 1.1) : optionsForm.refreshTime;
                        }
                    }
                }));
            }
            finally
            {
                this.refreshing = false;
            }

        }

        /// <summary>
        /// Repaints on idle only when immediate drawing is configured and points were added since
        /// the last draw.
        /// </summary>
        private void Application_Idle(object sender, EventArgs e)
        {
            if (optionsForm.drawPointsImmediatly && !this.allPointsDrawn && !this.Disposing)
            {
                this.tChart1.Invoke((MethodInvoker)(() => { this.tChart1.Refresh(); }));
            }
        }

        /// <summary>
        /// Appends a value to each series' legend entry, but only for the Series legend style and a
        /// valid index.
        /// </summary>
        private void tChart1_GetLegendText(object sender, GetLegendTextEventArgs e)
        {
            if (this.tChart1.Legend.LegendStyle != LegendStyles.Series || e.Index < 0 || e.Index >= this.tChart1.Series.Count)
            {
                return;
            }

            // With the crosshair cursor on, the value is interpolated linearly at the cursor's X,
            // between the point at or left of it and the next point. No text is added if that pair
            // is missing or either point is a transparent null marker. Example: left (1, 10),
            // right (3, 20), X = 2 gives m = 5, b = 5, y = 15.
            if (cursorTool != null && cursorTool.Active)
            {
                lock (this.tChartLock)
                {
                    var serie = tChart1.Series[e.Index];
                    double currentX;
                    int i;

                    currentX = this.cursorTool.XValue;
                    i = serie.GetIndexOfNearestPointBelowOrEqualTo(currentX);

                    // Either no point lies at or left of the cursor, or the cursor is beyond the
                    // newest point.
                    if (i < 0 || (i == serie.Count - 1 && serie.XValues[i] < currentX))
                    {
                        return;
                    }

                    var leftPoint = serie[i];
                    if (leftPoint.Color == Color.Transparent)
                    {
                        return;
                    }

                    if (leftPoint.X == currentX)
                    {
                        // The format "0.###" prints at most three decimals, so 12.34567 becomes
                        // "12.346".
                        e.Text = e.Text + " " + leftPoint.Y.ToString("0.###");
                        return;
                    }

                    var rightPoint = serie[i + 1];
                    if (rightPoint.Color == Color.Transparent)
                    {
                        return;
                    }

                    var m = (leftPoint.Y - rightPoint.Y) / (leftPoint.X - rightPoint.X);

                    var b = leftPoint.Y - m * leftPoint.X;

                    var y = m * currentX + b;

                    e.Text = e.Text + " " + y.ToString("0.###");
                }
            }
            else
            {
                // Without the cursor, the newest point's value is shown in TeeChart's legend value
                // format.
                e.Text = e.Text + " " + this.tChart1.Chart.FormattedValueLegend(this.tChart1.Series[e.Index], this.tChart1.Series[e.Index].Count - 1);
            }
        }

        /// <summary>
        /// Runs after each paint. It marks pending points as drawn, then for each custom axis draws
        /// the unit text (the axis title itself stays invisible). Along each axis it also draws one
        /// segment per series bound to that axis, in the series' colour.
        /// </summary>
        private void tChart1_AfterDraw(object sender, Steema.TeeChart.Drawing.Graphics3D g)
        {
            lock (this.afterDrawLock)
            {
                // Checked and set under afterDrawLock. The finally block resets the flag even if
                // drawing throws.
                if (this.isInAfterDraw) { return; }
                this.isInAfterDraw = true;
            }

            try
            {
                if (!this.allPointsDrawn)
                {
                    this.allPointsDrawn = true;
                }

                var rect = tChart1.Chart.ChartRect;

                foreach (Axis customAxis in this.tChart1.Axes.Custom)
                {
                    var count = 0;
                    var startPosition = 0f;
                    if (!customAxis.Horizontal && !customAxis.OtherSide)
                    {
                        // RelativePosition is zero or negative after PositionAxes. Each further
                        // stacked axis therefore moves a left-side label further left and a
                        // right-side label further right.
                        g.RotateLabel(rect.Left + (int)customAxis.RelativePosition - 10, rect.Top - 25, customAxis.Title.Text, 0);
                    }
                    else if (!customAxis.Horizontal && customAxis.OtherSide)
                    {
                        g.RotateLabel(rect.Right - (int)customAxis.RelativePosition + 10, rect.Top - 25, customAxis.Title.Text, 0);
                    }
                    else if (!customAxis.Horizontal && customAxis.OtherSide)
                    {
                        g.RotateLabel(rect.Left - 25, rect.Bottom - (int)customAxis.RelativePosition + 10, customAxis.Title.Text, 0);
                    }
                    else
                    {
                        g.RotateLabel(rect.Left - 25, rect.Top + (int)customAxis.RelativePosition - 10, customAxis.Title.Text, 0);
                    }

                    // Counts the series bound to this axis; an axis without series gets only its
                    // label.
                    foreach (Series series in customAxis.Chart.Series)
                    {
                        if (series.CustomVertAxis == customAxis)
                        {
                            count++;
                        }

                    }
                    if (count < 1)
                    {
                        continue;
                    }
                    // The axis' pixel length is split evenly among its series. The segments are
                    // laid end to end from IStartPos in series order, so an axis 300 px long with
                    // three series gets three 100 px segments.
                    var heightPerSeries = (customAxis.IEndPos - customAxis.IStartPos) / count;
                    foreach (Series series in customAxis.Chart.Series)
                    {
                        if (series.CustomVertAxis == customAxis)
                        {
                            GraphicsPath path;
                            if (!customAxis.Horizontal && !customAxis.OtherSide)
                            {
                                path = new GraphicsPath(new PointF[] { new PointF(rect.Left + (int)customAxis.RelativePosition, customAxis.IStartPos + startPosition), new PointF(rect.Left + (int)customAxis.RelativePosition, customAxis.IStartPos + startPosition + heightPerSeries) }, new byte[] { (byte)PathPointType.Start, (byte)PathPointType.Line });
                            }
                            else if (!customAxis.Horizontal && customAxis.OtherSide)
                            {
                                path = new GraphicsPath(new PointF[] { new PointF(rect.Right - (int)customAxis.RelativePosition, customAxis.IStartPos + startPosition), new PointF(rect.Right - (int)customAxis.RelativePosition, customAxis.IStartPos + startPosition + heightPerSeries) }, new byte[] { (byte)PathPointType.Start, (byte)PathPointType.Line });
                            }
                            else if (!customAxis.Horizontal && customAxis.OtherSide)
                            {
                                path = new GraphicsPath(new PointF[] { new PointF(customAxis.IStartPos + startPosition, rect.Bottom - (int)customAxis.RelativePosition), new PointF(customAxis.IStartPos + startPosition + heightPerSeries, rect.Bottom - (int)customAxis.RelativePosition) }, new byte[] { (byte)PathPointType.Start, (byte)PathPointType.Line });
                            }
                            else
                            {
                                path = new GraphicsPath(new PointF[] { new PointF(customAxis.IStartPos + startPosition, rect.Top + (int)customAxis.RelativePosition), new PointF(customAxis.IStartPos + startPosition + heightPerSeries, rect.Top + (int)customAxis.RelativePosition) }, new byte[] { (byte)PathPointType.Start, (byte)PathPointType.Line });

                            }
                            // The pen width follows the axis pen, and the path is disposed right
                            // after drawing.
                            using (var pen = new Pen(series.Color, customAxis.AxisPen.Width))
                            {
                                g.DrawPath(pen, path);
                            }
                            path.Dispose();
                            startPosition += heightPerSeries;
                        }
                    }
                }
            }
            finally
            {
                lock (this.afterDrawLock)
                {
                    this.isInAfterDraw = false;
                }
            }
        }

        private void tool_SnapChange(object sender, CursorChangeEventArgs e)
        {
            this.timeSpanComboBox.Text = DateTime.FromOADate(((CursorTool)sender).XValue).ToLongTimeString() + " / " + ((CursorTool)sender).YValue;
        }

        /// <summary>
        /// Editing a picker pauses the chart first, because refresh ticks overwrite the picker
        /// values while the chart is playing.
        /// </summary>
        private void dateTimePicker_GotFocus(object sender, EventArgs e)
        {
            this.Pause();
            this.dateTimeApplyToolStripButton.Enabled = true;
        }

        /// <summary>
        /// Enter applies the range the same way the apply button does.
        /// </summary>
        private void dateTimePicker_KeyPress(object sender, KeyPressEventArgs e)
        {
            if (e.KeyChar == '\r')
            {
                this.dateTimeApplyToolStripButton_Click(sender, EventArgs.Empty);
            }
        }

        /// <summary>
        /// Removes the static Idle subscription and disposes the historical providers once the
        /// component reports disposal.
        /// </summary>
        private void ChartControl_Disposed(object sender, EventArgs e)
        {
            Application.Idle -= Application_Idle;
            foreach (var hdp in historicalDataProviders)
            {
                hdp.Dispose();
            }
        }

        /// <summary>
        /// Provider callbacks are marshalled with a synchronous Invoke, so the provider's thread
        /// waits until the point is in the series. Nothing is added once disposal has started.
        /// </summary>
        private void hdp_ValueAdded(object sender, ValueEventArgs e)
        {
            if (this.Disposing) { return; }

            this.tChart1.Invoke((MethodInvoker)(() =>
            {
                lock (this.tChartLock)
                {

                    this.tChart1.Series[e.SeriesIndex].Add(e.Data.timeStamp, e.Data.value, e.Data.flags);
                    this.allPointsDrawn = false;
                }
            }));
        }

        /// <summary>
        /// Replaces the newest point of the target series with the incoming one.
        /// </summary>
        private void hdp_ValueReplaced(object sender, ValueEventArgs e)
        {
            if (this.Disposing) { return; }

            this.tChart1.Invoke((MethodInvoker)(() =>
            {
                lock (this.tChartLock)
                {
                if (this.tChart1.Series[e.SeriesIndex].Count > 0)
                {
                    this.tChart1.Series[e.SeriesIndex].Delete(this.tChart1.Series[e.SeriesIndex].Count - 1);
                }

                this.tChart1.Series[e.SeriesIndex].Add(e.Data.timeStamp, e.Data.value, e.Data.flags);
                this.allPointsDrawn = false;
                }
            }));
        }

        /// <summary>
        /// Live values are posted with BeginInvoke, so the provider thread never waits for the UI.
        /// Values are dropped if their series index does not exist yet or the chart has no handle.
        /// </summary>
        private void currentDataProvider_NewValue(object sender, CurrentValueEventArgs e)
        {
            if (this.tChart1.Series.Count <= e.SeriesIndex || !this.tChart1.IsHandleCreated) { return; }

            this.tChart1.BeginInvoke((Action)(() =>
                {
                    lock (this.tChartLock)
                    {
                        try
                        {
                            this.tChart1.Series[e.SeriesIndex].Add(e.TimeStamp, e.Value);

                            this.allPointsDrawn = false;

                            // The first live value after InitSeries triggers a full load.
                            // oldAxisMin and oldAxisMax are still Double.MaxValue, so UpdateSeries
                            // requests the whole visible window.
                            if (this.isFirstAdd)
                            {
                                this.isFirstAdd = false;
                                UpdateSeries();
                                PositionAxes();
                            }
                        }
                        catch (Exception ex)
                        {
                            // A failed add is only logged as a warning, and the series stays as it
                            // was.
                            GaldaTiaInterface.CurrentInstance.Log("Error in charting component: Failed to add current value. " + ex.Message, LogType.Warning);
                        }
                    }
                }
            ));
        }

        private void dumpToolStripButton_Click(object sender, EventArgs e)
        {
            this.DumpDebugData();
        }

        /// <summary>
        /// Writes one line per series: its newest Y value and, from the live provider's variable
        /// with the same series index, the preprocessed value, raw value and preprocessing
        /// expression. Each getter call is wrapped, so one that throws yields "(null)". Requires
        /// InitSeries to have created currentDataProvider.
        /// </summary>
        private void DumpDebugData()
        {
            var lines = new List<string>(tChart1.Series.Count);

            lock (this.tChartLock)
            {
                Series series;
                object id = null, // string, preprocessed value
                       id2 = null, // string, value from Gp
                       ifex = null, // string
                       lastYValue; // double
                CurrentDataProvider.Variable cdpv;

                for (int i = 0; i < this.tChart1.Series.Count; i++)
                {
                    series = this.tChart1.Series[i];
                    id = null;
                    id2 = null;
                    ifex = null;
                    lastYValue = null;
                    if (series.Count > 0)
                    {
                        lastYValue = series[series.Count - 1].Y;
                    }

                    cdpv = this.currentDataProvider.Variables.FirstOrDefault(v => v.SeriesIndex == i);
                    if (cdpv != null)
                    {
                        try
                        {
                            id = cdpv.PreprocessedValue;
                        }
                        catch (Exception)
                        { }

                        try
                        {
                            id2 = cdpv.ValueItem.Value;
                        }
                        catch (Exception)
                        { }

                        ifex = cdpv.VarInfo.PreprocessingExpression;
                    }

                    lines.Add(
                        string.Format("name: {0}, lastSeriesValue: {1}, currentPreprocessedValue: {2}, currentGpValue: {3}, preprocessingExpression: {4}",
                        series.Title, lastYValue ?? "(null)", id ?? "(null)", id2 ?? "(null)", ifex ?? "(null)")
                    );
                }
            }

            var saveDlg = new SaveFileDialog() { DefaultExt = "txt" };
            saveDlg.Filter = "Textdateien (*.txt)|*.txt";

            if (saveDlg.ShowDialog() != DialogResult.OK) { return; }

            File.WriteAllLines(saveDlg.FileName, lines.ToArray());
        }

        /// <summary>
        /// The "skip to end" and "skip to beginning" items scroll the bottom axis by the gap
        /// between its edge and the largest or smallest X value it reports, then load data. Any
        /// other item's Tag and image are copied onto its split button, so that choice becomes the
        /// button's action; for example, picking "y" under zoom-in makes the next click zoom only
        /// the value axes.
        /// </summary>
        private void navigateToolStrip_DropDownItemClicked(object sender, ToolStripItemClickedEventArgs e)
        {
            var button = (ToolStripMenuItem)e.ClickedItem;
            switch ((string)button.Tag)
            {
                case "skip to end":
                    this.Pause();
                    this.tChart1.Axes.Bottom.Scroll(this.tChart1.Axes.Bottom.MaxXValue - this.tChart1.Axes.Bottom.Maximum, false);
                    this.UpdateSeries();
                    return;
                case "skip to beginning":
                    this.Pause();
                    this.tChart1.Axes.Bottom.Scroll(this.tChart1.Axes.Bottom.MinXValue - this.tChart1.Axes.Bottom.Minimum, false);
                    this.UpdateSeries();
                    return;
            }

            button.OwnerItem.Tag = button.Tag;
            button.OwnerItem.Image = button.Image;
        }

        /// <summary>
        /// The button disables itself and the chart pauses before validation, so an invalid range
        /// still leaves the chart paused. A start that is not before the end only shows a message.
        /// </summary>
        private void dateTimeApplyToolStripButton_Click(object sender, EventArgs e)
        {
            this.dateTimeApplyToolStripButton.Enabled = false;
            this.Pause();
            if (dateTimePicker1.Value >= dateTimePicker2.Value)
            {
                MessageBox.Show(Resource.MBoxInvalidDateRange);
                return;
            }

            this.tChart1.Axes.Bottom.Minimum = dateTimePicker1.Value.ToOADate();
            this.tChart1.Axes.Bottom.Maximum = dateTimePicker2.Value.ToOADate();

            // timeSpan follows the new width so Play keeps it, and UpdateSeries then loads data
            // for the range.
            this.UpdateTimeSpanControl();
            this.UpdateSeries();
        }

        /// <summary>
        /// Scrolls forward on a worker thread while the button is held. Every 40 ms plus the UI
        /// time, the window moves by its width × speed / 30, where speed comes from the drop-down
        /// text box, parsed in the current culture. Speed 1 with a 10-minute window moves 20 s per
        /// step, about 500 s per second of holding. Each step also processes pending UI messages,
        /// and one more UpdateSeries runs after release.
        /// </summary>
        private void seekForwardToolStripSplitButton_MouseDown(object sender, MouseEventArgs e)
        {
            if (this.isSeeking) { return; }
            this.isSeeking = true;
            this.Pause();
            ThreadPool.QueueUserWorkItem(obj =>
            {
                var button = sender as ToolStripSplitButton;
                double speed;
                if (!double.TryParse(this.seekForwardsToolStripTextBox.Text, out speed))
                {
                    isSeeking = false;
                    return;
                }
                speed /= 30;
                while (button.ButtonPressed)
                {
                    this.Invoke(new MethodInvoker((() =>
                        {
                            Application.DoEvents();
                            this.tChart1.Axes.Bottom.Scroll((this.tChart1.Axes.Bottom.Maximum - this.tChart1.Axes.Bottom.Minimum) * speed, false);
                            this.UpdateSeries();
                        })));

                    Thread.Sleep(40);
                }
                this.Invoke(new MethodInvoker(() =>
                {
                    this.UpdateSeries();
                }));
                isSeeking = false;
            });
        }

        /// <summary>
        /// Mirror image of the forward seek, with a negative step. Speed text that does not parse
        /// ends the seek at once.
        /// </summary>
        private void seekBackwardToolStripSplitButton_MouseDown(object sender, MouseEventArgs e)
        {
            if (this.isSeeking) { return; }
            this.isSeeking = true;
            this.Pause();
            ThreadPool.QueueUserWorkItem(obj =>
            {

                var button = sender as ToolStripSplitButton;
                double speed;
                if (!double.TryParse(this.seekBackwardsToolStripTextBox.Text, out speed))
                {
                    isSeeking = false;
                    return;
                }
                speed /= 30;
                while (button.ButtonPressed)
                {
                    this.Invoke(new MethodInvoker((() =>
                        {
                            Application.DoEvents();
                            this.tChart1.Axes.Bottom.Scroll(-(this.tChart1.Axes.Bottom.Maximum - this.tChart1.Axes.Bottom.Minimum) * speed, false);
                            this.UpdateSeries();
                        })));
                    Thread.Sleep(40);
                }

                this.Invoke(new MethodInvoker(() =>
                {
                    this.UpdateSeries();
                }));
                isSeeking = false;
            });
        }

        private void skipBackwardToolStripSplitButton_ButtonClick(object sender, EventArgs e)
        {
            this.Pause();
            this.tChart1.Axes.Bottom.Scroll(-(this.tChart1.Axes.Bottom.Maximum - this.tChart1.Axes.Bottom.Minimum) * Convert.ToDouble(this.skipBackwardsToolStripTextBox.Text), false);
            this.UpdateSeries();
        }

        /// <summary>
        /// Same as the backward skip, in the other direction.
        /// </summary>
        private void skipForwardToolStripSplitButton_ButtonClick(object sender, EventArgs e)
        {
            this.Pause();
            this.tChart1.Axes.Bottom.Scroll((this.tChart1.Axes.Bottom.Maximum - this.tChart1.Axes.Bottom.Minimum) * Convert.ToDouble(this.skipForwardsToolStripTextBox.Text), false);
            this.UpdateSeries();
        }

        /// <summary>
        /// A Tag of "x", "y" or "xy" chooses the axes, and the ranges before the first zoom step
        /// are saved once. Each step cuts a quarter off both ends, halving the width: 0–100 becomes
        /// 25–75.
        /// </summary>
        private void zoomInToolStripSplitButton_ButtonClick(object sender, EventArgs e)
        {
            var buttonTag = (string) (sender as ToolStripSplitButton).Tag;

            this.Pause();
            if (!this.isZoomed)
            {
                this.SaveAxes();
                this.isZoomed = true;
            }
            if (buttonTag.Contains("x"))
            {
                var diff = (this.tChart1.Axes.Bottom.Maximum - this.tChart1.Axes.Bottom.Minimum) * 0.25;
                this.tChart1.Axes.Bottom.SetMinMax(this.tChart1.Axes.Bottom.Minimum + diff, this.tChart1.Axes.Bottom.Maximum - diff);
            }

            if (buttonTag.Contains("y"))
            {
                double diff;
                foreach (Axis customAxis in this.tChart1.Axes.Custom)
                {
                    diff = (customAxis.Maximum - customAxis.Minimum) * 0.25;
                    customAxis.SetMinMax(customAxis.Minimum + diff, customAxis.Maximum - diff);
                }
            }

            this.UpdateTimeSpanControl();
            this.PositionAxes();
            this.UpdateSeries();
        }

        /// <summary>
        /// Each step adds half the width to both ends, doubling it: 25–75 becomes 0–100. With a "y"
        /// tag, the custom value axes change the same way.
        /// </summary>
        private void zoomOutToolStripSplitButton_ButtonClick(object sender, EventArgs e)
        {
            var buttonTag = (string)(sender as ToolStripSplitButton).Tag;

            this.Pause();
            if (!this.isZoomed)
            {
                this.SaveAxes();
                this.isZoomed = true;
            }
            if (buttonTag.Contains("x"))
            {
                var diff = (this.tChart1.Axes.Bottom.Maximum - this.tChart1.Axes.Bottom.Minimum) * -0.5;
                this.tChart1.Axes.Bottom.SetMinMax(this.tChart1.Axes.Bottom.Minimum + diff, this.tChart1.Axes.Bottom.Maximum - diff);
            }

            if (buttonTag.Contains("y"))
            {
                double diff;
                foreach (Axis customAxis in this.tChart1.Axes.Custom)
                {
                    diff = (customAxis.Maximum - customAxis.Minimum) * -0.5;
                    customAxis.SetMinMax(customAxis.Minimum + diff, customAxis.Maximum - diff);
                }
            }

            this.UpdateTimeSpanControl();
            this.PositionAxes();
            this.UpdateSeries();
        }

        /// <summary>
        /// Undo is delegated to TeeChart, which raises UndoneZoom; tChart1_UndoneZoom does the
        /// restoring.
        /// </summary>
        private void undoZoomToolStripButton_Click(object sender, EventArgs e)
        {
            this.tChart1.Zoom.Undo();
        }

        private void playToolStripButton_Click(object sender, EventArgs e)
        {
            if (paused) { this.Play(); } else { this.Pause(); }
        }

        /// <summary>
        /// Restores the ranges and Automatic flags saved at the first zoom step, clears them, and
        /// reloads data. Ignored when nothing was zoomed through this control.
        /// </summary>
        private void tChart1_UndoneZoom(object sender, EventArgs e)
        {
            if (!this.isZoomed) { return; }
            foreach (var axis in this.originalAxesMinMax)
            {
                axis.Restore();
            }
            this.originalAxesMinMax.Clear();

            this.UpdateTimeSpanControl();
            this.PositionAxes();
            this.UpdateSeries();
            this.isZoomed = false;
        }

        private void tChart1_Scroll(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// Handles mouse-rectangle zoom. On the first zoom, only the custom axes are saved. Each
        /// custom axis is then set to the values at the rectangle's top and bottom pixel rows,
        /// converted with CalcPosPoint, and UpdateSeries loads data for the new bottom range.
        /// </summary>
        private void tChart1_Zoomed(object sender, EventArgs e)
        {
            this.Pause();
            if (!this.isZoomed)
            {
                lock (this.tChartLock)
                {
                    foreach (Axis axis in this.tChart1.Axes.Custom)
                    {
                        originalAxesMinMax.AddLast(new SavedAxisMinMax(axis));
                    }
                }
                this.isZoomed = true;
            }

            lock (this.tChartLock)
            {
                foreach (Axis axis in this.tChart1.Axes.Custom)
                {
                    axis.SetMinMax(axis.CalcPosPoint(this.tChart1.Zoom.y0), axis.CalcPosPoint(this.tChart1.Zoom.y1));
                }
            }
            this.UpdateTimeSpanControl();
            this.PositionAxes();
            this.UpdateSeries();
        }

        /// <summary>
        /// Saves every custom axis first and the bottom axis last.
        /// </summary>
        private void SaveAxes()
        {
            lock (this.tChartLock)
            {
                foreach (Axis axis in this.tChart1.Axes.Custom)
                {
                    this.originalAxesMinMax.AddLast(new SavedAxisMinMax(axis));
                }
                this.originalAxesMinMax.AddLast(new SavedAxisMinMax(this.tChart1.Axes.Bottom));
            }
        }

        /// <summary>
        /// A right double-click opens the chart's context menu at the click position.
        /// </summary>
        private void tChart1_MouseDoubleClick(object sender, MouseEventArgs e)
        {
            if (e.Button == MouseButtons.Right)
            {
                this.contextMenuStrip.Show(this, e.Location);
            }
        }

        /// <summary>
        /// Enter applies a typed span in TimeSpan format, for example "01:30:00" for 1.5 h or
        /// "2.00:00:00" for two days. The right edge stays and the left edge moves; text that does
        /// not parse shows a message.
        /// </summary>
        private void timeSpanComboBox_KeyPress(object sender, KeyPressEventArgs e)
        {
            var comboBox = (ToolStripComboBox)sender;

            if (e.KeyChar == '\r')
            {
                TimeSpan ts;
                if (TimeSpan.TryParse(comboBox.Text, out ts))
                {
                    this.timeSpan = ts;

                    lock (this.tChartLock)
                    {
                        this.tChart1.Axes.Bottom.SetMinMax(DateTime.FromOADate(tChart1.Axes.Bottom.Maximum) - this.timeSpan, DateTime.FromOADate(tChart1.Axes.Bottom.Maximum));
                    }
                    this.UpdateSeries();
                    return;
                }

                MessageBox.Show(Resource.MBoxInvalidTimeSpanFormat);
            }
        }

        /// <summary>
        /// Matches the selected text first against the localized names of the five built-in spans,
        /// then against the shared custom keys. Any other text is ignored.
        /// </summary>
        private void timeSpanComboBox_SelectedIndexChanged(object sender, EventArgs e)
        {
            var comboBox = (ToolStripComboBox)sender;

            if (comboBox.Text == Resource.ResourceManager.GetString("TimeSpanMinute")) { this.timeSpan = new TimeSpan(0, 1, 0); }
            else if (comboBox.Text == Resource.ResourceManager.GetString("TimeSpanHour")) { this.timeSpan = new TimeSpan(1, 0, 0); }
            else if (comboBox.Text == Resource.ResourceManager.GetString("TimeSpanDay")) { this.timeSpan = new TimeSpan(1, 0, 0, 0); }
            else if (comboBox.Text == Resource.ResourceManager.GetString("TimeSpanWeek")) { this.timeSpan = new TimeSpan(7, 0, 0, 0); }
            else if (comboBox.Text == Resource.ResourceManager.GetString("TimeSpanMonth")) { this.timeSpan = new TimeSpan(31, 0, 0, 0); }
            else if (ChartControl.customTimeSpans.ContainsKey(comboBox.Text))
            {
                this.timeSpan = ChartControl.customTimeSpans[comboBox.Text];
            }
            else
            {
                return;
            }

            // The box text is replaced by the span in TimeSpan form from a thread-pool callback,
            // so the assignment runs after this handler has returned.
            ThreadPool.QueueUserWorkItem(v =>
                this.Invoke(new MethodInvoker(() =>
                {
                    this.timeSpanComboBox.Text = this.timeSpan.ToString();
                }))
            );

            // As with typed spans, the right edge stays and the left edge moves.
            lock (this.tChartLock)
            {
                this.tChart1.Axes.Bottom.SetMinMax(DateTime.FromOADate(tChart1.Axes.Bottom.Maximum) - this.timeSpan, DateTime.FromOADate(tChart1.Axes.Bottom.Maximum));
            }
            this.UpdateSeries();
        }

        /// <summary>
        /// The view menu items use CheckOnClick, and each of these handlers copies the new check
        /// state onto its strip's visibility.
        /// </summary>
        public void navigateToolStripMenuItem_Click(object sender, EventArgs e)
        {
            this.navigateToolStrip.Visible = ((ToolStripMenuItem)sender).Checked;
        }

        public void zoomToolStripMenuItem_Click(object sender, EventArgs e)
        {
            this.zoomToolStrip.Visible = ((ToolStripMenuItem)sender).Checked;
        }

        public void dateTimeToolStripMenuItem_Click(object sender, EventArgs e)
        {
            this.dateTimeToolStrip.Visible = ((ToolStripMenuItem)sender).Checked;
        }

        public void timeSpanToolStripMenuItem_Click(object sender, EventArgs e)
        {
            this.timeSpanToolStrip.Visible = ((ToolStripMenuItem)sender).Checked;
        }

        public void settingsToolStripMenuItem_Click(object sender, EventArgs e)
        {
            this.settingsToolStrip.Visible = ((ToolStripMenuItem)sender).Checked;
        }

        /// <summary>
        /// Resuming turns off the crosshair cursor and switches the button to its pause image. It
        /// then runs one refresh step directly, with null event args, so the window jumps to now,
        /// and UpdateSeries loads the gap.
        /// </summary>
        public void Play()
        {
            if (this.paused)
            {
                if (this.crosshairsToolStripButton.Checked)
                {
                    this.crosshairsToolStripButton.Checked = this.cursorTool.Active = false;
                }
                this.playToolStripButton.Image = Images.media_playback_pause;
                this.playToolStripButton.ToolTipText = Resource.ResourceManager.GetString("TTipPause");
                this.paused = false;
                this.refreshTimer_Elapsed(this, null);
                this.UpdateSeries();
            }
        }

        /// <summary>
        /// Idempotent. Only the button image, the tooltip and the flag change; the axis stays where
        /// it is.
        /// </summary>
        public void Pause()
        {
            if (!this.paused)
            {
                this.playToolStripButton.Image = Images.media_playback_start;
                this.playToolStripButton.ToolTipText = Resource.ResourceManager.GetString("TTipPlay");
                this.paused = true;
            }
        }

        /// <summary>
        /// When the selection dialog closes with OK, series, axes and providers are rebuilt and
        /// data for the visible range is loaded.
        /// </summary>
        public void selectChannelsToolStripMenuItem_Click(object sender, EventArgs e)
        {
            if (this.ShowDialogWhileFormNotTopMost(varSelectionForm.ShowDialog) != System.Windows.Forms.DialogResult.OK)
            {
                return;
            }

            foreach (TreeNode node in varSelectionForm.treeView.Nodes)
            {
                foreach (TreeNode variable in node.Nodes)
                {
                    if (variable.Checked)
                    {
                        new Guid(variable.Name);
                    }
                }
            }

            this.InitSeries();
            this.UpdateSeries();
        }

        /// <summary>
        /// Rebuilds everything from the checked variables in varSelectionForm. Old providers are
        /// detached and disposed, and the chart is round-tripped through a data-less template to
        /// drop all points while keeping series and axis formatting. Each checked variable then
        /// gets a series, reused or new, and a custom value axis matched by unit. Template series
        /// and axes left without a variable are removed, index maps are shifted, and new providers
        /// start. oldAxisMin/Max stay at Double.MaxValue, so the next UpdateSeries loads the whole
        /// window.
        /// </summary>
        private void InitSeries()
        {
            // oldVarInfos still holds the TChartConfigIndex of every previously shown variable.
            // The code below uses it to put a variable back onto its template series.
            var oldVarInfos = this.varInfos;

            #region Delete Old Stuff
            foreach (var hdp in this.historicalDataProviders)
            {
                hdp.ValueAdded -= new EventHandler<ValueEventArgs>(hdp_ValueAdded);
                hdp.ValueReplaced -= new EventHandler<ValueEventArgs>(hdp_ValueReplaced);
                hdp.Dispose();
            }
            if (this.currentDataProvider != null)
            {
                this.currentDataProvider.NewValue -= new EventHandler<CurrentValueEventArgs>(this.currentDataProvider_NewValue);
                this.currentDataProvider.Dispose();
            }
            this.historicalDataProviders.Clear();
            #endregion

            this.varInfos = new List<VariableInfo>(oldVarInfos.Count);
            this.isFirstAdd = true;
            this.isZoomed = false;
            this.oldAxisMin = this.oldAxisMax = Double.MaxValue;

            MemoryStream ms;
            // Saving without data and loading again gives the same series and axes with no points.
            using (ms = new MemoryStream())
            {
                this.tChart1.Export.Template.IncludeData = false;
                this.tChart1.Export.Template.Save(ms);
                ms.Position = 0;
                this.tChart1.Series.Clear();
                this.tChart1.Axes.Custom.Clear();
                this.tChart1.Import.Template.Load(ms);

                // Reinstalls the cursor and annotation tools and the zoom rights after the load.
                this.AfterLoadTChartconfig();

                // Series are detached from the axes, and all axes are reset to automatic with 0 as
                // both bounds, so units and display limits can be assigned afresh below.
                foreach (Series series in this.tChart1.Series)
                {
                    series.CustomVertAxis = null;
                }

                foreach (Axis axis in this.tChart1.Axes.Custom)
                {
                    axis.Maximum = axis.Minimum = 0;
                    axis.Automatic = true;
                }

                this.tChart1.AutoRepaint = false;
            }

            // One flag per template series; a set flag means a variable took that series. Series
            // left unflagged are removed after the loop.
            var seriesReused = new bool[this.tChart1.Series.Count];

            // For each archive, a map from each variable's id in that archive to its series index.
            // It is later handed to that archive's HistoricalDataProvider.
            var archiveInfos = new Dictionary<ArchiveInfo, SortedList<short, int>>();
            foreach (TreeNode archiveNode in varSelectionForm.treeView.Nodes)
            {
                var varInfoBuffer = new SortedList<short, int>();
                foreach (TreeNode variable in archiveNode.Nodes)
                {
                    if (!variable.Checked) { continue; }

                    var varInfo = (VariableInfo)variable.Tag;
                    Series series = null;
                    bool found = false;
                    // varInfos is the new list at this point, so this finds a variable with the
                    // same Guid placed earlier in this pass and shares its series.
                    foreach (var oldVarInfo in varInfos)
                    {
                        if (oldVarInfo.Guid == varInfo.Guid)
                        {
                            series = this.tChart1.Series[oldVarInfo.SeriesIndex];
                            varInfo.SeriesIndex = oldVarInfo.SeriesIndex;
                            found = true;
                            break;
                        }
                    }

                    if (!found)
                    {
                        // Otherwise the variable's previous template index is reused if it is
                        // valid and still free. Failing that, a new line is appended, and its
                        // index becomes both SeriesIndex and TChartConfigIndex.
                        var previousInfo = oldVarInfos.FirstOrDefault(oldInfo => oldInfo.Guid == varInfo.Guid);
                        var tChartIndex = previousInfo == null ? -1 : previousInfo.TChartConfigIndex;
                        if (tChartIndex > -1 && tChartIndex < seriesReused.Length && !seriesReused[tChartIndex])
                        {
                            seriesReused[tChartIndex] = true;
                            series = this.tChart1.Series[tChartIndex];
                            varInfo.SeriesIndex = varInfo.TChartConfigIndex = tChartIndex;
                        }
                        else
                        {
                            series = this.tChart1.Series.Add(this.CreateNewLine());
                            varInfo.SeriesIndex = varInfo.TChartConfigIndex = this.tChart1.Series.Count - 1;
                        }
                    }

                    // Recorded even for a shared series, so each archive's provider fills it too.
                    varInfoBuffer[(short)varInfo.IdInArchive] = varInfo.SeriesIndex;

                    // A shared series already has its title and axis.
                    if (found) { continue; }

                    this.varInfos.Add(varInfo);

                    #region Display Properties from mrsConfig.xml
                    if (this.mrsConfig != null && this.mrsConfig.Tables.Contains("MRSVariableConfig"))
                    {
                        // Unit, display limits, expression, name and colour are refreshed from
                        // mrsConfig.xml when it has a row with this Guid.
                        var rows = this.mrsConfig.Tables["MRSVariableConfig"].Select("Guid = '" + varInfo.Guid + "'");
                        if (rows.Length > 0)
                        {
                            var dbResults = new VariableInfo(rows[0]);
                            varInfo.Unit = dbResults.Unit;
                            varInfo.MinDisplayValue = dbResults.MinDisplayValue;
                            varInfo.MaxDisplayValue = dbResults.MaxDisplayValue;
                            varInfo.PreprocessingExpression = dbResults.PreprocessingExpression;
                            varInfo.Name = dbResults.Name;
                            varInfo.DisplayColor = dbResults.DisplayColor;
                        }
                    }
                    #endregion

                    series.Title = varInfo.Name;

                    if (varInfo.DisplayColor.HasValue)
                    {
                        series.Color = varInfo.DisplayColor.Value;
                    }

                    // A custom axis whose hidden title equals the variable's unit is shared. A
                    // fixed maximum is only raised and a fixed minimum only lowered, so the axis
                    // covers every series on it, and an automatic bound is switched to fixed.
                    // Example: a fixed range of 0–100 and a variable maximum of 150 give 0–150. If
                    // several axes carry the unit, the last one wins.
                    foreach (Axis axis in this.tChart1.Axes.Custom)
                    {
                        if (axis.Title.Text == varInfo.Unit)
                        {
                            series.CustomVertAxis = axis; //http://steema.com/forum/viewtopic.php?f=5&t=10128 --> Need CustomVertAxis in Serie with Steema.TeeChart.VertAxis.Custom
                            if (varInfo.MaxDisplayValue != null)
                            {
                                if (!axis.AutomaticMaximum && varInfo.MaxDisplayValue > axis.Maximum)
                                {
                                    axis.Maximum = varInfo.MaxDisplayValue.Value;
                                }
                                if (axis.AutomaticMaximum)
                                {
                                    axis.AutomaticMaximum = false;
                                }
                            }
                            if (varInfo.MinDisplayValue != null)
                            {
                                if (!axis.AutomaticMinimum && varInfo.MinDisplayValue < axis.Minimum)
                                {
                                    axis.Minimum = varInfo.MinDisplayValue.Value;
                                }
                                if (axis.AutomaticMinimum)
                                {
                                    axis.AutomaticMinimum = false;
                                }
                            }
                        }
                    }
                    // No axis has this unit yet, so a new custom axis is made: 5 px offsets, pixel
                    // positioning, side and grid from the options, and fixed bounds only where
                    // display limits exist. Its title stays hidden and only carries the unit for
                    // matching; tChart1_AfterDraw draws the text.
                    if (series.CustomVertAxis == null)
                    {
                        var axis = this.tChart1.Axes.Custom.New();
                        axis.MinimumOffset = axis.MaximumOffset = 5;
                        axis.Automatic = true;
                        axis.PositionUnits = PositionUnits.Pixels;

                        axis.OtherSide = this.optionsForm.defaultAxesPosition == AxesPosition.Right;
                        axis.Grid.Visible = this.optionsForm.defaultAxesGrid;

                        if (varInfo.MaxDisplayValue != null)
                        {
                            axis.AutomaticMaximum = false;
                            axis.Maximum = varInfo.MaxDisplayValue.Value;
                        }
                        if (varInfo.MinDisplayValue != null)
                        {
                            axis.AutomaticMinimum = false;
                            axis.Minimum = varInfo.MinDisplayValue.Value;
                        }

                        axis.Title.Visible = false;
                        axis.Title.Text = varInfo.Unit;
                        series.CustomVertAxis = axis;
                    }
                }

                // Archives without a checked variable get no provider.
                if (varInfoBuffer.Count > 0)
                {
                    archiveInfos.Add((ArchiveInfo)archiveNode.Tag, varInfoBuffer);
                }
            }

            // Removes template series that no variable took. i − seriesDeleted is the current
            // index after earlier removals, and every SeriesIndex, set TChartConfigIndex and
            // archive-map entry above it drops by one. Example: with three template series and
            // only index 1 taken, index 0 is removed and the variable moves from 1 to 0; the
            // former index 2, now at position 1, is removed next.
            int seriesDeleted = 0;
            for (int i = 0; i < seriesReused.Length; i++)
            {
                if (!seriesReused[i])
                {
                    this.tChart1.Series.RemoveAt(i - seriesDeleted);
                    for (var j = 0; j < varInfos.Count; j++)
                    {
                        if (varInfos[j].SeriesIndex > i - seriesDeleted)
                        {
                            varInfos[j].SeriesIndex -= 1;
                            if (varInfos[j].TChartConfigIndex > -1)
                            {
                                varInfos[j].TChartConfigIndex = varInfos[j].SeriesIndex;
                            }
                        }
                    }
                    foreach (var archiveVarPairs in archiveInfos.Values)
                    {
                        for (int j = 0; j < archiveVarPairs.Count; j++)
                        {
                            var idInArchive = archiveVarPairs.Keys[j];
                            if (archiveVarPairs[idInArchive] > i - seriesDeleted)
                            {
                                archiveVarPairs[idInArchive] -= 1;
                            }
                        }
                    }
                    seriesDeleted++;
                }
            }

            // Removes custom axes no series uses any more; i-- revisits the index the removal
            // shifted.
            for (int i = 0; i < this.tChart1.Axes.Custom.Count; i++)
            {
                var axis = this.tChart1.Axes.Custom[i];
                var isReused = false;
                foreach (Series series in this.tChart1.Series)
                {
                    if (Object.ReferenceEquals(axis, series.CustomVertAxis))
                    {
                        isReused = true;
                        break;
                    }
                }
                if (!isReused)
                {
                    this.tChart1.Axes.Custom.Remove(axis);
                    i--;
                }
            }

            // Creates one HistoricalDataProvider per archive, with that archive's id-to-series
            // map. An ExternalException while opening shows a message, and that archive stays
            // without history.
            foreach (var archiveVarPairs in archiveInfos)
            {
                if (archiveVarPairs.Value.Count >= 1)
                {
                    var archiveInfo = archiveVarPairs.Key;

                    HistoricalDataProvider hdp;
                    try
                    {
                        hdp = new HistoricalDataProvider(archiveInfo.Uri, archiveInfo.StorageMode, archiveVarPairs.Value);
                    }
                    catch (ExternalException ex)
                    {
                        MessageBox.Show(Resource.MBoxErrorOccurred + ex.Message);
                        continue;
                    }

                    hdp.ValueAdded += new EventHandler<ValueEventArgs>(hdp_ValueAdded);
                    hdp.ValueReplaced += new EventHandler<ValueEventArgs>(hdp_ValueReplaced);
                    this.historicalDataProviders.Add(hdp);
                }
            }

            // Flags are synced without null points, because the series were just emptied.
            this.UpdateRecordingStates(false);

            // The live provider receives the chart and the final varInfos, so its SeriesIndex
            // values must already be compacted at this point.
            this.currentDataProvider = new CurrentDataProvider(this.tChart1, this.varInfos);
            this.currentDataProvider.NewValue += new EventHandler<CurrentValueEventArgs>(this.currentDataProvider_NewValue);
            this.currentDataProvider.Start();

            this.PositionLegend();
        }

        /// <summary>
        /// Marshals to the UI thread without waiting.
        /// </summary>
        private void PositionLegend()
        {
            if (this.tChart1.InvokeRequired)
            {
                this.tChart1.BeginInvoke((MethodInvoker)PositionLegend);
                return;
            }

            // Turning AutoSize on lets TeeChart compute the legend's natural height, which is kept
            // in x.
            this.tChart1.Legend.AutoSize = true;
            this.PositionAxes(); // call before legend height determination (PositionAxes() changes legend size)
            var x = this.tChart1.Legend.Height;

            this.tChart1.Legend.AutoSize = false;

            // A configured width of zero or less hides the legend.
            if (this.optionsForm.legendWidth <= 0)
            {
                this.tChart1.Legend.Visible = false;
                return;
            }

            this.tChart1.Legend.Visible = true;
            
            // A side legend gets the configured width and the measured height; a top or bottom
            // legend sizes itself.
            if (this.tChart1.Legend.Alignment == LegendAlignments.Right || this.tChart1.Legend.Alignment == LegendAlignments.Left)
            {
                this.tChart1.Legend.Width = this.optionsForm.legendWidth;
                this.tChart1.Legend.Height = x;
            }
            else
            {
                this.tChart1.Legend.AutoSize = true;
            }
        }

        /// <summary>
        /// Stacks the custom value axes outward and widens the panel margins to make room. It first
        /// draws into a 1×1 bitmap so the axis label widths reflect the current ranges. Each axis
        /// takes max(label width, title width) + 10 px, and left axes get RelativePosition 0, −w1,
        /// −w1−w2 and so on, right axes likewise. Example: two left axes 40 and 30 px wide get
        /// positions 0 and −40, leftOffset −70, and MarginLeft 21 + 70 = 91 px.
        /// </summary>
        private void PositionAxes()
        {
            if (this.tChart1.InvokeRequired)
            {
                this.tChart1.BeginInvoke((MethodInvoker)PositionAxes);
                return;
            }

            var leftOffset = 0;
            var rightOffset = 0;

            lock (this.tChartLock)
            {
                var measureBitmap = new Bitmap(1, 1);
                var measureGraphics = Graphics.FromImage(measureBitmap);
                tChart1.Draw(measureGraphics);

                foreach (Axis axis in this.tChart1.Axes.Custom)
                {
                    var width = (int)Math.Round(Math.Max(axis.MaxLabelsWidth(), tChart1.Graphics3D.TextWidth(axis.Title.Text))) + 10;
                    if (!axis.OtherSide)
                    {
                        axis.RelativePosition = leftOffset;
                        leftOffset -= width;
                    }
                    else
                    {
                        axis.RelativePosition = rightOffset;
                        rightOffset -= width;
                    }
                }
                measureGraphics.Dispose();
                measureBitmap.Dispose();

                // With a right legend, the right-hand axes sit between the plot and the legend
                // through the legend's horizontal margin; a left legend mirrors this. Otherwise
                // both panel margins grow, starting from the 21 px set in the designer.
                if (tChart1.Legend.Alignment == LegendAlignments.Right)
                {
                    tChart1.Panel.MarginLeft = 21 + leftOffset * -1;
                    tChart1.Legend.HorizMargin = rightOffset * -1;
                }
                else if (tChart1.Legend.Alignment == LegendAlignments.Left)
                {
                    tChart1.Panel.MarginRight = 21 + rightOffset * -1;
                    tChart1.Legend.HorizMargin = leftOffset * -1;
                }
                else
                {
                    tChart1.Panel.MarginLeft = 21 + leftOffset * -1;
                    tChart1.Panel.MarginRight = 21 + rightOffset * -1;
                }
            }
        }

        /// <summary>
        /// Default style for a new variable's line: a random colour with each channel 0–254, nulls
        /// drawn as gaps (which the null markers in this class rely on), and time X values in
        /// ascending order.
        /// </summary>
        private Line CreateNewLine()
        {
            var line = new Line();

            line.ColorEach = false;
            line.Color = Color.FromArgb(rnd.Next(255), rnd.Next(255), rnd.Next(255));
            line.Marks.Callout.ArrowHead = ArrowHeadStyles.None;
            line.Marks.Callout.ArrowHeadSize = 8;
            line.Marks.Callout.Brush.Color = Color.Black;
            line.Marks.Callout.Distance = 0;
            line.Marks.Callout.Draw3D = false;
            line.Marks.Callout.Length = 10;
            line.Marks.Callout.Style = PointerStyles.Rectangle;
            line.Marks.Callout.Visible = false;
            line.Title = "line";
            line.TreatNulls = TreatNullsStyle.DoNotPaint;
            line.XValues.DateTime = true;
            line.XValues.DataMember = "X";
            line.XValues.Order = ValueListOrder.Ascending;
            line.YValues.DataMember = "Y";
            return line;
        }

        /// <summary>
        /// Recomputes timeSpan from the current bottom axis, so resuming playback keeps the width
        /// the user chose, and updates the combo box text.
        /// </summary>
        private void UpdateTimeSpanControl()
        {
            if (this.InvokeRequired)
            {
                this.BeginInvoke((MethodInvoker)UpdateTimeSpanControl);
                return;
            }
            var oldStart = DateTime.FromOADate(tChart1.Axes.Bottom.Minimum);
            var oldEnd = DateTime.FromOADate(tChart1.Axes.Bottom.Maximum);

            this.timeSpan = oldEnd - oldStart;

            this.timeSpanComboBox.Text = this.timeSpan.ToString();
        }

        /// <summary>
        /// Copies the bottom axis range into the two pickers.
        /// </summary>
        private void UpdateDateTimeControl()
        {
            if (this.InvokeRequired)
            {
                this.BeginInvoke((MethodInvoker)UpdateDateTimeControl);
                return;
            }

            var start = DateTime.FromOADate(tChart1.Axes.Bottom.Minimum);
            var end = DateTime.FromOADate(tChart1.Axes.Bottom.Maximum);

            this.dateTimePicker1.Value = start;
            this.dateTimePicker2.Value = end;
        }

        /// <summary>
        /// OLE Automation dates count in days, so a width of at most 1 is one day or less. A
        /// 10-minute window shows "HH:mm:ss", a two-day window "dd.MM. HH:mm". The header shows the
        /// title and range unless the crosshair cursor is active, because then the cursor handler
        /// writes the header.
        /// </summary>
        private void UpdateTimeLabels()
        {
            var timeSpan = this.tChart1.Axes.Bottom.Maximum - this.tChart1.Axes.Bottom.Minimum;

            if (timeSpan <= 1)
            {
                this.tChart1.Axes.Bottom.Labels.DateTimeFormat = "HH:mm:ss";
            }
            else
            {
                this.tChart1.Axes.Bottom.Labels.DateTimeFormat = "dd.MM. HH:mm";
            }

            if (cursorTool != null && cursorTool.Active)
            {
                return;
            }

            this.tChart1.Header.Text = this.title + "   " + DateTime.FromOADate(this.tChart1.Axes.Bottom.Minimum) +
                        " - " + DateTime.FromOADate(this.tChart1.Axes.Bottom.Maximum);
        }

        /// <summary>
        /// Brings the series in line with the bottom axis after a range change. It compares the
        /// axis with the loaded range [oldAxisMin, oldAxisMax], trims points, and queues
        /// RequestData for whatever is missing. At the end the loaded range is set to the current
        /// one, unless the new range needed nothing. Calls from other threads are posted to the UI
        /// thread.
        /// </summary>
        private void UpdateSeries()
        {
            if (this.tChart1.InvokeRequired)
            {
                this.tChart1.BeginInvoke((MethodInvoker)UpdateSeries);
                return;
            }

            // Pickers, labels and the repaint are updated first, outside the lock.
            this.UpdateDateTimeControl();
            this.UpdateTimeLabels();
            this.tChart1.Refresh();
            try
            {
                Monitor.Enter(this.tChartLock);

                // The new window is narrower than the loaded one. Each series is cut to its newest
                // point, and the whole window is requested again with the current pixel width.
                if ((this.oldAxisMax - this.oldAxisMin) > (this.tChart1.Axes.Bottom.Maximum - this.tChart1.Axes.Bottom.Minimum)) // zoom-out
                {
                    foreach (Series series in this.tChart1.Series)
                    {
                        if (series.Count > 1)
                        {
                            series.Delete(0, series.Count - 1); // delete all but last point
                        }
                    }
                    this.RequestData(tChart1.Axes.Bottom.Minimum, tChart1.Axes.Bottom.Maximum, true, true, true);
                }

                else if (this.tChart1.Axes.Bottom.Maximum <= this.oldAxisMin)
                {
                    // The new window ends at or before the loaded start. Series are cut to their
                    // newest point, running provider requests are stopped, and the window is
                    // reloaded seeking backwards.
                    lock (this.tChartLock)
                    {
                        foreach (Series series in this.tChart1.Series)
                        {
                            if (series.Count > 1)
                            {
                                series.Delete(0, series.Count - 1); // delete all but last point
                            }
                        }
                    }

                    foreach (var hdp in this.historicalDataProviders) { hdp.Stop(); }
                    this.RequestData(tChart1.Axes.Bottom.Minimum, tChart1.Axes.Bottom.Maximum, true, true, true);
                }

                else if (this.tChart1.Axes.Bottom.Minimum >= this.oldAxisMax)
                {
                    // The new window starts at or after the loaded end. It is handled like the
                    // case above, but without seeking backwards.
                    lock (this.tChartLock)
                    {
                        foreach (Series series in this.tChart1.Series)
                        {
                            if (series.Count > 1)
                            {
                                series.Delete(0, series.Count - 1); // delete all but last point
                            }
                        }
                    }

                    foreach (var hdp in this.historicalDataProviders) { hdp.Stop(); }
                    this.RequestData(tChart1.Axes.Bottom.Minimum, tChart1.Axes.Bottom.Maximum, true, true, false);
                }

                else if (tChart1.Axes.Bottom.Minimum < this.oldAxisMin && tChart1.Axes.Bottom.Maximum <= oldAxisMax)
                {
                    // The range was extended to the left only. Points after the new end are
                    // dropped except the last one at or below it, its neighbour and the newest
                    // point; then only [new start, old start] is requested, with the point before
                    // it. Example: 10 points with index 4 delete indices 6–8.
                    lock (this.tChartLock)
                    {
                        foreach (Series series in this.tChart1.Series)
                        {
                            if (series.Count > 1)
                            {
                                var index = series.GetIndexOfNearestPointBelowOrEqualTo(tChart1.Axes.Bottom.Maximum);
                                if (index >= 0 && index < series.Count - 3)
                                {
                                    series.Delete(index + 2, series.Count - index - 3);
                                }
                            }
                        }
                    }

                    this.RequestData(tChart1.Axes.Bottom.Minimum, oldAxisMin, true, false, true);
                }

                else if (tChart1.Axes.Bottom.Maximum > oldAxisMax && tChart1.Axes.Bottom.Minimum >= oldAxisMin)
                {
                    // The range was extended to the right only. Points before the last one at or
                    // below the new start are dropped, and only [old end, new end] is requested,
                    // with the point after it. Example: loaded 10:00–10:10 and new 10:02–10:12
                    // request 10:10–10:12.
                    lock (this.tChartLock)
                    {
                        foreach (Series series in this.tChart1.Series)
                        {
                            if (series.Count > 1)
                            {
                                var index = series.GetIndexOfNearestPointBelowOrEqualTo(tChart1.Axes.Bottom.Minimum);
                                if (index > 0)
                                {
                                    series.Delete(0, index);
                                }
                            }
                        }
                    }

                    this.RequestData(this.oldAxisMax, tChart1.Axes.Bottom.Maximum, false, true, false);
                }

                else if (tChart1.Axes.Bottom.Minimum < this.oldAxisMin && tChart1.Axes.Bottom.Maximum > this.oldAxisMax)
                {
                    // The range was extended on both sides. The two margins are requested
                    // separately, and nothing is trimmed.
                    this.RequestData(tChart1.Axes.Bottom.Minimum, this.oldAxisMin, true, false, true);
                    this.RequestData(this.oldAxisMax, tChart1.Axes.Bottom.Maximum, false, true, false);
                }
                else
                {
                    // The new range lies inside the loaded one without being narrower, so nothing
                    // is loaded and the loaded range stays unchanged.
                    return;
                }

                this.oldAxisMin = tChart1.Axes.Bottom.Minimum;
                this.oldAxisMax = tChart1.Axes.Bottom.Maximum;
            }
            finally
            {
                Monitor.Exit(this.tChartLock);
            }
        }

        /// <summary>
        /// Public navigation entry. It pauses, sets the range under the lock, syncs the span box
        /// and loads data.
        /// </summary>
        public void GoTo(DateTime from, DateTime to)
        {
            this.Pause();
            lock (this.tChartLock)
            {
                this.tChart1.Axes.Bottom.SetMinMax(from, to);
            }
            this.UpdateTimeSpanControl();
            this.UpdateSeries();
        }

        /// <summary>
        /// Runs the load on the thread pool. valuesInRequestedRange is the requested range's width
        /// in pixels and is passed to each provider together with the range. The loading picture
        /// stays visible while any request is running.
        /// </summary>
        private void RequestData(double fromOADate, double toOADate, bool includePointBeforeRange, bool includePointAfterRange, bool seekBackwards)
        {
            ThreadPool.QueueUserWorkItem(e =>
            {
                DateTime from = DateTime.FromOADate(fromOADate);
                DateTime to = DateTime.FromOADate(toOADate);

                var valuesInRequestedRange = this.tChart1.Axes.Bottom.CalcXPosValue(toOADate) - this.tChart1.Axes.Bottom.CalcXPosValue(fromOADate);

                try
                {
                    Interlocked.Increment(ref this.hdRequestCount);
                    this.loadingPictureBox.Invoke((MethodInvoker)(() => this.loadingPictureBox.Visible = true));

                    DateTime?[] firstXValues;
                    lock (this.tChartLock)
                    {
                        // For each series, finds the first point at or after the middle of the
                        // requested range, scanning back at most 10 points from the first point
                        // after toOADate. It adds a null point 1 ms before that point for the
                        // duration of the load. Example: points at 10:00, 10:05, 10:09 and 10:12
                        // with range 10:00–10:10 (middle 10:05): the scan stops at 10:00, and the
                        // marker goes to 10:04:59.999.
                        firstXValues = new DateTime?[this.tChart1.Series.Count];

                        for (int j = 0; j < this.tChart1.Series.Count && j < firstXValues.Length; ++j)
                        {
                            var s = this.tChart1.Series[j];

                            var i = s.GetIndexOfNearestPointBelowOrEqualTo(toOADate) + 1;
                            for (var k = 0; k < 10 && i >= 0 && i < s.Count; i--, k++)
                            {
                                if (s.XValues[i] < fromOADate + (toOADate - fromOADate) / 2)
                                {
                                    break;
                                }
                            }
                            i++;
                            if (i >= 0 && i < s.Count)
                            {
                                firstXValues[j] = DateTime.FromOADate(s.XValues[i]).AddMilliseconds(-1);
                                s.Add(firstXValues[j].Value, null);
                            }
                        }
                    }

                    try
                    {
                        // Providers are queried one after another. The loop stops early once the
                        // control is disposed; an ObjectDisposedException from one provider is
                        // shown, and the next provider is tried.
                        for (short i = 0; i < this.historicalDataProviders.Count && !this.isDisposed; i++)
                        {
                            try
                            {
                                this.historicalDataProviders[i].GetHistoricalData(from, to, includePointBeforeRange, includePointAfterRange, seekBackwards, valuesInRequestedRange);
                            }
                            catch (ObjectDisposedException ex)
                            {
                                MessageBox.Show(ex.Message);
                            }
                        }
                    }
                    finally
                    {
                        // Removes each marker added above, provided a point still sits at exactly
                        // its time stamp.
                        lock (this.tChartLock)
                        {
                            for (int i = 0; i < this.tChart1.Series.Count && i < firstXValues.Length; i++)
                            {
                                if (firstXValues[i] == null) { continue; }

                                var series = this.tChart1.Series[i];
                                var firstDeletedTimeStamp = firstXValues[i].Value.ToOADate();
                                var toDelete = series.GetIndexOfNearestPointBelowOrEqualTo(firstDeletedTimeStamp);

                                if (toDelete != -1 && series.XValues[toDelete] == firstDeletedTimeStamp)
                                {
                                    series.Delete(toDelete);
                                }
                            }

                        }

                        // The repaint is posted asynchronously, and the counter is decremented
                        // after that. The picture is hidden only when no other request remains.
                        this.tChart1.BeginInvoke((MethodInvoker)(() => this.tChart1.Refresh()));
                        Interlocked.Decrement(ref this.hdRequestCount);
                        
                        if (this.hdRequestCount == 0)
                        {
                            this.loadingPictureBox.Invoke((MethodInvoker)(() => this.loadingPictureBox.Visible = false));
                        }
                    }
                }
                catch (Exception ex)
                {
                    // Any other failure, including one from the UI calls above, is logged as a
                    // warning.
                    GaldaTiaInterface.CurrentInstance.Log("Failed to load data from archive: " + ex.Message, LogType.Warning);
                }
            });
        }

        /// <summary>
        /// Snapshot of an axis' range and Automatic flags. Restore sets the range first and the
        /// flags second, so an axis that was automatic becomes automatic again after the explicit
        /// range.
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

            public void Restore()
            {
                this.Axis.SetMinMax(this.Min, this.Max);
                this.Axis.AutomaticMinimum = this.AutoMin;
                this.Axis.AutomaticMaximum = this.AutoMax;
            }
        }

        // http://stackoverflow.com/questions/3007795/comparer-that-behaves-as-a-default-comparer
        public static class ObjectHelper<T>
        {
            //http://stackoverflow.com/questions/2344533/generic-comparer-for-any-type
            public static int Compare(T x, T y)
            {
                // Compares two values member by member via reflection: public writable properties
                // first, then public fields, static and instance alike. The first non-zero
                // CompareTo result decides. Members whose left value is null or not IComparable
                // are skipped, and 0 means no member differed. Example: properties A = 1, B = 2
                // against A = 1, B = 3 give 0 and then −1, so the result is −1.
                Type type = typeof(T);

                PropertyInfo[] properties = type.GetProperties(BindingFlags.Static | BindingFlags.Instance | BindingFlags.Public);
                FieldInfo[] fields = type.GetFields(BindingFlags.Static | BindingFlags.Instance | BindingFlags.Public);

                var compare = 0;

                foreach (PropertyInfo propertyInfo in properties)
                {
                    if (!propertyInfo.CanWrite) { continue; }
                    var left = propertyInfo.GetValue(x, null) as IComparable;

                    if (left == null) { continue; }

                    var right = propertyInfo.GetValue(y, null);

                    compare = left.CompareTo(right);
                    if (compare != 0) { return compare; }
                }

                foreach (FieldInfo fieldInfo in fields)
                {
                    var left = fieldInfo.GetValue(x) as IComparable;

                    if (left == null) { continue; }

                    var right = fieldInfo.GetValue(y);

                    compare = left.CompareTo(right);
                    if (compare != 0) { return compare; }
                }
                return compare;
            }
        }

        /// <summary>
        /// Full teardown. isDisposed is set first, so the Dispose(true) at the end goes on to the
        /// component cleanup instead of coming back here. Timers are stopped and unhooked before
        /// they are disposed, the control leaves its parent, and the providers are disposed.
        /// </summary>
        public void Dispose()
        {
            this.isDisposed = true;
            this.fileChangedListener.Dispose();
            this.refreshTimer.Stop();
            this.cleanUpTimer.Stop();
            this.refreshTimer.Elapsed -= refreshTimer_Elapsed;
            this.cleanUpTimer.Elapsed -= cleanUpTimer_Elapsed;
            this.refreshTimer.Dispose();
            this.cleanUpTimer.Dispose();
            if (this.Parent != null)
            {
                this.Parent.Controls.Remove(this);
            }

            foreach (var hdp in this.historicalDataProviders) { hdp.Dispose(); }
            if (this.currentDataProvider != null) { this.currentDataProvider.Dispose(); }
            this.Dispose(true);
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// Disposes first, then raises Deleted.
        /// </summary>
        private void Delete()
        {
            this.Dispose();
            if (this.Deleted != null)
            {
                this.Deleted(this, EventArgs.Empty);
            }
        }

        /// <summary>
        /// Asks for confirmation with a localized yes/no box.
        /// </summary>
        public void deleteToolStripMenuItem_Click(object sender, EventArgs e)
        {
            if (MessageBox.Show(Resource.ResourceManager.GetString("MBoxDeleteChart"), "", MessageBoxButtons.YesNo) == DialogResult.Yes)
            {
                this.Delete();
            }
        }

        /// <summary>
        /// Also called from InitSeries after its template round trip. Zoom and panning follow the
        /// stored rights: both are allowed with ZoomAndScroll and both are off without it.
        /// </summary>
        private void AfterLoadTChartconfig() //Need to be called after a cTChart export, import
        {
            //Remove the former tools and add new reachable tools
            this.tChart1.Tools.Clear();
            this.tChart1.Tools.Add(this.cursorTool);
            this.tChart1.Tools.Add(this.annotationTool);

            if ((this.rights & Rights.ZoomAndScroll) == Rights.ZoomAndScroll)
            {
                this.tChart1.Zoom.Allow = true;
                this.tChart1.Panning.Allow = ScrollModes.Both;
            }
            else
            {
                this.tChart1.Zoom.Allow = false;
                this.tChart1.Panning.Allow = ScrollModes.None;

            }
        }

        /// <summary>
        /// Restores one chart from MdsConfigDb: identity, title, refresh interval, optional
        /// template, legend and axis defaults, toolstrip layout, play state, shared custom spans,
        /// extra archives, selected variables and finally the time window. InitSeries runs after
        /// the variables are checked, and the window is set after InitSeries, so the closing
        /// UpdateSeries loads it.
        /// </summary>
        public void LoadConfig(MdsConfigDb config, Guid chartGuid, int configVersion)
        {
            // Filter for the rows that belong to this chart. The empty filter for custom spans
            // selects every row.
            var chartSelect = "ChartControlGuid = '" + chartGuid + "'";
            var chartControl = config.ChartControl.FindByGuid(chartGuid);
            var toolStrips = config.ToolStrip.Select<MdsConfigDb.ToolStripRow>(chartSelect);
            var series = config.Series.Select<MdsConfigDb.SeriesRow>(chartSelect);
            var additionalArchives = config.AdditionalArchive.Select<MdsConfigDb.AdditionalArchiveRow>(chartSelect);
            var timeSpans = config.CustomTimeSpan.Select<MdsConfigDb.CustomTimeSpanRow>("");

            this.guid = chartControl.Guid;
            optionsForm.title = this.title = chartControl.Title;
            // The stored interval goes to both the timer and the options form; in the options form
            // it is the lower limit of the adaptive interval.
            optionsForm.refreshTime = this.refreshTimer.Interval = chartControl.RefreshInterval;
            optionsForm.drawPointsImmediatly = chartControl.DrawPointsImmediatly;

            #region Load TachartConfig
            string tChartConfigPath = Path.Combine(GaldaTiaInterface.CurrentInstance.ConfigPath, this.guid.ToString());
            // A template file named after the Guid restores the saved TeeChart look. Custom axes
            // get their 5 px offsets again, and useTChartConfig is set.
            if (File.Exists(tChartConfigPath))
            {
                this.tChart1.Import.Template.Load(tChartConfigPath);
                this.AfterLoadTChartconfig();

                foreach (Axis customAxis in this.tChart1.Axes.Custom)
                {
                    customAxis.MinimumOffset = customAxis.MaximumOffset = 5;
                }
                this.useTChartConfig = true;
            }
            else
            {
                this.useTChartConfig = false;
            }
            #endregion

            #region Settings from config

            // Each optional setting is applied only when its column is not DBNull; otherwise the
            // options form default stays.
            if (!chartControl.IsNull("LegendWidth"))
            {
                optionsForm.legendWidth = chartControl.LegendWidth;
            }
            if (!chartControl.IsNull("HasLegendCheckBoxes"))
            {
                this.tChart1.Legend.CheckBoxes = (optionsForm.hasLegendCheckBoxes = chartControl.HasLegendCheckBoxes);
            }
            if (!chartControl.IsNull("DefaultAxesPosition"))
            {
                optionsForm.defaultAxesPosition = chartControl.DefaultAxesPosition;
            }
            if (!chartControl.IsNull("DefaultAxesGrid"))
            {
                optionsForm.defaultAxesGrid = chartControl.DefaultAxesGrid;
            }
            if (!chartControl.IsNull("HasAnnotation"))
            {
                this.annotationTool.Active = (optionsForm.hasAnnotation = chartControl.HasAnnotation);
            }
            #endregion


            #region ToolStrip
            // Crosshairs rows are skipped. Every other strip is moved to its stored panel with its
            // visibility, menu check and location, and an unknown type or panel throws.
            foreach (var toolStripRow in toolStrips)
            {
                ToolStrip curToolStrip;
                ToolStripMenuItem curToolStripMenuItem;

                switch (toolStripRow.Type)
                {
                    case ToolStripType.Crosshairs:
                        continue;
                    case ToolStripType.ScrollTillEnd:
                        curToolStrip = this.dateTimeToolStrip;
                        curToolStripMenuItem = this.dateTimeToolStripMenuItem;
                        break;
                    case ToolStripType.AxisRange:
                        curToolStrip = this.timeSpanToolStrip;
                        curToolStripMenuItem = this.timeSpanToolStripMenuItem;
                        break;
                    case ToolStripType.Zoom:
                        curToolStrip = this.zoomToolStrip;
                        curToolStripMenuItem = this.zoomToolStripMenuItem;
                        break;
                    case ToolStripType.ScrollFunctions:
                        curToolStrip = this.navigateToolStrip;
                        curToolStripMenuItem = this.navigateToolStripMenuItem;
                        break;
                    case ToolStripType.Settings:
                        curToolStrip = this.settingsToolStrip;
                        curToolStripMenuItem = this.settingsToolStripMenuItem;
                        break;
                    default:
                        throw new Exception("Unkown ToolStripType: " + toolStripRow.Type);
                }

                curToolStrip.Parent.Controls.Remove(curToolStrip);
                curToolStrip.Visible = curToolStripMenuItem.Checked = toolStripRow.IsVisible;

                switch (toolStripRow.Panel)
                {
                    case ToolStripPanelType.Top:
                        this.toolStripContainer1.TopToolStripPanel.Controls.Add(curToolStrip);
                        break;
                    case ToolStripPanelType.Bottom:
                        this.toolStripContainer1.BottomToolStripPanel.Controls.Add(curToolStrip);
                        break;
                    case ToolStripPanelType.Left:
                        this.toolStripContainer1.LeftToolStripPanel.Controls.Add(curToolStrip);
                        break;
                    case ToolStripPanelType.Right:
                        this.toolStripContainer1.RightToolStripPanel.Controls.Add(curToolStrip);
                        break;
                    default:
                        throw new Exception("Unkown ToolStripPanel: " + toolStripRow.Panel);
                }

                curToolStrip.Location = toolStripRow.Location;
            }
            #endregion

            // Play runs a refresh step, which returns at once while the control has no handle.
            if (chartControl.IsPaused)
            {
                this.Pause();
            }
            else
            {
                this.Play();
            }

            #region CustomTimeSpans
            // When configVersion is above 0, the stored spans replace the built-in defaults. Names
            // already present are not overwritten, so when several charts load, the first one
            // wins.
            if (configVersion > 0)
            {
                ChartControl.customTimeSpans.Clear();
            }
            foreach (var ts in timeSpans)
            {
                if (ChartControl.customTimeSpans.ContainsKey(ts.Name))
                {
                    continue;
                }

                ChartControl.customTimeSpans.Add(ts.Name, ts.TimeSpan);
            }
            #endregion

            #region Other Archives

            // Additional archive URIs are registered before the variables are looked up.
            foreach (var archive in additionalArchives)
            {
                varSelectionForm.dsForm.AddArchive(archive.Uri);
            }

            varSelectionForm.ReloadAdditionalArchiveUris();
            #endregion

            #region Series
            // Stored variables that can no longer be found are skipped. The template series index
            // (-1 when NULL) is put on each variable, and with a template, varInfos is pre-filled
            // so InitSeries finds these indices in its previous list.
            MdsConfigDb.SeriesRow serie;
            foreach (var row in series)
            {
                serie = row;
                var vi = varSelectionForm.GetVariable(serie.VarGuid);
                if (vi != null)
                {
                    varSelectionForm.CheckVariable(serie.VarGuid);
                    vi.TChartConfigIndex = serie.IsTChartSeriesIDNull() ? -1 : serie.TChartSeriesID;

                    if (useTChartConfig && !this.varInfos.Any(varInfo => varInfo.Guid == vi.Guid))
                    {
                        this.varInfos.Add(vi);
                    }
                }
            }

            this.InitSeries();
            #endregion

            // A paused chart gets its stored range back; a playing chart gets a window of the
            // stored width ending now.
            timeSpan = chartControl.MaxTimeAxis - chartControl.MinTimeAxis;
            if (paused)
            {
                this.tChart1.Axes.Bottom.SetMinMax(chartControl.MinTimeAxis, chartControl.MaxTimeAxis);
            }
            else
            {
                this.tChart1.Axes.Bottom.SetMinMax(DateTime.Now - timeSpan, DateTime.Now);
            }

            // Draws once into a 1×1 bitmap, so axis pixel positions are computed before the first
            // load.
            this.tChart1.Draw(Graphics.FromImage(new Bitmap(1, 1)));

            this.UpdateSeries();
            this.UpdateTimeSpanControl();

            this.Invalidate(true);
            this.PerformLayout();
        }

        /// <summary>
        /// Appends this chart's rows to config and returns its Guid. A template file is written
        /// when the TeeChart editor was used or a file already exists; the series rows then carry
        /// TChartConfigIndex, and otherwise -1.
        /// </summary>
        public Guid SaveConfig(MdsConfigDb config)
        {
            var chartControlRow = config.ChartControl.AddChartControlRow(this.guid, this.title, optionsForm.refreshTime,
                                                           this.paused,
                                                           DateTime.FromOADate(this.tChart1.Axes.Bottom.Minimum),
                                                           DateTime.FromOADate(this.tChart1.Axes.Bottom.Maximum),
                                                           optionsForm.drawPointsImmediatly,
                                                           optionsForm.legendWidth,
                                                           optionsForm.hasLegendCheckBoxes,
                                                           optionsForm.hasAnnotation,
                                                           optionsForm.defaultAxesPosition,
                                                           optionsForm.defaultAxesGrid);

            var fileName = Path.Combine(GaldaTiaInterface.CurrentInstance.ConfigPath, this.guid.ToString());

            var hasTChartConfig = false;
            if (this.optionsForm.hasUsedEditor || File.Exists(fileName))
            {
                this.tChart1.Export.Template.IncludeData = false;
                // Series are emptied and the loaded range reset before saving. UpdateSeries then
                // requests the visible window again, so the chart refills after the save.
                lock (this.tChartLock)
                {
                    foreach (Series series in this.tChart1.Series)
                    {
                        series.Clear(); //Remove old gp-series
                    }
                    this.oldAxisMin = this.oldAxisMax = Double.MaxValue;
                    this.UpdateSeries();
                    tChart1.Export.Template.Save(fileName);
                }
                hasTChartConfig = true;

            }

            // Crosshairs has no strip of its own and is not saved.
            this.SaveToolStrip(this.dateTimeToolStrip, config, ToolStripType.ScrollTillEnd);
            this.SaveToolStrip(this.timeSpanToolStrip, config, ToolStripType.AxisRange);
            this.SaveToolStrip(this.navigateToolStrip, config, ToolStripType.ScrollFunctions);
            this.SaveToolStrip(this.zoomToolStrip, config, ToolStripType.Zoom);
            this.SaveToolStrip(this.settingsToolStrip, config, ToolStripType.Settings);

            foreach (var varInfo in this.varInfos)
            {
                config.Series.AddSeriesRow(chartControlRow, varInfo.Guid,
                                hasTChartConfig ? varInfo.TChartConfigIndex : -1);
            }

            foreach (string uri in this.varSelectionForm.dsForm.listBox.Items)
            {
                config.AdditionalArchive.AddAdditionalArchiveRow(chartControlRow, uri);
            }

            // Custom spans are added only where the key is missing. Rows.Contains searches the
            // table's primary key.
            foreach (var kvp in ChartControl.customTimeSpans)
            {
                if (!config.CustomTimeSpan.Rows.Contains(kvp.Key))
                {
                    config.CustomTimeSpan.AddCustomTimeSpanRow(kvp.Key, kvp.Value);
                }
            }
            return this.guid;
        }

        /// <summary>
        /// Writes one row per strip with its panel and visibility. Location is always stored as (0,
        /// 0), so LoadConfig places each strip at the panel origin.
        /// </summary>
        private void SaveToolStrip(ToolStrip toolStrip, MdsConfigDb config, ToolStripType type)
        {
            MdsConfigDb.ToolStripRow toolStripRow = config.ToolStrip.NewToolStripRow();
            toolStripRow.ChartControlGuid = this.guid;
            toolStripRow.Type = type;
            toolStripRow.IsVisible = toolStrip.Visible;
            if (toolStrip.Parent == this.toolStripContainer1.TopToolStripPanel)
            {
                toolStripRow.Panel = ToolStripPanelType.Top;
            }
            else if (toolStrip.Parent == this.toolStripContainer1.BottomToolStripPanel)
            {
                toolStripRow.Panel = ToolStripPanelType.Bottom;
            }
            else if (toolStrip.Parent == this.toolStripContainer1.LeftToolStripPanel)
            {
                toolStripRow.Panel = ToolStripPanelType.Left;
            }
            else if (toolStrip.Parent == this.toolStripContainer1.RightToolStripPanel)
            {
                toolStripRow.Panel = ToolStripPanelType.Right;
            }
            toolStripRow.Location = new Point(0, 0);
            config.ToolStrip.AddToolStripRow(toolStripRow);
        }

        /// <summary>
        /// After OK, the options are applied: legend, refresh interval, title, annotation and
        /// legend check boxes. Any axis still used by a series but missing from the custom axes is
        /// added back.
        /// </summary>
        public void optionsToolStripMenuItem_Click(object sender, EventArgs e)
        {
            try
            {
                this.tChart1.Invalidated += tChart1_Invalidated;
                if (this.ShowDialogWhileFormNotTopMost(this.optionsForm.ShowDialog) != System.Windows.Forms.DialogResult.OK)
                {
                    return;
                }
            }
            finally
            {
                this.tChart1.Invalidated -= tChart1_Invalidated;
            }
            PositionLegend();
            // Setting the interval here also resets any adaptive change made by the refresh timer.
            refreshTimer.Interval = optionsForm.refreshTime;
            title = optionsForm.title;
            annotationTool.Active = optionsForm.hasAnnotation;
            this.tChart1.Legend.CheckBoxes = optionsForm.hasLegendCheckBoxes;
            foreach (Series series in this.tChart1.Series)
            {
                if (!this.tChart1.Axes.Custom.Contains(series.CustomVertAxis))
                {
                    this.tChart1.Axes.Custom.Add(series.CustomVertAxis);
                }
            }

            // With a loaded template, the template's own axis sides and grids are kept; otherwise
            // every axis takes the default side and grid.
            if (!this.useTChartConfig)
            {
                foreach (Axis axis in this.tChart1.Axes.Custom)
                {
                    axis.OtherSide = this.optionsForm.defaultAxesPosition == AxesPosition.Right;
                    axis.Grid.Visible = this.optionsForm.defaultAxesGrid;
                }
            }
            this.PositionAxes();
        }

        private void tChart1_Invalidated(object sender, InvalidateEventArgs e)
        {
            // Do nothing
        }

        /// <summary>
        /// Prints directly with TeeChart's printer settings.
        /// </summary>
        public void Print()
        {
            this.tChart1.Printer.Print();
        }

        /// <summary>
        /// Shows TeeChart's print preview with the parent form's TopMost cleared.
        /// </summary>
        public void PrintDlg()
        {
            this.ShowWhileFormNotTopMost(this.tChart1.Printer.Preview);
        }

        /// <summary>
        /// Adapts an Action to the dialog helper, reporting DialogResult.None.
        /// </summary>
        private void ShowWhileFormNotTopMost(Action show)
        {
            this.ShowDialogWhileFormNotTopMost(() =>
            {
                show();
                return System.Windows.Forms.DialogResult.None;
            });
        }

        /// <summary>
        /// Clears TopMost on the parent form while the dialog is shown, then sets it again and
        /// repaints. The control must sit on a form, because ParentForm is used without a null
        /// check.
        /// </summary>
        private System.Windows.Forms.DialogResult ShowDialogWhileFormNotTopMost(Func<System.Windows.Forms.DialogResult> showDialog)
        {
            var restoreTopMost = false;
            if (this.ParentForm.TopMost)
            {
                this.ParentForm.TopMost = false;
                restoreTopMost = true;
            }

            var result = System.Windows.Forms.DialogResult.None;
            if (showDialog != null)
            {
                result = showDialog();
            }

            if (restoreTopMost)
            {
                this.ParentForm.TopMost = true;
                this.Invalidate(true);
            }

            return result;
        }

        /// <summary>
        /// The text after the last dot picks the format, compared case-sensitively. "chart.jpeg"
        /// writes JPEG and "data.csv" writes text; anything else, "CHART.JPG" included, throws.
        /// </summary>
        public void Export(string fileUri)
        {
            var extension = fileUri.Substring(fileUri.LastIndexOf('.') + 1);
            switch (extension)
            {
                case "jpg":
                case "jpeg":
                    this.tChart1.Export.Image.JPEG.Save(fileUri);
                    break;
                case "xls":
                    this.tChart1.Export.Data.Excel.Save(fileUri);
                    break;
                case "txt":
                case "csv":
                    this.tChart1.Export.Data.Text.Save(fileUri);
                    break;
                default:
                    throw new Exception();
            }
        }

        /// <summary>
        /// Shows TeeChart's export dialog with the parent form's TopMost cleared.
        /// </summary>
        public void ExportDlg()
        {
            this.ShowWhileFormNotTopMost(this.tChart1.Export.ShowExportDialog);
        }

        /// <summary>
        /// Applies each right as a bit test. ChangeChannels enables channel selection,
        /// AdjustViewSettings the options, and EditTChart the TeeChart editor button. ZoomAndScroll
        /// enables mouse zoom, panning, the navigation, zoom, date and span strips, and the
        /// crosshair button. The variable selection form receives the same rights.
        /// </summary>
        public void ApplyRights(Rights rights)
        {
            this.rights = rights;
            if ((rights & Rights.ChangeChannels) == Rights.ChangeChannels)
            {
                this.selectChannelsToolStripMenuItem.Enabled = true;
            }
            else
            {
                this.selectChannelsToolStripMenuItem.Enabled = false;
            }

            if ((rights & Rights.AdjustViewSettings) == Rights.AdjustViewSettings)
            {
                this.optionsToolStripMenuItem.Enabled = true;
            }
            else
            {
                this.optionsToolStripMenuItem.Enabled = false;
            }
            if ((rights & Rights.EditTChart) == Rights.EditTChart)
            {
                this.optionsForm.tChartSettingsButton.Enabled = true;
            }
            else
            {
                this.optionsForm.tChartSettingsButton.Enabled = false;
            }
            if ((this.rights & Rights.ZoomAndScroll) == Rights.ZoomAndScroll)
            {
                this.tChart1.Zoom.Allow = true;
                this.tChart1.Panning.Allow = ScrollModes.Both;
                this.navigateToolStrip.Enabled = this.zoomToolStrip.Enabled = this.dateTimeToolStrip.Enabled = this.timeSpanToolStrip.Enabled = this.crosshairsToolStripButton.Enabled = true;

            }
            else
            {
                this.tChart1.Zoom.Allow = false;
                this.tChart1.Panning.Allow = ScrollModes.None;
                this.navigateToolStrip.Enabled = this.zoomToolStrip.Enabled = this.dateTimeToolStrip.Enabled = this.timeSpanToolStrip.Enabled = this.crosshairsToolStripButton.Enabled = false;
            }
            varSelectionForm.ApplyRights(rights);
        }

        /// <summary>
        /// Repositions the loading picture relative to the plot rectangle whenever the chart lays
        /// out.
        /// </summary>
        private void tChart1_Layout(object sender, LayoutEventArgs e)
        {
            this.loadingPictureBox.CenterOn(this.tChart1.Chart.ChartRect);
        }

        /// <summary>
        /// Turning the crosshair on pauses the chart; turning it off rewrites the header with the
        /// time range.
        /// </summary>
        private void crosshairsToolStripButton_Click(object sender, EventArgs e)
        {
            if (this.cursorTool == null) { return; }

            this.cursorTool.Active = this.crosshairsToolStripButton.Checked;
            if (this.cursorTool.Active)
            {
                this.Pause();
            }
            else
            {
                this.UpdateTimeLabels();
            }
        }

        /// <summary>
        /// Reinstalls the tools and zoom rights when the control first loads, the same way
        /// AfterLoadTChartconfig does.
        /// </summary>
        private void ChartControl_Load(object sender, EventArgs e)
        {
            this.tChart1.Tools.Clear();
            this.tChart1.Tools.Add(this.cursorTool);
            this.tChart1.Tools.Add(this.annotationTool);

            if ((rights & Rights.ZoomAndScroll) == Rights.ZoomAndScroll)
            {
                this.tChart1.Zoom.Allow = true;
                this.tChart1.Panning.Allow = ScrollModes.Both;
            }
            else
            {
                this.tChart1.Zoom.Allow = false;
                this.tChart1.Panning.Allow = ScrollModes.None;
            }
            this.tChart1.PerformLayout();
        }

        /// <summary>
        /// While the cursor moves, the header shows its time. The repaint also refreshes the legend
        /// values, which tChart1_GetLegendText interpolates at the cursor.
        /// </summary>
        private void cursorTool_Change(object sender, CursorChangeEventArgs e)
        {
            this.tChart1.Header.Text = this.title + "   " + DateTime.FromOADate(e.XValue);
            this.tChart1.Refresh();
        }

        /// <summary>
        /// Opens the context menu with its right edge at the chart's right edge.
        /// </summary>
        private void menuPictureBox_Click(object sender, EventArgs e)
        {
            this.contextMenuStrip.Show(this.tChart1, new Point(tChart1.Width - this.contextMenuStrip.Width, 0));
        }

        /// <summary>
        /// The check marks are taken from the strips' real visibility, so they match even when a
        /// strip was shown or hidden elsewhere, such as in LoadConfig.
        /// </summary>
        private void contextMenuStrip_Opening(object sender, System.ComponentModel.CancelEventArgs e)
        {
            this.navigateToolStripMenuItem.Checked = this.navigateToolStrip.Visible;
            this.zoomToolStripMenuItem.Checked = this.zoomToolStrip.Visible;
            this.dateTimeToolStripMenuItem.Checked = this.dateTimeToolStrip.Visible;
            this.timeSpanToolStripMenuItem.Checked = this.timeSpanToolStrip.Visible;
            this.settingsToolStripMenuItem.Checked = this.settingsToolStrip.Visible;
        }

        /// <summary>
        /// Id 7 activates TeeChart's German texts; every other id activates English.
        /// </summary>
        public void ChangeLanguage(int languageId)
        {
            if (languageId == 7)
            {
                Steema.TeeChart.Languages.German.Activate();
            }
            else
            {
                Steema.TeeChart.Languages.English.Activate();
            }
        }

        private void printToolStripButton_Click(object sender, EventArgs e)
        {
            this.PrintDlg();
        }

        /// <summary>
        /// The strips have ShowItemToolTips turned off. This handler shows the item's tooltip text
        /// 20 px above it on its strip instead, and MouseLeave hides it again.
        /// </summary>
        private void ToolStripItem_MouseEnter(object sender, EventArgs e)
        {
            var toolStripItem = (ToolStripItem)sender;
            currentToolTip.Show(toolStripItem.ToolTipText, toolStripItem.Owner, toolStripItem.Bounds.X, -20);
        }

        private void ToolStripItem_MouseLeave(object sender, EventArgs e)
        {
            var toolStripItem = (ToolStripItem)sender;
            currentToolTip.Hide(toolStripItem.Owner);
        }

        #region Component Designer generated code

        /// <summary>
        /// Holds the context menu, so Dispose(bool) disposes it together with the control.
        /// </summary>
        private System.ComponentModel.IContainer components = null;
        private ToolStripContainer toolStripContainer1;
        private ToolStripSplitButton zoomInToolStripSplitButton;
        private ToolStripSplitButton zoomOutToolStripSplitButton;
        private ToolStripButton undoZoomToolStripButton;
        private ToolStripSplitButton skipBackwardToolStripSplitButton;
        private ToolStripSplitButton seekBackwardToolStripSplitButton;
        private ToolStripButton playToolStripButton;
        private ToolStripSplitButton seekForwardToolStripSplitButton;
        private ToolStripSplitButton skipForwardToolStripSplitButton;
        private TChart tChart1;
        private ToolStripMenuItem xOnlyToolStripMenuItem;
        private ToolStripMenuItem xAndYToolStripMenuItem;
        private ToolStripMenuItem yToolStripMenuItem;
        private ToolStripMenuItem yOnlyToolStripMenuItem;
        private ToolStripMenuItem xOnlyToolStripMenuItem1;
        private ToolStripMenuItem xAndYToolStripMenuItem1;
        private ContextMenuStrip contextMenuStrip;
        private ToolStripMenuItem zoomToolStripMenuItem;
        private ToolStripMenuItem dateTimeToolStripMenuItem;
        private ToolStripComboBox timeSpanComboBox;
        private ToolStripMenuItem timeSpanToolStripMenuItem;
        private ToolStripMenuItem navigateToolStripMenuItem;
        private ToolStripSeparator toolStripSeparator1;
        private ToolStripMenuItem selectChannelsToolStripMenuItem;
        private PictureBox loadingPictureBox;
        private ToolStripMenuItem deleteToolStripMenuItem;
        private ToolStripTextBox skipBackwardsToolStripTextBox;
        private ToolStripTextBox seekBackwardsToolStripTextBox;
        private ToolStripTextBox seekForwardsToolStripTextBox;
        private ToolStripTextBox skipForwardsToolStripTextBox;
        private ToolStripMenuItem optionsToolStripMenuItem;
        private ToolStripButton selectChannelsToolStripButton;
        private ToolStripButton optionsToolStripButton;
        private ToolStripMenuItem settingsToolStripMenuItem;
        private ToolStripButton crosshairsToolStripButton;
        private PictureBox menuPictureBox;
        public ToolStrip navigateToolStrip;
        public ToolStrip zoomToolStrip;
        public ToolStrip dateTimeToolStrip;
        public ToolStrip timeSpanToolStrip;
        public ToolStrip settingsToolStrip;
        private ToolStripButton printToolStripButton;
        private ToolStripButton dumpToolStripButton;

        /// <summary>
        /// A framework call with disposing true before the public Dispose has run is redirected to
        /// it. That method sets isDisposed and calls back with the same argument, and the second
        /// call disposes the components and the base control.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && !this.isDisposed)
            {
                this.Dispose();
                return;
            }
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Designer-built layout. The bottom and left axes start with fixed manual ranges, and
        /// panel margins are in pixels, with 21 px left and right as the base that PositionAxes
        /// adds to. All toolstrips start in the bottom panel.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ChartControl));
            this.toolStripContainer1 = new ToolStripContainer();
            this.contextMenuStrip = new ContextMenuStrip(this.components);
            this.navigateToolStripMenuItem = new ToolStripMenuItem();
            this.zoomToolStripMenuItem = new ToolStripMenuItem();
            this.dateTimeToolStripMenuItem = new ToolStripMenuItem();
            this.timeSpanToolStripMenuItem = new ToolStripMenuItem();
            this.settingsToolStripMenuItem = new ToolStripMenuItem();
            this.toolStripSeparator1 = new ToolStripSeparator();
            this.selectChannelsToolStripMenuItem = new ToolStripMenuItem();
            this.optionsToolStripMenuItem = new ToolStripMenuItem();
            this.deleteToolStripMenuItem = new ToolStripMenuItem();
            this.zoomToolStrip = new ToolStrip();
            this.zoomInToolStripSplitButton = new ToolStripSplitButton();
            this.yToolStripMenuItem = new ToolStripMenuItem();
            this.xOnlyToolStripMenuItem = new ToolStripMenuItem();
            this.xAndYToolStripMenuItem = new ToolStripMenuItem();
            this.zoomOutToolStripSplitButton = new ToolStripSplitButton();
            this.yOnlyToolStripMenuItem = new ToolStripMenuItem();
            this.xOnlyToolStripMenuItem1 = new ToolStripMenuItem();
            this.xAndYToolStripMenuItem1 = new ToolStripMenuItem();
            this.undoZoomToolStripButton = new ToolStripButton();
            this.dateTimeToolStrip = new ToolStrip();
            this.timeSpanToolStrip = new ToolStrip();
            this.timeSpanComboBox = new ToolStripComboBox();
            this.navigateToolStrip = new ToolStrip();
            this.skipBackwardToolStripSplitButton = new ToolStripSplitButton();
            this.skipBackwardsToolStripTextBox = new ToolStripTextBox();
            this.seekBackwardToolStripSplitButton = new ToolStripSplitButton();
            this.seekBackwardsToolStripTextBox = new ToolStripTextBox();
            this.playToolStripButton = new ToolStripButton();
            this.seekForwardToolStripSplitButton = new ToolStripSplitButton();
            this.seekForwardsToolStripTextBox = new ToolStripTextBox();
            this.skipForwardToolStripSplitButton = new ToolStripSplitButton();
            this.skipForwardsToolStripTextBox = new ToolStripTextBox();
            this.settingsToolStrip = new ToolStrip();
            this.selectChannelsToolStripButton = new ToolStripButton();
            this.optionsToolStripButton = new ToolStripButton();
            this.crosshairsToolStripButton = new ToolStripButton();
            this.printToolStripButton = new ToolStripButton();
            this.dumpToolStripButton = new ToolStripButton();
            this.menuPictureBox = new PictureBox();
            this.loadingPictureBox = new PictureBox();
            this.tChart1 = new TChart();
            this.toolStripContainer1.BottomToolStripPanel.SuspendLayout();
            this.toolStripContainer1.ContentPanel.SuspendLayout();
            this.toolStripContainer1.SuspendLayout();
            this.contextMenuStrip.SuspendLayout();
            this.zoomToolStrip.SuspendLayout();
            this.timeSpanToolStrip.SuspendLayout();
            this.navigateToolStrip.SuspendLayout();
            this.settingsToolStrip.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.menuPictureBox)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.loadingPictureBox)).BeginInit();
            this.SuspendLayout();
            // 
            // toolStripContainer1
            // 
            this.toolStripContainer1.BottomToolStripPanel.ContextMenuStrip = this.contextMenuStrip;
            this.toolStripContainer1.BottomToolStripPanel.Controls.Add(this.zoomToolStrip);
            this.toolStripContainer1.BottomToolStripPanel.Controls.Add(this.dateTimeToolStrip);
            this.toolStripContainer1.BottomToolStripPanel.Controls.Add(this.timeSpanToolStrip);
            this.toolStripContainer1.BottomToolStripPanel.Controls.Add(this.navigateToolStrip);
            this.toolStripContainer1.BottomToolStripPanel.Controls.Add(this.settingsToolStrip);
            this.toolStripContainer1.ContentPanel.Controls.Add(this.menuPictureBox);
            this.toolStripContainer1.ContentPanel.Controls.Add(this.loadingPictureBox);
            this.toolStripContainer1.ContentPanel.Controls.Add(this.tChart1);
            resources.ApplyResources(this.toolStripContainer1.ContentPanel, "toolStripContainer1.ContentPanel");
            resources.ApplyResources(this.toolStripContainer1, "toolStripContainer1");
            this.toolStripContainer1.LeftToolStripPanel.ContextMenuStrip = this.contextMenuStrip;
            this.toolStripContainer1.Name = "toolStripContainer1";
            this.toolStripContainer1.RightToolStripPanel.ContextMenuStrip = this.contextMenuStrip;
            this.toolStripContainer1.TopToolStripPanel.ContextMenuStrip = this.contextMenuStrip;
            // 
            // contextMenuStrip
            // 
            this.contextMenuStrip.Items.AddRange(new ToolStripItem[] {
            this.navigateToolStripMenuItem,
            this.zoomToolStripMenuItem,
            this.dateTimeToolStripMenuItem,
            this.timeSpanToolStripMenuItem,
            this.settingsToolStripMenuItem,
            this.toolStripSeparator1,
            this.selectChannelsToolStripMenuItem,
            this.optionsToolStripMenuItem,
            this.deleteToolStripMenuItem});
            this.contextMenuStrip.Name = "contextMenuStrip1";
            this.contextMenuStrip.ShowCheckMargin = true;
            this.contextMenuStrip.ShowImageMargin = false;
            resources.ApplyResources(this.contextMenuStrip, "contextMenuStrip");
            this.contextMenuStrip.Opening += new System.ComponentModel.CancelEventHandler(this.contextMenuStrip_Opening);
            // 
            // navigateToolStripMenuItem
            // 
            this.navigateToolStripMenuItem.Checked = true;
            this.navigateToolStripMenuItem.CheckOnClick = true;
            this.navigateToolStripMenuItem.CheckState = CheckState.Checked;
            this.navigateToolStripMenuItem.Name = "navigateToolStripMenuItem";
            resources.ApplyResources(this.navigateToolStripMenuItem, "navigateToolStripMenuItem");
            this.navigateToolStripMenuItem.Click += new EventHandler(this.navigateToolStripMenuItem_Click);
            // 
            // zoomToolStripMenuItem
            // 
            this.zoomToolStripMenuItem.Checked = true;
            this.zoomToolStripMenuItem.CheckOnClick = true;
            this.zoomToolStripMenuItem.CheckState = CheckState.Checked;
            this.zoomToolStripMenuItem.Name = "zoomToolStripMenuItem";
            resources.ApplyResources(this.zoomToolStripMenuItem, "zoomToolStripMenuItem");
            this.zoomToolStripMenuItem.Click += new EventHandler(this.zoomToolStripMenuItem_Click);
            // 
            // dateTimeToolStripMenuItem
            // 
            this.dateTimeToolStripMenuItem.Checked = true;
            this.dateTimeToolStripMenuItem.CheckOnClick = true;
            this.dateTimeToolStripMenuItem.CheckState = CheckState.Checked;
            this.dateTimeToolStripMenuItem.Name = "dateTimeToolStripMenuItem";
            resources.ApplyResources(this.dateTimeToolStripMenuItem, "dateTimeToolStripMenuItem");
            this.dateTimeToolStripMenuItem.Click += new EventHandler(this.dateTimeToolStripMenuItem_Click);
            // 
            // timeSpanToolStripMenuItem
            // 
            this.timeSpanToolStripMenuItem.Checked = true;
            this.timeSpanToolStripMenuItem.CheckOnClick = true;
            this.timeSpanToolStripMenuItem.CheckState = CheckState.Checked;
            this.timeSpanToolStripMenuItem.Name = "timeSpanToolStripMenuItem";
            resources.ApplyResources(this.timeSpanToolStripMenuItem, "timeSpanToolStripMenuItem");
            this.timeSpanToolStripMenuItem.Click += new EventHandler(this.timeSpanToolStripMenuItem_Click);
            // 
            // settingsToolStripMenuItem
            // 
            this.settingsToolStripMenuItem.Checked = true;
            this.settingsToolStripMenuItem.CheckOnClick = true;
            this.settingsToolStripMenuItem.CheckState = CheckState.Checked;
            this.settingsToolStripMenuItem.Name = "settingsToolStripMenuItem";
            resources.ApplyResources(this.settingsToolStripMenuItem, "settingsToolStripMenuItem");
            this.settingsToolStripMenuItem.Click += new EventHandler(this.settingsToolStripMenuItem_Click);
            // 
            // toolStripSeparator1
            // 
            this.toolStripSeparator1.Name = "toolStripSeparator1";
            resources.ApplyResources(this.toolStripSeparator1, "toolStripSeparator1");
            // 
            // selectChannelsToolStripMenuItem
            // 
            this.selectChannelsToolStripMenuItem.DisplayStyle = ToolStripItemDisplayStyle.Text;
            this.selectChannelsToolStripMenuItem.Name = "selectChannelsToolStripMenuItem";
            resources.ApplyResources(this.selectChannelsToolStripMenuItem, "selectChannelsToolStripMenuItem");
            this.selectChannelsToolStripMenuItem.Click += new EventHandler(this.selectChannelsToolStripMenuItem_Click);
            // 
            // optionsToolStripMenuItem
            // 
            this.optionsToolStripMenuItem.Name = "optionsToolStripMenuItem";
            resources.ApplyResources(this.optionsToolStripMenuItem, "optionsToolStripMenuItem");
            this.optionsToolStripMenuItem.Click += new EventHandler(this.optionsToolStripMenuItem_Click);
            // 
            // deleteToolStripMenuItem
            // 
            this.deleteToolStripMenuItem.Name = "deleteToolStripMenuItem";
            resources.ApplyResources(this.deleteToolStripMenuItem, "deleteToolStripMenuItem");
            this.deleteToolStripMenuItem.Click += new EventHandler(this.deleteToolStripMenuItem_Click);
            // 
            // zoomToolStrip
            // 
            resources.ApplyResources(this.zoomToolStrip, "zoomToolStrip");
            this.zoomToolStrip.Items.AddRange(new ToolStripItem[] {
            this.zoomInToolStripSplitButton,
            this.zoomOutToolStripSplitButton,
            this.undoZoomToolStripButton});
            this.zoomToolStrip.Name = "zoomToolStrip";
            this.zoomToolStrip.ShowItemToolTips = false;
            // 
            // zoomInToolStripSplitButton
            // 
            this.zoomInToolStripSplitButton.DisplayStyle = ToolStripItemDisplayStyle.Image;
            this.zoomInToolStripSplitButton.DropDownItems.AddRange(new ToolStripItem[] {
            this.yToolStripMenuItem,
            this.xOnlyToolStripMenuItem,
            this.xAndYToolStripMenuItem});
            this.zoomInToolStripSplitButton.Image = Images.magnifier_zoom_inxy;
            resources.ApplyResources(this.zoomInToolStripSplitButton, "zoomInToolStripSplitButton");
            this.zoomInToolStripSplitButton.Name = "zoomInToolStripSplitButton";
            this.zoomInToolStripSplitButton.Tag = "xy";
            this.zoomInToolStripSplitButton.ButtonClick += new EventHandler(this.zoomInToolStripSplitButton_ButtonClick);
            this.zoomInToolStripSplitButton.MouseEnter += new EventHandler(this.ToolStripItem_MouseEnter);
            this.zoomInToolStripSplitButton.MouseLeave += new EventHandler(this.ToolStripItem_MouseLeave);
            // 
            // yToolStripMenuItem
            // 
            this.yToolStripMenuItem.Image = Images.magnifier_zoom_iny;
            this.yToolStripMenuItem.Name = "yToolStripMenuItem";
            resources.ApplyResources(this.yToolStripMenuItem, "yToolStripMenuItem");
            this.yToolStripMenuItem.Tag = "y";
            // 
            // xOnlyToolStripMenuItem
            // 
            this.xOnlyToolStripMenuItem.Image = Images.magnifier_zoom_inx;
            this.xOnlyToolStripMenuItem.Name = "xOnlyToolStripMenuItem";
            resources.ApplyResources(this.xOnlyToolStripMenuItem, "xOnlyToolStripMenuItem");
            this.xOnlyToolStripMenuItem.Tag = "x";
            // 
            // xAndYToolStripMenuItem
            // 
            this.xAndYToolStripMenuItem.Image = Images.magnifier_zoom_inxy;
            this.xAndYToolStripMenuItem.Name = "xAndYToolStripMenuItem";
            resources.ApplyResources(this.xAndYToolStripMenuItem, "xAndYToolStripMenuItem");
            this.xAndYToolStripMenuItem.Tag = "xy";
            // 
            // zoomOutToolStripSplitButton
            // 
            this.zoomOutToolStripSplitButton.DisplayStyle = ToolStripItemDisplayStyle.Image;
            this.zoomOutToolStripSplitButton.DropDownItems.AddRange(new ToolStripItem[] {
            this.yOnlyToolStripMenuItem,
            this.xOnlyToolStripMenuItem1,
            this.xAndYToolStripMenuItem1});
            this.zoomOutToolStripSplitButton.Image = Images.magifier_zoom_outxy;
            resources.ApplyResources(this.zoomOutToolStripSplitButton, "zoomOutToolStripSplitButton");
            this.zoomOutToolStripSplitButton.Name = "zoomOutToolStripSplitButton";
            this.zoomOutToolStripSplitButton.Tag = "xy";
            this.zoomOutToolStripSplitButton.ButtonClick += new EventHandler(this.zoomOutToolStripSplitButton_ButtonClick);
            this.zoomOutToolStripSplitButton.MouseEnter += new EventHandler(this.ToolStripItem_MouseEnter);
            this.zoomOutToolStripSplitButton.MouseLeave += new EventHandler(this.ToolStripItem_MouseLeave);
            // 
            // yOnlyToolStripMenuItem
            // 
            this.yOnlyToolStripMenuItem.Image = Images.magifier_zoom_outy;
            this.yOnlyToolStripMenuItem.Name = "yOnlyToolStripMenuItem";
            resources.ApplyResources(this.yOnlyToolStripMenuItem, "yOnlyToolStripMenuItem");
            this.yOnlyToolStripMenuItem.Tag = "y";
            // 
            // xOnlyToolStripMenuItem1
            // 
            this.xOnlyToolStripMenuItem1.Image = Images.magifier_zoom_outx;
            this.xOnlyToolStripMenuItem1.Name = "xOnlyToolStripMenuItem1";
            resources.ApplyResources(this.xOnlyToolStripMenuItem1, "xOnlyToolStripMenuItem1");
            this.xOnlyToolStripMenuItem1.Tag = "x";
            // 
            // xAndYToolStripMenuItem1
            // 
            this.xAndYToolStripMenuItem1.Image = Images.magifier_zoom_outxy;
            this.xAndYToolStripMenuItem1.Name = "xAndYToolStripMenuItem1";
            resources.ApplyResources(this.xAndYToolStripMenuItem1, "xAndYToolStripMenuItem1");
            this.xAndYToolStripMenuItem1.Tag = "xy";
            // 
            // undoZoomToolStripButton
            // 
            this.undoZoomToolStripButton.DisplayStyle = ToolStripItemDisplayStyle.Image;
            this.undoZoomToolStripButton.Image = Images.magnifier;
            resources.ApplyResources(this.undoZoomToolStripButton, "undoZoomToolStripButton");
            this.undoZoomToolStripButton.Name = "undoZoomToolStripButton";
            this.undoZoomToolStripButton.Click += new EventHandler(this.undoZoomToolStripButton_Click);
            this.undoZoomToolStripButton.MouseEnter += new EventHandler(this.ToolStripItem_MouseEnter);
            this.undoZoomToolStripButton.MouseLeave += new EventHandler(this.ToolStripItem_MouseLeave);
            // 
            // dateTimeToolStrip
            // 
            resources.ApplyResources(this.dateTimeToolStrip, "dateTimeToolStrip");
            this.dateTimeToolStrip.Name = "dateTimeToolStrip";
            this.dateTimeToolStrip.ShowItemToolTips = false;
            // 
            // timeSpanToolStrip
            // 
            resources.ApplyResources(this.timeSpanToolStrip, "timeSpanToolStrip");
            this.timeSpanToolStrip.Items.AddRange(new ToolStripItem[] {
            this.timeSpanComboBox});
            this.timeSpanToolStrip.Name = "timeSpanToolStrip";
            this.timeSpanToolStrip.ShowItemToolTips = false;
            // 
            // timeSpanComboBox
            // 
            this.timeSpanComboBox.Name = "timeSpanComboBox";
            resources.ApplyResources(this.timeSpanComboBox, "timeSpanComboBox");
            this.timeSpanComboBox.MouseEnter += new EventHandler(this.ToolStripItem_MouseEnter);
            this.timeSpanComboBox.MouseLeave += new EventHandler(this.ToolStripItem_MouseLeave);
            // 
            // navigateToolStrip
            // 
            this.navigateToolStrip.CanOverflow = false;
            resources.ApplyResources(this.navigateToolStrip, "navigateToolStrip");
            this.navigateToolStrip.Items.AddRange(new ToolStripItem[] {
            this.skipBackwardToolStripSplitButton,
            this.seekBackwardToolStripSplitButton,
            this.playToolStripButton,
            this.seekForwardToolStripSplitButton,
            this.skipForwardToolStripSplitButton});
            this.navigateToolStrip.Name = "navigateToolStrip";
            this.navigateToolStrip.ShowItemToolTips = false;
            // 
            // skipBackwardToolStripSplitButton
            // 
            this.skipBackwardToolStripSplitButton.DisplayStyle = ToolStripItemDisplayStyle.Image;
            this.skipBackwardToolStripSplitButton.DropDownItems.AddRange(new ToolStripItem[] {
            this.skipBackwardsToolStripTextBox});
            this.skipBackwardToolStripSplitButton.Image = Images.media_skip_backward;
            resources.ApplyResources(this.skipBackwardToolStripSplitButton, "skipBackwardToolStripSplitButton");
            this.skipBackwardToolStripSplitButton.Name = "skipBackwardToolStripSplitButton";
            this.skipBackwardToolStripSplitButton.Tag = "1";
            this.skipBackwardToolStripSplitButton.ButtonClick += new EventHandler(this.skipBackwardToolStripSplitButton_ButtonClick);
            this.skipBackwardToolStripSplitButton.MouseEnter += new EventHandler(this.ToolStripItem_MouseEnter);
            this.skipBackwardToolStripSplitButton.MouseLeave += new EventHandler(this.ToolStripItem_MouseLeave);
            // 
            // skipBackwardsToolStripTextBox
            // 
            this.skipBackwardsToolStripTextBox.Name = "skipBackwardsToolStripTextBox";
            resources.ApplyResources(this.skipBackwardsToolStripTextBox, "skipBackwardsToolStripTextBox");
            // 
            // seekBackwardToolStripSplitButton
            // 
            this.seekBackwardToolStripSplitButton.DisplayStyle = ToolStripItemDisplayStyle.Image;
            this.seekBackwardToolStripSplitButton.DropDownItems.AddRange(new ToolStripItem[] {
            this.seekBackwardsToolStripTextBox});
            this.seekBackwardToolStripSplitButton.Image = Images.media_seek_backward;
            resources.ApplyResources(this.seekBackwardToolStripSplitButton, "seekBackwardToolStripSplitButton");
            this.seekBackwardToolStripSplitButton.Name = "seekBackwardToolStripSplitButton";
            this.seekBackwardToolStripSplitButton.Tag = "1";
            this.seekBackwardToolStripSplitButton.MouseEnter += new EventHandler(this.ToolStripItem_MouseEnter);
            this.seekBackwardToolStripSplitButton.MouseLeave += new EventHandler(this.ToolStripItem_MouseLeave);
            // 
            // seekBackwardsToolStripTextBox
            // 
            this.seekBackwardsToolStripTextBox.Name = "seekBackwardsToolStripTextBox";
            resources.ApplyResources(this.seekBackwardsToolStripTextBox, "seekBackwardsToolStripTextBox");
            // 
            // playToolStripButton
            // 
            this.playToolStripButton.DisplayStyle = ToolStripItemDisplayStyle.Image;
            this.playToolStripButton.Image = Images.media_playback_pause;
            resources.ApplyResources(this.playToolStripButton, "playToolStripButton");
            this.playToolStripButton.Name = "playToolStripButton";
            this.playToolStripButton.Click += new EventHandler(this.playToolStripButton_Click);
            this.playToolStripButton.MouseEnter += new EventHandler(this.ToolStripItem_MouseEnter);
            this.playToolStripButton.MouseLeave += new EventHandler(this.ToolStripItem_MouseLeave);
            // 
            // seekForwardToolStripSplitButton
            // 
            this.seekForwardToolStripSplitButton.DisplayStyle = ToolStripItemDisplayStyle.Image;
            this.seekForwardToolStripSplitButton.DropDownItems.AddRange(new ToolStripItem[] {
            this.seekForwardsToolStripTextBox});
            this.seekForwardToolStripSplitButton.Image = Images.media_seek_forward;
            resources.ApplyResources(this.seekForwardToolStripSplitButton, "seekForwardToolStripSplitButton");
            this.seekForwardToolStripSplitButton.Name = "seekForwardToolStripSplitButton";
            this.seekForwardToolStripSplitButton.Tag = "1";
            this.seekForwardToolStripSplitButton.MouseEnter += new EventHandler(this.ToolStripItem_MouseEnter);
            this.seekForwardToolStripSplitButton.MouseLeave += new EventHandler(this.ToolStripItem_MouseLeave);
            // 
            // seekForwardsToolStripTextBox
            // 
            this.seekForwardsToolStripTextBox.Name = "seekForwardsToolStripTextBox";
            resources.ApplyResources(this.seekForwardsToolStripTextBox, "seekForwardsToolStripTextBox");
            // 
            // skipForwardToolStripSplitButton
            // 
            this.skipForwardToolStripSplitButton.DisplayStyle = ToolStripItemDisplayStyle.Image;
            this.skipForwardToolStripSplitButton.DropDownItems.AddRange(new ToolStripItem[] {
            this.skipForwardsToolStripTextBox});
            this.skipForwardToolStripSplitButton.Image = Images.media_skip_forward;
            resources.ApplyResources(this.skipForwardToolStripSplitButton, "skipForwardToolStripSplitButton");
            this.skipForwardToolStripSplitButton.Name = "skipForwardToolStripSplitButton";
            this.skipForwardToolStripSplitButton.Tag = "1";
            this.skipForwardToolStripSplitButton.ButtonClick += new EventHandler(this.skipForwardToolStripSplitButton_ButtonClick);
            this.skipForwardToolStripSplitButton.MouseEnter += new EventHandler(this.ToolStripItem_MouseEnter);
            this.skipForwardToolStripSplitButton.MouseLeave += new EventHandler(this.ToolStripItem_MouseLeave);
            // 
            // skipForwardsToolStripTextBox
            // 
            this.skipForwardsToolStripTextBox.Name = "skipForwardsToolStripTextBox";
            resources.ApplyResources(this.skipForwardsToolStripTextBox, "skipForwardsToolStripTextBox");
            // 
            // settingsToolStrip
            // 
            resources.ApplyResources(this.settingsToolStrip, "settingsToolStrip");
            this.settingsToolStrip.Items.AddRange(new ToolStripItem[] {
            this.selectChannelsToolStripButton,
            this.optionsToolStripButton,
            this.crosshairsToolStripButton,
            this.printToolStripButton,
            this.dumpToolStripButton});
            this.settingsToolStrip.Name = "settingsToolStrip";
            this.settingsToolStrip.ShowItemToolTips = false;
            // 
            // selectChannelsToolStripButton
            // 
            this.selectChannelsToolStripButton.DisplayStyle = ToolStripItemDisplayStyle.Image;
            this.selectChannelsToolStripButton.Image = Images.table_row_insert;
            resources.ApplyResources(this.selectChannelsToolStripButton, "selectChannelsToolStripButton");
            this.selectChannelsToolStripButton.Name = "selectChannelsToolStripButton";
            this.selectChannelsToolStripButton.Click += new EventHandler(this.selectChannelsToolStripMenuItem_Click);
            this.selectChannelsToolStripButton.MouseEnter += new EventHandler(this.ToolStripItem_MouseEnter);
            this.selectChannelsToolStripButton.MouseLeave += new EventHandler(this.ToolStripItem_MouseLeave);
            // 
            // optionsToolStripButton
            // 
            this.optionsToolStripButton.DisplayStyle = ToolStripItemDisplayStyle.Image;
            this.optionsToolStripButton.Image = Images.preferences_system;
            resources.ApplyResources(this.optionsToolStripButton, "optionsToolStripButton");
            this.optionsToolStripButton.Name = "optionsToolStripButton";
            this.optionsToolStripButton.Click += new EventHandler(this.optionsToolStripMenuItem_Click);
            this.optionsToolStripButton.MouseEnter += new EventHandler(this.ToolStripItem_MouseEnter);
            this.optionsToolStripButton.MouseLeave += new EventHandler(this.ToolStripItem_MouseLeave);
            // 
            // crosshairsToolStripButton
            // 
            this.crosshairsToolStripButton.CheckOnClick = true;
            this.crosshairsToolStripButton.DisplayStyle = ToolStripItemDisplayStyle.Image;
            this.crosshairsToolStripButton.Image = Images.ruler;
            resources.ApplyResources(this.crosshairsToolStripButton, "crosshairsToolStripButton");
            this.crosshairsToolStripButton.Name = "crosshairsToolStripButton";
            this.crosshairsToolStripButton.Click += new EventHandler(this.crosshairsToolStripButton_Click);
            this.crosshairsToolStripButton.MouseEnter += new EventHandler(this.ToolStripItem_MouseEnter);
            this.crosshairsToolStripButton.MouseLeave += new EventHandler(this.ToolStripItem_MouseLeave);
            // 
            // printToolStripButton
            // 
            this.printToolStripButton.DisplayStyle = ToolStripItemDisplayStyle.Image;
            this.printToolStripButton.Image = Images.printer;
            resources.ApplyResources(this.printToolStripButton, "printToolStripButton");
            this.printToolStripButton.Name = "printToolStripButton";
            this.printToolStripButton.Click += new EventHandler(this.printToolStripButton_Click);
            this.printToolStripButton.MouseEnter += new EventHandler(this.ToolStripItem_MouseEnter);
            this.printToolStripButton.MouseLeave += new EventHandler(this.ToolStripItem_MouseLeave);
            // 
            // dumpToolStripButton
            // 
            this.dumpToolStripButton.DisplayStyle = ToolStripItemDisplayStyle.Text;
            resources.ApplyResources(this.dumpToolStripButton, "dumpToolStripButton");
            this.dumpToolStripButton.Name = "dumpToolStripButton";
            this.dumpToolStripButton.Click += new EventHandler(this.dumpToolStripButton_Click);
            this.dumpToolStripButton.MouseEnter += new EventHandler(this.ToolStripItem_MouseEnter);
            this.dumpToolStripButton.MouseLeave += new EventHandler(this.ToolStripItem_MouseLeave);
            // 
            // menuPictureBox
            // 
            resources.ApplyResources(this.menuPictureBox, "menuPictureBox");
            this.menuPictureBox.BackColor = Color.Transparent;
            this.menuPictureBox.Image = Images.menu;
            this.menuPictureBox.Name = "menuPictureBox";
            this.menuPictureBox.TabStop = false;
            this.menuPictureBox.Click += new EventHandler(this.menuPictureBox_Click);
            // 
            // loadingPictureBox
            // 
            resources.ApplyResources(this.loadingPictureBox, "loadingPictureBox");
            this.loadingPictureBox.BackColor = Color.Transparent;
            this.loadingPictureBox.Image = Images.loading;
            this.loadingPictureBox.Name = "loadingPictureBox";
            this.loadingPictureBox.TabStop = false;
            // 
            // tChart1
            // 
            this.tChart1.Aspect.View3D = false;
            this.tChart1.Aspect.ZOffset = 0D;
            this.tChart1.Axes.Bottom.Automatic = false;
            this.tChart1.Axes.Bottom.AutomaticMaximum = false;
            this.tChart1.Axes.Bottom.AutomaticMinimum = false;
            this.tChart1.Axes.Bottom.Maximum = 24D;
            this.tChart1.Axes.Bottom.Minimum = 0D;
            this.tChart1.Axes.Bottom.Ticks.Visible = false;
            this.tChart1.Axes.Bottom.Title.Transparent = true;
            this.tChart1.Axes.Depth.Title.Transparent = true;
            this.tChart1.Axes.DepthTop.Title.Transparent = true;
            this.tChart1.Axes.Left.Automatic = false;
            this.tChart1.Axes.Left.AutomaticMaximum = false;
            this.tChart1.Axes.Left.AutomaticMinimum = false;
            this.tChart1.Axes.Left.Maximum = 35000D;
            this.tChart1.Axes.Left.Minimum = -35000D;
            this.tChart1.Axes.Left.Title.Transparent = true;
            this.tChart1.Axes.Right.Title.Transparent = true;
            this.tChart1.Axes.Top.Title.Transparent = true;
            resources.ApplyResources(this.tChart1, "tChart1");
            this.tChart1.Legend.AutoSize = false;
            this.tChart1.Legend.CheckBoxes = true;
            this.tChart1.Legend.CurrentPage = false;
            this.tChart1.Legend.FontSeriesColor = true;
            this.tChart1.Legend.LegendStyle = LegendStyles.Series;
            this.tChart1.Legend.Symbol.WidthUnits = LegendSymbolSize.Pixels;
            this.tChart1.Name = "tChart1";
            this.tChart1.Panel.Bevel.ColorOne = Color.Blue;
            this.tChart1.Panel.Bevel.ColorTwo = Color.Blue;
            this.tChart1.Panel.Bevel.Width = 0;
            this.tChart1.Panel.MarginBottom = 17D;
            this.tChart1.Panel.MarginLeft = 21D;
            this.tChart1.Panel.MarginRight = 21D;
            this.tChart1.Panel.MarginTop = 17D;
            this.tChart1.Panel.MarginUnits = PanelMarginUnits.Pixels;
            this.tChart1.Layout += new LayoutEventHandler(this.tChart1_Layout);
            // 
            // ChartControl
            // 
            this.AllowDrop = true;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = AutoScaleMode.Font;
            this.Controls.Add(this.toolStripContainer1);
            this.DoubleBuffered = true;
            this.Name = "ChartControl";
            this.Load += new EventHandler(this.ChartControl_Load);
            this.toolStripContainer1.BottomToolStripPanel.ResumeLayout(false);
            this.toolStripContainer1.BottomToolStripPanel.PerformLayout();
            this.toolStripContainer1.ContentPanel.ResumeLayout(false);
            this.toolStripContainer1.ResumeLayout(false);
            this.toolStripContainer1.PerformLayout();
            this.contextMenuStrip.ResumeLayout(false);
            this.zoomToolStrip.ResumeLayout(false);
            this.zoomToolStrip.PerformLayout();
            this.timeSpanToolStrip.ResumeLayout(false);
            this.timeSpanToolStrip.PerformLayout();
            this.navigateToolStrip.ResumeLayout(false);
            this.navigateToolStrip.PerformLayout();
            this.settingsToolStrip.ResumeLayout(false);
            this.settingsToolStrip.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.menuPictureBox)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.loadingPictureBox)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion
    }
}
