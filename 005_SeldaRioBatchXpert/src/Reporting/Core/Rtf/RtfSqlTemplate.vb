' Stores RTF report templates as rows of BDE_REPORT_TEMPLATES, keyed by the report type's full
' name and the template name. CanLoad and the date properties call RefreshMetaData, which queries
' the row once and caches whether it exists along with both dates. Load, Save and Delete update
' that cache afterwards. Load also decodes the stored bytes as ASCII into Rtf. Save picks update
' or insert from the cached existence, and Edit loads, lets an external editor change a temporary
' copy, then saves it back on a thread-pool thread.
Imports System.Data.SqlClient
Imports System.IO
Imports SeldaRio.BatchXpert.DataBase

Namespace SeldaRio.BatchXpert.Reporting.Core.Rtf
Public Class RtfSqlTemplate
    Inherits RtfTemplate
    ''' <summary>
    ''' This value is read once when the type is initialised; each instance starts with it unless a
    ''' constructor passes another connection string.
    ''' </summary>
    Private Shared DefaultSQLConnectionString As String = BDE.DefaultSQLConnectionString
    Public Property SQLConnectionString As String = DefaultSQLConnectionString
#Region "MetaData"
    Private Property MetaDataLoaded As Boolean = False
    Private Property TemplateExists As Boolean = False
    ''' <summary>
    ''' These fallback dates are returned when no row exists for the template.
    ''' </summary>
    Private _CreationDate As Date = #1/1/2012#
    Private _ModificationDate As Date = #1/1/2012#
    Public Overrides ReadOnly Property CanLoad As Boolean
        Get
            ' The query runs only the first time, because MetaDataLoaded is never reset to False
            ' once set.
            RefreshMetaData()
            Return TemplateExists
        End Get
    End Property
    Public Overrides ReadOnly Property CanSave As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property CanDelete As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property CanEdit As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property CreationDate As Date
        Get
            RefreshMetaData()
            Return _CreationDate
        End Get
    End Property

    Public Overrides ReadOnly Property ModificationDate As Date
        Get
            RefreshMetaData()
            Return _ModificationDate
        End Get
    End Property
#End Region
#Region "Constructors"
    Public Sub New(ByVal Report As Type, ByVal TemplateName As String)
        MyBase.New(Report, TemplateName)
    End Sub
    Public Sub New(ByVal Report As Type, ByVal TemplateName As String, ByVal Sql As String)
        MyBase.New(Report, TemplateName)
        SQLConnectionString = Sql
    End Sub
    Public Sub New(ByVal Report As String, ByVal TemplateName As String, ByVal Sql As String)
        MyBase.New(GetReportType(Report), TemplateName)
        SQLConnectionString = Sql
    End Sub

#End Region

#Region "IO"
    Public Overrides Sub Load()
        Dim con As New SqlClient.SqlConnection(SQLConnectionString)
        Try
            Dim SqlCommand As String = "Select TEMPLATE_DATA, MODIFY_DATE, CREATION_DATE from BDE_REPORT_TEMPLATES where REPORT = @ReportName AND TEMPLATE_ID=@TemplateName"
            Dim Cmd As New SqlCommand(SqlCommand, con)
            ' The key is the report type's full name, so the same name must be produced for reads,
            ' updates and deletes.
            Cmd.Parameters.Add("@ReportName", SqlDbType.NVarChar).Value = GetReportName(Report)
            Cmd.Parameters.Add("@TemplateName", SqlDbType.NVarChar).Value = TemplateName

            Dim Adapter As New SqlDataAdapter(Cmd)
            Dim Datatable As New DataTable
            Adapter.Fill(Datatable)

            ' Only the first row is read; any further matching rows are ignored.
            _TemplateExists = (Datatable.Rows.Count > 0)
            If Not _TemplateExists Then Return

            _CreationDate = CType(Datatable.Rows(0).Item("CREATION_DATE"), Date)
            _ModificationDate = CType(Datatable.Rows(0).Item("MODIFY_DATE"), Date)
            Dim Data As Byte() = CType(Datatable.Rows(0).Item("TEMPLATE_DATA"), Byte())
            ' The bytes are decoded as ASCII, the same encoding Save uses to write them.
            Rtf = New Forms.Rtf.RtfDocument(Text.Encoding.ASCII.GetString(Data))

        Catch ex As Exception
            Throw
        Finally
            ' MetaDataLoaded is set in Finally, so after a missing row or a failed query the later
            ' property reads do not query again and keep the last cached values.
            _MetaDataLoaded = True
            If con.State = ConnectionState.Open Then con.Close()
        End Try
    End Sub
    Private Sub RefreshMetaData()
        If MetaDataLoaded Then Return
        Dim con As New SqlClient.SqlConnection(SQLConnectionString)
        Try
            Dim SqlCommand As String = "Select MODIFY_DATE, CREATION_DATE from BDE_REPORT_TEMPLATES where REPORT = @ReportName AND TEMPLATE_ID=@TemplateName"
            Dim Cmd As New SqlCommand(SqlCommand, con)
            Cmd.Parameters.Add("@ReportName", SqlDbType.NVarChar).Value = GetReportName(Report)
            Cmd.Parameters.Add("@TemplateName", SqlDbType.NVarChar).Value = TemplateName

            Dim Adapter As New SqlDataAdapter(Cmd)
            Dim Datatable As New DataTable
            Adapter.Fill(Datatable)

            _TemplateExists = (Datatable.Rows.Count > 0)
            If Not _TemplateExists Then Return

            _CreationDate = CType(Datatable.Rows(0).Item("CREATION_DATE"), Date)
            _ModificationDate = CType(Datatable.Rows(0).Item("MODIFY_DATE"), Date)

        Catch ex As Exception
            Throw
        Finally
            _MetaDataLoaded = True
            If con.State = ConnectionState.Open Then con.Close()
        End Try
    End Sub

    Public Overrides Sub Save()
        Dim Con As New SqlClient.SqlConnection(SQLConnectionString)
        Try
            ' Rtf must already hold a document, because its text is what gets written, encoded as
            ' ASCII.
            Dim BData As Byte() = System.Text.Encoding.ASCII.GetBytes(Rtf.Rtf)
            Dim SqlCommand As String
            ' This uses the cached existence check, which Save updates after it writes.
            If CanLoad Then
                SqlCommand = "Update BDE_REPORT_TEMPLATES Set TEMPLATE_DATA = @Data, DISPLAY_NAME = @DislplayName, MODIFY_DATE = @Date where REPORT = @ReportName AND TEMPLATE_ID = @TemplateName"
            Else
                ' This is a positional insert, so the table's column order must be report,
                ' template id, display name, data, then the two date columns, which both receive
                ' the same timestamp.
                SqlCommand = "Insert into BDE_REPORT_TEMPLATES Values (@ReportName, @TemplateName, @DislplayName,@Data,@Date,@Date)"
            End If

            Dim Cmd As New SqlCommand(SqlCommand, Con)
            Cmd.Parameters.Add("@ReportName", SqlDbType.NVarChar).Value = GetReportName(Report)
            Cmd.Parameters.Add("@TemplateName", SqlDbType.NVarChar).Value = TemplateName
            Cmd.Parameters.Add("@DislplayName", SqlDbType.NVarChar).Value = DislplayName
            Cmd.Parameters.Add("@Data", SqlDbType.Binary).Value = BData
            ' Now is local time. On update only MODIFY_DATE changes, and the cached
            ' _ModificationDate is left as it was.
            Cmd.Parameters.Add("@Date", SqlDbType.DateTime).Value = Now
            Con.Open()
            Cmd.ExecuteNonQuery()
            ' After a successful write the next Save on this instance updates the row instead of
            ' inserting a duplicate.
            _TemplateExists = True
        Catch ex As Exception
            Throw
        Finally
            If Con.State = ConnectionState.Open Then Con.Close()
        End Try
    End Sub

    Public Overrides Sub Delete()
        Dim Con As New SqlClient.SqlConnection(SQLConnectionString)
        Try
            Dim SqlCommand As String = "Delete from BDE_REPORT_TEMPLATES where REPORT = @ReportName AND TEMPLATE_ID = @TemplateName"
            Dim Cmd As New SqlCommand(SqlCommand, Con)
            Cmd.Parameters.Add("@ReportName", SqlDbType.NVarChar).Value = GetReportName(Report)
            Cmd.Parameters.Add("@TemplateName", SqlDbType.NVarChar).Value = TemplateName
            Con.Open()
            Cmd.ExecuteNonQuery()
            ' Marking the metadata as loaded with no template makes CanLoad False without another
            ' query, so a following Save inserts.
            _TemplateExists = False
            _MetaDataLoaded = True
        Catch ex As Exception
            Throw
        Finally
            If Con.State = ConnectionState.Open Then Con.Close()
        End Try
    End Sub

    Public Overrides Sub Edit()
        ' Edit returns at once; failures inside the work item are only traced and never reach the
        ' caller.
        System.Threading.ThreadPool.QueueUserWorkItem(AddressOf AsyncEdit)
    End Sub

    Private Sub AsyncEdit()
        ' GetTempFileName creates an empty file. The ".rtf" name beside it lets the shell choose
        ' the RTF handler, and both files are removed in Finally.
        Dim BaseTempFile As String = Path.GetTempFileName
        Dim TempFile As New FileInfo(BaseTempFile & ".rtf")
        Try
            ' Reloading first means the editor starts from the stored content; if no row exists,
            ' Rtf keeps its current document.
            Load()
            FileIO.FileSystem.WriteAllText(TempFile.FullName, Rtf.Rtf, False, System.Text.Encoding.ASCII)
            Dim Wd As Process = System.Diagnostics.Process.Start(TempFile.FullName)
            ' Blocks until the editor closes. An editor that is already running takes the file in its
            ' own instance and no process comes back, and a launcher may end at once: while the file
            ' is still unchanged, a message waits until the user has edited and saved it. The file is
            ' then read back and saved.
            If Wd IsNot Nothing Then Wd.WaitForExit()
            If FileIO.FileSystem.ReadAllText(TempFile.FullName, System.Text.Encoding.ASCII) = Rtf.Rtf Then
                MsgBox("Close this message once the template is edited and saved.", MsgBoxStyle.MsgBoxSetForeground)
            End If
            ' The edited file is read back as ASCII, matching how it was written.
            Rtf = New Forms.Rtf.RtfDocument(FileIO.FileSystem.ReadAllText(TempFile.FullName, System.Text.Encoding.ASCII))
            Save()
        Catch ex As Exception
            System.Diagnostics.Trace.TraceError(ex.ToString())
        Finally
            If TempFile.Exists Then TempFile.Delete()
            If File.Exists(BaseTempFile) Then File.Delete(BaseTempFile)
        End Try
    End Sub
#End Region

#Region "Shared"
    Private Shared Function GetReportName(ByVal ReportType As Type) As String
        Return ReportType.FullName
    End Function
    Private Shared Function GetReportType(ByVal ReportName As String) As Type
        ' The lookup ignores case and returns Nothing instead of throwing when the name cannot be
        ' resolved, since throwOnError is False.
        Return Type.GetType(ReportName, False, True)
    End Function
#End Region
End Class
End Namespace
