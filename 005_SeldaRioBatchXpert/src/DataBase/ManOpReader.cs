/*
 * Reads manual-operation records from BDE_MANUAL_OP for a date window and returns them as
 * ManOpEvent wrappers, one per row. ManOpFilterOption carries the window and the optional batch,
 * object-code, PRID and single-column filters. GetManOpEvents turns these into a parameterised
 * query with a chosen sort order, fills a typed table under a lock on the shared connection, and
 * keeps that table and the wrapper list until the next query. When a PRID filter is active, the
 * results come from the batch report instead of this query. ManOpEvent reads its values straight
 * from its row, picks localized text by the BDE language, and resolves event names from embedded
 * resources.
 */
using System;
using System.Linq;
using System.Text;
using SeldaRio.BatchXpert.DataBase.ManualOperations;
using SeldaRio.Localization;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Data;
using System.Data.SqlClient;
using System.ComponentModel;
using System.Diagnostics;

namespace SeldaRio.BatchXpert.DataBase
{
    /// <summary>
    /// Provides Methods to access the Data in the table BDE_MANUAL_OP 
    /// </summary>
    [System.Runtime.InteropServices.ComVisible(true)]
    public class ManOpReader : System.ComponentModel.Component
    {
        /// <summary>
        /// Each value selects one ORDER BY clause through GetOrderBy.
        /// </summary>
        public enum EnumManOpGroupBy { byTime, byObject, byEventID, byObjectAndEvent }

        private BDE _BDE;
        /// <summary>
        /// This holds the table from the last SQL query and is replaced by every SQL query. It
        /// stays null until the first SQL query runs.
        /// </summary>
        private DsManuOP.BDE_MANUAL_OPDataTable _DataTable;
        /// <summary>
        /// This holds the wrappers for the rows of _DataTable. ManOpEvents uses a null value here
        /// to decide whether to run the first query.
        /// </summary>
        private List<ManOpEvent> _ManOps;

        /// <summary>
        /// BETWEEN includes both ends, so rows stamped exactly at fromDate or toDate are returned.
        /// </summary>
        private const string _QueryGetManOps = "SELECT * FROM BDE_MANUAL_OP Where TIME_ID Between @fromDate and @toDate";
        private const string _QueryOrderByObject = "ORDER BY OBJ_NO, OBJ_CODE, TIME_ID DESC";
        private const string _QueryOrderByEventID = "ORDER BY EVENT_ID, TIME_ID DESC";
        /// <summary>
        /// ASC applies only to OBJ_NO. EVENT_ID and OBJ_CODE use the default ascending order.
        /// </summary>
        private const string _QueryOrderByObjectAndEvent = "ORDER BY EVENT_ID, OBJ_CODE, OBJ_NO ASC, TIME_ID DESC";
        private const string _QueryOrderByTime = "ORDER BY TIME_ID DESC";


        /// <summary>
        /// Each condition is turned off when its bit parameter is 0, so one fixed text serves every
        /// combination of filters. Every query that appends this text must bind all six of its
        /// parameters.
        /// </summary>
        private const string _QueryFilterCriteria = @"and (@ChargeFiltered = 0 or CHARGE like @Charge) 
			                                    and (@ObjCodeFiltered = 0 or OBJ_CODE like @ObjCode)
			                                    and (@PridFiltered = 0 or PRID like @Prid )";

        public BDE BDE
        {
            get { return _BDE; }
            set { _BDE = value; }
        }
        /// <summary>
        /// This returns the table from the most recent SQL query, or null if no SQL query has run
        /// yet.
        /// </summary>
        public System.Data.DataTable DataTable
        {
            get { return _DataTable; }
        }
        public ReadOnlyCollection<ManOpEvent> ManOpEvents
        {
            // On first access this runs a default query ordered by time, covering 90 days back to
            // 2 hours ahead. Later reads wrap the cached list again without querying.
            get { if (_ManOps == null) return GetManOpEvents(new ManOpFilterOption()); return new ReadOnlyCollection<ManOpEvent>(_ManOps); }
        }

        /// <summary>
        /// The parameterless constructor builds a new BDE for this reader.
        /// </summary>
        public ManOpReader()
		: this(new SeldaRio.BatchXpert.DataBase.BDE()) { }
        public ManOpReader(BDE BDE)
        {
            _BDE = BDE;
        }
        public ReadOnlyCollection<ManOpEvent> GetManOpEvents(ManOpFilterOption Filter)
        {
            return GetManOpEvents(Filter, EnumManOpGroupBy.byTime);
        }
        /// <summary>
        /// Exactly one of three query shapes is built: PRID lookup, advanced column filter, or
        /// basic filters. The rows are then loaded and wrapped.
        /// </summary>
        public ReadOnlyCollection<ManOpEvent> GetManOpEvents(ManOpFilterOption Filter, EnumManOpGroupBy ManOpGroupBy)
        {
            // This path queries nothing itself. It ignores the date and other filters and leaves
            // _DataTable and _ManOps as they were.
            if (Filter.PridActive)
            {
                var Batch = BatchReport.Batch.GetBatch(BDE, Filter.Prid);
                return new ReadOnlyCollection<ManOpEvent>(Batch.GetManualOperations());
            }
            var Command = new SqlCommand();
            Command.Connection = BDE.SQLConnection;

            // The column name goes into the text as a bracketed identifier with any ']' doubled,
            // while the compared value is bound as @AdvancedFilterValue. The shared criteria are
            // appended as well, so their parameters are bound here too.
            if (Filter.AdvancedActive)
            {
                Command.CommandText = string.Format("{0} {1} and [{2}] = @AdvancedFilterValue {4}", _QueryGetManOps, _QueryFilterCriteria, (Filter.AdvancedColoumnName ?? "").Replace("]", "]]"), Filter.AdvancedValue, GetOrderBy(ManOpGroupBy));
                Command.Parameters.Add("@fromDate", System.Data.SqlDbType.DateTime).Value = Filter.fromDate;
                Command.Parameters.Add("@toDate", System.Data.SqlDbType.DateTime).Value = Filter.toDate;
                Command.Parameters.Add("@ChargeFiltered", System.Data.SqlDbType.Bit).Value = Filter.BatchActive;
                Command.Parameters.Add("@Charge", System.Data.SqlDbType.Int).Value = Filter.Batch;
                Command.Parameters.Add("@ObjCodeFiltered", System.Data.SqlDbType.Bit).Value = Filter.ObjectCodeActive;
                Command.Parameters.Add("@ObjCode", System.Data.SqlDbType.NVarChar).Value = Filter.ObjectCode;
                Command.Parameters.Add("@PridFiltered", System.Data.SqlDbType.Bit).Value = Filter.PridActive;
                Command.Parameters.Add("@Prid", System.Data.SqlDbType.Int).Value = Filter.Prid;
                Command.Parameters.Add("@AdvancedFilterValue", System.Data.SqlDbType.NVarChar).Value = Filter.AdvancedValue;
            }
            else
            {
                // PridActive is always false at this point because that case returned earlier, so
                // only the object-code and batch flags decide this branch.
                if (Filter.ObjectCodeActive || Filter.BatchActive || Filter.PridActive)
                {
                    Command.CommandText = string.Format("{0} {1} {2}", _QueryGetManOps, _QueryFilterCriteria, GetOrderBy(ManOpGroupBy));
                    Command.Parameters.Add("@fromDate", System.Data.SqlDbType.DateTime).Value = Filter.fromDate;
                    Command.Parameters.Add("@toDate", System.Data.SqlDbType.DateTime).Value = Filter.toDate;
                    Command.Parameters.Add("@ChargeFiltered", System.Data.SqlDbType.Bit).Value = Filter.BatchActive;
                    Command.Parameters.Add("@Charge", System.Data.SqlDbType.Int).Value = Filter.Batch;
                    Command.Parameters.Add("@ObjCodeFiltered", System.Data.SqlDbType.Bit).Value = Filter.ObjectCodeActive;
                    Command.Parameters.Add("@ObjCode", System.Data.SqlDbType.NVarChar).Value = Filter.ObjectCode;
                    Command.Parameters.Add("@PridFiltered", System.Data.SqlDbType.Bit).Value = Filter.PridActive;
                    Command.Parameters.Add("@Prid", System.Data.SqlDbType.Int).Value = Filter.Prid;
                }
                else
                {
                    // With no filter flag set, only the date window restricts the rows.
                    Command.CommandText = string.Format("{0} {1}", _QueryGetManOps, GetOrderBy(ManOpGroupBy));
                    Command.Parameters.Add("@fromDate", System.Data.SqlDbType.DateTime).Value = Filter.fromDate;
                    Command.Parameters.Add("@toDate", System.Data.SqlDbType.DateTime).Value = Filter.toDate;
                }
            }


            // A fresh table is created for each query, so rows from an earlier query never mix
            // with the new ones.
            _DataTable = new DsManuOP.BDE_MANUAL_OPDataTable();
            var Adapter = new SqlDataAdapter(Command);
            // Only callers that lock this same connection object are kept from filling at the same
            // time. Fill opens a closed connection and closes it again afterwards.
            lock (BDE.SQLConnection)
            {
                Adapter.Fill(_DataTable);
            }
            // Each wrapper keeps a reference to its row together with this reader's BDE.
            _ManOps = new List<ManOpEvent>();
            foreach (DsManuOP.BDE_MANUAL_OPRow i in _DataTable.Rows)
            {
                _ManOps.Add(new ManOpEvent(i, _BDE));
            }
            return new ReadOnlyCollection<ManOpEvent>(_ManOps);
        }

        /// <summary>
        /// Any value outside the four named ones falls back to time order.
        /// </summary>
        private string GetOrderBy(EnumManOpGroupBy order)
        {
            switch (order)
            {
                case EnumManOpGroupBy.byTime:
                    return _QueryOrderByTime;
                case EnumManOpGroupBy.byObject:
                    return _QueryOrderByObject;
                case EnumManOpGroupBy.byEventID:
                    return _QueryOrderByEventID;
                case EnumManOpGroupBy.byObjectAndEvent:
                    return _QueryOrderByObjectAndEvent;
                default:
                    return _QueryOrderByTime;
            }
        }
    }
}

namespace SeldaRio.BatchXpert.DataBase.ManualOperations
{
    /// <summary>
    /// Represents a manual operation event
    /// </summary>
    [System.Runtime.InteropServices.ComVisible(true)]
    [System.ComponentModel.TypeConverter(typeof(System.ComponentModel.ExpandableObjectConverter))]
    public class ManOpEvent
    {
        /// <summary>
        /// Every data property reads through this row on each access. _BDE supplies the language
        /// for the localized texts.
        /// </summary>
        private DsManuOP.BDE_MANUAL_OPRow _Data;
        private BDE _BDE;

        public int TelegramNo { get { return _Data.TELEGR_NO; } }
        public DateTime Time { get { return _Data.TIME_ID; } }
        public int PlcNo { get { return _Data.PLC_NO; } }
        public int ObjectNo { get { return _Data.OBJ_NO; } }
        public string ObjectCode { get { return _Data.OBJ_CODE; } }
        /// <summary>
        /// Lang1 and Lang2 choose the _1 and _2 columns. Any other language uses the _0 column.
        /// </summary>
        public string ObjectDescription
        {
            get
            {
                switch (_BDE.LanguageID)
                {
                    case EnumLanguageID.Lang1: return _Data.OBJ_TEXT_1;
                    case EnumLanguageID.Lang2: return _Data.OBJ_TEXT_2;
                    default: return _Data.OBJ_TEXT_0;
                }
            }
        }
        public string ObjectTypeString { get { return _Data.OBJ_TYPE; } }
        /// <summary>
        /// OBJ_TYPE is parsed on each read, so "PID" gives Regulator. An unrecognised text, a null,
        /// or any other exception from the converter gives Unknown.
        /// </summary>
        public EnumControlModules ObjectType
        {
            get
            {
                try
                {
                    return ControlModuleNameConverter.GetFromShortModuleName(ObjectTypeString);
                }
                catch (Exception)
                {
                    return EnumControlModules.Unknown;
                }
            }
        }
        public string ObjectTypeName
        {
            get
            {
                return ObjectType.GetDisplayName();
            }
        }

        public int Prid { get { return _Data.PRID; } }
        public int Batch { get { return _Data.CHARGE; } }
        public int StepNo { get { return _Data._STEP; } }
        public int PhaseNo { get { return _Data.PHASE_NO; } }
        public string PhaseName
        {
            get
            {
                switch (_BDE.LanguageID)
                {
                    case EnumLanguageID.Lang1: return _Data.PHASE_TEXT_1;
                    case EnumLanguageID.Lang2: return _Data.PHASE_TEXT_2;
                    default: return _Data.PHASE_TEXT_0;
                }
            }
        }
        public float ValueOld { get { return _Data.VAL_OLD; } }
        public float ValueNew { get { return _Data.VAL_NEW; } }
        public Int16 EventID { get { return _Data.EVENT_ID; } }

        /// <summary>
        /// The Name of the ManOpEvent which will be returned [in the correct Language]
        /// </summary>
        public string EventName
        {
            get
            {
                // The resource lookup runs once per instance, and later reads return the cached
                // text.
                if (_EventName == null) _EventName = Convert.ToString(GetEventInfoFromResource());
                return _EventName;
            }
        }
        public string EventInfo
        {
            get
            {
                switch (_BDE.LanguageID)
                {
                    case EnumLanguageID.Lang1: return _Data.EVENT_INFO_1;
                    case EnumLanguageID.Lang2: return _Data.EVENT_INFO_2;
                    default: return _Data.EVENT_INFO_0;
                }
            }
        }
        /// <summary>
        /// A blank USER_ID gives 0. Non-numeric text makes Convert.ToInt32 throw FormatException.
        /// </summary>
        public int UserID
        {
            get
            {
                if (String.IsNullOrWhiteSpace(_Data.USER_ID)) return 0;
                else return Convert.ToInt32(_Data.USER_ID);
            }
        }
        public string UserName { get { return _Data.USER_NAME; } }
        public int StationID
        {
            get
            {
                if (String.IsNullOrWhiteSpace(_Data.STATION_ID)) return 0;
                else return Convert.ToInt32(_Data.STATION_ID);
            }
        }
        public string StationName
        {
            get
            {
                // A blank name with a positive id is synthesised: STATION_ID "7" gives "BX7". With
                // id 0, the stored value is returned even if it is blank or null.
                if (String.IsNullOrWhiteSpace(_Data.STATION_NAME) && StationID > 0) return "BX" + Convert.ToString(StationID);
                else return _Data.STATION_NAME;
            }
        }



        /// <summary>
        /// One resource manager is shared by all instances and loads the ManOpInfo resources from
        /// this assembly.
        /// </summary>
        private static System.Resources.ResourceManager RM = new System.Resources.ResourceManager("SeldaRio.BatchXpert.ManOpInfo", typeof(ManOpEvent).Assembly);
        private string _EventName;

        /// <summary>
        /// This constructor is internal, so instances come only from ManOpReader queries and
        /// GetManOpEvent.
        /// </summary>
        internal ManOpEvent(DsManuOP.BDE_MANUAL_OPRow Data, BDE BDE)
        {
            _EventName = null;
            _Data = Data;
            _BDE = BDE;
        }

        /// <summary>
        /// The method loads a single event by telegram number and throws KeyNotFoundException when
        /// no row matches. If several rows match, the first one returned is used.
        /// </summary>
        public static ManOpEvent GetManOpEvent(BDE BDE, int TelegramID)
        {
            string SQLString = "Select * from BDE_MANUAL_OP where TELEGR_NO = @TelegramID";
            var Command = new SqlCommand(SQLString, BDE.SQLConnection);
            Command.Parameters.Add("@TelegramID", System.Data.SqlDbType.Int).Value = TelegramID;

            DsManuOP.BDE_MANUAL_OPDataTable Table = new DsManuOP.BDE_MANUAL_OPDataTable();

            var Adapter = new SqlDataAdapter(Command);
            lock (BDE.SQLConnection)
            {
                Adapter.Fill(Table);
            }

            if (Table.Rows.Count == 0)
            {
                throw new KeyNotFoundException(string.Format("the Manual Operation Event with Telegram Number '{0}' could not be found", TelegramID));
            }

            return new ManOpEvent((DsManuOP.BDE_MANUAL_OPRow)Table.Rows[0], BDE);
        }

        /// <summary>
        /// The method tries a chain of fallbacks. For EventID 12 it first looks up key "ID12". If
        /// that is blank, it uses the "Unknown" text as "&lt;text&gt; (12)". If that is blank too,
        /// it returns "ID12". Any exception during lookup is logged and also gives "ID12", so the
        /// caller always gets text.
        /// </summary>
        private object GetEventInfoFromResource()
        {
            try
            {
                string s = RM.GetString("ID" + this.EventID);
                if (String.IsNullOrWhiteSpace(s))
                {
                    Logging.LogManager.DefLogger.Warning("Resource id not found for ManOp Event Info id {0}", this.EventID);
                    s = RM.GetString("Unknown");

                    if (String.IsNullOrWhiteSpace(s))
                    {
                        Logging.LogManager.DefLogger.Warning("Resource id not found for text 'Unknown'");
                        return "ID" + this.EventID;
                    }
                    else
                    {
                        return s + " (" + this.EventID + ")";
                    }
                }
                else
                {
                    return s;
                }
            }
            catch (Exception ex)
            {
                Logging.LogManager.DefLogger.Error("Resource id not found for ManOp Event Info id {0}. The error was", this.EventID, ex.Message);
                return "ID" + this.EventID;
            }
        }



        /// <summary>
        /// Time, object code, description and event name are joined by spaces. Reading EventName
        /// may trigger the resource lookup.
        /// </summary>
        public override string ToString()
        {
            string s =
            string.Format("{0} {1} {2} {3}",
                this.Time,
                this.ObjectCode,
                this.ObjectDescription,
                this.EventName);

            return s;
        }
    }

    /// <summary>
    /// Provides Filtering possibilities for Manual Operation Events
    /// </summary>
    [System.Runtime.InteropServices.ComVisible(true)]
    public class ManOpFilterOption : INotifyPropertyChanged
    {
        private DateTime _toDate;
        private DateTime _fromDate;
        private bool _BatchActive;
        private int _Batch;
        private bool _ObjectCodeActive;
        private string _ObjectCode;
        private bool _PridActive;
        private int _Prid;
        private bool _AdvancedActive;
        private string _AdvancedColoumnName;
        private string _AdvancedValue;

        /// <summary>
        /// This is the backing delegate for the explicit PropertyChanged accessors. It is hidden
        /// from the debugger view.
        /// </summary>
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private PropertyChangedEventHandler PropertyChangedEvent;

        /// <summary>
        /// The default window runs from 90 days before now to 2 hours after now, in local time,
        /// with every filter off. Strings start empty rather than null, and these assignments
        /// bypass the setter checks and events.
        /// </summary>
        public ManOpFilterOption()
        {
            _toDate = DateTime.Now.Add(new TimeSpan(2, 0, 0));
            _fromDate = DateTime.Now.Subtract(new TimeSpan(90, 0, 0, 0));

            _BatchActive = false;
            _Batch = 0;
            _ObjectCodeActive = false;
            _ObjectCode = "";
            _PridActive = false;
            _Prid = 0;

            _AdvancedActive = false;
            _AdvancedColoumnName = "";
            _AdvancedValue = "";

        }

        /// <summary>
        /// The explicit accessors combine and remove handlers on the private delegate that every
        /// setter invokes.
        /// </summary>
        public event PropertyChangedEventHandler PropertyChanged
        {
            add { PropertyChangedEvent = (PropertyChangedEventHandler)System.Delegate.Combine(PropertyChangedEvent, value); }
            remove { PropertyChangedEvent = (PropertyChangedEventHandler)System.Delegate.Remove(PropertyChangedEvent, value); }
        }

        public DateTime toDate
        {
            get { return _toDate; }
            // Every setter stores the value first and then raises PropertyChanged with the
            // property name, even when the value is unchanged.
            set { _toDate = value; if (PropertyChangedEvent != null) PropertyChangedEvent(this, new PropertyChangedEventArgs("toDate")); }
        }
        public DateTime fromDate
        {
            get { return _fromDate; }
            set { _fromDate = value; if (PropertyChangedEvent != null) PropertyChangedEvent(this, new PropertyChangedEventArgs("fromDate")); }
        }
        public bool BatchActive
        {
            get { return _BatchActive; }
            set { _BatchActive = value; if (PropertyChangedEvent != null) PropertyChangedEvent(this, new PropertyChangedEventArgs("BatchActive")); }
        }
        public int Batch
        {
            get { return _Batch; }
            set { _Batch = value; if (PropertyChangedEvent != null) PropertyChangedEvent(this, new PropertyChangedEventArgs("Batch")); }
        }
        public bool PridActive
        {
            get { return _PridActive; }
            set { _PridActive = value; if (PropertyChangedEvent != null) PropertyChangedEvent(this, new PropertyChangedEventArgs("PridActive")); }
        }
        public int Prid
        {
            get { return _Prid; }
            set { _Prid = value; if (PropertyChangedEvent != null) PropertyChangedEvent(this, new PropertyChangedEventArgs("Prid")); }
        }
        public bool ObjectCodeActive
        {
            get { return _ObjectCodeActive; }
            set { _ObjectCodeActive = value; if (PropertyChangedEvent != null) PropertyChangedEvent(this, new PropertyChangedEventArgs("ObjectCodeActive")); }
        }
        public string ObjectCode
        {
            get { return _ObjectCode; }
            // The value is tested against the pattern before it is stored. On a match,
            // InvalidExpressionException is thrown, so the old value stays and no event is raised.
            // A null value makes Regex.IsMatch throw ArgumentNullException.
            set
            {
                //check for SQL injection
                if (System.Text.RegularExpressions.Regex.IsMatch(value, @"/\w*((\%27)|(\'))((\%6F)|o|(\%4F))((\%72)|r|(\%52))/ix"))
                {
                    throw new System.Data.InvalidExpressionException("SQL Injection Detected");
                }

                _ObjectCode = value;
                if (PropertyChangedEvent != null) PropertyChangedEvent(this, new PropertyChangedEventArgs("ObjectCode"));
            }
        }
        public bool AdvancedActive
        {
            get { return _AdvancedActive; }
            set { _AdvancedActive = value; if (PropertyChangedEvent != null) PropertyChangedEvent(this, new PropertyChangedEventArgs("AdvancedActive")); }
        }
        public string AdvancedValue
        {
            get { return _AdvancedValue; }
            // The same pattern check as ObjectCode runs before storing. A match keeps the old
            // value and raises no event.
            set
            {
                //check for SQL injection 
                if (System.Text.RegularExpressions.Regex.IsMatch(value, @"/\w*((\%27)|(\'))((\%6F)|o|(\%4F))((\%72)|r|(\%52))/ix"))
                {
                    throw new System.Data.InvalidExpressionException("SQL Injection Detected");
                }

                _AdvancedValue = value;
                if (PropertyChangedEvent != null) PropertyChangedEvent(this, new PropertyChangedEventArgs("AdvancedValue"));
            }
        }
        public string AdvancedColoumnName
        {
            get { return _AdvancedColoumnName; }
            // This name is later written into the SQL text as a bracketed column identifier, and
            // the same pattern check runs first.
            set
            {
                //check for SQL injection 
                if (System.Text.RegularExpressions.Regex.IsMatch(value, @"/\w*((\%27)|(\'))((\%6F)|o|(\%4F))((\%72)|r|(\%52))/ix"))
                {
                    throw new System.Data.InvalidExpressionException("SQL Injection Detected");
                }

                _AdvancedColoumnName = value;
                if (PropertyChangedEvent != null) PropertyChangedEvent(this, new PropertyChangedEventArgs("AdvancedColoumnName"));
            }
        }

        /// <summary>
        /// A new typed table is built on each read, and its column names are listed in table order.
        /// These are the columns that the advanced filter's bracketed name can refer to.
        /// </summary>
        public static string[] SearchableAdvancedColumnNames
        {
            get
            {
                SeldaRio.BatchXpert.DataBase.DsManuOP.BDE_MANUAL_OPDataTable t = new DsManuOP.BDE_MANUAL_OPDataTable();

                List<string> Columns = new List<string>();

                foreach (DataColumn c in t.Columns)
                {
                    Columns.Add(c.ColumnName);
                }
                return Columns.ToArray();
            }
        }


        /// <summary>
        /// MemberwiseClone makes a shallow copy that also copies the PropertyChanged delegate, so
        /// the clone notifies the same handlers as the original.
        /// </summary>
        public ManOpFilterOption Clone()
        {
            return (ManOpFilterOption)this.MemberwiseClone();
        }
    }
}
