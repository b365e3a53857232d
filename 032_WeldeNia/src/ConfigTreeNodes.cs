/*
 * Defines the configuration tree's nodes for areas, recipe texts, classes, properties, phases,
 * parameters, controllers, units and control-module groups. Each node builds its children in
 * CreateSubNodes after calling the base. Most nodes set, in Init after the base Init, the detail
 * view type shown for them. Group nodes keep the parent's row as Row and pass a table of the
 * shared Data set, the key column naming that parent and the child node type to
 * StandardTableToNodes or TableToNodes.
 */
using System.Data;
using SeldaRio.BatchXpert.DataBase;
using SeldaRio.BatchXpert.DataBase.BatchConfiguration;

namespace WeldeNia
{
    // The tree-node classes of the configuration tree that have no file of their own.

    /// <summary>A batch area (BC_AREAS row): its classes and its recipe texts.</summary>
    public class AreaTreeNode : CustomTreeNode
    {
        /// <summary>
        /// Class nodes are listed before one "Recipes" group node, and that group gets the area row
        /// itself, so its BC_AREA_NO key refers to this area.
        /// </summary>
        protected override void CreateSubNodes()
        {
            base.CreateSubNodes();
            StandardTableToNodes(Data.BC_CLASSES, "BC_AREA_NO", typeof(ClassTreeNode));
            CustomTreeView.CreateNode(typeof(RecipeTextsTreeNode), this, LanguageHelper.GetLocalizedText("Recipes"), Row);
        }

        /// <summary>
        /// The base takes Text and Row before DetailViewType is set, and every Init override here
        /// keeps that order.
        /// </summary>
        public override void Init(string Text, DataRow Row)
        {
            base.Init(Text, Row);
            DetailViewType = typeof(DvArea);
        }
    }

    /// <summary>The recipe texts (BC_RECIPE_TEXT) of an area; Row is the area.</summary>
    public class RecipeTextsTreeNode : CustomTreeNode
    {
        protected override void CreateSubNodes()
        {
            base.CreateSubNodes();
            // Passes NO and ID besides the key column BC_AREA_NO, as the property and phase groups
            // do, whereas the area's classes and a controller's units pass the key column only.
            StandardTableToNodes(Data.BC_RECIPE_TEXT, "NO", "ID", "BC_AREA_NO", typeof(RecipeTextTreeNode));
        }
    }

    /// <summary>One recipe (BC_RECIPE_TEXT row): number, name, status.</summary>
    public class RecipeTextTreeNode : CustomTreeNode
    {
        /// <summary>
        /// The label is number and name: NO 3 gives "3: " followed by the text in the column that
        /// LanguageHelper.LanguageFieldName names, so the label follows the current language field.
        /// </summary>
        protected override string GetNodeText(DataRow row)
        {
            return string.Format("{0}: {1}", row["NO"], row[LanguageHelper.LanguageFieldName]);
        }

        public override void Init(string Text, DataRow Row)
        {
            base.Init(Text, Row);
            DetailViewType = typeof(DvRecipe);
        }
    }

    /// <summary>A unit class (BC_CLASSES row): properties, phases, recipes and units.</summary>
    public class ClassTreeNode : CustomTreeNode
    {
        /// <summary>
        /// Creates four group nodes, each given this class row as its Row; the properties and
        /// phases groups use that row through their BC_CLASS_NO key column.
        /// </summary>
        protected override void CreateSubNodes()
        {
            base.CreateSubNodes();
            CustomTreeView.CreateNode(typeof(PropertiesTreeNode), this, LanguageHelper.GetLocalizedText("Properties"), Row);
            CustomTreeView.CreateNode(typeof(PhasesTreeNode), this, LanguageHelper.GetLocalizedText("Phases"), Row);
            CustomTreeView.CreateNode(typeof(RecipesTreeNode), this, LanguageHelper.GetLocalizedText("Recipes"), Row);
            CustomTreeView.CreateNode(typeof(ClassUnitsTreeNode), this, LanguageHelper.GetLocalizedText("Units"), Row);
        }

        public override void Init(string Text, DataRow Row)
        {
            base.Init(Text, Row);
            DetailViewType = typeof(DvClass);
        }
    }

    /// <summary>The properties (BC_PROPERTIES) of a class; Row is the class.</summary>
    public class PropertiesTreeNode : CustomTreeNode
    {
        protected override void CreateSubNodes()
        {
            base.CreateSubNodes();
            StandardTableToNodes(Data.BC_PROPERTIES, "NO", "ID", "BC_CLASS_NO", typeof(PropertyTreeNode));
        }
    }

    /// <summary>
    /// Has no GetNodeText override, unlike phases and parameters, so its label is whatever the base
    /// class produces; only the detail view DvProperty is set.
    /// </summary>
    public class PropertyTreeNode : CustomTreeNode
    {
        public override void Init(string Text, DataRow Row)
        {
            base.Init(Text, Row);
            DetailViewType = typeof(DvProperty);
        }
    }

    /// <summary>The phases (BC_PHASES) of a class; Row is the class.</summary>
    public class PhasesTreeNode : CustomTreeNode
    {
        protected override void CreateSubNodes()
        {
            base.CreateSubNodes();
            StandardTableToNodes(Data.BC_PHASES, "NO", "ID", "BC_CLASS_NO", typeof(PhaseTreeNode));
        }

        /// <summary>
        /// The phases group and each single phase both open DvPhases.
        /// </summary>
        public override void Init(string Text, DataRow Row)
        {
            base.Init(Text, Row);
            DetailViewType = typeof(DvPhases);
        }
    }

    /// <summary>A phase (BC_PHASES row) and its parameters.</summary>
    public class PhaseTreeNode : CustomTreeNode
    {
        protected override string GetNodeText(DataRow row)
        {
            return string.Format("{0}: {1}", row["NO"], row[LanguageHelper.LanguageFieldName]);
        }

        protected override void CreateSubNodes()
        {
            base.CreateSubNodes();
            // Passes "ID" in both places where the property and phase groups pass "NO" and "ID";
            // the label from ParamTreeNode still shows the parameter's NO.
            StandardTableToNodes(Data.BC_PARAMS, "ID", "ID", "BC_PHASE_ID", typeof(ParamTreeNode));
        }

        public override void Init(string Text, DataRow Row)
        {
            base.Init(Text, Row);
            DetailViewType = typeof(DvPhases);
        }
    }

    /// <summary>A phase parameter (BC_PARAMS row).</summary>
    public class ParamTreeNode : CustomTreeNode
    {
        protected override string GetNodeText(DataRow row)
        {
            return string.Format("{0}: {1}", row["NO"], row[LanguageHelper.LanguageFieldName]);
        }

        public override void Init(string Text, DataRow Row)
        {
            base.Init(Text, Row);
            DetailViewType = typeof(DvParam);
        }
    }

    /// <summary>The controllers (BC_PLCS).</summary>
    public class HardwareTreeNode : CustomTreeNode
    {
        /// <summary>
        /// Returns without children while Data is null. Otherwise it passes all controller rows,
        /// sorted by NO, to TableToNodes; a null filter selects every row.
        /// </summary>
        protected override void CreateSubNodes()
        {
            base.CreateSubNodes();
            if (Data == null) return;
            TableToNodes(Data.BC_PLCS.Select(null, "NO"), typeof(PlcTreeNode));
        }
    }

    /// <summary>A controller (BC_PLCS row): its units and its control-module groups.</summary>
    public class PlcTreeNode : CustomTreeNode
    {
        protected override string GetNodeText(DataRow row)
        {
            return string.Format("{0}: {1}", row["NO"], row[LanguageHelper.LanguageFieldName]);
        }

        /// <summary>
        /// Creates thirteen group nodes, each given this controller row; the control-module groups
        /// filter their tables by BC_PLC_NO equal to this row's NO.
        /// </summary>
        protected override void CreateSubNodes()
        {
            base.CreateSubNodes();
            CustomTreeView.CreateNode(typeof(UnitsTreeNode), this, LanguageHelper.GetLocalizedText("Units"), Row);
            CustomTreeView.CreateNode(typeof(HwAInTreeNode), this, LanguageHelper.GetLocalizedText("Analog Inputs"), Row);
            CustomTreeView.CreateNode(typeof(HwDInTreeNode), this, LanguageHelper.GetLocalizedText("Digital Inputs"), Row);
            CustomTreeView.CreateNode(typeof(HwSwitchTreeNode), this, LanguageHelper.GetLocalizedText("Switches"), Row);
            CustomTreeView.CreateNode(typeof(HwCounterTreeNode), this, LanguageHelper.GetLocalizedText("Counters"), Row);
            CustomTreeView.CreateNode(typeof(HwPIDTreeNode), this, LanguageHelper.GetLocalizedText("Controllers"), Row);
            CustomTreeView.CreateNode(typeof(HwActTreeNode), this, LanguageHelper.GetLocalizedText("Actuators"), Row);
            CustomTreeView.CreateNode(typeof(HwMsgTreeNode), this, LanguageHelper.GetLocalizedText("Messages"), Row);
            CustomTreeView.CreateNode(typeof(HwValuesTreeNode), this, LanguageHelper.GetLocalizedText("Values"), Row);
            CustomTreeView.CreateNode(typeof(HwFrequenceConverterTreeNode), this, LanguageHelper.GetLocalizedText("Frequency Converters"), Row);
            CustomTreeView.CreateNode(typeof(HwModuleXTreeNode), this, LanguageHelper.GetLocalizedText("Modules X"), Row);
            CustomTreeView.CreateNode(typeof(HwMMTreeNode), this, LanguageHelper.GetLocalizedText("Material Modules"), Row);
            CustomTreeView.CreateNode(typeof(HwPolygonTableTreeNode), this, LanguageHelper.GetLocalizedText("Polygon Tables"), Row);
        }
    }

    /// <summary>The units (BC_UNITS) of a controller; Row is the controller.</summary>
    public class UnitsTreeNode : CustomTreeNode
    {
        protected override void CreateSubNodes()
        {
            base.CreateSubNodes();
            // Passes only the key column BC_PLC_NO, so units are tied to the controller row.
            StandardTableToNodes(Data.BC_UNITS, "BC_PLC_NO", typeof(UnitTreeNode));
        }
    }

    /// <summary>Control modules of one table of a controller; Row is the controller.</summary>
    public abstract class HwModuleGroupTreeNode : CustomTreeNode
    {
        /// <summary>
        /// The control-module table of Data that this group lists; it needs BC_PLC_NO and NO
        /// columns for the filter and sort in CreateSubNodes.
        /// </summary>
        public abstract DataTable Table { get; }

        protected override void CreateSubNodes()
        {
            base.CreateSubNodes();
            // The filter is built from the controller's number, so NO 2 gives "BC_PLC_NO = 2".
            // Rows are sorted by NO, and each becomes a HwControlModuleTreeNode whatever the
            // table.
            TableToNodes(Table.Select("BC_PLC_NO = " + Row["NO"], "NO"), typeof(HwControlModuleTreeNode));
        }

        public override void Init(string Text, DataRow Row)
        {
            base.Init(Text, Row);
            // Every control-module group opens DvModuleList, since the subclasses set no view of
            // their own.
            DetailViewType = typeof(DvModuleList);
        }
    }

    /// <summary>
    /// Analog inputs. This group and the next three differ only in the table they return: BC_AIN,
    /// BC_DIN, BC_SWITCH and BC_COUNTER.
    /// </summary>
    public class HwAInTreeNode : HwModuleGroupTreeNode
    {
        public override DataTable Table { get { return Data.BC_AIN; } }
    }

    public class HwDInTreeNode : HwModuleGroupTreeNode
    {
        public override DataTable Table { get { return Data.BC_DIN; } }
    }

    public class HwSwitchTreeNode : HwModuleGroupTreeNode
    {
        public override DataTable Table { get { return Data.BC_SWITCH; } }
    }

    public class HwCounterTreeNode : HwModuleGroupTreeNode
    {
        public override DataTable Table { get { return Data.BC_COUNTER; } }
    }
}
