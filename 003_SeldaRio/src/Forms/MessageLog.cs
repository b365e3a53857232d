/*
 * Defines list-view rows for a message log: each row shows a timestamp, an event type and a
 * message in named subitems. It also defines an error row that keeps its exception and a column
 * header with a free-text name. The row's properties read and write subitems by the names that
 * Init gives them, so every constructor runs Init before those properties are used.
 */
using System.Windows.Forms;


namespace SeldaRio.Forms
{
    public class MessageLogViewEvent : ListViewItem
    {
        public enum EnumEventType
        {
            Error,
            Success,
            Info,
            Debug,
            Warning
        }
        /// <summary>
        /// Read by Init to fill the Time column; setting it later does not update that column's
        /// text.
        /// </summary>
        private System.DateTime _TimeStamp;
        public System.DateTime TimeStanp
        {
            get { return _TimeStamp; }
            set { _TimeStamp = value; }
        }

        public EnumEventType EventType
        {
            // The enum is stored boxed in the subitem's Tag; Convert.ToInt32 turns it into its
            // number before it is cast back to the enum.
            get { return (EnumEventType)System.Convert.ToInt32(this.SubItems["EventType"].Tag); }
            set
            {
                this.SubItems["EventType"].Tag = value;
                this.SubItems["EventType"].Text = value.ToString();
            }
        }
        public string Message
        {
            get { return Microsoft.VisualBasic.CompilerServices.Conversions.ToString(this.SubItems["Message"].Tag); }
            set
            {
                this.SubItems["Message"].Tag = value;
                this.SubItems["Message"].Text = value.ToString();
            }
        }
        /// <summary>
        /// Hides ListViewItem.Text: through this type, Text means the message, while the base text
        /// shows the timestamp.
        /// </summary>
        public new string Text
        {
            get { return Message; }
            set { Message = value; }
        }

        public MessageLogViewEvent()
        {
            _TimeStamp = Microsoft.VisualBasic.DateAndTime.Now;
            Init(EnumEventType.Info, "");
        }
        /// <summary>
        /// base(message) sets the row text first, but Init then replaces it with the timestamp.
        /// </summary>
        public MessageLogViewEvent(string message) : base(message)
        {
            _TimeStamp = Microsoft.VisualBasic.DateAndTime.Now;
            Init(EnumEventType.Info, message);
        }
        public MessageLogViewEvent(EnumEventType eventType)
        {
            _TimeStamp = Microsoft.VisualBasic.DateAndTime.Now;
            Init(eventType, "");

        }
        public MessageLogViewEvent(string message, EnumEventType eventType) : base(message)
        {
            _TimeStamp = Microsoft.VisualBasic.DateAndTime.Now;
            Init(eventType, message);
        }
        public MessageLogViewEvent(string message, EnumEventType eventType, System.DateTime TimeStamp) : base(message)
        {
            _TimeStamp = Microsoft.VisualBasic.DateAndTime.Now;
            _TimeStamp = TimeStamp;
            Init(eventType, message);
        }

        protected void Init(EnumEventType eventType, string message)
        {
            // Index 0 is the item's own text; naming it Time makes it reachable by name like the
            // other subitems.
            base.Text = this.TimeStanp.ToString();
            SubItems[0].Name = "Time";

            System.Windows.Forms.ListViewItem.ListViewSubItem subItem;
            subItem = new System.Windows.Forms.ListViewItem.ListViewSubItem();
            subItem.Name = "EventType";
            subItem.Text = eventType.ToString();
            subItem.Tag = eventType;
            base.SubItems.Add(subItem);
            subItem = new System.Windows.Forms.ListViewItem.ListViewSubItem();
            subItem.Name = "Message";
            subItem.Text = message;
            subItem.Tag = message;
            base.SubItems.Add(subItem);
        }
        /// <summary>
        /// Returns false here; derived rows can override it.
        /// </summary>
        protected internal virtual bool DoExecuteAction()
        {
            bool ret = false;
            return ret;
        }

        public override string ToString()
        {
            return this.Message;
        }
    }

    public class MessageLogViewError : MessageLogViewEvent
    {
        /// <summary>
        /// The exception is kept in the row's Tag and its Message is shown, so a null error throws
        /// before the row is built.
        /// </summary>
        public MessageLogViewError(System.Exception error) : base(error.Message, EnumEventType.Error)
        {
            this.Tag = error;
        }
        public MessageLogViewError(string message, System.Exception error) : base(message, EnumEventType.Error)
        {
            this.Tag = error;
        }
    }

    public class MessageLogViewColumn : ColumnHeader
    {
        /// <summary>
        /// ColumnName is kept only in this public field and is separate from ColumnHeader.Name.
        /// </summary>
        public string _ColumnName;
        public string ColumnName
        {
            get { return _ColumnName; }
            set { _ColumnName = value; }
        }

        public MessageLogViewColumn() : base()
        {

        }
        public MessageLogViewColumn(string imageKey) : base(imageKey)
        {

        }
        public MessageLogViewColumn(int imageIndex) : base(imageIndex)
        {

        }
    }
}
