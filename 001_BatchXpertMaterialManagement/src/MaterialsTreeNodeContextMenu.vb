' Keeps a drop-down of all material grouping options in step with the MaterialGrouping setting,
' both ways.
Imports System.ComponentModel

Public Class MaterialsTreeNodeContextMenu
    Inherits ContextMenuStrip

    ''' <summary>
    ''' DropDownList style blocks free text, so only the enum values added in the constructor can be
    ''' chosen.
    ''' </summary>
    Private WithEvents ComboBox As New ToolStripComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}

    Public Sub New()
        Items.Add(ComboBox)

        For Each v In [Enum].GetValues(GetType(MaterialGroupingOption))
            ComboBox.Items.Add(v)
        Next

        ' Enum.Parse reads the stored setting by member name and throws if it names no member.
        Dim selected = CType([Enum].Parse(GetType(MaterialGroupingOption), My.Settings.MaterialGrouping), MaterialGroupingOption)
        ComboBox.SelectedItem = selected

        AddHandler My.Settings.PropertyChanged, AddressOf Settings_PropertyChanged
    End Sub

    Private Sub ComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox.SelectedIndexChanged
        My.Settings.MaterialGrouping = ComboBox.SelectedItem
    End Sub

    Private Sub Settings_PropertyChanged(sender As Object, e As PropertyChangedEventArgs)
        ' This runs on every settings property change, not only MaterialGrouping.
        ComboBox.SelectedItem = CType(My.Settings.MaterialGrouping, MaterialGroupingOption)
    End Sub
End Class
