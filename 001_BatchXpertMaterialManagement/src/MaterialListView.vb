Imports SeldaRio.BatchXpert.Configuration
Imports System.Globalization

Public Class MaterialListView
  Inherits DetailViewBase
  Implements IPrintable

  Public Property TypedViewModel() As MaterialListVM
    Get
      Return DirectCast(Me.ViewModel, MaterialListVM)
    End Get
    Set(value As MaterialListVM)
      ' Unbind first so the grid never shows the old model's rows while the new one is set.
      Me.TearDownViewModelBinding()
      Me.ViewModel = value
      Me.SetUpViewModelBinding()
    End Set
  End Property

  Public Sub New()
    MyBase.New()
    Me.InitializeComponent()
  End Sub

  Public Sub New(ByVal viewModel As MaterialListVM)
    MyBase.New(viewModel)
    Me.InitializeComponent()
    ' Bound before the view joins the window: Mono's grid matches its columns to the list's
    ' properties when it joins, not when its binding source gets another list later.
    Me.SetUpViewModelBinding()
  End Sub

  Private Sub MaterialsView_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    Me.RefreshUserRights()
    Me.RefreshNameTexts()
    AddHandler Globals.LoginManager.CurrentUserChanged, AddressOf Me.LoginManager_CurrentUserChanged
  End Sub

  Private Sub MaterialsView_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
    RemoveHandler Globals.LoginManager.CurrentUserChanged, AddressOf Me.LoginManager_CurrentUserChanged
  End Sub

  Private Sub TearDownViewModelBinding()
    If Me.TypedViewModel IsNot Nothing Then
      Me.BindingSource.DataSource = Nothing
    End If
  End Sub

  Private Sub SetUpViewModelBinding()
    If Me.TypedViewModel IsNot Nothing Then
      ' Mono's binding source writes its own filter into the view it is given: it gets the view's.
      BindingSource.Filter = Me.TypedViewModel.Model.RowFilter
      BindingSource.DataSource = Me.TypedViewModel.Model
      ' The model column follows the configured language, e.g. LanguageID 1 gives "TEXT_1"; the
      ' designer default "TEXT_0" applies until a model is bound.
      Me.ColumnMaterialType.DisplayMember = "TEXT_" & CInt(Me.TypedViewModel.MaterialConfig.LanguageID)
      Me.ColumnStatus.DisplayMember = "TEXT_" & CInt(Me.TypedViewModel.MaterialConfig.LanguageID)
      Me.BindingSourceMaterialTypes.DataSource = Me.TypedViewModel.MaterialConfig.DataSet.M_MATERIAL_TYPE
      Me.BindingSourcSupplier.DataSource = Me.TypedViewModel.MaterialConfig.DataSet.M_SUPPLIER
      Me.BindingSourceStatus.DataSource = Me.TypedViewModel.MaterialConfig.DataSet.M_STATUS
    End If
  End Sub

  Private Sub LoginManager_CurrentUserChanged(sender As Object, e As EventArgs)
    Me.RefreshUserRights()
  End Sub
  Private Sub RefreshUserRights()
    ' Without the edit right the whole grid is disabled and takes no input at all.
    Me.DataGridView.Enabled = Globals.LoginManager.CurrentUserHasRight("MAT.EDIT_MATERIAL")
    ' The navigator has no AddNewItem, so its add button only opens the dialog in the click
    ' handler. The grid keeps no new row of its own: Mono's grid stores a blank row when its new
    ' row is entered and leaves the typed one unsaved.
    Me.BindingSource.AllowNew = Globals.LoginManager.CurrentUserHasRight("MAT.ADD_MATERIAL")
    Me.DataGridView.AllowUserToAddRows = False
    Me.DataGridView.AllowUserToDeleteRows = Globals.LoginManager.CurrentUserHasRight("MAT.REMOVE_MATERIAL")
    Me.BindingNavigatorDeleteItem.Enabled = Globals.LoginManager.CurrentUserHasRight("MAT.REMOVE_MATERIAL")
    Me.BindingNavigatorAddNewItem.Enabled = Globals.LoginManager.CurrentUserHasRight("MAT.ADD_MATERIAL")
  End Sub

  Private Sub DataGridView_DataBindingComplete(sender As System.Object, e As System.Windows.Forms.DataGridViewBindingCompleteEventArgs) Handles DataGridView.DataBindingComplete
    ' Try to finess the size of the columns
    Me.DataGridView.AutoResizeColumns()
  End Sub

  Private Sub BindingNavigatorAddNewItem_Click(sender As Object, e As EventArgs) Handles BindingNavigatorAddNewItem.Click
    Try
      Me.TypedViewModel.NewDialog()
    Catch ex As Exception
      ' Errors from the dialog go to HandleError instead of escaping the click event.
      Me.HandleError(ex)
    End Try
  End Sub

#Region "Name of materials"
  Private Sub RefreshNameTexts()
    Dim config = GeneralBatchXpertSettings.Instance
    ' Header columns TEXT_0..TEXT_2 map in order to SystemLanguage0..2.
    TEXT0DataGridViewTextBoxColumn.HeaderText = ltName.ToString(New CultureInfo(config.SystemLanguage0).DisplayName)
    TEXT1DataGridViewTextBoxColumn.HeaderText = ltName.ToString(New CultureInfo(config.SystemLanguage1).DisplayName)
    TEXT2DataGridViewTextBoxColumn.HeaderText = ltName.ToString(New CultureInfo(config.SystemLanguage2).DisplayName)
  End Sub
#End Region

#Region "IPrintable Members"
  Public Function GetPrintDocument() As System.Drawing.Printing.PrintDocument Implements IPrintable.GetPrintDocument
    Return SeldaRio.Forms.Printing.PrintHelper.PrintDataGridView(Me.DataGridView, Me.TypedViewModel.ToString)
  End Function

#End Region
End Class
