/*
 * Shows a fixed-size message window with a title and a text above a single OK button. It stays on
 * top and is centred on the screen, and subclasses pass the title and text through the protected
 * constructor. The one button is both AcceptButton and CancelButton, so Enter, Escape and a click
 * all close the window with DialogResult.OK.
 */
using System.Drawing;
using System.Windows.Forms;

namespace SeldaRio.BatchXpert.Forms
{
    /// <summary>
    /// A database message with a title, a text and OK: the base of the database dialogs of the start-up.
    /// </summary>
    public class MessageDialog : Form
    {
        /// <summary>
        /// The label fills the space the bottom button panel leaves, and its padding keeps the text
        /// off the edges.
        /// </summary>
        private readonly Label labelMessage = new Label { Dock = DockStyle.Fill, TextAlign = ContentAlignment.MiddleLeft, Padding = new Padding(12) };
        private readonly Button buttonClose = new Button { Text = "OK", AutoSize = true, DialogResult = DialogResult.OK };

        protected MessageDialog(string title, string message)
        {
            Text = title;
            Size = new Size(460, 180);
            StartPosition = FormStartPosition.CenterScreen;
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MinimizeBox = false;
            MaximizeBox = false;
            TopMost = true;
            labelMessage.Text = message;
            // With AutoSize and right-to-left flow the panel is just as high as the button, and OK
            // sits at the right edge.
            var buttons = new FlowLayoutPanel { Dock = DockStyle.Bottom, FlowDirection = FlowDirection.RightToLeft, AutoSize = true };
            buttons.Controls.Add(buttonClose);
            Controls.Add(labelMessage);
            Controls.Add(buttons);
            AcceptButton = buttonClose;
            CancelButton = buttonClose;
        }
    }
}
