using System.Drawing.Printing;
using System.Windows.Forms;

namespace SeldaRio.Forms.Printing
{
    /// <summary>
    /// The print preview dialog, also opened straight with a document (ShowDialog(document)).
    /// With SynchronizedPageRendering the pages are rendered afresh when the dialog loads.
    /// </summary>
    public class AdvancedPrintPreviewDialog : PrintPreviewDialog
    {
        public bool SynchronizedPageRendering { get; set; }

        public DialogResult ShowDialog(PrintDocument document)
        {
            Document = document;
            return ShowDialog();
        }

        protected override void OnLoad(System.EventArgs e)
        {
            base.OnLoad(e);
            if (SynchronizedPageRendering && Document != null) PrintPreviewControl.InvalidatePreview();
        }
    }
}
