/*
 * Lists the units of one class: its row is read as a BC_CLASSES row, and each BC_UNITS row with
 * that class NO, sorted by NO, becomes a UnitTreeNode edited through DvClassUnits.
 */
using System.Data;
using SeldaRio.BatchXpert.DataBase;

namespace WeldeNia 
{
    internal class ClassUnitsTreeNode : CustomTreeNode 
    {
        public override void Init(string Text, DataRow Row) 
        { 
            base.Init(Text, Row);
            DetailViewType = typeof(DvClassUnits);
        }

        protected override void CreateSubNodes() 
        { 
            base.CreateSubNodes();

            var unitClass = (BatchConfigDataSet.BC_CLASSESRow)Row;
            TableToNodes(Data.BC_UNITS.Select("BC_CLASS_NO = " + unitClass.NO.ToString(), "NO"), typeof(UnitTreeNode));
        }
    }
}
