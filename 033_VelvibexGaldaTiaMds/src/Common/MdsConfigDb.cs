/*
 * Typed DataSets for two MeasurementView files: the window layout and the values of the settings
 * dialog. Each table derives from TypedTable with its name followed by column name and type pairs,
 * and each row class reads and writes its columns by name through Get and Set, storing enums as
 * int and points through GetPoint and SetPoint in text columns. The Mds, split container, chart
 * and gauge tables are keyed by Guid; tool strips, series and extra archives have no key and point
 * to their chart only by the ChartControlGuid value, with no DataRelation between tables.
 */
using System;
using System.Data;
using System.Drawing;
using Velvibex.GaldaTia.Ms.Common;

namespace Velvibex.GaldaTia.Mds.Common
{
    /// <summary>
    /// A MeasurementView layout (layoutNNN.xml): the window (Mds), its split panes, charts with their tool strips,
    /// series, extra archives and the custom time spans, and the gauges.
    /// </summary>
    public class MdsConfigDb : DataSet
    {
        /// <summary>
        /// Each table is created once in the constructor; the private setters keep these properties
        /// pointing at the tables held in Tables.
        /// </summary>
        public MdsDataTable Mds { get; private set; }
        public SplitContainerDataTable SplitContainer { get; private set; }
        public ChartControlDataTable ChartControl { get; private set; }
        public ToolStripDataTable ToolStrip { get; private set; }
        public SeriesDataTable Series { get; private set; }
        public AdditionalArchiveDataTable AdditionalArchive { get; private set; }
        public CustomTimeSpanDataTable CustomTimeSpan { get; private set; }
        public GaugeControlDataTable GaugeControl { get; private set; }

        public MdsConfigDb()
        {
            // The DataSet name becomes the root element and each table's name the element of its
            // rows when the set is written as XML.
            DataSetName = "MdsConfigDb";
            // The assignment inside the call both stores the table in its property and adds it to
            // the set.
            Tables.Add(Mds = new MdsDataTable());
            Tables.Add(SplitContainer = new SplitContainerDataTable());
            Tables.Add(ChartControl = new ChartControlDataTable());
            Tables.Add(ToolStrip = new ToolStripDataTable());
            Tables.Add(Series = new SeriesDataTable());
            Tables.Add(AdditionalArchive = new AdditionalArchiveDataTable());
            Tables.Add(CustomTimeSpan = new CustomTimeSpanDataTable());
            Tables.Add(GaugeControl = new GaugeControlDataTable());
        }

        public class MdsDataTable : TypedTable<MdsRow>
        {
            /// <summary>
            /// Guid is the primary key, so adding a second row with the same Guid throws a
            /// ConstraintException.
            /// </summary>
            public MdsDataTable() : base("Mds", "Guid", typeof(Guid), "Height", typeof(int), "Width", typeof(int), "Location", typeof(string), "ConfigVersion", typeof(int), "FirstControlGuid", typeof(Guid)) { PrimaryKey = new[] { Columns["Guid"] }; }
            public MdsRow NewMdsRow() { return NewTypedRow(); }
            /// <summary>
            /// Takes a row made by NewMdsRow; DataRowCollection rejects a row that belongs to
            /// another table.
            /// </summary>
            public void AddMdsRow(MdsRow row) { Rows.Add(row); }
            /// <summary>
            /// Looks the row up by the Guid key set in the constructor; without that key the lookup
            /// could not work.
            /// </summary>
            public MdsRow FindByGuid(Guid guid) { return FindByKey(guid); }
        }

        public class MdsRow : TypedRow
        {
            internal MdsRow(DataRowBuilder b) : base(b) { }
            public Guid Guid { get { return Get<Guid>("Guid"); } set { Set("Guid", value); } }
            public int Height { get { return Get<int>("Height"); } set { Set("Height", value); } }
            public int Width { get { return Get<int>("Width"); } set { Set("Width", value); } }
            /// <summary>
            /// The point is kept in a text column; GetPoint and SetPoint convert between the two.
            /// </summary>
            public Point Location { get { return GetPoint("Location"); } set { SetPoint("Location", value); } }
            public int ConfigVersion { get { return Get<int>("ConfigVersion"); } set { Set("ConfigVersion", value); } }
            public Guid FirstControlGuid { get { return Get<Guid>("FirstControlGuid"); } set { Set("FirstControlGuid", value); } }
            /// <summary>
            /// Lets a reader check whether a layout stored a version before reading ConfigVersion.
            /// </summary>
            public bool IsConfigVersionNull() { return IsNull("ConfigVersion"); }
        }

        public class SplitContainerDataTable : TypedTable<SplitContainerRow>
        {
            /// <summary>
            /// The two content Guids are plain values; nothing in the data set checks that a row
            /// with such a Guid exists.
            /// </summary>
            public SplitContainerDataTable() : base("SplitContainer", "Guid", typeof(Guid), "ContentContainer1Guid", typeof(Guid), "ContentContainer2Guid", typeof(Guid), "SplitVertical", typeof(bool), "SplitterPosition", typeof(int)) { PrimaryKey = new[] { Columns["Guid"] }; }
            public SplitContainerRow NewSplitContainerRow() { return NewTypedRow(); }
            public void AddSplitContainerRow(SplitContainerRow row) { Rows.Add(row); }
            public SplitContainerRow FindByGuid(Guid guid) { return FindByKey(guid); }
        }

        public class SplitContainerRow : TypedRow
        {
            internal SplitContainerRow(DataRowBuilder b) : base(b) { }
            public Guid Guid { get { return Get<Guid>("Guid"); } set { Set("Guid", value); } }
            public Guid ContentContainer1Guid { get { return Get<Guid>("ContentContainer1Guid"); } set { Set("ContentContainer1Guid", value); } }
            public Guid ContentContainer2Guid { get { return Get<Guid>("ContentContainer2Guid"); } set { Set("ContentContainer2Guid", value); } }
            public bool SplitVertical { get { return Get<bool>("SplitVertical"); } set { Set("SplitVertical", value); } }
            public int SplitterPosition { get { return Get<int>("SplitterPosition"); } set { Set("SplitterPosition", value); } }
        }

        public class ChartControlDataTable : TypedTable<ChartControlRow>
        {
            /// <summary>
            /// The column order here is the argument order that AddChartControlRow must pass to
            /// Rows.Add.
            /// </summary>
            public ChartControlDataTable() : base("ChartControl", "Guid", typeof(Guid), "Title", typeof(string), "RefreshInterval", typeof(double), "IsPaused", typeof(bool),
                "MinTimeAxis", typeof(DateTime), "MaxTimeAxis", typeof(DateTime), "DrawPointsImmediatly", typeof(bool), "LegendWidth", typeof(int),
                "HasLegendCheckBoxes", typeof(bool), "HasAnnotation", typeof(bool), "DefaultAxesPosition", typeof(int), "DefaultAxesGrid", typeof(bool)) { PrimaryKey = new[] { Columns["Guid"] }; }
            public ChartControlRow FindByGuid(Guid guid) { return FindByKey(guid); }
            public ChartControlRow AddChartControlRow(Guid guid, string title, double refreshInterval, bool isPaused, DateTime minTimeAxis, DateTime maxTimeAxis,
                bool drawPointsImmediatly, int legendWidth, bool hasLegendCheckBoxes, bool hasAnnotation, AxesPosition defaultAxesPosition, bool defaultAxesGrid)
            {
                // Rows.Add takes the values in column order and returns the new row. The cast
                // needs the table to build ChartControlRow objects. The enum is stored as int, so
                // AxesPosition.Right becomes 1.
                return (ChartControlRow)Rows.Add(guid, title, refreshInterval, isPaused, minTimeAxis, maxTimeAxis, drawPointsImmediatly, legendWidth, hasLegendCheckBoxes, hasAnnotation, (int)defaultAxesPosition, defaultAxesGrid);
            }
        }

        public class ChartControlRow : TypedRow
        {
            internal ChartControlRow(DataRowBuilder b) : base(b) { }
            public Guid Guid { get { return Get<Guid>("Guid"); } set { Set("Guid", value); } }
            public string Title { get { return Get<string>("Title"); } set { Set("Title", value); } }
            public double RefreshInterval { get { return Get<double>("RefreshInterval"); } set { Set("RefreshInterval", value); } }
            public bool IsPaused { get { return Get<bool>("IsPaused"); } set { Set("IsPaused", value); } }
            public DateTime MinTimeAxis { get { return Get<DateTime>("MinTimeAxis"); } set { Set("MinTimeAxis", value); } }
            public DateTime MaxTimeAxis { get { return Get<DateTime>("MaxTimeAxis"); } set { Set("MaxTimeAxis", value); } }
            public bool DrawPointsImmediatly { get { return Get<bool>("DrawPointsImmediatly"); } set { Set("DrawPointsImmediatly", value); } }
            public int LegendWidth { get { return Get<int>("LegendWidth"); } set { Set("LegendWidth", value); } }
            public bool HasLegendCheckBoxes { get { return Get<bool>("HasLegendCheckBoxes"); } set { Set("HasLegendCheckBoxes", value); } }
            public bool HasAnnotation { get { return Get<bool>("HasAnnotation"); } set { Set("HasAnnotation", value); } }
            /// <summary>
            /// The stored int is cast back without a check, so a value such as 5 yields an
            /// AxesPosition with no name.
            /// </summary>
            public AxesPosition DefaultAxesPosition { get { return (AxesPosition)Get<int>("DefaultAxesPosition"); } set { Set("DefaultAxesPosition", (int)value); } }
            public bool DefaultAxesGrid { get { return Get<bool>("DefaultAxesGrid"); } set { Set("DefaultAxesGrid", value); } }
        }

        public class ToolStripDataTable : TypedTable<ToolStripRow>
        {
            /// <summary>
            /// No key: a chart can have any number of tool strip rows, and duplicates are not
            /// rejected.
            /// </summary>
            public ToolStripDataTable() : base("ToolStrip", "ChartControlGuid", typeof(Guid), "Type", typeof(int), "IsVisible", typeof(bool), "Panel", typeof(int), "Location", typeof(string)) { }
            public ToolStripRow NewToolStripRow() { return NewTypedRow(); }
            public void AddToolStripRow(ToolStripRow row) { Rows.Add(row); }
        }

        public class ToolStripRow : TypedRow
        {
            internal ToolStripRow(DataRowBuilder b) : base(b) { }
            public Guid ChartControlGuid { get { return Get<Guid>("ChartControlGuid"); } set { Set("ChartControlGuid", value); } }
            /// <summary>
            /// Stored as int in enum order, e.g. ToolStripType.Zoom as 3; Panel likewise, e.g. Left
            /// as 2.
            /// </summary>
            public ToolStripType Type { get { return (ToolStripType)Get<int>("Type"); } set { Set("Type", (int)value); } }
            public bool IsVisible { get { return Get<bool>("IsVisible"); } set { Set("IsVisible", value); } }
            public ToolStripPanelType Panel { get { return (ToolStripPanelType)Get<int>("Panel"); } set { Set("Panel", (int)value); } }
            public Point Location { get { return GetPoint("Location"); } set { SetPoint("Location", value); } }
        }

        public class SeriesDataTable : TypedTable<SeriesRow>
        {
            /// <summary>
            /// No key: a chart can have several series, each naming its variable by Guid; the
            /// series ID column may be null.
            /// </summary>
            public SeriesDataTable() : base("Series", "ChartControlGuid", typeof(Guid), "VarGuid", typeof(Guid), "TChartSeriesID", typeof(int)) { }
            /// <summary>
            /// Only the parent's Guid is copied, so changing the chart's Guid later leaves its
            /// series pointing at the old value.
            /// </summary>
            public SeriesRow AddSeriesRow(ChartControlRow parent, Guid varGuid, int tChartSeriesId) { return (SeriesRow)Rows.Add(parent.Guid, varGuid, tChartSeriesId); }
        }

        public class SeriesRow : TypedRow
        {
            internal SeriesRow(DataRowBuilder b) : base(b) { }
            public Guid ChartControlGuid { get { return Get<Guid>("ChartControlGuid"); } set { Set("ChartControlGuid", value); } }
            public Guid VarGuid { get { return Get<Guid>("VarGuid"); } set { Set("VarGuid", value); } }
            public int TChartSeriesID { get { return Get<int>("TChartSeriesID"); } set { Set("TChartSeriesID", value); } }
            /// <summary>
            /// Lets a reader check for a series stored without an ID before reading TChartSeriesID.
            /// </summary>
            public bool IsTChartSeriesIDNull() { return IsNull("TChartSeriesID"); }
        }

        public class AdditionalArchiveDataTable : TypedTable<AdditionalArchiveRow>
        {
            public AdditionalArchiveDataTable() : base("AdditionalArchive", "ChartControlGuid", typeof(Guid), "Uri", typeof(string)) { }
            /// <summary>
            /// Like the series rows, an extra archive keeps only its chart's Guid, and several
            /// archives per chart are allowed.
            /// </summary>
            public AdditionalArchiveRow AddAdditionalArchiveRow(ChartControlRow parent, string uri) { return (AdditionalArchiveRow)Rows.Add(parent.Guid, uri); }
        }

        public class AdditionalArchiveRow : TypedRow
        {
            internal AdditionalArchiveRow(DataRowBuilder b) : base(b) { }
            public Guid ChartControlGuid { get { return Get<Guid>("ChartControlGuid"); } set { Set("ChartControlGuid", value); } }
            public string Uri { get { return Get<string>("Uri"); } set { Set("Uri", value); } }
        }

        public class CustomTimeSpanDataTable : TypedTable<CustomTimeSpanRow>
        {
            /// <summary>
            /// Keyed by Name across the whole layout, not per chart. Tables compare text
            /// case-insensitively by default, so "1h" and "1H" collide and the second add throws a
            /// ConstraintException.
            /// </summary>
            public CustomTimeSpanDataTable() : base("CustomTimeSpan", "Name", typeof(string), "TimeSpan", typeof(TimeSpan)) { PrimaryKey = new[] { Columns["Name"] }; }
            public CustomTimeSpanRow AddCustomTimeSpanRow(string name, TimeSpan timeSpan) { return (CustomTimeSpanRow)Rows.Add(name, timeSpan); }
        }

        public class CustomTimeSpanRow : TypedRow
        {
            internal CustomTimeSpanRow(DataRowBuilder b) : base(b) { }
            public string Name { get { return Get<string>("Name"); } set { Set("Name", value); } }
            /// <summary>
            /// The column type is TimeSpan itself, so no conversion happens between the row and the
            /// property.
            /// </summary>
            public TimeSpan TimeSpan { get { return Get<TimeSpan>("TimeSpan"); } set { Set("TimeSpan", value); } }
        }

        public class GaugeControlDataTable : TypedTable<GaugeControlRow>
        {
            /// <summary>
            /// Keyed by Guid like the charts; nothing here keeps Minimum below Maximum.
            /// </summary>
            public GaugeControlDataTable() : base("GaugeControl", "Guid", typeof(Guid), "VarName", typeof(string), "Title", typeof(string), "Minimum", typeof(double), "Maximum", typeof(double)) { PrimaryKey = new[] { Columns["Guid"] }; }
            public GaugeControlRow FindByGuid(Guid guid) { return FindByKey(guid); }
            /// <summary>
            /// Values go to Rows.Add in column order: Guid, VarName, Title, Minimum, Maximum.
            /// </summary>
            public GaugeControlRow AddGaugeControlRow(Guid guid, string varName, string title, double minimum, double maximum) { return (GaugeControlRow)Rows.Add(guid, varName, title, minimum, maximum); }
        }

        public class GaugeControlRow : TypedRow
        {
            internal GaugeControlRow(DataRowBuilder b) : base(b) { }
            public Guid Guid { get { return Get<Guid>("Guid"); } set { Set("Guid", value); } }
            public string VarName { get { return Get<string>("VarName"); } set { Set("VarName", value); } }
            public string Title { get { return Get<string>("Title"); } set { Set("Title", value); } }
            public double Minimum { get { return Get<double>("Minimum"); } set { Set("Minimum", value); } }
            public double Maximum { get { return Get<double>("Maximum"); } set { Set("Maximum", value); } }
        }
    }

    /// <summary>The settings of MeasurementView written by its settings dialog (config.cfg).</summary>
    public class MdsDConfigDb : DataSet
    {
        public MdsDConfigDataTable MdsDConfig { get; private set; }

        public MdsDConfigDb()
        {
            DataSetName = "MdsDConfigDb";
            // The set holds this one table; the dialog's values sit in its rows.
            Tables.Add(MdsDConfig = new MdsDConfigDataTable());
        }

        public class MdsDConfigDataTable : TypedTable<MdsDConfigRow>
        {
            /// <summary>
            /// No key is set, so nothing stops the table from holding more than one settings row.
            /// </summary>
            public MdsDConfigDataTable() : base("MdsDConfig", "Guid", typeof(Guid), "FrameType", typeof(int), "MenuVisible", typeof(bool), "LoadConfigType", typeof(int),
                "LastSavedUri", typeof(string), "LoadConfigUri", typeof(string), "SystemGroup", typeof(string), "ChangeToModule", typeof(string)) { }
            public MdsDConfigRow AddMdsDConfigRow(Guid guid, FrameType frameType, bool menuVisible, LoadConfigType loadConfigType, string lastSavedUri, string loadConfigUri, string systemGroup, string changeToModule)
            {
                // Both enums are stored as int in declaration order, e.g. FrameType.ThinFrame as 2
                // and LoadConfigType.LoadConfigUri as 2.
                return (MdsDConfigRow)Rows.Add(guid, (int)frameType, menuVisible, (int)loadConfigType, lastSavedUri, loadConfigUri, systemGroup, changeToModule);
            }
        }

        public class MdsDConfigRow : TypedRow
        {
            internal MdsDConfigRow(DataRowBuilder b) : base(b) { }
            public Guid Guid { get { return Get<Guid>("Guid"); } set { Set("Guid", value); } }
            /// <summary>
            /// The stored int is cast back without a check, as for the other enum columns.
            /// </summary>
            public FrameType FrameType { get { return (FrameType)Get<int>("FrameType"); } set { Set("FrameType", (int)value); } }
            public bool MenuVisible { get { return Get<bool>("MenuVisible"); } set { Set("MenuVisible", value); } }
            public LoadConfigType LoadConfigType { get { return (LoadConfigType)Get<int>("LoadConfigType"); } set { Set("LoadConfigType", (int)value); } }
            public string LastSavedUri { get { return Get<string>("LastSavedUri"); } set { Set("LastSavedUri", value); } }
            public string LoadConfigUri { get { return Get<string>("LoadConfigUri"); } set { Set("LoadConfigUri", value); } }
            public string SystemGroup { get { return Get<string>("SystemGroup"); } set { Set("SystemGroup", value); } }
            public string ChangeToModule { get { return Get<string>("ChangeToModule"); } set { Set("ChangeToModule", value); } }
        }
    }
}
