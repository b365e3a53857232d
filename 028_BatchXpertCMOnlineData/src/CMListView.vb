' Shows control-module items in a ListView, filtered by the Filter options and sortable by column.
' Assigning SelectedCMList stores the sequence and calls RefreshData, which clears the list, drops
' any column sort and re-adds each item that passes CheckFilter. Changing Filter alone does not
' repopulate the list, so RefreshData has to be called afterwards. A column click installs a
' comparer that sorts by that column's text. A double-click opens a detail dialog for the first
' selected item, and FindNext searches forward from the current selection.
Imports SeldaRio.BatchXpert.PLC.ControlModules

Public Class CMListView

#Region " Private Class "

    ''' <summary>
    ''' Each item must first match Type and Filter; an empty string means no restriction on that
    ''' field. With ShowAll True (the default) the Show flags are ignored; with ShowAll False an
    ''' item passes if any enabled flag matches.
    ''' </summary>
    Public Class FilterOptions

        Public Property ShowAll As Boolean = True
        Public Property ShowGal As Boolean = False
        Public Property ShowGalS As Boolean = False
        Public Property ShowSim As Boolean = False
        Public Property ShowIgn As Boolean = False
        Public Property ShowMaintenanceRequest As Boolean = False
        Public Property ShowMaintenance As Boolean = False

        Public Property Type As String = ""
        Public Property Filter As String = ""

    End Class

    ''' <summary>
    ''' Compares the Text of subitem col with String.Compare, which is culture-sensitive, and
    ''' negates the result for Descending. Both items must have a subitem at that index.
    ''' </summary>
    Private Class ListViewItemComparer
        Implements IComparer

        Private col As Integer
        Private order As SortOrder

        Public Sub New()
            col = 0
            order = SortOrder.Ascending
        End Sub

        Public Sub New(ByVal column As Integer, ByVal order As SortOrder)
            col = column
            Me.order = order
        End Sub

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim returnVal As Integer = -1
            returnVal = String.Compare(CType(x, ListViewItem).SubItems(col).Text,
                                       CType(y, ListViewItem).SubItems(col).Text)
            If (order = SortOrder.Descending) Then
                returnVal *= -1
            End If
            Return returnVal
        End Function
    End Class

#End Region

#Region " Public "

    Public Enum IconSizeType
        Small
        Medium
    End Enum

#End Region

#Region " Property "

    Public Property Filter() As New FilterOptions
    ''' <summary>
    ''' The setter always rebuilds the list, so assigning the same sequence again also re-applies
    ''' the current Filter.
    ''' </summary>
    Public Overloads Property SelectedCMList() As IEnumerable(Of CMListViewItemBase)
        Get
            Return _SelectedCMList
        End Get
        Set(ByVal value As IEnumerable(Of CMListViewItemBase))
            _SelectedCMList = value
            RefreshData()
        End Set
    End Property

    Public Property IconSize() As IconSizeType
        Get
            ' Medium is detected by reference equality with ImageListMedium; any other image list
            ' is reported as Small.
            If (ListView.SmallImageList Is ImageListMedium) Then
                Return IconSizeType.Medium
            Else
                Return IconSizeType.Small
            End If
        End Get
        Set(ByVal value As IconSizeType)
            Select Case value
                Case IconSizeType.Small
                    ListView.SmallImageList = ImageList
                Case IconSizeType.Medium
                    ListView.SmallImageList = ImageListMedium
            End Select
        End Set
    End Property

    Public ReadOnly Property SelectedItems() As List(Of CMListViewItemBase)
        Get
            Dim lst As New List(Of CMListViewItemBase)
            ' The cast works because RefreshData only adds CMListViewItemBase instances.
            For Each items As ListViewItem In ListView.SelectedItems
                lst.Add(items)
            Next
            Return lst
        End Get
    End Property

#End Region

#Region " Public Functions "

    Public Sub SelectAllItems()
        ListView.SelectedItems.Clear()
        For Each item As ListViewItem In ListView.Items
            ListView.SelectedIndices.Add(item.Index)
        Next
    End Sub

    Public Sub SelectNoneItem()
        ListView.SelectedItems.Clear()
    End Sub

    Public Sub RefreshData()

        ListView.Items.Clear()

        ' Clearing the sorter keeps the items in the order of SelectedCMList; any earlier column
        ' sort is dropped.
        ListView.ListViewItemSorter = Nothing
        ListView.Sorting = SortOrder.None

        If (Not SelectedCMList Is Nothing) Then
            For Each Item As CMListViewItemBase In SelectedCMList
                If CheckFilter(Item) Then
                    ListView.Items.Add(Item)
                End If
            Next
        End If

    End Sub

    Public Sub New()
        InitializeComponent()
        ' SetStyle is not public on Control, so it is called by reflection to turn on
        ' OptimizedDoubleBuffer for the ListView, which reduces flicker when rows redraw.
        ListView.GetType() _
                .GetMethod("SetStyle", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic) _
                .Invoke(ListView, New Object() {Windows.Forms.ControlStyles.OptimizedDoubleBuffer, True})

    End Sub

#End Region

#Region " Private Functions "

    ''' <summary>
    ''' Type and text matches are hard requirements checked first; only then does ShowAll
    ''' short-circuit. Example: ShowAll False, ShowSim and ShowIgn True; an item with Sim False and
    ''' Ign True passes, and one with both False fails.
    ''' </summary>
    Private Function CheckFilter(ByVal item As CMListViewItemBase) As Boolean

        ' The match is a case-insensitive substring of the runtime type name of PlcTagData, so
        ' "valve" matches any type whose name contains "Valve".
        If (Not String.IsNullOrEmpty(Filter.Type)) AndAlso (Not item.PlcTagData.GetType.Name.ToLower.Contains(Filter.Type.ToLower)) Then Return False
        ' The text passes if it appears in either Symbol or Description.
        If (Not String.IsNullOrEmpty(Filter.Filter)) AndAlso (Not item.Symbol.ToLower.Contains(Filter.Filter.ToLower) AndAlso Not item.Description.ToLower.Contains(Filter.Filter.ToLower)) Then Return False

        If Filter.ShowAll Then Return True

            Dim ret As Boolean = False


            If Filter.ShowGal AndAlso item.PlcTagData.GAl Then
                ret = True
            End If

            If Filter.ShowGalS AndAlso item.PlcTagData.GAls Then
                ret = True
            End If

            If Filter.ShowSim AndAlso item.PlcTagData.Sim Then
                ret = True
            End If

            If Filter.ShowIgn AndAlso item.PlcTagData.Ign Then
                ret = True
            End If

            If Filter.ShowMaintenanceRequest AndAlso item.isMaintenancePending Then
                ret = True
            End If

            If Filter.ShowMaintenance AndAlso item.isInMaintenance Then
                ret = True
            End If

            Return ret

    End Function

#End Region

    Private _SelectedCMList As IEnumerable(Of CMListViewItemBase)

    ''' <summary>
    ''' Searches subitems too, with a prefix match, starting after the first selected item; it does
    ''' not wrap to the top.
    ''' </summary>
    Public Sub FindNext(text As String)
        Dim startIndex As Integer = 0
        If ListView.SelectedItems.Count > 0 Then
            startIndex = ListView.SelectedItems(0).Index + 1
        End If
        ' FindItemWithText rejects a start index past the end. With 10 items and the last one
        ' selected, startIndex is 10 and the method returns with nothing changed.
        If startIndex >= ListView.Items.Count Then Return
        Dim item As ListViewItem = ListView.FindItemWithText(text, True, startIndex, True)
        If item IsNot Nothing Then
            ListView.SelectedIndices.Clear()
            ListView.SelectedIndices.Add(item.Index)
            item.EnsureVisible()
        End If
    End Sub

    ''' <summary>
    ''' The direction toggles across clicks whatever the column, and the first click sorts
    ''' Descending. Example: after Descending on column 0, a click on column 2 sorts column 2
    ''' Ascending.
    ''' </summary>
    Private Sub ListView_ColumnClick(sender As Object, e As System.Windows.Forms.ColumnClickEventArgs) Handles ListView.ColumnClick
        Select Case ListView.Sorting
            Case System.Windows.Forms.SortOrder.None
                ListView.Sorting = SortOrder.Descending
            Case System.Windows.Forms.SortOrder.Ascending
                ListView.Sorting = SortOrder.Descending
            Case System.Windows.Forms.SortOrder.Descending
                ListView.Sorting = SortOrder.Ascending
        End Select
        ListView.ListViewItemSorter = New ListViewItemComparer(e.Column, ListView.Sorting)
        ListView.Sort()
    End Sub

    Private Sub CMListView_DoubleClick(sender As Object, e As EventArgs) Handles ListView.DoubleClick
        If ListView.SelectedItems.Count > 0 Then
            ' Using disposes the dialog after the modal call returns.
            Using frm = New CMBaseDetailDialog(ListView.SelectedItems(0))
                frm.ShowDialog()
            End Using
        End If
    End Sub
End Class
