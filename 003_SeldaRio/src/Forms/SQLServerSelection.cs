/*
 * A UserControl that edits a SQL Server connection string: the user picks or types a server,
 * chooses Windows or SQL authentication, and optionally enters a user name, a password and the
 * persist-security flag. ConnectionString is not stored; its getter rebuilds the string from the
 * current control values through BuildConnectionString, and its setter parses a string back into
 * the controls. Each public property reads or writes a control directly and raises PropertyChanged
 * only when the value really changes, while the control event handlers raise the matching property
 * name plus "ConnectionString" after user edits. The refresh button starts a background thread
 * that lists SQL Server instances and hands the sorted names back to the UI thread to fill the
 * server list.
 */
using System;
using System.Collections.Generic;
using System.Threading;
using System.Data.Sql;
using System.Data.SqlClient;
using System.ComponentModel;
using System.Windows.Forms;

namespace SeldaRio.Forms
{
    public partial class SQLServerSelection : UserControl, INotifyPropertyChanged
    {
        /// <summary>
        /// Raised with the name of the changed property. The handlers in the Events region also
        /// raise "ConnectionString", because that value is derived from every control.
        /// </summary>
        public event PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// Names found by the last enumeration. They are written on the worker thread and read on
        /// the UI thread in PopulateServerComboBox.
        /// </summary>
        private string[] _servers;
        private string[] _databases;

        /// <summary>
        /// Non-null while an enumeration is in progress. PopulateServerComboBox sets it back to
        /// null, which lets AsyncEnumerateServers start another.
        /// </summary>
        private Thread _serverEnumerationThread;
        private Thread _databaseEnumerationThread;

        private bool _enableDatabaseSelection;
        private bool _enableCredentialSelection;
        private bool _enableServerSelection;

        // Whether the logon rows are shown. Visible cannot be relied on while a parent is hidden.
        private bool _logonControlsShown = true;

        public string ConnectionString
        {
            // Rebuilt on every read, so it reflects the controls as they are at that moment.
            get { return Convert.ToString(BuildConnectionString()); }
            // SqlConnectionStringBuilder parses the whole string first, so a malformed string
            // throws there before any control is changed.
            set { ParseConnectionString(value); }
        }

        public bool enableDatabaseSelection
        {
            get
            {
                return _enableDatabaseSelection;
            }

            set
            {
                // Only the flag is stored and the notification raised; this setter does not enable
                // or disable any control.
                if (_enableDatabaseSelection != value)
                {
                    _enableDatabaseSelection = value;

                    if (PropertyChanged != null)
                    {
                        PropertyChanged(this, new PropertyChangedEventArgs("enableDatabaseSelection"));
                    }
                }
            }
        }

        public bool enableCredencialSelection
        {
            get
            {
                return _enableCredentialSelection;
            }

            set
            {
                if (_enableCredentialSelection != value)
                {
                    _enableCredentialSelection = value;
                    // Disabling the group box also disables the radio buttons, text boxes and
                    // checkbox inside it.
                    logonGroupBox.Enabled = value;

                    if (PropertyChanged != null)
                    {
                        // The string matches the property name exactly as spelled, which binding
                        // by name depends on.
                        PropertyChanged(this, new PropertyChangedEventArgs("enableCredencialSelection"));
                    }
                }
            }
        }

        public bool enableServerSelection
        {
            get
            {
                return _enableServerSelection;
            }

            set
            {
                if (_enableServerSelection != value)
                {
                    _enableServerSelection = value;
                    // Both the list and the refresh button are toggled, so a disabled control
                    // cannot start a new enumeration either.
                    serverComboBox.Enabled = value;
                    refreshServersButton.Enabled = value;

                    if (PropertyChanged != null)
                    {
                        PropertyChanged(this, new PropertyChangedEventArgs("enableServerSelection"));
                    }
                }
            }
        }

        public string DataSource
        {
            get { return serverComboBox.Text; }
            set 
            {
                // Assigning the same text raises nothing. Only "DataSource" is announced here, not
                // "ConnectionString".
                if (serverComboBox.Text != value)
                {
                    serverComboBox.Text = value;

                    if (PropertyChanged != null)
                    {
                        PropertyChanged(this, new PropertyChangedEventArgs("DataSource"));
                    }
                }
            }
        }

        public string UserID
        {
            get { return userNameTextBox.Text; }
            set 
            {
                if (userNameTextBox.Text != value)
                {
                    userNameTextBox.Text = value;

                    if (PropertyChanged != null)
                    {
                        PropertyChanged(this, new PropertyChangedEventArgs("UserID"));
                    }
                }
            }
        }

        public string Password
        {
            get { return passwordTextBox.Text; }
            set
            {
                if (passwordTextBox.Text != value)
                {
                    passwordTextBox.Text = value;

                    if (PropertyChanged != null)
                    {
                        PropertyChanged(this, new PropertyChangedEventArgs("Password"));
                    }
                }
            }
        }

        public bool windowsAuthentication
        {
            get { return windowsAuthenticationRadioButton.Checked; }
            set 
            {
                if (windowsAuthenticationRadioButton.Checked != value)
                {
                    // Assigning Checked also runs windowsAuthenticationRadioButton_CheckedChanged,
                    // which raises its own notifications before this setter raises
                    // "windowsAuthentication". Setting false does not check the SQL button by
                    // itself.
                    windowsAuthenticationRadioButton.Checked = value;
                    if (PropertyChanged != null)
                    {
                        PropertyChanged(this, new PropertyChangedEventArgs("windowsAuthentication"));
                    }
                }
            }
        }

        public bool sqlAuthentication
        {
            get { return sqlAuthenticationRadioButton.Checked; }
            set 
            {
                if (sqlAuthenticationRadioButton.Checked != value)
                {
                    // Checking this button unchecks its sibling in the same group box. It also
                    // runs sqlAuthenticationRadioButton_CheckedChanged, which calls
                    // ShowLogonControls.
                    sqlAuthenticationRadioButton.Checked = value;
                    if (PropertyChanged != null)
                    {
                        PropertyChanged(this, new PropertyChangedEventArgs("sqlAuthentication"));
                    }
                }
            }
        }

        public bool PersistSecurityInfo
        {
            get { return savePasswordCheckBox.Checked; }
            set 
            {
                if (savePasswordCheckBox.Checked != value)
                {
                    savePasswordCheckBox.Checked = value;
                    if (PropertyChanged != null)
                    {
                        PropertyChanged(this, new PropertyChangedEventArgs("PersistSecurityInfo"));
                    }
                }
            }            
        }

        public SQLServerSelection()
        {
            // These flags start true to match the designer's controls, which are enabled by
            // default, so no setter has to run to bring them in line.
            _enableDatabaseSelection = true;
            _enableCredentialSelection = true;
            _enableServerSelection = true;
             
            InitializeComponent();
            // The designer leaves Windows authentication checked, so this first call hides the
            // credential rows and shrinks the group box.
            ShowLogonControls();
        }

        private Object BuildConnectionString()
        {
            Object objectReturn;

            SqlConnectionStringBuilder connectionBuilder = new SqlConnectionStringBuilder();

            // Example: with "HOST\SQLEXPRESS" typed, Windows authentication selected and the
            // checkbox clear, the string carries Data Source=HOST\SQLEXPRESS, Integrated
            // Security=True and Persist Security Info=False.
            connectionBuilder.DataSource = serverComboBox.Text;
            // The user name and password are copied only for SQL authentication. If neither button
            // is checked, the result has neither credentials nor Integrated Security.
            if (sqlAuthenticationRadioButton.Checked)
            {
                connectionBuilder.UserID = userNameTextBox.Text;
                connectionBuilder.Password = passwordTextBox.Text;
            }
            else if (windowsAuthenticationRadioButton.Checked)
            {
                connectionBuilder.IntegratedSecurity = true;
            }
            connectionBuilder.PersistSecurityInfo = savePasswordCheckBox.Checked;

            objectReturn = connectionBuilder.ConnectionString;

            return objectReturn;
        }

        private void ParseConnectionString(string ConnectionString)
        {            
            SqlConnectionStringBuilder connectionBuilder = new SqlConnectionStringBuilder(ConnectionString);

            // Keys missing from the string come back as empty strings, so the server, user and
            // password boxes are cleared rather than left as they were.
            serverComboBox.Text = connectionBuilder.DataSource;
            userNameTextBox.Text = connectionBuilder.UserID;
            passwordTextBox.Text = connectionBuilder.Password;
            // Both buttons are set from one flag. For example, "Data Source=HOST;User ID=app" has
            // no Integrated Security, so it selects SQL authentication, and that button's
            // CheckedChanged handler shows the credential rows.
            windowsAuthenticationRadioButton.Checked = connectionBuilder.IntegratedSecurity;
            sqlAuthenticationRadioButton.Checked = !connectionBuilder.IntegratedSecurity;
            savePasswordCheckBox.Checked = connectionBuilder.PersistSecurityInfo;
        }

        /// <summary>
        /// The _logonControlsShown checks keep the height change from being applied twice. Each hide takes off
        /// exactly what a show added, as long as the panel's height does not change in between.
        /// </summary>
        private void ShowLogonControls()
        {
            // Reads the current button state rather than any event argument. This lets it serve
            // the constructor and both directions of the SQL button's CheckedChanged.
            if (sqlAuthenticationRadioButton.Checked)
            {
                if (!_logonControlsShown)
                {
                    _logonControlsShown = true;
                    loginTableLayoutPanel.Visible = true;
                    logonGroupBox.Height += loginTableLayoutPanel.Height;
                }
            }
            else
            {
                if (_logonControlsShown)
                {
                    _logonControlsShown = false;
                    loginTableLayoutPanel.Visible = false;
                    // Example: a 150-pixel group box around a 60-pixel panel drops to 90 here, and
                    // the show branch brings it back to 150.
                    logonGroupBox.Height -= loginTableLayoutPanel.Height;
                }
            }
        }

        #region "Events"
        private void refreshButton_Click(object sender, EventArgs e)
        {
            // Does nothing while an earlier enumeration is still running.
            AsyncEnumerateServers();
        }
        
        /// <summary>
        /// Text edits are announced when focus leaves the box, not on every keystroke;
        /// userNameTextBox_LostFocus and serverComboBox_LostFocus do the same.
        /// </summary>
        private void passwordTextBox_LostFocus(object sender, EventArgs e)
        {
            if (PropertyChanged != null)
            {
                PropertyChanged(this, new PropertyChangedEventArgs("Password"));
            }
            if (PropertyChanged != null)
            {
                PropertyChanged(this, new PropertyChangedEventArgs("ConnectionString"));
            }
        }

        private void userNameTextBox_LostFocus(object sender, EventArgs e)
        {
            if (PropertyChanged != null)
            {
                PropertyChanged(this, new PropertyChangedEventArgs("UserID"));
            }
            if (PropertyChanged != null)
            {
                PropertyChanged(this, new PropertyChangedEventArgs("ConnectionString"));
            }
        }      

        private void savePasswordCheckBox_CheckedChanged(object sender, EventArgs e)
        {
            if (PropertyChanged != null)
            {
                PropertyChanged(this, new PropertyChangedEventArgs("PersistSecurityInfo"));
            }
            if (PropertyChanged != null)
            {
                PropertyChanged(this, new PropertyChangedEventArgs("ConnectionString"));
            }
        }

        private void windowsAuthenticationRadioButton_CheckedChanged(object sender, EventArgs e)
        {
            if (PropertyChanged != null)
            {
                PropertyChanged(this, new PropertyChangedEventArgs("windowsAuthentication"));
            }
            if (PropertyChanged != null)
            {
                PropertyChanged(this, new PropertyChangedEventArgs("ConnectionString"));
            }
        }

        private void sqlAuthenticationRadioButton_CheckedChanged(object sender, EventArgs e)
        {
            if (PropertyChanged != null)
            {
                PropertyChanged(this, new PropertyChangedEventArgs("sqlAuthentication"));
            }
            if (PropertyChanged != null)
            {
                PropertyChanged(this, new PropertyChangedEventArgs("ConnectionString"));
            }
            // This handler fires both when the button becomes checked and when it becomes
            // unchecked. ShowLogonControls sorts out which case applies.
            ShowLogonControls();
        }

        private void serverComboBox_LostFocus(object sender, EventArgs e)
        {
            if (PropertyChanged != null)
            {
                PropertyChanged(this, new PropertyChangedEventArgs("DataSource"));
            }
            if (PropertyChanged != null)
            {
                PropertyChanged(this, new PropertyChangedEventArgs("ConnectionString"));
            }
        }

        /// <summary>
        /// Picking an item replaces the combo box text, so both DataSource and ConnectionString are
        /// announced.
        /// </summary>
        private void serverComboBox_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (PropertyChanged != null)
            {
                PropertyChanged(this, new PropertyChangedEventArgs("DataSource"));
            }
            if (PropertyChanged != null)
            {
                PropertyChanged(this, new PropertyChangedEventArgs("ConnectionString"));
            } 
        }
        #endregion

        #region "Server Enumeration Methods"
        private void AsyncEnumerateServers()
        {
            //Don't run while in design mode
            try
            {
                if (!DesignMode)
                {
                    //If _serverEnumerationThread is currently running, do nothing
                    if (_serverEnumerationThread == null || _serverEnumerationThread.ThreadState == System.Threading.ThreadState.Stopped)
                    {
                        // GetDataSources is a blocking network call. Running it on this thread
                        // keeps the UI thread free.
                        _serverEnumerationThread = new Thread(EnumerateServers);
                        _serverEnumerationThread.Start();
                        // The loading image stays visible and the button stays disabled until
                        // PopulateServerComboBox reverses both on the UI thread.
                        PictureBoxLoadingServers.Visible = true;
                        refreshServersButton.Enabled = false;
                    }
                }
            }
            catch (Exception)
            {                
                
            }
        }

        private void EnumerateServers()
        {
            try
            {
                System.Data.DataTable DataTable = null;
                try
                {
                    // Each returned row describes one instance, with ServerName and InstanceName
                    // columns. On failure, an empty table stands in, which leads to an empty list
                    // instead of an exception.
                    DataTable = SqlDataSourceEnumerator.Instance.GetDataSources();
                }
                catch (Exception)
                {
                    DataTable = new System.Data.DataTable();
                    DataTable.Locale = System.Globalization.CultureInfo.InvariantCulture;
                }

                // One slot per row, so the loop below fills every entry before sorting.
                _servers = new string[DataTable.Rows.Count];

                for (int i = 0; i <= _servers.Length - 1; i++)
                {
                    string serverName;
                    string instanceName;

                    serverName = DataTable.Rows[i]["ServerName"].ToString();

                    instanceName = DataTable.Rows[i]["InstanceName"].ToString();

                    // Example: ServerName "HOST" with InstanceName "SQLEXPRESS" becomes
                    // "HOST\SQLEXPRESS". A row whose InstanceName is empty or DBNull stays "HOST",
                    // since DBNull.ToString gives an empty string.
                    if (instanceName.Length == 0)
                    {
                        _servers[i] = serverName;
                    }
                    else
                    {
                        _servers[i] = serverName + "\\" + instanceName;
                    }
                }

                //Sort the array of available servers alphabetically
                Array.Sort(_servers);

                // Called on the worker thread; PopulateServerComboBox moves itself onto the UI
                // thread.
                PopulateServerComboBox();
            }
            catch (Exception)
            {
            }
        }

        private void PopulateServerComboBox()
        {
            // On the worker thread InvokeRequired is true, so the method re-runs itself through
            // Invoke. Invoke waits until the UI-thread call has finished before the worker thread
            // continues and ends.
            if (this.InvokeRequired)
            {
                this.Invoke(new MethodInvoker(PopulateServerComboBox));
            }
            else
            {
                PictureBoxLoadingServers.Visible = false;
                refreshServersButton.Enabled = true;
                serverComboBox.Items.Clear();
                if (_servers.Length > 0)
                {
                    //Populate the combo box with all of the sql instances
                    serverComboBox.Items.AddRange(_servers);
                }
                else
                {
                    // When no instances are found, the list holds a single empty entry.
                    serverComboBox.Items.Add(string.Empty);
                }
                // Clearing the field lets the next refresh click pass the check in
                // AsyncEnumerateServers and start a new thread.
                _serverEnumerationThread = null;
            }
        }
        #endregion
    }
}
