' Lets a user view and change the database connections held in a shared batch configuration
' settings instance. On activation it enables the editing controls only when the process is
' elevated, then loads the stored configuration connection into the server selector. When the
' selector's connection string changes, it is copied into several settings connections, each
' pointing at a different database catalog. Save persists the shared instance, while Load rereads
' it and refreshes the selector.
Imports SeldaRio.Forms
Imports BatchXpert_Management_Console.Core
Imports Microsoft.Win32
Imports System.Data.SqlClient

Public Class DatabaseSettingsApplet
    Inherits ManagementAppletBase

    Dim Log As New SeldaRio.Logging.Logger(Me.GetType.Name)

#Region "Initialization"
    ''' <summary>
    ''' A failure in designer initialization is shown in a dialog instead of being thrown, so
    ''' construction still completes.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        Try
            InitializeComponent()
        Catch ex As Exception
            Dim dlg As ExceptionDialog = New ExceptionDialog(ex)
            dlg.ShowDialog()
        End Try

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public Overrides Sub ToolActivate()
        MyBase.ToolActivate()
        ' Save, Load and server selection all depend on the same elevation check, so a
        ' non-elevated process can only view the settings.
        ButtonSave.Enabled = SeldaRio.Security.UAC.IsElevatedProcess
        ButtonLoad.Enabled = SeldaRio.Security.UAC.IsElevatedProcess
        SqlServerSelection.Enabled = SeldaRio.Security.UAC.IsElevatedProcess
        Me.LoadAllSettings()
    End Sub

    Private Sub ErrorHandling(ByVal ex As Exception)
        Dim dlg As New ExceptionDialog(ex)
        dlg.ShowDialog()
    End Sub


    Public Overrides Sub ToolDeactivate()
        MyBase.ToolDeactivate()
    End Sub

#End Region

    Private Sub LoadAllSettings()

        Try
            ' Errors here are only logged, so activation carries on even if the settings cannot be
            ' read.
            SqlServerSelection.ConnectionString = SeldaRio.BatchXpert.Configuration.GeneralBatchXpertSettings.Instance.BatchConfigConnection
        Catch ex As Exception
            Log.Error("Failed to load Global Settings", ex)
        End Try

    End Sub

    Private Sub SaveSelectedSettings()

        ' This method has no handler of its own; the Save button reports exceptions, and the debug
        ' line is written only after a successful save.
        SeldaRio.BatchXpert.Configuration.GeneralBatchXpertSettings.Instance.Save()


        Log.Debug(String.Format("Saved Database Settings: {0}", SeldaRio.BatchXpert.Configuration.GeneralBatchXpertSettings.Instance.BatchConfigConnection))


    End Sub

    Private Sub SqlServerSelection_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles SqlServerSelection.PropertyChanged

        If e.PropertyName = "ConnectionString" Then
            ' The builder keeps the selected server and credentials, and only InitialCatalog is
            ' replaced before each read, so every setting gets the same server with its own
            ' catalog, for example "BatchConfig".
            Dim conBuilder = New Data.SqlClient.SqlConnectionStringBuilder(SqlServerSelection.ConnectionString)
            conBuilder.InitialCatalog = "BatchConfig"
            SeldaRio.BatchXpert.Configuration.GeneralBatchXpertSettings.Instance.BatchConfigConnection = conBuilder.ConnectionString
            conBuilder.InitialCatalog = "BDE"
            SeldaRio.BatchXpert.Configuration.GeneralBatchXpertSettings.Instance.BdeConnection = conBuilder.ConnectionString
            conBuilder.InitialCatalog = "Material"
            SeldaRio.BatchXpert.Configuration.GeneralBatchXpertSettings.Instance.MaterialConnection = conBuilder.ConnectionString
            conBuilder.InitialCatalog = "Material"
            SeldaRio.BatchXpert.Configuration.GeneralBatchXpertSettings.Instance.UserConfigConnection = conBuilder.ConnectionString
        End If
    End Sub

    Private Sub ButtonSave_Click(sender As System.Object, e As System.EventArgs) Handles ButtonSave.Click
        Try
            Me.SaveSelectedSettings()
        Catch ex As Exception
            ErrorHandling(ex)
        End Try

    End Sub

    Private Sub ButtonLoad_Click(sender As System.Object, e As System.EventArgs) Handles ButtonLoad.Click
        Try
            ' The settings are reloaded first, so the selector shows the stored values rather than
            ' unsaved in-memory changes.
            SeldaRio.BatchXpert.Configuration.GeneralBatchXpertSettings.Instance.Load()
            Me.LoadAllSettings()
        Catch ex As Exception
            ErrorHandling(ex)
        End Try

    End Sub

End Class
