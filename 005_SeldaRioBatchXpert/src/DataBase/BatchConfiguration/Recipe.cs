/*
 * Wraps one BC_RECIPE_TEXT row as a saveable recipe under a BatchArea and exposes its columns as
 * properties. GetRecipe fetches a recipe by its recipe number and area number. When no row
 * matches, it hands back an unsaved row filled in from the number. The RecipeClass list is read on
 * the first access and then cached. Dirty checks walk into that list. When any class has changed,
 * Commit stamps the change user, the date and a higher minor version before the base commit.
 * CommitChildren then commits the cached classes.
 */
using System;
using static SeldaRio.BatchXpert.DataBase.BatchConfigDataSet;
using SeldaRio.BatchXpert.DataBase.BatchConfigDataSetTableAdapters;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Runtime.InteropServices;
using System.Data;
using SeldaRio.Localization;

namespace SeldaRio.BatchXpert.DataBase.BatchConfiguration
{
    /// <summary>
    /// Die Recipe-Klasse representiert ein IBatchConfigObject vom Typ BC_RECIPE_TEXT
    /// </summary>
    [ComVisible(true)]
    public class Recipe : SaveableBatchConfigObjectBase<BatchArea>
    {
        #region Variables
        /// <summary>
        /// Cache behind RecipeClasses, null until the first read. CommitChildren walks it
        /// afterwards.
        /// </summary>
        private List<RecipeClass> _RecipeClasses;
        #endregion

        #region Properties

        /// <summary>
        /// Shared by every Recipe. Its Adapter goes to the base class in the constructor, so saves
        /// run through the BC_RECIPE_TEXT table adapter.
        /// </summary>
        private static BC_RECIPE_TEXTTableAdapter DataSetDataAdapter = new BC_RECIPE_TEXTTableAdapter();
        private BC_RECIPE_TEXTRow _Data
        {
            get
            {
                BC_RECIPE_TEXTRow r = (BC_RECIPE_TEXTRow)Data;
                return r;
            }
        }

        /// <summary>
        /// Die BC_RECIPE_TEXT Nummer  (Primary Key)
        /// </summary>
        public Int32 No
        {
            get
            {
                Int32 r = _Data.NO;
                return r;
            }
        }

        /// <summary>
        /// Die BC_RECIPE_TEXT ID
        /// </summary>
        public Int32 ID
        {
            get
            {
                Int32 r = _Data.ID;
                return r;
            }
        }

        /// <summary>
        /// Calls GetRecipeClasses only on the first access. Later database changes are not seen by
        /// this property, but calling GetRecipeClasses directly always queries again.
        /// </summary>
        public List<RecipeClass> RecipeClasses
        {
            get
            {
                if (_RecipeClasses == null)
                {
                    _RecipeClasses = GetRecipeClasses();
                }
                List<RecipeClass> r = _RecipeClasses;
                return r;
            }
        }

        /// <summary>
        /// Der Ersteller des Rezepts
        /// </summary>
        public string CreatedBy
        {
            get
            {
                string r = _Data.CREATOR;
                return r;
            }
            set
            {
                _Data.CREATOR = value;
            }
        }

        /// <summary>
        /// Das Erstellungsdatum des Rezepts
        /// </summary>
        public DateTime? CreatedDate
        {
            get
            {
                // A DBNull CREATED_DATE is mapped to null here, because the typed property cannot
                // be read on a null column. The setter writes null back as DBNull.
                DateTime? r = _Data.IsNull("CREATED_DATE") ? (DateTime?)null : _Data.CREATED_DATE;
                return r;
            }
            set
            {
                _Data["CREATED_DATE"] = (object)value ?? DBNull.Value;
            }
        }

        /// <summary>
        /// Der Benutzer der das Rezept zuletzt geändert hat
        /// </summary>
        public string ChangedBy
        {
            get
            {
                string r = _Data.CHANGED_BY;
                return r;
            }
            set
            {
                _Data.CHANGED_BY = value;
            }
        }

        /// <summary>
        /// Datum der letzten Änderung des Rezepts
        /// </summary>
        public DateTime? ChangedDate
        {
            get
            {
                DateTime? r = _Data.IsNull("CHANGED_DATE") ? (DateTime?)null : _Data.CHANGED_DATE;
                return r;
            }
            set
            {
                _Data["CHANGED_DATE"] = (object)value ?? DBNull.Value;
            }
        }

        /// <summary>
        /// Die aktuelle Version des Rezepts
        /// </summary>
        public string Version
        {
            get
            {
                string r = _Data.VERSION;
                return r;
            }
            set
            {
                _Data.VERSION = value;
            }
        }

        /// <summary>
        /// Die Rezept-Gruppe
        /// </summary>
        public string RecipeGroup
        {
            get
            {
                string r = _Data.RECIPE_GROUP;
                return r;
            }
            set
            {
                _Data.RECIPE_GROUP = value;
            }
        }

        /// <summary>
        /// Der Rezept-Typenparameter
        /// </summary>
        public EnumBatchType RecipeType
        {
            get
            {
                EnumBatchType r = (EnumBatchType)_Data.TYPE;
                return r;
            }
            set
            {
                _Data.TYPE = (int)value;
            }
        }

        public EnumRecipeStatus RecipeStatus
        {
            get
            {
                EnumRecipeStatus r = (EnumRecipeStatus)_Data.STATUS;
                return r;
            }
            set
            {
                _Data.STATUS = (int)value;
            }
        }

        public bool isBlockedForExecution
        {
            get
            {
                // Negative STATUS means blocked. This property and isReleasedForExecution split
                // the range at zero, so exactly one of them is true: STATUS -1 is blocked and 0 is
                // released.
                bool r = _Data.STATUS < 0;
                return r;
            }
        }

        public bool isReleasedForExecution
        {
            get
            {
                bool r = _Data.STATUS >= 0;
                return r;
            }
        }

        #endregion

        #region Constructors

        /// <summary>
        /// The shared adapter's Adapter is passed to the base so that Commit can write this row.
        /// Parent may be null, and CreatNewParent can then supply the area from BC_AREA_NO.
        /// </summary>
        internal Recipe(BC_RECIPE_TEXTRow Data, BatchConfig BatchConfig, BatchArea Parent) : base(Data, BatchConfig, Parent, DataSetDataAdapter.Adapter)
        {
        }

        internal Recipe(BC_RECIPE_TEXTRow Data, BatchConfig BatchConfig) : this(Data, BatchConfig, null)
        {
        }

        #endregion

        #region Static Methods

        /// <summary>
        /// Queries on BatchConfig's connection by recipe number and area number. The returned
        /// Recipe has no parent set, and only the first matching row is used.
        /// </summary>
        public static Recipe GetRecipe(BatchConfig BatchConfig, int recipeNo, int batchAreaNo)
        {
            BC_RECIPE_TEXTDataTable dt = new BC_RECIPE_TEXTDataTable();
            SqlCommand cmd = new SqlCommand("Select * From BC_RECIPE_TEXT where NO=@NO AND BC_AREA_NO=@AreaNo", BatchConfig.SQLConnection);
            cmd.Parameters.Add("@NO", System.Data.SqlDbType.Int).Value = recipeNo;
            cmd.Parameters.Add("@AreaNo", System.Data.SqlDbType.Int).Value = batchAreaNo;

            SqlDataAdapter sqad = new SqlDataAdapter(cmd);
            sqad.Fill(dt);

            if (dt.Rows.Count > 0)
            {
                Recipe r = new Recipe((BC_RECIPE_TEXTRow)dt.Rows[0], BatchConfig);
                return r;
            }
            else
            {
                // When nothing matches, a new detached row gets ID 0 and the number in all three
                // texts. For example, recipe 17 gets "17" in TEXT_0 to TEXT_2, so callers receive
                // a Recipe rather than null.
                BC_RECIPE_TEXTRow Rec = dt.NewBC_RECIPE_TEXTRow();
                Rec.BC_AREA_NO = batchAreaNo;
                Rec.ID = 0;
                Rec.NO = recipeNo;
                Rec.TEXT_0 = recipeNo.ToString();
                Rec.TEXT_1 = recipeNo.ToString();
                Rec.TEXT_2 = recipeNo.ToString();

                Recipe r = new Recipe(Rec, BatchConfig);
                return r;
            }
        }

        /// <summary>
        /// Erstellt die RecipeClass Objects anhand der Recipe
        /// </summary>
        public List<RecipeClass> GetRecipeClasses()
        {
            BC_RECIPESDataTable dt = new BC_RECIPESDataTable();

            // Selects the BC_RECIPES rows for this recipe number whose class belongs to the
            // recipe's own area, ordered by class number. The join excludes classes from other
            // areas that use the same recipe number.
            string SQLQuery = "Select BC_RECIPES.* FROM BC_RECIPES INNER JOIN BC_CLASSES ON BC_RECIPES.BC_CLASS_NO = BC_CLASSES.NO WHERE (BC_RECIPES.BC_RECIPE_NO = @RecipeNO) AND (BC_CLASSES.BC_AREA_NO = @BatchAreaNO) Order by BC_CLASSES.NO";

            SqlCommand cmd = new SqlCommand(SQLQuery, this.BatchConfig.SQLConnection);
            cmd.Parameters.Add("@RecipeNO", System.Data.SqlDbType.Int).Value = this._Data.NO;
            cmd.Parameters.Add("@BatchAreaNO", System.Data.SqlDbType.Int).Value = this._Data.BC_AREA_NO;

            SqlDataAdapter sqad = new SqlDataAdapter(cmd);
            sqad.Fill(dt);

            List<RecipeClass> Classes = new List<RecipeClass>();

            // Each row becomes a parentless RecipeClass. An empty result gives an empty list,
            // never null.
            foreach (BC_RECIPESRow row in dt.Rows) { Classes.Add(new RecipeClass(row, this.BatchConfig)); }

            return Classes;
        }
        #endregion

        #region Methods

        /// <summary>
        /// Supplies the parent BatchArea by looking it up from the row's BC_AREA_NO.
        /// </summary>
        protected override BatchArea CreatNewParent()
        {
            BatchArea BA = BatchArea.GetBatchArea(this.BatchConfig, _Data.BC_AREA_NO);
            return BA;
        }

        public override string ToString()
        {
            string ret = No + ": " + this.Name;
            // The status text is appended only for blocked recipes. For example, a released recipe
            // shows "12: Mix", and one with a negative STATUS shows "12: Mix (<status name>)".
            if (isBlockedForExecution) ret += " (" + this.RecipeStatus.GetDisplayName() + ")";
            return ret;
        }

        public bool IsMeOrChildDirty()
        {
            if (Convert.ToBoolean(isDirty))
            {
                return true;
            }
            return IsChildDirty();
        }

        /// <summary>
        /// Reading RecipeClasses here loads the classes from the database on the first call.
        /// Returns true as soon as any class or its steps report a change.
        /// </summary>
        private bool IsChildDirty()
        {
            if (RecipeClasses == null)
            {
                return false;
            }
            foreach (RecipeClass r in RecipeClasses)
            {
                if (r.isMeOrChildDirty())
                {
                    return true;
                }
            }
            return false;
        }

        public override void Commit()
        {
            // The stamp and the version bump happen only when a recipe class changed, and they
            // come before base.Commit so they are saved with the row. Edits to the recipe row
            // alone leave them unchanged.
            if (IsChildDirty())
            {
                // The user name is taken from the BatchConfig of the parent's parent.
                this._Data.CHANGED_BY = Parent.Parent.BatchConfig.UserName;
                this._Data.CHANGED_DATE = DateTime.Now;
                // Passing false raises the minor part, for example "V1.2" becomes "V1.3".
                this._Data.VERSION = TryToIncreaseRecipeVersion(this._Data.VERSION, false);
            }

            base.Commit();
        }

        /// <summary>
        /// Strips "Version" and "V", parses the rest, and raises either the major part (keeping the
        /// minor) or the minor part. The new number is then put back into the original text so the
        /// prefix is kept. Build and revision are dropped, so "V1.2.3" becomes "V1.3".
        /// </summary>
        private string TryToIncreaseRecipeVersion(string OrgVerion, bool MajorChange)
        {

            string VStr = OrgVerion.Trim().Replace("Version", "").Replace("V", "");

            Version V = null;

            if (System.Version.TryParse(VStr, out V))
            {
                if (MajorChange)
                {
                    V = new Version(V.Major + 1, V.Minor);
                }
                else
                {
                    V = new Version(V.Major, V.Minor + 1);
                }
                return OrgVerion.Replace(VStr, V.ToString());
            }
            // When the number does not parse, the stripped text is returned, for example "Vx"
            // gives "x".
            return VStr;
        }

        public override void CommitChildren()
        {
            // Base children are committed first, then each cached recipe class. Classes that were
            // never loaded are not touched.
            base.CommitChildren();

            if (_RecipeClasses != null)
            {
                foreach (RecipeClass t in this._RecipeClasses)
                {
                    t.Commit();
                }
            }
        }

        #endregion
    }
}
