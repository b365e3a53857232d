''' <summary>
''' Tree node for a SupplierContactVM, using the "SupplierContact" image whether selected or not.
''' </summary>
Public Class SupplierContactTreeNode
    Inherits TreeViewItemBase
    Public Sub New(ByVal ViewModel As SupplierContactVM)
        MyBase.New(ViewModel)

        ImageKey = "SupplierContact"
        SelectedImageKey = ImageKey
    End Sub
End Class
