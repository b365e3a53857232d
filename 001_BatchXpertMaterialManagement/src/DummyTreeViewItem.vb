Option Explicit On
Option Strict On
Imports SeldaRio.Forms

''' <summary>
''' Dummy TreeViewItem to Bind Dummy Instance Collection
''' </summary>
Public Class DummyTreeViewItem
    Inherits AdvancedTreeNode

    ''' <summary>
    ''' Placeholder node with no view model in Tag, shown as "None".
    ''' </summary>
    Sub New()
        Me.Text = "None"
        Me.Tag = Nothing
    End Sub

End Class
