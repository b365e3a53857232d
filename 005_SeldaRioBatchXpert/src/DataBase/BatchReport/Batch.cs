/*
 * Wraps one BDE_CHARGE row as a batch. It loads the batch's BDE_UNIT rows as Unit objects on first
 * use, and from those units it derives the end time, the running and aborted states, and the
 * manual operations. The units list and the manual-operation collection are each cached after they
 * are first built. GetUnits always re-queries and replaces the cached units. Display text combines
 * batch name, batch number, time and program. Equality compares Prid only.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Data;
using System.Data.SqlClient;
using System.Collections.ObjectModel;
using System.ComponentModel;
using SeldaRio.BatchXpert.DataBase.ManualOperations;
using System.Runtime.InteropServices;

namespace SeldaRio.BatchXpert.DataBase.BatchReport
{
    [TypeConverter(typeof(ExpandableObjectConverter)), ComVisible(false)]
    public class Batch : NamedBDEObjectBase<BatchRepReader>
    {
        /// <summary>
        /// Selects the unit rows that belong to one batch, matched by its PRID.
        /// </summary>
        private const string _QueryGetSequences = @"SELECT * FROM BDE_UNIT Where BDE_CHARGE_PRID = @PRID";

        /// <summary>
        /// Stays null until GetUnits fills it; Units checks it to decide whether to query.
        /// </summary>
        internal List<Unit> _units;
        /// <summary>
        /// Holds an abort verdict only after one has been computed from at least one unit.
        /// </summary>
        private bool? _wasAborted;
        private ReadOnlyCollection<ManOpEvent> _ManualOperations;
        /// <summary>
        /// Typed view of the row; it is null if the row is not a BDE_CHARGERow, and every typed
        /// property below would then throw.
        /// </summary>
        private DsBDE.BDE_CHARGERow _Data
        {
            get { return Data as DsBDE.BDE_CHARGERow; }
        }

        /// <summary>
        /// Replaces the language-based name with ToString, so Name carries the batch label, time
        /// and program.
        /// </summary>
        public override string Name
        {
            get { return ToString(); }
        }
        [Browsable(false)]
        public ReadOnlyCollection<Unit> Units
        {
            get
            {
                // The first read queries the database. Later reads wrap the cached list in a new
                // read-only collection without querying again.
                if (_units == null)
                    return GetUnits();
                return new ReadOnlyCollection<Unit>(_units);
            }
        }
        public int Prid
        {
            get
            {
                return _Data.PRID;
            }
        }
        public int AreaNo
        {
            get { return _Data.AREA_NO; }
        }
        public string AreaName
        {
            get
            {
                // Lang1 and Lang2 pick their own text column; every other language falls back to
                // AREA_TEXT_0.
                switch (BDE.LanguageID)
                {
                    case EnumLanguageID.Lang1:
                        return _Data.AREA_TEXT_1;
                    case EnumLanguageID.Lang2:
                        return _Data.AREA_TEXT_2;
                    default:
                        return _Data.AREA_TEXT_0;
                }
            }
        }
        public int BatchNo
        {
            get { return _Data.CHARGE; }
        }
        public int ProgNo
        {
            get { return _Data.PROG_NO; }
        }
        public string ProgName
        {
            get
            {
                // Same language fallback as AreaName, read from the PROG_TEXT columns.
                switch (BDE.LanguageID)
                {
                    case EnumLanguageID.Lang1:
                        return _Data.PROG_TEXT_1;
                    case EnumLanguageID.Lang2:
                        return _Data.PROG_TEXT_2;
                    default:
                        return _Data.PROG_TEXT_0;
                }
            }
        }
        public DateTime Time
        {
            get { return _Data.TIME_ID; }
        }
        public DateTime StartTime
        {
            get { return Time; }
        }
        public DateTime EndTime
        {
            get
            {
                // Starts at the start time and keeps the latest end among non-auxiliary units.
                // With a start of 08:00 and units ending 09:10 and 08:45, the result is 09:10.
                // With no such units it stays at the start time.
                DateTime endTime = StartTime;
                foreach (Unit u in Units)
                {
                    if (u.UnitType == EnumUnitType.AuxiliaryUnit)
                        continue;
                    endTime = new DateTime(Math.Max(endTime.Ticks, u.EndTime.Ticks));
                }
                return endTime;
            }
        }
        public TimeSpan TotalTime
        {
            get
            {
                // This is zero when no non-auxiliary unit ends after the start.
                return EndTime.Subtract(StartTime);
            }
        }
        public bool WasAborted()
        {
            // A stored verdict is reused only while no unit is running; a running batch is
            // recounted on every call.
            if(!this.IsRunning && _wasAborted.HasValue)
                return _wasAborted.Value;
            int aboByEnd = 0, aboByAbor = 0;
            foreach (Unit u in Units)
            {
                if (u.WasAborted())
                    aboByAbor++;
                else
                    aboByEnd++;
            }
            // A batch without units counts as not aborted, and no verdict is stored.
            if ((aboByEnd + aboByAbor) == 0)
                return false;
            else
            {
                // Aborted when fewer than half the units ended normally. With one of three ended,
                // 1/3 < 0.5 gives true; with one of two ended, 0.5 gives false, so a tie is not an
                // abort.
                _wasAborted = ((double)aboByEnd / (aboByEnd + aboByAbor)) < .5;
                return _wasAborted.Value;
            }
        }
        public bool IsRunning
        {
            get
            {
                // True as soon as any unit runs; a batch without units is not running.
                foreach (Unit u in Units)
                    if (u.IsRunning)
                        return true;
                return false;
            }
        }
        /// <summary>
        /// data from BDE_CHARGE.BATCH_NAME
        /// </summary>
        public string BatchName
        {
            get
            {
                return _Data.BATCH_NAME;
            }
        }

        public EnumBatchType BatchType
        {
            // The cast has no range check, so a stored number outside the enum still comes back as
            // an EnumBatchType value.
            get { return (EnumBatchType)_Data.BATCH_TYPE; }
        }
        [Browsable(false)]
        public ReadOnlyCollection<ManOpEvent> ManualOperations
        {
            get
            {
                // Built on first read, then the same cached collection is returned.
                if (_ManualOperations == null)
                    return GetManualOperations();
                else
                    return _ManualOperations;
            }
        }

        internal Batch(DsBDE.BDE_CHARGERow Data, BDE BDE, BatchRepReader Parent)
            : base(Data, BDE, Parent)
        {
            _wasAborted = null;
        }
        public ReadOnlyCollection<Unit> GetUnits()
        {
            // Every call queries again and replaces _units with new Unit objects, so calling it
            // directly refreshes the units.
            SqlCommand cmdGetHisVals = new SqlCommand(_QueryGetSequences, this.BDE.SQLConnection);
            cmdGetHisVals.Parameters.Add("@PRID", SqlDbType.Int).Value = _Data.PRID;
            DsBDE.BDE_UNITDataTable dtVal = new DsBDE.BDE_UNITDataTable();
            SqlDataAdapter daVal = new SqlDataAdapter(cmdGetHisVals);
            // SqlDataAdapter.Fill opens a closed connection itself and closes it afterwards; the
            // lock keeps it from interleaving with other users of the connection.
            lock (this.BDE.SQLConnection)
                daVal.Fill(dtVal);
            _units = new List<Unit>();
            foreach (DsBDE.BDE_UNITRow row in dtVal.Rows)
            {
                // Each unit gets this batch as its parent.
                _units.Add(new Unit(row, this.BDE, this));
            }
            return new ReadOnlyCollection<Unit>(_units);
        }
        public ReadOnlyCollection<ManOpEvent> GetManualOperations()
        {
            // Joins the units' operations in unit order, without sorting or removing duplicates.
            List<ManOpEvent> m = new List<ManOpEvent>();
            foreach (Unit u in Units)
            {
                m.AddRange(u.ManualOperations);
            }
            _ManualOperations = new ReadOnlyCollection<ManOpEvent>(m);

            return _ManualOperations;
        }
        /// <summary>
        /// Loads one batch by PRID and throws KeyNotFoundException when no row matches. If several
        /// rows match, the first one is used. The parent is passed as null, so Parent later builds
        /// a new BatchRepReader.
        /// </summary>
        public static Batch GetBatch(BDE BDE, int Prid)
        {
            string SQLQuery = @"SELECT * FROM BDE_CHARGE WHERE PRID =  @Prid";
            SqlCommand cmd = new SqlCommand(SQLQuery, BDE.SQLConnection);
            cmd.Parameters.Add("@Prid", SqlDbType.Int).Value = Prid;
            DsBDE.BDE_CHARGEDataTable baData = new DsBDE.BDE_CHARGEDataTable();
            SqlDataAdapter daData = new SqlDataAdapter(cmd);
            lock (BDE.SQLConnection)
                daData.Fill(baData);
            if (baData.Rows.Count == 0)
                throw new KeyNotFoundException(string.Format("the Batch with Prid '{0}' could not be found", Prid));

            return new Batch(baData.Rows[0] as DsBDE.BDE_CHARGERow, BDE, null);
        }

        protected override BatchRepReader CreatNewParent()
        {
            return new BatchRepReader(this.BDE);
        }

        public override string ToString()
        {
            // For example "[Mix: 12] - (time)   [3]-Heating", where 3 is the program number.
            return ToStringShort() + "   [" + ProgNo + "]-" + ProgName;
        }
        public string ToStringShort()
        {
            // A whitespace-only BatchName counts as missing. Name "Mix" with number 12 gives
            // "[Mix: 12] - (time)". With no name and number 0, the Prid is shown instead.
            if (string.IsNullOrWhiteSpace(BatchName) && BatchNo != 0)
                return "[" + BatchNo + "] - (" + Time.ToString() + ")";
            else if (!string.IsNullOrWhiteSpace(BatchName) && BatchNo != 0)
                return "[" + BatchName + ": " + BatchNo + "] - (" + Time.ToString() + ")";
            else if (!string.IsNullOrWhiteSpace(BatchName) && BatchNo == 0)
                return "[" + BatchName + "] - (" + Time.ToString() + ")";
            else
                return "[Prid: " + Prid + "] - (" + Time.ToString() + ")";
        }
        public string ToDetailString()
        {
            StringBuilder stb = new StringBuilder();
            stb.AppendLine(ToStringShort());
            // The second line shows start and end time; the third shows the total duration.
            stb.AppendFormat("{0} - {1}", StartTime.ToString(), EndTime.ToString()).AppendLine();
            stb.AppendLine(TotalTime.ToString());
            foreach (Unit u in Units)
            {
                // Each unit line follows a line break, so the text has no trailing newline after
                // the last unit.
                stb.AppendLine();
                stb.AppendFormat("{0}: {1}", u.Name, u.Duration.ToString());
            }
            return stb.ToString();
        }
        /// <summary>
        /// Compares Prid only, so two instances loaded separately for the same row are equal; null equals only null.
        /// </summary>
        public static bool operator ==(Batch Batch1, Batch Batch2)
        {
            return ReferenceEquals(Batch1, Batch2) || (!ReferenceEquals(Batch1, null) && !ReferenceEquals(Batch2, null) && Batch1.Prid == Batch2.Prid);
        }
        public static bool operator !=(Batch Batch1, Batch Batch2)
        {
            // Defined through ==, so two batches with the same Prid are never unequal.
            return !(Batch1 == Batch2);
        }
    }
}
