Imports SeldaRio
Imports SeldaRio.Forms
Imports SeldaRio.Commons
Imports SeldaRio.Forms.Printing

Public Class SupplierDetailView
  Inherits DetailViewBase
  Implements IPrintable

  Private ReadOnly Property TypedViewModel() As SupplierVM
    Get
      Return DirectCast(ViewModel, SupplierVM)
    End Get
  End Property

  Private dvSupplierContacts As DataView

  Public Sub New()

    ' Dieser Aufruf ist für den Designer erforderlich.
    InitializeComponent()

  End Sub

  Public Sub New(ByVal ViewModel As SupplierVM)
    MyBase.New(ViewModel)

    ' Dieser Aufruf ist für den Designer erforderlich.
    InitializeComponent()

    ' data
    BindingSourceSupplier.DataSource = TypedViewModel.Model

    TextBoxName.DataBindings.Add(New Binding("ReadOnly", ViewModel, "ReadOnly"))
    TextBoxStreet.DataBindings.Add(New Binding("ReadOnly", ViewModel, "ReadOnly"))
    TextBoxPostCode.DataBindings.Add(New Binding("ReadOnly", ViewModel, "ReadOnly"))
    TextBoxCity.DataBindings.Add(New Binding("ReadOnly", ViewModel, "ReadOnly"))
    TextBoxState.DataBindings.Add(New Binding("ReadOnly", ViewModel, "ReadOnly"))
    TextBoxCountry.DataBindings.Add(New Binding("ReadOnly", ViewModel, "ReadOnly"))

    ' The supplier number of a deleted row cannot be read, so the contact view is only built for a
    ' supplier row that still exists.
    If TypedViewModel.TypedModel.RowState <> DataRowState.Deleted Then
      ' The filter keeps only this supplier's contacts, e.g. NO 42 gives "M_SUPPLIER_NO=42";
      ' CurrentRows also hides contacts already deleted.
      dvSupplierContacts = New DataView(TypedViewModel.MaterialConfig.DataSet.M_SUPPLIER_CONTACT, "M_SUPPLIER_NO=" & TypedViewModel.TypedModel.NO, "", DataViewRowState.CurrentRows)
      ' Mono's binding source writes its own filter into the view it is given: it gets the view's.
      BindingSourceContacts.Filter = dvSupplierContacts.RowFilter
    End If

    ' Contacts are added with the navigator's add button: Mono's grid stores a blank row when its
    ' own new row is entered and leaves the typed one unsaved. Turned off before the contacts are
    ' bound, as Mono's grid enters its new row when the binding source gets them.
    DataGridViewContacts.AllowUserToAddRows = False
    BindingSourceContacts.DataSource = dvSupplierContacts
    DataGridViewContacts.DataSource = BindingSourceContacts

    'Datenbankrechte abfragen und Formularfelder entsprechend setzen
    RefreshContactsUserRights()

    ' The rights are read again whenever another user logs in while the screen is open.
    AddHandler Globals.LoginManager.CurrentUserChanged, AddressOf LoginManger_CurrentUserChanged

  End Sub
  Private Sub LoginManger_CurrentUserChanged(ByVal sender As Object, ByVal e As EventArgs)
    RefreshContactsUserRights()
  End Sub

  Private Sub SupplierDetailView_Disposed(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Disposed
    RemoveHandler Globals.LoginManager.CurrentUserChanged, AddressOf LoginManger_CurrentUserChanged
  End Sub

  Private Sub RefreshContactsUserRights()
    ' The rights are set on the view itself, so grid and navigator refuse adding, editing or
    ' deleting without them.
    If dvSupplierContacts Is Nothing Then Return
    dvSupplierContacts.AllowNew = Globals.LoginManager.CurrentUserHasRight("MAT.ADD_SUPPLIER_CONTACT")
    dvSupplierContacts.AllowEdit = Globals.LoginManager.CurrentUserHasRight("MAT.EDIT_SUPPLIER_CONTACT")
    dvSupplierContacts.AllowDelete = Globals.LoginManager.CurrentUserHasRight("MAT.REMOVE_SUPPLIER_CONTACT")
  End Sub

  Private Sub DataGridViewContacts_DataBindingComplete(sender As System.Object, e As System.Windows.Forms.DataGridViewBindingCompleteEventArgs) Handles DataGridViewContacts.DataBindingComplete
    DataGridViewContacts.AutoResizeColumns()
  End Sub

  Private Sub BindingSourceContacts_DataError(sender As System.Object, e As System.Windows.Forms.BindingManagerDataErrorEventArgs) Handles BindingSourceContacts.DataError
    HandleError(e.Exception)
  End Sub

  Private Sub BindingNavigatorAddNewItem_Click(sender As System.Object, e As System.EventArgs) Handles BindingNavigatorAddNewItem.Click
    Try
      TypedViewModel.NewDialog()
    Catch ex As Exception
      HandleError(ex)
    End Try
  End Sub

  Private Sub BindingSourceContacts_AddingNew(sender As System.Object, e As System.ComponentModel.AddingNewEventArgs) Handles BindingSourceContacts.AddingNew
    ' The row is created through the filtered view and given this supplier's number, so it passes
    ' the filter and stays in the grid.
    Dim drv As DataRowView = dvSupplierContacts.AddNew
    drv.Row("M_SUPPLIER_NO") = TypedViewModel.TypedModel.NO
    e.NewObject = drv
  End Sub

  Public Function GetPrintDocument() As System.Drawing.Printing.PrintDocument Implements SeldaRio.Forms.Printing.IPrintable.GetPrintDocument
    Return PrintHelper.PrintControl(Me, ViewModel.ToString)
  End Function
End Class
