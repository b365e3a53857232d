' Hosts project administration tools in a ribbon window, one ribbon tab per tool view. AddToolView
' registers each view in a dictionary keyed by its tab and parks the view in a hidden panel.
' Choosing a tab raises ActiveTabChanged, and the CurrentView setter then swaps the matching view
' into the main panel. Errors from the orb dialogs are shown in an exception dialog.
Imports SeldaRio.BatchXpert.Backup
Imports SeldaRio.Forms
Imports SeldaRio.Localization
Imports System.Windows.Forms

Public Class AdvancedMain


    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.

        'Set Color Theme
        Theme.ColorTable = New RibbonProfesionalRendererColorTableWindows8

        'Set default view
        Dim BackupView As ProjectAdminToolBase = New CreateBackupTool
        ' Order matters here: ActivateBackupTab and ActivateRestoreTab pick views by position in
        ' _Views.Values, so the backup view must be added first and the restore view second.
        AddToolView(BackupView)
        AddToolView(New RestoreBackupTool)

        ' Setting ActiveTab fires RibbonMain_ActiveTabChanged, which puts the backup view into
        ' PanelMain as the opening view.
        RibbonMain.ActiveTab = BackupView.TabPage


        'Initialize ORB text
        RibbonMain.OrbText = LtOrbText.Text


    End Sub

    Private Sub SwitchToWizzardView()
        Dim tool As New WizzardMain
        tool.Show()
        Me.Close()
        ' The flag is set after the wizard window has opened, so later starts can open the wizard
        ' view.
        My.Settings.StartupWizzardView = True
    End Sub


    Private Sub ErrorHandling(ByVal ex As System.Exception)

        Dim ErrorForm As New SeldaRio.Forms.ExceptionDialog(ex)
        ErrorForm.ShowDialog()

    End Sub

    Private _CurrentView As ProjectAdminToolBase
    Private _Views As New Generic.Dictionary(Of RibbonTab, ProjectAdminToolBase)


    Public Sub ActivateRestoreTab()
        RibbonMain.ActiveTab = _Views.Values(1).TabPage
    End Sub

    Public Sub ActivateBackupTab()
        RibbonMain.ActiveTab = _Views.Values(0).TabPage
    End Sub


    ''' <summary>
    ''' The old view goes back to PanelInvisible and is not disposed, so its state survives tab
    ''' switches; assigning Nothing only clears the main panel.
    ''' </summary>
    Private Property CurrentView As ProjectAdminToolBase
        Get
            Return _CurrentView
        End Get
        Set(value As ProjectAdminToolBase)
            If _CurrentView IsNot Nothing Then
                PanelMain.Controls.Remove(_CurrentView)
                PanelInvisible.Controls.Add(_CurrentView)
            End If
            _CurrentView = value
            If _CurrentView IsNot Nothing Then
                PanelInvisible.Controls.Remove(_CurrentView)
                PanelMain.Controls.Add(_CurrentView)
                _CurrentView.Dock = DockStyle.Fill
                _CurrentView.Visible = True
            End If

        End Set
    End Property

    Private Sub AddToolView(View As ProjectAdminToolBase)
        ' Dictionary.Add throws if the same tab is registered twice.
        _Views.Add(View.TabPage, View)
        RibbonMain.Tabs.Add(View.TabPage)
        PanelInvisible.Controls.Add(View)
    End Sub

    Private Sub RibbonMain_ActiveTabChanged(sender As Object, e As EventArgs) Handles RibbonMain.ActiveTabChanged
        ' The indexer throws if the active tab was never registered through AddToolView.
        CurrentView = _Views(Me.RibbonMain.ActiveTab)
    End Sub

    Private Sub RibbonOrbMenuItemExit_Click(sender As Object, e As EventArgs) Handles RibbonOrbMenuItemExit.Click
        Me.Close()
    End Sub

    Private Sub RibbonOrbMenuItemWizzardView_Click(sender As Object, e As EventArgs) Handles RibbonOrbMenuItemWizzardView.Click
        SwitchToWizzardView()
    End Sub

    Private Sub RibbonOrbOptionButtonInfo_Click(sender As Object, e As EventArgs) Handles RibbonOrbOptionButtonInfo.Click
        Try
            Dim About As New SeldaRio.Forms.AboutDialog
            About.ShowDialog()

        Catch ex As Exception
            ErrorHandling(ex)
        End Try
    End Sub

    Private Sub RibbonOrbOptionButtonLanguage_Click(sender As Object, e As EventArgs) Handles RibbonOrbOptionButtonLanguage.Click
        Try

            Dim Options As New SeldaRio.Forms.CultureSelectionDialog
            Options.ShowDialog()

        Catch ex As Exception
            ErrorHandling(ex)
        End Try
    End Sub

    Private Sub LtOrbText_TextChanged(sender As Object, e As EventArgs) Handles LtOrbText.TextChanged
        ' Keeps the orb caption in step with the localized text when it changes.
        RibbonMain.OrbText = LtOrbText.Text
    End Sub


End Class
