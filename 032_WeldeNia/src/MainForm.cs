using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using SeldaRio.Logging;
using SeldaRio.BatchXpert.DataBase;
using SeldaRio.BatchXpert.DataBase.BatchConfiguration.ConsistencyCheck;
using System.Diagnostics;
using SeldaRio.BatchXpert.Forms;
using SeldaRio.BatchXpert.Reporting.Dialogs;
using SeldaRio.BatchXpert.Reporting.RecipeReport;
using SeldaRio.BatchXpert.Environment;
using SeldaRio.Forms.Printing;
using SeldaRio.Forms;
using SeldaRio.Localization;
using WeldeNia.Properties;
using WeldeNia.UI;

namespace WeldeNia
{
    /// <summary>
    /// Hauptformular der Anwendung
    /// </summary>
	public partial class MainForm : Form
	{
		/// <summary>
		/// Logger-Instanz zur Ausgabe interner Informationen
		/// </summary>
		private static Logger Log = new Logger("MainForm");

		/// <summary>
		/// Die Repräsentation der BatchConfiguration im Formular
		/// </summary>
		private BatchConfig BatchConfig;

		/// <summary>
		/// Gibt an, ob derzeit ein Massen-Update der Daten läuft
		/// </summary>
		private bool isBulkUpdating = false;

		/// <summary>
		/// Erzeugt das Hauptformular
		/// </summary>
		public MainForm()
		{
            // Settings must be upgraded before InitializeComponent, because the designer binds the
            // tree, panel, ribbon and form fonts to Settings.Default. It runs only until InitApplication
            // clears the flag, which is saved at close.
            if (Properties.Settings.Default.UpgradeRequired)
                Properties.Settings.Default.Upgrade();
            BxApplicationBase.Init();
            
            InitializeComponent();

			InitApplication();
        }

		/// <summary>
		/// Initialisiert das gesamte Anwendungs-GUI
		/// </summary>
		private void InitApplication()
		{
			try
			{
                Theme.ColorTable = new RibbonProfesionalRendererColorTableWindows8();
                // The self-assignment runs the Font setter again after the theme's color table has
                // been replaced.
                this.ribbonMain.Font = this.ribbonMain.Font;
				this.BatchConfig = new BatchConfig();
                // When validation fails, the process ends with exit code 0 before any data is
                // loaded.
                if (!DatabaseValidator.Validate(BatchConfig))
                {
                    System.Environment.Exit(0);
                }
				try
				{
					BatchConfig.Load();
				}
				catch (SeldaRio.BatchXpert.DataBase.BatchConfiguration.BatchConfigLimitException limitEx)
				{
					HandleError(limitEx);
					BatchConfigConsistencyDialog consistencyForm = new BatchConfigConsistencyDialog(BatchConfig.DataSet);
					consistencyForm.ShowDialog();
					// The retry loads with limit validation switched off. The flag is turned back
					// on right after, so only this one load skips the limit check.
					BatchConfig.DataSet.LimitValidationDisabled = true;
					BatchConfig.Load();
					BatchConfig.DataSet.LimitValidationDisabled = false;
				}
				catch (SeldaRio.BatchXpert.DataBase.BatchConfiguration.BatchConfigInconsistencyException inconsistencyEx)
				{
					HandleError(inconsistencyEx);
					BatchConfigConsistencyDialog consistencyForm = new BatchConfigConsistencyDialog(BatchConfig.DataSet);
					consistencyForm.ShowDialog();
					// This retry loads with validation unchanged. A second failure falls through
					// to the outer catch, which disables the save, print and check buttons.
					BatchConfig.Load();
				}
				// This static reference is set only after the final Load, so it points at the data
				// set that was actually loaded.
				ConfigDataSetHelper.batchConfigDataSet = BatchConfig.DataSet;

				this.tvMain.Data = BatchConfig.DataSet;
                // The culture changer skips the tree. OnCultureChanged refills it explicitly after
                // setting the language.
                UICultureChanger.IgnoreTypes.Add(typeof(CustomTreeView));

                this.ribbonMain.OrbText = this.LtOrbText.Text;
                // Einstellungen muessen vor ApplySettingsToForm() ausgelesen werden...
                if (Settings.Default.UpgradeRequired)
                {
                    Settings.Default.Upgrade();
                    Settings.Default.UpgradeRequired = false;
                }
                ApplySettingsToForm();
                // Startup begins in the logged-out state. This also sets the window title and the
                // rights-dependent buttons.
                this.DoLogout();
                FastCheckDataSet();
				this.tvMain.FillTreeView();
				// The print buttons stay disabled until a view that can print is shown.
				this.UpdatePrintButtons(false);
				this.ShowEngineeringToolTab();
				this.UpdateDataSetButtons();
				// UpdateDataSetButtons was called once explicitly above. From here on, this
				// handler keeps both save buttons in step with isDirty.
				this.BatchConfig.isDirtyChanged += new EventHandler(this.Dataset_isDirtyChanged);
                // Multi-Lingual-Unterstützung auf All-Form registrieren:
                UICultureChanger.UICultureChanged += new UICultureChanger.UICultureChangedEventHandler(this.OnCultureChanged);
                // Für Systemvariablenänderungen Event registrieren:
                Settings.Default.PropertyChanged += OnSettings_PropertyChanged;
            }
			catch (Exception ex)
			{
				// The form still opens after a startup failure, but without saving, printing, text
				// replacement or checks.
				HandleError(ex);
				this.ribbonButtonCommit.Enabled = false;
				this.ribbonOrbMenuItemSave.Enabled = false;
				this.ribbonButtonPrint.Enabled = false;
				this.ribbonButtonPrintPreview.Enabled = false;
				this.ribbonButtonReplaceTexts.Enabled = false;
				this.ribbonButtonCheckConfiguration.Enabled = false;
			}
		}

		/// <summary>
		/// Zeigt/Versteckt die Engineering-Tool-Registerkarte
		/// </summary>
		private void ShowEngineeringToolTab()
		{
			// The companion tool buttons are enabled only when the tool is installed. The launch
			// handlers still catch Process.Start failures.
			bool hasS7Backup = BxInstallation.isS7BackupInstalled();
			bool hasPET = BxInstallation.isBatchXpertSDKInstalled();

			this.ribbonButtonS7Backup.Enabled = hasS7Backup;
			this.ribbonButtonProjectEngineringTool.Enabled = hasPET;
		}

		/// <summary>
		/// Wendet die Systemvariablen auf das GUI an
		/// </summary>
		private void ApplySettingsToForm()
		{
            // The value 1 selects large icons. Any other value selects small ones.
            if (Properties.Settings.Default.TreeViewImageSize == 1) { tvMain.iconSize = IconSizeType.Medium; }
            else { tvMain.iconSize = IconSizeType.Small; }
			// This only ever maximizes the window. A false setting does not restore a maximized
			// window.
			if (Settings.Default.Maximized) this.WindowState = FormWindowState.Maximized;
		}

		/// <summary>
		/// Zeigt einen Fehler im GUI an und protokolliert diese
		/// </summary>
		/// <param name="ex">Ausnahmeinformation</param>
		private void HandleError(Exception ex)
		{
			// The error is logged before the modal dialog opens, so the entry exists while the
			// dialog blocks.
			Log.Error(ex);
			SeldaRio.Forms.ExceptionDialog form = new SeldaRio.Forms.ExceptionDialog(ex);
            form.ShowDialog();
		}
		/// <summary>
		/// Zeigt eine Fehler im GUI an und protokolliert diese
		/// </summary>
		/// <param name="message">Meldung des Fehlers</param>
		/// <param name="ex">Ausnahmeinformation</param>
		private void HandleError(string message, Exception ex)
		{
			Log.Error(ex);
			SeldaRio.Forms.ExceptionDialog form = new SeldaRio.Forms.ExceptionDialog(ex, message);
			form.ShowDialog();
		}

		/// <summary>
		/// Geführter Login in die Anwendung
		/// </summary>
		private void DoLogin()
		{
			LoginHelper.Login();
			UpdateUserInfos();
		}
		/// <summary>
		/// Geführter Logout aus der Anwendung
		/// </summary>
		private void DoLogout()
		{
			if (this.BatchConfig.isDirty)
			{
				DialogResult res = MessageBox.Show(this.ltUnsavedChanges.ToString(), this.ribbonButtonLogout.Text, MessageBoxButtons.YesNoCancel);
				// Cancel aborts the whole logout and the user stays logged in. Yes saves and No
				// discards, so dirty data never outlives a logout.
				if (res == System.Windows.Forms.DialogResult.Cancel)
				{
					return;
				}
				else if(res == System.Windows.Forms.DialogResult.Yes)
				{
					this.CommitChanges(false);
				}
				else
				{
					this.RejectChanges();
				}
			}
			LoginHelper.Logout();
			UpdateUserInfos();
		}
		/// <summary>
		/// Aktualisiere die Benutzeranzeige des Formulars
		/// </summary>
		private void UpdateUserInfos()
		{
			// The view built under the previous user's rights is disposed first. ShowView at the
			// end rebuilds it for the current user.
			this.CloseView();
			// For example, user "op1" on data source "SRV\SQL" gives the title "BatchXPert [op1]
			// on SRV\SQL".
			this.Text = string.Format("BatchXPert [{0}] on {1}", LoginHelper.CurrentUser, BatchConfig.SQLConnection.DataSource);
			this.ribbonPanelLogin.Text = LoginHelper.CurrentUser;
			// Replace Texts needs BasicConfigEdit or PlantConfigEdit. The check needs
			// BasicConfigEdit or ConfigRead. The drag tree also accepts PlantConfigRead.
			this.ribbonButtonReplaceTexts.Enabled = LoginHelper.HasRight(LoginHelper.EditorUserLevel.BasicConfigEdit) || LoginHelper.HasRight(LoginHelper.EditorUserLevel.PlantConfigEdit);
			this.ribbonButtonCheckConfiguration.Enabled = LoginHelper.HasRight(LoginHelper.EditorUserLevel.BasicConfigEdit) || LoginHelper.HasRight(LoginHelper.EditorUserLevel.ConfigRead);
			this.ribbonButtonShowDragTree.Enabled = LoginHelper.HasRight(LoginHelper.EditorUserLevel.BasicConfigEdit) || LoginHelper.HasRight(LoginHelper.EditorUserLevel.ConfigRead) || LoginHelper.HasRight(LoginHelper.EditorUserLevel.PlantConfigRead);
			// This keeps BatchConfig's UserName in step with the logged-in user.
			this.BatchConfig.UserName = LoginHelper.CurrentUser;
			this.ShowView();
		}

		/// <summary>
		/// Ereignis-Handler für Änderungen am Daten-Set (enabled/disable Save-Buttons)
		/// </summary>
		/// <param name="sender">Auslösendes Objekt</param>
		/// <param name="e">Ereignis-Argumente</param>
		private void Dataset_isDirtyChanged(object sender, EventArgs e)
		{
			UpdateDataSetButtons();
		}
		/// <summary>
		/// Füllt das TreeView erneut mit Daten
		/// Konfiguration kann optional neu geladen werden
		/// </summary>
		/// <param name="DoReload">Gibt an, ob X-Over-Konfiguration neu geladen werden soll</param>
		private void FillDataSet(bool DoReload)
		{
			if (DoReload)
			{
				// Bulk mode stops button updates and selection-driven view changes while the data
				// is reloaded.
				BeginBulkDataUpdate();
				// The view is closed before Load so no view still holds rows of the data being
				// replaced.
				CloseView();
				BatchConfig.Load();
				// A repair pass runs after every reload, not only at startup.
				BatchConfigConsistencyChecker.FastCheckAndRepair(BatchConfig.DataSet);
				// Ending bulk mode re-evaluates the save buttons and shows the view for the
				// current selection.
				EndBulkDataUpdate();
				return;
			}
			else
			{
			    this.tvMain.FillTreeView();
			}
		}
		/// <summary>
		/// Speichert die Änderungen an der x-Over-Konfiguration
		/// Optional kann die Konfiguration danach neu eingelesen werden
		/// </summary>
		/// <param name="DoReload">Gibt an, ob Konfiguration neu eingelesen werden soll</param>
		public void CommitChanges(bool DoReload)
		{
            CommitChangesSync(DoReload);
		}
        /// <summary>
        /// Speichert die Änderungen an der x-Over-Konfiguration
        /// Optional kann die Konfiguration danach neu eingelesen werden
        /// </summary>
        /// <param name="DoReload">Gibt an, ob Konfiguration neu eingelesen werden soll</param>
        public void CommitChangesSync(bool DoReload)
        {
            // Pending edits in the open detail view are pushed into the data set first. Otherwise
            // Save would not include them.
            SaveView();
            try
            {
                this.tvMain.BeginBulkDataUpdate();
                BatchConfig.Save();
                // The deep check runs after saving and opens a non-modal dialog only when it finds
                // errors.
                DeepCheckDataSet();
            }
            catch (Exception ex)
            {
                HandleError(string.Format(LanguageHelper.GetLocalizedText("Err_Save"), ex.Message), ex);

                // Im Falle einer Speicherausnahme ist das Data-Set in einem unpublizierten Zustand
                // Änderungen wurden verloren, daher hier Aktualisieren:
                RejectChanges();
                // Ggf. Ribbon-Elemente erneut zeichnen
                DoReload = true;
            }
            // This runs after both the success and the failure path, so the tree never stays in
            // bulk mode.
            this.tvMain.EndBulkDataUpdate();

            RefreshData(DoReload);
        }

        /// <summary>
        /// Lädt alle Informationen aus der Konfiguration neu
        /// ohne das Modell neu zu laden
        /// </summary>
        public void RefreshData()
        {
            // This overload always reloads.
            RefreshData(true);
        }

        /// <summary>
        /// Aktualisiert Informationen aus der Konfiguration
        /// ohne das Modell neu zu laden
        /// </summary>
        public void RefreshData(bool DoReload)
        {
            FillDataSet(DoReload);
            this.ShowView();
        }

        /// <summary>
        /// Änderungen verwerfen und mit Daten aus der X-Over-Konfiguration ersetzen
        /// </summary>
        public void RejectChanges()
        {
            // The view is closed before rejecting, so it cannot write old edits back afterwards.
            this.CloseView();
            this.BeginBulkDataUpdate();
            this.BatchConfig.Reject();
            this.EndBulkDataUpdate();
        }

        /// <summary>
        /// Prüft das Dataset auf Inkonsistenzen
        /// </summary>
        private void FastCheckDataSet()
        {
            List<ConsistencyError> list = BatchConfigConsistencyChecker.FastCheck(this.BatchConfig.DataSet);
            if (list.Count > 0)
            {
                // At startup the findings are shown modally, before the tree is filled.
                BatchConfigConsistencyDialog form = new BatchConfigConsistencyDialog(BatchConfig.DataSet, list, true);
                form.ShowDialog();
            }
        }

        /// <summary>
        /// Prüft das Dataset auf Inkonsistenzen
        /// </summary>
        private void DeepCheckDataSet()
        {
            List<ConsistencyError> list = BatchConfigConsistencyChecker.DeepCheck(this.BatchConfig.DataSet);
            if (list.Count > 0)
            {
                BatchConfigConsistencyDialog form = new BatchConfigConsistencyDialog(BatchConfig.DataSet, list);
                // After a save the dialog is non-modal, so editing can go on while it is open.
                form.Show();
            }
        }

        /// <summary>
        /// Schaltet die Anzeige auf Massenaktualisierung (Keine kontinuierliche Neuzeichung der Steuerelemente)
        /// </summary>
        public void BeginBulkDataUpdate()
        {
            // Massen-Update darf nur einmalig ausgelöst werden...
            if (isBulkUpdating) { return; }
            
            this.tvMain.BeginBulkDataUpdate();
            this.isBulkUpdating = true;
        }
        /// <summary>
        /// Schaltet die Anzeige vom Massenaktualisierungsmodus in den Einzelaktualisierungsmodus
        /// </summary>
        public void EndBulkDataUpdate()
        {
            // Einzel-Update darf nur einmalig ausgelöst werden...
            if (!isBulkUpdating) { return; }

            this.tvMain.EndBulkDataUpdate();
            this.isBulkUpdating = false;
            // Both steps are skipped while in bulk mode, so they are caught up here.
            this.UpdateDataSetButtons();
            this.ShowView();
        }

        /// <summary>
        /// Aktivier/Deaktiviert die Schaltflächen zur Konfiguration der x-Over-Konfiguration
        /// <remarks>
        /// Wird diese Funktion während einer Massenaktualisierung verwendet
        /// findet keine Auswertung des Status statt. Die Funktion muss 
        /// danach explizit aufgerufen werden.
        /// </remarks>
        /// </summary>
        public void UpdateDataSetButtons()
        {
            // In Massenaktualisierung ist diese Aktion deaktiviert...
            if (isBulkUpdating) { return; }

            this.ribbonButtonCommit.Enabled = this.BatchConfig.isDirty;
            this.ribbonOrbMenuItemSave.Enabled = this.ribbonButtonCommit.Enabled;
        }

		/// <summary>
		/// Schließt die angezeigt Datenansicht
		/// </summary>
		public void CloseView()
		{
			//... die Ansicht schließen (+Controls freigeben)
			while (this.paDetails.Controls.Count > 0)
			{
                Control oldControl = this.paDetails.Controls[0];
				try
				{
					// A failing Remove is only logged. The control is still disposed and the loop
					// moves on to the next one.
					this.paDetails.Controls.Remove(oldControl);
				}
				catch (Exception ex)
				{
					Log.Error("there was an Error while closing the current data view: {0}", ex);
				}
				//einzelnes Ribbon-Tab und einzelne Edit-Ribbon-Panels aus den Ribbon-Elementen löschen...
				if (oldControl is DvBase) { RemoveRibbonElements((DvBase)oldControl); }
				oldControl.Dispose();
			}
            // A collection is forced after the removed views have been disposed.
            GC.Collect();
		}
        /// <summary>
        /// Liefert die aktuell angezeigte Detailsansicht zurück
        /// </summary>
        /// <returns></returns>
        public DvBase GetDetailView()
        {
            try
            {
                // The first DvBase in the panel counts as the detail view. None, or a failure
                // while enumerating, gives null.
                foreach (Control c in this.paDetails.Controls)
                {
                    if (c is DvBase) 
                    { 
                        DvBase res = (DvBase)c; 
                        return res; 
                    }
                }
                return null;
            }
            catch (Exception ex)
            {
                Log.Error("failed to get detail view", ex);
                return null;
            }
        }

		/// <summary>
		/// Speichert Änderungen an der derzeitigen Ansicht entgegen
		/// </summary>
		public void SaveView()
		{
			DvBase dv = GetDetailView();
			// Without a detail view there is nothing to save, and the call does nothing.
			if (dv != null) { dv.SaveChanges(); }
		}

		/// <summary>
		/// Zeigt die Ansicht gemäß Selektion im TreeView respektive deren Ursprungsobjekt an
		/// </summary>
		public void ShowView()
		{
			//wenn schon ein passendes Datenobjekt da ist...
			if (this.GetDetailView() != null && this.GetDetailView().Node == this.tvMain.SelectedNode) { return; }

			// The old view is closed even when nothing is selected, so no selection leaves the
			// panel empty.
			this.CloseView();

			#region Datenansicht anzeigen...
			if (tvMain.SelectedNode == null) { return; }

			if (tvMain.SelectedNode is CustomTreeNode)
			{
				CustomTreeNode ctn = (CustomTreeNode)tvMain.SelectedNode;
				//DetailViewType ist von CustomTreeNode
                Type detailViewTypeToShow = ctn.DetailViewType;
				// A node without a DetailViewType shows no view.
				if (detailViewTypeToShow == null) { return; }
                // Each call creates a new view instance from the node's type.
                object dv = Activator.CreateInstance(detailViewTypeToShow);
				if (dv is DvBase)
				{
					((DvBase)dv).Init(ctn);

					// The print buttons follow CanPrint only for DvBase views. For other controls
					// they keep their previous state.
					UpdatePrintButtons(((DvBase)dv).CanPrint);
					AddRibbonElements((DvBase)dv);
				}
				if (dv is Control)
				{
					Control ctrl = ((Control)dv);
					this.paDetails.Controls.Add(ctrl);
					ctrl.Dock = DockStyle.Fill;
				}
			}
			#endregion
		}

        /// <summary>
        /// Drucken-Symbole ein-/ausblenden
        /// </summary>
        /// <param name="enable"></param>
        private void UpdatePrintButtons(bool enable)
		{
			this.ribbonButtonPrint.Enabled = enable;
			this.ribbonButtonPrintPreview.Enabled = enable;
		}

		/// <summary>
		/// Fügt die RibbonElemente des aktuellen Views in die Gesamtliste ein
		/// </summary>
		/// <param name="view">Zu verarbeitende View</param>
		private void AddRibbonElements(DvBase view)
		{
			//Bearbeitungspanels einfügen...
            if (view.EditRibbonPanels != null)
            {
                foreach (RibbonPanel rp in view.EditRibbonPanels)
                {
                    this.ribbonTabEdit.Panels.Add(rp);
                    // Workaround: das neue RibbonElement wird dadurch, dass dem Ribbon nachträglich die Enabled-Eigenschaften neu zugewiesen werden neu gezeichnet...
                    this.ribbonMain.ActiveTab = this.ribbonMain.ActiveTab;
                }
            }
			//Formular-spezifisches RibbonTab anzeigen...
			if (view.RibbonTab != null) { this.ribbonMain.Tabs.Add(view.RibbonTab); }

            this.ribbonMain.Refresh();
		}
		/// <summary>
		/// Entfernt die RibbonElemente des alten Views aus der Gesamtliste
		/// </summary>
		/// <param name="view">Zu verarbeitende View</param>
		private void RemoveRibbonElements(DvBase view)
		{
			//Bearbeitungspanel entfernen...
            if (view.EditRibbonPanels != null)
            {
                foreach (RibbonPanel rp in view.EditRibbonPanels)
                {
                    this.ribbonTabEdit.Panels.Remove(rp);
                }
            }
			//Formular-spezifisches RibbonTab entfernen...
			if (view.RibbonTab != null) { this.ribbonMain.Tabs.Remove(view.RibbonTab); }
            // Workaround: Die eben entfernten Einträge werden erst gezeichnet, wenn ein anderes RibbonTab aktiviert wird...
            this.ribbonMain.ActiveTab = this.ribbonMain.ActiveTab;
		}

		/// <summary>
		/// Handler für das Laden des Hauptformulars
		/// </summary>
		/// <param name="sender">Auslösendes Objekt</param>
		/// <param name="e">Ereignis-Argumente</param>
		private void MainForm_Load(object sender, EventArgs e)
		{
			Activate();

			// Anwendung im Vordergrund vor anderen Anwendungen anzeigen
			TopMost = true;
			// Switching TopMost on and off brings the window to the front without keeping it on
			// top.
			TopMost = false;
		}
		/// <summary>
		/// Handler für das Schließen des Hauptformulars
		/// </summary>
		/// <param name="sender">Auslösendes Objekt</param>
		/// <param name="e">Ereignis-Argumente</param>
		private void MainForm_FormClosing(object sender, FormClosingEventArgs e)
		{
			// Only a close started by the user or by the Exit menu item asks about unsaved changes.
			// Other close reasons go ahead without the prompt.
			if (e.CloseReason != CloseReason.UserClosing && e.CloseReason != CloseReason.ApplicationExitCall) { return; }

			if (this.BatchConfig.isDirty)
			{
				DialogResult res = MessageBox.Show(this.ltUnsavedChanges.ToString(), this.ribbonButtonLogout.Text, MessageBoxButtons.YesNoCancel);
				if (res == System.Windows.Forms.DialogResult.Cancel)
				{
					e.Cancel = true;
					return;
				}
				else if (res == System.Windows.Forms.DialogResult.Yes)
				{
					// The changes are saved without a reload because the form is closing.
					// Answering No closes and leaves the changes unsaved.
					this.CommitChanges(false);
				}
			}
		}
		/// <summary>
		/// Handler für das Entladen des Hauptformulars
		/// </summary>
		/// <param name="sender">Auslösendes Objekt</param>
		/// <param name="e">Ereignis-Argumente</param>
		private void MainForm_FormClosed(object sender, FormClosedEventArgs e)
		{
			Log.Debug("Saving Application Settings");
            // Only the maximized state is stored, not the window size or position.
            Properties.Settings.Default.Maximized = this.WindowState == FormWindowState.Maximized;
            Properties.Settings.Default.Save();
		}
		/// <summary>
		/// Änderungshandler für Änderungen an den Benutzereinstellungen
		/// </summary>
		/// <param name="sender">Auslösendes Objekt</param>
		/// <param name="e">Ereignis-Argumente</param>
		private void OnSettings_PropertyChanged(object sender, PropertyChangedEventArgs e)
		{
			ApplySettingsToForm();
		}

		/// <summary>
		/// Selektionshandler für Änderungen im TreeView
		/// </summary>
		/// <param name="sender">Auslösendes Objekt</param>
		/// <param name="e">Ereignis-Argumente</param>
		private void tvMain_AfterSelect(object sender, TreeViewEventArgs e)
		{
			// Selection changes during bulk mode do not rebuild the view. EndBulkDataUpdate shows
			// it once at the end.
			if (isBulkUpdating) { return; }
			ShowView();
		}
		/// <summary>
		/// Handler für BeginBulk-Ereignis des TreeView
		/// </summary>
		/// <param name="sender">Auslösendes Objekt</param>
		/// <param name="e">Provsonale Argumente</param>
		private void tvMain_BeginBulkUpdateEvent(object sender, EventArgs e)
		{
            BeginBulkDataUpdate();
		}
		/// <summary>
		/// Handler für EndBulk-Ereignis des TreeView
		/// </summary>
		/// <param name="sender">Auslösendes Objekt</param>
		/// <param name="e">Provsonale Argumente</param>
		private void tvMain_EndBulkUpdateEvent(object sender, EventArgs e)
		{
            EndBulkDataUpdate();
		}


        /// <summary>
        /// Handler für den Änderung der Sprache
        /// </summary>
        /// <param name="sender">Auslösendes Objekt</param>
        /// <param name="e">Ereignisargumente</param>
        public void OnCultureChanged(object sender, UICultureChangedEventArgs e)
        {
            // The language is set before the tree is refilled and the view is rebuilt, so both
            // pick up the new texts.
            LanguageHelper.SetLanguageID(e.NewCulture);
            // TreeView ebenso wie alle Ansichten mit neuer Culture neu füllen
            CloseView();
            tvMain.FillTreeView();
            // View im neuen Zustand anzeigen...
            ShowView();
            // Die zu übersetzenden Texte von FormMenu explizit aktualisieren ...
            this.ribbonMain.OrbText = this.LtOrbText.Text;
        }

        /// Ribbon-Buttons:
        /// ---------------------------
		/// <summary>
		/// Handler für die Login-Schaltfläche
		/// </summary>
		/// <param name="sender">Auslösendes Objekt</param>
		/// <param name="e">Ereignis-Argumente</param>
		private void ribbonButtonLogin_Click(object sender, EventArgs e)
		{
			DoLogin();
		}
		/// <summary>
		/// Handler für die Logout-Schaltfläche
		/// </summary>
		/// <param name="sender">Auslösendes Objekt</param>
		/// <param name="e">Ereignis-Argumente</param>
		private void ribbonButtonLogout_Click(object sender, EventArgs e)
		{
			DoLogout();
		}

		/// <summary>
		/// The data is reloaded from the store without asking about unsaved changes first.
		/// </summary>
		private void ribbonButtonRefresh_Click(object sender, EventArgs e)
		{
			RefreshData();
		}
		/// <summary>
		/// Speichert Änderungen und öffnet sie neu
		/// </summary>
		/// <param name="sender">Auslösendes Objekt</param>
		/// <param name="e">Ereignis-Argumente</param>
		private void ribbonButtonCommit_Click(object sender, EventArgs e)
		{
			this.CommitChanges(false);
			// CommitChanges already refreshes the view, so this call only matters if the selection
			// changed in between.
			this.ShowView();
		}
		/// <summary>
		/// Verwirft die Änderungen und lädt die Daten neu
		/// </summary>
		/// <param name="sender">Auslösendes Objekt</param>
		/// <param name="e">Ereignis-Argumente</param>
		private void ribbonButtonReject_Click(object sender, EventArgs e)
		{
			this.RejectChanges();
		}
		/// <summary>
		/// Handler für die Einblendung des Text-Ersetzen-Formulars
		/// <remarks>Siehe <see cref="ReplaceTextForm" /></remarks>
		/// </summary>
		/// <param name="sender">Auslösendes Objekt</param>
		/// <param name="e">Ereignis-Argumente</param>
		private void ribbonButtonReplaceTexts_Click(object sender, EventArgs e)
		{
			ReplaceTextForm form = new ReplaceTextForm();
			// The tool gets the main form itself and opens non-modal.
			form.Init(this);
			form.Show(this.Owner);
		}
		/// <summary>
		/// Handler für die Einblendung des Konfigurations-Check-Formulars
		/// </summary>
		/// <param name="sender">Auslösendes Objekt</param>
		/// <param name="e">Ereignis-Argumente</param>
		private void ribbonButtonCheckConfiguration_Click(object sender, EventArgs e)
		{
			try
			{
				// Errors thrown while building the dialog are shown instead of ending the handler.
				BatchConfigConsistencyDialog form = new BatchConfigConsistencyDialog(BatchConfig.DataSet);
				form.Show();
			}
			catch (Exception ex)
			{
				HandleError(ex);
			}
		}
		/// <summary>
		/// Handler für die Einblendung des Drag&Drop-Links-Formulars
		/// </summary>
		/// <param name="sender">Auslösendes Objekt</param>
		/// <param name="e">Ereignis-Argumente</param>
		private void ribbonButtonShowDragTree_Click(object sender, EventArgs e)
		{
			DragSourceForm form = new DragSourceForm();
			form.Init(this);
			form.Show(this.Owner);
		}
		/// <summary>
		/// Handler für die Einblendung des Programm-Informations-Dialoges
		/// </summary>
		/// <param name="sender">Auslösendes Objekt</param>
		/// <param name="e">Ereignis-Argumente</param>
		private void ribbonOrbOptionButtonAbout_Click(object sender, EventArgs e)
		{
			AboutDialog about = new AboutDialog();
			about.ShowDialog();
		}
		/// <summary>
		/// Handler für die Schließung der Anwendung
		/// </summary>
		/// <param name="sender">Auslösendes Objekt</param>
		/// <param name="e">Ereignis-Argumente</param>
		private void ribbonOrbMenuItemExit_Click(object sender, EventArgs e)
		{
			Application.Exit();
		}
		/// <summary>
		/// Handler für die Sprachänderung-Schaltfläche
		/// </summary>
		/// <param name="sender">Auslösendes Objekt</param>
		/// <param name="e">Ereignis-Argumente</param>
		private void ribbonOrbOptionButtonLanguage_Click(object sender, EventArgs e)
		{
			BxCultureSelectionDialog cultureDlg = new BxCultureSelectionDialog();
			cultureDlg.ShowDialog();
		}

		/// <summary>
		/// Druckt die aktuelle Detailsansicht
		/// </summary>
		/// <param name="sender">Auslösendes Objekt</param>
		/// <param name="e">Ereignis-Argumente</param>
		private void ribbonButtonPrint_Click(object sender, EventArgs e)
		{
			DvBase selectedDetail = GetDetailView();
			// Without a detail view or a print document this returns quietly. The print buttons
			// can be enabled while GetDetailView returns null.
			if (selectedDetail == null) { return; }
            if (selectedDetail.PrintDocument == null) { return; }

            PrintDialog printDlg = new PrintDialog();
            printDlg.Document = selectedDetail.PrintDocument;

            if (printDlg.ShowDialog() == DialogResult.OK)
            {
                printDlg.Document.Print();
            }
		}
		/// <summary>
		/// Zeigt eine Druckvorschau des Dokuments
		/// </summary>
		/// <param name="sender">Auslösendes Objekt</param>
		/// <param name="e">Ereignis-Argumente</param>
		private void ribbonButtonPrintPreview_Click(object sender, EventArgs e)
		{
            DvBase selectedDetail = GetDetailView();
            if (selectedDetail == null) { return; }
            if (selectedDetail.PrintDocument == null) { return; }

			AdvancedPrintPreviewDialog previewDialog = new AdvancedPrintPreviewDialog();

			previewDialog.ShowDialog(selectedDetail.PrintDocument);
		}
		/// <summary>
		/// Zeigt den Druck-Vorlagen-Editor an und erlaubt (seit 2.9.4.0) die Konfiguration
		/// der Rezeptberichte
		/// </summary>
		/// <param name="sender">Auslösendes Objekt</param>
		/// <param name="e">Ereignis-Argumente</param>
		private void ribbonButtonEditRecipePrintTemplates_Click(object sender, EventArgs e)
		{
			PrintTemplateDialog dialog = new PrintTemplateDialog();
			// Only templates of the RtfRecipeReport type are offered in this dialog.
			dialog.ReportFilter = typeof(RtfRecipeReport);
			dialog.ShowDialog();
		}

		/// <summary>
		/// Handler für die Login-Schaltfläche (im Orb)
		/// </summary>
		/// <param name="sender">Auslösendes Objekt</param>
		/// <param name="e">Ereignis-Argumente</param>
		private void ribbonOrbMenuItemLogin_Click(object sender, EventArgs e)
		{
			DoLogin();
		}
		/// <summary>
		/// Handler für die Logout-Schaltfläche (im Orb)
		/// </summary>
		/// <param name="sender">Auslösendes Objekt</param>
		/// <param name="e">Ereignis-Argumente</param>
		private void ribbonOrbMenuItemLogout_Click(object sender, EventArgs e)
		{
			DoLogout();
		}

		/// <summary>
		/// Speichert Änderungen und öffnet sie neu
		/// </summary>
		/// <param name="sender">Auslösendes Objekt</param>
		/// <param name="e">Ereignis-Argumente</param>
		private void ribbonOrbMenuItemSave_Click(object sender, EventArgs e)
		{
			this.CommitChanges(false);
			this.ShowView();
		}

		/// <summary>
		/// Like Refresh, this reloads without asking about unsaved changes.
		/// </summary>
		private void ribbonOrbMenuItemLoad_Click(object sender, EventArgs e)
		{
			this.RefreshData();
		}

		/// <summary>
		/// Handler für den Start des BatchXpert-Projektierungstools
		/// </summary>
		/// <param name="sender">Initiales Objekt</param>
		/// <param name="e">Ereignisargumente</param>
		private void ribbonButtonProjectEngineringTool_Click(object sender, EventArgs e)
		{
			try
			{
				// The path getter must end with a separator because the file name is appended
				// directly. For example, "C:\Tools\" + name gives "C:\Tools\name".
				Process.Start(BxInstallation.GetBatchXpertSDKPath() + @"BatchXpert Project Engineering Tool.exe");
			}
			catch (Exception ex)
			{
				this.HandleError(ex);
			}
		}
		/// <summary>
		/// Handler für den Start des Backuptools
		/// </summary>
		/// <param name="sender">Initiales Objekt</param>
		/// <param name="e">Ereignisargumente</param>
		private void ribbonButtonS7Backup_Click(object sender, EventArgs e)
		{
			try
			{
				// The same rule applies: a missing trailing separator gives a path that
				// Process.Start cannot find, and that error is caught below.
				Process.Start(BxInstallation.GetS7BackupPath() + "S7 Backup.exe");
			}
			catch (Exception ex)
			{
				this.HandleError(ex);
			}
		}

		/// <summary>
		/// Handler für das Einblenden des Systemvariablan-Einstellungsformulars
		/// </summary>
		/// <param name="sender">Auslösendes Objekt</param>
		/// <param name="e">Ereignis-Argumente</param>
		private void ribbonButtonSettings_Click(object sender, EventArgs e)
		{
			SettingsForm settingsForm = new SettingsForm();
			settingsForm.ShowDialog();
		}

		/// <summary>
		/// Handler zur Ausführung des Rezeptverwaltungs-Programm-Aufrufs
		/// </summary>
		/// <param name="sender">Initiales Objekt</param>
		/// <param name="e">Ereignisargumente</param>
		private void ribbonButtonRecipeEditor_Click(object sender, EventArgs e)
		{
			try
			{
				Process.Start(BxInstallation.GetBatchXpertPath() + "BatchXpert Recipe Editor.exe");
			}
			catch (Exception ex)
			{
				this.HandleError(ex);
			}
		}
		/// <summary>
		/// Handler zur Ausführung des Materialverwaltungs-Programm-Aufrufs
		/// </summary>
		/// <param name="sender">Initiales Objekt</param>
		/// <param name="e">Ereignisargumente</param>
		private void ribbonButtonMaterialEditor_Click(object sender, EventArgs e)
		{
			try
			{
				Process.Start(BxInstallation.GetBatchXpertPath() + "BatchXpert Material Management.exe");
			}
			catch (Exception ex)
			{
				this.HandleError(ex);
			}
		}
		
		/// <summary>
		/// Handler zur Ausführung des AuditViewer-Aufrufs
		/// </summary>
		/// <param name="sender">Initiales Objekt</param>
		/// <param name="e">Ereignisargumente</param>
		private void RibbonButtonAudit_Click(object sender, EventArgs e)
		{
			try
			{
				Process.Start(BxInstallation.GetBatchXpertPath() + "BatchConfig AuditViewer.exe");
			}
			catch (Exception ex)
			{
				this.HandleError(ex);
			}
		}
		/// <summary>
		/// Handler zur Ausführung des Detail-Viewer-Dialog-Aufrufs
		/// </summary>
		/// <param name="sender">Initiales Objekt</param>
		/// <param name="e">Ereignisargumente</param>
		private void ribbonButtonPropertyWindow_Click(object sender, EventArgs e)
		{
			try
			{
				if (tvMain.SelectedNode == null) { return; }

				if (tvMain.SelectedNode is CustomTreeNode)
				{
					CustomTreeNode ctn = (CustomTreeNode)tvMain.SelectedNode;
					//DetailViewType ist von CustomTreeNode
                    Type detailViewTypeToShow = ctn.DetailViewType;
					if (detailViewTypeToShow == null) { return; }
                    // This builds a separate view in its own non-modal dialog. The panel and the
                    // ribbon are left untouched, and each click opens another instance.
                    object dv = Activator.CreateInstance(detailViewTypeToShow);
					if (dv is DvBase)
					{
						((DvBase)dv).Init(ctn);
                        DvDialog dlg = new DvDialog((DvBase)dv);
                        dlg.Show();
					}
					else if (dv is Control)
					{
                        DvDialog dlg = new DvDialog((Control)dv);
                        dlg.Show();
					}
				}
			}
			catch (Exception ex)
			{
				HandleError(ex);
			}
		}

        /// <summary>
        /// Handler zum Import & Export von Konfigurationen in/aus Excel-Tabellen
        /// </summary>
		/// <param name="sender">Initiales Objekt</param>
		/// <param name="e">Ereignisargumente</param>
        private void ribbonButtonImport_Click(object sender, EventArgs e)
        {
            ImportExportDialog dlg = new ImportExportDialog();
            dlg.Show();
        }
        /// <summary>
        /// Bereinigt alle verwendeten Ressourcen.
        /// </summary>
        /// <param name="disposing">
        /// 	<c>true</c> Wenn verwaltete Ressourcen freigegeben werden sollen; ansonsten <c>false</c>.</param>
        protected override void Dispose(bool disposing)
        {
            // The designer's components container is disposed only on an explicit dispose.
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

    }
}
