' A ListView row bound to a CMBase tag object, whose cells are filled by a derived RefreshData.
' The constructor stores the object in Tag and PlcTagData, creates the empty cells and subscribes
' to PropertyChanged. Each property change re-runs RefreshData, sent to the ListView's UI thread
' with BeginInvoke when needed. Symbol and Description read cells 0 and 1, and the maintenance
' flags default to False for the list's filter.
Imports SeldaRio.BatchXpert.PLC.ControlModules
Imports SeldaRio.BatchXpert.DataBase

Public MustInherit Class CMListViewItemBase
    Inherits ListViewItem


    ''' <summary>
    ''' Shared by all instances; the base name is looked up in the assembly that holds
    ''' CMListViewItemDefault.
    ''' </summary>
    Private Shared ReadOnly RM As Resources.ResourceManager = New Resources.ResourceManager("BatchXpert_CM_Online_Data.CMListViewItemBase", GetType(CMListViewItemDefault).Assembly)
    Private _PlcTagData As CMBase

    Public ReadOnly Property PlcTagData() As CMBase
        Get
            Return _PlcTagData
        End Get
    End Property

    Public Overridable ReadOnly Property isMaintenancePending() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overridable ReadOnly Property isInMaintenance() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overridable ReadOnly Property Symbol() As String
        Get
            Return Me.SubItems(0).Text
        End Get
    End Property

    Public Overridable ReadOnly Property Description() As String
        Get
            Return Me.SubItems(1).Text
        End Get
    End Property

    Public Sub New(ByVal plcTagData As CMBase)
        Me.Tag = plcTagData
        Me._PlcTagData = plcTagData

        ' Together with the item's own first subitem, these give cells 0 to 16, so derived classes
        ' can set cells by index, and Symbol and Description always find cells 0 and 1.
        Me.SubItems.Add("")
        Me.SubItems.Add("")
        Me.SubItems.Add("")
        Me.SubItems.Add("")
        Me.SubItems.Add("")
        Me.SubItems.Add("")
        Me.SubItems.Add("")
        Me.SubItems.Add("")
        Me.SubItems.Add("")
        Me.SubItems.Add("")
        Me.SubItems.Add("")
        Me.SubItems.Add("")
        Me.SubItems.Add("")
        Me.SubItems.Add("")
        Me.SubItems.Add("")
        Me.SubItems.Add("")

        AddHandler Me._PlcTagData.PropertyChanged, AddressOf OnlineData_PropertyChanged

    End Sub

    Private Sub TSRefreshData()
        ' When the row is not yet in a ListView, or the caller is already on its thread,
        ' RefreshData runs directly. BeginInvoke queues the call without waiting for it.
        If Me.ListView IsNot Nothing AndAlso Me.ListView.InvokeRequired Then
            Me.ListView.BeginInvoke(New Windows.Forms.MethodInvoker(AddressOf Me.RefreshData))
        Else
            Me.RefreshData()
        End If
    End Sub

    Private Sub OnlineData_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs)
        TSRefreshData()
    End Sub

    ''' <summary>
    ''' Called on every property change of PlcTagData, and possibly from a worker thread when the
    ''' row is not attached to a ListView.
    ''' </summary>
    Protected MustOverride Sub RefreshData()

#Region " Resource Helpfunctiosn "

    ''' <summary>
    ''' Reads the Textstring from Resourcefile
    ''' </summary>
    Protected Overloads Function GetTextFromResource(ByVal TextID As String) As Object

        ' A blank or missing resource is logged as a warning and returned unchanged, so it may be
        ' Nothing. If the lookup throws, the error is logged and TextID itself is returned as the
        ' text.
        Try
            Dim ret As String = CMListViewItemBase.RM.GetString(TextID)

            If String.IsNullOrWhiteSpace(ret) Then
                SeldaRio.Logging.LogManager.DefLogger.Warning("Resource id not found {0}", TextID)
                Return ret
            End If

            Return ret
        Catch ex As Exception
            SeldaRio.Logging.LogManager.DefLogger.Error("Resource id not found {0}. The error was {1}", TextID, ex.Message)
            Return TextID
        End Try

    End Function

#End Region

End Class
