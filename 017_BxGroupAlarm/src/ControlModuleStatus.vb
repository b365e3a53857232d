' Tracks the status word of one configured control module and exposes selected bits of it as
' Boolean properties that raise PropertyChanged when they change. The constructor builds a group
' and item name from the configuration row, finds or creates that item on the client interface,
' and subscribes to the item's value and state events. Each relevant event runs ParseStatus, which
' masks the current value into the flag properties; which bits feed OpMsg, Warning and Maintenance
' depends on the module type. Dispose detaches both handlers and sets the item's mode to None.
Imports System.ComponentModel
Imports Velvibex.GaldaTia
Imports Velvibex.GaldaTia.GpClientIntf
Imports Velvibex.GaldaTia.Types
Imports SeldaRio.Logging

Public Class ControlModuleStatus
    Implements INotifyPropertyChanged, IDisposable

    Private Log As New Logger(Me.GetType.Name)

    Private Property ValueItem As GpClientIntf.ValueItem

    ''' <summary>
    ''' Kept for ParseStatus, which reads MODULE_TYPE from it on every update.
    ''' </summary>
    Private _ConfigItem As GroupAlarms.AlarmGroupItemsRow
    Private _Gal As Boolean
    Private _Gals As Boolean
    Private _Sim As Boolean
    Private _Ign As Boolean
    Private _OpMsg As Boolean
    Private _Warning As Boolean
    Private _Maintenance As Boolean

    Public Property Gal As Boolean
        Get
            Return _Gal
        End Get
        Set(value As Boolean)
            ' Each setter stores and notifies only when the value differs, so updates with
            ' unchanged bits raise no PropertyChanged event.
            If _Gal <> value Then
                _Gal = value
                OnPropertyChanged("Gal")
            End If
        End Set
    End Property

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

    Public Sub New(ConfigItem As BxGroupAlarm.GroupAlarms.AlarmGroupItemsRow, GPInterface As GpClientIntf.ApplicationIntf)
        If ConfigItem Is Nothing Then Throw New ArgumentNullException("ConfigItem")
        If GPInterface Is Nothing Then Throw New ArgumentNullException("GPInterface")

        Me._ConfigItem = ConfigItem

        ' Example: PLC 3, MODULE_TYPE "Act" and MODULE_NO 17 give group "PLC03" and item
        ' "Act0017.St"; the formats pad with zeros but keep every digit of wider numbers.
        Dim GroupName As String = String.Format("PLC{0:00}", ConfigItem.PLC)
        Dim ItemName As String = String.Format("{0}{1:0000}.St", ConfigItem.MODULE_TYPE, ConfigItem.MODULE_NO)

        Dim vi As GpClientIntf.ValueItem = GetOrCreateItem(GPInterface, GroupName, ItemName)
        ' Applied whether the item was found or newly created; Dispose sets it back to None.
        vi.Mode = ItemMode.NotifyAll

        ' Assigned through the backing field of the private auto-property ValueItem, which both
        ' handlers and Dispose read, so it is set before the handlers are attached.
        Me._ValueItem = vi
        AddHandler vi.OnValue, AddressOf OnValueItemValueChange
        AddHandler vi.OnStateChange, AddressOf OnValueItemStateChange

    End Sub

    ''' <summary>
    ''' A mask that leaves a nonzero result converts to True on assignment to the Boolean property.
    ''' Example for type "act" with value &amp;H8401: Gal, Sim and Maintenance become True, Gals and
    ''' Ign False.
    ''' </summary>
    Private Sub ParseStatus()
        Gal = ValueItem.Value And &H1
        Gals = ValueItem.Value And &H2
        Sim = ValueItem.Value And &H400
        Ign = ValueItem.Value And &H200

        ' The type is compared lower-cased, so "ACT" matches "act"; it never changes for an
        ' instance, so for types not listed OpMsg, Warning and Maintenance stay False.
        If Me._ConfigItem.MODULE_TYPE.ToLower = "u" Then
            OpMsg = ValueItem.Value And &H4
        ElseIf Me._ConfigItem.MODULE_TYPE.ToLower = "msg" Then
            OpMsg = ValueItem.Value And &H4
        End If
        If Me._ConfigItem.MODULE_TYPE.ToLower = "ain" Then
            Warning = ValueItem.Value And &H4
        ElseIf Me._ConfigItem.MODULE_TYPE.ToLower = "cnt" Then
            Warning = ValueItem.Value And &H4
        ElseIf Me._ConfigItem.MODULE_TYPE.ToLower = "pid" Then
            Warning = ValueItem.Value And &H800000
        End If
        If Me._ConfigItem.MODULE_TYPE.ToLower = "act" Then
            Maintenance = ValueItem.Value And &H8000
        End If

    End Sub

    ''' <summary>
    ''' The setters raise PropertyChanged synchronously, so exceptions from parsing or from
    ''' subscribers are caught and logged here instead of reaching the code that raised OnValue.
    ''' </summary>
    Public Sub OnValueItemValueChange(sender As Object, e As EventArgs)
        Try
            ParseStatus()
        Catch ex As Exception
            Log.Error("Error during ItemStateChange callback", ex)
        End Try
    End Sub

    Public Sub OnValueItemStateChange(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' State is tested as bit flags: the value is parsed when the 4 bit is set and an error
            ' is logged when the 32 bit is set; both can happen on one change.
            If (CInt(ValueItem.State) And 4) > 0 Then
                ParseStatus()
            End If

            If (CInt(ValueItem.State) And 32) > 0 Then
                Log.Error(String.Format("Error on data item {0}:{1}", ValueItem.Group.GroupName, ValueItem.ItemName))
            End If

        Catch ex As Exception
            Log.Error("Error during ItemStateChange callback", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Looks up by name before creating, so instances for the same PLC and module share one group
    ''' and one item; a new group gets mode TransmitOnChange.
    ''' </summary>
    Private Function GetOrCreateItem(ByVal gp As GpClientIntf.ApplicationIntf, groupName As String, ByVal itemName As String) As GpClientIntf.ValueItem
        Dim sGroup As GpClientIntf.ItemGroup = gp.GetGroupByName(groupName)
        If (sGroup Is Nothing) Then
            sGroup = New GpClientIntf.ItemGroup()
            sGroup.GroupName = groupName
            gp.Groups.Add(sGroup)
            sGroup.Mode = ItemGroupMode.TransmitOnChange
        End If
        Dim sItem As GpClientIntf.ValueItem = gp.GetItemByNames(groupName, itemName)
        If (sItem Is Nothing) Then
            sItem = New GpClientIntf.ValueItem()
            sItem.ItemName = itemName
            sGroup.Items.Add(sItem)
        End If
        Return sItem
    End Function


#Region "INotifyPropertyChanged Implementation"
    Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Raised on whichever thread delivers the item's events, since the setters are called from
    ''' those handlers.
    ''' </summary>
    Private Sub OnPropertyChanged(PropertyName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(PropertyName))
    End Sub
#End Region

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' disposedValue is set even when this block is skipped, so later calls do nothing.
        If Not Me.disposedValue Then
            If disposing Then
                If Me.ValueItem IsNot Nothing Then
                    RemoveHandler Me.ValueItem.OnValue, AddressOf OnValueItemValueChange
                    RemoveHandler Me.ValueItem.OnStateChange, AddressOf OnValueItemStateChange
                    Me.ValueItem.Mode = ItemMode.None
                End If
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
    End Sub
#End Region


End Class
