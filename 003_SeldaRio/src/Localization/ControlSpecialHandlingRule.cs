/*
 * Declares an abstract rule whose Handle method receives a control for extra culture handling.
 */
using System.Windows.Forms;

namespace SeldaRio.Localization
{
    public abstract class ControlSpecialHandlingRule
    {
        public abstract void Handle(Control control);
    }
}
