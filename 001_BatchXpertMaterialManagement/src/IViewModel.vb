' Declares the material grouping choices and the view-model contract. The contract is a model
' object that can produce a detail view and a tree node, plus an IsList flag and a list accessor.
Imports SeldaRio.Forms
Public Enum MaterialGroupingOption
    ByMaterialType = 1
    ByBaseMaterial = 2
    BySupplier = 4
    ByStatus = 6
End Enum

Public Interface IViewModel
    Property Model As Object
    ReadOnly Property DetailView As DetailViewBase
    Function GetDetailView() As DetailViewBase
    ReadOnly Property TreeNodeView As System.Windows.Forms.TreeNode
    Function GetTreeNodeView() As System.Windows.Forms.TreeNode
    ReadOnly Property IsList As Boolean
    Function GetList() As System.Collections.IList
End Interface
