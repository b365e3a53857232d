''' <summary>
''' Shows the values of an enumeration in a ListView and returns the chosen number through
''' SelectedValue. The constructors fill the list from Enumeration.EnumerationValues, take the
''' window title from the enumeration's text and preset DialogResult to Cancel, so a dialog closed
''' without OK reports Cancel. SelectByValue selects the entry whose value matches. When no entry
''' matches, it first adds a placeholder row, so any initial value can be shown. The OK and Cancel
''' buttons only set DialogResult.
''' </summary>
Public Class EnumerationSelectionDialog

    Public Property SelectedValue As Single
        Get
            ' With nothing selected, or with a selected row that is not an EnumListItem, the
            ' getter returns 0. That result looks the same as a real value of 0.
            If ListView.SelectedItems.Count = 0 Then Return 0
            Dim enumListItem As EnumListItem = TryCast(ListView.SelectedItems(0), EnumListItem)
            If enumListItem Is Nothing Then
                Return 0
            Else
                Return enumListItem.Value
            End If
        End Get
        Set(ByVal value As Single)
            SelectByValue(value)
        End Set
    End Property

    Public Sub New()
        InitializeComponent()
    End Sub
    Public Sub New(ByVal Enumeration As SeldaRio.BatchXpert.DataBase.BatchConfiguration.Enumeration, ByVal InitialSelectedValue As Single)
        Me.New(Enumeration)
        ' This runs after the chained constructor has filled the list, so the initial value can
        ' match an existing entry.
        SelectByValue(InitialSelectedValue)
    End Sub
    Public Sub New(ByVal Enumeration As SeldaRio.BatchXpert.DataBase.BatchConfiguration.Enumeration)
        Me.New()
        RefreshListView(Enumeration)
        ListView.Select()
        Me.Text = Enumeration.Text
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub RefreshListView(ByVal Enumeration As SeldaRio.BatchXpert.DataBase.BatchConfiguration.Enumeration)
        For Each val As SeldaRio.BatchXpert.DataBase.BatchConfiguration.EnumerationValue In Enumeration.EnumerationValues
            ListView.Items.Add(New EnumListItem(val))
        Next
    End Sub

    Public Sub SelectByValue(ByVal Value As Single)
        If InvokeRequired AndAlso IsHandleCreated Then
            ' From another thread the selection is posted to the UI thread and happens after this
            ' call returns. Before the dialog is shown it has no handle to post to (Mono asks for
            ' Invoke all the same) and selects at once.
            BeginInvoke(New Action(Of Single)(AddressOf SelectByValue), New Object() {Value})
            Return
        End If
        Dim foundItem As EnumListItem = Nothing
        For Each it As EnumListItem In ListView.Items
            ' Single values are compared exactly, and the loop doesn't stop at the first match. If
            ' several entries share a value, the last one wins.
            If it.Value = Value Then foundItem = it
        Next
        If foundItem Is Nothing Then
            ' A value outside the enumeration gets its own row. For example, SelectByValue(7) on a
            ' list holding 1 and 2 appends a row "7" with the text "EnumValue 7".
            foundItem = New EnumListItem(Value)
            ListView.Items.Add(foundItem)
        End If
        ' Clearing first leaves exactly one selected row, which is the first one the getter reads.
        ListView.SelectedIndices.Clear()
        ListView.SelectedIndices.Add(foundItem.Index)
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub ButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub
    ''' <summary>
    ''' A ListView row that keeps the numeric value beside its source entry. The first column shows
    ''' the number and the sub-item shows the text. Placeholder rows built from a bare number leave
    ''' EnumVal as Nothing.
    ''' </summary>
    Private Class EnumListItem
        Inherits ListViewItem
        Public Property Value As Single
        Public Property EnumVal As SeldaRio.BatchXpert.DataBase.BatchConfiguration.EnumerationValue

        Public Sub New(ByVal EnumVal As SeldaRio.BatchXpert.DataBase.BatchConfiguration.EnumerationValue)
            Me.EnumVal = EnumVal
            Me.Value = EnumVal.Value
            Me.Text = EnumVal.Value
            Me.SubItems.Add(EnumVal.Text)
            Me.ImageIndex = 0
        End Sub
        Public Sub New(ByVal Value As Single)
            Me.Value = Value
            Me.Text = Value
            Me.SubItems.Add("EnumValue " & Value)
            Me.ImageIndex = 0
        End Sub
    End Class
End Class
