using System;
using System.Diagnostics;
using System.Runtime.CompilerServices;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
namespace SeldaRio.Forms
{
    [DesignerGenerated()]
    public partial class SQLServerSelection
    {
        private System.ComponentModel.IContainer components;

        [DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            try
            {
                if (disposing && components != null)
                    components.Dispose();
            }
            finally
            {
                base.Dispose(disposing);
            }
        }
        [DebuggerStepThrough()]
        private void InitializeComponent()
        {
            var resources = new System.ComponentModel.ComponentResourceManager(typeof(SQLServerSelection));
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
            this.logonGroupBox.SuspendLayout();
            this.loginTableLayoutPanel.SuspendLayout();
            this.TableLayoutPanelServer.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)this.PictureBoxLoadingServers).BeginInit();
            this.SuspendLayout();
            //
            //serverLabel
            //
            resources.ApplyResources(this.serverLabel, "serverLabel");
            this.serverLabel.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.serverLabel.Name = "serverLabel";
            //
            //logonGroupBox
            //
            this.logonGroupBox.Controls.Add(this.loginTableLayoutPanel);
            this.logonGroupBox.Controls.Add(this.sqlAuthenticationRadioButton);
            this.logonGroupBox.Controls.Add(this.windowsAuthenticationRadioButton);
            resources.ApplyResources(this.logonGroupBox, "logonGroupBox");
            this.logonGroupBox.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.logonGroupBox.Name = "logonGroupBox";
            this.logonGroupBox.TabStop = false;
            //
            //loginTableLayoutPanel
            //
            resources.ApplyResources(this.loginTableLayoutPanel, "loginTableLayoutPanel");
            this.loginTableLayoutPanel.Controls.Add(this.userNameLabel, 0, 0);
            this.loginTableLayoutPanel.Controls.Add(this.userNameTextBox, 1, 0);
            this.loginTableLayoutPanel.Controls.Add(this.passwordLabel, 0, 1);
            this.loginTableLayoutPanel.Controls.Add(this.passwordTextBox, 1, 1);
            this.loginTableLayoutPanel.Controls.Add(this.savePasswordCheckBox, 1, 2);
            this.loginTableLayoutPanel.Name = "loginTableLayoutPanel";
            //
            //userNameLabel
            //
            resources.ApplyResources(this.userNameLabel, "userNameLabel");
            this.userNameLabel.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.userNameLabel.Name = "userNameLabel";
            //
            //userNameTextBox
            //
            resources.ApplyResources(this.userNameTextBox, "userNameTextBox");
            this.userNameTextBox.Name = "userNameTextBox";
            //
            //passwordLabel
            //
            resources.ApplyResources(this.passwordLabel, "passwordLabel");
            this.passwordLabel.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.passwordLabel.Name = "passwordLabel";
            //
            //passwordTextBox
            //
            resources.ApplyResources(this.passwordTextBox, "passwordTextBox");
            this.passwordTextBox.Name = "passwordTextBox";
            this.passwordTextBox.UseSystemPasswordChar = true;
            //
            //savePasswordCheckBox
            //
            resources.ApplyResources(this.savePasswordCheckBox, "savePasswordCheckBox");
            this.savePasswordCheckBox.Name = "savePasswordCheckBox";
            //
            //sqlAuthenticationRadioButton
            //
            resources.ApplyResources(this.sqlAuthenticationRadioButton, "sqlAuthenticationRadioButton");
            this.sqlAuthenticationRadioButton.Name = "sqlAuthenticationRadioButton";
            //
            //windowsAuthenticationRadioButton
            //
            resources.ApplyResources(this.windowsAuthenticationRadioButton, "windowsAuthenticationRadioButton");
            this.windowsAuthenticationRadioButton.Checked = true;
            this.windowsAuthenticationRadioButton.Name = "windowsAuthenticationRadioButton";
            this.windowsAuthenticationRadioButton.TabStop = true;
            //
            //TableLayoutPanelServer
            //
            resources.ApplyResources(this.TableLayoutPanelServer, "TableLayoutPanelServer");
            this.TableLayoutPanelServer.Controls.Add(this.PictureBoxLoadingServers, 0, 0);
            this.TableLayoutPanelServer.Controls.Add(this.serverComboBox, 0, 0);
            this.TableLayoutPanelServer.Controls.Add(this.refreshServersButton, 1, 0);
            this.TableLayoutPanelServer.Name = "TableLayoutPanelServer";
            //
            //PictureBoxLoadingServers
            //
            resources.ApplyResources(this.PictureBoxLoadingServers, "PictureBoxLoadingServers");
            this.PictureBoxLoadingServers.Name = "PictureBoxLoadingServers";
            this.PictureBoxLoadingServers.TabStop = false;
            //
            //serverComboBox
            //
            resources.ApplyResources(this.serverComboBox, "serverComboBox");
            this.serverComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append;
            this.serverComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems;
            this.serverComboBox.FormattingEnabled = true;
            this.serverComboBox.Name = "serverComboBox";
            //
            //refreshServersButton
            //
            resources.ApplyResources(this.refreshServersButton, "refreshServersButton");
            this.refreshServersButton.Name = "refreshServersButton";
            //
            //SQLServerSelection
            //
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.logonGroupBox);
            this.Controls.Add(this.TableLayoutPanelServer);
            this.Controls.Add(this.serverLabel);
            this.Name = "SQLServerSelection";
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

        private System.Windows.Forms.Label _serverLabel;
        private System.Windows.Forms.Label serverLabel
        {
            get
            {
                return _serverLabel;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _serverLabel = value;
            }
        }

        private System.Windows.Forms.GroupBox _logonGroupBox;
        private System.Windows.Forms.GroupBox logonGroupBox
        {
            get
            {
                return _logonGroupBox;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _logonGroupBox = value;
            }
        }

        private System.Windows.Forms.TableLayoutPanel _loginTableLayoutPanel;
        private System.Windows.Forms.TableLayoutPanel loginTableLayoutPanel
        {
            get
            {
                return _loginTableLayoutPanel;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _loginTableLayoutPanel = value;
            }
        }

        private System.Windows.Forms.Label _userNameLabel;
        private System.Windows.Forms.Label userNameLabel
        {
            get
            {
                return _userNameLabel;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _userNameLabel = value;
            }
        }

        private System.Windows.Forms.TextBox _userNameTextBox;
        private System.Windows.Forms.TextBox userNameTextBox
        {
            get
            {
                return _userNameTextBox;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler LostFocusEventHandler = userNameTextBox_LostFocus;
                if (_userNameTextBox != null)
                {
                    _userNameTextBox.LostFocus -= LostFocusEventHandler;
                }

                _userNameTextBox = value;
                if (_userNameTextBox != null)
                {
                    _userNameTextBox.LostFocus += LostFocusEventHandler;
                }
            }
        }

        private System.Windows.Forms.Label _passwordLabel;
        private System.Windows.Forms.Label passwordLabel
        {
            get
            {
                return _passwordLabel;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _passwordLabel = value;
            }
        }

        private System.Windows.Forms.TextBox _passwordTextBox;
        private System.Windows.Forms.TextBox passwordTextBox
        {
            get
            {
                return _passwordTextBox;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler LostFocusEventHandler = passwordTextBox_LostFocus;
                if (_passwordTextBox != null)
                {
                    _passwordTextBox.LostFocus -= LostFocusEventHandler;
                }

                _passwordTextBox = value;
                if (_passwordTextBox != null)
                {
                    _passwordTextBox.LostFocus += LostFocusEventHandler;
                }
            }
        }

        private System.Windows.Forms.CheckBox _savePasswordCheckBox;
        private System.Windows.Forms.CheckBox savePasswordCheckBox
        {
            get
            {
                return _savePasswordCheckBox;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler CheckedChangedEventHandler = savePasswordCheckBox_CheckedChanged;
                if (_savePasswordCheckBox != null)
                {
                    _savePasswordCheckBox.CheckedChanged -= CheckedChangedEventHandler;
                }

                _savePasswordCheckBox = value;
                if (_savePasswordCheckBox != null)
                {
                    _savePasswordCheckBox.CheckedChanged += CheckedChangedEventHandler;
                }
            }
        }

        private System.Windows.Forms.RadioButton _sqlAuthenticationRadioButton;
        private System.Windows.Forms.RadioButton sqlAuthenticationRadioButton
        {
            get
            {
                return _sqlAuthenticationRadioButton;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler CheckedChangedEventHandler = sqlAuthenticationRadioButton_CheckedChanged;
                if (_sqlAuthenticationRadioButton != null)
                {
                    _sqlAuthenticationRadioButton.CheckedChanged -= CheckedChangedEventHandler;
                }

                _sqlAuthenticationRadioButton = value;
                if (_sqlAuthenticationRadioButton != null)
                {
                    _sqlAuthenticationRadioButton.CheckedChanged += CheckedChangedEventHandler;
                }
            }
        }

        private System.Windows.Forms.RadioButton _windowsAuthenticationRadioButton;
        private System.Windows.Forms.RadioButton windowsAuthenticationRadioButton
        {
            get
            {
                return _windowsAuthenticationRadioButton;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler CheckedChangedEventHandler = windowsAuthenticationRadioButton_CheckedChanged;
                if (_windowsAuthenticationRadioButton != null)
                {
                    _windowsAuthenticationRadioButton.CheckedChanged -= CheckedChangedEventHandler;
                }

                _windowsAuthenticationRadioButton = value;
                if (_windowsAuthenticationRadioButton != null)
                {
                    _windowsAuthenticationRadioButton.CheckedChanged += CheckedChangedEventHandler;
                }
            }
        }

        private System.Windows.Forms.TableLayoutPanel _TableLayoutPanelServer;
        private System.Windows.Forms.TableLayoutPanel TableLayoutPanelServer
        {
            get
            {
                return _TableLayoutPanelServer;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _TableLayoutPanelServer = value;
            }
        }

        private System.Windows.Forms.PictureBox _PictureBoxLoadingServers;
        internal virtual System.Windows.Forms.PictureBox PictureBoxLoadingServers
        {
            get
            {
                return _PictureBoxLoadingServers;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _PictureBoxLoadingServers = value;
            }
        }

        private System.Windows.Forms.ComboBox _serverComboBox;
        private System.Windows.Forms.ComboBox serverComboBox
        {
            get
            {
                return _serverComboBox;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler LostFocusEventHandler = serverComboBox_LostFocus;
                EventHandler SelectedIndexChangedEventHandler = serverComboBox_SelectedIndexChanged;
                if (_serverComboBox != null)
                {
                    _serverComboBox.LostFocus -= LostFocusEventHandler;
                    _serverComboBox.SelectedIndexChanged -= SelectedIndexChangedEventHandler;
                }

                _serverComboBox = value;
                if (_serverComboBox != null)
                {
                    _serverComboBox.LostFocus += LostFocusEventHandler;
                    _serverComboBox.SelectedIndexChanged += SelectedIndexChangedEventHandler;
                }
            }
        }

        private System.Windows.Forms.Button _refreshServersButton;
        private System.Windows.Forms.Button refreshServersButton
        {
            get
            {
                return _refreshServersButton;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler ClickEventHandler = refreshButton_Click;
                if (_refreshServersButton != null)
                {
                    _refreshServersButton.Click -= ClickEventHandler;
                }

                _refreshServersButton = value;
                if (_refreshServersButton != null)
                {
                    _refreshServersButton.Click += ClickEventHandler;
                }
            }
        }
    }
}
