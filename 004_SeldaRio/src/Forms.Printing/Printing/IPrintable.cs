using System.Drawing.Printing;

namespace SeldaRio.Forms.Printing
{
    /// <summary>
    /// A view that can supply a document for printing.
    /// </summary>
    public interface IPrintable
    {
        PrintDocument GetPrintDocument();
    }
}
