/*
 * Hosts a layout of charts and gauges bound to an external process reached through
 * ApplicationIntf, and saves or loads that layout as an MdsConfigDb XML file in the process's
 * config directory. The constructor checks login rights, reads the module settings file, loads the
 * starting layout and subscribes to process variables. The layout is a tree of SplitContainers,
 * whose leaves are ChartControls and GaugeControls, tracked in two Guid-keyed dictionaries.
 * SaveControl and CreateControl walk that tree in opposite directions. Command strings written to
 * a process variable are parsed on the UI thread, queued under a lock and run on a thread-pool
 * worker that marshals UI work back with Invoke.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Text;
using System.Windows.Forms;
using System.IO;
using Velvibex.GaldaTia.GpClientIntf;
using Velvibex.GaldaTia.Types;
using Velvibex.GaldaTia.Mds.Common;
using System.Threading;
using System.Runtime.InteropServices;
using Velvibex.GaldaTia.Ms.Common;

namespace Velvibex.GaldaTia.Mds.Gui
{
	public partial class MainForm : Form
	{
		/// <summary>
		/// Starting position of the window, applied in Form1_HandleCreated; LoadConfig overwrites
		/// it with the stored location.
		/// </summary>
		private Point location = new Point(100, 100);
		/// <summary>
		/// Control that received the last right-click: the form or a SplitContainer panel. Every
		/// context-menu action adds to it or removes from around it.
		/// </summary>
		private Control lastClicked;
		/// <summary>
		/// Key of the single Mds row that describes this window in the layout dataset; Save As
		/// replaces it.
		/// </summary>
		private Guid guid;
		private ApplicationIntf gp = new ApplicationIntf();
		/// <summary>
		/// config mirrors the live layout and is rebuilt by RecreateConfig, while oldConfig holds
		/// what was last loaded or saved; HasChanges compares the two.
		/// </summary>
		private MdsConfigDb config = new MdsConfigDb();
		private MdsConfigDb oldConfig = new MdsConfigDb();
		private const string CONFIG_NAME = "config.cfg";
		private const string OLD_CONFIG_NAME = "config.xml";
		private const UInt16 CONFIG_VERSION = 1;
		/// <summary>
		/// File name of the current layout, relative to gp.ConfigPath; an empty string means the
		/// layout has never been saved.
		/// </summary>
		private string currentConfigUri = "";
		private ValueItem activateModuleVar;
		private ValueItem cmdVar;
		private ValueItem statusVar;
		/// <summary>
		/// Set under the cmdQueue lock when a worker is started, and cleared by that worker, so at
		/// most one ExecuteCommands loop runs at a time.
		/// </summary>
		private volatile bool IsProcessing = false;
		private Dictionary<Guid, ChartControl> chartControls = new Dictionary<Guid, ChartControl>(10);
		private Dictionary<Guid, GaugeControl> gaugeControls = new Dictionary<Guid, GaugeControl>(10);
		private SaveFileDialog saveFileDlg = new SaveFileDialog() { CreatePrompt = false, OverwritePrompt = true, DefaultExt = "xml", Filter = "*.xml|*.xml" };
		private OpenFileDialog openFileDlg = new OpenFileDialog() { DefaultExt = "xml", Filter = "*.xml|*.xml" };
		private string changeToModuleName = "";
		/// <summary>
		/// Shared by the UI thread, which enqueues parsed commands, and the worker, which dequeues
		/// them; every access takes a lock on the queue itself.
		/// </summary>
		private Queue<Command> cmdQueue = new Queue<Command>(10);
		private Rights rights;
		/// <summary>
		/// Serialises loadproject and reloadproject so two layout reloads never overlap.
		/// </summary>
		private readonly object reloadLock = new object();
		private ValueItem gpLanguage;
		private FormWindowState oldState;
		/// <summary>
		/// Mask of the low n bits, where n is the number of Rights values. With n = 5: MaxValue
		/// &gt;&gt; 5 &lt;&lt; 5 = 0xFFFFFFE0, and its complement is 0x1F, so any higher bits of
		/// ModuleRights are dropped.
		/// </summary>
		private readonly uint rightsBitMask = ~(UInt32.MaxValue >> (Enum.GetValues(typeof(Rights)).Length) << (Enum.GetValues(typeof(Rights)).Length));

		/// <summary>
		/// The constructor connects and checks rights, reads the module settings, loads the
		/// starting layout, then hooks form and process events. The order matters because
		/// LoadConfig needs ConfigPath and the rights.
		/// </summary>
		public MainForm()
		{
			InitializeComponent();

			guid = Guid.NewGuid();
			
			gp.ConnectToGp();
			gp.CheckLicence(7, 30);
			rights = (Rights)(gp.ModuleRights & rightsBitMask);
			// Keeps asking until the LOGIN bit is set. Each Yes opens the login dialog and reads
			// the rights again.
			while ((rights & Rights.LOGIN) != Rights.LOGIN)
			{
				if (MessageBox.Show(Resource.ResourceManager.GetString("StartUpDenied"), this.Text, MessageBoxButtons.YesNo) == DialogResult.Yes)
				{
					gp.ShowLoginDialog(this);
					rights = (Rights)(gp.ModuleRights & rightsBitMask);
				}
				else
				{
					// When the user declines, the constructor cannot stop the form being created.
					// It disconnects and quits the application once the form loads, and skips the
					// rest of the setup.
					gp.DisconnectFromGp();
					this.Load += delegate (object e, EventArgs s)
					{
						System.Windows.Forms.Application.Exit();
					};

					return;
				}
			}

			string configPath = gp.ConfigPath;
			// Drops the last two segments of ConfigPath, whether or not it ends in a backslash.
			// For "C:\A\B\C\" the inner search starts at index 7 and finds 6, the outer one finds
			// 4, giving "C:\A\USER_DAT\SQL\GP.UDL".
			string udlPath = configPath.Substring(0, configPath.LastIndexOf('\\', configPath.LastIndexOf('\\', configPath.Length - 2, configPath.Length - 1) - 1)) + @"\USER_DAT\SQL\GP.UDL";
			if (File.Exists(udlPath))
			{
				GaldaTiaInterface.DbConnectionString = "File Name = " + udlPath;
			}

			GaldaTiaInterface.CurrentInstance = gp;

			// The chained assignment points both file dialogs and the process working directory at
			// the config directory.
			openFileDlg.InitialDirectory = saveFileDlg.InitialDirectory = System.Environment.CurrentDirectory = gp.ConfigPath;

			activateModuleVar = gp.GetItemByNameGp("$SystemCommands", "ActivateModule");
			activateModuleVar.Mode = ItemMode.Write;			
			
			gp.OnBringToFront += new EventHandler(gp_OnBringToFront);
			gp.OnUserLogin += new EventHandler(gp_OnUserLogin);

			MdsDConfigDb mdsDConfig = GetMdsDConfig();
			if (mdsDConfig != null)
			{
				// Only the first settings row is used. A NoFrame frame type removes the window
				// border; any other value keeps a sizable frame.
				FormBorderStyle = (mdsDConfig.MdsDConfig[0].FrameType == FrameType.NoFrame)	? FormBorderStyle.None : FormBorderStyle.Sizable;
				menuStrip.Visible = mdsDConfig.MdsDConfig[0].MenuVisible;
				switch (mdsDConfig.MdsDConfig[0].LoadConfigType)
				{
					// Chooses the layout LoadConfig opens below; a null URI becomes "", which
					// LoadConfig treats as nothing to load.
					case LoadConfigType.LastSaved: currentConfigUri = mdsDConfig.MdsDConfig[0].LastSavedUri ?? ""; break;
					case LoadConfigType.LoadConfigUri: currentConfigUri = mdsDConfig.MdsDConfig[0].LoadConfigUri ?? ""; break;
					case LoadConfigType.None: break;
					default: break;
				}

				if (mdsDConfig.MdsDConfig[0].ChangeToModule != "")
				{
					changeToModuleName = mdsDConfig.MdsDConfig[0].ChangeToModule;
				}
				
				// The command and status variables exist only when a system group is configured;
				// without them no remote commands are accepted.
				if (mdsDConfig.MdsDConfig[0].SystemGroup != "")
				{
					cmdVar = gp.GetItemByNameGp(mdsDConfig.MdsDConfig[0].SystemGroup, "command");
					cmdVar.Mode = ItemMode.ReadAdvise;
					cmdVar.OnValue += new EventHandler(cmdVar_OnValue);
					statusVar = gp.GetItemByNameGp(mdsDConfig.MdsDConfig[0].SystemGroup, "status");
					statusVar.OnStateChange += new EventHandler(statusVar_OnStateChange);
					statusVar.Mode = ItemMode.Write;
				}
			}
				
			LoadConfig();

			this.Disposed += new EventHandler(Form1_Disposed);
			this.HandleCreated += new EventHandler(Form1_HandleCreated);
			this.FormClosing += new FormClosingEventHandler(MainForm_FormClosing);
			this.SizeChanged += new EventHandler(MainForm_SizeChanged);

			// Language switching is wired up only if the process defines this variable; otherwise
			// gpLanguage stays null and the language menu items do nothing.
			if(gp.VariableExists("$SystemCommands", "Language"))
			{
					gpLanguage = gp.GetItemByNameGp("$SystemCommands", "Language");
					gpLanguage.OnValue += new EventHandler(gpLanguage_OnValue);
					gpLanguage.Mode = ItemMode.ReadAdvise;
			}
		}
		
		/// <summary>
		/// Remembers the last state that was not minimized, so Restore can return to Normal or
		/// Maximized.
		/// </summary>
		private void MainForm_SizeChanged(object sender, EventArgs e)
		{
			if (this.WindowState != FormWindowState.Minimized)
			{
				this.oldState = this.WindowState;
			}
		}
		
		private void Restore()
		{
			if (this.WindowState == FormWindowState.Minimized)
			{
				this.WindowState = this.oldState;
			}
		}

		/// <summary>
		/// On the first state change that carries the Wom flag, writes "idle" once and then
		/// unsubscribes. Removing a new delegate works because delegates with the same target and
		/// method compare equal.
		/// </summary>
		private void statusVar_OnStateChange(object sender, EventArgs e)
		{
			if ((statusVar.State & ItemState.Wom) == ItemState.Wom)
			{
				statusVar.Value = "idle";
				statusVar.OnStateChange -= new EventHandler(statusVar_OnStateChange);
			}
		}

		/// <summary>
		/// Reads config.cfg, or config.xml when that is missing. With neither file, it returns an
		/// in-memory default row: thin frame, menu visible, load last saved. It returns null only
		/// when a file exists but holds no rows.
		/// </summary>
		private MdsDConfigDb GetMdsDConfig()
		{
			string loadName = "";
			MdsDConfigDb config = new MdsDConfigDb();

			if (File.Exists(Path.Combine(gp.ConfigPath, CONFIG_NAME)))
			{
				loadName = Path.Combine(gp.ConfigPath, CONFIG_NAME);
			}
			else if (File.Exists(Path.Combine(gp.ConfigPath, OLD_CONFIG_NAME)))
			{
				loadName = Path.Combine(gp.ConfigPath, OLD_CONFIG_NAME);
			}
			else
			{
				config.MdsDConfig.AddMdsDConfigRow(Guid.NewGuid(), FrameType.ThinFrame, true, LoadConfigType.LastSaved, "", "", "", "");
			}

			if (loadName != "")
			{
				config.ReadXml(loadName);
			}

			if (config.MdsDConfig.Count > 0)
			{
				return config;
			}
			else
			{
				return null;
			}
		}

		private void gpLanguage_OnValue(object sender, EventArgs e)
		{
			UpdateLanguage();
		}

		/// <summary>
		/// Switches the thread's UI culture, re-applies localised resources to the form, and
		/// forwards the ID to each chart. Any failure is reported in a message box, not thrown.
		/// </summary>
		private void UpdateLanguage()
		{
			try
			{
				int langId = (int)gpLanguage.Value;
				// A negative value means no explicit language is set. The low byte of the current
				// UI culture's LCID is used instead, e.g. 0x0C0A & 0xFF = 10.
				if (langId < 0)
				{
					langId = Thread.CurrentThread.CurrentUICulture.LCID & 0xFF;
				}

				System.Threading.Thread.CurrentThread.CurrentUICulture = new System.Globalization.CultureInfo(langId);
				uiCultureChanger.ApplyCulture(Thread.CurrentThread.CurrentUICulture);
				
				this.Text = "MeasurementView - " + currentConfigUri;

				foreach (KeyValuePair<Guid, ChartControl> pair in chartControls)
				{
					pair.Value.ChangeLanguage(langId);
				}
			}
			catch (Exception)
			{
				MessageBox.Show(Resource.ResourceManager.GetString("MBoxUpdateLanguageFailed"));
			}
		}

		/// <summary>
		/// Without the CLOSE right, every close is refused. Otherwise, unsaved changes prompt Yes,
		/// No or Cancel.
		/// </summary>
		private void MainForm_FormClosing(object sender, FormClosingEventArgs e)
		{
			if ((rights & Rights.CLOSE) != Rights.CLOSE)
			{
				e.Cancel = true;
				return;
			}

			if (HasChanges)
			{
				DialogResult result = MessageBox.Show(Resource.ResourceManager.GetString("MBoxAskSaveChanges"), "", MessageBoxButtons.YesNoCancel);
				if (result == DialogResult.Cancel)
				{
					e.Cancel = true;
				}
				else if (result == DialogResult.Yes)
				{
					SaveConfig();
					// When there was no file name and Save As was cancelled or rejected, the URI
					// is still empty and the close is cancelled, so nothing is lost silently.
					e.Cancel = currentConfigUri == "";
				}
			}
		}

		/// <summary>
		/// True if any chart reports its own unsaved chart settings. Otherwise the layout dataset
		/// is rebuilt from the live controls and deep-compared with oldConfig. Reading it replaces
		/// config as a side effect.
		/// </summary>
		private bool HasChanges
		{
			get
			{
				foreach (ChartControl chart in chartControls.Values)
				{
					if (chart.HasTChartConfigChanges)
					{
						return true;
					}
				}

				RecreateConfig();
				return !this.oldConfig.DeepEquals(this.config);
			}
		}

		private void gp_OnUserLogin(object sender, EventArgs e)
		{
			ApplyRights();
		}

		/// <summary>
		/// Re-reads the masked rights from the process and enables menus to match. SELECT_CHANNEL
		/// gates the whole context menu, WRITE_LAYOUT gates both save items, and OPEN_LAYOUT gates
		/// Open. Each chart then applies the same rights itself.
		/// </summary>
		private void ApplyRights()
		{
			Rights rights = (Rights)(gp.ModuleRights & rightsBitMask);
			this.rights = rights;
			if ((rights & Rights.SELECT_CHANNEL) == Rights.SELECT_CHANNEL)
			{
				contextMenuStrip.Enabled = true;
			}
			else
			{
				contextMenuStrip.Enabled = false;
			}

			if ((rights & Rights.WRITE_LAYOUT) == Rights.WRITE_LAYOUT)
			{
				saveToolStripMenuItem.Enabled = true;
				saveAsToolStripMenuItem.Enabled = true;
			}
			else
			{
				saveToolStripMenuItem.Enabled = false;
				saveAsToolStripMenuItem.Enabled = false;
			}

			if ((rights & Rights.OPEN_LAYOUT) == Rights.OPEN_LAYOUT)
			{
				openToolStripMenuItem.Enabled = true;
			}
			else
			{
				openToolStripMenuItem.Enabled = false;
			}

			foreach (ChartControl chart in chartControls.Values)
			{
				chart.ApplyRights(rights);
			}
		}

		private void gp_OnBringToFront(object sender, EventArgs e)
		{
			Restore();
			Activate();
		}
		
		/// <summary>
		/// Parses a command string such as "print('Chart1');stayontop(true)" into Command objects,
		/// then starts a worker if none runs. The variable is cleared afterwards so the same text
		/// can be sent again.
		/// </summary>
		private void cmdVar_OnValue(object sender, EventArgs e)
		{
			if ((string)cmdVar.Value == null || (string)cmdVar.Value == "")
			{
				return;
			}

			string commandStr = (string)cmdVar.Value;
			// inString is toggled by either quote character, so quoted text may hold commas,
			// brackets and semicolons. parametersStarted is true between "(" and ")".
			// parsingCommand means cmd was already created at "(".
			bool inString = false;
			bool parametersStarted = false;
			bool parsingCommand = false;
			int commandStart = 0;
			int parameterStart = -1;
			Command cmd = null;
			try
			{
				for (int i = 0; i < commandStr.Length; i++)
				{
					switch (commandStr[i])
					{
						case '(':
							if (!inString)
							{
								parametersStarted = true;
								parsingCommand = true;
								parameterStart = i + 1;
								// The text from the command start up to "(" becomes the command
								// name, e.g. "print".
								cmd = new Command(commandStr.Substring(commandStart, i - commandStart));
							}

							break;
						case ')':
							if (!inString)
							{
								parametersStarted = false;
								// The closing bracket ends the last parameter; AddParameter strips
								// spaces and quotes, so "'Chart1'" becomes Chart1.
								cmd.AddParameter(commandStr.Substring(parameterStart, i - parameterStart));
							}

							break;
						case '\'':
						case '"':
							inString = !inString;
							break;
						case ',':
							if (!inString && parametersStarted)
							{
								cmd.AddParameter(commandStr.Substring(parameterStart, i - parameterStart));
								parameterStart = i + 1;
							}
							break;
						// A semicolon outside quotes and brackets ends a command. A command with
						// no brackets, like "minimize", is created here from the text since
						// commandStart.
						case ';':
							if (inString || parametersStarted)
							{
								break;
							}

							if (!parsingCommand)
							{
								cmd = new Command(commandStr.Substring(commandStart, i - commandStart));
							}

							lock (cmdQueue)
							{
								cmdQueue.Enqueue(cmd);
							}

							cmd = null;
							parsingCommand = false;
							commandStart = i + 1;
							break;
						case '+':
						case '*':
							break;
					}

					// End of input with text left since the last semicolon. For "minimize;hide",
					// "hide" is taken with length i - commandStart + 1 so the last character is
					// included. A trailing ";" leaves commandStart past the end, so nothing is
					// queued twice.
					if (i == commandStr.Length - 1 && commandStart < i - 1)
					{
						if (!parsingCommand)
						{
							cmd = new Command(commandStr.Substring(commandStart, i - commandStart + 1));
						}

						lock (cmdQueue)
						{
							cmdQueue.Enqueue(cmd);
						}
					}
				}
			}
			catch (Exception ex)
			{
				gp.Log("Couldn't parse command string: " + commandStr.Substring(commandStart), MessageLevel.Error);
			}
			finally
			{
				// The check and the flag update share the queue lock with ExecuteCommands, so a
				// worker cannot finish between the check and the enqueue without the next call
				// noticing.
				lock (cmdQueue)
				{
					if (!IsProcessing && cmdQueue.Count > 0)
					{
						IsProcessing = true;
						ThreadPool.QueueUserWorkItem(new WaitCallback(ExecuteCommands));
					}
				}

				cmdVar.Value = "";
			}
		}

		/// <summary>
		/// Runs on a thread-pool thread and drains the queue until it is empty. Each command that
		/// touches the form or a chart is marshalled with Invoke, and any exception in one command
		/// is logged without stopping the others.
		/// </summary>
		private void ExecuteCommands(Object state)
		{
			try
			{
				statusVar.Value = "busy";
				while (true)
				{
					Command cmd = null;
					lock (cmdQueue)
					{
						if (cmdQueue.Count > 0)
						{
							cmd = cmdQueue.Dequeue();
						}
						else
						{
							// IsProcessing is cleared inside the lock, so a later enqueue always
							// either sees a running worker or starts a new one.
							IsProcessing = false;
							break;
						}
					}

					try
					{
						switch (cmd.CommandStr)
						{
							case "bringtofront":
								this.Invoke(new MethodInvoker(delegate()
								{
									activateModuleVar.Value = gp.ModuleName;
								}));

								break;
							case "minimize":
								this.Invoke(new MethodInvoker(delegate()
								{
									WindowState = FormWindowState.Minimized;
								}));

								break;
							case "hide":
								this.Invoke(new MethodInvoker(delegate()
								{
									this.Hide();
								}));

								break;
							case "show":
								this.Invoke(new MethodInvoker(delegate()
								{
									Restore();
									this.Show();
								}));

								break;
							case "close":
								this.Invoke(new MethodInvoker(delegate()
								{
									Close();
								}));

								break;
							case "stayontop":
								this.Invoke(new MethodInvoker(delegate()
								{
									// Parameters[0] must parse as a Boolean ("true" or "false");
									// otherwise the command fails and is logged.
									TopMost = Boolean.Parse(cmd.Parameters[0]);
									this.Invalidate(true);
								}));

								break;
							// Charts are matched by title, ignoring case, and only the first match
							// is used. The dates in Parameters[2] and [3] contain a comma, so they
							// must be quoted in the command string or the parser splits them.
							case "setaxis":
								string title = cmd.Parameters[0].ToLower();
								foreach (ChartControl chart in chartControls.Values)
								{
									if (chart.Title.ToLower() == title)
									{
										DateTime from = DateTime.ParseExact(cmd.Parameters[2], "HH:mm:ss, dd.MM.yyyy", null);
										DateTime to = DateTime.ParseExact(cmd.Parameters[3], "HH:mm:ss, dd.MM.yyyy", null);
										chart.Invoke(new MethodInvoker(delegate()
										{
											chart.GoTo(from, to);
										}));

										break;
									}
								}

								break;
							// The file name is relative to the config directory. The URI is
							// switched, then the layout is rebuilt on the UI thread while
							// reloadLock is held.
							case "loadproject":
								if (File.Exists(Path.Combine(gp.ConfigPath, cmd.Parameters[0])))
								{
									lock (reloadLock)
									{
										currentConfigUri = cmd.Parameters[0];
										this.Invoke(new MethodInvoker(delegate()
											{
												LoadConfig();
											}));
									}
								}
								else
								{
									gp.Log("Could not find config file " + Path.Combine(gp.ConfigPath, cmd.Parameters[0]), MessageLevel.Error);
								}

								break;
							case "reloadproject":
								lock (reloadLock)
								{
									this.Invoke(new MethodInvoker(delegate()
									{
										LoadConfig();
									}));
								}

								break;
							case "online":
								string chartTitle = cmd.Parameters[0].ToLower();
								foreach (ChartControl chart in chartControls.Values)
								{
									if (chart.Title.ToLower() == chartTitle)
									{
										if (Boolean.Parse(cmd.Parameters[1]))
										{
											chart.Invoke(new MethodInvoker(delegate()
											{
												chart.Play();
											}));
										}
										else
										{
											chart.Invoke(new MethodInvoker(delegate()
											{
												chart.Pause();
											}));
										}

										break;
									}
								}

								break;
							case "print":
								string printTitle = cmd.Parameters[0].ToLower();
								foreach (ChartControl chart in chartControls.Values)
								{
									if (chart.Title.ToLower() == printTitle)
									{
										chart.Invoke(new MethodInvoker(delegate()
										{
											chart.Print();
										}));
										break;
									}
								}

								break;
							case "printdlg":
								string printDlgTitle = cmd.Parameters[0].ToLower();
								foreach (ChartControl chart in chartControls.Values)
								{
									if (chart.Title.ToLower() == printDlgTitle)
									{
										// TopMost is cleared while the dialog is shown and then
										// set back, so the form does not stay above the dialog.
										this.Invoke(new MethodInvoker(delegate()
										{
											if (TopMost)
											{
												TopMost = false;
												chart.PrintDlg();
												TopMost = true;
											}
											else
											{
												chart.PrintDlg();
											}
										}));

										break;
									}
								}

								break;
							case "export":
								string exportTitle = cmd.Parameters[0].ToLower();
								foreach (ChartControl chart in chartControls.Values)
								{
									if (chart.Title.ToLower() == exportTitle)
									{
										chart.Invoke(new MethodInvoker(delegate()
										{
											chart.Export(cmd.Parameters[1]);
										}));
										break;
									}
								}

								break;
							case "exportdlg":
								string exportDlgTitle = cmd.Parameters[0].ToLower();
								foreach (ChartControl chart in chartControls.Values)
								{
									if (chart.Title.ToLower() == exportDlgTitle)
									{
										this.Invoke(new MethodInvoker(delegate()
										{
											if (TopMost)
											{
												TopMost = false;
												chart.ExportDlg();
												TopMost = true;
											}
											else
											{
												chart.ExportDlg();
											}
										}));

										break;
									}
								}

								break;
							default:
								gp.Log("Unknown command: " + cmd.CommandStr, MessageLevel.Error);
								break;
						}
					}
					catch (Exception e)
					{
						gp.Log("A problem has been encountered while executing following command: " + cmd.CommandStr, MessageLevel.Error);
					}
				}

				statusVar.Value = "idle";
			}
			finally
			{
				IsProcessing = false;
			}
		}
		
		/// <summary>
		/// Runs once the window handle exists, and LoadConfig also calls it for an already-created
		/// form. It gives each chart and gauge its own settings from config. A missing
		/// ConfigVersion is passed to charts as 0. Failures show a message naming the layout file.
		/// </summary>
		private void Form1_HandleCreated(object sender, EventArgs e)
		{
			try
			{
				MdsConfigDb.MdsRow row = config.Mds.FindByGuid(guid);
				if(row == null)
				{
					return;
				}

				int configVersion = row.IsConfigVersionNull() ? 0 : row.ConfigVersion;
				foreach (KeyValuePair<Guid, ChartControl> pair in chartControls)
				{
					pair.Value.LoadConfig(this.config, pair.Key, configVersion);
				}

				foreach (KeyValuePair<Guid, GaugeControl> pair in gaugeControls)
				{
					pair.Value.LoadConfig(this.config, pair.Key);
				}

				this.Text = "MeasurementView - " + currentConfigUri;
				this.Location = this.location;
				this.Invalidate(true);
			}
			catch (Exception ex)
			{
				MessageBox.Show(Resource.ResourceManager.GetString("MBoxLoadConfigFailed") + currentConfigUri);
			}
		}

		/// <summary>
		/// Charts and gauges raise Deleted when removed by the user; dropping the entry keeps the
		/// dictionaries in step with the control tree.
		/// </summary>
		private void chart_Deleted(object sender, EventArgs e)
		{
			ChartControl chart = (ChartControl)sender;
			chartControls.Remove(chart.Guid);
		}

		private void gauge_Deleted(object sender, EventArgs e)
		{
			GaugeControl gauge = (GaugeControl)sender;
			gaugeControls.Remove(gauge.Guid);
		}

		/// <summary>
		/// Stops the command and status variables, disposes every tracked chart and gauge, and
		/// disconnects from the process.
		/// </summary>
		private void Form1_Disposed(object sender, EventArgs e)
		{
			if (cmdVar != null)
			{
				cmdVar.Mode = ItemMode.Off;
			}

			if (statusVar != null)
			{
				statusVar.Mode = ItemMode.Off;
			}

			foreach (KeyValuePair<Guid, ChartControl> pair in chartControls)
			{
				pair.Value.Dispose();
			}

			foreach (KeyValuePair<Guid, GaugeControl> pair in gaugeControls)
			{
				pair.Value.Dispose();
			}

			gp.DisconnectFromGp();
		}

		/// <summary>
		/// Shared by the form, the hint label and every split panel. A right-click on the label
		/// counts as a click on the form, so new content goes into the form.
		/// </summary>
		private void Form1_MouseClick(object sender, MouseEventArgs e)
		{
			if (e.Button == MouseButtons.Right)
			{
				lastClicked = (Control)sender;

				if (lastClicked == rightClickLabel)
				{
					lastClicked = this;
				}

				this.contextMenuStrip.Show((Control)sender, e.Location);
			}
		}


		/// <summary>
		/// Creates a horizontally oriented split inside the clicked container. The Guid in Tag
		/// becomes its key when saved, and both panels are hooked so they can be split further.
		/// </summary>
		private void splitHToolStripMenuItem_Click(object sender, EventArgs e)
		{
			SplitContainer splitCtrl = new SplitContainer();
			splitCtrl.Tag = Guid.NewGuid();
			splitCtrl.Dock = DockStyle.Fill;
			splitCtrl.BorderStyle = BorderStyle.Fixed3D;
			splitCtrl.Orientation = Orientation.Horizontal;
			splitCtrl.Panel1.MouseClick += new MouseEventHandler(Form1_MouseClick);
			splitCtrl.Panel2.MouseClick += new MouseEventHandler(Form1_MouseClick);
			lastClicked.Controls.Add(splitCtrl);
			// On the form itself, bringing the fill-docked control to the front makes it take only
			// the space the menu strip leaves, and it covers the hint label.
			if (lastClicked == this)
			{
				splitCtrl.BringToFront();
			}
		}

		/// <summary>
		/// Same as the horizontal split but leaves Orientation at the SplitContainer default, which
		/// is vertical.
		/// </summary>
		private void splitVToolStripMenuItem_Click(object sender, EventArgs e)
		{
			SplitContainer splitCtrl = new SplitContainer();
			splitCtrl.Tag = Guid.NewGuid();
			splitCtrl.BorderStyle = BorderStyle.Fixed3D;
			splitCtrl.Dock = DockStyle.Fill;
			splitCtrl.Panel1.MouseClick += new MouseEventHandler(Form1_MouseClick);
			splitCtrl.Panel2.MouseClick += new MouseEventHandler(Form1_MouseClick);
			lastClicked.Controls.Add(splitCtrl);
			if (lastClicked == this)
			{
				splitCtrl.BringToFront();
			}
		}

		/// <summary>
		/// Removes the SplitContainer around the clicked panel and moves the other panel's contents
		/// up into the split's parent. Erasing from the form itself does nothing.
		/// </summary>
		private void eraseToolStripMenuItem_Click(object sender, EventArgs e)
		{
			if (lastClicked == this)
			{
				return;
			}

			Control topLevel = lastClicked.Parent.Parent;
			Control.ControlCollection subControls;
			// Controls[0] and Controls[1] of a SplitContainer are its two panels; the one not
			// clicked is kept.
			if (lastClicked.Parent.Controls[0] == lastClicked)
			{
				subControls = lastClicked.Parent.Controls[1].Controls;
			}
			else
			{
				subControls = lastClicked.Parent.Controls[0].Controls;
			}

			lastClicked.Parent.Parent.Controls.Remove(lastClicked.Parent);
			foreach (Control item in subControls)
			{
				topLevel.Controls.Add(item);
			}
		}

		/// <summary>
		/// The chart is registered under its own Guid so SaveControl, Clear and Form1_Disposed can
		/// reach it.
		/// </summary>
		private void addChartToolStripMenuItem_Click(object sender, EventArgs e)
		{
			ChartControl chart = new ChartControl(gp.ConfigPath);
			chart.Dock = DockStyle.Fill;
			lastClicked.Controls.Add(chart);
			chartControls.Add(chart.Guid, chart);
			chart.Deleted += new EventHandler(chart_Deleted);
			if (lastClicked == this)
			{
				chart.BringToFront();
			}
		}

		private void addGaugeToolStripMenuItem_Click(object sender, EventArgs e)
		{
			GaugeControl gauge = new GaugeControl(gp);
			gauge.Dock = DockStyle.Fill;
			lastClicked.Controls.Add(gauge);
			gaugeControls.Add(gauge.Guid, gauge);
			gauge.Deleted += new EventHandler(gauge_Deleted);
			if (lastClicked == this)
			{
				gauge.BringToFront();
			}
		}

		/// <summary>
		/// With no file name yet, the user picks one under the config directory; only the file name
		/// is stored in currentConfigUri.
		/// </summary>
		private void saveToolStripMenuItem_Click(object sender, EventArgs e)
		{
			if (currentConfigUri == "")
			{
				string filename;
				// Picks the first free default name; if layout000.xml and layout001.xml exist, the
				// dialog proposes layout002.xml.
				for(int i = 0; (File.Exists(Path.Combine(gp.ConfigPath, (filename = "layout" + i.ToString("000") + ".xml")))); i++);
				saveFileDlg.FileName = filename;
				if (saveFileDlg.ShowDialog() == DialogResult.OK)
				{
					// The prefix test is case-insensitive. Any path outside ConfigPath is refused,
					// because layouts are always re-opened relative to that directory.
					if (!saveFileDlg.FileName.StartsWith(gp.ConfigPath, StringComparison.OrdinalIgnoreCase))
					{
						MessageBox.Show("The config file must be saved inside the project directory.");
						return;
					}
					else
					{
						currentConfigUri = Path.GetFileName(saveFileDlg.FileName);
					}
				}
				else
				{
					return;
				}
			}

			SaveConfig();
		}

		/// <summary>
		/// Rebuilds the dataset from the live layout and writes it. It then reloads oldConfig from
		/// the written file, so HasChanges compares against disk. With no file name it hands over
		/// to Save As.
		/// </summary>
		private void SaveConfig()
		{
			RecreateConfig();

			if (currentConfigUri == "")
			{
				saveAsToolStripMenuItem_Click(this, EventArgs.Empty);
			}
			else
			{
				this.config.WriteXml(Path.Combine(gp.ConfigPath, currentConfigUri));
				oldConfig.Clear();
				oldConfig.ReadXml(Path.Combine(gp.ConfigPath, currentConfigUri));
				this.Text = "MeasurementView - " + currentConfigUri;

				// Records the saved file as LastSavedUri. This is always written to config.cfg,
				// even when the settings were read from config.xml.
				MdsDConfigDb config = GetMdsDConfig();
				if (config != null)
				{
					config.MdsDConfig[0].LastSavedUri = currentConfigUri;
					config.WriteXml(Path.Combine(gp.ConfigPath, CONFIG_NAME));
				}
			}
		}

		/// <summary>
		/// Replaces config with a fresh dataset holding one Mds row for this window. The tree below
		/// it is added by SaveControl. If the form holds more than one top-level layout control,
		/// the last one becomes FirstControlGuid.
		/// </summary>
		private void RecreateConfig()
		{
			this.config = new MdsConfigDb();
			MdsConfigDb.MdsRow mdsRow = this.config.Mds.NewMdsRow();
			mdsRow.Guid = this.guid;
			mdsRow.Height = this.Height;
			mdsRow.Width = this.Width;
			mdsRow.Location = this.Location;
			mdsRow.ConfigVersion = CONFIG_VERSION;

			for (int i = 0; i < this.Controls.Count; i++)
			{
				if (Controls[i] is SplitContainer || Controls[i] is ChartControl || Controls[i] is GaugeControl)
				{
					mdsRow.FirstControlGuid = SaveControl(this.Controls[i]);
				}
			}

			this.config.Mds.AddMdsRow(mdsRow);
		}

		/// <summary>
		/// Saves under a new file name with new Guids for the window and every chart and gauge.
		/// This keeps the new file from sharing keys with the one it was loaded from. The layout is
		/// then reloaded from the new file.
		/// </summary>
		private void saveAsToolStripMenuItem_Click(object sender, EventArgs e)
		{
			string filename;
			for (int i = 0; (File.Exists(Path.Combine(gp.ConfigPath, (filename = "layout" + i.ToString("000") + ".xml")))); i++) ;
			saveFileDlg.FileName = filename;
			if (saveFileDlg.ShowDialog() == DialogResult.OK)
			{
				if (!saveFileDlg.FileName.StartsWith(gp.ConfigPath, StringComparison.OrdinalIgnoreCase))
				{
					MessageBox.Show("The config file must be saved inside the project directory.");
					return;
				}
				else
				{
					currentConfigUri = Path.GetFileName(saveFileDlg.FileName);
					guid = Guid.NewGuid();

					foreach (ChartControl chart in chartControls.Values)
					{
						// A chart that has a file named by its current Guid in the config
						// directory is marked as changed before the Guid is replaced.
						if (File.Exists(Path.Combine(gp.ConfigPath, chart.Guid.ToString())))
						{
							chart.HasTChartConfigChanges = true;
						}

						chart.Guid = Guid.NewGuid();
					}

					foreach (GaugeControl gauge in gaugeControls.Values)
					{
						gauge.Guid = Guid.NewGuid();
					}

					SaveConfig();
					LoadConfig();
				}
			}
		}

		/// <summary>
		/// Writes one node and, for a split, both subtrees depth-first. It returns the node's Guid
		/// for the parent row to reference. Only the first control in each panel is saved; an empty
		/// panel leaves its column null. Any other control type throws.
		/// </summary>
		private Guid SaveControl(Control control)
		{
			Guid thisControl;
			if (control is SplitContainer)
			{
				SplitContainer split = (SplitContainer)control;

				MdsConfigDb.SplitContainerRow row = this.config.SplitContainer.NewSplitContainerRow();

				thisControl = (Guid)split.Tag;
				row.Guid = thisControl;
				if (split.Panel1.Controls.Count > 0)
				{
					row.ContentContainer1Guid = SaveControl(split.Panel1.Controls[0]);
				}
				if (split.Panel2.Controls.Count > 0)
				{
					row.ContentContainer2Guid = SaveControl(split.Panel2.Controls[0]);
				}

				row.SplitVertical = split.Orientation == Orientation.Vertical ? true : false;
				row.SplitterPosition = split.SplitterDistance;
				this.config.SplitContainer.AddSplitContainerRow(row);

			}
			else if (control is ChartControl)
			{
				thisControl = ((ChartControl)control).SaveConfig(this.config);
			}
			else if (control is GaugeControl)
			{
				thisControl = ((GaugeControl)control).SaveConfig(this.config);
			}
			else
			{
				throw new Exception("Invalid control: " + control.GetType());
			}

			return thisControl;
		}
		
		/// <summary>
		/// Does nothing without an existing file. Otherwise it clears the layout, reads the file
		/// into both datasets, restores window geometry and rebuilds the control tree. Rights are
		/// re-applied even when loading fails.
		/// </summary>
		private void LoadConfig()
		{
			if (currentConfigUri == "" || !File.Exists(Path.Combine(gp.ConfigPath, currentConfigUri)))
			{
				return;
			}

			try
			{
				bool set_min = false;
				// A minimized window is first restored to Normal so sizes and splitter positions
				// apply to a real window size; it is minimized again at the end.
				if (WindowState == FormWindowState.Minimized)
				{
					WindowState = FormWindowState.Normal;
					set_min = true;
				}
				
				Clear();

				config.ReadXml(Path.Combine(gp.ConfigPath, currentConfigUri));
				oldConfig.ReadXml(Path.Combine(gp.ConfigPath, currentConfigUri));
				this.Text = "MeasurementView - " + currentConfigUri;

				// Only the first Mds row is used; it supplies the window key, size and location.
				guid = config.Mds[0].Guid;
				this.Height = config.Mds[0].Height;
				this.Width = config.Mds[0].Width;
				this.Location = this.location = config.Mds[0].Location;

				if (!config.Mds[0].IsNull("FirstControlGuid"))
				{
					CreateControl(config.Mds[0].FirstControlGuid, this).BringToFront();
				}
				

				// Before the handle exists, HandleCreated does this step later. Here it runs
				// directly, and config is rebuilt from the new controls.
				if (IsHandleCreated)
				{
					Form1_HandleCreated(this, EventArgs.Empty);
					RecreateConfig();
				}

				if (set_min)
				{
					WindowState = FormWindowState.Minimized;
				}
			}
			catch (Exception e)
			{
				MessageBox.Show(Resource.ResourceManager.GetString("MBoxLoadConfigFailed") + currentConfigUri);
			}

			ApplyRights();
		}

		/// <summary>
		/// Collects splitter distances in pre-order: a split, then everything in Panel1, then
		/// Panel2.
		/// </summary>
		private void GetSplitterPositions(Control baseControl, Queue<int> resultList)
		{
			foreach (object ctrl in baseControl.Controls)
			{
				if (ctrl is SplitContainer)
				{
					SplitContainer split = (SplitContainer)ctrl;
					resultList.Enqueue(split.SplitterDistance);
					GetSplitterPositions(split.Panel1, resultList);
					GetSplitterPositions(split.Panel2, resultList);
				}
			}
		}

		/// <summary>
		/// Walks the same pre-order as GetSplitterPositions, so the tree shape must not change
		/// between the two calls. Each split moves halfway toward the stored value: 200 with a
		/// stored 100 becomes 200 - 100/2 = 150.
		/// </summary>
		private void SetSplitterPositions(Control baseControl, Queue<int> resultList)
		{
			foreach (object ctrl in baseControl.Controls)
			{
				if (ctrl is SplitContainer)
				{
					SplitContainer split = (SplitContainer)ctrl;
					split.SplitterDistance -= (split.SplitterDistance - resultList.Dequeue()) / 2;
					SetSplitterPositions(split.Panel1, resultList);
					SetSplitterPositions(split.Panel2, resultList);
				}
			}
		}

		/// <summary>
		/// Removes and disposes every tracked chart and gauge and the top-level split, then empties
		/// both dictionaries and both datasets.
		/// </summary>
		private void Clear()
		{
			foreach (KeyValuePair<Guid, ChartControl> pair in chartControls)
			{
				pair.Value.Parent.Controls.Remove(pair.Value);
				pair.Value.Dispose();
			}

			foreach (KeyValuePair<Guid, GaugeControl> pair in gaugeControls)
			{
				pair.Value.Parent.Controls.Remove(pair.Value);
				pair.Value.Dispose();
			}

			foreach (Control ctrl in this.Controls)
			{
				if (ctrl is SplitContainer)
				{
					ctrl.Parent.Controls.Remove(ctrl);
					ctrl.Dispose();
					// Stops after the first split, since removing from this.Controls while
					// enumerating it would change the collection; that split holds all nested
					// splits.
					break;
				}
			}

			chartControls.Clear();
			gaugeControls.Clear();

			this.config.Clear();
			this.oldConfig.Clear();
		}

		/// <summary>
		/// Rebuilds the node with the given Guid under targetControl, looking in the split, chart
		/// and gauge tables in that order. It throws if the Guid is in none of them.
		/// </summary>
		private Control CreateControl(Guid guid, Control targetControl)
		{
			MdsConfigDb.SplitContainerRow splitRow = config.SplitContainer.FindByGuid(guid);
			DataRow row;
			
			if (splitRow != null)
			{
				row = splitRow;
				MdsConfigDb.SplitContainerRow currentRow = (MdsConfigDb.SplitContainerRow)row;
				SplitContainer split = new SplitContainer()
				{
					Dock = DockStyle.Fill,
					BorderStyle = BorderStyle.Fixed3D,
					Orientation = currentRow.SplitVertical ? Orientation.Vertical : Orientation.Horizontal,
					Tag = currentRow.Guid
				};

				split.Panel1.MouseClick += new MouseEventHandler(Form1_MouseClick);
				split.Panel2.MouseClick += new MouseEventHandler(Form1_MouseClick);

				// The split is added before SplitterDistance is set, so its size comes from the
				// parent. A distance that does not fit raises InvalidOperationException, which is
				// ignored and leaves the default distance.
				targetControl.Controls.Add(split);
				
				try
				{
					split.SplitterDistance = currentRow.SplitterPosition;
				}
				catch (InvalidOperationException e)
				{ }
				
				if (!currentRow.IsNull("ContentContainer1Guid"))
				{
					CreateControl(currentRow.ContentContainer1Guid, split.Panel1);
				}
				
				if (!currentRow.IsNull("ContentContainer2Guid"))
				{
					CreateControl(currentRow.ContentContainer2Guid, split.Panel2);
				}

				return split;
			}
			
			MdsConfigDb.ChartControlRow chartRow = config.ChartControl.FindByGuid(guid);
			row = chartRow;
			if (chartRow != null)
			{
				MdsConfigDb.ChartControlRow currentRow = (MdsConfigDb.ChartControlRow)row;
				ChartControl chart = new ChartControl(gp.ConfigPath);
				chart.Dock = DockStyle.Fill;
				targetControl.Controls.Add(chart);
				// The chart is keyed by the stored Guid; its settings are loaded later in
				// Form1_HandleCreated through that key.
				chartControls.Add(guid, chart);
				chart.Deleted += new EventHandler(chart_Deleted);
				return chart;
			}
			
			MdsConfigDb.GaugeControlRow gaugeRow = config.GaugeControl.FindByGuid(guid);
			row = gaugeRow;
			if (gaugeRow != null)
			{
				MdsConfigDb.GaugeControlRow currentRow = (MdsConfigDb.GaugeControlRow)row;
				GaugeControl gauge = new GaugeControl(gp);
				gauge.Dock = DockStyle.Fill;
				targetControl.Controls.Add(gauge);
				gaugeControls.Add(guid, gauge);
				gauge.Deleted += new EventHandler(gauge_Deleted);
				return gauge;
			}
			
			throw new Exception("Can't find element in config: " + guid);
		}

		private void newToolStripMenuItem_Click(object sender, EventArgs e)
		{
			Clear();
			currentConfigUri = "";
		}

		/// <summary>
		/// A file chosen outside the config directory is copied in first, because layouts are
		/// always loaded relative to ConfigPath. If a file with that name is already there, nothing
		/// is overwritten and the open is abandoned.
		/// </summary>
		private void openToolStripMenuItem_Click(object sender, EventArgs e)
		{
			if (openFileDlg.ShowDialog() == DialogResult.OK)
			{
				string filename = Path.GetFileName(openFileDlg.FileName);
				if (filename == "")
				{
					return;
				}

				if (!openFileDlg.FileName.StartsWith(gp.ConfigPath, StringComparison.OrdinalIgnoreCase))
				{
					if (!File.Exists(Path.Combine(gp.ConfigPath, filename)))
					{
						File.Copy(openFileDlg.FileName, Path.Combine(gp.ConfigPath, filename));
					}
					else
					{
						MessageBox.Show(Resource.ResourceManager.GetString("MBoxCopyConfigToModuleDirFailed1") + filename + Resource.ResourceManager.GetString("MBoxCopyConfigToModuleDirFailed2"));
						return;
					}
				}

				currentConfigUri = filename;
				LoadConfig();
			}
		}
		
		private void changeToModuleToolStripMenuItem_Click(object sender, EventArgs e)
		{
			if (changeToModuleName != "" && activateModuleVar != null)
			{
				activateModuleVar.Value = changeToModuleName;
			}
		}

		private void logInToolStripMenuItem_Click(object sender, EventArgs e)
		{
			gp.ShowLoginDialog(this);
		}

		private void logOutToolStripMenuItem_Click(object sender, EventArgs e)
		{
			gp.Logoff();
		}

		/// <summary>
		/// Only writes the process language variable; the culture changes when gpLanguage_OnValue
		/// sees the new value.
		/// </summary>
		private void englishToolStripMenuItem_Click(object sender, EventArgs e)
		{
			if (gpLanguage != null)
			{
				gpLanguage.Value = 9;
			}
		}

		private void deutschToolStripMenuItem_Click(object sender, EventArgs e)
		{
			if (gpLanguage != null)
			{
				gpLanguage.Value = 7;
			}
		}

		private void españolToolStripMenuItem_Click(object sender, EventArgs e)
		{
			if (gpLanguage != null)
			{
				gpLanguage.Value = 10;
			}
		}

		private void portuguesToolStripMenuItem_Click(object sender, EventArgs e)
		{
			if (gpLanguage != null)
			{
				gpLanguage.Value = 22;
			}
		}

		private void closeToolStripMenuItem_Click(object sender, EventArgs e)
		{
			Close();
		}

		/// <summary>
		/// Rebuilds config from the layout once the form is first shown.
		/// </summary>
		private void MainForm_Shown(object sender, EventArgs e)
		{
			RecreateConfig();
		}

		private void MainForm_Layout(object sender, LayoutEventArgs e)
		{
			// Centers the hint label; with a form width of 800 and a label width of 200 it sits at
			// x = 300.
			this.rightClickLabel.Location = new Point((this.Width - this.rightClickLabel.Width) / 2, (this.Height - this.rightClickLabel.Height) / 2);
		}

		/// <summary>
		/// Each main-menu chart action forwards to the chart that holds focus and does nothing when
		/// none does.
		/// </summary>
		private void navigateToolStripMenuItem_Click(object sender, EventArgs e)
		{
			ChartControl chart = GetActiveChartControl();
			if (chart != null)
			{
				chart.navigateToolStripMenuItem_Click(sender, e);
			}
		}

		private void zoomToolStripMenuItem_Click(object sender, EventArgs e)
		{
			ChartControl chart = GetActiveChartControl();
			if (chart != null)
			{
				chart.zoomToolStripMenuItem_Click(sender, e);
			}
		}

		private void dateTimeToolStripMenuItem_Click(object sender, EventArgs e)
		{
			ChartControl chart = GetActiveChartControl();
			if (chart != null)
			{
				chart.dateTimeToolStripMenuItem_Click(sender, e);
			}
		}

		private void timeSpanToolStripMenuItem_Click(object sender, EventArgs e)
		{
			ChartControl chart = GetActiveChartControl();
			if (chart != null)
			{
				chart.timeSpanToolStripMenuItem_Click(sender, e);
			}
		}

		private void settingsToolStripMenuItem_Click(object sender, EventArgs e)
		{
			ChartControl chart = GetActiveChartControl();
			if (chart != null)
			{
				chart.settingsToolStripMenuItem_Click(sender, e);
			}
		}

		private void selectChannelToolStripMenuItem_Click(object sender, EventArgs e)
		{
			ChartControl chart = GetActiveChartControl();
			if (chart != null)
			{
				chart.selectChannelsToolStripMenuItem_Click(sender, e);
			}
		}

		private void settingsToolStripMenuItem1_Click(object sender, EventArgs e)
		{
			ChartControl chart = GetActiveChartControl();
			if (chart != null)
			{
				chart.optionsToolStripMenuItem_Click(sender, e);
			}
		}

		private void deleteToolStripMenuItem_Click(object sender, EventArgs e)
		{
			ChartControl chart = GetActiveChartControl();
			if (chart != null)
			{
				chart.deleteToolStripMenuItem_Click(sender, e);
			}
		}

		/// <summary>
		/// Enables the chart menu items only when a chart has focus, and sets the toolbar check
		/// marks from that chart's toolbar visibility.
		/// </summary>
		private void chartToolStripMenuItem_DropDownOpening(object sender, EventArgs e)
		{
			ChartControl chart = GetActiveChartControl();
			bool chartIsSelected = chart != null;
			foreach (ToolStripItem item in this.chartToolStripMenuItem.DropDownItems)
			{
				item.Enabled = chartIsSelected;
			}

			if (!chartIsSelected)
			{
				return;
			}

			this.navigateToolStripMenuItem.Checked = chart.navigateToolStrip.Visible;
			this.zoomToolStripMenuItem.Checked = chart.zoomToolStrip.Visible;
			this.dateTimeToolStripMenuItem.Checked = chart.dateTimeToolStrip.Visible;
			this.timeSpanToolStripMenuItem.Checked = chart.timeSpanToolStrip.Visible;
			this.settingsToolStripMenuItem.Checked = chart.settingsToolStrip.Visible;
		}

		/// <summary>
		/// Follows ActiveControl down through nested SplitContainers until a ChartControl is found,
		/// or returns null if the chain ends at something else.
		/// </summary>
		private ChartControl GetActiveChartControl()
		{
			ChartControl chart = this.ActiveControl as ChartControl;
			SplitContainer split = this.ActiveControl as SplitContainer;
			while (chart == null && split != null)
			{
				chart = split.ActiveControl as ChartControl;
				split = split.ActiveControl as SplitContainer;
			}

			return chart;
		}

		[DllImport("GpIpc.dll", EntryPoint = "GpModuleHelp")]
		private static extern bool GpModuleHelp(IntPtr caller, string module_name, bool editor, string chapter);

		[DllImport("user32.dll", EntryPoint = "SetForegroundWindow")]
		public static extern bool SetForegroundWindow(IntPtr hWnd);

		private void showHelpToolStripMenuItem_Click(object sender, EventArgs e)
		{
			GpModuleHelp(this.Handle, "MeasurementView", false, null);
		}

		/// <summary>
		/// One parsed remote command. The name is trimmed and lower-cased so the switch in
		/// ExecuteCommands can match it regardless of case. Parameters keep their order and are
		/// stripped of spaces and quote characters.
		/// </summary>
		class Command
		{
			internal List<string> Parameters { get; private set; }

			private string commandStr;
			internal string CommandStr
			{
				get { return commandStr; }
				set
				{
					commandStr = value.Trim().ToLower();
				}
			}

			internal Command()
			{
				this.Parameters = new List<string>(5);
			}

			internal Command(string command)
				: this()
			{
				this.CommandStr = command;
			}

			internal void AddParameter(string parameter)
			{
				Parameters.Add(parameter.Trim(new char[] { ' ', '\'', '"' }));
			}
		}


	}
}
