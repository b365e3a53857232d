/*
 * Lets a user build a layout of nested SplitContainers holding ChartControl and GaugeControl
 * instances, and saves and restores that layout as XML files below gp.ConfigPath. The constructor
 * checks module rights, reads module settings from config.cfg or config.xml, wires variables
 * obtained from gp and loads the last saved or a specified layout. Two MdsConfigDb datasets are
 * shared: RecreateConfig rebuilds config from the live controls, while oldConfig holds what was
 * last read from or written to disk, and comparing them reveals unsaved changes. Text commands
 * written to a command variable are parsed into cmdQueue and run on a thread-pool worker that
 * marshals UI work back with Invoke. Loading runs Clear, reads the file, rebuilds controls with
 * CreateControl, applies per-control settings once the window handle exists, then calls
 * ApplyRights.
 */
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using Velvibex.GaldaTia.GpClientIntf;
using Velvibex.GaldaTia.Ms.Common;
using Velvibex.GaldaTia.Mds;
using Velvibex.GaldaTia.Mds.Common;

namespace Velvibex.GaldaTia.Mds.Gui
{
  public partial class MainForm : Form
  {
    /// <summary>
    /// Module settings file. GetMdsDConfig checks it first, and it is the only name SaveConfig
    /// writes settings back to.
    /// </summary>
    private const string CONFIG_NAME = "config.cfg";
    /// <summary>
    /// Fallback settings file, read only when CONFIG_NAME is absent; after a layout is saved,
    /// settings are written under CONFIG_NAME.
    /// </summary>
    private const string OLD_CONFIG_NAME = "config.xml";
    /// <summary>
    /// Stored in each saved Mds row. Rows without a version are read as 0, and that number is
    /// handed to each chart's LoadConfig.
    /// </summary>
    private const ushort CONFIG_VERSION = 1;

    /// <summary>
    /// Identifies this form's Mds row in config. LoadConfig replaces it from the loaded file, and
    /// Save As regenerates it so the new file has its own ids.
    /// </summary>
    private Guid guid;
    /// <summary>
    /// Start position applied in Form1_HandleCreated; overwritten with the stored location whenever
    /// a layout loads.
    /// </summary>
    private Point location = new Point(100, 100);

    /// <summary>
    /// Container the last right-click landed on, either the form or a split panel. The context menu
    /// handlers add content to it or erase around it, so they rely on Form1_MouseClick having set
    /// it first.
    /// </summary>
    private Control lastClicked = null;

    private ApplicationIntf gp = new ApplicationIntf();
    private ValueItem activateModuleVar;
    private ValueItem cmdVar;
    private ValueItem statusVar;

    /// <summary>
    /// Replaced by a new instance in RecreateConfig on every save and change check, so references
    /// taken earlier go stale after those calls.
    /// </summary>
    private MdsConfigDb config = new MdsConfigDb();
    /// <summary>
    /// Snapshot of the layout file as it is on disk, read in LoadConfig and SaveConfig; HasChanges
    /// compares config against it.
    /// </summary>
    private MdsConfigDb oldConfig = new MdsConfigDb();
    /// <summary>
    /// File name relative to gp.ConfigPath, not a full path. Empty means the layout has not been
    /// saved or opened, which makes saving prompt for a name.
    /// </summary>
    private string currentConfigUri = "";

    /// <summary>
    /// Keyed by the Guid of each control's config row. Entries should match controls in the tree;
    /// Deleted events and Clear remove them.
    /// </summary>
    private Dictionary<Guid, ChartControl> chartControls = new Dictionary<Guid, ChartControl>(10);
    private Dictionary<Guid, GaugeControl> gaugeControls = new Dictionary<Guid, GaugeControl>(10);

    private SaveFileDialog saveFileDlg = new SaveFileDialog() { CreatePrompt = false, OverwritePrompt = true, DefaultExt = "xml", Filter = "*.xml|*.xml" };
    private OpenFileDialog openFileDlg = new OpenFileDialog() { DefaultExt = "xml", Filter = "*.xml|*.xml" };

    private string changeToModuleName = "";

    /// <summary>
    /// Filled by cmdVar_OnValue and drained by ExecuteCommands on a pool thread; every access locks
    /// on the queue itself.
    /// </summary>
    private Queue<Command> cmdQueue = new Queue<Command>(10);
    /// <summary>
    /// True while a worker is draining cmdQueue. It is set and cleared under the queue lock, so at
    /// most one worker runs at a time.
    /// </summary>
    private volatile bool IsProcessing;
    /// <summary>
    /// Serializes the "loadproject" and "reloadproject" commands so currentConfigUri cannot change
    /// between being set and the reload.
    /// </summary>
    private readonly object reloadLock = new object();
    private Rights rights;
    /// <summary>
    /// Mask with the low n bits set, n being the number of Rights members. Shifting uint.MaxValue
    /// right and then left by n clears its low n bits, and the complement keeps only those bits.
    /// With 5 members, MaxValue &gt;&gt; 5 &lt;&lt; 5 is 0xFFFFFFE0 and the mask is 0x1F, so rights
    /// bits above the enum's range are dropped.
    /// </summary>
    private readonly uint rightsBitMask = ~(uint.MaxValue >> Enum.GetValues(typeof(Rights)).Length << Enum.GetValues(typeof(Rights)).Length);

    private ValueItem gpLanguage;
    /// <summary>
    /// Last non-minimized window state, used by Restore when the form is brought back.
    /// </summary>
    private FormWindowState oldState;
    /// <summary>
    /// Reading this property has a side effect: it replaces config with a fresh snapshot of the
    /// live layout. A pending chart-settings change counts as a change before any dataset
    /// comparison is made.
    /// </summary>
    private bool HasChanges
    {
      get
      {
        foreach (var chartControl in chartControls.Values)
        {
          if (chartControl.HasTChartConfigChanges)
          {
            return true;
          }
        }

        // has something changed -> save
        RecreateConfig();
        return !oldConfig.DeepEquals(config);
      }
    }

    /// <summary>
    /// Native help entry point, called by showHelpToolStripMenuItem_Click with this form's handle.
    /// </summary>
    [System.Runtime.InteropServices.DllImport("Gp8Ipc.dll")]
    private static extern bool GpModuleHelp(IntPtr caller, string module_name, bool editor, string chapter);
    [System.Runtime.InteropServices.DllImport("user32.dll")]
    public static extern bool SetForegroundWindow(IntPtr hWnd);

    /// <summary>
    /// Order matters here. Rights are checked before anything else is wired, paths and variables
    /// are set before LoadConfig, and the HandleCreated handler is attached so per-control settings
    /// are applied once a handle exists.
    /// </summary>
    public MainForm()
    {
      InitializeComponent();

      guid = Guid.NewGuid();

      gp.ConnectToGp();
      gp.CheckLicence(7, 30);
      rights = (Rights)(gp.ModuleRights & rightsBitMask);

      // Repeats the login dialog until the Edit right is granted. Refusing disconnects and returns
      // early, which leaves the rest of the setup undone.
      while ((rights & Rights.Edit) != Rights.Edit)
      {
        if (MessageBox.Show(Resource.ResourceManager.GetString("StartUpDenied"), Text, MessageBoxButtons.YesNo) == DialogResult.Yes)
        {
          gp.ShowLoginDialog(this);
          rights = (Rights)(gp.ModuleRights & rightsBitMask);
        }
        else
        {
          gp.DisconnectFromGp();

          // The exit is deferred to the Load event rather than done inside the constructor.
          Load += (e, y) =>
          {
            Application.Exit();
          };
          return;
        }
      }

      string configPath = gp.ConfigPath;
      // Drops the last two segments of the config path, with or without a trailing backslash. For
      // C:\P\A\C\ the inner search starts at the second-last character and finds the backslash at
      // index 6; the outer search from index 5 finds index 4, giving C:\P\USER_DAT\SQL\GP.UDL.
      string udlPath = configPath.Substring(0, configPath.LastIndexOf('\\', configPath.LastIndexOf('\\', configPath.Length - 2, configPath.Length - 1) - 1)) + "\\USER_DAT\\SQL\\GP.UDL";
      if (File.Exists(udlPath))
      {
        GaldaTiaInterface.DbConnectionString = "File Name = " + udlPath;
      }

      GaldaTiaInterface.CurrentInstance = gp;

      // Relative names such as currentConfigUri, and the starting folder of both dialogs, all
      // resolve against gp.ConfigPath.
      Environment.CurrentDirectory = openFileDlg.InitialDirectory = saveFileDlg.InitialDirectory = gp.ConfigPath;

      activateModuleVar = gp.GetItemByNameGp("$SystemCommands", "ActivateModule");
      activateModuleVar.Mode = Types.ItemMode.Goout;

      gp.OnBringToFront += gp_OnBringToFront;
      gp.OnUserLogin += gp_OnUserLogin;

      // Only the first settings row is used. A null result, from a settings file with no rows,
      // skips this block and keeps the designer defaults.
      MdsDConfigDb mdsDConfig = GetMdsDConfig();
      if (mdsDConfig != null)
      {
        FormBorderStyle = mdsDConfig.MdsDConfig[0].FrameType == FrameType.None ? FormBorderStyle.None : FormBorderStyle.Sizable;
        menuStrip.Visible = mdsDConfig.MdsDConfig[0].MenuVisible;

        switch (mdsDConfig.MdsDConfig[0].LoadConfigType)
        {
          case LoadConfigType.LastSaved:
            // LastSaved falls back to an empty name when none was recorded; LoadConfig then does
            // nothing.
            currentConfigUri = mdsDConfig.MdsDConfig[0].LastSavedUri ?? "";
            break;

          case LoadConfigType.Specified:
            currentConfigUri = mdsDConfig.MdsDConfig[0].LoadConfigUri;
            break;
        }

        if (mdsDConfig.MdsDConfig[0].ChangeToModule != "")
        {
          changeToModuleName = mdsDConfig.MdsDConfig[0].ChangeToModule;
        }

        // The command and status variables are only wired when a system group is configured.
        // cmdVar and statusVar are therefore either both set or both null, and ExecuteCommands can
        // only start when they are set.
        if (mdsDConfig.MdsDConfig[0].SystemGroup != "")
        {
          cmdVar = gp.GetItemByNameGp(mdsDConfig.MdsDConfig[0].SystemGroup, "command");
          cmdVar.Mode = Types.ItemMode.InGoout;
          cmdVar.OnValue += cmdVar_OnValue;

          statusVar = gp.GetItemByNameGp(mdsDConfig.MdsDConfig[0].SystemGroup, "status");
          statusVar.OnStateChange += statusVar_OnStateChange;
          statusVar.Mode = Types.ItemMode.Goout;
        }
      }

      LoadConfig();

      Disposed += Form1_Disposed;
      HandleCreated += Form1_HandleCreated;
      FormClosing += MainForm_FormClosing;
      SizeChanged += MainForm_SizeChanged;

      // The language variable is optional. When it is absent, gpLanguage stays null and the
      // language menu items do nothing.
      if (gp.VariableExists("$SystemCommands", "Language"))
      {
        gpLanguage = gp.GetItemByNameGp("$SystemCommands", "Language");
        gpLanguage.OnValue += gpLanguage_OnValue;
        gpLanguage.Mode = Types.ItemMode.InGoout;
      }
    }

    /// <summary>
    /// Remembers the state before minimizing, so Restore can return to Maximized or Normal as it
    /// was.
    /// </summary>
    private void MainForm_SizeChanged(object sender, EventArgs e)
    {
      if (WindowState != FormWindowState.Minimized)
      {
        oldState = WindowState;
      }
    }

    private void Restore()
    {
      if (WindowState == FormWindowState.Minimized)
      {
        WindowState = oldState;
      }
    }

    /// <summary>
    /// One-shot: the first time the status variable reports no active connection, it is set to
    /// "idle" and the handler unsubscribes itself.
    /// </summary>
    private void statusVar_OnStateChange(object sender, EventArgs e)
    {
      if ((statusVar.State & Types.ItemState.NoActiveConnection) == Types.ItemState.NoActiveConnection)
      {
        statusVar.Value = "idle";
        statusVar.OnStateChange -= statusVar_OnStateChange;
      }
    }

    /// <summary>
    /// Returns null only when a settings file exists but holds no rows. If neither file exists, it
    /// returns an in-memory default row (custom frame, menu visible, load last saved, empty
    /// strings) without writing it to disk.
    /// </summary>
    private MdsDConfigDb GetMdsDConfig()
    {
      string configUri = "";
      MdsDConfigDb mdsDConfig = new MdsDConfigDb();

      if (File.Exists(Path.Combine(gp.ConfigPath, CONFIG_NAME)))
      {
        configUri = Path.Combine(gp.ConfigPath, CONFIG_NAME);
      }
      else if (File.Exists(Path.Combine(gp.ConfigPath, OLD_CONFIG_NAME)))
      {
        configUri = Path.Combine(gp.ConfigPath, OLD_CONFIG_NAME);
      }
      else
      {
        mdsDConfig.MdsDConfig.AddMdsDConfigRow(Guid.NewGuid(), FrameType.Custom, true, LoadConfigType.LastSaved, "", "", "", "");
      }

      if (configUri != "")
      {
        mdsDConfig.ReadXml(configUri);
      }

      if (mdsDConfig.MdsDConfig.Count > 0)
      {
        return mdsDConfig;
      }

      return null;
    }

    private void gpLanguage_OnValue(object sender, EventArgs e)
    {
      UpdateLanguage();
    }

    /// <summary>
    /// A negative language value keeps the current language by reusing the low 8 bits of the
    /// current UI culture's LCID. The resulting number builds a CultureInfo that is applied to this
    /// form and passed to every chart. Any failure, such as a number that is not a valid culture,
    /// ends in a message box.
    /// </summary>
    private void UpdateLanguage()
    {
      try
      {
        int lang = (int)gpLanguage.Value;
        if (lang < 0)
        {
          lang = Thread.CurrentThread.CurrentUICulture.LCID & 0xFF;
        }
        Thread.CurrentThread.CurrentUICulture = new CultureInfo(lang);
        uiCultureChanger.ApplyCulture(Thread.CurrentThread.CurrentUICulture);
        Text = "MeasurementView - " + currentConfigUri;

        foreach (var chartControl in chartControls.Values)
        {
          chartControl.ChangeLanguage(lang);
        }
      }
      catch (Exception)
      {
        MessageBox.Show(Resource.ResourceManager.GetString("MBoxUpdateLanguageFailed"));
      }
    }

    /// <summary>
    /// Without the Close right the form never closes. With unsaved changes, Yes saves but still
    /// cancels if no file name was chosen (Save As cancelled), No closes without saving, and Cancel
    /// keeps the form open.
    /// </summary>
    private void MainForm_FormClosing(object sender, FormClosingEventArgs e)
    {
      if ((rights & Rights.Close) != Rights.Close)
      {
        e.Cancel = true;
        return;
      }

      if (HasChanges)
      {
        switch (MessageBox.Show(Resource.ResourceManager.GetString("MBoxAskSaveChanges"), "", MessageBoxButtons.YesNoCancel))
        {
          case DialogResult.Yes:
            SaveConfig();
            e.Cancel = currentConfigUri == "";
            break;

          case DialogResult.Cancel:
            e.Cancel = true;
            break;
        }
      }
    }

    private void gp_OnUserLogin(object sender, EventArgs e)
    {
      ApplyRights();
    }

    /// <summary>
    /// Re-reads rights from gp on every call. Config enables the layout context menu, Save enables
    /// Save and Save As, Open enables Open, and each chart receives the same rights for its own
    /// menus.
    /// </summary>
    private void ApplyRights()
    {
      Rights newRights = (Rights)(gp.ModuleRights & rightsBitMask);
      rights = newRights;

      if ((newRights & Rights.Config) == Rights.Config)
      {
        contextMenuStrip.Enabled = true;
      }
      else
      {
        contextMenuStrip.Enabled = false;
      }

      if ((newRights & Rights.Save) == Rights.Save)
      {
        saveToolStripMenuItem.Enabled = true;
        saveAsToolStripMenuItem.Enabled = true;
      }
      else
      {
        saveToolStripMenuItem.Enabled = false;
        saveAsToolStripMenuItem.Enabled = false;
      }

      if ((newRights & Rights.Open) == Rights.Open)
      {
        openToolStripMenuItem.Enabled = true;
      }
      else
      {
        openToolStripMenuItem.Enabled = false;
      }

      foreach (var chartControl in chartControls.Values)
      {
        chartControl.ApplyRights(newRights);
      }
    }

    /// <summary>
    /// Returns a minimized window to its previous state before activating it.
    /// </summary>
    private void gp_OnBringToFront(object sender, EventArgs e)
    {
      Restore();
      Activate();
    }

    /// <summary>
    /// Splits the string into commands separated by ';', each optionally followed by a
    /// parenthesized, comma-separated parameter list; quotes (' or ") protect commas, semicolons
    /// and parentheses inside a parameter. For online('Chart1', true);show, the '(' creates
    /// "online", the ',' adds 'Chart1', the ')' adds " true", the ';' enqueues the command, and the
    /// end-of-string check enqueues "show".
    /// </summary>
    private void cmdVar_OnValue(object sender, EventArgs e)
    {
      // Null or empty values are ignored; this handler clears the variable to "" after each parse.
      if (((string)cmdVar.Value) == null || ((string)cmdVar.Value) == "")
      {
        return;
      }

      string cmdVarStr = (string)cmdVar.Value;
      bool bInSQOut = false;
      bool bInRndOut = false;
      bool bParamCmd = false;
      int nSubStrIndex = 0;
      int nParamSubStrIndex = -1;
      Command cmd = null;

      try
      {
        for (int i = 0; i < cmdVarStr.Length; i++)
        {
          switch (cmdVarStr[i])
          {
            // Starts a command with parameters. Its name is the text since the last ';', and its
            // parameters begin after this character.
            case '(':
              if (bInSQOut == true)
              {
                continue;
              }

              bInRndOut = true;
              bParamCmd = true;
              nParamSubStrIndex = i + 1;
              cmd = new Command(cmdVarStr.Substring(nSubStrIndex, i - nSubStrIndex));
              break;

            case ')':
              if (bInSQOut == true)
              {
                continue;
              }

              bInRndOut = false;
              // Adds the last parameter. A ')' without a preceding '(' leaves cmd null and throws,
              // which is caught and logged below.
              cmd.AddParameter(cmdVarStr.Substring(nParamSubStrIndex, i - nParamSubStrIndex));
              break;

            // Both quote characters toggle the same flag, so a quote of one kind is also closed by
            // the other kind.
            case '\'': case '"':
              bInSQOut = !bInSQOut;
              break;

            case ',':
              if (bInSQOut == true || bInRndOut == false)
              {
                continue;
              }
              cmd.AddParameter(cmdVarStr.Substring(nParamSubStrIndex, i - nParamSubStrIndex));
              nParamSubStrIndex = i + 1;
              break;

            // A command without parameters is created here from the text since the last ';'; one
            // with parameters was already created at '('.
            case ';':
              if (bInSQOut == true || bInRndOut == true)
              {
                continue;
              }

              if (bParamCmd == false)
              {
                cmd = new Command(cmdVarStr.Substring(nSubStrIndex, i - nSubStrIndex));
              }
              lock (cmdQueue)
              {
                cmdQueue.Enqueue(cmd);
              }
              cmd = null;

              bParamCmd = false;
              nSubStrIndex = i + 1;
              break;

            case '*':
            case '+':
              break;

            default:
              break;
          }

          // remaining commands
          if (i == cmdVarStr.Length - 1 && nSubStrIndex < i - 1)
          {
            // At the last character, text after the last ';' becomes a final command. A string
            // ending in ';' has already moved nSubStrIndex past i - 1, so nothing extra is queued.
            // The condition also requires at least three characters after the last ';'.
            if (bParamCmd == false)
            {
              cmd = new Command(cmdVarStr.Substring(nSubStrIndex, i - nSubStrIndex + 1));
            }
            lock (cmdQueue)
            {
              cmdQueue.Enqueue(cmd);
            }
          }
        }
      }
      catch (Exception)
      {
        // Commands queued before the failure stay queued and still run through the finally block.
        gp.Log("Couldn't parse command string: " + cmdVarStr.Substring(nSubStrIndex), 0);
      }
      finally
      {
        lock (cmdQueue)
        {
          // Starts a worker only if none is running. A running worker picks up the new items
          // because it checks the queue under the same lock.
          if (!IsProcessing && cmdQueue.Count > 0)
          {
            IsProcessing = true;
            ThreadPool.QueueUserWorkItem(ExecuteCommands);
          }
        }

        cmdVar.Value = "";
      }
    }

    /// <summary>
    /// Runs on a thread-pool thread, so every form or chart change goes through Invoke, which waits
    /// until the UI thread has run it. A failing command is logged and skipped, for example one
    /// with a missing parameter. A title that matches no chart does nothing.
    /// </summary>
    private void ExecuteCommands(object state)
    {
      try
      {
        statusVar.Value = "busy";
        while (true)
        {
          Command cmd;
          lock (cmdQueue)
          {
            if (cmdQueue.Count > 0)
            {
              cmd = cmdQueue.Dequeue();
            }
            else
            {
              // Cleared inside the lock, so an enqueue racing with this check is either dequeued
              // here or sees false and starts a new worker.
              IsProcessing = false;
              break;
            }
          }

          try
          {
            switch (cmd.CommandStr)
            {
              case "bringtofront":
                this.Invoke((MethodInvoker)delegate
                {
                  activateModuleVar.Value = gp.ModuleName;
                });
                break;

              case "minimize":
                this.Invoke((MethodInvoker)delegate
                {
                  WindowState = FormWindowState.Minimized;
                });
                break;

              case "hide":
                this.Invoke((MethodInvoker)delegate
                {
                  Hide();
                });
                break;

              case "show":
                this.Invoke((MethodInvoker)delegate
                {
                  Restore();
                  Show();
                });
                break;

              case "close":
                this.Invoke((MethodInvoker)delegate
                {
                  Close();
                });
                break;

              case "stayontop":
                this.Invoke((MethodInvoker)delegate
                {
                  // Expects stayontop(true) or stayontop(false); any other text makes bool.Parse
                  // throw, and the command is logged.
                  TopMost = bool.Parse(cmd.Parameters[0]);
                  Invalidate(true);
                });
                break;

              case "setaxis":
                // Chart titles match case-insensitively, and only the first matching chart is
                // affected; online, print, printdlg, export and exportdlg work the same way.
                string chartControlTitle = cmd.Parameters[0].ToLower();

                foreach (var cc in chartControls.Values)
                {
                  if (cc.Title.ToLower() == chartControlTitle)
                  {
                    // Parameters 2 and 3 use the format HH:mm:ss, dd.MM.yyyy. That format contains
                    // a comma, so each value must be quoted in the command string or it is split
                    // into two parameters. Parameter 1 is not read here.
                    DateTime from = DateTime.ParseExact(cmd.Parameters[2], "HH:mm:ss, dd.MM.yyyy", null);
                    DateTime to = DateTime.ParseExact(cmd.Parameters[3], "HH:mm:ss, dd.MM.yyyy", null);
                    cc.Invoke(new MethodInvoker(() =>
                    {
                      cc.GoTo(from, to);
                    }));
                    break;
                  }
                }
                break;

              case "loadproject":
                // The file must already exist below gp.ConfigPath. The name is stored relative to
                // that folder, like names from the dialogs.
                if (File.Exists(Path.Combine(gp.ConfigPath, cmd.Parameters[0])))
                {
                  lock (reloadLock)
                  {
                    currentConfigUri = cmd.Parameters[0];
                    this.Invoke((MethodInvoker)delegate
                    {
                      LoadConfig();
                    });
                  }
                }
                else
                {
                  gp.Log("Could not find config file " + Path.Combine(gp.ConfigPath, cmd.Parameters[0]), 0);
                }
                break;

              case "reloadproject":
                lock (reloadLock)
                {
                  this.Invoke((MethodInvoker)delegate
                  {
                    LoadConfig();
                  });
                }
                break;

              case "online":
                string chartControlTitle2 = cmd.Parameters[0].ToLower();

                foreach (var cc in chartControls.Values)
                {
                  if (cc.Title.ToLower() == chartControlTitle2)
                  {
                    if (bool.Parse(cmd.Parameters[1]))
                    {
                      cc.Invoke(new MethodInvoker(() =>
                        {
                          cc.Play();
                        }));
                    }
                    else
                    {
                      cc.Invoke(new MethodInvoker(() =>
                        {
                          cc.Pause();
                        }));
                    }
                    break;
                  }
                }
                break;

              case "print":
                string chartControlTitle5 = cmd.Parameters[0].ToLower();

                foreach (var cc in chartControls.Values)
                {
                  if (cc.Title.ToLower() == chartControlTitle5)
                  {
                    cc.Invoke(new MethodInvoker(() =>
                    {
                      cc.Print();
                    }));
                    break;
                  }
                }
                break;

              case "printdlg":
                string chartControlTitle6 = cmd.Parameters[0].ToLower();

                foreach (var cc in chartControls.Values)
                {
                  if (cc.Title.ToLower() == chartControlTitle6)
                  {
                    this.Invoke((MethodInvoker)delegate
                    {
                      // TopMost is switched off while the modal dialog is open and set back
                      // afterwards, but only when it was on before.
                      if (TopMost)
                      {
                        TopMost = false;
                        cc.PrintDlg();
                        TopMost = true;
                      }
                      else
                      {
                        cc.PrintDlg();
                      }
                    });
                    break;
                  }
                }
                break;

              case "export":
                string chartControlTitle7 = cmd.Parameters[0].ToLower();

                foreach (var cc in chartControls.Values)
                {
                  if (cc.Title.ToLower() == chartControlTitle7)
                  {
                    cc.Invoke(new MethodInvoker(() =>
                    {
                      cc.Export(cmd.Parameters[1]);
                    }));
                    break;
                  }
                }
                break;

              case "exportdlg":
                string chartControlTitle8 = cmd.Parameters[0].ToLower();

                foreach (var cc in chartControls.Values)
                {
                  if (cc.Title.ToLower() == chartControlTitle8)
                  {
                    this.Invoke((MethodInvoker)delegate
                    {
                      if (TopMost)
                      {
                        TopMost = false;
                        cc.ExportDlg();
                        TopMost = true;
                      }
                      else
                      {
                        cc.ExportDlg();
                      }
                    });
                    break;
                  }
                }
                break;

              default:
                gp.Log("Unknown command: " + cmd.CommandStr, 0);
                break;
            }
          }
          catch (Exception)
          {
            gp.Log("A problem has been encountered while executing following command: " + cmd.CommandStr, 0);
          }
        }

        // Reached only after the queue was found empty. An exception outside the per-command try
        // skips this line, but the finally block still clears IsProcessing.
        statusVar.Value = "idle";
      }
      finally
      {
        IsProcessing = false;
      }
    }

    /// <summary>
    /// Applies each chart's and gauge's stored settings from config, keyed by the same Guid
    /// CreateControl used to build it. Runs when the handle is created, or directly from LoadConfig
    /// when the handle already exists. Nothing happens when config has no row for the current guid.
    /// </summary>
    private void Form1_HandleCreated(object sender, EventArgs e)
    {
      try
      {
        var mds = config.Mds.FindByGuid(guid);

        if (mds == null)
        {
          return;
        }

        ushort? configVersion = mds.IsConfigVersionNull() ? null as ushort? : mds.ConfigVersion;
        ushort nullableConfigVersion = configVersion ?? 0;

        foreach (KeyValuePair<Guid, ChartControl> kvp in chartControls)
        {
          kvp.Value.LoadConfig(config, kvp.Key, nullableConfigVersion);
        }

        foreach (KeyValuePair<Guid, GaugeControl> kvp in gaugeControls)
        {
          kvp.Value.LoadConfig(config, kvp.Key);
        }

        Text = "MeasurementView - " + currentConfigUri;
        Location = location;

        Invalidate(true);
      }
      catch (Exception)
      {
        MessageBox.Show(Resource.ResourceManager.GetString("MBoxLoadConfigFailed") + currentConfigUri);
      }
    }

    /// <summary>
    /// Keeps the dictionary in step with the control tree, so later saves and Clear do not touch a
    /// removed chart.
    /// </summary>
    private void chart_Deleted(object sender, EventArgs e)
    {
      var control = (ChartControl)sender;
      chartControls.Remove(control.Guid);
    }

    private void gauge_Deleted(object sender, EventArgs e)
    {
      var control = (GaugeControl)sender;
      gaugeControls.Remove(control.Guid);
    }

    /// <summary>
    /// Turns the command and status variables off and disposes charts and gauges, then disconnects
    /// from gp last.
    /// </summary>
    private void Form1_Disposed(object sender, EventArgs e)
    {
      if (cmdVar != null)
      {
        cmdVar.Mode = Types.ItemMode.Off;
      }
      if (statusVar != null)
      {
        statusVar.Mode = Types.ItemMode.Off;
      }

      foreach (var kvp in chartControls)
      {
        kvp.Value.Dispose();
      }
      foreach (var kvp in gaugeControls)
      {
        kvp.Value.Dispose();
      }
      gp.DisconnectFromGp();
    }

    /// <summary>
    /// Handles right-clicks on the form, on rightClickLabel and on every split panel. A click on
    /// the label counts as a click on the form, so new content goes into the form itself.
    /// </summary>
    private void Form1_MouseClick(object sender, MouseEventArgs e)
    {
      if (e.Button == MouseButtons.Right)
      {
        lastClicked = (Control)sender;
        if (object.ReferenceEquals(lastClicked, rightClickLabel))
        {
          lastClicked = this;
        }
        contextMenuStrip.Show((Control)sender, e.Location);
      }
    }

    /// <summary>
    /// The Guid in Tag is the key SaveControl stores for this split. Both panels get the
    /// right-click handler so they can be split or filled further.
    /// </summary>
    private void splitHToolStripMenuItem_Click(object sender, EventArgs e)
    {
      SplitContainer newSplitContainer = new SplitContainer();
      newSplitContainer.Tag = Guid.NewGuid();
      newSplitContainer.Dock = DockStyle.Fill;
      newSplitContainer.BorderStyle = BorderStyle.Fixed3D;
      newSplitContainer.Orientation = Orientation.Horizontal;

      newSplitContainer.Panel1.MouseClick += Form1_MouseClick;
      newSplitContainer.Panel2.MouseClick += Form1_MouseClick;

      lastClicked.Controls.Add(newSplitContainer);

      // With Dock set to Fill, bringing the control to the front makes it dock last. It then fills
      // the space the menu strip leaves and covers rightClickLabel.
      if (lastClicked == this)
      {
        newSplitContainer.BringToFront();
      }
    }

    /// <summary>
    /// Works like the horizontal split but keeps SplitContainer's default orientation, which is
    /// vertical.
    /// </summary>
    private void splitVToolStripMenuItem_Click(object sender, EventArgs e)
    {
      SplitContainer newSplitContainer = new SplitContainer();
      newSplitContainer.Tag = Guid.NewGuid();
      newSplitContainer.BorderStyle = BorderStyle.Fixed3D;
      newSplitContainer.Dock = DockStyle.Fill;

      newSplitContainer.Panel1.MouseClick += Form1_MouseClick;
      newSplitContainer.Panel2.MouseClick += Form1_MouseClick;

      lastClicked.Controls.Add(newSplitContainer);

      if (lastClicked == this)
      {
        newSplitContainer.BringToFront();
      }
    }

    /// <summary>
    /// Removes the split that contains the clicked panel and moves the other panel's children up
    /// into the split's container. Here lastClicked is a SplitterPanel, its Parent is the
    /// SplitContainer (Controls[0] is Panel1, Controls[1] is Panel2), and Parent.Parent is the
    /// container holding the split.
    /// </summary>
    private void eraseToolStripMenuItem_Click(object sender, EventArgs e)
    {
      // can't delete form itself
      if (lastClicked == this)
      {
        return;
      }

      Control parentContainer = lastClicked.Parent.Parent;
      Control.ControlCollection childControls;

      if (lastClicked.Parent.Controls[0] == lastClicked)
      {
        childControls = lastClicked.Parent.Controls[1].Controls;
      }
      else
      {
        childControls = lastClicked.Parent.Controls[0].Controls;
      }

      lastClicked.Parent.Parent.Controls.Remove(lastClicked.Parent);

      foreach (Control control in childControls)
      {
        parentContainer.Controls.Add(control);
      }
    }

    /// <summary>
    /// Adds an empty chart to the clicked container and registers it under its own Guid, so it is
    /// saved and receives rights and language changes.
    /// </summary>
    private void addChartToolStripMenuItem_Click(object sender, EventArgs e)
    {
      ChartControl chart = new ChartControl(gp.ConfigPath);
      chart.Dock = DockStyle.Fill;

      lastClicked.Controls.Add(chart);

      chartControls.Add(chart.Guid, chart);
      chart.Deleted += chart_Deleted;

      if (lastClicked == this)
      {
        chart.BringToFront();
      }
    }

    /// <summary>
    /// Same as adding a chart, but for a gauge, which gets gp instead of the config path.
    /// </summary>
    private void addGaugeToolStripMenuItem_Click(object sender, EventArgs e)
    {
      GaugeControl gauge = new GaugeControl(gp);
      gauge.Dock = DockStyle.Fill;

      lastClicked.Controls.Add(gauge);

      gaugeControls.Add(gauge.Guid, gauge);
      gauge.Deleted += gauge_Deleted;

      if (lastClicked == this)
      {
        gauge.BringToFront();
      }
    }

    /// <summary>
    /// Prompts only when no file name is known yet; otherwise it saves straight to
    /// currentConfigUri.
    /// </summary>
    private void saveToolStripMenuItem_Click(object sender, EventArgs e)
    {
      if (currentConfigUri == "")
      {
        string configName;
        // Suggests the first free name. With layout000.xml and layout001.xml present, the loop
        // stops at i = 2 and offers layout002.xml.
        int i = 0;
        while (true)
        {
          configName = "layout" + i.ToString("000") + ".xml";
          if (!File.Exists(Path.Combine(gp.ConfigPath, configName)))
          {
            break;
          }
          i++;
        }

        saveFileDlg.FileName = configName;

        if (saveFileDlg.ShowDialog() == DialogResult.OK)
        {
          // Only files inside gp.ConfigPath are accepted, because only the file name is kept and
          // later resolved against that folder.
          if (!saveFileDlg.FileName.StartsWith(gp.ConfigPath, StringComparison.OrdinalIgnoreCase))
          {
            MessageBox.Show("The config file must be saved inside the project directory.");
            return;
          }

          currentConfigUri = Path.GetFileName(saveFileDlg.FileName);
        }
        else
        {
          return;
        }
      }

      SaveConfig();
    }

    /// <summary>
    /// Writes the rebuilt layout, then re-reads the written file into oldConfig so HasChanges
    /// compares against exactly what is on disk. Without a file name it defers to Save As, which
    /// calls back here once a name is set. The saved name is also recorded as LastSavedUri in the
    /// settings file.
    /// </summary>
    private void SaveConfig()
    {
      RecreateConfig();

      if (currentConfigUri == "")
      {
        saveAsToolStripMenuItem_Click(this, EventArgs.Empty);
        return;
      }

      config.WriteXml(Path.Combine(gp.ConfigPath, currentConfigUri));
      oldConfig.Clear();
      oldConfig.ReadXml(Path.Combine(gp.ConfigPath, currentConfigUri));

      Text = "MeasurementView - " + currentConfigUri;

      var mdsDConfig = GetMdsDConfig();
      if (mdsDConfig != null)
      {
        mdsDConfig.MdsDConfig[0].LastSavedUri = currentConfigUri;
        mdsDConfig.WriteXml(Path.Combine(gp.ConfigPath, CONFIG_NAME));
      }
    }

    /// <summary>
    /// Builds a new dataset: one Mds row with this form's size, location and version, plus rows for
    /// the whole control tree below it via SaveControl. Child rows are added before the Mds row. If
    /// the form holds more than one layout root, FirstControlGuid ends up pointing at the last one.
    /// </summary>
    private void RecreateConfig()
    {
      config = new MdsConfigDb();
      var mds = config.Mds.NewMdsRow();
      mds.Guid = guid;
      mds.Height = Height;
      mds.Width = Width;
      mds.Location = Location;
      mds.ConfigVersion = CONFIG_VERSION;

      for (int i = 0; i < Controls.Count; i++)
      {
        if ((Controls[i] is SplitContainer || Controls[i] is ChartControl || Controls[i] is GaugeControl))
        {
          mds.FirstControlGuid = SaveControl(Controls[i]);
        }
      }

      config.Mds.AddMdsRow(mds);
    }

    /// <summary>
    /// Gives the form, every chart and every gauge a new Guid, so the new file shares no ids with
    /// the one it came from, then saves and reloads from the new file. A chart whose old Guid names
    /// an existing file in gp.ConfigPath is flagged as changed before its Guid is replaced.
    /// </summary>
    private void saveAsToolStripMenuItem_Click(object sender, EventArgs e)
    {
      string configName;
      int i = 0;
      while (true)
      {
        configName = "layout" + i.ToString("000") + ".xml";
        if (!File.Exists(Path.Combine(gp.ConfigPath, configName)))
        {
          break;
        }
        i++;
      }

      saveFileDlg.FileName = configName;

      if (saveFileDlg.ShowDialog() == DialogResult.OK)
      {
        if (!saveFileDlg.FileName.StartsWith(gp.ConfigPath, StringComparison.OrdinalIgnoreCase))
        {
          MessageBox.Show("The config file must be saved inside the project directory.");
          return;
        }

        currentConfigUri = Path.GetFileName(saveFileDlg.FileName);
        guid = Guid.NewGuid();

        foreach (var chartControl in chartControls.Values)
        {
          if (File.Exists(Path.Combine(gp.ConfigPath, chartControl.Guid.ToString())))
          {
            chartControl.HasTChartConfigChanges = true;
          }
          chartControl.Guid = Guid.NewGuid();
        }

        foreach (var gaugeControl in gaugeControls.Values)
        {
          gaugeControl.Guid = Guid.NewGuid();
        }

        SaveConfig();
        LoadConfig();
      }
    }

    /// <summary>
    /// Depth-first and recursive. A split stores the Guids returned for the first control of each
    /// panel, so child rows exist before its own row is added; charts and gauges write their own
    /// rows. Any other control type throws, and a split's Tag must hold a Guid.
    /// </summary>
    private Guid SaveControl(Control control)
    {
      Guid controlGuid;

      if (control is SplitContainer)
      {
        var sc = (SplitContainer)control;
        var splitContainerRow = config.SplitContainer.NewSplitContainerRow();
        splitContainerRow.Guid = controlGuid = (Guid)sc.Tag;

        if (sc.Panel1.Controls.Count > 0)
        {
          splitContainerRow.ContentContainer1Guid = SaveControl(sc.Panel1.Controls[0]);
        }
        if (sc.Panel2.Controls.Count > 0)
        {
          splitContainerRow.ContentContainer2Guid = SaveControl(sc.Panel2.Controls[0]);
        }
        splitContainerRow.SplitVertical = sc.Orientation == Orientation.Vertical;
        splitContainerRow.SplitterPosition = sc.SplitterDistance;

        config.SplitContainer.AddSplitContainerRow(splitContainerRow);
      }
      else if (control is ChartControl)
      {
        controlGuid = ((ChartControl)control).SaveConfig(config);
      }
      else if (control is GaugeControl)
      {
        controlGuid = ((GaugeControl)control).SaveConfig(config);
      }
      else
      {
        throw new Exception("Invalid control: " + control.GetType());
      }

      return controlGuid;
    }

    /// <summary>
    /// Does nothing without a file name or when the file is missing. Otherwise it replaces the
    /// whole layout. Any failure shows a message, and rights are applied even then.
    /// </summary>
    private void LoadConfig()
    {
      if (currentConfigUri == "" || !File.Exists(Path.Combine(gp.ConfigPath, currentConfigUri)))
      {
        return;
      }

      try
      {
        bool bRestoreMinimized = false;
        // Window size and splitter distances are set below on a normal window; the minimized state
        // is put back at the end.
        if (WindowState == FormWindowState.Minimized)
        {
          WindowState = FormWindowState.Normal;
          bRestoreMinimized = true;
        }

        Clear();

        config.ReadXml(Path.Combine(gp.ConfigPath, currentConfigUri));
        oldConfig.ReadXml(Path.Combine(gp.ConfigPath, currentConfigUri));
        Text = "MeasurementView - " + currentConfigUri;

        // Only the first Mds row is read.
        guid = config.Mds[0].Guid;
        Height = config.Mds[0].Height;
        Width = config.Mds[0].Width;
        Location = location = config.Mds[0].Location;

        if (!config.Mds[0].IsNull("FirstControlGuid"))
        {
          // Bringing the root to the front makes it dock after the menu strip; CreateControl
          // builds the whole tree beneath it.
          CreateControl(config.Mds[0].FirstControlGuid, this).BringToFront();
        }

        // Before the handle exists, this is left to the HandleCreated event. Otherwise settings
        // are applied now and config is rebuilt from the live controls.
        if (IsHandleCreated)
        {
          Form1_HandleCreated(this, EventArgs.Empty);

          RecreateConfig();
        }

        if (bRestoreMinimized)
        {
          WindowState = FormWindowState.Minimized;
        }
      }
      catch (Exception)
      {
        MessageBox.Show(Resource.ResourceManager.GetString("MBoxLoadConfigFailed") + currentConfigUri);
      }

      ApplyRights();
    }

    /// <summary>
    /// Collects SplitterDistance values into the queue in pre-order: a split first, then all splits
    /// in its Panel1, then those in its Panel2.
    /// </summary>
    private void GetSplitterPositions(Control baseControl, Queue<int> resultList)
    {
      foreach (var control in baseControl.Controls)
      {
        if (control is SplitContainer)
        {
          SplitContainer sc = (SplitContainer)control;
          resultList.Enqueue(sc.SplitterDistance);
          GetSplitterPositions(sc.Panel1, resultList);
          GetSplitterPositions(sc.Panel2, resultList);
        }
      }
    }

    /// <summary>
    /// Consumes the queue in the same pre-order, so the queue must come from a tree of the same
    /// shape. Each splitter moves halfway toward its recorded value using integer division: current
    /// 200 with recorded 100 gives 200 - 50 = 150, and current 201 gives 201 - 50 = 151.
    /// </summary>
    private void SetSplitterPositions(Control baseControl, Queue<int> resultList)
    {
      foreach (var control in baseControl.Controls)
      {
        if (control is SplitContainer)
        {
          SplitContainer sc = (SplitContainer)control;
          sc.SplitterDistance -= (sc.SplitterDistance - resultList.Dequeue()) / 2;
          SetSplitterPositions(sc.Panel1, resultList);
          SetSplitterPositions(sc.Panel2, resultList);
        }
      }
    }

    /// <summary>
    /// Disposes every chart and gauge and removes the form's first direct SplitContainer, then
    /// empties the dictionaries and both datasets. Only one split is expected at the top level, and
    /// the loop stops after removing it.
    /// </summary>
    private void Clear()
    {
      foreach (var kvp in chartControls)
      {
        kvp.Value.Parent.Controls.Remove(kvp.Value);
        kvp.Value.Dispose();
      }
      foreach (var kvp in gaugeControls)
      {
        kvp.Value.Parent.Controls.Remove(kvp.Value);
        kvp.Value.Dispose();
      }
      foreach (Control control in Controls)
      {
        if (control is SplitContainer)
        {
          control.Parent.Controls.Remove(control);
          control.Dispose();
          break;
        }
      }

      chartControls.Clear();
      gaugeControls.Clear();

      config.Clear();
      oldConfig.Clear();
    }

    /// <summary>
    /// Rebuilds the control for a config Guid inside targetControl, looking it up in the split,
    /// chart and gauge tables in that order and recursing into both panels of a split. Charts and
    /// gauges are created empty and registered under this Guid; their settings come later from
    /// Form1_HandleCreated. An unknown Guid throws, and LoadConfig reports the error.
    /// </summary>
    private Control CreateControl(Guid guid, Control targetControl)
    {
      object rView;
      if ((rView = config.SplitContainer.FindByGuid(guid)) != null)
      {
        MdsConfigDb.SplitContainerRow splitContainerRow = (MdsConfigDb.SplitContainerRow)rView;
        SplitContainer splitContainer = new SplitContainer();

        splitContainer.Dock = DockStyle.Fill;
        splitContainer.BorderStyle = BorderStyle.Fixed3D;
        splitContainer.Orientation = splitContainerRow.SplitVertical ? Orientation.Vertical : Orientation.Horizontal;
        splitContainer.Tag = splitContainerRow.Guid;

        splitContainer.Panel1.MouseClick += Form1_MouseClick;
        splitContainer.Panel2.MouseClick += Form1_MouseClick;

        targetControl.Controls.Add(splitContainer);

        // The distance is set after the split is added to its parent. An InvalidOperationException
        // from the setter is ignored, and the default distance stays.
        try
        {
          splitContainer.SplitterDistance = splitContainerRow.SplitterPosition;
        }
        catch (InvalidOperationException) { }

        if (!splitContainerRow.IsNull("ContentContainer1Guid"))
        {
          CreateControl(splitContainerRow.ContentContainer1Guid, splitContainer.Panel1);
        }
        if (!splitContainerRow.IsNull("ContentContainer2Guid"))
        {
          CreateControl(splitContainerRow.ContentContainer2Guid, splitContainer.Panel2);
        }

        return splitContainer;
      }
      else if ((rView = config.ChartControl.FindByGuid(guid)) != null)
      {
        ChartControl chart = new ChartControl(gp.ConfigPath);
        chart.Dock = DockStyle.Fill;

        targetControl.Controls.Add(chart);

        chartControls.Add(guid, chart);
        chart.Deleted += chart_Deleted;

        return chart;
      }
      else if ((rView = config.GaugeControl.FindByGuid(guid)) != null)
      {
        GaugeControl gauge = new GaugeControl(gp);
        gauge.Dock = DockStyle.Fill;

        targetControl.Controls.Add(gauge);

        gaugeControls.Add(guid, gauge);
        gauge.Deleted += gauge_Deleted;

        return gauge;
      }

      throw new Exception("Can't find element in config: " + guid);
    }

    /// <summary>
    /// Starts an empty layout; the next save asks for a file name.
    /// </summary>
    private void newToolStripMenuItem_Click(object sender, EventArgs e)
    {
      Clear();
      currentConfigUri = "";
    }

    /// <summary>
    /// A file chosen outside gp.ConfigPath is copied in first. If a file of that name already
    /// exists there, opening is refused with a message. Only the file name is kept.
    /// </summary>
    private void openToolStripMenuItem_Click(object sender, EventArgs e)
    {
      if (openFileDlg.ShowDialog() == DialogResult.OK)
      {
        string configName = Path.GetFileName(openFileDlg.FileName);
        if (configName == "")
        {
          return;
        }

        if (!openFileDlg.FileName.StartsWith(gp.ConfigPath, StringComparison.OrdinalIgnoreCase))
        {
          if (!File.Exists(Path.Combine(gp.ConfigPath, configName)))
          {
            File.Copy(openFileDlg.FileName, Path.Combine(gp.ConfigPath, configName));
          }
          else
          {
            MessageBox.Show(Resource.ResourceManager.GetString("MBoxCopyConfigToModuleDirFailed1") + configName + Resource.ResourceManager.GetString("MBoxCopyConfigToModuleDirFailed2"));
            return;
          }
        }

        currentConfigUri = configName;
        LoadConfig();
      }
    }

    /// <summary>
    /// Writes the configured module name to the activate variable; without a configured name this
    /// does nothing.
    /// </summary>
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
    /// Writes only to the shared language variable; UpdateLanguage applies the culture from
    /// gpLanguage_OnValue.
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

    private void closeToolStripMenuItem_Click(object sender, EventArgs e)
    {
      Close();
    }

    /// <summary>
    /// Rebuilds config from the live form once it is shown.
    /// </summary>
    private void MainForm_Shown(object sender, EventArgs e)
    {
      RecreateConfig();
    }

    /// <summary>
    /// Keeps rightClickLabel centred. For example, a form width of 800 and a label width of 200 put
    /// it at x = 300.
    /// </summary>
    private void MainForm_Layout(object sender, LayoutEventArgs e)
    {
      rightClickLabel.Location = new Point((Width - rightClickLabel.Width) / 2, (Height - rightClickLabel.Height) / 2);
    }

    /// <summary>
    /// The chart menu entries forward to the chart that currently has focus, and do nothing when no
    /// chart has focus.
    /// </summary>
    private void navigateToolStripMenuItem_Click(object sender, EventArgs e)
    {
      ChartControl cc = GetActiveChartControl();
      if (cc != null)
      {
        cc.navigateToolStripMenuItem_Click(sender, e);
      }
    }

    private void zoomToolStripMenuItem_Click(object sender, EventArgs e)
    {
      ChartControl cc = GetActiveChartControl();
      if (cc != null)
      {
        cc.zoomToolStripMenuItem_Click(sender, e);
      }
    }

    private void dateTimeToolStripMenuItem_Click(object sender, EventArgs e)
    {
      ChartControl cc = GetActiveChartControl();
      if (cc != null)
      {
        cc.dateTimeToolStripMenuItem_Click(sender, e);
      }
    }

    private void timeSpanToolStripMenuItem_Click(object sender, EventArgs e)
    {
      ChartControl cc = GetActiveChartControl();
      if (cc != null)
      {
        cc.timeSpanToolStripMenuItem_Click(sender, e);
      }
    }

    private void settingsToolStripMenuItem_Click(object sender, EventArgs e)
    {
      ChartControl cc = GetActiveChartControl();
      if (cc != null)
      {
        cc.settingsToolStripMenuItem_Click(sender, e);
      }
    }

    private void selectChannelToolStripMenuItem_Click(object sender, EventArgs e)
    {
      ChartControl cc = GetActiveChartControl();
      if (cc != null)
      {
        cc.selectChannelsToolStripMenuItem_Click(sender, e);
      }
    }

    private void settingsToolStripMenuItem1_Click(object sender, EventArgs e)
    {
      ChartControl cc = GetActiveChartControl();
      if (cc != null)
      {
        cc.optionsToolStripMenuItem_Click(sender, e);
      }
    }

    private void deleteToolStripMenuItem_Click(object sender, EventArgs e)
    {
      ChartControl cc = GetActiveChartControl();
      if (cc != null)
      {
        cc.deleteToolStripMenuItem_Click(sender, e);
      }
    }

    /// <summary>
    /// Disables every entry, including the separator, when no chart has focus. Otherwise it syncs
    /// the check marks with the visibility of that chart's tool strips.
    /// </summary>
    private void chartToolStripMenuItem_DropDownOpening(object sender, EventArgs e)
    {
      ChartControl cc = GetActiveChartControl();
      bool cc_valid = (cc != null);

      foreach (ToolStripItem item in chartToolStripMenuItem.DropDownItems)
      {
        item.Enabled = cc_valid;
      }

      if (!cc_valid)
      {
        return;
      }

      navigateToolStripMenuItem.Checked = cc.navigateToolStrip.Visible;
      zoomToolStripMenuItem.Checked = cc.zoomToolStrip.Visible;
      dateTimeToolStripMenuItem.Checked = cc.dateTimeToolStrip.Visible;
      timeSpanToolStripMenuItem.Checked = cc.timeSpanToolStrip.Visible;
      settingsToolStripMenuItem.Checked = cc.settingsToolStrip.Visible;
    }

    /// <summary>
    /// Follows ActiveControl down through nested SplitContainers until it finds a chart. Returns
    /// null when focus is elsewhere, such as in a gauge.
    /// </summary>
    private ChartControl GetActiveChartControl()
    {
      ChartControl cc = this.ActiveControl as ChartControl;
      SplitContainer sc = this.ActiveControl as SplitContainer;

      while (cc == null && sc != null)
      {
        cc = sc.ActiveControl as ChartControl;
        sc = sc.ActiveControl as SplitContainer;
      }

      return cc;
    }

    private void showHelpToolStripMenuItem_Click(object sender, EventArgs e)
    {
      GpModuleHelp(this.Handle, "MeasurementView", false, null);
    }

    /// <summary>
    /// One parsed command: a name and its parameters as text.
    /// </summary>
    private class Command
    {
      private string commandStr;

      internal List<string> Parameters { get; private set; }

      internal string CommandStr
      {
        get
        {
          return commandStr;
        }
        set
        {
          // Trimmed and lower-cased, so " Show " matches the "show" case in ExecuteCommands.
          commandStr = value.Trim().ToLower();
        }
      }

      internal Command()
      {
        Parameters = new List<string>(5);
      }

      internal Command(string command)
        : this()
      {
        CommandStr = command;
      }

      internal void AddParameter(string parameter)
      {
        // Strips spaces and both quote characters from each end only, so " 'Chart 1' " becomes
        // Chart 1 while inner spaces stay.
        Parameters.Add(parameter.Trim(new char[] { ' ', '\'', '"' }));
      }
    }
  }
}
