' Base for a named management setting that exposes a string value and a task state, and reports
' changes to either through INotifyPropertyChanged so views can repaint. Subclasses supply
' DoRefresh to reload the value and may override DoSave. Refresh and Save wrap these calls so that
' any exception becomes an error message in the value and a Failed state. Two optional group names
' let a list group the settings.
Imports System.ComponentModel

Public MustInherit Class ManagementSettingBase
    Implements INotifyPropertyChanged
    Public Enum EnumTaskState
        Unknown
        OK
        Modified
        Mismatch
        Failed
    End Enum
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Private _State As EnumTaskState = EnumTaskState.Unknown
    Private _SettingsValue As String = ""
    Private _Name As String
    Private _Group1 As String
    Private _Group2 As String


    Public Property State As EnumTaskState
        Get
            Return _State
        End Get
        Protected Set(ByVal value As EnumTaskState)
            ' Assigning the current state raises no event.
            If (value = _State) Then Exit Property
            _State = value
            OnPropertyChanged("State")
        End Set
    End Property


    Public Overridable Property SettingsValue As String
        Get
            Return _SettingsValue
        End Get
        Set(ByVal value As String)
            If (_SettingsValue = value) Then Exit Property
            _SettingsValue = value

            ' Any real value change marks the setting Modified, and the State event is raised
            ' before the SettingsValue event. Code that sets the value and needs another state
            ' must therefore set State afterwards.
            State = EnumTaskState.Modified
            OnPropertyChanged("SettingsValue")
        End Set
    End Property


    Public Sub Refresh()
        Try
            DoRefresh()
        Catch ex As Exception
            ' The message goes into the value first, which marks Modified if the value differs,
            ' and Failed then replaces that state. If the message equals the current value, only
            ' State changes.
            SettingsValue = ex.Message
            State = EnumTaskState.Failed
        End Try
    End Sub

    Public Sub Save()

        Try
            DoSave()
            ' After saving, the value is reloaded. DoSave does nothing by default, so Save on a
            ' subclass that does not override it is just a refresh.
            DoRefresh()
        Catch ex As Exception
            SettingsValue = ex.Message
            State = EnumTaskState.Failed
        End Try

    End Sub

    Public Overridable Sub DoSave()
        'NOP

    End Sub

    Public MustOverride Sub DoRefresh()

    Public ReadOnly Property Name As String
        Get
            Return _Name
        End Get
    End Property

    Public ReadOnly Property Group1 As String
        Get
            Return _Group1
        End Get
    End Property

    Public ReadOnly Property Group2 As String
        Get
            Return _Group2
        End Get
    End Property

    ''' <summary>
    ''' Group1 and Group2 stay Nothing unless they are passed to a constructor.
    ''' </summary>
    Public Sub New(ByVal name As String)
        _Name = name
    End Sub

    Public Sub New(ByVal name As String, ByVal group1 As String)
        _Name = name
        _Group1 = group1
    End Sub

    Public Sub New(ByVal name As String, ByVal group1 As String, ByVal group2 As String)
        _Name = name
        _Group1 = group1
        _Group2 = group2
    End Sub

    Protected Overloads Sub OnPropertyChanged(ByVal propetyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propetyName))
    End Sub

End Class
