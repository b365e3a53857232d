/*
 * Builds a fixed-size modal prompt in code: one label, one text box pre-filled with the default
 * text, and OK and Cancel buttons whose DialogResult closes the form. The caller shows it and then
 * reads UserInputText.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace SeldaRio.Forms
{
    /// <summary>
    /// Asks the user for one text: a prompt, a text box with a proposed text, OK and Cancel. UserInputText is the text
    /// entered.
    /// </summary>
    public class SingleStringSelectDialog : Form
    {
        private readonly Label _Label = new Label();
        private readonly TextBox _TextBox = new TextBox();
        private readonly Button _ButtonOK = new Button();
        private readonly Button _ButtonCancel = new Button();

        public SingleStringSelectDialog(string Text, string DefaultText)
        {
            // The parameter named Text hides the Form property, so this. is needed to set the
            // window caption; the label below shows the same string.
            this.Text = Text;
            FormBorderStyle = FormBorderStyle.FixedDialog;
            StartPosition = FormStartPosition.CenterParent;
            MinimizeBox = false;
            MaximizeBox = false;
            ShowInTaskbar = false;
            ClientSize = new Size(360, 100);

            _Label.Text = Text;
            _Label.SetBounds(12, 10, 336, 20);
            _TextBox.Text = DefaultText;
            _TextBox.SetBounds(12, 32, 336, 22);
            _ButtonOK.Text = "OK";
            _ButtonOK.DialogResult = DialogResult.OK;
            _ButtonOK.SetBounds(192, 66, 75, 24);
            _ButtonCancel.Text = "Cancel";
            _ButtonCancel.DialogResult = DialogResult.Cancel;
            _ButtonCancel.SetBounds(273, 66, 75, 24);
            Controls.AddRange(new Control[] { _Label, _TextBox, _ButtonOK, _ButtonCancel });
            // Enter triggers OK and Escape triggers Cancel, and each closes the dialog with that
            // button's DialogResult.
            AcceptButton = _ButtonOK;
            CancelButton = _ButtonCancel;
        }

        public string UserInputText
        {
            get { return _TextBox.Text; }
        }
    }
}
