using System;
using System.Windows.Forms;
using System.Data;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Runtime.InteropServices;

namespace SeldaRio.BatchXpert.DataBase
{
    /// <summary>
    /// this class is used to get data from the BDE
    /// </summary>
    [ComVisible(true)]
    public class BatchRepReader : System.ComponentModel.Component
    {
        private BDE _BDE;

        private List<BatchReport.Batch> _Batches;

        /// <summary>
        /// The sort is by area first, so newest-first holds only within each area. BETWEEN includes
        /// both bounds.
        /// </summary>
        private const string _QueryBatchesByTime =
        @"Select * From BDE_CHARGE Where TIME_ID BETWEEN @fromDate And @toDate 
                                                       ORDER BY AREA_NO, TIME_ID Desc";

        private const string _QueryBatchesByProgram =
        @"Select * From BDE_CHARGE Where TIME_ID BETWEEN @fromDate And @toDate 
                                                          ORDER BY AREA_NO, BATCH_TYPE, PROG_NO, TIME_ID Desc";

        /// <summary>
        /// the databse connection on which data is loaded
        /// </summary>
        public BDE BDE
        {
            set
            {
                _BDE = value;
            }
            get
            {
                return _BDE;
            }
        }

        /// <summary>
        /// All batches from the last 3 months
        /// </summary>
        public System.Collections.ObjectModel.ReadOnlyCollection<BatchReport.Batch> Batches
        {
            get
            {
                // The first read loads the last 90 days and caches them. After that, the cache is
                // returned without reloading until some GetBatches call replaces it.
                if (_Batches == null)
                {
                    return GetBatches(Microsoft.VisualBasic.DateAndTime.Now.Subtract(new TimeSpan(90, 0, 0, 0)));
                }
                else
                {
                    return new System.Collections.ObjectModel.ReadOnlyCollection<SeldaRio.BatchXpert.DataBase.BatchReport.Batch>(_Batches);
                }
            }
        }

        public BatchRepReader()
            : this(new BDE())
        {

        }

        /// <summary>
        /// Initializes this class, _BDE must be a valid connection to a BDE database
        /// </summary>
        /// <param name="BDE"></param>
        /// <remarks></remarks>
        public BatchRepReader(BDE BDE)
        {
            _BDE = BDE;
        }

        /// <summary>
        /// This is used for sorting of the batches by timne or to print them in the right order
        /// </summary>
        /// <remarks></remarks>
        public enum EnumBatchOrder
        {
            /// <summary>
            /// Sorted by time, descending, newest first
            /// </summary>
            ByTime,
            /// <summary>
            /// Sorted by program (to print easily)
            /// </summary>
            ByProgram
        }

        /// <summary>
        /// Reads all single batches and returns them in a list
        /// </summary>
        /// <returns>A list of all Batches that have happend between from and to</returns>
        public System.Collections.ObjectModel.ReadOnlyCollection<BatchReport.Batch> GetBatches(DateTime from, DateTime to, EnumBatchOrder OrderBy)
        {
            // The parameter name "BDE" in the exception refers to the property, not to an argument
            // of this method.
            if (_BDE == null)
            {
                throw new ArgumentNullException("BDE", "The Database connection is not assigned yet, can not load batches from the database");
            }

            SqlCommand SQLCommand;

            switch (OrderBy)
            {
                case EnumBatchOrder.ByProgram:
                    SQLCommand = new SqlCommand(_QueryBatchesByProgram, _BDE.SQLConnection);
                    break;
                default:
                    SQLCommand = new SqlCommand(_QueryBatchesByTime, _BDE.SQLConnection);
                    break;
            }

            // Both bounds are sent as SQL datetime, so a value outside that type's range fails
            // when the query runs.
            SQLCommand.Parameters.Add("@fromDate", SqlDbType.DateTime).Value = from;
            SQLCommand.Parameters.Add("@toDate", SqlDbType.DateTime).Value = to;

            var BDE_Charge = new DsBDE.BDE_CHARGEDataTable();

            SqlDataAdapter SQLDA = new SqlDataAdapter(SQLCommand);
            // The lock is on the shared connection, so this read and BatchRepWriter calls on the
            // same BDE run one at a time. Fill opens a closed connection itself and closes it
            // again afterwards.
            lock (_BDE.SQLConnection)
            {
                SQLDA.Fill(BDE_Charge);

                // The cached list is replaced on every call, whatever the range or order, and
                // Batches and PrefetchAllData then use it.
                _Batches = new List<BatchReport.Batch>();

                foreach (var Row in BDE_Charge.Rows)
                {
                    _Batches.Add(new BatchReport.Batch((DsBDE.BDE_CHARGERow)Row, _BDE, this));
                }
            }

            return new System.Collections.ObjectModel.ReadOnlyCollection<BatchReport.Batch>(_Batches);
        }
        
        /// <summary>
        /// Reads all single batches and returns them in a list
        /// </summary>
        /// <returns>A list of all Batches that have happend between from and to 
        /// the list it dafaulted sorted by the time that they have happened (and not any other easy 
        /// sort algoithm)</returns>
        public System.Collections.ObjectModel.ReadOnlyCollection<BatchReport.Batch> GetBatches(DateTime from, DateTime to)
        {
            return GetBatches(from, to, EnumBatchOrder.ByTime);
        }

        /// <summary>
        /// Reads all batches that have been started after this date
        /// </summary>
        /// <param name="from">from when runned batches shoul be read from</param>
        /// <returns></returns>
        public System.Collections.ObjectModel.ReadOnlyCollection<BatchReport.Batch> GetBatches(DateTime from, EnumBatchOrder OrderBy)
        {
            return GetBatches(from, Microsoft.VisualBasic.DateAndTime.Now, OrderBy);
        }

        /// <summary>
        /// Reads all batches that have been started after this date
        /// </summary>
        /// <param name="from">from when runned batches shoul be read from
        /// the list it dafaulted sorted by the time that they have happened (and not any other easy 
        /// sort algoithm)</param>
        /// <returns></returns>
        public System.Collections.ObjectModel.ReadOnlyCollection<BatchReport.Batch> GetBatches(DateTime from)
        {
            return GetBatches(from, Microsoft.VisualBasic.DateAndTime.Now, EnumBatchOrder.ByTime);
        }
        
        /// <summary>
        /// Loads all events, parameters into memory
        /// </summary>
        public void PrefetchAllData()
        {
            // GetBatches or Batches must have run first; while _Batches is null this loop throws
            // NullReferenceException.
            foreach (var Bat in _Batches)
            {
                foreach (var Unit in Bat.Units)
                {
                    foreach (var e in Unit.Events)
                    {
                        e.GetParameters();
                    }
                }
            }
        }
    }

    [ComVisible(true)]
    public class BatchRepWriter : System.ComponentModel.Component
    {
        private BDE _BDE;

        /// <summary>
        /// The database name is part of the text, so the procedure in [BDE] is called whatever the
        /// connection's catalog is. Arguments are positional, so this order must match the
        /// procedure's parameter list.
        /// </summary>
        private const string _SQLQuery = "EXECUTE [BDE].[dbo].[BDE_RecordBatchEvent]  @PLCNo,@TelegramNo,@TimeId,@UnitNo,@PrId,@Charge,@ProgNo,@Step,@Phase,@EventID,@Parameters,@LangID";

        private SqlCommand _SQLCommand;

        public BDE BDE
        {
            get
            {
                return _BDE;
            }
            set
            {
                _BDE = value;
            }
        }

        public BatchRepWriter()
            : this(new BDE())
        {

        }

        public BatchRepWriter(BDE BDE)
        {
            _BDE = BDE;

            // The command is built once and reused for every call. A null BDE throws
            // NullReferenceException here.
            _SQLCommand = new SqlCommand(_SQLQuery, _BDE.SQLConnection);

            _SQLCommand.Parameters.Add("@PLCNo", SqlDbType.Int);
            _SQLCommand.Parameters.Add("@TelegramNo", SqlDbType.Int);
            _SQLCommand.Parameters.Add("@TimeId", SqlDbType.DateTime);
            _SQLCommand.Parameters.Add("@UnitNo", SqlDbType.Int);
            _SQLCommand.Parameters.Add("@PrId", SqlDbType.Int);
            _SQLCommand.Parameters.Add("@Charge", SqlDbType.Int);
            _SQLCommand.Parameters.Add("@ProgNo", SqlDbType.Int);
            _SQLCommand.Parameters.Add("@Step", SqlDbType.Int);
            _SQLCommand.Parameters.Add("@Phase", SqlDbType.Int);
            _SQLCommand.Parameters.Add("@EventID", SqlDbType.Int);
            // No size is given, so SqlClient takes the size from each value it sends.
            _SQLCommand.Parameters.Add("@Parameters", SqlDbType.NVarChar);
            _SQLCommand.Parameters.Add("@LangID", SqlDbType.Int);
        }

        /// <summary>
        /// Writes a new bach report to the BDE database
        /// </summary>
        /// <param name="PLCNo"></param>
        /// <param name="TelegramNo"></param>
        /// <param name="TimeID"></param>
        /// <param name="UnitNo"></param>
        /// <param name="Prid"></param>
        /// <param name="Batch"></param>
        /// <param name="ProgNo"></param>
        /// <param name="StepNo"></param>
        /// <param name="PhaseNo"></param>
        /// <param name="EventID"></param>
        /// <param name="Parameters"></param>
        /// <remarks></remarks>
        public void RecordBatchEvent(int PLCNo, int TelegramNo, DateTime TimeID, int UnitNo, int Prid, int Batch, int ProgNo, int StepNo, int PhaseNo, int EventID, string Parameters)
        {
            lock (_SQLCommand) {
            _SQLCommand.Parameters["@PLCNo"].Value = PLCNo;
            _SQLCommand.Parameters["@TelegramNo"].Value = TelegramNo;
            _SQLCommand.Parameters["@TimeId"].Value = TimeID;
            _SQLCommand.Parameters["@UnitNo"].Value = UnitNo;
            _SQLCommand.Parameters["@PrId"].Value = Prid;
            _SQLCommand.Parameters["@Charge"].Value = Batch;
            _SQLCommand.Parameters["@ProgNo"].Value = ProgNo;
            _SQLCommand.Parameters["@Step"].Value = StepNo;
            _SQLCommand.Parameters["@Phase"].Value = PhaseNo;
            _SQLCommand.Parameters["@EventID"].Value = EventID;
            // Every comma becomes a dot, so text built under a comma decimal culture, such as
            // "1,5;2,25", is sent as "1.5;2.25". A null string throws NullReferenceException.
            _SQLCommand.Parameters["@Parameters"].Value = Parameters.Replace(",", ".");
            _SQLCommand.Parameters["@LangID"].Value = _BDE.LanguageID;

            lock (_BDE.SQLConnection)
            {
                // The connection is opened here if needed and left open afterwards.
                if (_BDE.SQLConnection.State != ConnectionState.Open)
                {
                    _BDE.SQLConnection.Open();
                }
                // The connection is reassigned on each call, so a BDE set through the property
                // after construction is used.
                _SQLCommand.Connection = _BDE.SQLConnection;
                _SQLCommand.ExecuteNonQuery();
            }
            }
        }

        /// <summary>
        /// Same as the overload above, except that LangID comes from the caller instead of from
        /// BDE.LanguageID.
        /// </summary>
        public void RecordBatchEvent(int PLCNo, int TelegramNo, DateTime TimeID, int UnitNo, int Prid, int Batch, int ProgNo, int StepNo, int PhaseNo, int EventID, string Parameters, int LangID)
        {
            lock (_SQLCommand) {
            _SQLCommand.Parameters["@PLCNo"].Value = PLCNo;
            _SQLCommand.Parameters["@TelegramNo"].Value = TelegramNo;
            _SQLCommand.Parameters["@TimeId"].Value = TimeID;
            _SQLCommand.Parameters["@UnitNo"].Value = UnitNo;
            _SQLCommand.Parameters["@PrId"].Value = Prid;
            _SQLCommand.Parameters["@Charge"].Value = Batch;
            _SQLCommand.Parameters["@ProgNo"].Value = ProgNo;
            _SQLCommand.Parameters["@Step"].Value = StepNo;
            _SQLCommand.Parameters["@Phase"].Value = PhaseNo;
            _SQLCommand.Parameters["@EventID"].Value = EventID;
            _SQLCommand.Parameters["@Parameters"].Value = Parameters.Replace(",", ".");
            _SQLCommand.Parameters["@LangID"].Value = LangID;

            lock (_BDE.SQLConnection)
            {
                if (_BDE.SQLConnection.State != ConnectionState.Open)
                {
                    _BDE.SQLConnection.Open();
                }
                _SQLCommand.Connection = _BDE.SQLConnection;
                _SQLCommand.ExecuteNonQuery();
            }
            }
        }

        /// <summary>
        /// Values are interleaved as setpoint;value pairs. Setpoints {1.5, 2} and values {1.4, 2.1}
        /// give "1.5;1.4;2;2.1" with a dot culture. Floats are written with the current culture, so
        /// a comma culture gives "1,5;1,4;2;2,1", which RecordBatchEvent converts to dots.
        /// </summary>
        public static string BuildParameterString(float[] setpoints, float[] values)
        {
            if (setpoints.Length != values.Length)
            {
                throw (new ArgumentException("The amount of set-points and values must be equal"));
            }

            System.Text.StringBuilder sb = new System.Text.StringBuilder();
            for (int i = 0; i <= setpoints.Length - 1; i++)
            {
                sb.Append(setpoints[i]);
                sb.Append(";");
                sb.Append(values[i]);
                sb.Append(";");
            }

            // The length check covers empty arrays, which give "". The trailing separator left by
            // the loop is removed.
            if (sb.Length > 0 && (sb[sb.Length - 1].ToString() == ";"))
            {
                sb.Remove(sb.Length - 1, 1);
            }

            return sb.ToString();
        }
    }
}
