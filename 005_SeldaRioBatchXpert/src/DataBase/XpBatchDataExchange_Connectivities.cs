namespace SeldaRio.BatchXpert.DataBase
{
    using System;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Data;
    using System.Runtime.InteropServices;
    using System.Windows.Forms;
    using Microsoft.VisualBasic.CompilerServices;
    using SeldaRio;
    using BatchConfiguration;

    #region "Readers"

    /// <summary>
    /// Kapselt die komplette Basiskonfiguration mit all ihren Element aus der XpBatchDataBase.
    /// </summary>
    [ComVisible(true)]
    public class BatchConfigReader : Component
    {
        #region "Fields"

        /// <summary>
        /// Basiskonfiguration die über den Datenbank Connect verfügt.
        /// </summary>
        BatchConfig _BatchConfig;
        /// <summary>
        /// Interne Datentabelle zur Speicherung der Querywerte
        /// </summary>
        BatchConfigDataSet.BC_AREASDataTable _DaGetAreas = new BatchConfigDataSet.BC_AREASDataTable();
        /// <summary>
        /// Alle Anlagenbereiche
        /// </summary>
        private List<BatchConfiguration.BatchArea> _BatchAreas;
        /// <summary>
        /// Alle Enumerationen.
        /// </summary>
        private List<BatchConfiguration.Enumeration> _Enumerations;
        /// <summary>
        /// Alle Messeinheiten.
        /// </summary>
        private List<BatchConfiguration.EngineeringUnit> _EngineeringUnits;
        /// <summary>
        /// Alle PLCs.
        /// </summary>
        private List<BatchConfiguration.PLC> _PLCs;

        #endregion

        #region "Properties"

        /// <summary>
        /// Gibt die geladenen Anlagenbereiche zurück.
        /// </summary>
        public System.Collections.ObjectModel.ReadOnlyCollection<BatchArea> BatchAreas {
            get {
                // The list is loaded on first access and then cached. Replacing BatchConfig later
                // does not reload it, and the returned collection wraps the cached list rather
                // than copying it.
                if ((_BatchAreas == null)) {
                    _BatchAreas = GetBatchAreas();
                }
                System.Collections.ObjectModel.ReadOnlyCollection<BatchArea> ret = new System.Collections.ObjectModel.ReadOnlyCollection<BatchArea>(_BatchAreas);
                return ret;
            }
        }

        /// <summary>
        /// Gibt die geladenen Enumerationen zurück.
        /// </summary>
        public System.Collections.ObjectModel.ReadOnlyCollection<BatchConfiguration.Enumeration> Enumerations {
            get {
                // This is cached like BatchAreas. Calling GetEnumerations directly gives a fresh
                // list without touching the cache.
                if ((_Enumerations == null)) {
                    _Enumerations = GetEnumerations();
                }
                System.Collections.ObjectModel.ReadOnlyCollection<BatchConfiguration.Enumeration> ret = new System.Collections.ObjectModel.ReadOnlyCollection<BatchConfiguration.Enumeration>(_Enumerations);
                return ret;
            }
        }

        /// <summary>
        /// Gibt die geladenen Messeinheiten zurück.
        /// </summary>
        public System.Collections.ObjectModel.ReadOnlyCollection<BatchConfiguration.EngineeringUnit> EngineeringUnits {
            get {
                if ((_EngineeringUnits == null)) {
                    _EngineeringUnits = GetEngineeringUnits();
                }
                System.Collections.ObjectModel.ReadOnlyCollection<BatchConfiguration.EngineeringUnit> ret = new System.Collections.ObjectModel.ReadOnlyCollection<BatchConfiguration.EngineeringUnit>(_EngineeringUnits);
                return ret;
            }
        }

        /// <summary>
        /// Gibt die geladenen PLCs zurück.
        /// </summary>
        public System.Collections.ObjectModel.ReadOnlyCollection<BatchConfiguration.PLC> PLCs {
            get {
                if ((_PLCs == null)) {
                    _PLCs = GetPLCs();
                }
                System.Collections.ObjectModel.ReadOnlyCollection<BatchConfiguration.PLC> ret = new System.Collections.ObjectModel.ReadOnlyCollection<BatchConfiguration.PLC>(_PLCs);
                return ret;
            }
        }

        /// <summary>
        /// Basiskonfiguration die über den Datenbank Connect verfügt.
        /// </summary>
        public BatchConfig BatchConfig {
            get { return _BatchConfig; }
            set { _BatchConfig = value; }
        }

        #endregion

        /// <summary>
        /// Initializes a new instance of the <see cref="T:BatchConfigReader" /> class.
        /// </summary>
        public BatchConfigReader() : this(new BatchConfig())
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="T:BatchConfigReader" /> class.
        /// </summary>
        /// <param name="BatchConfig">Eine Instanz von <see cref="T:BatchConfig" />, die den Datenbankconnect enthält.</param>
        public BatchConfigReader(BatchConfig BatchConfig)
        {
            // The default constructor passes a new BatchConfig. Every read uses its SQLConnection,
            // so that connection must be usable before the first read.
            _BatchConfig = BatchConfig;
        }

        /// <summary>
        /// Liest alle in der XpBatchDataBase definierten Anlagenbereiche aus.
        /// </summary>
        public List<BatchConfiguration.BatchArea> GetBatchAreas()
        {
            BatchConfigDataSetTableAdapters.BC_AREASTableAdapter TblAdapGetAreas = new BatchConfigDataSetTableAdapters.BC_AREASTableAdapter();
            BatchConfigDataSet.BC_AREASDataTable DtGetAreas = new BatchConfigDataSet.BC_AREASDataTable();
            List<BatchConfiguration.BatchArea> Ret = new List<BatchConfiguration.BatchArea>();

            TblAdapGetAreas.Connection = this.BatchConfig.SQLConnection;

            // Datatable füllen, object f u. d. Aufruf verwenden (thread safe)
            lock (TblAdapGetAreas.Connection) {
                // Locking the connection instance serializes this fill with every other block that
                // locks the same instance. If the connection is closed, Fill opens it and closes
                // it again itself.
                TblAdapGetAreas.Fill(DtGetAreas);
            }

            // Über alle Datenreihen des Datatables gehen und die entsprechenden Objekte erzeugen.
            foreach (BatchConfigDataSet.BC_AREASRow rrow in DtGetAreas.Rows) {
                Ret.Add(new BatchArea(rrow, _BatchConfig, this));
            }
            // Sortiert nach Name
            Ret.Sort((a, b) => a.Name.CompareTo(b.Name));
            return Ret;
        }

        /// <summary>
        /// Liest alle in der XpBatchDataBase definierten Messeinheiten aus.
        /// </summary>
        public List<EngineeringUnit> GetEngineeringUnits()
        {
            BatchConfigDataSetTableAdapters.BC_ENG_UNITSTableAdapter TblAdapGetEngUnits = new BatchConfigDataSetTableAdapters.BC_ENG_UNITSTableAdapter();
            BatchConfigDataSet.BC_ENG_UNITSDataTable DtGetEngUnits = new BatchConfigDataSet.BC_ENG_UNITSDataTable();
            List<EngineeringUnit> Ret = new List<EngineeringUnit>();

            TblAdapGetEngUnits.Connection = this.BatchConfig.SQLConnection;

            // Datatable füllen, object f u. d. Aufruf verwenden (thread safe)
            lock (TblAdapGetEngUnits.Connection) {
                TblAdapGetEngUnits.Fill(DtGetEngUnits);
            }

            // Über alle Datenreihen des Datatables gehen und die entsprechenden Objekte erzeugen.
            foreach (BatchConfigDataSet.BC_ENG_UNITSRow rrow in DtGetEngUnits.Rows) {
                Ret.Add(new EngineeringUnit(rrow, _BatchConfig, this));
            }
            // Rückgabe des Result
            return Ret;
        }

        /// <summary>
        /// Liest alle in der XpBatchDataBase definierten PLCs aus.
        /// </summary>
        public List<PLC> GetPLCs()
        {
            BatchConfigDataSetTableAdapters.BC_PLCSTableAdapter TblAdapGetPLCs = new BatchConfigDataSetTableAdapters.BC_PLCSTableAdapter();
            BatchConfigDataSet.BC_PLCSDataTable DtGetPLCs = new BatchConfigDataSet.BC_PLCSDataTable();
            List<PLC> Ret = new List<PLC>();

            TblAdapGetPLCs.Connection = this._BatchConfig.SQLConnection;

            // Datatable füllen, object f u. d. Aufruf verwenden (thread safe)
            lock (TblAdapGetPLCs.Connection) {
                TblAdapGetPLCs.Fill(DtGetPLCs);
            }

            // Über alle Datenreihen des Datatables gehen und die entsprechenden Objekte erzeugen.
            foreach (BatchConfigDataSet.BC_PLCSRow prow in DtGetPLCs.Rows) {
                Ret.Add(new PLC(prow, _BatchConfig, this));
            }
            // Rückgabe des Result
            return Ret;
        }

        /// <summary>
        /// Liest die Enumerationswerte im Zuge der Instanzierung des aufrufenden Enumerationsobjektes aus.
        /// </summary>
        /// <param name="EnumNo">Die Nummer de Enumeration, bei der die Enumerationswerte ausgelesen werden sollen.</param>
        public List<EnumerationValue> GetEnumerationValues(int EnumNo)
        {
            BatchConfigDataSetTableAdapters.BC_ENUM_VALSTableAdapter TblAdapGetEnumVals = new BatchConfigDataSetTableAdapters.BC_ENUM_VALSTableAdapter();
            BatchConfigDataSet.BC_ENUM_VALSDataTable DtGetEnumVals = new BatchConfigDataSet.BC_ENUM_VALSDataTable();
            List<EnumerationValue> Ret = new List<EnumerationValue>();

            TblAdapGetEnumVals.Connection = this._BatchConfig.SQLConnection;

            // Datatable füllen, object f u. d. Aufruf verwenden (thread safe)
            lock (TblAdapGetEnumVals.Connection) {
                // Only the values of the given enumeration are read. Each value receives the
                // config but not this reader.
                TblAdapGetEnumVals.FillByEnumNo(DtGetEnumVals, EnumNo);
            }

            // Über alle Datenreihen des Datatables gehen und die entsprechenden Objekte erzeugen.
            foreach (BatchConfigDataSet.BC_ENUM_VALSRow erow in DtGetEnumVals.Rows) {
                Ret.Add(new EnumerationValue(erow, _BatchConfig));
            }
            // Rückgabe des Result
            return Ret;
        }

        /// <summary>
        /// Liest alle in der XpBatchDataBase definierten Enumerationen Werte aus.
        /// </summary>
        public List<Enumeration> GetEnumerations()
        {
            BatchConfigDataSetTableAdapters.BC_ENUMSTableAdapter TblAdapGetEnums = new BatchConfigDataSetTableAdapters.BC_ENUMSTableAdapter();
            BatchConfigDataSet.BC_ENUMSDataTable DtGetEnums = new BatchConfigDataSet.BC_ENUMSDataTable();
            List<Enumeration> Ret = new List<Enumeration>();

            TblAdapGetEnums.Connection = this._BatchConfig.SQLConnection;

            // Datatable füllen, object f u. d. Aufruf verwenden (thread safe)
            lock (TblAdapGetEnums.Connection) {
                TblAdapGetEnums.Fill(DtGetEnums);
            }

            // Über alle Datenreihen des Datatables gehen und die entsprechenden Objekte erzeugen.
            foreach (BatchConfigDataSet.BC_ENUMSRow erow in DtGetEnums.Rows) {
                Ret.Add(new Enumeration(erow, _BatchConfig, this));
            }
            // Rückgabe des Result
            return Ret;
        }
    }

    /// <summary>
    /// Reads recipe steps, parameters, classes and recipes through the connection of BatchConfig.
    /// Unlike BatchConfigReader it caches nothing, so every call queries the database again.
    /// </summary>
    [ComVisible(true)]
    public class RecipeReader : Component
    {
        BatchConfig _BatchConfig;

        /// <summary>
        /// Basiskonfiguration die über den Datenbank Connect verfügt.
        /// </summary>
        public BatchConfig BatchConfig {
            get { return _BatchConfig; }
            set { _BatchConfig = value; }
        }

        public RecipeReader()
            : this(new BatchConfig())
        {
        }

        public RecipeReader(BatchConfig BatchConfig)
            : base()
        {
            _BatchConfig = BatchConfig;
        }

        public List<RecipeStep> GetPhasesByUnit(int PLC, int Unit, int ProgNo)
        {
            // TableAdapter und Datatable erstellen
            BatchConfigDataSet.BC_STEP_PHASESDataTable DtGetPhases = new BatchConfigDataSet.BC_STEP_PHASESDataTable();
            BatchConfigDataSetTableAdapters.BC_STEP_PHASESTableAdapter TblAdapGetPhases = new BatchConfigDataSetTableAdapters.BC_STEP_PHASESTableAdapter();
            // Result Object vorbereiten
            List<RecipeStep> Ret = new List<RecipeStep>();

            // Connect setzen
            TblAdapGetPhases.Connection = this.BatchConfig.SQLConnection;

            // The arguments go to the adapter as Unit, PLC, ProgNo, not in this method's PLC, Unit
            // order, so keep them matched when editing.
            TblAdapGetPhases.FillByUnit(DtGetPhases, Unit, PLC, ProgNo);

            // Über alle Datenreihen des Datatables gehen und die entsprechenden Objekte erzeugen.
            foreach (object rrow in DtGetPhases.Rows) {
                // Steps built here get null as their third constructor argument, unlike the areas,
                // units and PLCs, which receive the reader.
                Ret.Add(new RecipeStep((BatchConfigDataSet.BC_STEP_PHASESRow)rrow, _BatchConfig, null));
            }

            return Ret;
        }

        public List<RecipeStep> GetPhasesByClass(int Class, int ProgNo)
        {
            // TableAdapter und Datatable erstellen
            BatchConfigDataSet.BC_STEP_PHASESDataTable DtGetPhases = new BatchConfigDataSet.BC_STEP_PHASESDataTable();
            BatchConfigDataSetTableAdapters.BC_STEP_PHASESTableAdapter TblAdapGetPhases = new BatchConfigDataSetTableAdapters.BC_STEP_PHASESTableAdapter();
            // Result Object vorbereiten
            List<RecipeStep> Ret = new List<RecipeStep>();

            // Connect setzen
            TblAdapGetPhases.Connection = this.BatchConfig.SQLConnection;

            // The phase adapter is given ProgNo before Class, while the setpoint adapter in
            // GetParametersByClass is given Class first.
            TblAdapGetPhases.FillByClass(DtGetPhases, ProgNo, Class);

            // Über alle Datenreihen des Datatables gehen und die entsprechenden Objekte erzeugen.
            foreach (object rrow in DtGetPhases.Rows) {
                Ret.Add(new RecipeStep((BatchConfigDataSet.BC_STEP_PHASESRow)rrow, _BatchConfig, null));
            }

            return Ret;
        }

        public List<RecipeParameter> GetParametersByClass(int Class, int ProgNo)
        {
            // TableAdapter und Datatable erstellen
            BatchConfigDataSet.BC_STEP_SETPOINTSDataTable DtGetSetpoints = new BatchConfigDataSet.BC_STEP_SETPOINTSDataTable();
            BatchConfigDataSetTableAdapters.BC_STEP_SETPOINTSTableAdapter TblAdapGetSetpoints = new BatchConfigDataSetTableAdapters.BC_STEP_SETPOINTSTableAdapter();
            // Result Object vorbereiten
            List<RecipeParameter> Ret = new List<RecipeParameter>();

            // Connect setzen
            TblAdapGetSetpoints.Connection = this.BatchConfig.SQLConnection;

            TblAdapGetSetpoints.FillByClass(DtGetSetpoints, Class, ProgNo);

            // Über alle Datenreihen des Datatables gehen und die entsprechenden Objekte erzeugen.
            foreach (object rrow in DtGetSetpoints.Rows) {
                Ret.Add(new RecipeParameter((BatchConfigDataSet.BC_STEP_SETPOINTSRow)rrow, _BatchConfig, null));
            }
            return Ret;
        }

        public List<Class> GetClassesByRecipe(Recipe Recipe)
        {
            DataTable Recipes = new DataTable();
            System.Data.SqlClient.SqlCommand SelectCommand = new System.Data.SqlClient.SqlCommand("Select * from BC_RECIPES where BC_RECIPE_NO = @RecipeNo", BatchConfig.SQLConnection);
            System.Data.SqlClient.SqlDataAdapter RecipesAdapter = new System.Data.SqlClient.SqlDataAdapter(SelectCommand);
            List<Class> Ret = new List<Class>();

            // Recipe.No is bound as an int parameter and is not spliced into the SQL text.
            SelectCommand.Parameters.Add("@RecipeNo", SqlDbType.Int).Value = Recipe.No;
            RecipesAdapter.Fill(Recipes);

            foreach (DataRow rrow in Recipes.Rows) {
                // One class is looked up per matching row, so a recipe number stored in several
                // rows yields several entries, including repeats if a class repeats. If no row
                // matches, the list is empty.
                int cn = Conversions.ToInteger(rrow["BC_CLASS_NO"]);
                Ret.Add(BatchConfiguration.Class.GetClass(_BatchConfig, cn));
            }
            return Ret;
        }

        public List<Recipe> GetRecipesOfClass(Class Class)
        {
            DataTable Recipes = new DataTable();
            System.Data.SqlClient.SqlCommand SelectCommand = new System.Data.SqlClient.SqlCommand("Select * from BC_RECIPES where BC_CLASS_NO = @ClassNo Order by BC_RECIPE_NO ", BatchConfig.SQLConnection);
            System.Data.SqlClient.SqlDataAdapter RecipesAdapter = new System.Data.SqlClient.SqlDataAdapter(SelectCommand);
            List<Recipe> Ret = new List<Recipe>();

            SelectCommand.Parameters.Add("@ClassNo", SqlDbType.Int).Value = Class.No;
            RecipesAdapter.Fill(Recipes);

            foreach (DataRow rrow in Recipes.Rows) {
                // Each recipe is loaded by its number together with the number of the class's
                // parent, so Class.Parent must be set. Rows arrive ordered by BC_RECIPE_NO.
                Ret.Add(Recipe.GetRecipe(BatchConfig, Conversions.ToInteger(rrow["BC_RECIPE_NO"]), Class.Parent.No));
            }
            return Ret;
        }

        public List<Recipe> GetRecipes(BatchArea BatchArea)
        {
            BatchConfigDataSetTableAdapters.BC_RECIPE_TEXTTableAdapter TblAdapGetRecipes = new BatchConfigDataSetTableAdapters.BC_RECIPE_TEXTTableAdapter();

            // Connect setzen
            TblAdapGetRecipes.Connection = this.BatchConfig.SQLConnection;

            List<Recipe> Ret = new List<Recipe>();
            
            // GetDataByAreaNo returns a new table on each call, and every recipe receives the area
            // object that was passed in.
            foreach (BatchConfigDataSet.BC_RECIPE_TEXTRow rrow in TblAdapGetRecipes.GetDataByAreaNo(BatchArea.No).Rows) {
                Ret.Add(new Recipe(rrow, BatchConfig, BatchArea));
            }
            return Ret;
        }

        public List<Recipe> GetRecipes(int BatchAreaNo)
        {
            // Here BatchArea is the type, so the area is first looked up by number and then used
            // as in the overload above.
            return GetRecipes(BatchArea.GetBatchArea(BatchConfig, BatchAreaNo));

        }
    }

    /// <summary>
    /// Managementklasse, um Alarm und Meldungen in die XpBatchDataBase zu schreiben.
    /// </summary>
    [System.Runtime.InteropServices.ComVisible(true)]
    public class ManOpWriter : Component
    {
        const string _SQLQuery = "EXECUTE [BDE].[dbo].[BDE_RecordManOpEvent]  @PLCNo,@TelegramNo,@TimeId,@StaionNo,@ObjCode,@ObjNo,@PrId,@Charge,@Step,@Phase,@EventID,@ValOld,@ValNew,@LangID";

        /// <summary>
        /// Das Command auf Basis der verwendeten Datenbankverbindung.
        /// </summary>
        private System.Data.SqlClient.SqlCommand _SQLCommand;
        
        /// <summary>
        /// Die XpBDE - nicht verwechseln mit dem externen Austauschformat-XpBDEx - welches auch BDE genannt wird...
        /// </summary>
        BDE _BDE;

        /// <summary>
        /// Die XpBDE - nicht verwechseln mit dem externen Austauschformat-XpBDEx - welches auch BDE genannt wird...
        /// </summary>
        public BDE BDE {
            get { return _BDE; }
            set { _BDE = value; }
        }

        /// <summary>
        /// Instanziert ein neues BDE Writer Objekt
        /// </summary>
        public ManOpWriter() : this(new BDE())
        {
        }

        /// <summary>
        /// Instanziert ein neues BDE Writer Objekt
        /// </summary>
        public ManOpWriter(BDE BDE)
        {
            // BDE must not be null, because its connection is read right away to build the single
            // command this writer reuses for every event.
            _BDE = BDE;

            // Das SqlCommand wird erzeugt
            _SQLCommand = new System.Data.SqlClient.SqlCommand(_SQLQuery, this._BDE.SQLConnection);
            // Die Parameter werden hinzugefügt
            _SQLCommand.Parameters.Add("@PLCNo", System.Data.SqlDbType.Int);
            _SQLCommand.Parameters.Add("@TelegramNo", System.Data.SqlDbType.Int);
            _SQLCommand.Parameters.Add("@TimeId", System.Data.SqlDbType.DateTime);
            _SQLCommand.Parameters.Add("@StaionNo", System.Data.SqlDbType.Int);
            _SQLCommand.Parameters.Add("@ObjCode", System.Data.SqlDbType.Int);
            _SQLCommand.Parameters.Add("@ObjNo", System.Data.SqlDbType.Int);
            _SQLCommand.Parameters.Add("@PrId", System.Data.SqlDbType.Int);
            _SQLCommand.Parameters.Add("@Charge", System.Data.SqlDbType.Int);
            _SQLCommand.Parameters.Add("@Step", System.Data.SqlDbType.Int);
            _SQLCommand.Parameters.Add("@Phase", System.Data.SqlDbType.Int);
            _SQLCommand.Parameters.Add("@EventID", System.Data.SqlDbType.Int);
            // Real is a 4-byte float on the server, matching the float arguments, so the values
            // keep single precision.
            _SQLCommand.Parameters.Add("@ValOld", System.Data.SqlDbType.Real);
            _SQLCommand.Parameters.Add("@ValNew", System.Data.SqlDbType.Real);
            _SQLCommand.Parameters.Add("@LangID", System.Data.SqlDbType.Int);
        }

        public void RecordManOpEvent(int PLCNo, int TelegramNo, DateTime TimeID, int StationID, int ObjectCode,
            int ObjectNo, int Prid, int BatchNo, int StepNo, int PhaseNo, int EventID, float ValueOld, float ValueNew)
        {
            lock (_SQLCommand) {
            // Die Parameter entsprechend setzen
            _SQLCommand.Parameters["@PLCNo"].Value = PLCNo;
            _SQLCommand.Parameters["@TelegramNo"].Value = TelegramNo;
            _SQLCommand.Parameters["@TimeId"].Value = TimeID;
            _SQLCommand.Parameters["@StaionNo"].Value = StationID;
            _SQLCommand.Parameters["@ObjCode"].Value = ObjectCode;
            _SQLCommand.Parameters["@ObjNo"].Value = ObjectNo;
            _SQLCommand.Parameters["@PrId"].Value = Prid;
            _SQLCommand.Parameters["@Charge"].Value = BatchNo;
            _SQLCommand.Parameters["@Step"].Value = StepNo;
            _SQLCommand.Parameters["@Phase"].Value = PhaseNo;
            _SQLCommand.Parameters["@EventID"].Value = EventID;
            _SQLCommand.Parameters["@ValOld"].Value = ValueOld;
            _SQLCommand.Parameters["@ValNew"].Value = ValueNew;
            // This overload always records the LanguageID of the BDE, while the overload below
            // takes the language from the caller.
            _SQLCommand.Parameters["@LangID"].Value = _BDE.LanguageID;

            // Zugriff auf SQLConnection aus Thread-Sicht absichern
            lock (BDE.SQLConnection) {
                // Falls notwendig wird die Verbindung zum Server geöffnet
                if ((BDE.SQLConnection.State != ConnectionState.Open)) {
                    BDE.SQLConnection.Open();
                }
                // Die Verbindung wird in das SQLCommand übernommen
                _SQLCommand.Connection = BDE.SQLConnection;
                // Dieser Aufruf ändert die Datenbank
                _SQLCommand.ExecuteNonQuery();
            }
            }
        }

        public void RecordManOpEvent(int PLCNo, int TelegramNo, DateTime TimeID, int StationID, int ObjectCode,
            int ObjectNo, int Prid, int BatchNo, int StepNo, int PhaseNo, int EventID, float ValueOld, float ValueNew, int LangID)
        {
            lock (_SQLCommand) {
            // Die Parameter entsprechend setzen
            _SQLCommand.Parameters["@PLCNo"].Value = PLCNo;
            _SQLCommand.Parameters["@TelegramNo"].Value = TelegramNo;
            _SQLCommand.Parameters["@TimeId"].Value = TimeID;
            _SQLCommand.Parameters["@StaionNo"].Value = StationID;
            _SQLCommand.Parameters["@ObjCode"].Value = ObjectCode;
            _SQLCommand.Parameters["@ObjNo"].Value = ObjectNo;
            _SQLCommand.Parameters["@PrId"].Value = Prid;
            _SQLCommand.Parameters["@Charge"].Value = BatchNo;
            _SQLCommand.Parameters["@Step"].Value = StepNo;
            _SQLCommand.Parameters["@Phase"].Value = PhaseNo;
            _SQLCommand.Parameters["@EventID"].Value = EventID;
            _SQLCommand.Parameters["@ValOld"].Value = ValueOld;
            _SQLCommand.Parameters["@ValNew"].Value = ValueNew;
            // This is the same as the overload above except that LangID comes from the caller.
            _SQLCommand.Parameters["@LangID"].Value = LangID;

            // Zugriff auf SQLConnection aus Thread-Sicht absichern
            lock (BDE.SQLConnection) {
                // Falls notwendig wird die Verbindung zum Server geöffnet
                if ((BDE.SQLConnection.State != ConnectionState.Open)) {
                    BDE.SQLConnection.Open();
                }
                // Die Verbindung wird in das SQLCommand übernommen
                _SQLCommand.Connection = BDE.SQLConnection;
                // Dieser Aufruf ändert die Datenbank
                _SQLCommand.ExecuteNonQuery();
            }
            }
        }
    }

    #endregion
}
