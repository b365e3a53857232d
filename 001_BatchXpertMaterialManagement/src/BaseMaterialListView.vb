' Displays base material rows in an editable grid that is bound through a BindingSource to the
' view model's Model. On load it applies the current user's rights, sets the name column headers
' from the three configured system languages, and gives both child views new view models built on
' the same MaterialConfig. It re-applies rights whenever the logged-in user changes, and stops
' listening when disposed. New rows are edited in a dialog and added only on OK, and printing
' renders the grid.
Option Strict On
Option Explicit On

Imports SeldaRio.Forms.Printing
Imports SeldaRio.Commons

Public Class BaseMaterialListView
    Inherits DetailViewBase
    Implements IPrintable

#Region "Properties"
    ''' <summary>
    ''' The old source is detached before the swap because SetUpViewModelBinding reads the new
    ''' ViewModel. If the new value is Nothing, the grid ends up with no data source.
    ''' </summary>
    Public Property TypedViewModel As BaseMaterialListVM
        Get
            Return CType(MyBase.ViewModel, BaseMaterialListVM)
        End Get
        Set(value As BaseMaterialListVM)
            TearDownViewModelBinding()
            MyBase.ViewModel = value
            SetUpViewModelBinding()
        End Set
    End Property
#End Region

#Region "Constructor"
    ''' <summary>
    ''' This constructor binds nothing, so the grid stays empty until TypedViewModel is set.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        ' This call is required by the designer.
        InitializeComponent()

    End Sub

    Public Sub New(ByVal viewModel As BaseMaterialListVM)
        MyBase.New(viewModel)

        ' This call is required by the designer.
        InitializeComponent()

        ' Bound before the view joins the window: Mono's grid matches its columns to the list's
        ' properties when it joins, not when its binding source gets another list later.
        SetUpViewModelBinding()
    End Sub
#End Region

#Region "Event Handler"
    ''' <summary>
    ''' TypedViewModel must already be set here, because its MaterialConfig is read to build both
    ''' child view models.
    ''' </summary>
    Private Sub BaseMaterialsView_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        RefreshUserRights()

        RefreshNameTexts()

        MaterialTypesView.TypedViewModel = New MaterialTypeListVM(Me.TypedViewModel.MaterialConfig)
        MaterialsView.TypedViewModel = New MaterialListVM(Me.TypedViewModel.MaterialConfig)

        AddHandler Globals.LoginManager.CurrentUserChanged, AddressOf LoginManager_CurrentUserChanged

    End Sub

    ''' <summary>
    ''' Removing the handler stops the global login manager from calling into a disposed view.
    ''' </summary>
    Private Sub BaseMaterialsView_Disposed(sender As Object, e As System.EventArgs) Handles Me.Disposed
        RemoveHandler Globals.LoginManager.CurrentUserChanged, AddressOf LoginManager_CurrentUserChanged
    End Sub

    Private Sub TearDownViewModelBinding()
        If TypedViewModel Is Nothing Then Return

        BindingSource.DataSource = Nothing
    End Sub
    Private Sub SetUpViewModelBinding()
        If TypedViewModel Is Nothing Then Return

        BindingSource.DataSource = TypedViewModel.Model
    End Sub

    Private Sub LoginManager_CurrentUserChanged(sender As Object, e As System.EventArgs)
        RefreshUserRights()
    End Sub
#End Region

#Region "Methods"
    ''' <summary>
    ''' The edit right enables or disables the whole grid. The remove right controls both grid
    ''' deletion and the navigator's delete button.
    ''' </summary>
    Private Sub RefreshUserRights()
        DataGridView.Enabled = Globals.LoginManager.CurrentUserHasRight("MAT.EDIT_MATERIAL_BASIC")
        BindingSource.AllowNew = Globals.LoginManager.CurrentUserHasRight("MAT.ADD_MATERIAL_BASIC")
        ' Base materials are added with the navigator's add button: Mono's grid stores a blank row
        ' when its own new row is entered and leaves the typed one unsaved.
        DataGridView.AllowUserToAddRows = False
        DataGridView.AllowUserToDeleteRows = Globals.LoginManager.CurrentUserHasRight("MAT.REMOVE_MATERIAL_BASIC")
        BindingNavigatorDeleteItem.Enabled = Globals.LoginManager.CurrentUserHasRight("MAT.REMOVE_MATERIAL_BASIC")
        BindingNavigatorAddNewItem.Enabled = Globals.LoginManager.CurrentUserHasRight("MAT.ADD_MATERIAL_BASIC")
    End Sub

    Private Sub DataGridView_DataBindingComplete(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewBindingCompleteEventArgs) Handles DataGridView.DataBindingComplete
        DataGridView.AutoResizeColumns()
    End Sub

    Private Sub BindingNavigatorAddNewItem_Click(sender As Object, e As EventArgs) Handles BindingNavigatorAddNewItem.Click
        ' The row comes from NewM_MATERIAL_BASICRow but joins Rows only on OK, so a cancelled
        ' dialog leaves the table unchanged.
        Using dialog As New DetailViewDialog(New BaseMaterialVM(TypedViewModel.TypedModel.NewM_MATERIAL_BASICRow, TypedViewModel.MaterialConfig))
            If dialog.ShowDialog = DialogResult.OK Then
                TypedViewModel.TypedModel.Rows.Add(DirectCast(dialog.ViewModel.Model, DataRow))
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Each header is ltName formatted with the display name of one configured language's culture.
    ''' </summary>
    Private Sub RefreshNameTexts()
        Dim config = SeldaRio.BatchXpert.Configuration.GeneralBatchXpertSettings.Instance

        TEXT0DataGridViewTextBoxColumn.HeaderText = ltName.ToString(New System.Globalization.CultureInfo(config.SystemLanguage0).DisplayName)
        TEXT1DataGridViewTextBoxColumn.HeaderText = ltName.ToString(New System.Globalization.CultureInfo(config.SystemLanguage1).DisplayName)
        TEXT2DataGridViewTextBoxColumn.HeaderText = ltName.ToString(New System.Globalization.CultureInfo(config.SystemLanguage2).DisplayName)
    End Sub
#End Region

#Region "IPrintable"
    ''' <summary>
    ''' The print title is the view model's ToString text.
    ''' </summary>
    Public Function GetPrintDocument() As System.Drawing.Printing.PrintDocument Implements IPrintable.GetPrintDocument
        Return PrintHelper.PrintDataGridView(DataGridView, TypedViewModel.ToString)
    End Function
#End Region
End Class
