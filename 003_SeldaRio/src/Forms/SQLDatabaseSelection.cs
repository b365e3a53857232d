/*
 * A Windows Forms user control that lets the user pick a SQL Server instance, a database and a
 * logon method, and exposes the choice as a connection string. Public properties read and write
 * the child controls directly and raise PropertyChanged whenever they change. Control events also
 * raise PropertyChanged, always followed by a "ConnectionString" notice. Server and database lists
 * are filled by worker threads; each worker stores its results in a shared array and then marshals
 * back to the UI thread to fill its combo box. Database enumeration runs against a snapshot of the
 * connection string taken on the UI thread just before the worker starts.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Data.SqlClient;
using System.Diagnostics;
using System.Drawing;
using System.Globalization;
using System.Runtime.CompilerServices;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System.Threading;
using System.Windows.Forms;

namespace SeldaRio.Forms
{
	[DesignerGenerated()]
	public class SQLDatabaseSelection : UserControl, INotifyPropertyChanged
	{
		//UserControl overrides dispose to clean up the component list.
		[DebuggerNonUserCode()]
		protected override void Dispose(bool disposing)
		{
			// The base Dispose runs in the finally block, so the control is torn down even if
			// disposing the component container throws.
			try
			{
				if (disposing && components != null)
				{
					components.Dispose();
				}
			}
			finally
			{
				base.Dispose(disposing);
			}
		}

		//Required by the Windows Form Designer
		private System.ComponentModel.IContainer components;

		//NOTE: The following procedure is required by the Windows Form Designer
		//It can be modified using the Windows Form Designer.  
		//Do not modify it using the code editor.
		[DebuggerStepThrough()]
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SQLDatabaseSelection));
			this.databaseGroupBox = new System.Windows.Forms.GroupBox();
			this.TableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
			this.PictureBoxLoadingDatabases = new System.Windows.Forms.PictureBox();
			this.selectDatabaseComboBox = new System.Windows.Forms.ComboBox();
			this.refreshDatabasesButton = new System.Windows.Forms.Button();
			this.serverLabel = new System.Windows.Forms.Label();
			this.logonGroupBox = new System.Windows.Forms.GroupBox();
			this.loginTableLayoutPanel = new System.Windows.Forms.TableLayoutPanel();
			this.userNameLabel = new System.Windows.Forms.Label();
			this.userNameTextBox = new System.Windows.Forms.TextBox();
			this.passwordLabel = new System.Windows.Forms.Label();
			this.passwordTextBox = new System.Windows.Forms.TextBox();
			this.savePasswordCheckBox = new System.Windows.Forms.CheckBox();
			this.sqlAuthenticationRadioButton = new System.Windows.Forms.RadioButton();
			this.windowsAuthenticationRadioButton = new System.Windows.Forms.RadioButton();
			this.TableLayoutPanelServer = new System.Windows.Forms.TableLayoutPanel();
			this.PictureBoxLoadingServers = new System.Windows.Forms.PictureBox();
			this.serverComboBox = new System.Windows.Forms.ComboBox();
			this.refreshServersButton = new System.Windows.Forms.Button();
			this.databaseGroupBox.SuspendLayout();
			this.TableLayoutPanel1.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)this.PictureBoxLoadingDatabases).BeginInit();
			this.logonGroupBox.SuspendLayout();
			this.loginTableLayoutPanel.SuspendLayout();
			this.TableLayoutPanelServer.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)this.PictureBoxLoadingServers).BeginInit();
			this.SuspendLayout();
			// 
			// databaseGroupBox
			// 
			this.databaseGroupBox.Controls.Add(this.TableLayoutPanel1);
			resources.ApplyResources(this.databaseGroupBox, "databaseGroupBox");
			this.databaseGroupBox.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.databaseGroupBox.Name = "databaseGroupBox";
			this.databaseGroupBox.TabStop = false;
			// 
			// TableLayoutPanel1
			// 
			resources.ApplyResources(this.TableLayoutPanel1, "TableLayoutPanel1");
			this.TableLayoutPanel1.Controls.Add(this.PictureBoxLoadingDatabases, 0, 0);
			this.TableLayoutPanel1.Controls.Add(this.selectDatabaseComboBox, 0, 0);
			this.TableLayoutPanel1.Controls.Add(this.refreshDatabasesButton, 1, 0);
			this.TableLayoutPanel1.Name = "TableLayoutPanel1";
			// 
			// PictureBoxLoadingDatabases
			// 
			resources.ApplyResources(this.PictureBoxLoadingDatabases, "PictureBoxLoadingDatabases");
			this.PictureBoxLoadingDatabases.Name = "PictureBoxLoadingDatabases";
			this.PictureBoxLoadingDatabases.TabStop = false;
			// 
			// selectDatabaseComboBox
			// 
			resources.ApplyResources(this.selectDatabaseComboBox, "selectDatabaseComboBox");
			this.selectDatabaseComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append;
			this.selectDatabaseComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems;
			this.selectDatabaseComboBox.FormattingEnabled = true;
			this.selectDatabaseComboBox.Name = "selectDatabaseComboBox";
			// 
			// refreshDatabasesButton
			// 
			resources.ApplyResources(this.refreshDatabasesButton, "refreshDatabasesButton");
			this.refreshDatabasesButton.Name = "refreshDatabasesButton";
			// 
			// serverLabel
			// 
			resources.ApplyResources(this.serverLabel, "serverLabel");
			this.serverLabel.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.serverLabel.Name = "serverLabel";
			// 
			// logonGroupBox
			// 
			this.logonGroupBox.Controls.Add(this.loginTableLayoutPanel);
			this.logonGroupBox.Controls.Add(this.sqlAuthenticationRadioButton);
			this.logonGroupBox.Controls.Add(this.windowsAuthenticationRadioButton);
			resources.ApplyResources(this.logonGroupBox, "logonGroupBox");
			this.logonGroupBox.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.logonGroupBox.Name = "logonGroupBox";
			this.logonGroupBox.TabStop = false;
			// 
			// loginTableLayoutPanel
			// 
			resources.ApplyResources(this.loginTableLayoutPanel, "loginTableLayoutPanel");
			this.loginTableLayoutPanel.Controls.Add(this.userNameLabel, 0, 0);
			this.loginTableLayoutPanel.Controls.Add(this.userNameTextBox, 1, 0);
			this.loginTableLayoutPanel.Controls.Add(this.passwordLabel, 0, 1);
			this.loginTableLayoutPanel.Controls.Add(this.passwordTextBox, 1, 1);
			this.loginTableLayoutPanel.Controls.Add(this.savePasswordCheckBox, 1, 2);
			this.loginTableLayoutPanel.Name = "loginTableLayoutPanel";
			// 
			// userNameLabel
			// 
			resources.ApplyResources(this.userNameLabel, "userNameLabel");
			this.userNameLabel.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.userNameLabel.Name = "userNameLabel";
			// 
			// userNameTextBox
			// 
			resources.ApplyResources(this.userNameTextBox, "userNameTextBox");
			this.userNameTextBox.Name = "userNameTextBox";
			// 
			// passwordLabel
			// 
			resources.ApplyResources(this.passwordLabel, "passwordLabel");
			this.passwordLabel.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.passwordLabel.Name = "passwordLabel";
			// 
			// passwordTextBox
			// 
			resources.ApplyResources(this.passwordTextBox, "passwordTextBox");
			this.passwordTextBox.Name = "passwordTextBox";
			this.passwordTextBox.UseSystemPasswordChar = true;
			// 
			// savePasswordCheckBox
			// 
			resources.ApplyResources(this.savePasswordCheckBox, "savePasswordCheckBox");
			this.savePasswordCheckBox.Name = "savePasswordCheckBox";
			// 
			// sqlAuthenticationRadioButton
			// 
			resources.ApplyResources(this.sqlAuthenticationRadioButton, "sqlAuthenticationRadioButton");
			this.sqlAuthenticationRadioButton.Name = "sqlAuthenticationRadioButton";
			// 
			// windowsAuthenticationRadioButton
			// 
			resources.ApplyResources(this.windowsAuthenticationRadioButton, "windowsAuthenticationRadioButton");
			this.windowsAuthenticationRadioButton.Checked = true;
			this.windowsAuthenticationRadioButton.Name = "windowsAuthenticationRadioButton";
			this.windowsAuthenticationRadioButton.TabStop = true;
			// 
			// TableLayoutPanelServer
			// 
			resources.ApplyResources(this.TableLayoutPanelServer, "TableLayoutPanelServer");
			this.TableLayoutPanelServer.Controls.Add(this.PictureBoxLoadingServers, 0, 0);
			this.TableLayoutPanelServer.Controls.Add(this.serverComboBox, 0, 0);
			this.TableLayoutPanelServer.Controls.Add(this.refreshServersButton, 1, 0);
			this.TableLayoutPanelServer.Name = "TableLayoutPanelServer";
			// 
			// PictureBoxLoadingServers
			// 
			resources.ApplyResources(this.PictureBoxLoadingServers, "PictureBoxLoadingServers");
			this.PictureBoxLoadingServers.Name = "PictureBoxLoadingServers";
			this.PictureBoxLoadingServers.TabStop = false;
			// 
			// serverComboBox
			// 
			resources.ApplyResources(this.serverComboBox, "serverComboBox");
			this.serverComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append;
			this.serverComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems;
			this.serverComboBox.FormattingEnabled = true;
			this.serverComboBox.Name = "serverComboBox";
			// 
			// refreshServersButton
			// 
			resources.ApplyResources(this.refreshServersButton, "refreshServersButton");
			this.refreshServersButton.Name = "refreshServersButton";
			// 
			// SQLDatabaseSelection
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.databaseGroupBox);
			this.Controls.Add(this.logonGroupBox);
			this.Controls.Add(this.TableLayoutPanelServer);
			this.Controls.Add(this.serverLabel);
			this.Name = "SQLDatabaseSelection";
			this.databaseGroupBox.ResumeLayout(false);
			this.databaseGroupBox.PerformLayout();
			this.TableLayoutPanel1.ResumeLayout(false);
			this.TableLayoutPanel1.PerformLayout();
			((System.ComponentModel.ISupportInitialize)this.PictureBoxLoadingDatabases).EndInit();
			this.logonGroupBox.ResumeLayout(false);
			this.logonGroupBox.PerformLayout();
			this.loginTableLayoutPanel.ResumeLayout(false);
			this.loginTableLayoutPanel.PerformLayout();
			this.TableLayoutPanelServer.ResumeLayout(false);
			this.TableLayoutPanelServer.PerformLayout();
			((System.ComponentModel.ISupportInitialize)this.PictureBoxLoadingServers).EndInit();
			this.ResumeLayout(false);
			this.PerformLayout();
		}

		private GroupBox _databaseGroupBox;
		private GroupBox databaseGroupBox
		{
			get { return _databaseGroupBox; }
			// Synchronized setters lock on the control instance, so only one designer-field
			// assignment runs at a time.
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _databaseGroupBox = value; }
		}
		private Label _serverLabel;
		private Label serverLabel
		{
			get { return _serverLabel; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _serverLabel = value; }
		}
		private GroupBox _logonGroupBox;
		private GroupBox logonGroupBox
		{
			get { return _logonGroupBox; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _logonGroupBox = value; }
		}
		private TableLayoutPanel _loginTableLayoutPanel;
		private TableLayoutPanel loginTableLayoutPanel
		{
			get { return _loginTableLayoutPanel; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _loginTableLayoutPanel = value; }
		}
		private Label _userNameLabel;
		private Label userNameLabel
		{
			get { return _userNameLabel; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _userNameLabel = value; }
		}
		private TextBox _userNameTextBox;
		private TextBox userNameTextBox
		{
			get { return _userNameTextBox; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler val = userNameTextBox_LostFocus;
				if (_userNameTextBox != null)
				{
					_userNameTextBox.LostFocus -= val;
				}
				_userNameTextBox = value;
				if (_userNameTextBox != null)
				{
					_userNameTextBox.LostFocus += val;
				}
			}
		}
		private Label _passwordLabel;
		private Label passwordLabel
		{
			get { return _passwordLabel; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _passwordLabel = value; }
		}
		private TextBox _passwordTextBox;
		private TextBox passwordTextBox
		{
			get { return _passwordTextBox; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler val = passwordTextBox_LostFocus;
				if (_passwordTextBox != null)
				{
					_passwordTextBox.LostFocus -= val;
				}
				_passwordTextBox = value;
				if (_passwordTextBox != null)
				{
					_passwordTextBox.LostFocus += val;
				}
			}
		}
		private CheckBox _savePasswordCheckBox;
		private CheckBox savePasswordCheckBox
		{
			get { return _savePasswordCheckBox; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler val = savePasswordCheckBox_CheckedChanged;
				if (_savePasswordCheckBox != null)
				{
					_savePasswordCheckBox.CheckedChanged -= val;
				}
				_savePasswordCheckBox = value;
				if (_savePasswordCheckBox != null)
				{
					_savePasswordCheckBox.CheckedChanged += val;
				}
			}
		}
		private RadioButton _sqlAuthenticationRadioButton;
		private RadioButton sqlAuthenticationRadioButton
		{
			get { return _sqlAuthenticationRadioButton; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler val = sqlAuthenticationRadioButton_CheckedChanged;
				if (_sqlAuthenticationRadioButton != null)
				{
					_sqlAuthenticationRadioButton.CheckedChanged -= val;
				}
				_sqlAuthenticationRadioButton = value;
				if (_sqlAuthenticationRadioButton != null)
				{
					_sqlAuthenticationRadioButton.CheckedChanged += val;
				}
			}
		}
		private RadioButton _windowsAuthenticationRadioButton;
		private RadioButton windowsAuthenticationRadioButton
		{
			get { return _windowsAuthenticationRadioButton; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler val = windowsAuthenticationRadioButton_CheckedChanged;
				if (_windowsAuthenticationRadioButton != null)
				{
					_windowsAuthenticationRadioButton.CheckedChanged -= val;
				}
				_windowsAuthenticationRadioButton = value;
				if (_windowsAuthenticationRadioButton != null)
				{
					_windowsAuthenticationRadioButton.CheckedChanged += val;
				}
			}
		}
		private TableLayoutPanel _TableLayoutPanel1;
		private TableLayoutPanel TableLayoutPanel1
		{
			get { return _TableLayoutPanel1; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _TableLayoutPanel1 = value; }
		}
		private ComboBox _selectDatabaseComboBox;
		private ComboBox selectDatabaseComboBox
		{
			get { return _selectDatabaseComboBox; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler val = selectDatabaseComboBox_LostFocus;
				if (_selectDatabaseComboBox != null)
				{
					_selectDatabaseComboBox.LostFocus -= val;
				}
				_selectDatabaseComboBox = value;
				if (_selectDatabaseComboBox != null)
				{
					_selectDatabaseComboBox.LostFocus += val;
				}
			}
		}
		private Button _refreshDatabasesButton;
		private Button refreshDatabasesButton
		{
			get { return _refreshDatabasesButton; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler val = refreshDatabasesButton_Click;
				if (_refreshDatabasesButton != null)
				{
					_refreshDatabasesButton.Click -= val;
				}
				_refreshDatabasesButton = value;
				if (_refreshDatabasesButton != null)
				{
					_refreshDatabasesButton.Click += val;
				}
			}
		}
		private PictureBox _PictureBoxLoadingDatabases;
		internal virtual PictureBox PictureBoxLoadingDatabases
		{
			get { return _PictureBoxLoadingDatabases; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _PictureBoxLoadingDatabases = value; }
		}
		private TableLayoutPanel _TableLayoutPanelServer;
		private TableLayoutPanel TableLayoutPanelServer
		{
			get { return _TableLayoutPanelServer; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _TableLayoutPanelServer = value; }
		}
		private ComboBox _serverComboBox;
		private ComboBox serverComboBox
		{
			get { return _serverComboBox; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler val = serverComboBox_LostFocus;
				EventHandler val2 = serverComboBox_SelectedIndexChanged;
				if (_serverComboBox != null)
				{
					_serverComboBox.LostFocus -= val;
					_serverComboBox.SelectedIndexChanged -= val2;
				}
				_serverComboBox = value;
				if (_serverComboBox != null)
				{
					_serverComboBox.LostFocus += val;
					_serverComboBox.SelectedIndexChanged += val2;
				}
			}
		}
		private Button _refreshServersButton;
		private Button refreshServersButton
		{
			get { return _refreshServersButton; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				// The server refresh button is wired to refreshButton_Click, which starts server
				// enumeration.
				EventHandler val = refreshButton_Click;
				if (_refreshServersButton != null)
				{
					_refreshServersButton.Click -= val;
				}
				_refreshServersButton = value;
				if (_refreshServersButton != null)
				{
					_refreshServersButton.Click += val;
				}
			}
		}
		private PictureBox _PictureBoxLoadingServers;
		internal virtual PictureBox PictureBoxLoadingServers
		{
			get { return _PictureBoxLoadingServers; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _PictureBoxLoadingServers = value; }
		}

		[method: DebuggerNonUserCode()]
		public event PropertyChangedEventHandler PropertyChanged;

		#region user Defined code
		/// <summary>
		/// Written by the worker threads and read by the populate methods once they run on the UI
		/// thread; each array is fully built before its populate call.
		/// </summary>
		private string[] _servers;
		private string[] _databases;
		/// <summary>
		/// A null value or a Stopped state means no enumeration is running and a new one may start.
		/// </summary>
		private Thread _serverEnumerationThread;
		private Thread _databaseEnumerationThread;
		/// <summary>
		/// Snapshot of the connection string read by the database worker thread, so that thread
		/// never touches the controls.
		/// </summary>
		private string _ConnectionString;
		// Whether the logon rows are shown. Visible reads false while a parent is hidden.
		private bool _logonControlsShown = true;
		
		/// <summary>
		/// Each read rebuilds the string from the current control values; a write spreads the
		/// parsed parts back onto the controls.
		/// </summary>
		public string ConnectionString {
			get { return BuildConnectionString().ToString(); }
			set
			{
				ParseConnectionString(value);
			}
		}

		private bool _enableDatabaseSelection;
		public bool enableDatabaseSelection
		{
			get { return _enableDatabaseSelection; }
			// The event is raised only on a real change, and the matching group box is enabled or
			// disabled along with the flag.
			set {
				if (_enableDatabaseSelection != value) {
					_enableDatabaseSelection = value;
					databaseGroupBox.Enabled = value;
					PropertyChanged?.Invoke(this, new PropertyChangedEventArgs("enableDatabaseSelection"));
				}
			}
		}
		private bool _enableCredencialSelectoin;
		public bool enableCredencialSelection
		{
			get { return _enableCredencialSelectoin; }
			set {
				if (_enableCredencialSelectoin != value) {
					_enableCredencialSelectoin = value;
					logonGroupBox.Enabled = value;
					PropertyChanged?.Invoke(this, new PropertyChangedEventArgs("enableCredencialSelection"));
				}
			}
		}
		private bool _enableServerSelection;
		public bool enableServerSelection
		{
			get { return _enableServerSelection; }
			// Server selection toggles the combo box and its refresh button rather than a whole
			// group box.
			set {
				if (_enableServerSelection != value) {
					_enableServerSelection = value;
					serverComboBox.Enabled = value;
					refreshServersButton.Enabled = value;
					PropertyChanged?.Invoke(this, new PropertyChangedEventArgs("enableServerSelection"));
				}
			}
		}
		public string DataSource
		{
			get { return serverComboBox.Text; }
			set {
				// CompareString with binary comparison treats null and empty text as equal, so
				// assigning null to a blank box raises no event.
				if ((Operators.CompareString(serverComboBox.Text, value, false) != 0)) {
					serverComboBox.Text = value;
					PropertyChanged?.Invoke(this, new PropertyChangedEventArgs("DataSource"));
				}
			}
		}
		public string Database
		{
			get { return selectDatabaseComboBox.Text; }
			set {
				if ((Operators.CompareString(selectDatabaseComboBox.Text, value, false) != 0)) {
					selectDatabaseComboBox.Text = value;
					PropertyChanged?.Invoke(this, new PropertyChangedEventArgs("Database"));
				}
			}
		}
		public string UserID
		{
			get { return userNameTextBox.Text; }
			set {
				if ((Operators.CompareString(userNameTextBox.Text, value, false) != 0)) {
					userNameTextBox.Text = value;
					PropertyChanged?.Invoke(this, new PropertyChangedEventArgs("UserID"));
				}
			}
		}

		public string Password
		{
			get { return passwordTextBox.Text; }
			set {
				if ((Operators.CompareString(passwordTextBox.Text, value, false) != 0)) {
					passwordTextBox.Text = value;
					PropertyChanged?.Invoke(this, new PropertyChangedEventArgs("Password"));
				}
			}
		}

		public bool windowsAuthentication
		{
			get { return this.windowsAuthenticationRadioButton.Checked; }
			// Setting this to true makes the radio group clear the SQL option; setting it to false
			// leaves both options unchecked.
			set {
				if (this.windowsAuthenticationRadioButton.Checked != value) {
					this.windowsAuthenticationRadioButton.Checked = value;
					PropertyChanged?.Invoke(this, new PropertyChangedEventArgs("windowsAuthentication"));
				}
			}
		}
		public bool sqlAuthentication
		{
			get { return this.sqlAuthenticationRadioButton.Checked; }
			set {
				if (this.sqlAuthenticationRadioButton.Checked != value) {
					this.sqlAuthenticationRadioButton.Checked = value;
					PropertyChanged?.Invoke(this, new PropertyChangedEventArgs("sqlAuthentication"));
				}
			}
		}
		public bool PersistSecurityInfo
		{
			get { return this.savePasswordCheckBox.Checked; }
			set {
				if (savePasswordCheckBox.Checked != value) {
					savePasswordCheckBox.Checked = value;
					PropertyChanged?.Invoke(this, new PropertyChangedEventArgs("PersistSecurityInfo"));
				}
			}
		}


		#endregion

		/// <summary>
		/// The enable flags start true to match the default Enabled state of the child controls
		/// before InitializeComponent creates them. ShowLogonControls then collapses the logon
		/// rows, because the designer checks Windows authentication by default.
		/// </summary>
		public SQLDatabaseSelection()
		{
			_enableDatabaseSelection = true;
			_enableCredencialSelectoin = true;
			_enableServerSelection = true;
			_ConnectionString = "";
			InitializeComponent();
			ShowLogonControls();
		}

		/// <summary>
		/// Builds the string with SqlConnectionStringBuilder. User name and password are included
		/// only for SQL authentication, and Integrated Security only for Windows authentication. If
		/// neither option is checked, only server, catalog and Persist Security Info are set.
		/// Persist Security Info is set in every case, so that key always appears.
		/// </summary>
		private object BuildConnectionString()
		{
			SqlConnectionStringBuilder csBuilder = new SqlConnectionStringBuilder();
			csBuilder.DataSource = serverComboBox.Text;
			csBuilder.InitialCatalog = selectDatabaseComboBox.Text;
			if (sqlAuthenticationRadioButton.Checked) {
				csBuilder.UserID = userNameTextBox.Text;
				csBuilder.Password = passwordTextBox.Text;
			}
			else if (windowsAuthenticationRadioButton.Checked) {
				csBuilder.IntegratedSecurity = true;
			}
			csBuilder.PersistSecurityInfo = savePasswordCheckBox.Checked;
			return csBuilder.ConnectionString;

		}
		/// <summary>
		/// The SqlConnectionStringBuilder constructor throws on a malformed string, so a bad value
		/// assigned to ConnectionString surfaces here. The Text assignments raise no
		/// PropertyChanged, but the radio and check box changes fire their CheckedChanged handlers.
		/// </summary>
		private void ParseConnectionString(string ConnectionString)
		{
			SqlConnectionStringBuilder csBuilder = new SqlConnectionStringBuilder(ConnectionString);
			serverComboBox.Text = csBuilder.DataSource;
			selectDatabaseComboBox.Text = csBuilder.InitialCatalog;
			userNameTextBox.Text = csBuilder.UserID;
			passwordTextBox.Text = csBuilder.Password;
			windowsAuthenticationRadioButton.Checked = csBuilder.IntegratedSecurity;
			// Both options are set explicitly, so exactly one ends up checked whatever the control
			// showed before.
			sqlAuthenticationRadioButton.Checked = !csBuilder.IntegratedSecurity;
			savePasswordCheckBox.Checked = csBuilder.PersistSecurityInfo;
		}
		/// <summary>
		/// The group box height is adjusted by the panel's height in both directions. For example,
		/// a box of height 150 with a panel of height 70 shrinks to 80 and grows back to 150. The
		/// _logonControlsShown flag makes repeated calls idempotent.
		/// </summary>
		private void ShowLogonControls()
		{
			if (sqlAuthenticationRadioButton.Checked) {
				// if container isn't already visible, display it
				if (!_logonControlsShown) {
					_logonControlsShown = true;
					this.loginTableLayoutPanel.Visible = true;
					logonGroupBox.Height += loginTableLayoutPanel.Height;
				}
			}
			else {
				// if container is visible, hide it
				if (_logonControlsShown) {
					_logonControlsShown = false;
					this.loginTableLayoutPanel.Visible = false;
					this.logonGroupBox.Height -= loginTableLayoutPanel.Height;
				}
			}
		}
		#region Event Handlers
		/// <summary>
		/// Triggered only by the server refresh button.
		/// </summary>
		private void refreshButton_Click(object sender, EventArgs e)
		{
			AsyncEnumerateServers();
		}
		private void refreshDatabasesButton_Click(object sender, EventArgs e)
		{
			AsyncEnumerateDatabases();
		}
		/// <summary>
		/// Leaving the password or user name box re-runs database enumeration with the updated
		/// credentials.
		/// </summary>
		private void passwordTextBox_LostFocus(object sender, System.EventArgs e)
		{
			PropertyChanged?.Invoke(this, new PropertyChangedEventArgs("Password"));
			PropertyChanged?.Invoke(this, new PropertyChangedEventArgs("ConnectionString"));
			AsyncEnumerateDatabases();
		}

		private void userNameTextBox_LostFocus(object sender, System.EventArgs e)
		{
			PropertyChanged?.Invoke(this, new PropertyChangedEventArgs("UserID"));
			PropertyChanged?.Invoke(this, new PropertyChangedEventArgs("ConnectionString"));
			AsyncEnumerateDatabases();
		}

		private void savePasswordCheckBox_CheckedChanged(object sender, System.EventArgs e)
		{
			PropertyChanged?.Invoke(this, new PropertyChangedEventArgs("PersistSecurityInfo"));
			PropertyChanged?.Invoke(this, new PropertyChangedEventArgs("ConnectionString"));
		}

		/// <summary>
		/// Switching radios fires both CheckedChanged events, so ShowLogonControls runs only from
		/// the SQL handler to avoid resizing twice.
		/// </summary>
		private void windowsAuthenticationRadioButton_CheckedChanged(object sender, System.EventArgs e)
		{
			PropertyChanged?.Invoke(this, new PropertyChangedEventArgs("windowsAuthentication"));
			PropertyChanged?.Invoke(this, new PropertyChangedEventArgs("ConnectionString"));
		}

		private void sqlAuthenticationRadioButton_CheckedChanged(object sender, System.EventArgs e)
		{
			PropertyChanged?.Invoke(this, new PropertyChangedEventArgs("sqlAuthentication"));
			PropertyChanged?.Invoke(this, new PropertyChangedEventArgs("ConnectionString"));
			ShowLogonControls();
		}

		private void serverComboBox_LostFocus(object sender, System.EventArgs e)
		{
			PropertyChanged?.Invoke(this, new PropertyChangedEventArgs("DataSource"));
			PropertyChanged?.Invoke(this, new PropertyChangedEventArgs("ConnectionString"));
		}

		private void selectDatabaseComboBox_LostFocus(object sender, System.EventArgs e)
		{
			PropertyChanged?.Invoke(this, new PropertyChangedEventArgs("Database"));
			PropertyChanged?.Invoke(this, new PropertyChangedEventArgs("ConnectionString"));
		}

		private void serverComboBox_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			PropertyChanged?.Invoke(this, new PropertyChangedEventArgs("DataSource"));
			PropertyChanged?.Invoke(this, new PropertyChangedEventArgs("ConnectionString"));
		}
		#endregion

		#region Server Enumeration Methods
		/// <summary>
		/// Returns at once in the designer, so no network scan runs there. If a scan is already
		/// running, the click is ignored. The spinner and disabled button are reset by
		/// PopulateServerComboBox.
		/// </summary>
		private void AsyncEnumerateServers()
		{
			try {
				if (this.DesignMode)
					return;

				if ((_serverEnumerationThread == null) || _serverEnumerationThread.ThreadState == System.Threading.ThreadState.Stopped) {
					_serverEnumerationThread = new Thread(EnumerateServers);
					_serverEnumerationThread.Start();
					PictureBoxLoadingServers.Visible = true;
					refreshServersButton.Enabled = false;
				}
			}
			catch (Exception ex) {
			}
		}

		/// <summary>
		/// Runs on the worker thread. If the network query fails, an empty table is used, so the
		/// combo box still gets refilled and the spinner still gets hidden.
		/// </summary>
		private void EnumerateServers()
		{
			try {
				DataTable data = null;
				try {
					data = System.Data.Sql.SqlDataSourceEnumerator.Instance.GetDataSources();
				}
				catch (Exception ex) {
					data = new DataTable();
					data.Locale = System.Globalization.CultureInfo.InvariantCulture;
				}
				// Sized to the row count; an empty table gives a zero-length array and the loop
				// below does not run.
				_servers = new String[data.Rows.Count - 1 + 1];			// Init String array to available servers on network

				// The format will be either SERVERNAME or SERVERNAME\INSTANCENAME
				for (int i = 0; i <= _servers.Length - 1; i++) {
					string server = data.Rows[i]["ServerName"].ToString();
					string instance = data.Rows[i]["InstanceName"].ToString();
					if (instance.Length == 0) {
						_servers[i] = server;
					}
					else {
						// A row with server HOST and instance SQLEXPRESS gives HOST\SQLEXPRESS; an
						// empty instance gives just HOST.
						_servers[i] = server + @"\" + instance;
					}
				}

				System.Array.Sort(_servers);
				PopulateServerComboBox();
			}
			catch (Exception ex) {
			}
		}
		/// <summary>
		/// When called from the worker thread, Invoke re-enters this method synchronously on the UI
		/// thread, and the else branch does the work there.
		/// </summary>
		private void PopulateServerComboBox()
		{
			if (this.InvokeRequired) {
				this.Invoke(new MethodInvoker(PopulateServerComboBox));
			}
			else {
				PictureBoxLoadingServers.Visible = false;
				refreshServersButton.Enabled = true;

				serverComboBox.Items.Clear();

				if ((_servers.Length > 0)) {
					serverComboBox.Items.AddRange(_servers);
				}
				else {
					// A single blank item stands in for an empty result, so the list is never
					// empty after a refresh.
					serverComboBox.Items.Add(string.Empty);
				}

				// Clearing the thread reference lets the next refresh start a new scan right away.
				_serverEnumerationThread = null;
			}
		}
		#endregion

		#region Database Enumeration Methods
		private void AsyncEnumerateDatabases()
		{
			try {
				if (this.DesignMode)
					return;

				if ((_databaseEnumerationThread == null) || _databaseEnumerationThread.ThreadState == System.Threading.ThreadState.Stopped) {
					_databaseEnumerationThread = new System.Threading.Thread(EnumerateDatabases);
					// The snapshot must be taken on the UI thread before Start, because the worker
					// reads _ConnectionString and not the controls.
					_ConnectionString = this.ConnectionString;
					_databaseEnumerationThread.Start();
					PictureBoxLoadingDatabases.Visible = true;
					refreshDatabasesButton.Enabled = false;
				}
			}
			catch (Exception ex) {
			}
		}

		/// <summary>
		/// Runs on the worker thread using the snapshot connection string. It first asks the server
		/// for its edition. On SQL Azure, all names in sysdatabases are listed; elsewhere, only
		/// databases the login can access (HAS_DBACCESS = 1) are listed. Both lists are sorted by
		/// name.
		/// </summary>
		private void EnumerateDatabases()
		{
			try {
				DataTable data = null;
				try {
					using (IDbConnection con = new SqlConnection(_ConnectionString))
					using (IDbCommand cmd = con.CreateCommand()) {

						// Check if current edition is SQL Azure edition
						cmd.CommandText = "SELECT CASE WHEN SERVERPROPERTY(N'EDITION') = 'SQL Data Services' OR SERVERPROPERTY(N'EDITION') = 'SQL Azure' THEN 1 ELSE 0 END";
						con.Open();
						bool isSQLAzure = (Microsoft.VisualBasic.CompilerServices.Conversions.ToInteger(cmd.ExecuteScalar()) == 1);
						if (isSQLAzure) {
							cmd.CommandText = "SELECT name FROM master.dbo.sysdatabases ORDER BY name";
						}
						else {
							cmd.CommandText = "SELECT name FROM master.dbo.sysdatabases " + "WHERE HAS_DBACCESS(name) = 1 ORDER BY name";
						}

						using (IDataReader reader = cmd.ExecuteReader()) {
							data = new DataTable();
							data.Locale = System.Globalization.CultureInfo.CurrentCulture;
							data.Load(reader);
						}
					}
				}
				catch (Exception ex) {
					// Any connection or query failure, such as wrong credentials or an unreachable
					// server, yields an empty table and therefore a blank list.
					data = new DataTable();
					data.Locale = System.Globalization.CultureInfo.InvariantCulture;
				}

				// Equal to the row count; for example, three returned rows give a three-element
				// array of names.
				_databases = new String[data.Rows.Count - 1 + 1];
				for (int i = 0; i <= _databases.Length - 1; i++) {
					_databases[i] = Conversions.ToString(data.Rows[i]["name"]);
				}
				PopulateDatabaseComboBox();
			}
			catch (Exception ex) {
			}
		}
		/// <summary>
		/// Clears the items before adding new ones, so repeated refreshes don't pile up duplicate
		/// names.
		/// </summary>
		private void PopulateDatabaseComboBox()
		{
			if (this.InvokeRequired) {
				this.Invoke(new MethodInvoker(PopulateDatabaseComboBox));
			}
			else {
				selectDatabaseComboBox.Items.Clear();
				PictureBoxLoadingDatabases.Visible = false;
				refreshDatabasesButton.Enabled = true;

				if (_databases.Length > 0) {
					selectDatabaseComboBox.Items.AddRange(_databases);
				}
				else {
					selectDatabaseComboBox.Items.Add(string.Empty);
				}
			}
			// This runs on both branches: on the UI thread after filling the list, and again on
			// the worker once Invoke returns.
			_databaseEnumerationThread = null;
		}
		#endregion

	}
}
