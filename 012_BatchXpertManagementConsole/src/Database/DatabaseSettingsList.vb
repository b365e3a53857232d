' Two abstract bases wrap a database setting's load, save and restore-default steps, which
' subclasses supply as DoLoad, DoSave and DoRestoreDefault. After each step the setting's value is
' compared with a reference connection string held by the shared global settings. A match gives OK
' and any other value gives Mismatch, while an exception instead stores its message as the value
' and marks the state Failed. The two classes differ only in the reference they compare against:
' MaterialConnection or UserConfigConnection.
Namespace Database
Public MustInherit Class MaterialConfigSettingBase
    Inherits DatabaseSettingBase
    Protected MustOverride Sub DoLoad()
    Protected MustOverride Sub DoSave()
    Protected MustOverride Sub DoRestoreDefault()
    Sub New(ByVal name As String, ByVal GlobalDatabaseSettings As SeldaRio.BatchXpert.Configuration.GeneralBatchXpertSettings)
        MyBase.New(name, GlobalDatabaseSettings)
        ' Every property change on the global settings re-runs CheckState, whatever the property
        ' name, so the state follows edits to the reference connection.
        AddHandler GlobalDatabaseSettings.PropertyChanged, AddressOf OnGlobalDatabaseSettingsPropetyChanged
    End Sub

    Public Overrides Sub Load()
        Try
            DoLoad()
            CheckState()
        Catch ex As Exception
            SettingsValue = ex.Message
            ' State is written after SettingsValue, so Failed is the last state assigned on an
            ' error.
            State = EnumTaskState.Failed
        End Try
    End Sub

    Public Overrides Sub Save()
        Try
            DoSave()
            CheckState()
            ' CheckState runs before this reload, so the state reflects the value as DoSave left
            ' it and is not compared again afterwards.
            DoLoad()
        Catch ex As Exception
            SettingsValue = ex.Message
            State = EnumTaskState.Failed
        End Try
    End Sub

    Public Overrides Sub RestoreDefault()
        Try
            DoRestoreDefault()
            CheckState()
        Catch ex As Exception
            SettingsValue = ex.Message
            State = EnumTaskState.Failed
        End Try
    End Sub

    Private Sub CheckState()
        ' A later global change re-runs this check even after a failure, and the stored error
        ' message will not match, so Failed then becomes Mismatch.
        If SettingsValue = GlobalDatabaseSettings.MaterialConnection Then
            State = EnumTaskState.OK
        Else
            State = EnumTaskState.Mismatch
        End If
    End Sub

    Private Sub OnGlobalDatabaseSettingsPropetyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs)
        CheckState()

    End Sub
End Class

Public MustInherit Class UserConfigSettingBase
    Inherits DatabaseSettingBase
    Protected MustOverride Sub DoLoad()
    Protected MustOverride Sub DoSave()
    Protected MustOverride Sub DoRestoreDefault()
    Sub New(ByVal name As String, ByVal GlobalDatabaseSettings As SeldaRio.BatchXpert.Configuration.GeneralBatchXpertSettings)
        MyBase.New(name, GlobalDatabaseSettings)
        AddHandler GlobalDatabaseSettings.PropertyChanged, AddressOf OnGlobalDatabaseSettingsPropetyChanged
    End Sub

    Public Overrides Sub Load()
        Try
            DoLoad()
            CheckState()
        Catch ex As Exception
            SettingsValue = ex.Message
            State = EnumTaskState.Failed
        End Try
    End Sub

    Public Overrides Sub Save()
        Try
            DoSave()
            CheckState()
            DoLoad()
        Catch ex As Exception
            SettingsValue = ex.Message
            State = EnumTaskState.Failed
        End Try
    End Sub

    Public Overrides Sub RestoreDefault()
        Try
            DoRestoreDefault()
            CheckState()
        Catch ex As Exception
            SettingsValue = ex.Message
            State = EnumTaskState.Failed
        End Try
    End Sub

    Private Sub CheckState()
        ' Same check as the material variant, against UserConfigConnection instead.
        If SettingsValue = GlobalDatabaseSettings.UserConfigConnection Then
            State = EnumTaskState.OK
        Else
            State = EnumTaskState.Mismatch
        End If
    End Sub

    Private Sub OnGlobalDatabaseSettingsPropetyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs)
        CheckState()

    End Sub
End Class
End Namespace
