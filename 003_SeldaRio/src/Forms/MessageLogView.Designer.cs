using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace SeldaRio.Forms
{
  [Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
  public partial class MessageLogView : UserControl
	{
		
		// UserControl overrides Dispose to clean up the component list.
		[DebuggerNonUserCode()]
		protected override void Dispose(bool disposing)
		{
			try {
				if (disposing && components != null) {
					components.Dispose();
				}
			} finally {
				base.Dispose(disposing);
			}
		}
		
		// Required by the Windows Form Designer

		private System.ComponentModel.IContainer components;
		// NOTE: The following procedure is required by the Windows Form Designer
		// It can be modified using the Windows Form Designer.  
		// Do not modify it using the code editor.
		[DebuggerStepThrough()]
		private void InitializeComponent()
		{
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MessageLogView));
			this.ListViewDetailMessages = new System.Windows.Forms.ListView();
			this.ColumnHeader1 = new System.Windows.Forms.ColumnHeader();
			this.ColumnHeader4 = new System.Windows.Forms.ColumnHeader();
			this.ColumnHeader5 = new System.Windows.Forms.ColumnHeader();
			this.ToolStripMain = new System.Windows.Forms.ToolStrip();
			this.ToolStripLabelMsgCount = new System.Windows.Forms.ToolStripLabel();
			this.ToolStripSeparatorMessageCount = new System.Windows.Forms.ToolStripSeparator();
			this.ToolStripButtonHideDetails = new System.Windows.Forms.ToolStripButton();
			this.ToolStripButtonShowDetails = new System.Windows.Forms.ToolStripButton();
			this.ToolStripButtonClearMessages = new System.Windows.Forms.ToolStripButton();
			this.ToolStripDropDownButtonFilter = new System.Windows.Forms.ToolStripDropDownButton();
			this.InfoToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.ErrorToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.WarningToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.DebugToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.SuccessToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.ToolStripSeparatorLastMessage = new System.Windows.Forms.ToolStripSeparator();
			this.ToolStripLabelTollbarMessage = new SeldaRio.Forms.ToolStripAutoElipsisLabel();
			this.MessageCountColorHighlighter = new SeldaRio.Forms.ToolStripItemTextChangedColorHighlighter();
			this.MessagesText = new SeldaRio.Localization.LocalizedText();
			this.ToolStripMain.SuspendLayout();
			this.SuspendLayout();
			//
			//ListViewDetailMessages
			//
			this.ListViewDetailMessages.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
				this.ColumnHeader1,
				this.ColumnHeader4,
				this.ColumnHeader5
			});
			resources.ApplyResources(this.ListViewDetailMessages, "ListViewDetailMessages");
			this.ListViewDetailMessages.FullRowSelect = true;
			this.ListViewDetailMessages.HideSelection = false;
			this.ListViewDetailMessages.Name = "ListViewDetailMessages";
			this.ListViewDetailMessages.UseCompatibleStateImageBehavior = false;
			this.ListViewDetailMessages.View = System.Windows.Forms.View.Details;
			this.ListViewDetailMessages.VirtualMode = true;
			//
			//ColumnHeader1
			//
			resources.ApplyResources(this.ColumnHeader1, "ColumnHeader1");
			//
			//ColumnHeader4
			//
			resources.ApplyResources(this.ColumnHeader4, "ColumnHeader4");
			//
			//ColumnHeader5
			//
			resources.ApplyResources(this.ColumnHeader5, "ColumnHeader5");
			//
			//ToolStripMain
			//
			this.ToolStripMain.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
			this.ToolStripMain.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
				this.ToolStripLabelMsgCount,
				this.ToolStripSeparatorMessageCount,
				this.ToolStripButtonHideDetails,
				this.ToolStripButtonShowDetails,
				this.ToolStripButtonClearMessages,
				this.ToolStripDropDownButtonFilter,
				this.ToolStripSeparatorLastMessage,
				this.ToolStripLabelTollbarMessage
			});
			resources.ApplyResources(this.ToolStripMain, "ToolStripMain");
			this.ToolStripMain.MaximumSize = new System.Drawing.Size(0, 25);
			this.ToolStripMain.Name = "ToolStripMain";
			//
			//ToolStripLabelMsgCount
			//
			this.ToolStripLabelMsgCount.ForeColor = System.Drawing.SystemColors.ControlText;
			this.ToolStripLabelMsgCount.Name = "ToolStripLabelMsgCount";
			this.ToolStripLabelMsgCount.Overflow = System.Windows.Forms.ToolStripItemOverflow.Never;
			resources.ApplyResources(this.ToolStripLabelMsgCount, "ToolStripLabelMsgCount");
			//
			//ToolStripSeparatorMessageCount
			//
			this.ToolStripSeparatorMessageCount.Name = "ToolStripSeparatorMessageCount";
			this.ToolStripSeparatorMessageCount.Overflow = System.Windows.Forms.ToolStripItemOverflow.Never;
			resources.ApplyResources(this.ToolStripSeparatorMessageCount, "ToolStripSeparatorMessageCount");
			//
			//ToolStripButtonHideDetails
			//
			resources.ApplyResources(this.ToolStripButtonHideDetails, "ToolStripButtonHideDetails");
			this.ToolStripButtonHideDetails.Name = "ToolStripButtonHideDetails";
			this.ToolStripButtonHideDetails.Overflow = System.Windows.Forms.ToolStripItemOverflow.Never;
			//
			//ToolStripButtonShowDetails
			//
			resources.ApplyResources(this.ToolStripButtonShowDetails, "ToolStripButtonShowDetails");
			this.ToolStripButtonShowDetails.Name = "ToolStripButtonShowDetails";
			this.ToolStripButtonShowDetails.Overflow = System.Windows.Forms.ToolStripItemOverflow.Never;
			//
			//ToolStripButtonClearMessages
			//
			resources.ApplyResources(this.ToolStripButtonClearMessages, "ToolStripButtonClearMessages");
			this.ToolStripButtonClearMessages.Name = "ToolStripButtonClearMessages";
			//
			//ToolStripDropDownButtonFilter
			//
			this.ToolStripDropDownButtonFilter.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
				this.InfoToolStripMenuItem,
				this.ErrorToolStripMenuItem,
				this.WarningToolStripMenuItem,
				this.DebugToolStripMenuItem,
				this.SuccessToolStripMenuItem
			});
			resources.ApplyResources(this.ToolStripDropDownButtonFilter, "ToolStripDropDownButtonFilter");
			this.ToolStripDropDownButtonFilter.Name = "ToolStripDropDownButtonFilter";
			//
			//InfoToolStripMenuItem
			//
			this.InfoToolStripMenuItem.Checked = true;
			this.InfoToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked;
			this.InfoToolStripMenuItem.Name = "InfoToolStripMenuItem";
			resources.ApplyResources(this.InfoToolStripMenuItem, "InfoToolStripMenuItem");
			//
			//ErrorToolStripMenuItem
			//
			this.ErrorToolStripMenuItem.Checked = true;
			this.ErrorToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked;
			this.ErrorToolStripMenuItem.Name = "ErrorToolStripMenuItem";
			resources.ApplyResources(this.ErrorToolStripMenuItem, "ErrorToolStripMenuItem");
			//
			//WarningToolStripMenuItem
			//
			this.WarningToolStripMenuItem.Checked = true;
			this.WarningToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked;
			this.WarningToolStripMenuItem.Name = "WarningToolStripMenuItem";
			resources.ApplyResources(this.WarningToolStripMenuItem, "WarningToolStripMenuItem");
			//
			//DebugToolStripMenuItem
			//
			this.DebugToolStripMenuItem.Checked = true;
			this.DebugToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked;
			this.DebugToolStripMenuItem.Name = "DebugToolStripMenuItem";
			resources.ApplyResources(this.DebugToolStripMenuItem, "DebugToolStripMenuItem");
			//
			//SuccessToolStripMenuItem
			//
			this.SuccessToolStripMenuItem.Checked = true;
			this.SuccessToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked;
			this.SuccessToolStripMenuItem.Name = "SuccessToolStripMenuItem";
			resources.ApplyResources(this.SuccessToolStripMenuItem, "SuccessToolStripMenuItem");
			//
			//ToolStripSeparatorLastMessage
			//
			this.ToolStripSeparatorLastMessage.Name = "ToolStripSeparatorLastMessage";
			this.ToolStripSeparatorLastMessage.Overflow = System.Windows.Forms.ToolStripItemOverflow.Never;
			resources.ApplyResources(this.ToolStripSeparatorLastMessage, "ToolStripSeparatorLastMessage");
			//
			//ToolStripLabelTollbarMessage
			//
			resources.ApplyResources(this.ToolStripLabelTollbarMessage, "ToolStripLabelLastMessage");
			this.ToolStripLabelTollbarMessage.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
			this.ToolStripLabelTollbarMessage.DoubleClickEnabled = true;
			this.ToolStripLabelTollbarMessage.ForeColor = System.Drawing.SystemColors.ControlText;
			this.ToolStripLabelTollbarMessage.Name = "ToolStripLabelLastMessage";
			this.ToolStripLabelTollbarMessage.Overflow = System.Windows.Forms.ToolStripItemOverflow.Never;
			this.ToolStripLabelTollbarMessage.Spring = true;
			//
			//MessageCountColorHighlighter
			//
			this.MessageCountColorHighlighter.Control = this.ToolStripLabelMsgCount;
			this.MessageCountColorHighlighter.HighlightColor = System.Drawing.Color.Red;
			this.MessageCountColorHighlighter.HighlightTime = System.TimeSpan.Parse("00:00:00.5000000");
			//
			//MessagesText
			//
			resources.ApplyResources(this.MessagesText, "MessagesText");
			//
			//MessageLogView
			//
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.ListViewDetailMessages);
			this.Controls.Add(this.ToolStripMain);
			this.Name = "MessageLogView";
			this.ToolStripMain.ResumeLayout(false);
			this.ToolStripMain.PerformLayout();
			this.ResumeLayout(false);
			this.PerformLayout();
		}
		
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private ListView _ListViewDetailMessages;

		internal virtual ListView ListViewDetailMessages {
			get { return _ListViewDetailMessages; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				System.Windows.Forms.RetrieveVirtualItemEventHandler __ListViewConsole_Handler = new RetrieveVirtualItemEventHandler(this.ListViewConsole_RetrieveVirtualItem);
				EventHandler __DoubleClick_Handler = new EventHandler(this.ListViewConsole_DoubleClick);
				if (_ListViewDetailMessages != null) {
					_ListViewDetailMessages.DoubleClick -= __DoubleClick_Handler;
					_ListViewDetailMessages.RetrieveVirtualItem -= __ListViewConsole_Handler;
				}
				_ListViewDetailMessages = value;
				if (_ListViewDetailMessages != null) {
					_ListViewDetailMessages.DoubleClick += __DoubleClick_Handler;
					_ListViewDetailMessages.RetrieveVirtualItem += __ListViewConsole_Handler;
				}
			}
		}
		
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private ColumnHeader _ColumnHeader1;

		internal virtual ColumnHeader ColumnHeader1 {
			get { return _ColumnHeader1; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _ColumnHeader1 = value; }
		}
		
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private ToolStrip _ToolStripMain;

		internal virtual ToolStrip ToolStripMain {
			get { return _ToolStripMain; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _ToolStripMain = value; }
		}
		
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private ToolStripButton _ToolStripButtonClearMessages;

		internal virtual ToolStripButton ToolStripButtonClearMessages {
			get { return _ToolStripButtonClearMessages; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				EventHandler __Click_Handler = new EventHandler(this.ToolStripButtonClearMessages_Click);
				if (_ToolStripButtonClearMessages != null) {
					_ToolStripButtonClearMessages.Click -= __Click_Handler;
				}
				_ToolStripButtonClearMessages = value;
				if (_ToolStripButtonClearMessages != null) {
					_ToolStripButtonClearMessages.Click += __Click_Handler;
				}
			}
		}
		
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private ColumnHeader _ColumnHeader4;

		internal virtual ColumnHeader ColumnHeader4 {
			get { return _ColumnHeader4; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _ColumnHeader4 = value; }
		}
		
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private ColumnHeader _ColumnHeader5;

		internal virtual ColumnHeader ColumnHeader5 {
			get { return _ColumnHeader5; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _ColumnHeader5 = value; }
		}
		
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private ToolStripItemTextChangedColorHighlighter _MessageCountColorHighlighter;

		internal virtual ToolStripItemTextChangedColorHighlighter MessageCountColorHighlighter {
			get { return _MessageCountColorHighlighter; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _MessageCountColorHighlighter = value; }
		}
		
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private SeldaRio.Localization.LocalizedText _MessagesText;

		internal virtual SeldaRio.Localization.LocalizedText MessagesText {
			get { return _MessagesText; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _MessagesText = value; }
		}
		
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private ToolStripDropDownButton _ToolStripDropDownButtonFilter;

		internal virtual ToolStripDropDownButton ToolStripDropDownButtonFilter {
			get { return _ToolStripDropDownButtonFilter; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _ToolStripDropDownButtonFilter = value; }
		}
		
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private ToolStripMenuItem _InfoToolStripMenuItem;

		internal virtual ToolStripMenuItem InfoToolStripMenuItem {
			get { return _InfoToolStripMenuItem; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				EventHandler __Click_Handler = new EventHandler(this.InfoToolStripMenuItem_Click);
				if (_InfoToolStripMenuItem != null) {
					_InfoToolStripMenuItem.Click -= __Click_Handler;
				}
				_InfoToolStripMenuItem = value;
				if (_InfoToolStripMenuItem != null) {
					_InfoToolStripMenuItem.Click += __Click_Handler;
				}
			}
		}
		
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private ToolStripMenuItem _ErrorToolStripMenuItem;

		internal virtual ToolStripMenuItem ErrorToolStripMenuItem {
			get { return _ErrorToolStripMenuItem; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				EventHandler __Click_Handler = new EventHandler(this.ErrorToolStripMenuItem_Click);
				if (_ErrorToolStripMenuItem != null) {
					_ErrorToolStripMenuItem.Click -= __Click_Handler;
				}
				_ErrorToolStripMenuItem = value;
				if (_ErrorToolStripMenuItem != null) {
					_ErrorToolStripMenuItem.Click += __Click_Handler;
				}
			}
		}
		
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private ToolStripMenuItem _WarningToolStripMenuItem;

		internal virtual ToolStripMenuItem WarningToolStripMenuItem {
			get { return _WarningToolStripMenuItem; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				EventHandler __Click_Handler = new EventHandler(this.WarningToolStripMenuItem_Click);
				if (_WarningToolStripMenuItem != null) {
					_WarningToolStripMenuItem.Click -= __Click_Handler;
				}
				_WarningToolStripMenuItem = value;
				if (_WarningToolStripMenuItem != null) {
					_WarningToolStripMenuItem.Click += __Click_Handler;
				}
			}
		}
		
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private ToolStripMenuItem _DebugToolStripMenuItem;

		internal virtual ToolStripMenuItem DebugToolStripMenuItem {
			get { return _DebugToolStripMenuItem; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				EventHandler __Click_Handler = new EventHandler(this.DebugToolStripMenuItem_Click);
				if (_DebugToolStripMenuItem != null) {
					_DebugToolStripMenuItem.Click -= __Click_Handler;
				}
				_DebugToolStripMenuItem = value;
				if (_DebugToolStripMenuItem != null) {
					_DebugToolStripMenuItem.Click += __Click_Handler;
				}
			}
		}
		
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private ToolStripMenuItem _SuccessToolStripMenuItem;

		internal virtual ToolStripMenuItem SuccessToolStripMenuItem {
			get { return _SuccessToolStripMenuItem; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				EventHandler __Click_Handler = new EventHandler(this.SuccessToolStripMenuItem_Click);
				if (_SuccessToolStripMenuItem != null) {
					_SuccessToolStripMenuItem.Click -= __Click_Handler;
				}
				_SuccessToolStripMenuItem = value;
				if (_SuccessToolStripMenuItem != null) {
					_SuccessToolStripMenuItem.Click += __Click_Handler;
				}
			}
		}
		
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private ToolStripSeparator _ToolStripSeparatorMessageCount;

		internal virtual ToolStripSeparator ToolStripSeparatorMessageCount {
			get { return _ToolStripSeparatorMessageCount; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _ToolStripSeparatorMessageCount = value; }
		}
		
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private ToolStripButton _ToolStripButtonHideDetails;

		internal virtual ToolStripButton ToolStripButtonHideDetails {
			get { return _ToolStripButtonHideDetails; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				EventHandler __Click_Handler = new EventHandler(this.ToolStripButtonHideDetails_Click);
				if (_ToolStripButtonHideDetails != null) {
					_ToolStripButtonHideDetails.Click -= __Click_Handler;
				}
				_ToolStripButtonHideDetails = value;
				if (_ToolStripButtonHideDetails != null) {
					_ToolStripButtonHideDetails.Click += __Click_Handler;
				}
			}
		}
		
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private ToolStripButton _ToolStripButtonShowDetails;

		internal virtual ToolStripButton ToolStripButtonShowDetails {
			get { return _ToolStripButtonShowDetails; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				EventHandler __Click_Handler = new EventHandler(this.ToolStripButtonShowDetails_Click);
				if (_ToolStripButtonShowDetails != null) {
					_ToolStripButtonShowDetails.Click -= __Click_Handler;
				}
				_ToolStripButtonShowDetails = value;
				if (_ToolStripButtonShowDetails != null) {
					_ToolStripButtonShowDetails.Click += __Click_Handler;
				}
			}
		}
		
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private ToolStripLabel _ToolStripLabelMsgCount;

		internal virtual ToolStripLabel ToolStripLabelMsgCount {
			get { return _ToolStripLabelMsgCount; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _ToolStripLabelMsgCount = value; }
		}
		
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private ToolStripAutoElipsisLabel _ToolStripLabelTollbarMessage;

		internal virtual ToolStripAutoElipsisLabel ToolStripLabelTollbarMessage {
			get { return _ToolStripLabelTollbarMessage; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				EventHandler __DoubleClick_Handler = new EventHandler(this.ToolStripLabelLastMessage_DoubleClick);
				if (_ToolStripLabelTollbarMessage != null) {
					_ToolStripLabelTollbarMessage.DoubleClick -= __DoubleClick_Handler;
				}
				_ToolStripLabelTollbarMessage = value;
				if (_ToolStripLabelTollbarMessage != null) {
					_ToolStripLabelTollbarMessage.DoubleClick += __DoubleClick_Handler;
				}
			}
		}
		
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private ToolStripSeparator _ToolStripSeparatorLastMessage;

		internal virtual ToolStripSeparator ToolStripSeparatorLastMessage {
			get { return _ToolStripSeparatorLastMessage; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _ToolStripSeparatorLastMessage = value; }
		}
	}
}
