' Main window of a database administration tool: it builds three SQL connections, creates four
' tool views that share them, and docks the view belonging to the active ribbon tab. Each view
' waits in a hidden panel, is registered under its ribbon tab, and sends its log messages to one
' shared log view. The advanced view flag adds or removes the update and delete tabs. It is
' restored from settings only after all views exist.
Imports SeldaRio.Forms
Imports SeldaRio.Localization
Imports SeldaRio.BatchXpert.DataBase
Imports System.IO
Imports SeldaRio.BatchXpert.Forms

Public Class Main
#Region " Attributes "
	''' <summary>
	''' Lets the tab-change handler find a view from its ribbon tab. Adding the same tab twice
	''' throws.
	''' </summary>
	Private _Reports As New Dictionary(Of Windows.Forms.RibbonTab, ToolViewBase)
	Private _BackupRestore As ToolViewBase
	Private _Update As ToolViewBase
	Private _Administration As ToolViewBase
	Private _Delete As ToolViewBase
	Private _CurrentView As ToolViewBase
	''' <summary>
	''' Starts True because AddToolsView adds every tab. Restoring a saved False then runs the
	''' removal branch, and restoring True does nothing.
	''' </summary>
	Private _AdvancedView As Boolean = True
#End Region
#Region " Constructor "
	Public Sub New()
		MyBase.New()

		CommandLineHandler.ExcecuteCommandline()

		'UpgradeSetting, once: the flag is saved with the others on exit
		If My.Settings.UpgradeRequired Then
			My.Settings.Upgrade()
			My.Settings.UpgradeRequired = False
		End If

		'This call is required by the designer.
		InitializeComponent()

		' Add any initialization after the InitializeComponent() call.
		Theme.ColorTable = New Windows.Forms.RibbonProfesionalRendererColorTableWindows8

		'Initialize connection(s)
		SqlBDEConnection.ConnectionString = CheckAndAddApplicationName(BDE.DefaultSQLConnectionString)
		SqlBatchConfigConnection.ConnectionString = CheckAndAddApplicationName(BatchConfig.DefaultSQLConnectionString)
		SqlMaterialConfigConnection.ConnectionString = CheckAndAddApplicationName(MaterialConfig.DefaultSQLConnectionString)

		' Add any initialization after the InitializeComponent() call.
		_Administration = New AdministrationTool
		AddToolsView(_Administration)

		_BackupRestore = New BackupRestoreTool
		AddToolsView(_BackupRestore)

		_Update = New DBUpdateTool
		AddToolsView(_Update)

		_Delete = New DelteDatabaseTool
		AddToolsView(_Delete)

		' The setter moves the administration view from the hidden panel into PanelMain and
		' activates it.
		CurrentView = _Administration

		' This line of code ensures that the Home Tab is Active Initially
		RibbonMain.ActiveTab = CurrentView.RibbonToolTab
		'Restore Settings
		AdvancedView = My.Settings.AdvancedView
		RibbonCheckBoxAdvancedView.Checked = AdvancedView
		' With CheckOnClick, each click toggles the checkbox, and the Click handler copies that
		' state into AdvancedView.
		RibbonCheckBoxAdvancedView.CheckOnClick = True

		' Appends the batch config server name to the window title.
		Me.Text &= " (" & SqlBatchConfigConnection.DataSource & ")"
	End Sub
#End Region
#Region " Properties "

	Private Property CurrentView() As ToolViewBase
		Get
			' Reports what is actually docked in PanelMain rather than the field, and returns
			' Nothing when the panel is empty.
			If PanelMain.Controls.Count > 0 Then
				Return PanelMain.Controls(0)
			End If
			Return Nothing
		End Get
		Set(ByVal value As ToolViewBase)
			' The old view is deactivated and parked in the hidden panel, so it stays alive for
			' later reuse. Assigning Nothing only clears the main panel.
			If _CurrentView IsNot Nothing Then
				_CurrentView.Deactivate()
				PanelMain.Controls.Remove(_CurrentView)
				PanelInvisible.Controls.Add(_CurrentView)
				_CurrentView.Visible = False
			End If
			_CurrentView = value
			If _CurrentView IsNot Nothing Then
				PanelInvisible.Controls.Remove(_CurrentView)
				PanelMain.Controls.Add(_CurrentView)
				_CurrentView.Dock = DockStyle.Fill
				_CurrentView.Visible = True
				_CurrentView.Activate()
			End If
		End Set
	End Property

	Private Property AdvancedView() As Boolean
		Get
			Return _AdvancedView
		End Get
		Set(ByVal value As Boolean)
			' Without this guard, setting True twice would add the same tabs again.
			If _AdvancedView = value Then
				'Do nothing
				Return
			End If

			_AdvancedView = value
			If _AdvancedView Then
				'Add advanced View
				RibbonMain.Tabs.Add(_Update.RibbonToolTab)
				RibbonMain.Tabs.Add(_Delete.RibbonToolTab)
			Else
				'remove advanced view
				RibbonMain.Tabs.Remove(_Update.RibbonToolTab)
				RibbonMain.Tabs.Remove(_Delete.RibbonToolTab)
				' The removed tabs may have owned the docked view, so fall back to administration.
				CurrentView = _Administration
			End If
		End Set
	End Property

#End Region
#Region " Private Methodes "

	''' <summary>
	''' Every view shares the same three connection objects and starts hidden. Its ribbon tab
	''' becomes the key for selecting it.
	''' </summary>
	Private Sub AddToolsView(ByVal ToolView As ToolViewBase)
		ToolView.SQLBDEConnection = SqlBDEConnection
		ToolView.SQLBatchConfigConnection = SqlBatchConfigConnection
		ToolView.SQLMaterialConfigConnection = SqlMaterialConfigConnection
		ToolView.Visible = False
		AddHandler ToolView.LogMessageEvent, AddressOf Tool_LogMessageEvent
		RibbonMain.Tabs.Add(ToolView.RibbonToolTab)
		_Reports.Add(ToolView.RibbonToolTab, ToolView)
		PanelInvisible.Controls.Add(ToolView)
	End Sub

	Private Sub SaveSettings()
		My.Settings.AdvancedView = RibbonCheckBoxAdvancedView.Checked
	End Sub

	Private Function CheckAndAddApplicationName(ByVal ConnectionString As String) As String
		' SqlClient does not accept the OLE DB Provider keyword, so it goes first.
		Dim cb As New System.Data.SqlClient.SqlConnectionStringBuilder(ConnectionString.Replace("Provider=SQLOLEDB.1;", ""))
		' ".Net SqlClient Data Provider" is the builder's default, so this also catches strings
		' that never set a name.
		If String.IsNullOrEmpty(cb.ApplicationName) Or cb.ApplicationName = ".Net SqlClient Data Provider" Then
			cb.ApplicationName = Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
		End If
		Return cb.ToString
	End Function

	Private Sub UnhandledExeptionOccoured(ByVal sender As System.Exception, ByVal e As System.UnhandledExceptionEventArgs)
		Dim dialog As UnhandledExceptionDialog = New UnhandledExceptionDialog(e.ExceptionObject)
		dialog.ShowDialog()
	End Sub

#End Region
#Region " Main View Selection "
	Private Sub Tool_LogMessageEvent(ByVal sender As Object, ByVal e As DBAdminToolLogEventArgs)
		MessageLogView.LogMessage(e.LogMessage)
	End Sub
	Private Sub RibbonMain_ActiveTabChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonMain.ActiveTabChanged
		' Tabs with no registered tool, such as a general tab, leave the main panel empty.
		If _Reports.ContainsKey(RibbonMain.ActiveTab) Then
			CurrentView = _Reports(RibbonMain.ActiveTab)
		Else
			CurrentView = Nothing
		End If
	End Sub
#End Region

#Region " Ribbon Buttons "

	Private Sub RibbonButtonAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonAbout.Click
		Dim frm As New AboutDialog
		frm.ShowDialog()
	End Sub

	Private Sub RibbonButtonLanguage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonLanguage.Click
		Dim frm As New CultureSelectionDialog
		frm.ShowDialog()
	End Sub

	Private Sub RibbonOrbMenuItemClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonOrbMenuItemClose.Click
		Me.Close()
	End Sub

	''' <summary>
	''' Runs on Click, not on a check-changed event.
	''' </summary>
	Private Sub RibbonCheckBoxAdvancedView_CheckBoxCheckChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RibbonCheckBoxAdvancedView.Click
		AdvancedView = RibbonCheckBoxAdvancedView.Checked
	End Sub

	Private Sub LocalizedTextOrbText_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OrbText.TextChanged
		' Copies the localized text onto the ribbon orb.
		RibbonMain.OrbText = OrbText.Text
	End Sub

#End Region
End Class
