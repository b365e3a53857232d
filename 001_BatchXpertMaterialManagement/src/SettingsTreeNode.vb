''' <summary>
''' Tree node for a SettingsVM, with the "Settings" image and text taken from the view model's
''' ToString.
''' </summary>
Public Class SettingsTreeNode
    Inherits TreeViewItemBase

    Public Sub New(ByVal materialsViewModel As SettingsVM)
        MyBase.New(materialsViewModel)
        ImageKey = "Settings"
        SelectedImageKey = ImageKey
        Me.Text = ViewModel.ToString
    End Sub
End Class
