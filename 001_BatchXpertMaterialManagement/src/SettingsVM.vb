' Wraps the application settings object as a view model whose tree node is a SettingsTreeNode.
Imports SeldaRio.Forms

Public Class SettingsVM
    Inherits ViewModelBase

    Public Sub New(ByVal Settings As System.Configuration.ApplicationSettingsBase)
        MyBase.New(Settings)
    End Sub

    Public Overrides Function GetTreeNodeView() As System.Windows.Forms.TreeNode
        Return New SettingsTreeNode(Me)
    End Function

End Class
