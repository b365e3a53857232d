/*
 * A tree node for one control module row, labelled "NO: CODE". Its icon and its detail editor both
 * depend on the parent node's type, so Parent must already be set when Init runs.
 */
using System.Data;
using WeldeNia.UI;
using SeldaRio.BatchXpert.DataBase;

namespace WeldeNia 
    {
    public class HwControlModuleTreeNode : CustomTreeNode
    {
        public override void Init(string Text, DataRow Row)
        {
            string newText = Row["NO"]?.ToString() + ": " + Row["CODE"]?.ToString();

            base.Init(newText, Row);
            int imageIndex = CustomTreeView.GetImage(Parent.GetType());
            ImageIndex = imageIndex;
            SelectedImageIndex = imageIndex;
            // Digital inputs and frequency converters share DvDetailDigitalWithIO; any parent not
            // listed, such as HwMMTreeNode or HwPolygonTableTreeNode, falls back to
            // DvDetailDigital.
            if (Parent is HwActTreeNode)
            {
                     DetailViewType = typeof(DvDetailAct);  
            } 
            else if (Parent is HwDInTreeNode)
            {
                    DetailViewType = typeof(DvDetailDigitalWithIO);
            }
            else if (Parent is HwCounterTreeNode || Parent is HwValuesTreeNode)
            {
                    DetailViewType = typeof(DvDetailAnalog);
            }
            else if (Parent is HwAInTreeNode || Parent is HwPIDTreeNode)
            {
                    DetailViewType = typeof(DvDetailAnalogWithIO);
            }
            else if (Parent is HwFrequenceConverterTreeNode)
            {
                    DetailViewType = typeof(DvDetailDigitalWithIO);
            }
            else
            {
                DetailViewType = typeof (DvDetailDigital);
            }

        }
    }
}
