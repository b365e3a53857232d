/*
 * Shows an error message in a read-only text box with an OK button, plus a Details button when an
 * exception is given. Every constructor with arguments chains to Init, which stores the exception,
 * sets the message and window title, and shrinks the form to the splitter's top panel. One click
 * on Details grows the form and shows the exception in a PropertyGrid in the lower split panel.
 * Size and text changes on the message box turn its vertical scroll bar on only when the text
 * overflows.
 */
using Microsoft.VisualBasic;
using System;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace SeldaRio.Forms
{
    public partial class ExceptionDialog
    {
        private Exception _ex;
        /// <summary>
        /// Becomes true after the first Details click, so later clicks return early and only one
        /// PropertyGrid is added.
        /// </summary>
        private bool _isExpanded = false;

        public Exception Exception
        {
            get
            {
                return _ex;
            }
        }

        public ExceptionDialog()
        {
            InitializeComponent();
            // Uses the assembly file name if the title is empty or reading it throws, and the
            // error's own message if that fails too; the constructors with arguments replace this
            // title in Init.
            try
            {
                if (My.MyProject.Application.Info.Title != "")
                {
                    Text = My.MyProject.Application.Info.Title;
                }
                else
                {
                    Text = System.IO.Path.GetFileNameWithoutExtension(My.MyProject.Application.Info.AssemblyName);
                }
            }
            catch (Exception)
            {
                try
                {
                    Text = System.IO.Path.GetFileNameWithoutExtension(My.MyProject.Application.Info.AssemblyName);
                }
                catch (Exception ex2)
                {
                    Text = ex2.Message;
                }
            }
        }

        public ExceptionDialog(Exception ex, string Message)
            : this()
        {
            Init(ex, Message);
        }

        /// <summary>
        /// Message is read only for a non-null exception; a null one passes a null message, which
        /// keeps the designer text.
        /// </summary>
        public ExceptionDialog(Exception ex)
            : this(ex, ex == null ? null : ex.Message)
        {
        }

        public ExceptionDialog(string Message)
            : this(null, Message)
        {
        }

        /// <summary>
        /// An object that is not an Exception becomes null, so the dialog has no Details button.
        /// </summary>
        public ExceptionDialog(object exobj)
            : this(exobj as Exception)
        {
        }

        public static void ShowNew(Exception ex)
        {
            var frm = new ExceptionDialog(ex);
            frm.Show();
        }

        public static void ShowDialogNew(Exception ex)
        {
            var frm = new ExceptionDialog(ex);
            frm.ShowDialog();
        }

        private void Init(Exception ex, string Message)
        {
            _ex = ex;
            // A null or empty message keeps the text loaded from resources.
            if (Message != null && Message != "")
            {
                labelMessage.Text = Message;
            }

            // Leaves only the top panel visible: a splitter distance of 120 gives a height of 158;
            // checked throws OverflowException if the sum overflows.
            Height = checked(SplitContainer1.SplitterDistance + 38);
            ButtonOK.Select();
            if (_ex is null)
            {
                ButtonDetail.Visible = false;
                Text = System.IO.Path.GetFileNameWithoutExtension(My.MyProject.Application.Info.AssemblyName);
            }
            else
            {
                Text = System.IO.Path.GetFileNameWithoutExtension(My.MyProject.Application.Info.AssemblyName) + ": " + _ex.GetType().Name;
            }

            if (Parent is null)
            {
                StartPosition = FormStartPosition.CenterScreen;
            }
        }

        private void ButtonDetail_Click(object sender, EventArgs e)
        {
            if (_isExpanded)
            {
                return;
            }
            _isExpanded = true;
            Height = 500;

            var pgrid = new PropertyGrid();
            pgrid.Name = "PropertyGrid";
            SplitContainer1.Panel2.Controls.Add(pgrid);
            pgrid.Dock = DockStyle.Fill;

            // The designer makes the dialog fixed; sizable lets the user enlarge the grid.
            FormBorderStyle = FormBorderStyle.Sizable;

            pgrid.SelectedObject = _ex;

            SplitContainer1.BorderStyle = BorderStyle.Fixed3D;
            ButtonDetail.Visible = false;
        }

        private void ButtonOK_Click(object sender, EventArgs e)
        {
            Close();
        }

        /// <summary>
        /// Returns true when the text does not fit: with 80 characters and only 50 measured as
        /// fitting, 50 &lt; 80 gives true.
        /// </summary>
        private bool TextFitinTextBox(string textToFit, TextBox textBox)
        {
            System.Drawing.Font font = textBox.Font;
            System.Drawing.Rectangle rec = textBox.ClientRectangle;

            int charFitted, linesFitted;

            using (var g = textBox.CreateGraphics())
            {
                var sf = new System.Drawing.StringFormat(System.Drawing.StringFormatFlags.NoWrap);
                sf.LineAlignment = System.Drawing.StringAlignment.Center;
                sf.Alignment = System.Drawing.StringAlignment.Near;
                sf.Trimming = System.Drawing.StringTrimming.EllipsisCharacter;
                sf.FormatFlags = System.Drawing.StringFormatFlags.NoWrap;
                // NoWrap measures a single line within the client size, so charFitted counts the
                // characters shown before clipping.
                g.MeasureString(textToFit, font, rec.Size, sf, out charFitted, out linesFitted);
            }

            return charFitted < textToFit.Length;
        }

        /// <summary>
        /// Resizing can change how much text fits, so the scroll bar is rechecked.
        /// </summary>
        private void labelMessage_SizeChanged(object sender, EventArgs e)
        {
            if (TextFitinTextBox(labelMessage.Text, labelMessage))
            {
                labelMessage.ScrollBars = ScrollBars.Vertical;
            }
            else
            {
                labelMessage.ScrollBars = ScrollBars.None;
            }
        }

        private void labelMessage_TextChanged(object sender, EventArgs e)
        {
            if (TextFitinTextBox(labelMessage.Text, labelMessage))
            {
                labelMessage.ScrollBars = ScrollBars.Vertical;
            }
            else
            {
                labelMessage.ScrollBars = ScrollBars.None;
            }
        }
    }
}
