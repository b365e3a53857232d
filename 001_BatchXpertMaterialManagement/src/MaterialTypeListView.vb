' Shows material types in a data-bound grid, applies the current user's edit, add and remove
' rights to it, and prints it. The view model is bound on load and again whenever TypedViewModel
' is replaced, which first unbinds the old model and detaches its RowDeleting handler. The grid,
' the base-material lookup column and the delete guard are then bound to the new model. Material
' types that still have materials cannot be deleted: the navigator button checks first, and the
' table's RowDeleting handler throws for any other delete. Rights are re-read whenever the
' logged-in user changes.
Imports SeldaRio.BatchXpert.Forms
Imports SeldaRio.Forms.Printing
Imports SeldaRio.BatchXpert.Configuration
Imports System.Globalization
Imports SeldaRio.BatchXpert
Imports SeldaRio
Public Class MaterialTypeListView
    Inherits DetailViewBase
    Implements IPrintable

    Public Property TypedViewModel() As MaterialTypeListVM
        Get
            Return CType(ViewModel, MaterialTypeListVM)
        End Get
        Set(ByVal value As MaterialTypeListVM)
            ' The old model must be unbound before the swap so that its dataset no longer calls
            ' MaterialTypeRow_Deleting once the new model is in place.
            TearDownViewModelBinding()
            ViewModel = value
            SetUpViewModelBinding()
        End Set
    End Property


    Public Sub New()
        ' This call is required by the Windows Form Designer.
        Me.InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public Sub New(viewModel As MaterialTypeListVM)
        MyBase.New(viewModel)
        ' This call is required by the Windows Form Designer.
        Me.InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub MaterialTypesView_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        SetUpViewModelBinding()

        RefreshUserRights()
        RefreshNameTexts()
        AddHandler LoginManager.CurrentUserChanged, AddressOf LoginManager_CurrentUserChanged
    End Sub

    Private Sub MaterialTypesView_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        RemoveHandler LoginManager.CurrentUserChanged, AddressOf LoginManager_CurrentUserChanged
        ' The view can be disposed without a model ever being assigned, so there may be no dataset
        ' to detach from.
        If TypedViewModel IsNot Nothing Then
            RemoveHandler TypedViewModel.MaterialConfig.DataSet.M_MATERIAL_TYPE.RowDeleting, AddressOf MaterialTypeRow_Deleting
        End If
    End Sub

    Private Sub TearDownViewModelBinding()
        If TypedViewModel IsNot Nothing Then
            BindingSource.DataSource = Nothing

            RemoveHandler TypedViewModel.MaterialConfig.DataSet.M_MATERIAL_TYPE.RowDeleting, AddressOf MaterialTypeRow_Deleting
        End If
    End Sub

    Private Sub SetUpViewModelBinding()
        If TypedViewModel IsNot Nothing Then
            ' The lookup column shows the text column for the configured language; for example,
            ' LanguageID 1 selects "TEXT_1".
            ColumnBaseMaterial.DisplayMember = "TEXT_" & CStr(TypedViewModel.MaterialConfig.LanguageID)
            ' The lookup source is set before the main data source, so the base-material column
            ' can resolve its values when the type rows arrive.
            MMATERIALBASICBindingSource.DataSource = TypedViewModel.MaterialConfig.DataSet.M_MATERIAL_BASIC
            ' Mono's binding source writes its own filter into the view it is given: it gets the view's.
            BindingSource.Filter = TypedViewModel.Model.RowFilter
            BindingSource.DataSource = TypedViewModel.Model

            AddHandler TypedViewModel.MaterialConfig.DataSet.M_MATERIAL_TYPE.RowDeleting, AddressOf MaterialTypeRow_Deleting
        End If
    End Sub

    Private Sub LoginManager_CurrentUserChanged(ByVal sender As Object, ByVal e As EventArgs)
        RefreshUserRights()
    End Sub

    Private Sub RefreshUserRights()
        ' Disabling the whole grid blocks cell editing even when the add or remove rights are
        ' granted.
        DataGridView.Enabled = LoginManager.CurrentUserHasRight("MAT.EDIT_MATERIAL_TYPE")

        BindingSource.AllowNew = LoginManager.CurrentUserHasRight("MAT.ADD_MATERIAL_TYPE")
        ' Types are added with the navigator's add button: Mono's grid stores a blank row when its
        ' own new row is entered and leaves the typed one unsaved.
        DataGridView.AllowUserToAddRows = False
        DataGridView.AllowUserToDeleteRows = LoginManager.CurrentUserHasRight("MAT.REMOVE_MATERIAL_TYPE")
        BindingNavigatorDeleteItem.Enabled = LoginManager.CurrentUserHasRight("MAT.REMOVE_MATERIAL_TYPE")
        BindingNavigatorAddNewItem.Enabled = LoginManager.CurrentUserHasRight("MAT.ADD_MATERIAL_TYPE")
    End Sub

    Private Sub DataGridView_DataBindingComplete(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewBindingCompleteEventArgs) Handles DataGridView.DataBindingComplete
        DataGridView.AutoResizeColumns()
    End Sub

    Private Sub BindingNavigatorAddNewItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BindingNavigatorAddNewItem.Click
        Try
            TypedViewModel.NewDialog()
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    Private Sub BindingNavigatorDeleteItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BindingNavigatorDeleteItem.Click
        Try
            ' With an empty list, Current is Nothing and reading drv.Row throws; HandleError
            ' receives that exception like any other.
            Dim drv As DataRowView = CType(BindingSource.Current, DataRowView)
            Dim row As MaterialDataSet.M_MATERIAL_TYPERow = TryCast(drv.Row, MaterialDataSet.M_MATERIAL_TYPERow)
            If row Is Nothing Then
                Return
            End If

            ' Checking here shows a message box instead of letting the RowDeleting guard throw, so
            ' the delete is never attempted.
            If row.GetM_MATERIALRows().Length > 0 Then
                MsgBox(ltChildItems.ToString)
            Else

                drv.Row.Delete()
            End If
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub
    
    Private Sub RefreshNameTexts()
        Dim config As GeneralBatchXpertSettings = GeneralBatchXpertSettings.Instance

        ' Each header is the localised name text, formatted with the display name of one
        ' configured system language, in the same order as the three text columns.
        TEXT0DataGridViewTextBoxColumn.HeaderText = ltName.ToString(New CultureInfo(config.SystemLanguage0).DisplayName)
        TEXT1DataGridViewTextBoxColumn.HeaderText = ltName.ToString(New CultureInfo(config.SystemLanguage1).DisplayName)
        TEXT2DataGridViewTextBoxColumn.HeaderText = ltName.ToString(New CultureInfo(config.SystemLanguage2).DisplayName)
    End Sub

    Private Sub MaterialTypeRow_Deleting(ByVal sender As Object, ByVal e As System.Data.DataRowChangeEventArgs)
        ' Only delete actions are guarded; other row changes pass through.
        If e.Action = DataRowAction.Delete Then
            Dim row As MaterialDataSet.M_MATERIAL_TYPERow = DirectCast(e.Row, MaterialDataSet.M_MATERIAL_TYPERow)

            If row.GetM_MATERIALRows().Length > 0 Then
                ' The exception comes out of the Delete call, so the row and its materials stay in
                ' the table.
                Throw New Exception(ltChildItems.ToString)
            End If
        End If
    End Sub

    Public Function GetPrintDocument() As System.Drawing.Printing.PrintDocument Implements SeldaRio.Forms.Printing.IPrintable.GetPrintDocument
        ' The print title is the view model's ToString text, and the grid is printed as it is
        ' currently shown.
        Return PrintHelper.PrintDataGridView(DataGridView, TypedViewModel.ToString)
    End Function
End Class
