using System.Drawing.Printing;
using System.Windows.Forms;

namespace SeldaRio.Forms.Printing
{
    /// <summary>
    /// A print preview that tells whether its pages are being rendered (isRendering). With
    /// SynchronizedPageRendering the pages are rendered as soon as the document is set; otherwise
    /// at the next paint.
    /// </summary>
    public class AdvancedPrintPreviewControl : PrintPreviewControl
    {
        private PrintDocument _Document;
        private bool _isRendering;

        public bool SynchronizedPageRendering { get; set; }

        public bool isRendering
        {
            get { return _isRendering; }
        }

        public new PrintDocument Document
        {
            get { return _Document; }
            set
            {
                if (_Document != null)
                {
                    _Document.BeginPrint -= OnDocumentBeginPrint;
                    _Document.EndPrint -= OnDocumentEndPrint;
                }
                _Document = value;
                if (_Document != null)
                {
                    _Document.BeginPrint += OnDocumentBeginPrint;
                    _Document.EndPrint += OnDocumentEndPrint;
                }
                base.Document = value;
                if (SynchronizedPageRendering && value != null && IsHandleCreated) Refresh();
            }
        }

        /// <summary>
        /// The pages are rendered while painting; rendering has ended after the paint, also when
        /// it failed (e.g. no printer installed) before the document's EndPrint.
        /// </summary>
        protected override void OnPaint(PaintEventArgs e)
        {
            try
            {
                base.OnPaint(e);
            }
            finally
            {
                _isRendering = false;
            }
        }

        private void OnDocumentBeginPrint(object sender, PrintEventArgs e)
        {
            _isRendering = true;
        }

        private void OnDocumentEndPrint(object sender, PrintEventArgs e)
        {
            _isRendering = false;
        }
    }
}
