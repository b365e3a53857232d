/*
 * Wraps rows of the BC_PARAMS and BC_PHASES tables as read-only objects, with each Parameter below
 * a Phase and each Phase below a Class. Every object holds its typed data row through the base
 * class, and its properties read columns straight from that row. Static factories query the
 * database over the BatchConfig's SQL connection and throw KeyNotFoundException when no row
 * matches. CreatNewParent builds the owning object from a foreign-key column. Phase loads its
 * parameters on first access to Parameters and keeps them in a cache.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Data;
using System.Data.SqlClient;
using System.Runtime.InteropServices;

namespace SeldaRio.BatchXpert.DataBase.BatchConfiguration
{
    [ComVisible(true)]
    public class Parameter : BatchConfigObjectBase<Phase>
    {
        #region PROPERTIES

        /// <summary>
        /// Casts the untyped row held by the base class to the BC_PARAMS row type, so that the
        /// properties below can read typed columns.
        /// </summary>
        private BatchConfigDataSet.BC_PARAMSRow _Data
        {
            get
            {
                BatchConfigDataSet.BC_PARAMSRow Temp = (BatchConfigDataSet.BC_PARAMSRow)this.Data;
                return (Temp);
            }
        }

        public int No
        {
            get
            {
                int Temp = this._Data.NO;
                return (Temp);
            }
        }
        public int ID
        {
            get
            {
                int Temp = this._Data.ID;
                return (Temp);
            }
        }

        /// <summary>
        /// For Enumeration parameters, returns the name of the enumeration entry chosen by EnumNo
        /// and the current Value. Every other type returns the engineering unit text.
        /// </summary>
        public string UnitOfMeasurement
        {
            get
            {
                if (this.Type == EnumParameterType.Enumeration)
                {
                    try
                    {
                        String temp = EnumerationValue.GetEnumerationValue(this.BatchConfig, this.EnumNo, this.Value).Name;

                        return (temp);
                    }
                    catch
                    {
                        // The bare catch swallows any exception from the lookup, such as a Value
                        // with no matching entry, and falls back to the unit text.
                        return (_Data.BC_ENG_UNIT_TEXT);
                    }
                }
                else
                {
                    return (_Data.BC_ENG_UNIT_TEXT);
                }
            }
        }
        public int EnumNo
        {
            get
            {
                int Temp = this._Data.BC_ENUM_NO;
                return (Temp);
            }
        }

        public double Value
        {
            get
            {
                double Temp = this._Data.VAL;
                return (Temp);
            }
        }

        public double MinValue
        {
            get
            {
                double Temp = this._Data.MIN_VAL;
                return (Temp);
            }
        }

        public double MaxValue
        {
            get
            {
                double Temp = this._Data.MAX_VAL;
                return (Temp);
            }
        }

        public EnumParameterType Type
        {
            get
            {
                // Casting the raw column to the enum does not check it, so a number with no
                // defined member passes through as an undefined EnumParameterType.
                EnumParameterType Temp = (EnumParameterType)this._Data.BC_PARAM_TYPE;
                return (Temp);
            }
        }

        public EnumParameterVisuType VisuType
        {
            get
            {
                // This is the same unchecked cast as Type, applied to the display-style column.
                EnumParameterVisuType Temp = (EnumParameterVisuType)this._Data.BC_PARAM_VISU;
                return (Temp);
            }
        }

        public string Comment
        {
            get
            {
                String temp = this._Data.COMMENT;
                return (temp);
            }
        }

        #endregion PROPERTIES

        internal Parameter(BatchConfigDataSet.BC_PARAMSRow Data, BatchConfig BatchConfig, Phase Parent)
            : base(Data, BatchConfig, Parent)
        {
        }
        /// <summary>
        /// Builds a parameter with no parent. GetParameter uses this, and CreatNewParent can later
        /// supply the Phase from BC_PHASE_ID.
        /// </summary>
        internal Parameter(BatchConfigDataSet.BC_PARAMSRow Data, BatchConfig BatchConfig)
            : this(Data, BatchConfig, null)
        {
        }

        /// <summary>
        /// Fills a new table through the adapter's FillByParameterId on the shared connection and
        /// wraps only the first row. An empty result throws KeyNotFoundException instead of
        /// returning null.
        /// </summary>
        public static Parameter GetParameter(BatchConfig BatchConfig, Int32 ParamID)
        {
            BatchConfigDataSet.BC_PARAMSDataTable Data = new BatchConfigDataSet.BC_PARAMSDataTable();
            SeldaRio.BatchXpert.DataBase.BatchConfigDataSetTableAdapters.BC_PARAMSTableAdapter TA = new SeldaRio.BatchXpert.DataBase.BatchConfigDataSetTableAdapters.BC_PARAMSTableAdapter();
            TA.Connection = BatchConfig.SQLConnection;
            TA.FillByParameterId(Data, ParamID);

            if (Data.Rows.Count > 0)
            {
                Parameter Temp = new Parameter((BatchConfigDataSet.BC_PARAMSRow)Data.Rows[0], BatchConfig);
                return (Temp);
            }
            else
            {
                throw (new KeyNotFoundException("The Parameter could not be found"));
            }
        }

        /// <summary>
        /// Runs a new query for the owning Phase by its ID, taken from the BC_PHASE_ID column of
        /// this row.
        /// </summary>
        protected override Phase CreatNewParent()
        {
            Phase Temp = Phase.GetPhase(this.BatchConfig, _Data.BC_PHASE_ID);

            return (Temp);
        }
    }


    [ComVisible(true)]
    public class Phase : BatchConfigObjectBase<Class>
    {
        #region PROPERTIES

        /// <summary>
        /// Stays null until Parameters is first read.
        /// </summary>
        private List<Parameter> _Parameters;
        public ReadOnlyCollection<Parameter> Parameters
        {
            get
            {
                // After the first load the list is never refreshed, so later database changes are
                // not seen. Each read returns a new read-only wrapper around the same cached list.
                if (this._Parameters == null)
                    this._Parameters = this.GetParameters();
                return (new ReadOnlyCollection<Parameter>(this._Parameters));
            }
        }

        private BatchConfigDataSet.BC_PHASESRow _Data
        {
            get
            {
                BatchConfigDataSet.BC_PHASESRow Temp = (BatchConfigDataSet.BC_PHASESRow)this.Data;
                return (Temp);
            }
        }

        public int No
        {
            get
            {
                int Temp = this._Data.NO;
                return (Temp);
            }
        }
        public int ID
        {
            get
            {
                int Temp = this._Data.ID;
                return (Temp);
            }
        }
        public string Comment
        {
            get
            {
                string Temp = this._Data.COMMENT;
                return (Temp);
            }
        }

        #endregion PROPERTIES

        internal Phase(BatchConfigDataSet.BC_PHASESRow Data, BatchConfig BatchConfig, Class Parent)
            : base(Data, BatchConfig, Parent)
        {
        }
        /// <summary>
        /// Parent-less phase, used by both GetPhase overloads. The parent Class comes later from
        /// BC_CLASS_NO.
        /// </summary>
        internal Phase(BatchConfigDataSet.BC_PHASESRow Data, BatchConfig BatchConfig)
            : this(Data, BatchConfig, null)
        {
        }
        /// <summary>
        /// Queries the database on every call and creates new Parameter objects whose parent is
        /// this phase. Unlike Parameters, the result is not cached.
        /// </summary>
        public List<Parameter> GetParameters()
        {
            SeldaRio.BatchXpert.DataBase.BatchConfigDataSetTableAdapters.BC_PARAMSTableAdapter TA = new SeldaRio.BatchXpert.DataBase.BatchConfigDataSetTableAdapters.BC_PARAMSTableAdapter();
            TA.Connection = this.BatchConfig.SQLConnection;

            List<Parameter> Temp = new List<Parameter>();

            foreach (BatchConfigDataSet.BC_PARAMSRow Row in TA.GetDataByPhaseId(this.ID).Rows)
            {
                Temp.Add(new Parameter(Row, this.BatchConfig, this));
            }

            return (Temp);
        }

        public static Phase GetPhase(BatchConfig BatchConfig, Int32 ClassNo, Int32 PhaseNo)
        {
            BatchConfigDataSet.BC_PHASESDataTable Data = new BatchConfigDataSet.BC_PHASESDataTable();
            // Looks up a phase by its number within a class, using bound parameters rather than
            // string concatenation. If several rows match, only the first is used.
            SqlCommand SQLCmd = new SqlCommand("Select * From BC_PHASES where NO=@PhaseNo AND BC_CLASS_NO=@ClassNo", BatchConfig.SQLConnection);
            SQLCmd.Parameters.Add("@ClassNo", SqlDbType.Int).Value = ClassNo;
            SQLCmd.Parameters.Add("@PhaseNo", SqlDbType.Int).Value = PhaseNo;

            SqlDataAdapter Adapter = new SqlDataAdapter(SQLCmd);
            Adapter.Fill(Data);

            // An empty result throws KeyNotFoundException, just as GetParameter does.
            if (Data.Rows.Count > 0)
            {
                Phase Temp = new Phase((BatchConfigDataSet.BC_PHASESRow)Data.Rows[0], BatchConfig);
                return (Temp);
            }
            else
            {
                throw (new KeyNotFoundException("The Phase could not be found"));
            }
        }

        /// <summary>
        /// Same lookup pattern, but it matches the ID column instead of the class number and phase
        /// number pair.
        /// </summary>
        public static Phase GetPhase(BatchConfig BatchConfig, Int32 PhaseID)
        {
            BatchConfigDataSet.BC_PHASESDataTable Data = new BatchConfigDataSet.BC_PHASESDataTable();
            SqlCommand SQLCmd = new SqlCommand("Select * From BC_PHASES where ID=@PhaseID", BatchConfig.SQLConnection);
            SQLCmd.Parameters.Add("@PhaseID", SqlDbType.Int).Value = PhaseID;

            SqlDataAdapter Adapter = new SqlDataAdapter(SQLCmd);
            Adapter.Fill(Data);

            if (Data.Rows.Count > 0)
            {
                Phase Temp = new Phase((BatchConfigDataSet.BC_PHASESRow)Data.Rows[0], BatchConfig);
                return (Temp);
            }
            else
            {
                throw (new KeyNotFoundException("The Phase could not be found"));
            }
        }
        /// <summary>
        /// The parent Class is found by its class number from BC_CLASS_NO, not by an ID, and each
        /// call runs a new Class.GetClass lookup.
        /// </summary>
        protected override Class CreatNewParent()
        {
            Class Temp = Class.GetClass(this.BatchConfig, this._Data.BC_CLASS_NO);

            return (Temp);
        }
    }
}
