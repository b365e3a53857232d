' Shows one supplier contact in a form whose text boxes bind to the view model's Model, lock
' together when the view model's ReadOnly flag changes, and can be printed.
Imports SeldaRio.BatchXpert
Imports System.Drawing.Printing
Imports SeldaRio.Forms.Printing

Public Class SupplierContactDetailView
    Inherits DetailViewBase
    Implements IPrintable

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

    End Sub

    Public Sub New(ByVal ViewModel As SupplierContactVM)
        MyBase.New(ViewModel)

        ' This call is required by the designer.
        InitializeComponent()

        ' Comes after InitializeComponent, which creates the binding source and text boxes.
        BindingSourceSupplierContact.DataSource = ViewModel.Model
        ' Each box's ReadOnly follows the view model's ReadOnly property, so that one flag locks
        ' or unlocks all eight fields.
        TextBoxLastName.DataBindings.Add(New Binding("ReadOnly", ViewModel, "ReadOnly"))
        TextBoxFirstName.DataBindings.Add(New Binding("ReadOnly", ViewModel, "ReadOnly"))
        TextBoxTitle.DataBindings.Add(New Binding("ReadOnly", ViewModel, "ReadOnly"))
        TextBoxEMail.DataBindings.Add(New Binding("ReadOnly", ViewModel, "ReadOnly"))
        TextBoxPhone.DataBindings.Add(New Binding("ReadOnly", ViewModel, "ReadOnly"))
        TextBoxMobile.DataBindings.Add(New Binding("ReadOnly", ViewModel, "ReadOnly"))
        TextBoxFax.DataBindings.Add(New Binding("ReadOnly", ViewModel, "ReadOnly"))
        TextBoxRemark.DataBindings.Add(New Binding("ReadOnly", ViewModel, "ReadOnly"))
    End Sub

    Public Function GetPrintDocument() As PrintDocument Implements IPrintable.GetPrintDocument
        ' Passes the form itself and the view model's ToString text to PrintHelper.
        Return PrintHelper.PrintControl(Me, ViewModel.ToString)
    End Function
End Class
