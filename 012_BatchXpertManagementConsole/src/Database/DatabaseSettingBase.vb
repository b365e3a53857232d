' Holds one named setting's text value and a task state, and raises PropertyChanged when either
' changes so a view can track them. Subclasses implement Load, Save and RestoreDefault and read
' the shared settings through GlobalDatabaseSettings. Any public assignment to SettingsValue marks
' the setting Modified until a subclass sets State again.
Namespace Database
Public MustInherit Class DatabaseSettingBase
    Implements ComponentModel.INotifyPropertyChanged

    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Starts as Unknown until a first load or assignment grades it.
    ''' </summary>
    Private _State As EnumTaskState = EnumTaskState.Unknown

    Private _SettingsValue As String = ""

    Private _Name As String

    Private _GlobalDataSettings As SeldaRio.BatchXpert.Configuration.GeneralBatchXpertSettings

    Public Enum EnumTaskState
        Unknown
        OK
        Modified
        Mismatch
        Failed
    End Enum

    Public Sub New(ByVal name As String, ByVal GlobalDatabaseSettings As SeldaRio.BatchXpert.Configuration.GeneralBatchXpertSettings)
        MyBase.New()
        Me._Name = name
        Me._GlobalDataSettings = GlobalDatabaseSettings
    End Sub


    Public MustOverride Sub Load()
    Public MustOverride Sub Save()
    Public MustOverride Sub RestoreDefault()

    Public Property State() As EnumTaskState
        Get
            Return _State
        End Get
        Protected Set(ByVal Value As EnumTaskState)
            ' Events fire only on a real change, so setting the same state twice raises nothing.
            If Not (Value = _State) Then
                _State = Value
                OnPropertyChanged("State")
            End If
        End Set
    End Property

    Public Overridable Property SettingsValue() As String
        Get
            Return Me._SettingsValue
        End Get
        Set(ByVal Value As String)
            If Not _SettingsValue = Value Then
                Me._SettingsValue = Value
                ' Changing State here raises its State event before the SettingsValue event below.
                Me.State = EnumTaskState.Modified
                OnPropertyChanged("SettingsValue")
            End If

        End Set
    End Property

    Public ReadOnly Property Name() As String
        Get
            Return Me._Name
        End Get
    End Property

    Protected ReadOnly Property GlobalDatabaseSettings() As SeldaRio.BatchXpert.Configuration.GeneralBatchXpertSettings
        Get
            Return Me._GlobalDataSettings
        End Get
    End Property

    ''' <summary>
    ''' Raised synchronously on the calling thread, with the name passed unchanged.
    ''' </summary>
    Protected Sub OnPropertyChanged(ByVal propetyName As String)
        RaiseEvent PropertyChanged(Me, New ComponentModel.PropertyChangedEventArgs(propetyName))
    End Sub



End Class
End Namespace
