' Rolls the flags of a group of control modules up into group flags and publishes them as one
' GaldaTia bitmask. The constructor creates one ControlModuleStatus per configured item and
' subscribes to its PropertyChanged. It computes the starting flags with Preset_All and only then
' binds the GaldaTia variable. When a module sets a flag, the group flag is set at once; when a
' module clears one, all modules are rescanned. Every group flag change rewrites the whole bitmask
' through SetGPStatus before PropertyChanged is raised. Until one write succeeds, state changes of
' the variable also trigger a write.
Imports SeldaRio.Logging
Imports Velvibex.GaldaTia
Imports Velvibex.GaldaTia.GpClientIntf
Imports Velvibex.GaldaTia.Types
Imports System.ComponentModel

''' <summary>
''' Rolls the flags of every configured control module up into one group state: each flag is
''' True while at least one module has it set. Every change is written as a bitmask to one
''' GaldaTia variable.
''' </summary>
Public Class AlarmGroupStatus
    Implements IDisposable, INotifyPropertyChanged
    ''' <summary>
    ''' Raised only after SetGPStatus has run, so listeners see the flag after the bitmask write was
    ''' attempted.
    ''' </summary>
    Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements Global.System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    Private _Gal As Boolean
    Public Property Gal As Boolean
        Get
            Return _Gal
        End Get
        Set(value As Boolean)
            ' Events and the GaldaTia write run only on a real change, so setting the same
            ' value again does nothing.
            If _Gal <> value Then
                _Gal = value
                OnPropertyChanged("Gal")
            End If
        End Set
    End Property

    Private _Gals As Boolean
    Public Property Gals As Boolean
        Get
            Return _Gals
        End Get
        Set(value As Boolean)
            If _Gals <> value Then
                _Gals = value
                OnPropertyChanged("Gals")
            End If
        End Set
    End Property

    Private _Sim As Boolean
    Public Property Sim As Boolean
        Get
            Return _Sim
        End Get
        Set(value As Boolean)
            If _Sim <> value Then
                _Sim = value
                OnPropertyChanged("Sim")
            End If
        End Set
    End Property

    Private _Ign As Boolean
    Public Property Ign As Boolean
        Get
            Return _Ign
        End Get
        Set(value As Boolean)
            If _Ign <> value Then
                _Ign = value
                OnPropertyChanged("Ign")
            End If
        End Set
    End Property

    Private _OpMsg As Boolean
    Public Property OpMsg As Boolean
        Get
            Return _OpMsg
        End Get
        Set(value As Boolean)
            If _OpMsg <> value Then
                _OpMsg = value
                OnPropertyChanged("OpMsg")
            End If
        End Set
    End Property

    Private _Warning As Boolean
    Public Property Warning As Boolean
        Get
            Return _Warning
        End Get
        Set(value As Boolean)
            If _Warning <> value Then
                _Warning = value
                OnPropertyChanged("Warning")
            End If
        End Set
    End Property

    Private _Maintenance As Boolean
    Public Property Maintenance As Boolean
        Get
            Return _Maintenance
        End Get
        Set(value As Boolean)
            If _Maintenance <> value Then
                _Maintenance = value
                OnPropertyChanged("Maintenance")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Holds one entry per configured item, in configuration order; Dispose disposes and clears
    ''' them.
    ''' </summary>
    Private _CMStatuses As New List(Of ControlModuleStatus)

    Private _ConfigItem As GroupAlarms.AlarmGroupRow
    Public ReadOnly Property ConigItem As GroupAlarms.AlarmGroupRow
        Get
            Return _ConfigItem
        End Get
    End Property

    Private _GPInterface As ApplicationIntf
    Private Log As New Logger(Me.GetType.Name)

    ''' <summary>
    ''' Throws ArgumentNullException for a missing argument; any later failure disposes what was
    ''' already built and rethrows.
    ''' </summary>
    Public Sub New(ByVal ConfigItem As GroupAlarms.AlarmGroupRow, ByVal GPInterface As ApplicationIntf)
        If (ConfigItem Is Nothing) Then Throw New ArgumentNullException("ConfigItem")
        If (GPInterface Is Nothing) Then Throw New ArgumentNullException("GPInterface")

        _ConfigItem = ConfigItem
        _GPInterface = GPInterface

        Try
            For Each ctrlConfig As GroupAlarms.AlarmGroupItemsRow In ConfigItem.GetAlarmGroupItemsRows
                Dim ctrl As New ControlModuleStatus(ctrlConfig, GPInterface)
                AddHandler ctrl.PropertyChanged, AddressOf OnControlModule_PropertyChanged
                _CMStatuses.Add(ctrl)
            Next
            ' The presets run before the GaldaTia variable is bound, so the starting flags are
            ' already known when InitGPVariables runs.
            Preset_All()
            InitGPVariables()
        Catch
            ' Removes the handlers and disposes the modules created so far before rethrowing the
            ' original exception.
            Dispose(True)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Setting a flag can only make the group flag True, so no scan is needed; clearing one needs a
    ''' rescan because another module may still hold it. Example: if modules A and B both have Gal
    ''' set and A clears it, Preset_Gal finds B, Gal stays True and no event or write follows.
    ''' Unlisted property names are ignored, and errors are logged, not passed back to the module.
    ''' </summary>
    Private Sub OnControlModule_PropertyChanged(sender As Object, e As PropertyChangedEventArgs)
        Try
            Dim ctrl As ControlModuleStatus = sender
            Select Case e.PropertyName
                Case "Gal"
                    If ctrl.Gal Then
                        Gal = True
                    Else
                        Preset_Gal()
                    End If

                Case "Gals"
                    If ctrl.Gals Then
                        Gals = True
                    Else
                        Preset_Gals()
                    End If

                Case "Sim"
                    If ctrl.Sim Then
                        Sim = True
                    Else
                        Preset_Sim()
                    End If

                Case "Ign"
                    If ctrl.Ign Then
                        Ign = True
                    Else
                        Preset_Ign()
                    End If

                Case "OpMsg"
                    If ctrl.OpMsg Then
                        OpMsg = True
                    Else
                        Preset_OpMsg()
                    End If

                Case "Warning"
                    If ctrl.Warning Then
                        Warning = True
                    Else
                        Preset_Warning()
                    End If

                Case "Maintenance"
                    If ctrl.Maintenance Then
                        Maintenance = True
                    Else
                        Preset_Maintenance()
                    End If
            End Select
        Catch ex As Exception
            Log.Error(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Each single flag change writes the full bitmask, not just the bit that changed.
    ''' </summary>
    Private Sub OnPropertyChanged(PropertyName As String)
        SetGPStatus()
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(PropertyName))
    End Sub

    Private Sub InitGPVariables()
        Try
            ' Defaults to group "AlarmGroups" and item ID + ".St"; for ID "A1" that gives
            ' AlarmGroups / A1.St.
            Dim grp As String = "AlarmGroups", var As String = _ConfigItem.ID + "." + "St"

            If Not String.IsNullOrWhiteSpace(_ConfigItem.GP_VAR) Then
                ' GP_VAR "Grp:Var" selects group Grp and item Var. "Grp" alone keeps the default
                ' item name. With "a:b:c", the part "c" is ignored.
                Dim spl As String() = _ConfigItem.GP_VAR.Split(":"c)
                grp = spl(0)
                If spl.Length > 1 Then
                    var = spl(1)
                End If
            End If

            _GPGroupVar = GetOrCreateItem(_GPInterface, grp, var)
            AddHandler _GPGroupVar.OnStateChange, AddressOf OnValueItemStateChange
            _GPGroupVar.Mode = ItemMode.Update
        Catch ex As Exception
            ' The exception is rethrown so the constructor's catch disposes the half-built
            ' instance.
            Log.Error("Error during Initialization of GaldaTia Variables", ex)
            Throw
        End Try
    End Sub

    Private _GPGroupVar As ValueItem
    ''' <summary>
    ''' Stays False until SetGPStatus has written a value once.
    ''' </summary>
    Private StatusInitialized As Boolean = False

    ''' <summary>
    ''' Logs when the DataValid bit is clear. Before the first successful write, every state change
    ''' retries the write; after that, state changes no longer write.
    ''' </summary>
    Public Sub OnValueItemStateChange(sender As Object, e As EventArgs)
        Dim item As ValueItem = sender
        If (item.State And ItemState.DataValid) = 0 Then Log.Error(String.Format("Error on data item {0}:{1}", item.Group.GroupName, item.ItemName))
        If Not StatusInitialized Then SetGPStatus()
    End Sub

    Private Sub SetGPStatus()
        Try
            ' No write happens unless State is above 1. StatusInitialized then stays False, so a
            ' later state change retries.
            If _GPGroupVar.State > 1 Then
                ' Bit layout: Gal 0x1, Gals 0x2, Warning 0x8, OpMsg 0x10, Ign 0x200, Sim 0x400,
                ' Maintenance 0x800; 0x4 and 0x20 to 0x100 are never set. Example: Gal and Sim set
                ' gives 0x401 = 1025.
                Dim value As Integer = 0
                If Gal Then value = value Or &H1
                If Gals Then value = value Or &H2
                If Warning Then value = value Or &H8
                If OpMsg Then value = value Or &H10
                If Ign Then value = value Or &H200
                If Sim Then value = value Or &H400
                If Maintenance Then value = value Or &H800
                _GPGroupVar.Value = value
                StatusInitialized = True
            End If
        Catch ex As Exception
            ' Errors are only logged, so the property still changes and its event is still raised
            ' when the write fails.
            Log.Error("Error while Setting the value to GaldaTia", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Reuses an existing group and item when found. Otherwise it adds a new Variables-mode group
    ''' and/or a new item to the application interface. An item missing from an existing group is
    ''' added to that group.
    ''' </summary>
    Private Function GetOrCreateItem(ByVal gp As ApplicationIntf, ByVal groupName As String, ByVal itemName As String) As ValueItem
        Dim _grp = gp.GetGroupByName(groupName)
        If _grp Is Nothing Then
            _grp = New ItemGroup With {.GroupName = groupName}
            gp.Groups.Add(_grp)
            _grp.Mode = ItemGroupMode.Variables
        End If
        Dim _item As ValueItem = gp.GetItemByNames(groupName, itemName)
        If _item Is Nothing Then
            _item = New ValueItem With {.ItemName = itemName}
            _grp.Items.Add(_item)
        End If

        Return _item
    End Function

#Region "Presets"

    ''' <summary>
    ''' Runs the seven presets in sequence; the first exception is logged and rethrown, so later
    ''' presets are skipped.
    ''' </summary>
    Private Sub Preset_All()
        Try : Preset_Gal() : Preset_Gals() : Preset_Ign() : Preset_Sim() : Preset_OpMsg() : Preset_Warning() : Preset_Maintenance() : Catch ex As Exception : Log.Error("Error while presetting the Alarm Group Values", ex) : Throw : End Try
    End Sub

    ''' <summary>
    ''' Gal is True if any module has Gal set; the loop stops at the first hit, and an empty module
    ''' list gives False. The other presets follow the same pattern for their own flag.
    ''' </summary>
    Private Sub Preset_Gal()
        Dim isGal As Boolean = False
        For Each ctrl As ControlModuleStatus In _CMStatuses
            If ctrl.Gal Then
                isGal = True
                Exit For
            End If
        Next
        Me.Gal = isGal
    End Sub

    Private Sub Preset_Gals()
        Dim isGals As Boolean = False
        For Each ctrl As ControlModuleStatus In _CMStatuses
            If ctrl.Gals Then
                isGals = True
                Exit For
            End If
        Next
        Me.Gals = isGals
    End Sub

    Private Sub Preset_Sim()
        Dim isSim As Boolean = False
        For Each ctrl As ControlModuleStatus In _CMStatuses
            If ctrl.Sim Then
                isSim = True
                Exit For
            End If
        Next
        Me.Sim = isSim
    End Sub

    Private Sub Preset_Ign()
        Dim isIgn As Boolean = False
        For Each ctrl As ControlModuleStatus In _CMStatuses
            If ctrl.Ign Then
                isIgn = True
                Exit For
            End If
        Next
        Me.Ign = isIgn
    End Sub

    Private Sub Preset_OpMsg()
        Dim isOpMsg As Boolean = False
        For Each ctrl As ControlModuleStatus In _CMStatuses
            If ctrl.OpMsg Then
                isOpMsg = True
                Exit For
            End If
        Next
        Me.OpMsg = isOpMsg
    End Sub

    Private Sub Preset_Warning()
        Dim isWarning As Boolean = False
        For Each ctrl As ControlModuleStatus In _CMStatuses
            If ctrl.Warning Then
                isWarning = True
                Exit For
            End If
        Next
        Me.Warning = isWarning
    End Sub

    Private Sub Preset_Maintenance()
        Dim isMaintenance As Boolean = False
        For Each ctrl As ControlModuleStatus In _CMStatuses
            If ctrl.Maintenance Then
                isMaintenance = True
                Exit For
            End If
        Next
        Me.Maintenance = isMaintenance
    End Sub

#End Region

#Region "IDisposable Support"
    ''' <summary>
    ''' Makes a second Dispose call a no-op.
    ''' </summary>
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Unhooks the variable's handler and sets its Mode to None, then disposes each module and
        ' empties the list. The check on _GPGroupVar covers a constructor that failed before the
        ' variable was bound.
        If Not Me.disposedValue Then
            If disposing Then
                If _GPGroupVar IsNot Nothing Then
                    RemoveHandler _GPGroupVar.OnStateChange, AddressOf OnValueItemStateChange
                    _GPGroupVar.Mode = ItemMode.None
                End If

                For Each ctrl As ControlModuleStatus In _CMStatuses
                    ctrl.Dispose()
                Next
                _CMStatuses.Clear()
            End If

        End If
        Me.disposedValue = True
    End Sub

    ''' <summary>
    ''' Delegates to Dispose(True).
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
    End Sub
#End Region

End Class
