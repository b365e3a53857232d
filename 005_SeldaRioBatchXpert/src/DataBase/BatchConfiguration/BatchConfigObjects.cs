/*
 * Wraps rows of the BC_* tables of the batch configuration database as objects that walk the
 * hierarchy of areas, classes, recipes and enumerations. Each object holds its row, the
 * BatchConfig whose shared SqlConnection it queries, and a parent. The parent is either passed in
 * by the object that read it or looked up through CreatNewParent on first access. Readers such as
 * GetClasses, GetPhases and the static Get* methods build a parameterised SELECT, fill a typed
 * table while holding a lock on the shared connection, and wrap each row; Units and RecipeSteps
 * are cached after their first read. Saveable objects write their own row through a table adapter,
 * then commit the children already loaded through CommitChildren.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Data.SqlClient;
using System.Runtime.InteropServices;
using SeldaRio.BatchXpert.DataBase.BatchConfigDataSetTableAdapters;

namespace SeldaRio.BatchXpert.DataBase.BatchConfiguration
{
    /// <summary>
    /// Base of the batch configuration objects: one row of a BC_* table, the configuration it was read from and its
    /// parent object, which is looked up on first use when it was not given.
    /// </summary>
    [ComVisible(true)]
    public abstract class BatchConfigObjectBase<ParentType> where ParentType : class
    {
        /// <summary>
        /// The row that every property reads; typed subclasses cast it to their own row type.
        /// </summary>
        private DataRow _Data;
        /// <summary>
        /// Left null when none was given; the BatchConfig property then makes one on first access.
        /// </summary>
        private BatchConfig _BatchConfig;
        /// <summary>
        /// Null when the object was read on its own, as by a static Get* method; Parent fills it on
        /// first access.
        /// </summary>
        private ParentType _Parent;

        [Browsable(false)]
        public BatchConfig BatchConfig
        {
            get
            {
                // Without a configuration, a new BatchConfig is made on the default connection
                // string of the BatchXpert settings, so later reads by this object go to that
                // database.
                if (_BatchConfig == null)
                    _BatchConfig = new BatchConfig();
                return _BatchConfig;
            }
            set { _BatchConfig = value; }
        }

        [Browsable(false)]
        public DataRow Data
        {
            get { return _Data; }
        }

        [Browsable(false)]
        public virtual ParentType Parent
        {
            get
            {
                // The lookup runs once per object; if CreatNewParent returns null, the field stays
                // null and the lookup runs again on the next access.
                if (_Parent == null)
                    _Parent = CreatNewParent();
                return _Parent;
            }
        }

        /// <summary>
        /// The text of the configuration's language (TEXT_0, TEXT_1 or TEXT_2).
        /// </summary>
        public virtual string Name
        {
            get
            {
                // Lang1 reads TEXT_1 and Lang2 reads TEXT_2; LangID0 and any other value fall back
                // to TEXT_0. A DBNull column becomes null through the as cast, so ToString can
                // return null too.
                switch (BatchConfig.LanguageID)
                {
                    case EnumLanguageID.Lang1:
                        return Data["TEXT_1"] as string;
                    case EnumLanguageID.Lang2:
                        return Data["TEXT_2"] as string;
                    default:
                        return Data["TEXT_0"] as string;
                }
            }
        }

        /// <summary>
        /// Called by Parent only when no parent was passed in; each subclass reads its parent again
        /// from the database or builds a new reader.
        /// </summary>
        protected abstract ParentType CreatNewParent();

        internal BatchConfigObjectBase(DataRow Data, BatchConfig BatchConfig, ParentType Parent)
        {
            _Data = Data;
            _BatchConfig = BatchConfig;
            _Parent = Parent;
        }

        /// <summary>
        /// Replaces the row behind this object by a freshly read one.
        /// </summary>
        protected void RefresInternalhData(DataRow Data)
        {
            // Only the row is swapped; the parent and configuration already held stay as they
            // were.
            _Data = Data;
        }

        public override string ToString()
        {
            return Name;
        }
    }

    /// <summary>
    /// A configuration object whose row can be written back to the database through its table's adapter.
    /// </summary>
    [ComVisible(true)]
    public abstract class SaveableBatchConfigObjectBase<ParentType> : BatchConfigObjectBase<ParentType> where ParentType : class
    {
        /// <summary>
        /// Subclasses pass the Adapter of a static table adapter, so every object of one class
        /// shares it; this is why Commit locks it while it sets its connections.
        /// </summary>
        private readonly SqlDataAdapter _Adapter;

        internal SaveableBatchConfigObjectBase(DataRow Data, BatchConfig BatchConfig, ParentType Parent, SqlDataAdapter Adapter)
            : base(Data, BatchConfig, Parent)
        {
            _Adapter = Adapter;
        }

        /// <summary>
        /// True while the row holds changes that are not written yet (a new row counts as changed).
        /// </summary>
        public bool isDirty
        {
            // Added, Modified, Deleted and Detached all count as dirty; only a row whose changes
            // were accepted is clean.
            get { return Data.RowState != DataRowState.Unchanged; }
        }

        /// <summary>
        /// Writes the row when it is changed, then the children.
        /// </summary>
        public virtual void Commit()
        {
            if (isDirty)
            {
                // A row made with NewRow but never added to its table is Detached, and Update does
                // not write such a row; adding it first makes it Added, so the insert command
                // runs.
                if (Data.RowState == DataRowState.Detached)
                    Data.Table.Rows.Add(Data);
                // The shared connection is locked first and then the adapter, so two commits
                // cannot use the connection at once or repoint the shared adapter's commands
                // during an update.
                lock (BatchConfig.SQLConnection)
                {
                    lock (_Adapter)
                    {
                        _Adapter.InsertCommand.Connection = BatchConfig.SQLConnection;
                        _Adapter.UpdateCommand.Connection = BatchConfig.SQLConnection;
                        _Adapter.DeleteCommand.Connection = BatchConfig.SQLConnection;
                        // Only this one row is passed, so other changed rows of the same table
                        // stay unwritten; after a successful update the adapter accepts the row's
                        // changes and isDirty turns false.
                        _Adapter.Update(new[] { Data });
                    }
                }
            }
            // Children are committed even when this row was clean, so a changed step under an
            // unchanged recipe class is still written; the parent row goes first, so it exists
            // before its children.
            CommitChildren();
        }

        /// <summary>
        /// Does nothing by default; subclasses with children override it.
        /// </summary>
        public virtual void CommitChildren()
        {
        }
    }

    /// <summary>
    /// A plant area (BC_AREAS).
    /// </summary>
    [ComVisible(true)]
    public class BatchArea : BatchConfigObjectBase<BatchConfigReader>
    {
        /// <summary>
        /// The cast holds because the constructor only accepts a BC_AREASRow.
        /// </summary>
        private BatchConfigDataSet.BC_AREASRow _Data
        {
            get { return (BatchConfigDataSet.BC_AREASRow)Data; }
        }

        public int No
        {
            get { return _Data.NO; }
        }

        internal BatchArea(BatchConfigDataSet.BC_AREASRow Data, BatchConfig BatchConfig, BatchConfigReader Parent) : base(Data, BatchConfig, Parent)
        {
        }

        /// <summary>
        /// The classes of this area, ordered by number.
        /// </summary>
        public List<Class> GetClasses()
        {
            var table = new BatchConfigDataSet.BC_CLASSESDataTable();
            var cmd = new SqlCommand("Select * From BC_CLASSES where BC_AREA_NO=@AreaNo Order by NO", BatchConfig.SQLConnection);
            // The area number is passed as a typed parameter, not pasted into the SQL text.
            cmd.Parameters.Add("@AreaNo", SqlDbType.Int).Value = No;
            // Fill runs while the shared connection is locked, so no other reader uses it at the
            // same time; each call reads again and returns a new list.
            lock (BatchConfig.SQLConnection)
                new SqlDataAdapter(cmd).Fill(table);
            var ret = new List<Class>();
            foreach (BatchConfigDataSet.BC_CLASSESRow row in table.Rows)
                ret.Add(new Class(row, BatchConfig, this));
            return ret;
        }

        /// <summary>
        /// Throws KeyNotFoundException when no area has this number.
        /// </summary>
        public static BatchArea GetBatchArea(BatchConfig BatchConfig, int AreaNo)
        {
            var table = new BatchConfigDataSet.BC_AREASDataTable();
            var cmd = new SqlCommand("Select * From BC_AREAS where NO=@NO", BatchConfig.SQLConnection);
            cmd.Parameters.Add("@NO", SqlDbType.Int).Value = AreaNo;
            lock (BatchConfig.SQLConnection)
                new SqlDataAdapter(cmd).Fill(table);
            // No match throws instead of returning null; if several rows match, only the first is
            // used.
            if (table.Rows.Count == 0)
                throw new KeyNotFoundException("The BatchArea could not be found");
            // An area read on its own has no parent; Parent builds a new BatchConfigReader on the
            // same configuration when it is asked for.
            return new BatchArea(table[0], BatchConfig, null);
        }

        protected override BatchConfigReader CreatNewParent()
        {
            return new BatchConfigReader(BatchConfig);
        }
    }

    /// <summary>
    /// A unit class (BC_CLASSES) of an area.
    /// </summary>
    [ComVisible(true)]
    public class Class : BatchConfigObjectBase<BatchArea>
    {
        /// <summary>
        /// Filled on the first read of Units and never refreshed for this object.
        /// </summary>
        private List<Unit> _Units;

        private BatchConfigDataSet.BC_CLASSESRow _Data
        {
            get { return (BatchConfigDataSet.BC_CLASSESRow)Data; }
        }

        public int No
        {
            get { return _Data.NO; }
        }

        public int AreaNo
        {
            get { return _Data.BC_AREA_NO; }
        }

        /// <summary>The recipes of this class.</summary>
        public List<Recipe> GetRecipes()
        {
            return new RecipeReader(BatchConfig).GetRecipesOfClass(this);
        }

        /// <summary>
        /// The units of this class, read on first use.
        /// </summary>
        public List<Unit> Units
        {
            get
            {
                // Units are ordered by PLC number, then by unit number, and each unit gets this
                // class as its parent.
                if (_Units == null)
                {
                    var table = new BatchConfigDataSet.BC_UNITSDataTable();
                    var cmd = new SqlCommand("Select * From BC_UNITS where BC_CLASS_NO=@ClassNo Order by BC_PLC_NO, NO", BatchConfig.SQLConnection);
                    cmd.Parameters.Add("@ClassNo", SqlDbType.Int).Value = No;
                    lock (BatchConfig.SQLConnection)
                        new SqlDataAdapter(cmd).Fill(table);
                    _Units = new List<Unit>();
                    foreach (BatchConfigDataSet.BC_UNITSRow row in table.Rows)
                        _Units.Add(new Unit(row, BatchConfig, this));
                }
                return _Units;
            }
        }

        /// <summary>
        /// The phases of this class, ordered by number.
        /// </summary>
        public List<Phase> GetPhases()
        {
            // Unlike Units, phases are not cached: every call queries BC_PHASES again and returns
            // new Phase objects.
            var table = new BatchConfigDataSet.BC_PHASESDataTable();
            var cmd = new SqlCommand("Select * From BC_PHASES where BC_CLASS_NO=@ClassNo Order by NO", BatchConfig.SQLConnection);
            cmd.Parameters.Add("@ClassNo", SqlDbType.Int).Value = No;
            lock (BatchConfig.SQLConnection)
                new SqlDataAdapter(cmd).Fill(table);
            var ret = new List<Phase>();
            foreach (BatchConfigDataSet.BC_PHASESRow row in table.Rows)
                ret.Add(new Phase(row, BatchConfig, this));
            return ret;
        }

        internal Class(BatchConfigDataSet.BC_CLASSESRow Data, BatchConfig BatchConfig, BatchArea Parent) : base(Data, BatchConfig, Parent)
        {
        }

        /// <summary>
        /// Throws KeyNotFoundException when no class has this number.
        /// </summary>
        public static Class GetClass(BatchConfig BatchConfig, int ClassNo)
        {
            var table = new BatchConfigDataSet.BC_CLASSESDataTable();
            var cmd = new SqlCommand("Select * From BC_CLASSES where NO=@NO", BatchConfig.SQLConnection);
            cmd.Parameters.Add("@NO", SqlDbType.Int).Value = ClassNo;
            lock (BatchConfig.SQLConnection)
                new SqlDataAdapter(cmd).Fill(table);
            if (table.Rows.Count == 0)
                throw new KeyNotFoundException("The Class could not be found");
            return new Class(table[0], BatchConfig, null);
        }

        protected override BatchArea CreatNewParent()
        {
            // Reads the area by the class row's BC_AREA_NO; GetBatchArea throws
            // KeyNotFoundException when no such area exists.
            return BatchArea.GetBatchArea(BatchConfig, _Data.BC_AREA_NO);
        }
    }

    /// <summary>
    /// The part of a recipe that one class runs (BC_RECIPES): its steps with their setpoints.
    /// </summary>
    [ComVisible(true)]
    public class RecipeClass : SaveableBatchConfigObjectBase<Recipe>
    {
        /// <summary>
        /// Static, so every RecipeClass shares one adapter; its Adapter is handed to the base for
        /// Commit.
        /// </summary>
        private static readonly BC_RECIPESTableAdapter DataSetDataAdapter = new BC_RECIPESTableAdapter();
        private List<RecipeStep> _RecipeSteps;
        /// <summary>
        /// Read on first use by the Class property and then kept.
        /// </summary>
        private Class _Class;

        private BatchConfigDataSet.BC_RECIPESRow _Data
        {
            get { return (BatchConfigDataSet.BC_RECIPESRow)Data; }
        }

        public int ID
        {
            get { return _Data.ID; }
        }

        /// <summary>
        /// The recipe (program) number.
        /// </summary>
        public int No
        {
            get { return _Data.BC_RECIPE_NO; }
        }

        public int ClassNo
        {
            get { return _Data.BC_CLASS_NO; }
        }

        public string Version
        {
            get { return _Data.VERSION; }
            set { _Data.VERSION = value; }
        }

        public string ChangedBy
        {
            get { return _Data.CHANGED_BY; }
            set { _Data.CHANGED_BY = value; }
        }

        public string Remark
        {
            get { return _Data.COMMENT; }
            set { _Data.COMMENT = value; }
        }

        public Recipe Recipe
        {
            get { return Parent; }
        }

        public Class Class
        {
            get
            {
                if (_Class == null)
                    _Class = Class.GetClass(BatchConfig, _Data.BC_CLASS_NO);
                return _Class;
            }
        }

        /// <summary>
        /// The name comes from the class's row, not from the texts of this recipe row, so the first
        /// read may query BC_CLASSES.
        /// </summary>
        public override string Name
        {
            get { return Class.Name; }
        }

        /// <summary>
        /// The steps of this recipe class in step order, read on first use.
        /// </summary>
        public List<RecipeStep> RecipeSteps
        {
            get
            {
                if (_RecipeSteps == null)
                {
                    var adapter = new BC_STEP_PHASESTableAdapter();
                    adapter.Connection = BatchConfig.SQLConnection;
                    var table = new BatchConfigDataSet.BC_STEP_PHASESDataTable();
                    // FillByClass gets the recipe number and the class number; each step is built
                    // with this recipe class's Class, which is read first if it has not been read
                    // yet.
                    lock (BatchConfig.SQLConnection)
                        adapter.FillByClass(table, No, ClassNo);
                    _RecipeSteps = new List<RecipeStep>();
                    foreach (BatchConfigDataSet.BC_STEP_PHASESRow row in table.Rows)
                        _RecipeSteps.Add(new RecipeStep(row, BatchConfig, Class));
                }
                return _RecipeSteps;
            }
        }

        internal RecipeClass(BatchConfigDataSet.BC_RECIPESRow Data, BatchConfig BatchConfig, Recipe Parent) : base(Data, BatchConfig, Parent, DataSetDataAdapter.Adapter)
        {
        }

        /// <summary>
        /// Used by GetRecipeClass, which has no parent at hand; Parent looks the recipe up later.
        /// </summary>
        internal RecipeClass(BatchConfigDataSet.BC_RECIPESRow Data, BatchConfig BatchConfig) : this(Data, BatchConfig, null)
        {
        }

        /// <summary>
        /// Throws KeyNotFoundException when no recipe class has this ID.
        /// </summary>
        public static RecipeClass GetRecipeClass(BatchConfig BatchConfig, int RecipeID)
        {
            var table = new BatchConfigDataSet.BC_RECIPESDataTable();
            var cmd = new SqlCommand("Select * From BC_RECIPES where ID=@ID", BatchConfig.SQLConnection);
            cmd.Parameters.Add("@ID", SqlDbType.Int).Value = RecipeID;
            lock (BatchConfig.SQLConnection)
                new SqlDataAdapter(cmd).Fill(table);
            if (table.Rows.Count == 0)
                throw new KeyNotFoundException("The Recipe could not be found");
            return new RecipeClass(table[0], BatchConfig);
        }

        protected override Recipe CreatNewParent()
        {
            // A recipe is looked up by its number together with an area, so the class is read
            // first for its AreaNo: recipe 5 of a class in area 1 calls GetRecipe with 5 and 1.
            return Recipe.GetRecipe(BatchConfig, _Data.BC_RECIPE_NO, Class.AreaNo);
        }

        /// <summary>
        /// Returns true when this row or any loaded step reports a change; when the steps were
        /// never read, none can have changed in memory, so it returns false without a query.
        /// </summary>
        public bool isMeOrChildDirty()
        {
            if (isDirty)
                return true;
            if (_RecipeSteps == null)
                return false;
            foreach (RecipeStep step in _RecipeSteps)
            {
                if (step.isMeOrChildDirty())
                    return true;
            }
            return false;
        }

        public override void CommitChildren()
        {
            base.CommitChildren();
            // Only steps already loaded are committed; RecipeSteps is not read here, so nothing is
            // queried for a recipe class whose steps were never opened.
            if (_RecipeSteps != null)
            {
                foreach (RecipeStep step in _RecipeSteps)
                    step.Commit();
            }
        }

        public override string ToString()
        {
            // Recipe 12 of a class named Mixer gives "12: Mixer"; Name reads the class.
            return No + ": " + Name;
        }
    }

    /// <summary>
    /// The setpoint of one parameter in one recipe step (BC_STEP_SETPOINTS).
    /// </summary>
    [ComVisible(true)]
    public class RecipeParameter : SaveableBatchConfigObjectBase<RecipeStep>
    {
        /// <summary>
        /// Static, so every RecipeParameter shares one adapter for Commit.
        /// </summary>
        private static readonly BC_STEP_SETPOINTSTableAdapter DataSetDataAdapter = new BC_STEP_SETPOINTSTableAdapter();
        private Parameter _Parameter;

        private BatchConfigDataSet.BC_STEP_SETPOINTSRow _Data
        {
            get { return (BatchConfigDataSet.BC_STEP_SETPOINTSRow)Data; }
        }

        public int ID
        {
            get { return _Data.ID; }
        }

        public int ParameterID
        {
            get { return _Data.BC_PARAM_ID; }
        }

        public int StepID
        {
            get { return _Data.BC_STEP_PHASE_ID; }
        }

        /// <summary>
        /// The setpoint; setting it checks the parameter's limits.
        /// </summary>
        public double Value
        {
            get { return _Data.VAL; }
            set
            {
                // Both limits are inclusive and come from the parameter, which is read on first
                // use: with limits 0 .. 100, the value 100 is stored, while 100.5 throws
                // BatchConfigLimitException and leaves the row unchanged.
                if (value < Parameter.MinValue || value > Parameter.MaxValue)
                    throw new BatchConfigLimitException(string.Format("The value {0} is out of the limits {1} .. {2}", value, Parameter.MinValue, Parameter.MaxValue));
                _Data.VAL = value;
            }
        }

        /// <summary>
        /// The phase parameter this setpoint belongs to.
        /// </summary>
        public Parameter Parameter
        {
            get
            {
                // The parameter is read by BC_PARAM_ID once and kept; Name, UnitOfMeasurement and
                // the limit check all use this one object.
                if (_Parameter == null)
                    _Parameter = Parameter.GetParameter(BatchConfig, _Data.BC_PARAM_ID);
                return _Parameter;
            }
        }

        public override string Name
        {
            get { return Parameter.Name; }
        }

        public string UnitOfMeasurement
        {
            get { return Parameter.UnitOfMeasurement; }
        }

        internal RecipeParameter(BatchConfigDataSet.BC_STEP_SETPOINTSRow Data, BatchConfig BatchConfig, RecipeStep Parent) : base(Data, BatchConfig, Parent, DataSetDataAdapter.Adapter)
        {
        }

        protected override RecipeStep CreatNewParent()
        {
            // When no step was passed in, the step is read again by the row's BC_STEP_PHASE_ID.
            return RecipeStep.GetRecipeStep(BatchConfig, _Data.BC_STEP_PHASE_ID);
        }

        public override string ToString()
        {
            // Reading Name and UnitOfMeasurement may query the parameter the first time.
            return Name + ": " + Value + " " + UnitOfMeasurement;
        }
    }

    /// <summary>
    /// An enumeration (BC_ENUMS) with its values.
    /// </summary>
    [ComVisible(true)]
    public class Enumeration : BatchConfigObjectBase<BatchConfigReader>
    {
        /// <summary>
        /// Filled from Parent on first access and kept.
        /// </summary>
        private List<EnumerationValue> _EnumerationValues;

        private BatchConfigDataSet.BC_ENUMSRow _Data
        {
            get { return (BatchConfigDataSet.BC_ENUMSRow)Data; }
        }

        public int No
        {
            get { return _Data.NO; }
        }

        public string Text
        {
            get { return Name; }
        }

        public List<EnumerationValue> EnumerationValues
        {
            get
            {
                if (_EnumerationValues == null)
                    _EnumerationValues = Parent.GetEnumerationValues(No);
                return _EnumerationValues;
            }
        }

        internal Enumeration(BatchConfigDataSet.BC_ENUMSRow Data, BatchConfig BatchConfig, BatchConfigReader Parent) : base(Data, BatchConfig, Parent)
        {
        }

        protected override BatchConfigReader CreatNewParent()
        {
            return new BatchConfigReader(BatchConfig);
        }
    }

    /// <summary>
    /// One value of an enumeration (BC_ENUM_VALS).
    /// </summary>
    [ComVisible(true)]
    public class EnumerationValue : BatchConfigObjectBase<Enumeration>
    {
        private BatchConfigDataSet.BC_ENUM_VALSRow _Data
        {
            get { return (BatchConfigDataSet.BC_ENUM_VALSRow)Data; }
        }

        public int No
        {
            get { return _Data.NO; }
        }

        public int EnumNo
        {
            get { return _Data.BC_ENUM_NO; }
        }

        /// <summary>The value that stands for this entry: its number.</summary>
        public int Value
        {
            get { return No; }
        }

        public string Text
        {
            get { return Name; }
        }

        /// <summary>
        /// Always built without a parent; CreatNewParent finds the enumeration when Parent is used.
        /// </summary>
        internal EnumerationValue(BatchConfigDataSet.BC_ENUM_VALSRow Data, BatchConfig BatchConfig) : base(Data, BatchConfig, null)
        {
        }

        /// <summary>
        /// The value of an enumeration whose number is the given (rounded) value; throws KeyNotFoundException when there
        /// is none.
        /// </summary>
        public static EnumerationValue GetEnumerationValue(BatchConfig BatchConfig, int EnumNo, double Value)
        {
            var table = new BatchConfigDataSet.BC_ENUM_VALSDataTable();
            var cmd = new SqlCommand("Select * From BC_ENUM_VALS where BC_ENUM_NO=@EnumNo AND NO=@NO", BatchConfig.SQLConnection);
            cmd.Parameters.Add("@EnumNo", SqlDbType.Int).Value = EnumNo;
            // Math.Round sends halves to the even neighbour: 2.4 and 2.5 both look up value 2,
            // while 3.5 looks up 4.
            cmd.Parameters.Add("@NO", SqlDbType.Int).Value = (int)Math.Round(Value);
            lock (BatchConfig.SQLConnection)
                new SqlDataAdapter(cmd).Fill(table);
            if (table.Rows.Count == 0)
                throw new KeyNotFoundException("The Enumeration value could not be found");
            return new EnumerationValue(table[0], BatchConfig);
        }

        protected override Enumeration CreatNewParent()
        {
            // Every enumeration is read and scanned for the row's BC_ENUM_NO; with no match the
            // method returns null.
            foreach (Enumeration e in new BatchConfigReader(BatchConfig).GetEnumerations())
            {
                if (e.No == EnumNo)
                    return e;
            }
            return null;
        }
    }

    /// <summary>
    /// An engineering unit (BC_ENG_UNITS), named by its text.
    /// </summary>
    [ComVisible(true)]
    public class EngineeringUnit : BatchConfigObjectBase<BatchConfigReader>
    {
        /// <summary>
        /// There is no typed row accessor; the text is read through the inherited Name.
        /// </summary>
        internal EngineeringUnit(BatchConfigDataSet.BC_ENG_UNITSRow Data, BatchConfig BatchConfig, BatchConfigReader Parent) : base(Data, BatchConfig, Parent)
        {
        }

        protected override BatchConfigReader CreatNewParent()
        {
            return new BatchConfigReader(BatchConfig);
        }
    }
}
