/*
 * Shows the details of one log event. Init copies the event's message, type name and sub-items
 * into the controls and shows the icon that matches its type, and Show or ShowDialog then opens
 * the form, so Init always runs before display. The designer's property setters hook ButtonOK to
 * close the form and ListViewDetails double-clicks to open a PropertyGridDialog on a row's Tag
 * object.
 */
using System;
using Microsoft.VisualBasic.CompilerServices;
namespace SeldaRio.Forms
{

    public partial class MessageLogViewDetailDialog
    {
        private MessageLogViewEvent _Event;

        public MessageLogViewDetailDialog()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Non-modal: returns as soon as the form appears.
        /// </summary>
        public void Show(MessageLogViewEvent logEvent)
        {
            Init(logEvent);
            base.Show();
        }

        /// <summary>
        /// Modal: blocks until the form closes, normally through ButtonOK.
        /// </summary>
        public void ShowDialog(MessageLogViewEvent logEvent)
        {
            Init(logEvent);
            ShowDialog();
        }

        private void Init(MessageLogViewEvent logEvent)
        {
            _Event = logEvent;
            TextBoxMessage.Text = logEvent.Message;
            LabelEventType.Text = logEvent.EventType.ToString();
            // At most one icon shows; a type matching none of these five leaves all hidden.
            PictureBoxDebug.Visible = logEvent.EventType == MessageLogViewEvent.EnumEventType.Debug;
            PictureBoxError.Visible = logEvent.EventType == MessageLogViewEvent.EnumEventType.Error;
            PictureBoxInfo.Visible = logEvent.EventType == MessageLogViewEvent.EnumEventType.Info;
            PictureBoxSuccess.Visible = logEvent.EventType == MessageLogViewEvent.EnumEventType.Success;
            PictureBoxWarning.Visible = logEvent.EventType == MessageLogViewEvent.EnumEventType.Warning;
            // Clearing first keeps rows from an earlier Init from piling up when the dialog is
            // reused.
            ListViewDetails.Items.Clear();
            foreach (System.Windows.Forms.ListViewItem.ListViewSubItem subItem in logEvent.SubItems)
            {
                // Sub-items with null or empty text are skipped; each kept one becomes a Name/Text
                // row with no Tag.
                if (!string.IsNullOrEmpty(subItem.Text))
                    ListViewDetails.Items.Add(subItem.Name).SubItems.Add(subItem.Text);
            }

            if (logEvent.Tag is object)
            {
                var itm = ListViewDetails.Items.Add("Tag");
                itm.SubItems.Add(logEvent.Tag.ToString());
                // Only this row carries a Tag, so it is the only row the double-click handler acts
                // on.
                itm.Tag = logEvent.Tag;
            }
        }

        private void ButtonOK_Click(object sender, EventArgs e)
        {
            Close();
        }

        private void ListViewDetails_DoubleClick(object sender, EventArgs e)
        {
            // Only the first selected row is used.
            if (ListViewDetails.SelectedItems.Count > 0)
            {
                var lvi = ListViewDetails.SelectedItems[0];
                if (lvi.Tag is object)
                {
                    var dlg = new PropertyGridDialog(lvi.Tag);
                    dlg.ShowDialog();
                }
            }
        }
    }
}
