' Runs subclass hooks to load, save or restore one database setting, then grades the result
' against the shared settings' BdeConnection value as OK or Mismatch. Exceptions are caught and
' not rethrown: the message becomes the value and State becomes Failed. Any change to the shared
' settings regrades the setting.
Imports BatchXpert_Management_Console.Database

Namespace Database
Public MustInherit Class BdeSettingBase
    Inherits DatabaseSettingBase

    Public Sub New(ByVal name As String, ByVal globalDatabaseSettings As SeldaRio.BatchXpert.Configuration.GeneralBatchXpertSettings)
        MyBase.New(name, globalDatabaseSettings)
        AddHandler globalDatabaseSettings.PropertyChanged, AddressOf Me.OnGlobalDatabaseSettingsPropetyChanged
    End Sub

#Region "Override Members"

    Public Overrides Sub Load()
        Try
            DoLoad()
            Me.CheckState()
        Catch exception As Exception
            ' Assigning the message first sets State to Modified through the setter, and the next
            ' line then overrides it, so the final state is Failed.
            Me.SettingsValue = exception.Message
            Me.State = EnumTaskState.Failed
        End Try

    End Sub

    Public Overrides Sub Save()
        Try
            DoSave()
            Me.CheckState()
            ' Reloads after the state check, so the value read back replaces the one just graded.
            DoLoad()
        Catch exception As Exception
            Me.SettingsValue = exception.Message
            Me.State = EnumTaskState.Failed
        End Try

    End Sub

    Public Overrides Sub RestoreDefault()
        Try
            DoRestoreDefault()
            Me.CheckState()
        Catch exception As Exception
            Me.SettingsValue = exception.Message
            Me.State = EnumTaskState.Failed
        End Try

    End Sub

#End Region

    Private Sub CheckState()
        If Me.SettingsValue = Me.GlobalDatabaseSettings.BdeConnection Then
            Me.State = EnumTaskState.OK
        Else
            Me.State = EnumTaskState.Mismatch
        End If
    End Sub


    Protected MustOverride Sub DoLoad()
    Protected MustOverride Sub DoSave()
    Protected MustOverride Sub DoRestoreDefault()

    Private Sub OnGlobalDatabaseSettingsPropetyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs)
        Me.CheckState()
    End Sub
End Class
End Namespace
