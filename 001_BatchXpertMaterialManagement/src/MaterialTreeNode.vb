''' <summary>
''' Tree node for a MaterialVM, using the "Material" image whether selected or not.
''' </summary>
Public Class MaterialTreeNode
    Inherits TreeViewItemBase

    Public Sub New(ByVal ViewModel As MaterialVM)
        MyBase.New(ViewModel)

        ImageKey = "Material"
        SelectedImageKey = ImageKey
    End Sub
End Class
