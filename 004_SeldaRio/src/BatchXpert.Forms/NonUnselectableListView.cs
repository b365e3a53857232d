using System;
using System.Windows.Forms;

namespace SeldaRio.BatchXpert.Forms
{
    /// <summary>
    /// A ListView whose selection a click on its empty area does not clear: once an item was selected, one stays
    /// selected (the last one again) until the items themselves change.
    /// </summary>
    public class NonUnselectableListView : ListView
    {
        private ListViewItem _LastSelected;

        protected override void OnSelectedIndexChanged(EventArgs e)
        {
            base.OnSelectedIndexChanged(e);
            if (SelectedIndices.Count > 0)
                _LastSelected = SelectedItems[0];
            else if (_LastSelected != null && IsHandleCreated)
                // Checked later, so that a selection the code clears and sets anew in one go stays as set.
                BeginInvoke(new MethodInvoker(RestoreSelection));
        }

        private void RestoreSelection()
        {
            if (SelectedIndices.Count == 0 && _LastSelected != null && _LastSelected.ListView == this)
                _LastSelected.Selected = true;
        }
    }
}
