' Helpers that find or create value items in named groups on a GaldaTia application interface, and
' remove them again. An item can be addressed by separate group and item names or by one
' "group:item" string. A group created on demand is set to transmit on change. Removing an item
' also removes its group once the group is empty. Nothing in the module changes _LanguageID, so
' LanguageTextField yields "TEXT_0".
Imports Velvibex.GaldaTia.GpClientIntf
Imports Velvibex.GaldaTia.Types

Module GPHelpers
    Private _LanguageID As Integer = 0

    Public ReadOnly Property LanguageID As Integer
        Get
            Return _LanguageID
        End Get
    End Property

    Public ReadOnly Property LanguageTextField As Object
        Get
            Return "TEXT_" & LanguageID
        End Get
    End Property

    Public Function GetOrCreateValueItem(gp As ApplicationIntf, groupAndVarName As String) As ValueItem
        ' Splits on every colon and uses only the first two parts: "$ScriptExtension:Execute"
        ' gives group "$ScriptExtension" and item "Execute", "a:b:c" gives item "b", and a string
        ' without a colon throws IndexOutOfRangeException.
        Dim GroupName As String = groupAndVarName.Split(":"c)(0)
        Dim ItemName As String = groupAndVarName.Split(":"c)(1)
        Return GetOrCreateValueItem(gp, GroupName, ItemName)
    End Function

    Public Function GetOrCreateValueItem(gp As ApplicationIntf, groupName As String, itemName As String) As ValueItem
        Dim Group As ItemGroup = gp.GetGroupByName(groupName)
        If Group Is Nothing Then
            Group = New ItemGroup() With {.GroupName = groupName}
            gp.Groups.Add(Group)
            Group.Mode = ItemGroupMode.TransmitOnChange
        End If
        ' Looks the item up through gp even when the group was just created.
        Dim Item As ValueItem = gp.GetItemByNames(groupName, itemName)
        If Item Is Nothing Then
            Item = New ValueItem() With {.ItemName = itemName}
            Group.Items.Add(Item)
        End If
        Return Item
    End Function

    Public Sub RemoveValueItem(Value As ValueItem)
        Dim Group As ItemGroup = Value.Group
        Group.Items.Remove(Value)
        If Group.Items.Count = 0 Then
            ' The group is removed through its own interface reference, not through a gp
            ' parameter.
            Group._AppIntf.Groups.Remove(Group)
        End If
    End Sub
End Module
