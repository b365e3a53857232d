Option Explicit On
Option Infer Off
Option Strict On

Imports SeldaRio.Logging
Imports System.Resources
Imports System.Reflection
Imports SeldaRio.BatchXpert.User
Imports System.ComponentModel
Imports System.Text
Imports SeldaRio.Forms

#Region "ViewModelBase"

''' <summary>
''' Defines Functions and Interfaces for all ViewModels 
''' </summary>
Public Partial Class ViewModelBase
    Implements IViewModel
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Log entries are named after the concrete derived type, not ViewModelBase.
    ''' </summary>
    Private Log As New Logger(Me.GetType.Name)

    ''' <summary>
    ''' Creates an Instance of ViewModelBase
    ''' </summary>
    Public Sub New(ByVal model As Object)
        ' Model must be set before SetupChangeEventHandlers, which inspects it for change
        ' notification sources.
        Me.Model = model

        'Handle Change Events for ViewModel Refresh
        SetupChangeEventHandlers()

        'Handle User Changes
        UserChangeEventHandlers()
    End Sub
End Class

#End Region

#Region "INotifyPropertyChanged, IViewModel"

Partial Public Class ViewModelBase
#Region "INotifyPropertyChanged"

    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    Public Overridable Sub OnPropertyChanged(e As System.ComponentModel.PropertyChangedEventArgs)
        RaiseEvent PropertyChanged(Me, e)
    End Sub
#End Region

    ''' <summary>
    ''' Starts read-only when nobody is logged in. OnUserChange keeps it in step afterwards.
    ''' </summary>
    Private _ReadOnly As Boolean = (LoginManager.CurrentUser Is Nothing)
    ''' <summary>
    ''' ReadOnly and Enabled share one field. Either setter raises both change events, so bindings
    ''' on either name stay consistent.
    ''' </summary>
    Public Overridable Property [ReadOnly] As Boolean
        Get
            Return _ReadOnly
        End Get
        Set(value As Boolean)
            _ReadOnly = value
            ' Raised on every set, even when the value did not change.
            OnPropertyChanged(New PropertyChangedEventArgs("ReadOnly"))
            OnPropertyChanged(New PropertyChangedEventArgs("Enabled"))
        End Set
    End Property

    Public Property Enabled As Boolean
        Get
            Return Not _ReadOnly
        End Get

        Set(value As Boolean)
            _ReadOnly = Not value
            OnPropertyChanged(New PropertyChangedEventArgs("ReadOnly"))
            OnPropertyChanged(New PropertyChangedEventArgs("Enabled"))
        End Set
    End Property

#Region "UserChange"
    Private Sub LoginManger_CurrentUserChanged(sender As Object, e As EventArgs)
        OnUserChange()
    End Sub
    Public Overridable Sub OnUserChange()
        ' Logging out makes the view model read-only and logging in makes it editable, replacing
        ' any value set by hand.
        Me.ReadOnly = (LoginManager.CurrentUser Is Nothing)
    End Sub

    Private Sub UserChangeEventHandlers()
        ' No RemoveHandler exists in this class, so the subscription lasts as long as the event
        ' source keeps it.
        AddHandler LoginManager.CurrentUserChanged, AddressOf LoginManger_CurrentUserChanged
    End Sub
#End Region

End Class

#End Region

#Region "UI Generator Tools"

Partial Public Class ViewModelBase

    ''' <summary>
    ''' Edit, delete and add-new all follow Enabled by default. Override them to restrict one of
    ''' them separately.
    ''' </summary>
    Public Overridable ReadOnly Property AlowEdit As Boolean
        Get
            Return Enabled
        End Get
    End Property

    Public Overridable ReadOnly Property AlowDelete As Boolean
        Get
            Return Enabled
        End Get
    End Property

    Public Overridable ReadOnly Property AlowAddNew As Boolean
        Get
            Return Enabled
        End Get
    End Property

#Region "DetailView"

    ''' <summary>
    ''' Provides a DetailView for this ViewModel
    ''' </summary>
    Public ReadOnly Property DetailView As DetailViewBase Implements IViewModel.DetailView
        Get
            ' Every read builds a new view through GetDetailView and docks it to fill its
            ' container.
            Dim Ret As DetailViewBase = Me.GetDetailView
            Ret.Dock = DockStyle.Fill
            Return Ret
        End Get
    End Property

    ''' <summary>
    ''' Returns a Default DetailView for this ViewModel
    ''' </summary>
    Public Overridable Function GetDetailView() As DetailViewBase Implements IViewModel.GetDetailView
        ' A model that is an IList gets the grid view. Any other model gets the property grid
        ' view.
        Dim Ret As DetailViewBase

        'check if ViewModel is List
        If Me.IsList Then
            'Create Default ListDetailView
            Ret = New DefaultListDetailView(Me, Me.GetList)
        Else
            'Create Default DetailView
            Ret = New DefaultDetailView(Me)
        End If

        Return Ret
    End Function

#End Region

#Region "TreeNodeView"
    ''' <summary>
    ''' Provides a Default TreeNodeView for this ViewModel
    ''' </summary>
    Public ReadOnly Property TreeNodeView As TreeNode Implements IViewModel.TreeNodeView
        Get
            If _TreeNodeView Is Nothing Then
                _TreeNodeView = Me.GetTreeNodeView
            End If
            Return _TreeNodeView
        End Get
    End Property
    Dim _TreeNodeView As TreeNode = Nothing

    ''' <summary>
    ''' Returns a the ViewModel in a Simple TreeNode 
    ''' This should be Overwriten for each ViewModel if nothing else is specified
    ''' </summary>
    Public Overridable Function GetTreeNodeView() As TreeNode Implements IViewModel.GetTreeNodeView
        ' Each call builds a new node, which subscribes to this view model and to UI culture
        ' changes.
        Return New TreeViewItemBase(Me)
    End Function
#End Region

    ''' <summary>
    ''' Change handlers are attached only in the constructor. A model assigned here later gets no
    ''' change events.
    ''' </summary>
    Public Property Model As Object Implements IViewModel.Model

#Region "List Handling"

    ''' <summary>
    ''' Returns the List.
    ''' This should be Overwriten in the ViewModels for ListTypes NOT being IList.
    ''' </summary>
    Public Overridable Function GetList() As IList Implements IViewModel.GetList
        ' Returns Nothing when Model is not an IList, matching IsList returning False.
        Return TryCast(Model, IList)
    End Function

    Public Overridable ReadOnly Property IsList As Boolean Implements IViewModel.IsList
        Get
            Return TypeOf Model Is IList
        End Get
    End Property
#End Region

End Class
#End Region

#Region "Model Change Event Handling - experimetal"

Partial Public Class ViewModelBase

    Public Event ModelDataChanged As EventHandler(Of System.ComponentModel.PropertyChangedEventArgs)
    Public Event ModelDataChangeing As EventHandler(Of System.ComponentModel.PropertyChangingEventArgs)

    Private Property NotifyPropertyChanged As INotifyPropertyChanged
    Private Property NotifyPropertyChangeing As INotifyPropertyChanging
    Private Property Datarow As DataRow

    ''' <summary>
    ''' Handel Changes on the Model
    ''' </summary>
    Private Sub SetupChangeEventHandlers()
        ' A model may match several of these. A DataRow raises no events itself, so it is watched
        ' through its table.
        NotifyPropertyChanged = TryCast(Model, INotifyPropertyChanged)
        NotifyPropertyChangeing = TryCast(Model, INotifyPropertyChanging)
        Datarow = TryCast(Model, DataRow)

        If NotifyPropertyChanged IsNot Nothing Then AddHandler NotifyPropertyChanged.PropertyChanged, AddressOf Model_ModelPropertyChanged
        If NotifyPropertyChangeing IsNot Nothing Then AddHandler NotifyPropertyChangeing.PropertyChanging, AddressOf Model_ModelPropertyChangeing
        If Datarow IsNot Nothing Then
            ' These handlers see every column change in every row of the table. The handlers below
            ' keep only changes to this row.
            AddHandler Datarow.Table.ColumnChanged, AddressOf DataRow_ColumnChanged
            AddHandler Datarow.Table.ColumnChanging, AddressOf DataRow_ColumnChanging
        End If
    End Sub

    ''' <summary>
    ''' Raise the ModelDataChanged Event
    ''' </summary>
    Protected Overridable Sub OnModelDataChanged(e As System.ComponentModel.PropertyChangedEventArgs)
        RaiseEvent ModelDataChanged(Me, e)
    End Sub
    ''' <summary>
    '''  Raise the ModelDataChangeing Event
    ''' </summary>
    Protected Overridable Sub OnModelDataChangeing(e As System.ComponentModel.PropertyChangingEventArgs)
        RaiseEvent ModelDataChangeing(Me, e)
    End Sub

    Private Sub Model_ModelPropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs)
        OnModelDataChanged(e)
    End Sub
    Private Sub Model_ModelPropertyChangeing(sender As Object, e As System.ComponentModel.PropertyChangingEventArgs)
        OnModelDataChangeing(e)
    End Sub

    Private Sub DataRow_ColumnChanged(sender As Object, e As System.Data.DataColumnChangeEventArgs)
        ' The column name becomes the property name, so listeners get the same event shape as from
        ' INotifyPropertyChanged.
        If e.Row Is Datarow Then OnModelDataChanged(New System.ComponentModel.PropertyChangedEventArgs(e.Column.ColumnName))
    End Sub
    Private Sub DataRow_ColumnChanging(sender As Object, e As System.Data.DataColumnChangeEventArgs)
        If e.Row Is Datarow Then OnModelDataChangeing(New System.ComponentModel.PropertyChangingEventArgs(e.Column.ColumnName))
    End Sub
End Class
#End Region

#Region "Generic ViewModel Tools"
Partial Public Class ViewModelBase
    ''' <summary>
    ''' Shows ExceptionDialog and logs Exception
    ''' </summary>
    Protected Sub HandleError(ex As Exception)
        LogError(ex)
        Using dia As New SeldaRio.Forms.ExceptionDialog(ex)
            ' The error is logged before the modal dialog opens. The caller is blocked until the user
            ' closes it.
            dia.ShowDialog()
        End Using
    End Sub

    ''' <summary>
    ''' Writes the Message and  ToString of the given Object as Infos in the Logger
    ''' </summary>
    ''' <param name="obj">Object for wich to log the ToString</param>
    Protected Overloads Sub LogInfo(message As String, ByVal obj As Object)
        Log.Info(message, obj)
    End Sub

    Protected Overloads Sub LogInfo(message As String)
        Log.Info(message)
    End Sub


    ''' <summary>
    ''' Writes the ToString of the given Object as Info in the Logger
    ''' </summary>
    ''' <param name="obj">Object for wich to log the ToString</param>
    Protected Overloads Sub LogInfo(ByVal obj As Object)
        Log.Info(obj)
    End Sub

    ''' <summary>
    ''' Writes the Message and  ToString of the given Object as Errors in the Logger
    ''' </summary>
    ''' <param name="obj">Object for wich to log the ToString</param>
    Protected Overloads Sub LogError(message As String, ByVal obj As Object)
        Log.Error(message, obj)
    End Sub
    ''' <summary>
    ''' Writes the Message of the given Object as Errors in the Logger
    ''' </summary>
    Protected Overloads Sub LogError(message As String)
        Log.Error(message)
    End Sub
    ''' <summary>
    ''' Writes the ToString of the given Object as Error in the Logger
    ''' </summary>
    ''' <param name="obj">Object for wich to log the ToString</param>
    Protected Overloads Sub LogError(ByVal obj As Object)
        Log.Error(obj)
    End Sub

    ''' <summary>
    ''' Writes the Message and  ToString of the given Object as Debugs in the Logger
    ''' </summary>
    ''' <param name="obj">Object for wich to log the ToString</param>
    Protected Overloads Sub LogDebug(message As String, ByVal obj As Object)
        Log.Debug(message, obj)
    End Sub

    Protected Overloads Sub LogDebug(message As String)
        Log.Debug(message)
    End Sub
    ''' <summary>
    ''' Writes the ToString of the given Object as Debug in the Logger
    ''' </summary>
    ''' <param name="obj">Object for wich to log the ToString</param>
    Protected Overloads Sub LogDebug(ByVal obj As Object)
        Log.Debug(obj)
    End Sub

    ''' <summary>
    ''' Writes the Message and  ToString of the given Object as Critical in the Logger
    ''' </summary>
    ''' <param name="obj">Object for wich to log the ToString</param>
    Protected Overloads Sub LogCritical(message As String, ByVal obj As Object)
        Log.Critical(message, obj)
    End Sub
    Protected Overloads Sub LogCritical(message As String)
        Log.Critical(message)
    End Sub

    ''' <summary>
    ''' Writes the ToString of the given Object as Critical in the Logger
    ''' </summary>
    ''' <param name="obj">Object for wich to log the ToString</param>
    Protected Overloads Sub LogCritical(ByVal obj As Object)
        Log.Critical(obj)
    End Sub

    ''' <summary>
    ''' Writes the Text for the ViewModel Type from the
    ''' command.Text Resourcestring or
    ''' from the Model otherwise.
    ''' </summary>
    ''' <returns>The Text in the UI Language defined by the MaterialConfig</returns>
    Public Overrides Function ToString() As String
        ' The key is the concrete type name plus ".Text", read from ViewModelTexts in that type's
        ' assembly. For a class named MaterialViewModel the key is "MaterialViewModel.Text". A
        ' missing key yields Nothing.
        Dim Entry As String = New ResourceManager("BatchXpert_Material_Management.ViewModelTexts", Me.GetType.Assembly).GetString(Me.GetType.Name + ".Text")

        ' A missing or blank entry falls back to the model's type name, for example "DataRow" for
        ' a row model.
        If String.IsNullOrWhiteSpace(Entry) Then
            Return Me.Model.GetType.Name
        Else
            Return Entry
        End If

    End Function
End Class
#End Region
