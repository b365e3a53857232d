Imports System.Drawing.Printing
Imports SeldaRio.Forms.Printing

''' <summary>
''' List view of the suppliers, or of one supplier's contacts: the default list grid, printable.
''' </summary>
Public Class SupplierListView
    Inherits DefaultListDetailView
    Implements IPrintable

    Sub New(ViewModel As SupplierListVM)
        MyBase.New(ViewModel, ViewModel.TypedModel)
    End Sub

    Public Function GetPrintDocument() As PrintDocument Implements IPrintable.GetPrintDocument
        Return PrintHelper.PrintDataGridView(DataGridView, ViewModel.ToString)
    End Function
End Class
