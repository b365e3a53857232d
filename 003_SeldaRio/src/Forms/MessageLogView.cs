/*
 * Keeps a log of messages in a virtual-mode list with a toolbar above it, filtering by event type
 * and trimming the oldest entries past a maximum count. Every message goes into _Messages, and
 * those passing IsItemVisible also go into _VisibleMessages, which the list view reads by index
 * through RetrieveVirtualItem. Entry points that touch controls re-post themselves with
 * BeginInvoke when called off the UI thread. When both lists are locked together, _Messages is
 * locked first, then _VisibleMessages. ShowDetails and HideDetails collapse the control to its
 * toolbar and restore it, resizing an enclosing SplitContainer or ancestor, and
 * RefreshToolbarControls switches the buttons and last-message label to match.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using SeldaRio.Localization;

namespace SeldaRio.Forms
{
	/// <summary>
	///   This control holdes a list oft logmessages
	/// </summary>
	/// <remarks> </remarks>
	public partial class MessageLogView
	{

		#region "Constructor"

		/// <summary>
		///   Initializes all objects and components
		/// </summary>
		/// <remarks> </remarks>
		public MessageLogView() {
			// Fields are set before InitializeComponent so that anything the designer code
			// triggers already sees defaults; the filter is assigned through its property so its
			// PropertyChanged handler is attached.
			_ErrorColor = Color.Salmon;
			_SuccessColor = Color.LightGreen;
			_InfoColor = Color.White;
			_WarningColor = Color.Gold;
			_DebugColor = Color.LightBlue;

			_ToolbarErrorColor = Color.Red;
			_ToolbarSuccessColor = Color.Green;
			_ToolbarInfoColor = Color.Black;
			_ToolbarWarningColor = Color.Yellow;
			_ToolbarDebugColor = Color.Blue;

			_MessageFilterOptions = new MessageLogViewFilter();


			_Messages = new List<MessageLogViewEvent>();
			_VisibleMessages = new List<MessageLogViewEvent>();

			_ShowHideControlVisible = false;
			_ToolbarMessageVisible = false;
			_ShowTimeStampInToolbar = false;
			_FilterOptionsControlVisible = true;
			_ClearMessagesControlVisible = true;
			_MaxMessageCount = 10_000;
			_ListViewHeightSave = 150;

			// ClearMessagesNoEvent and RefreshToolbarControls must run after this call, since both
			// read controls that only exist once InitializeComponent has created them.
			InitializeComponent();

			// UICultureChanger is subscribed here and released on Disposed, so a disposed view no
			// longer receives culture changes.
			UICultureChanger.UICultureChanged += this.UICultureChanged;
			this.Disposed += (disposedSender, disposedArgs) => UICultureChanger.UICultureChanged -= this.UICultureChanged;

			ClearMessagesNoEvent();
			RefreshToolbarControls();
		}
		#endregion

		#region "Private Methods"

		/// <summary>
		/// Single-message path: marshals to the UI thread, stores the message, refreshes list and
		/// toolbar, then trims to MaxMessageCount, so a new message can push out the oldest.
		/// </summary>
		private void AddLogMessage(MessageLogViewEvent message) {
			if (base.InvokeRequired) {
				base.BeginInvoke(new LogMessageDelegate(AddLogMessage), message);
			} else {
				// Pads the message with empty subitems for i from its current subitem count up to
				// Columns.Count inclusive; with 1 subitem and 3 columns, i runs 1..3 and adds 3,
				// giving 4.
				int startid = message.SubItems.Count;
				for (int i = startid, loopTo = Columns.Count; i <= loopTo; i++) {
					message.SubItems.Add("");
				}
				lock (_Messages) {
					_Messages.Add(message);
					// Selection is cleared because indices into the virtual list may point at
					// different messages after the list changes.
					ListViewDetailMessages.SelectedIndices.Clear();
				}

				lock (_VisibleMessages) {
					// Visibility is judged by the filter menu items' Checked state at the moment
					// of adding; later filter changes rebuild the list in ReorganizeVisibleItems.
					if (IsItemVisible(message)) {
						_VisibleMessages.Add(message);
					}
				}
				ActualizeListView();

				ShowToolbarMessage(message);

				CheckAndLimitMessageCount();
			}
		}

		/// <summary>
		/// Bulk helper for LogMessageRange: same padding and storing as AddLogMessage, but does not
		/// touch list size, toolbar or trimming, and has no thread check, so it relies on its
		/// caller already being on the UI thread.
		/// </summary>
		private void AddLogMessageWithoutShowing(MessageLogViewEvent message) {
			int startid = message.SubItems.Count;
			for (int i = startid, loopTo = Columns.Count; i <= loopTo; i++) {
				message.SubItems.Add("");
			}

			lock (_Messages) {
				_Messages.Add(message);
			}

			if (IsItemVisible(message)) {
				lock (_VisibleMessages) {
					_VisibleMessages.Add(message);
				}
			}
		}

		/// <summary>
		/// A null message blanks the label; a message hidden by the filter is ignored and the
		/// previous toolbar message stays.
		/// </summary>
		private void ShowToolbarMessage(MessageLogViewEvent message) {
			if (base.InvokeRequired) {
				base.BeginInvoke(new LogMessageDelegate(ShowToolbarMessage), message);
			} else {
				if (message is null) {
					ToolStripLabelTollbarMessage.Text = "";
				} else if (IsItemVisible(message)) {
					// The message is remembered even while the toolbar label is off, so
					// UICultureChanged can show it again later.
					_ToolbarMessage = message;
					if (_ToolbarMessageVisible) {
						Color textColor;
						switch (message.EventType) {
							case MessageLogViewEvent.EnumEventType.Error:
								textColor = ToolbarErrorColor;
								break;
							case MessageLogViewEvent.EnumEventType.Success:
								textColor = ToolbarSuccessColor;
								break;
							case MessageLogViewEvent.EnumEventType.Info:
								textColor = ToolbarInfoColor;
								break;
							case MessageLogViewEvent.EnumEventType.Debug:
								textColor = ToolbarDebugColor;
								break;
							case MessageLogViewEvent.EnumEventType.Warning:
								textColor = ToolbarWarningColor;
								break;
							default:
								textColor = Color.Black;
								break;
						}
						// With ShowTimeStampInToolbar on, the text becomes the timestamp's default
						// string, a space, then the message text.
						string timeStamp = ShowTimeStampInToolbar ? _ToolbarMessage.TimeStanp.ToString() + " " : "";
						ToolStripLabelTollbarMessage.Text = timeStamp + _ToolbarMessage.Text;
						ToolStripLabelTollbarMessage.ForeColor = textColor;
					}
				}
			}

		}

		/// <summary>
		/// Syncs the virtual list size and count label with _VisibleMessages and scrolls to the
		/// newest entry.
		/// </summary>
		private void ActualizeListView() {
			if (base.InvokeRequired) {
				this.BeginInvoke(new MethodInvoker(ActualizeListView));
			} else {
				lock (_VisibleMessages) {
					// In virtual mode the list holds no items; VirtualListSize decides how many
					// indices RetrieveVirtualItem will be asked for.
					ListViewDetailMessages.VirtualListSize = _VisibleMessages.Count;
					if (_VisibleMessages.Count > 0) {
						// The guard skips EnsureVisible on an empty list, where index -1 would be
						// invalid.
						ListViewDetailMessages.EnsureVisible(_VisibleMessages.Count - 1);
					}
					ToolStripLabelMsgCount.Text = _VisibleMessages.Count.ToString() + " " + MessagesText.ToString();
				}
			}

		}

		#endregion

		#region "Public Methods"

		/// <summary>
		///   Clears the message list without signalling an event
		/// </summary>
		/// <remarks> </remarks>
		public void ClearMessagesNoEvent() {
			// Both locks are nested in the _Messages-then-_VisibleMessages order shared with
			// CheckAndLimitMessageCount and ReorganizeVisibleItems.
			lock (_Messages) {
				lock (_VisibleMessages) {
					_Messages.Clear();
					_VisibleMessages.Clear();
					ListViewDetailMessages.VirtualListSize = _VisibleMessages.Count;
					ToolStripLabelMsgCount.Text = _VisibleMessages.Count.ToString() + " " + MessagesText.ToString();
					ToolStripLabelTollbarMessage.Text = "";
					_ToolbarMessage = null;
				}
			}
		}

		/// <summary>
		/// Raises BeforeMessageLogCleared first; any handler setting Cancel stops the clear and
		/// AfterMessageLogCleared is not raised.
		/// </summary>
		public void ClearMessages() {
			var args = new System.ComponentModel.CancelEventArgs();
			EventHandler<System.ComponentModel.CancelEventArgs> handler = BeforeMessageLogCleared;
			if (handler is not null) {
				handler(this, args);
			}
			if (args.Cancel) {
				return;
			}
			ClearMessagesNoEvent();
			EventHandler handler2 = AfterMessageLogCleared;
			if (handler2 is not null) {
				handler2(this, new EventArgs());
			}
		}

		/// <summary>
		/// Drops the oldest messages beyond MaxMessageCount; with a limit of 10,000 and 10,003
		/// stored, RemoveRange(0, 3) removes the first three. A limit of zero empties the log.
		/// </summary>
		private void CheckAndLimitMessageCount() {
			lock (_Messages) {
				if (_Messages.Count > MaxMessageCount) {
					_Messages.RemoveRange(0, _Messages.Count - MaxMessageCount);
					lock (_VisibleMessages) {
						// The visible list is rebuilt from scratch instead of removing matching
						// entries, keeping it in the same order as _Messages.
						_VisibleMessages.Clear();
						foreach (var item in _Messages) {
							if (IsItemVisible(item)) {
								_VisibleMessages.Add(item);
							}
						}
					}
					ActualizeListView();
				}
			}
		}

		/// <summary>
		/// The filter and clear buttons show only while details are visible, and the last-message
		/// label only while they are hidden, so the toolbar shows either list tools or the latest
		/// message.
		/// </summary>
		private void RefreshToolbarControls() {
			if (!_ShowHideControlVisible) {
				ToolStripButtonHideDetails.Visible = false;
				ToolStripButtonShowDetails.Visible = false;
			} else {
				ToolStripButtonHideDetails.Visible = DetailsVisible;
				ToolStripButtonShowDetails.Visible = !DetailsVisible;
			}
			ToolStripDropDownButtonFilter.Visible = FilterOptionsControlVisible & DetailsVisible;
			ToolStripButtonClearMessages.Visible = ClearMessagesControlVisible & DetailsVisible;

			ToolStripLabelTollbarMessage.Visible = ToolbarMessageVisible & !DetailsVisible;

			// The separator follows the label so it never stands alone at the end of the toolbar.
			ToolStripSeparatorLastMessage.Visible = ToolStripLabelTollbarMessage.Visible;
		}

		/// <summary>
		/// Walks up the parent chain while each control is docked Fill, returning the first control
		/// not docked Fill, or the topmost control when no such one is found; that control is the
		/// one whose size really changes.
		/// </summary>
		private Control GetTopLevelControlWithoutFill(Control control) {
			Control resultControl = control;

			while (resultControl.Parent is not null && resultControl.Dock == DockStyle.Fill) {
				resultControl = resultControl.Parent;
			}

			return resultControl;
		}

		/// <summary>
		///   Shows the Message details, if they are not already visible
		/// </summary>
		/// <remarks> </remarks>
		public void ShowDetails() {
			if (DetailsVisible) {
				// Details are already visible
			} else {
				ListViewDetailMessages.Visible = true;
				// A saved height below 30 is treated as unusable and replaced by the default 150.
				if (_ListViewHeightSave < 30) {
					_ListViewHeightSave = 150;
				}

				if (this.Dock == DockStyle.Fill) {
					Control splitterSettingControl = GetTopLevelControlWithoutFill(this);
					if (splitterSettingControl is SplitterPanel) {
						// Only a horizontal SplitContainer is adjusted; in a vertical one, or any
						// other SplitterPanel parent, the sizes are left unchanged.
						if (splitterSettingControl.Parent is SplitContainer splitContainter && splitContainter.Orientation == Orientation.Horizontal) {
							Height = ToolStripMain.Height;

							// Moves the splitter up to leave room for toolbar and list: with a
							// container of 400, a toolbar of 25 and a saved height of 150, the
							// distance is 400-25-150-4 = 221, clamped at 0 for small containers.
							splitContainter.SplitterDistance = Math.Max(splitContainter.Height - ToolStripMain.Height - _ListViewHeightSave - 4, 0);
						}
					} else {
						// When not inside a SplitterPanel, the nearest control not docked Fill is
						// grown by the saved list height.
						splitterSettingControl.Height += _ListViewHeightSave;
					}
				} else {
					Height = ToolStripMain.Height + _ListViewHeightSave;
				}

				RefreshToolbarControls();
			}
		}

		/// <summary>
		///   Hides the Message details, if tehy are visible
		/// </summary>
		/// <remarks> </remarks>
		public void HideDetails() {
			if (!DetailsVisible) {
				// Details are already Hidden
			} else {
				ListViewDetailMessages.Visible = false;
				// The current list height is saved so ShowDetails can restore it.
				_ListViewHeightSave = ListViewDetailMessages.Height;

				if (this.Dock == DockStyle.Fill) {
					Control splitterSettingControl = GetTopLevelControlWithoutFill(this);
					if (splitterSettingControl is SplitterPanel) {
						if (splitterSettingControl.Parent is SplitContainer splitContainer && splitContainer.Orientation == Orientation.Horizontal) {
							Height = ToolStripMain.Height;

							// Moves the splitter so only the toolbar remains below it: with a
							// container of 400, toolbar 25 and splitter width 4, the distance
							// becomes 400-25-4-1 = 370.
							splitContainer.SplitterDistance = splitContainer.Height - ToolStripMain.Height - splitContainer.SplitterWidth - 1;
						}
					} else {
						splitterSettingControl.Height -= _ListViewHeightSave;
					}
				} else {
					Height = ToolStripMain.Height;
				}

				RefreshToolbarControls();
			}
		}


		/// <summary>
		/// Main entry for a single message: colours the row by event type, then hands it to
		/// AddLogMessage; unknown types keep their existing BackColor.
		/// </summary>
		public void LogMessage(MessageLogViewEvent message) {
			if (base.InvokeRequired) {
				base.BeginInvoke(new LogMessageDelegate(LogMessage), message);
			} else {
				switch (message.EventType) {
					case MessageLogViewEvent.EnumEventType.Error:
						message.BackColor = ErrorColor;
						break;
					case MessageLogViewEvent.EnumEventType.Success:
						message.BackColor = SuccessColor;
						break;
					case MessageLogViewEvent.EnumEventType.Info:
						message.BackColor = InfoColor;
						break;
					case MessageLogViewEvent.EnumEventType.Debug:
						message.BackColor = DebugColor;
						break;
					case MessageLogViewEvent.EnumEventType.Warning:
						message.BackColor = WarningColor;
						break;
					default:
						break;
				}
				AddLogMessage(message);
			}
		}

		/// <summary>
		/// Adds all but the last message quietly, then sends the last through LogMessage so the
		/// list, toolbar and trimming refresh once for the whole batch; an empty list returns early
		/// and a single message skips the loop.
		/// </summary>
		public void LogMessageRange(IList<MessageLogViewEvent> messages) {
			if (base.InvokeRequired) {
				// The list is wrapped in an object array so BeginInvoke passes it as one argument
				// rather than spreading it.
				base.BeginInvoke(new LogMessagesDelegate(LogMessageRange), new object[] { messages });
				return;
			}
			if (messages.Count <= 0) {
				return;
			}

			// The loop runs i from 0 to Count-2; with 3 messages it handles indices 0 and 1,
			// leaving index 2 for LogMessage.
			for (int i = 0, loopTo = messages.Count - 2; i <= loopTo; i++) {
				MessageLogViewEvent message = messages[i];
				switch (message.EventType) {
					case MessageLogViewEvent.EnumEventType.Error:
						message.BackColor = ErrorColor;
						break;
					case MessageLogViewEvent.EnumEventType.Success:
						message.BackColor = SuccessColor;
						break;
					case MessageLogViewEvent.EnumEventType.Info:
						message.BackColor = InfoColor;
						break;
					case MessageLogViewEvent.EnumEventType.Debug:
						message.BackColor = DebugColor;
						break;
					case MessageLogViewEvent.EnumEventType.Warning:
						message.BackColor = WarningColor;
						break;
					default:
						break;
				}
				AddLogMessageWithoutShowing(message);
			}
			LogMessage(messages[messages.Count - 1]);
		}

		public void LogMessage(string message) => LogMessage(new MessageLogViewEvent(message, MessageLogViewEvent.EnumEventType.Info));

		public void LogMessage(string message, MessageLogViewEvent.EnumEventType eventType) => LogMessage(new MessageLogViewEvent(message, eventType));

		public void LogMessage(Exception error) => LogMessage(new MessageLogViewError(error));

		public void LogMessage(string message, Exception error) => LogMessage(new MessageLogViewError(message, error));

		#endregion

		#region "Event Methods"

		private void UICultureChanged(object sender, UICultureChangedEventArgs e) {
			// The count comes from the list view's Items.Count, which in virtual mode follows
			// VirtualListSize, and is relabelled with the text for the new culture.
			ToolStripLabelMsgCount.Text = ListViewDetailMessages.Items.Count.ToString() + " " + MessagesText.ToString();
			RefreshToolbarControls();
			ShowToolbarMessage(_ToolbarMessage);
		}

		private void ToolStripButtonClearMessages_Click(object sender, EventArgs e) => ClearMessages();

		private void ToolStripButtonHideDetails_Click(object sender, EventArgs e) => HideDetails();

		private void ToolStripButtonShowDetails_Click(object sender, EventArgs e) => ShowDetails();

		private void ToolStripLabelLastMessage_DoubleClick(object sender, EventArgs e) {
			if (_ToolbarMessage is not null) {
				var dlg = new MessageLogViewDetailDialog();
				dlg.ShowDialog(_ToolbarMessage);
			}
		}

		private void ListViewConsole_DoubleClick(object sender, EventArgs e) {
			if (ListViewDetailMessages.SelectedIndices.Count > 0) {
				// The selected index maps directly into _VisibleMessages, because the list view
				// shows exactly that list in order.
				var item = _VisibleMessages[ListViewDetailMessages.SelectedIndices[0]];
				//try to execute the standard action. If it is not executed, show the detail dialog
				if (!item.DoExecuteAction()) {
					var dlg = new MessageLogViewDetailDialog();
					dlg.ShowDialog(item);
				}
			}
		}

		/// <summary>
		/// Copies the filter options onto the menu items' check marks; IsItemVisible reads those
		/// check marks, not the filter object.
		/// </summary>
		private void RefreshFilterView() {
			InfoToolStripMenuItem.Checked = MessageFilterOptions.InfoVisible;
			DebugToolStripMenuItem.Checked = MessageFilterOptions.DebugVisible;
			ErrorToolStripMenuItem.Checked = MessageFilterOptions.ErrorVisible;
			WarningToolStripMenuItem.Checked = MessageFilterOptions.WarningVisible;
			SuccessToolStripMenuItem.Checked = MessageFilterOptions.SuccessVisible;
		}

		/// <summary>
		/// Menu clicks only flip the filter option; the check marks and the visible list are
		/// updated through _MessageFilterOptions_PropertyChanged.
		/// </summary>
		private void InfoToolStripMenuItem_Click(object sender, EventArgs e) => MessageFilterOptions.InfoVisible = !MessageFilterOptions.InfoVisible;

		private void DebugToolStripMenuItem_Click(object sender, EventArgs e) => MessageFilterOptions.DebugVisible = !MessageFilterOptions.DebugVisible;

		private void ErrorToolStripMenuItem_Click(object sender, EventArgs e) => MessageFilterOptions.ErrorVisible = !MessageFilterOptions.ErrorVisible;

		private void WarningToolStripMenuItem_Click(object sender, EventArgs e) => MessageFilterOptions.WarningVisible = !MessageFilterOptions.WarningVisible;

		private void SuccessToolStripMenuItem_Click(object sender, EventArgs e) => MessageFilterOptions.SuccessVisible = !MessageFilterOptions.SuccessVisible;

		private void _MessageFilterOptions_PropertyChanged(object sender, PropertyChangedEventArgs e) {
			// RefreshFilterView has to run first, because ReorganizeVisibleItems decides
			// visibility from the menu check marks it sets.
			RefreshFilterView();
			ReorganizeVisibleItems();
		}

		private void ListViewConsole_RetrieveVirtualItem(object sender, RetrieveVirtualItemEventArgs e) {
			lock (_VisibleMessages) {
				// The stored message itself is handed to the list view as the row, so the colour
				// and subitems set when logging are what appear.
				var item = _VisibleMessages[e.ItemIndex];
				e.Item = item;
			}
		}

		/// <summary>
		/// Rebuilds _VisibleMessages after a filter change by copying all messages and removing
		/// those the filter now hides.
		/// </summary>
		private void ReorganizeVisibleItems() {
			lock (_Messages) {
				lock (_VisibleMessages) {
					var lstNotVisible = new List<MessageLogViewEvent>();
					foreach (var item in _Messages) {
						if (!IsItemVisible(item)) {
							lstNotVisible.Add(item);
						}
					}
					_VisibleMessages.Clear();
					_VisibleMessages.AddRange(_Messages);
					foreach (var notVisibleItem in lstNotVisible) {
						_VisibleMessages.Remove(notVisibleItem);
					}

					ListViewDetailMessages.VirtualListSize = _VisibleMessages.Count;
					ToolStripLabelMsgCount.Text = _VisibleMessages.Count.ToString() + " " + MessagesText.ToString();
				}
			}
		}

		/// <summary>
		/// Types not listed in the switch are always shown.
		/// </summary>
		private bool IsItemVisible(MessageLogViewEvent item) {
			switch (item.EventType) {
				case MessageLogViewEvent.EnumEventType.Error:
					return ErrorToolStripMenuItem.Checked;
				case MessageLogViewEvent.EnumEventType.Success:
					return SuccessToolStripMenuItem.Checked;
				case MessageLogViewEvent.EnumEventType.Info:
					return InfoToolStripMenuItem.Checked;
				case MessageLogViewEvent.EnumEventType.Debug:
					return DebugToolStripMenuItem.Checked;
				case MessageLogViewEvent.EnumEventType.Warning:
					return WarningToolStripMenuItem.Checked;
				default:
					return true;
			}
		}


		#endregion

		#region "Events"

		/// <summary>
		/// Raised by ClearMessages before clearing; setting Cancel on the arguments keeps the
		/// messages.
		/// </summary>
		public event EventHandler<System.ComponentModel.CancelEventArgs> BeforeMessageLogCleared;

		public event EventHandler AfterMessageLogCleared;


		#endregion

		#region Properties

		/// <summary>
		/// Setting this moves the PropertyChanged subscription from the old filter object to the
		/// new one, so only the current filter drives the view.
		/// </summary>
		private MessageLogViewFilter _MessageFilterOptions {
			get => __MessageFilterOptions;

			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				if (__MessageFilterOptions is not null) {
					__MessageFilterOptions.PropertyChanged -= _MessageFilterOptions_PropertyChanged;
				}

				__MessageFilterOptions = value;
				if (__MessageFilterOptions is not null) {
					__MessageFilterOptions.PropertyChanged += _MessageFilterOptions_PropertyChanged;
				}
			}
		}

		private MessageLogViewFilter __MessageFilterOptions;

		#region Colors

		[System.ComponentModel.Category("Message Colors")]
		public Color ErrorColor {
			get => _ErrorColor;

			set => _ErrorColor = value;
		}

		[System.ComponentModel.Category("Message Colors")]
		public Color SuccessColor {
			get => _SuccessColor;
			set => _SuccessColor = value;
		}

		[System.ComponentModel.Category("Message Colors")]
		public Color InfoColor {
			get => _InfoColor;
			set => _InfoColor = value;
		}

		[System.ComponentModel.Category("Message Colors")]
		public Color WarningColor {
			get => _WarningColor;
			set => _WarningColor = value;
		}

		[System.ComponentModel.Category("Message Colors")]
		public Color DebugColor {
			get => _DebugColor;
			set => _DebugColor = value;
		}

		[System.ComponentModel.Category("Message Colors")]
		public Color ToolbarErrorColor {
			get => _ToolbarErrorColor;
			set => _ToolbarErrorColor = value;
		}

		[System.ComponentModel.Category("Message Colors")]
		public Color ToolbarSuccessColor {
			get => _ToolbarSuccessColor;
			set => _ToolbarSuccessColor = value;
		}

		[System.ComponentModel.Category("Message Colors")]
		public Color ToolbarInfoColor {
			get => _ToolbarInfoColor;
			set => _ToolbarInfoColor = value;
		}

		[System.ComponentModel.Category("Message Colors")]
		public Color ToolbarWarningColor {
			get => _ToolbarWarningColor;
			set => _ToolbarWarningColor = value;
		}

		[System.ComponentModel.Category("Message Colors")]
		public Color ToolbarDebugColor {
			get => _ToolbarDebugColor;
			set => _ToolbarDebugColor = value;
		}

		#endregion

		#region Toolbar

		[System.ComponentModel.Category("Toolbar")]
		public bool ToolbarMessageVisible {
			get => _ToolbarMessageVisible;

			// Each of these toolbar setters calls RefreshToolbarControls so the change shows
			// immediately.
			set {
				_ToolbarMessageVisible = value;
				RefreshToolbarControls();
			}
		}

		[System.ComponentModel.Category("Toolbar")]
		public bool MessageCountVisible {
			get => ToolStripLabelMsgCount.Visible;

			// The separator is switched with the count label so the toolbar does not start with a
			// stray separator.
			set {
				ToolStripLabelMsgCount.Visible = value;
				ToolStripSeparatorMessageCount.Visible = value;
			}
		}

		[System.ComponentModel.Category("Toolbar")]
		public bool ShowTimeStampInToolbar {
			get => _ShowTimeStampInToolbar;

			set => _ShowTimeStampInToolbar = value;
		}

		[System.ComponentModel.Category("Toolbar")]
		public bool ShowHideControlVisible {
			get => _ShowHideControlVisible;

			set {
				_ShowHideControlVisible = value;
				RefreshToolbarControls();
			}
		}

		[System.ComponentModel.Category("Toolbar")]
		public bool ToolbarVisible {
			get => ToolStripMain.Visible;

			set => ToolStripMain.Visible = value;
		}

		[System.ComponentModel.Category("Toolbar")]
		public bool ClearMessagesControlVisible {
			get => _ClearMessagesControlVisible;

			set {
				_ClearMessagesControlVisible = value;
				RefreshToolbarControls();
			}
		}

		[System.ComponentModel.Category("Toolbar")]
		public bool FilterOptionsControlVisible {
			get => _FilterOptionsControlVisible;

			set {
				_FilterOptionsControlVisible = value;
				RefreshToolbarControls();
			}
		}

		#endregion

		#region Hiding Designer properties

		/// <summary>
		/// Redeclared as private to hide these inherited members from code that uses this type;
		/// they still forward to the base values.
		/// </summary>
		private new bool AutoScroll {
			get => base.AutoScroll;

			set => base.AutoScroll = value;
		}

		private new Point AutoScrollOffset {
			get => base.AutoScrollOffset;

			set => base.AutoScrollOffset = value;
		}

		private new bool AutoSize {
			get => base.AutoSize;

			set => base.AutoSize = value;
		}

		private new Image BackgroundImage {
			get => base.BackgroundImage;

			set => base.BackgroundImage = value;
		}

		private new ImageLayout BackgroundImageLayout {
			get => base.BackgroundImageLayout;

			set => base.BackgroundImageLayout = value;
		}

		#endregion

		#region Detail View

		/// <summary>
		///   Gets all messages, which are enqued to this logger
		/// </summary>
		/// <value> </value>
		/// <returns> </returns>
		/// <remarks> </remarks>
		[System.ComponentModel.Browsable(false)]
		[System.ComponentModel.Category("Detail View")]
		[System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
		public ReadOnlyCollection<MessageLogViewEvent> Items => new(_Messages);

		/// <summary>
		///   Gets the columns of the internally used ListView
		/// </summary>
		/// <value></value>
		/// <returns></returns>
		/// <remarks></remarks>
		[System.ComponentModel.Category("Detail View")]
		[System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Content)]
		public ListView.ColumnHeaderCollection Columns => ListViewDetailMessages.Columns;

		/// <summary>
		/// Read-only: the filter object itself is changed, and its PropertyChanged event updates
		/// the view.
		/// </summary>
		[System.ComponentModel.Category("Detail View")]
		public MessageLogViewFilter MessageFilterOptions => _MessageFilterOptions;

		[System.ComponentModel.Category("Detail View")]
		public bool DetailsVisible {
			get => ListViewDetailMessages.Visible;

			// Setting this runs the full resize logic of ShowDetails or HideDetails, not just the
			// list's Visible flag.
			set {
				if (value) {
					ShowDetails();
				} else {
					HideDetails();
				}
			}
		}

		[System.ComponentModel.Category("Detail View")]
		public int DetailViewHeigth {
			// While details are hidden the list's own height is not meaningful, so the saved
			// height used by ShowDetails is read and written instead.
			get {
				return DetailsVisible ? ListViewDetailMessages.Height : _ListViewHeightSave;
			}
			set {
				if (DetailsVisible) {
					ListViewDetailMessages.Height = value;
				} else {
					_ListViewHeightSave = value;
				}
			}
		}

		/// <summary>
		///   Gets or sets the background color.
		/// </summary>
		/// <param name="value">The background color.</param>
		/// <value></value>
		/// <returns>A <see cref="T:System.Drawing.Color"></see> value representing the background color of the message list.</returns>
		public override Color BackColor {
			// The getter reports the list's colour, and the setter changes both control and list
			// so the two stay equal.
			get => ListViewDetailMessages.BackColor;
			set {
				base.BackColor = value;
				ListViewDetailMessages.BackColor = value;
			}
		}

		public override Color ForeColor {
			get => ListViewDetailMessages.ForeColor;
			set {
				base.ForeColor = value;
				ListViewDetailMessages.ForeColor = value;
			}
		}

		[System.ComponentModel.Category("Detail View")]
		public int MaxMessageCount {
			get => _MaxMessageCount;
			// A new limit is applied at once, removing the oldest messages if the log already
			// holds more.
			set {
				_MaxMessageCount = value;

				CheckAndLimitMessageCount();
			}
		}

		#endregion

		#endregion

		#region Private Fields

		/// <summary>
		/// Every logged message in arrival order, oldest first; also used as a lock object.
		/// </summary>
		private List<MessageLogViewEvent> _Messages;

		/// <summary>
		/// The subset of _Messages that passes the filter, in the same order, read by index for the
		/// virtual list; also used as a lock object.
		/// </summary>
		private List<MessageLogViewEvent> _VisibleMessages;

		private Color _ErrorColor;

		private Color _SuccessColor;

		private Color _InfoColor;
		private Color _WarningColor;
		private Color _DebugColor;
		private Color _ToolbarErrorColor;
		private Color _ToolbarSuccessColor;
		private Color _ToolbarInfoColor;
		private Color _ToolbarWarningColor;
		private Color _ToolbarDebugColor;

		/// <summary>
		/// Last message shown or eligible for the toolbar label; null after a clear, and opened in
		/// the detail dialog on double-click.
		/// </summary>
		private MessageLogViewEvent _ToolbarMessage;
		private bool _ShowHideControlVisible;
		private bool _ToolbarMessageVisible;
		private bool _ShowTimeStampInToolbar;

		private bool _FilterOptionsControlVisible;
		private bool _ClearMessagesControlVisible;

		private int _MaxMessageCount;

		/// <summary>
		/// List height kept while details are hidden, restored by ShowDetails and reset to 150 if
		/// below 30.
		/// </summary>
		private int _ListViewHeightSave;

		#endregion

		#region Private Delegates

		/// <summary>
		/// Delegate types let the logging methods re-post themselves to the UI thread through
		/// BeginInvoke.
		/// </summary>
		private delegate void LogMessageDelegate(MessageLogViewEvent message);

		private delegate void LogMessagesDelegate(IList<MessageLogViewEvent> messages);

		#endregion
	}


}
