' A Windows Forms dialog that shows RTF report templates from two stores side by side: a SQL
' database reached through a connection string, and files. It lets the user copy, edit, delete and
' create templates in either store. Loading the form or pressing refresh rebuilds both list views
' from their template explorers, groups the items by report type name and keeps each template
' object in the item's Tag. Upload and download load a selected template and write it into the
' other store under the same report and template name, asking before an overwrite, then refresh
' only the target list. Every event handler passes exceptions to an exception dialog.
Imports SeldaRio.BatchXpert.Reporting.Core.Rtf
Imports SeldaRio.BatchXpert.Reporting.Tools
Imports SeldaRio.BatchXpert.Reporting.BatchSummary
Imports SeldaRio.BatchXpert.Reporting.BatchReport
Imports SeldaRio.BatchXpert.Reporting.ManualOperations
Imports SeldaRio.BatchXpert.DataBase
Imports SeldaRio.BatchXpert.Reporting.RecipeReport

Namespace SeldaRio.BatchXpert.Reporting.Dialogs
Public Class PrintTemplateDialog

    ''' <summary>
    ''' Read by the SQL explorer on each refresh and by every RtfSqlTemplate built during upload, so
    ''' a change takes effect on the next refresh or upload.
    ''' </summary>
    Public Property SQLConnectionString As String
    ''' <summary>
    ''' When True, DoAutoHideTemplates may hide the SQL group box and resize the form after each
    ''' refresh; when False, layout is left as designed.
    ''' </summary>
    Public Property AutoHideTemplates As Boolean = True

    ''' <summary>
    ''' Passed unchanged to both explorers' GetTemplates and to DefaultTemplateDialog; nothing else
    ''' in this class reads it.
    ''' </summary>
    Public Property ReportFilter As Type = Nothing

    ''' <summary>
    ''' Placeholder shown instead of the SQL list when it is empty; it is Nothing whenever the list
    ''' has items, so a non-Nothing value means the placeholder is installed.
    ''' </summary>
    Private SQLLabel As TextBox
    Private FileLabel As TextBox

    ''' <summary>
    ''' Only stores the connection string, so no database access happens until the form loads.
    ''' </summary>
    Public Sub New(sql As String)

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        SQLConnectionString = sql
    End Sub

    Public Sub New()
        ' Delegates to the other constructor with the default connection string from BDE.
        Me.New(BDE.DefaultSQLConnectionString)
    End Sub

    ''' <summary>
    ''' Shows the exception modally and returns; work finished before the failure, such as templates
    ''' already uploaded in a loop, stays done.
    ''' </summary>
    Private Sub ErrorHandling(ex As Exception)
        Dim dlg As New SeldaRio.Forms.ExceptionDialog(ex)
        dlg.ShowDialog()
    End Sub


    ''' <summary>
    ''' The form width is the sum of the visible boxes' widths plus the actions box. For example, 0
    ''' file templates and 3 SQL templates show only the SQL box, with width = SQL box + actions
    ''' box. The file box stays visible whenever the SQL list is empty, so the actions box is never
    ''' shown alone.
    ''' </summary>
    Public Sub DoAutoHideTemplates()
        If AutoHideTemplates Then
            ' The first two branches give the same result: with no SQL templates only the file box
            ' is shown, whatever the file count.
            If ListViewFile.Items.Count = 0 AndAlso ListViewSQL.Items.Count = 0 Then
                Me.GroupBoxSQL.Visible = False
                Me.GroupBoxFile.Visible = True
                Me.Width = Me.GroupBoxFile.Width + GroupBoxActions.Width
            ElseIf ListViewFile.Items.Count <> 0 AndAlso ListViewSQL.Items.Count = 0 Then
                Me.GroupBoxSQL.Visible = False
                Me.GroupBoxFile.Visible = True
                Me.Width = Me.GroupBoxFile.Width + GroupBoxActions.Width
            ElseIf ListViewFile.Items.Count = 0 AndAlso ListViewSQL.Items.Count <> 0 Then
                Me.GroupBoxSQL.Visible = True
                Me.GroupBoxFile.Visible = False
                Me.Width = Me.GroupBoxSQL.Width + GroupBoxActions.Width
            ElseIf ListViewFile.Items.Count <> 0 AndAlso ListViewSQL.Items.Count <> 0 Then
                Me.GroupBoxSQL.Visible = True
                Me.GroupBoxFile.Visible = True
                Me.Width = Me.GroupBoxSQL.Width + GroupBoxFile.Width + GroupBoxActions.Width
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the SQL list from scratch, so items of deleted or renamed templates never linger
    ''' between refreshes.
    ''' </summary>
    Private Sub RefreshSQLTemplates()
        ListViewSQL.Groups.Clear()
        ListViewSQL.Items.Clear()
        Dim sqltemplates As New RtfSqlTemplateExplorer(SQLConnectionString)
        Dim groupnames As New List(Of String)
        ' groupnames records which groups already exist, so each report type name gets one group;
        ' later items find it by key.
        For Each template As RtfTemplate In sqltemplates.GetTemplates(ReportFilter)
            Dim lvi = CreateLVI(template)
            ListViewSQL.Items.Add(lvi)

            ' The group's key and header are both the report type name, so the lookup by key
            ' returns the group created for the first template of that report.
            If groupnames.Contains(template.Report.Name) Then
                lvi.Group = ListViewSQL.Groups(template.Report.Name)
            Else
                Dim grp As New ListViewGroup(template.Report.Name, template.Report.Name)
                ListViewSQL.Groups.Add(grp)
                groupnames.Add(template.Report.Name)
                lvi.Group = grp
            End If
        Next

        ' Called once the list is complete, because the layout depends on the final item count of
        ' both lists.
        DoAutoHideTemplates()

        If ListViewSQL.Items.Count = 0 Then
            ' The placeholder is created only once; a repeated refresh that still finds nothing
            ' keeps the existing one instead of adding a second.
            If SQLLabel Is Nothing Then
                SQLLabel = New TextBox
                SQLLabel.Text = NoTemplatesText.ToString
                GroupBoxSQL.Controls.Add(SQLLabel)
                SQLLabel.Visible = True
                SQLLabel.Top = 50
                SQLLabel.Left = 10
                SQLLabel.Width = 500
                SQLLabel.Height = 500
                SQLLabel.AutoSize = True
                SQLLabel.Multiline = True
                SQLLabel.ReadOnly = True
                ' Kein sichtbarer Rand
                SQLLabel.BorderStyle = BorderStyle.None
                ListViewSQL.Visible = False
            End If
        Else
            ' When templates appear again, the placeholder is removed and the field cleared, so a
            ' later empty refresh creates a fresh one.
            If SQLLabel IsNot Nothing Then
                GroupBoxSQL.Controls.Remove(SQLLabel)
                SQLLabel = Nothing
            End If
            ListViewSQL.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Mirrors RefreshSQLTemplates for file templates; this explorer is built without a connection
    ''' string.
    ''' </summary>
    Private Sub RefreshFileTemplates()
        ListViewFile.Groups.Clear()
        ListViewFile.Items.Clear()
        Dim filetemplates As New RtfFileTemplateExplorer
        Dim groupnames As New List(Of String)
        For Each template As RtfTemplate In filetemplates.GetTemplates(ReportFilter)
            Dim lvi = CreateLVI(template)
            ListViewFile.Items.Add(lvi)

            If groupnames.Contains(template.Report.Name) Then
                lvi.Group = ListViewFile.Groups(template.Report.Name)
            Else
                Dim grp As New ListViewGroup(template.Report.Name, template.Report.Name)
                ListViewFile.Groups.Add(grp)
                groupnames.Add(template.Report.Name)
                lvi.Group = grp
            End If
        Next

        DoAutoHideTemplates()

        If ListViewFile.Items.Count = 0 Then
            If FileLabel Is Nothing Then
                FileLabel = New TextBox
                FileLabel.Text = NoTemplatesText.ToString
                GroupBoxFile.Controls.Add(FileLabel)
                FileLabel.Visible = True
                FileLabel.Top = 50
                FileLabel.Left = 10
                FileLabel.Width = 500
                FileLabel.Height = 500
                FileLabel.AutoSize = True
                FileLabel.Multiline = True
                FileLabel.ReadOnly = True
                ' Kein sichtbarer Rand
                FileLabel.BorderStyle = BorderStyle.None
                ListViewFile.Visible = False
            End If
        Else
            If FileLabel IsNot Nothing Then
                GroupBoxFile.Controls.Remove(FileLabel)
                FileLabel = Nothing
            End If
            ListViewFile.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Select Case compares Type objects by equality, so only these exact types match; any other
    ''' type, including a subclass, gets "Generic".
    ''' </summary>
    Private Function GetImageKey(report As Type) As String
        Select Case report
            Case GetType(RtfBatchReport)
                Return "BatchReport"
            Case GetType(RtfManOpReport)
                Return "ManualOperations"
            Case GetType(RtfBatchSummaryReport)
                Return "BatchSummary"
            Case GetType(RtfRecipeReport)
                Return "Recipe"
            Case Else
                Return "Generic"
        End Select
    End Function

    ''' <summary>
    ''' Columns are report name, template name, display name, modification date and creation date.
    ''' The Tag keeps the template so handlers can get it back with TryCast.
    ''' </summary>
    Private Function CreateLVI(Template As RtfTemplate) As ListViewItem
        Dim lvi As New ListViewItem(Template.Report.Name)
        lvi.SubItems.Add(Template.TemplateName)
        lvi.SubItems.Add(Template.DislplayName)
        ' CStr formats the dates with the current culture, so the text differs between locales.
        lvi.SubItems.Add(CStr(Template.ModificationDate))
        lvi.SubItems.Add(CStr(Template.CreationDate))
        lvi.Tag = Template
        lvi.ImageKey = GetImageKey(Template.Report)
        Return lvi
    End Function

    ''' <summary>
    ''' Load fills Rtf from the source store first; otherwise an empty or stale Rtf would be copied
    ''' into the new SQL template.
    ''' </summary>
    Private Sub UploadTemplateToServer(template As RtfTemplate)
        template.Load()
        Dim st As New RtfSqlTemplate(template.Report, template.TemplateName, SQLConnectionString)
        st.Rtf = template.Rtf
        ' CanLoad acts as an existence check. If the target cannot be loaded, it is saved without
        ' asking. Otherwise only a Yes answer saves, because a YesNo box returns Yes or No and No
        ' skips the save.
        If Not st.CanLoad OrElse MsgBox(OverwriteTemplatesText.ToString(st.DislplayName), MsgBoxStyle.YesNo) <> MsgBoxResult.No Then
            st.Save()
        End If
    End Sub

    ''' <summary>
    ''' Same copy rule as UploadTemplateToServer, but the target is a file template with the same
    ''' report and template name.
    ''' </summary>
    Private Sub SaveTemplateToFile(template As RtfTemplate)
        template.Load()
        Dim ft As New RtfFileTemplate(template.Report, template.TemplateName)
        ft.Rtf = template.Rtf
        If Not ft.CanLoad OrElse MsgBox(OverwriteTemplatesText.ToString(ft.DislplayName), MsgBoxStyle.YesNo) <> MsgBoxResult.No Then
            ft.Save()
        End If
    End Sub

    ''' <summary>
    ''' SQL is refreshed first; if it throws, the file list is not refreshed in this click.
    ''' </summary>
    Private Sub ButtonRefresh_Click(sender As Object, e As EventArgs) Handles ButtonRefresh.Click
        Try
            RefreshSQLTemplates()
            RefreshFileTemplates()
        Catch ex As Exception
            ErrorHandling(ex)
        End Try
    End Sub

    Private Sub ButtonDownload_Click(sender As Object, e As EventArgs) Handles ButtonDownload.Click
        Try
            ' Only items whose Tag is an RtfSqlTemplate are copied; the file list is refreshed
            ' once after the whole loop, not per item.
            For Each lvi As ListViewItem In ListViewSQL.SelectedItems
                Dim template = TryCast(lvi.Tag, RtfSqlTemplate)
                If template IsNot Nothing Then
                    SaveTemplateToFile(template)

                End If
            Next
            RefreshFileTemplates()
        Catch ex As Exception
            ErrorHandling(ex)
        End Try
    End Sub

    Private Sub ButtonUpload_Click(sender As Object, e As EventArgs) Handles ButtonUpload.Click
        Try
            ' Mirror of download: selected file templates are copied to the server, then only the
            ' SQL list is rebuilt.
            For Each lvi As ListViewItem In ListViewFile.SelectedItems
                Dim template = TryCast(lvi.Tag, RtfFileTemplate)
                If template IsNot Nothing Then
                    UploadTemplateToServer(template)

                End If
            Next
            RefreshSQLTemplates()
        Catch ex As Exception
            ErrorHandling(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Files are listed before SQL, so if the database cannot be reached the file list is already
    ''' filled when the error dialog appears.
    ''' </summary>
    Private Sub Main_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            RefreshFileTemplates()
            RefreshSQLTemplates()
        Catch ex As Exception
            ErrorHandling(ex)
        End Try



    End Sub

    Private Sub ToolStripButtonEditSQL_Click(sender As Object, e As EventArgs) Handles ToolStripButtonEditSQL.Click
        Try
            ' Only the first selected item is edited, even when several are selected.
            If ListViewSQL.SelectedItems.Count > 0 Then
                Dim template = TryCast(ListViewSQL.SelectedItems(0).Tag, RtfSqlTemplate)
                If template IsNot Nothing Then
                    template.Edit()
                End If
            End If
        Catch ex As Exception
            ErrorHandling(ex)
        End Try

    End Sub


    Private Sub ToolStripButtonDeleteSQL_Click(sender As Object, e As EventArgs) Handles ToolStripButtonDeleteSQL.Click
        Try
            ' One confirmation covers all selected items; answering No deletes nothing and skips
            ' the refresh.
            If MsgBox(DeleteTemplateWarningMessage.ToString, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                For Each lvi As ListViewItem In ListViewSQL.SelectedItems
                    Dim template = TryCast(lvi.Tag, RtfSqlTemplate)
                    If template IsNot Nothing Then
                        template.Delete()

                    End If
                Next
                RefreshSQLTemplates()
            End If
        Catch ex As Exception
            ErrorHandling(ex)
        End Try

    End Sub


    Private Sub ToolStripButtonEditFile_Click(sender As Object, e As EventArgs) Handles ToolStripButtonEditFile.Click
        Try
            If ListViewFile.SelectedItems.Count > 0 Then
                Dim template = TryCast(ListViewFile.SelectedItems(0).Tag, RtfFileTemplate)
                If template IsNot Nothing Then
                    template.Edit()
                End If
            End If
        Catch ex As Exception
            ErrorHandling(ex)
        End Try

    End Sub

    Private Sub ToolStripButtonDeleteFile_Click(sender As Object, e As EventArgs) Handles ToolStripButtonDeleteFile.Click
        Try
            If MsgBox(DeleteTemplateWarningMessage.ToString, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                For Each lvi As ListViewItem In ListViewFile.SelectedItems
                    Dim template = TryCast(lvi.Tag, RtfFileTemplate)
                    If template IsNot Nothing Then
                        template.Delete()

                    End If
                Next
                RefreshFileTemplates()
            End If
        Catch ex As Exception
            ErrorHandling(ex)
        End Try

    End Sub

    Private Sub ToolStripButtoNewSQLTemplate_Click(sender As Object, e As EventArgs) Handles ToolStripButtoNewSQLTemplate.Click
        Try
            ' The default-template choice is limited by ReportFilter; the SQL list is refreshed
            ' even when the dialog is cancelled.
            Dim dlg As New DefaultTemplateDialog(ReportFilter)
            If dlg.ShowDialog(Me) = DialogResult.OK Then
                For Each template As RtfTemplate In dlg.SelectedTemplates
                    UploadTemplateToServer(template)
                Next
            End If
            RefreshSQLTemplates()
        Catch ex As Exception
            ErrorHandling(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Same as creating SQL templates, but the chosen defaults are saved as files and the file list
    ''' is refreshed.
    ''' </summary>
    Private Sub ToolStripButtonNewFileTemplate_Click(sender As Object, e As EventArgs) Handles ToolStripButtonNewFileTemplate.Click
        Try
            Dim dlg As New DefaultTemplateDialog(ReportFilter)
            If dlg.ShowDialog(Me) = DialogResult.OK Then
                For Each template As RtfTemplate In dlg.SelectedTemplates
                    SaveTemplateToFile(template)
                Next
            End If
            RefreshFileTemplates()
        Catch ex As Exception
            ErrorHandling(ex)
        End Try

    End Sub

    Private Sub ListViewFile_DoubleClick(sender As Object, e As EventArgs) Handles ListViewFile.DoubleClick
        Try
            If ListViewFile.SelectedItems.Count > 0 Then
                ' The cast is to the base RtfTemplate, so a double-click edits whatever template
                ' the item holds, unlike the toolbar edit, which needs the exact file or SQL
                ' subtype.
                Dim template = TryCast(ListViewFile.SelectedItems(0).Tag, RtfTemplate)
                If template IsNot Nothing Then
                    template.Edit()
                End If
            End If
        Catch ex As Exception
            ErrorHandling(ex)
        End Try
    End Sub

    Private Sub ListViewSQL_DoubleClick(sender As Object, e As EventArgs) Handles ListViewSQL.DoubleClick
        Try
            If ListViewSQL.SelectedItems.Count > 0 Then
                ' Same base-type cast as the file list's double-click handler.
                Dim template = TryCast(ListViewSQL.SelectedItems(0).Tag, RtfTemplate)
                If template IsNot Nothing Then
                    template.Edit()
                End If
            End If
        Catch ex As Exception
            ErrorHandling(ex)
        End Try
    End Sub
End Class
End Namespace
