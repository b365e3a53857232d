' Lists the public methods of BatchSumReader in a grouped ListView and passes the selected one to
' a parameter editor. On load, RefreshMethodSelection reads the methods by reflection. It builds
' one row per method with its parameter and return type columns and sorts each row into a group by
' keywords in its name. It stores the MethodInfo in the row's Tag. Selecting a row hands that
' MethodInfo to ReportMethodParameterEditor.
Imports SeldaRio.BatchXpert.DataBase
Imports SeldaRio.BatchXpert.Reporting
Imports System.Reflection

Public Class ReportMethodsEditor

    ''' <summary>
    ''' Wraps a MethodInfo so it can be kept in ListViewItem.Tag; ToString gives the bare method
    ''' name.
    ''' </summary>
    Private Class MethodSelection
        Public Property Method As MethodInfo
        Public Sub New(method As MethodInfo)
            Me.Method = method
        End Sub
        Public Overrides Function ToString() As String
            Return _Method.Name
        End Function
    End Class

    Private Sub RefreshMethodSelection()
        ' Clearing both items and groups first lets the list be rebuilt without duplicate rows or
        ' groups.
        ListView.Items.Clear()
        ListView.Groups.Clear()

        'boah, keine ahnung wie das geil zu beschrfiben ist 
        Dim GroupListHelpersFunctions As New ListViewGroup("List Helpers")
        Dim GroupTimeFunctions As New ListViewGroup("Time Functions")
        Dim GroupEventFunctions As New ListViewGroup("Event Functions")
        Dim GroupTraceMaterialFunctions As New ListViewGroup("Tracing and Material")
        Dim GroupHelpFunctions As New ListViewGroup("Help Functions")
        ' The groups appear in the order they are added here, not the order they are declared
        ' above.
        ListView.Groups.Add(GroupEventFunctions)
        ListView.Groups.Add(GroupTimeFunctions)
        ListView.Groups.Add(GroupTraceMaterialFunctions)
        ListView.Groups.Add(GroupHelpFunctions)
        ListView.Groups.Add(GroupListHelpersFunctions)

        'die Methoden des BatchSumReader einladen 
        For Each m As MethodInfo In GetType(BatchSumReader).GetMethods
            ' IsSpecialName drops property accessors and operators, and the module check drops
            ' inherited framework methods such as Object.ToString, which live in another module.
            If Not m.IsSpecialName AndAlso m.Module.Name = GetType(BatchSumReader).Module.Name Then
                Dim method As New MethodSelection(m)
                Dim item As ListViewItem = ListView.Items.Add(m.Name)
                item.Tag = method
                Dim params As String = ""
                For Each p As ParameterInfo In m.GetParameters
                    params &= p.Name & " as " & p.ParameterType.Name & ", "
                Next
                item.SubItems.Add(params)
                ' For a generic return such as List(Of String), Name is "List`1", so the column
                ' shows "List of String".
                If m.ReturnType.IsGenericType Then
                    item.SubItems.Add(m.ReturnType.Name.Replace("`1", "") & " of " & m.ReturnType.GetGenericArguments()(0).Name)
                Else
                    item.SubItems.Add(m.ReturnType.Name)
                End If
                'PICK THE GROUP TO PUT THE METHODS IN
                If m.Name.ToLower = "units" Or m.Name.ToLower = "unit" Or
                m.Name.ToLower = "classes" Or m.Name.ToLower = "class" Then
                    ' The checks run in order, so a name matching several keywords takes the first
                    ' group, e.g. "EventTime" lands in Event Functions; a name matching none is
                    ' given no group.
                    item.Group = GroupListHelpersFunctions
                ElseIf (m.Name.ToLower.Contains("event") Or m.Name.ToLower.Contains("events") Or m.Name.ToLower.Contains("parameter") Or m.Name.ToLower.Contains("parameters")) Then
                    item.Group = GroupEventFunctions
                ElseIf m.Name.ToLower.Contains("time") Or m.Name.ToLower.Contains("duration") Then
                    item.Group = GroupTimeFunctions
                ElseIf (m.Name.ToLower.Contains("materials") Or m.Name.ToLower.Contains("batches") Or m.Name.ToLower.Contains("transfers") Or m.Name.ToLower.Contains("material")) Then
                    item.Group = GroupTraceMaterialFunctions
                ElseIf (m.Name.ToLower.Contains("manualop")) Then
                    item.Group = GroupHelpFunctions
                End If
                item.ImageKey = "Function"
                ' The tooltip is the summary text from the method's XML documentation.
                item.ToolTipText = XmlDocuProvider.GetMethodSummary(m)
            End If
        Next

    End Sub

    Private Sub ListView_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListView.SelectedIndexChanged
        ' Deselecting also raises this event with nothing selected; the editor then keeps its
        ' previous method.
        If ListView.SelectedItems.Count = 0 Then Return
        Dim m As MethodSelection = TryCast(ListView.SelectedItems(0).Tag, MethodSelection)
        ' A Tag that is not a MethodSelection gives Nothing here, which clears the editor's
        ' method.
        ReportMethodParameterEditor.Method = m?.Method
    End Sub

    Private Sub ReportMethodSelection_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The list is built once, when the form loads.
        RefreshMethodSelection()
    End Sub
End Class
