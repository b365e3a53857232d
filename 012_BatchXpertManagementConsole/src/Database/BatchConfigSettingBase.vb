' Runs subclass hooks to load, save or restore a setting and grades the value against the shared
' settings' BatchConfigConnection as OK or Mismatch. On an exception the message becomes the value
' and State becomes Failed, then the exception is rethrown, so callers must handle it. The
' constructor's handler regrades the setting on every shared-settings change.
Imports BatchXpert_Management_Console.Database

Namespace Database
Public MustInherit Class BatchConfigSettingBase
    Inherits DatabaseSettingBase

    Public Sub New(ByVal name As String, ByVal GlobalDatabaseSettings As SeldaRio.BatchXpert.Configuration.GeneralBatchXpertSettings)
        MyBase.New(name, GlobalDatabaseSettings)
        AddHandler GlobalDatabaseSettings.PropertyChanged, AddressOf Me.OnGlobalDatabaseSettingsPropetyChanged
    End Sub

    Public Overrides Sub Load()
        Try
            DoLoad()
            Me.CheckState()
        Catch exception As Exception
            Me.SettingsValue = exception.Message
            Me.State = EnumTaskState.Failed
            ' A bare Throw rethrows with the original stack trace, after State and the value
            ' already record the failure.
            Throw
        End Try

    End Sub

    Public Overrides Sub Save()
        Try
            DoSave()
            Me.CheckState()
            DoLoad()
        Catch exception As Exception
            Me.SettingsValue = exception.Message
            Me.State = EnumTaskState.Failed
            Throw     'Relay exception
        End Try

    End Sub

    Public Overrides Sub RestoreDefault()
        Try
            DoRestoreDefault()
            Me.CheckState()
        Catch exception As Exception
            Me.SettingsValue = exception.Message
            Me.State = EnumTaskState.Failed
            Throw     'Relay exception
        End Try

    End Sub


    Private Sub CheckState()
        ' Differences in case or whitespace give Mismatch.
        If Me.SettingsValue = Me.GlobalDatabaseSettings.BatchConfigConnection Then
            Me.State = EnumTaskState.OK
        Else
            Me.State = EnumTaskState.Mismatch
        End If
    End Sub

    Protected MustOverride Sub DoLoad()
    Protected MustOverride Sub DoSave()
    Protected MustOverride Sub DoRestoreDefault()

    ''' <summary>
    ''' Runs for any property of the shared settings, not only BatchConfigConnection.
    ''' </summary>
    Private Sub OnGlobalDatabaseSettingsPropetyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs)
        Me.CheckState()
    End Sub
End Class
End Namespace
