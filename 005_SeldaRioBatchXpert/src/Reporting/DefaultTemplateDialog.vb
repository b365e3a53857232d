' Lets the user pick RTF templates from those RtfResourceTemplateExplorer finds, shown in a list
' view grouped by report name. An optional report type given at construction limits the list, and
' the Load event fills it. Each item carries its template in Tag. Both buttons copy the selected
' items into SelectedTemplates before closing.
Namespace SeldaRio.BatchXpert.Reporting
Public Class DefaultTemplateDialog
    Private _Report As Type
    Private _SelectedTemplates As New List(Of Core.Rtf.RtfTemplate)
    Public ReadOnly Property SelectedTemplates As IEnumerable(Of Core.Rtf.RtfTemplate)
        Get
            Return _SelectedTemplates
        End Get
    End Property

    ''' <summary>
    ''' Passing Nothing as the report type makes the list show templates of every report type.
    ''' </summary>
    Public Sub New()
        Me.New(Nothing)
    End Sub
    Public Sub New(report As Type)
        InitializeComponent()
        _Report = report
    End Sub
    ''' <summary>
    ''' Failures during loading are shown in a dialog instead of being passed on. Items added before
    ''' the failure stay in the list.
    ''' </summary>
    Private Sub ErrorHandling(ex As Exception)
        Dim exDia As New Forms.ExceptionDialog(ex)
        exDia.ShowDialog()
    End Sub
    Private Sub RefreshListView()
        ListView.Items.Clear()
        Dim ree As New Tools.RtfResourceTemplateExplorer
        ' groups records which report names already have a ListViewGroup, so each name gets only
        ' one group. The group's key is the report name, which the lookup by name on the next
        ' lines relies on.
        Dim groups As New List(Of String)
        For Each template In ree.GetTemplates(_Report)
            Dim LVI As ListViewItem = CreateLVI(template)
            ListView.Items.Add(LVI)
            If groups.Contains(template.Report.Name) Then
                LVI.Group = ListView.Groups(template.Report.Name)
            Else
                Dim group As New ListViewGroup(template.Report.Name, template.Report.Name)
                ListView.Groups.Add(group)
                groups.Add(template.Report.Name)
                LVI.Group = group
            End If
        Next

    End Sub
    ''' <summary>
    ''' Matching is by exact type, so a subclass of any of these report types gets "Generic".
    ''' </summary>
    Private Function GetImageKey(report As Type) As String
        Select Case report
            Case GetType(BatchReport.RtfBatchReport)
                Return "BatchReport"
            Case GetType(ManualOperations.RtfManOpReport)
                Return "ManualOperations"
            Case GetType(BatchSummary.RtfBatchSummaryReport)
                Return "BatchSummary"
            Case GetType(RecipeReport.RtfRecipeReport)
                Return "Recipe"
            Case Else
                Return "Generic"
        End Select
    End Function
    ''' <summary>
    ''' Columns in order are report name, template name, display name, modification date and
    ''' creation date. CStr formats the dates by the current culture.
    ''' </summary>
    Private Function CreateLVI(Template As Core.Rtf.RtfTemplate) As ListViewItem
        Dim LVI As New ListViewItem(Template.Report.Name)
        LVI.SubItems.Add(Template.TemplateName)
        LVI.SubItems.Add(Template.DislplayName)
        LVI.SubItems.Add(CStr(Template.ModificationDate))
        LVI.SubItems.Add(CStr(Template.CreationDate))
        LVI.Tag = Template
        LVI.ImageKey = GetImageKey(Template.Report)
        Return LVI
    End Function
    Private Sub DefaultTemplateDialog_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            RefreshListView()
        Catch ex As Exception
            ErrorHandling(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Cancel copies the selection just as OK does, so callers must read DialogResult to tell the
    ''' two apart.
    ''' </summary>
    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
        DialogResult = DialogResult.Cancel
        _SelectedTemplates.Clear()
        For Each item As ListViewItem In ListView.SelectedItems
            _SelectedTemplates.Add(item.Tag)
        Next
        Me.Close()
    End Sub

    Private Sub ButtonOK_Click(sender As Object, e As EventArgs) Handles ButtonOK.Click
        DialogResult = DialogResult.OK
        _SelectedTemplates.Clear()
        For Each item As ListViewItem In ListView.SelectedItems
            _SelectedTemplates.Add(item.Tag)
        Next
        Me.Close()
    End Sub
End Class
End Namespace
