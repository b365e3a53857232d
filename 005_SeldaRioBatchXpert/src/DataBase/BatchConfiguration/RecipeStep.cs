/*
 * Wraps one BC_STEP_PHASES row as a saveable recipe step whose parent is a Class. Its name and
 * phase number come from the linked Phase. The Phase and the step's RecipeParameter list are each
 * loaded on the first access and then cached, and CommitChildren commits only parameters that are
 * already loaded. Steps are fetched either by recipe, class and step number or by step ID, and a
 * missing row raises KeyNotFoundException.
 */
using System;
using static SeldaRio.BatchXpert.DataBase.BatchConfigDataSet;
using SeldaRio.BatchXpert.DataBase.BatchConfigDataSetTableAdapters;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Runtime.InteropServices;

namespace SeldaRio.BatchXpert.DataBase.BatchConfiguration
{
    [ComVisible(true)]
    public class RecipeStep : SaveableBatchConfigObjectBase<Class>
    {
        #region Variables

        /// <summary>
        /// Caches for Phase and RecipeParameters. Both stay null until their first read.
        /// </summary>
        private Phase _Phase;
        private List<RecipeParameter> _RecipeParameters;

        #endregion

        #region Properties

        /// <summary>
        /// Shared by every RecipeStep. Its Adapter goes to the base class for saving.
        /// </summary>
        private static BC_STEP_PHASESTableAdapter DataSetDataAdapter = new BC_STEP_PHASESTableAdapter();

        private BC_STEP_PHASESRow _Data
        {
            get
            {
                return (BC_STEP_PHASESRow)Data;
            }
        }

        /// <summary>
        /// The name of the phase of this step.
        /// </summary>
        public override string Name
        {
            // Reading Name or PhaseNo loads the Phase on the first use, so even ToString can run a
            // database query.
            get
            {
                return Phase.Name;
            }
        }

        public int PhaseNo
        {
            get
            {
                return Phase.No;
            }
        }

        /// <summary>
        /// The step number. Corresponds to the BC_STEP_PHASES.NO DB field.
        /// </summary>
        public int StepNo
        {
            get
            {
                int r = _Data.NO;
                return r;
            }
        }

        /// <summary>
        /// The step ID. Corresponds to the BC_STEP_PHASES.ID DB field.
        /// </summary>
        public int StepID
        {
            get
            {
                int r = _Data.ID;
                return r;
            }
        }

        /// <summary>
        /// The phase ID. Corresponds to the BC_STEP_PHASES.BC_PHASE_ID DB field.
        /// </summary>
        public int PhaseID
        {
            get
            {
                int r = _Data.BC_PHASE_ID;
                return r;
            }
        }

        /// <summary>
        /// The phase. Corresponds to the BC_STEP_PHASES.BC_PHASE_ID DB field.
        /// </summary>
        public Phase Phase
        {
            get
            {
                if (_Phase == null)
                {
                    // Looked up by BC_PHASE_ID only once, so later changes to that column do not
                    // refresh the cached Phase.
                    _Phase = DataBase.BatchConfiguration.Phase.GetPhase(BatchConfig, _Data.BC_PHASE_ID);
                }
                return _Phase;
            }
        }

        /// <summary>
        /// The parameters of this step.
        /// </summary>
        public List<RecipeParameter> RecipeParameters
        {
            get
            {
                if (_RecipeParameters == null)
                {
                    // Loaded only once here, while GetRecipeParameters itself always queries again
                    // and returns a new list.
                    _RecipeParameters = GetRecipeParameters();
                }
                return _RecipeParameters;
            }
        }

        #endregion

        #region "New methods"

        public List<RecipeParameter> GetRecipeParameters()
        {
            // The adapter is pointed at BatchConfig's connection before it queries by this step's
            // ID.
            BC_STEP_SETPOINTSTableAdapter setpAdapter = new BC_STEP_SETPOINTSTableAdapter();
            setpAdapter.Connection = BatchConfig.SQLConnection;

            List<RecipeParameter> setpList = new List<RecipeParameter>();
            var myData = setpAdapter.GetDataByRecipeStepID(this.StepID);

            foreach (BC_STEP_SETPOINTSRow thisStepRow in myData) {
                // Each parameter gets this step as its parent. No rows gives an empty list.
                setpList.Add(new RecipeParameter(thisStepRow, BatchConfig, this));
            }

            return setpList;
        }
        #endregion

        #region Constructors

        internal RecipeStep(BC_STEP_PHASESRow Data, BatchConfig BatchConfig, Class Parent) : base(Data, BatchConfig, Parent, DataSetDataAdapter.Adapter)
        {
        }

        internal RecipeStep(BC_STEP_PHASESRow Data, BatchConfig BatchConfig) : this(Data, BatchConfig, null)
        {
        }

        #endregion

        #region Static Methods

        /// <summary>
        /// Selects through FillByClassAndStep using the recipe, class and step numbers. Only the
        /// first row is used, and the step is created without a parent.
        /// </summary>
        public static RecipeStep GetRecipeStep(BatchConfig BatchConfig, int RecipeNo, int ClassNo, int StepNo)
        {
            BC_STEP_PHASESDataTable dt = new BC_STEP_PHASESDataTable();

            BC_STEP_PHASESTableAdapter BC_STEP_PHASESTableAdapter = new BC_STEP_PHASESTableAdapter();
            BC_STEP_PHASESTableAdapter.FillByClassAndStep(dt, RecipeNo, ClassNo, StepNo);

            if (dt.Rows.Count > 0)
            {
                RecipeStep rs = new RecipeStep((BC_STEP_PHASESRow)dt.Rows[0], BatchConfig);
                return rs;
            }
            else
            {
                throw new KeyNotFoundException("The Recipe could not be found");
            }
        }

        /// <summary>
        /// Same as the other overload, but keyed by the step ID alone.
        /// </summary>
        public static RecipeStep GetRecipeStep(BatchConfig BatchConfig, int StepID)
        {
            BC_STEP_PHASESDataTable dt = new BC_STEP_PHASESDataTable();

            BC_STEP_PHASESTableAdapter BC_STEP_PHASESTableAdapter = new BC_STEP_PHASESTableAdapter();
            BC_STEP_PHASESTableAdapter.FillByStepID(dt, StepID);

            if (dt.Rows.Count > 0)
            {
                RecipeStep rs = new RecipeStep((BC_STEP_PHASESRow)dt.Rows[0], BatchConfig);
                return rs;
            }
            else
            {
                throw new KeyNotFoundException("The BatchArea could not be found");
            }
        }
        #endregion

        #region Methods

        /// <summary>
        /// The row holds no class number of its own. The recipe class is fetched by BC_RECIPE_ID,
        /// and that class's Class becomes the parent.
        /// </summary>
        protected override Class CreatNewParent()
        {
            RecipeClass RC = RecipeClass.GetRecipeClass(BatchConfig, _Data.BC_RECIPE_ID);
            Class C = RC.Class;
            return C;
        }

        public override string ToString()
        {
            // For example, step 3 with a phase named Dosing shows as "3: Dosing", which loads the
            // Phase if it is not yet cached.
            return StepNo + ": " + Name;
        }

        public override void CommitChildren()
        {
            // Base children are committed first, then each loaded parameter. Parameters that were
            // never read are left alone.
            base.CommitChildren();

            if (_RecipeParameters != null)
            {
                foreach (RecipeParameter t in this._RecipeParameters)
                {
                    t.Commit();
                }
            }

        }

        /// <summary>
        /// Checks the step's own flag first, then only the parameters already loaded, so unlike
        /// Recipe's child check this never starts a query. It reads each parameter's own isDirty,
        /// not anything below it.
        /// </summary>
        public bool isMeOrChildDirty()
        {
            if (Convert.ToBoolean(isDirty))
            {
                return true;
            }

            if (_RecipeParameters == null)
            {
                return false;
            }
            foreach (RecipeParameter rp in RecipeParameters)
            {
                if (Convert.ToBoolean(rp.isDirty))
                {
                    return true;
                }
            }


            return false;
        }
        #endregion
    }
}
