Imports System.Reflection
Imports SeldaRio.Forms
Imports SeldaRio.Forms.Rtf
Imports System.IO

Namespace SeldaRio.BatchXpert.Reporting.Core.Rtf
''' <summary>
''' The Base Class for customizable Rtf Templates
''' </summary>
''' <remarks></remarks>
Public MustInherit Class RtfTemplate
    Inherits ReportTemplateBase
    Public Property Rtf As RtfDocument

    Public Sub New(ByVal Report As Type, ByVal TemplateName As String)
        MyBase.New(Report, TemplateName)
    End Sub
End Class

''' <summary>
''' A TeplateProvider to load retrieve Rtf Templates based on the System Type and the template Name
''' </summary>
''' <remarks></remarks>
Public Class RtfTemplateProvider
    ''' <summary>
    ''' Returns the default Template. 
    ''' The Default Template is always loadable and is guaranteed to return a valid Rtf File
    ''' </summary>
    ''' <param name="report">The Origin SeldaRio.BatchXpert.Reports.ReportClass</param>
    ''' <param name="TemplateName">The name of the template</param>
    ''' <returns>An RtfTemplate Object. CanLoad is garantied to return TRUE.</returns>
    '''<remarks></remarks>
    Public Shared Function GetDefaultTemplate(ByVal report As Type, ByVal TemplateName As String) As RtfTemplate
        ' This skips the file and database lookups, so customised copies are ignored here.
        Return New RtfResourceTemplate(report, TemplateName)
    End Function

    ''' <summary>
    ''' Returns the Loadable Template with one of the following styles:
    ''' A File Based Template if the Template File exists
    ''' A Sql Based Template if the Loadable template is stored in the Configured Report DataBase
    ''' Otherwise a local Resource based File. The resource based template is always loadable
    ''' </summary>
    ''' <param name="report">The Origin SeldaRio.BatchXpert.Reports.ReportClass</param>
    ''' <param name="TemplateName">The name of the template</param>
    ''' <returns>A RtfTemplateObject. CanLoad is garantied to return TRUE.</returns>
    ''' <remarks></remarks>
    Public Shared Function GetTemplate(ByVal report As Type, ByVal TemplateName As String) As RtfTemplate

        ' The order sets precedence. A file on disk overrides a database copy, which overrides the
        ' built-in resource. If the database query throws, the exception propagates and the
        ' resource fallback is not reached.
        Dim Template As RtfTemplate
        Template = New RtfFileTemplate(report, TemplateName)
        If Template.CanLoad Then Return Template
        Template = New RtfSqlTemplate(report, TemplateName)
        If Template.CanLoad Then Return Template
        Return New RtfResourceTemplate(report, TemplateName)

    End Function
End Class

''' <summary>
''' Default Templates if not present on the disk
''' </summary>
''' <remarks></remarks>
Public Class RtfResourceTemplate
    Inherits RtfTemplate

    Public Property ResourceName As String

    Public Overrides ReadOnly Property CanLoad As Boolean
        Get
            ' Only the assembly containing this class is searched. Templates embedded in other
            ' assemblies are not found.
            Dim Resources As String() = Assembly.GetExecutingAssembly.GetManifestResourceNames
            For Each Resource In Resources
                If Resource = _ResourceName Then Return True
            Next
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property ModificationDate As Date
        Get
            ' Both dates return the same fixed value, because an embedded resource has no file
            ' times.
            Return CreationDate
        End Get
    End Property

    Public Overrides ReadOnly Property CreationDate As Date
        Get
            Return #1/1/2012#
        End Get
    End Property

    Public Sub New(ByVal Report As Type, ByVal TemplateName As String)
        ' The resource name is the report type's namespace plus the template name. For example, a
        ' report in namespace A.B with template "Default" looks for "A.B.Default.rtf".
        Me.New(Report, TemplateName, String.Concat(Report.Namespace, ".", TemplateName, ".rtf"))
    End Sub

    Public Sub New(ByVal Report As Type, ByVal TemplateName As String, ByVal ResourceName As String)
        MyBase.New(Report, TemplateName)
        _ResourceName = ResourceName
    End Sub

    Public Overrides Sub Load()
        Dim asm As Assembly = Assembly.GetExecutingAssembly
        Using sr As New StreamReader(asm.GetManifestResourceStream(_ResourceName))
            Rtf = New RtfDocument(sr.ReadToEnd)
        End Using
    End Sub

    Private Shared Function GetReportSubDir(ByVal ReportType As Type) As String
        If ReportType.Name = GetType(BatchReport.RtfBatchReport).Name Then
            Return "BatchReport"
        ElseIf ReportType.Name = GetType(ManualOperations.RtfManOpReport).Name Then
            Return "ManOpReport"
        ElseIf ReportType.Name = GetType(BatchSummary.RtfBatchSummaryReport).Name Then
            Return "BatchSummary"
        End If
        Return ReportType.Name
    End Function
End Class


''' <summary>
''' A File Based Rtf Report Template
''' </summary>
''' <remarks></remarks>
Public Class RtfFileTemplate
    Inherits RtfTemplate
    Private Const DefaultFileExtension As String = ".rtf"

    Public Property FileName As FileInfo
    Public Shared ReadOnly Property TemplateDiskPath As String
        Get
            Return Environment.BxInstallation.GetFilebasedReportTemplatePath()
        End Get
    End Property

    Public Overrides ReadOnly Property CanLoad As Boolean
        Get
            Return _FileName.Exists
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
            Return FileName.CreationTime
        End Get
    End Property

    Public Overrides ReadOnly Property ModificationDate As Date
        Get
            Return FileName.LastWriteTime
        End Get
    End Property

    Public Sub New(ByVal Report As Type, ByVal TemplateName As String)
        ' The path is TemplateDiskPath, then the report sub folder, then the template name. No
        ' separator is added after TemplateDiskPath, so it has to end in a backslash. Example:
        ' "<TemplateDiskPath>BatchReport\Default.rtf".
        Me.New(Report, TemplateName, FileName:=String.Concat(TemplateDiskPath, GetReportSubDir(Report), "\", TemplateName, DefaultFileExtension))
    End Sub

    Public Sub New(ByVal Report As String, ByVal TemplateName As String)
        ' The name goes through GetReportType first. Aliases such as "ManOp" end up in the
        ' "ManOpReport" folder, and unknown names end up in "RtfReport".
        Me.New(GetReportType(Report), TemplateName, FileName:=String.Concat(TemplateDiskPath, GetReportSubDir(GetReportType(Report)), "\", TemplateName, DefaultFileExtension))
    End Sub

    Public Sub New(ByVal Report As Type, ByVal TemplateName As String, ByVal FileName As FileInfo)
        MyBase.New(Report, TemplateName)
        _FileName = FileName
    End Sub

    Public Sub New(ByVal Report As Type, ByVal TemplateName As String, ByVal FileName As String)
        Me.New(Report, TemplateName, New FileInfo(FileName))
    End Sub

    Public Overrides Sub Load()
        Rtf = New RtfDocument(FileIO.FileSystem.ReadAllText(FileName.FullName))
    End Sub

    Public Overrides Sub Save()
        ' Creates the report sub folder on the first save of a new template.
        If Not FileName.Directory.Exists Then FileIO.FileSystem.CreateDirectory(FileIO.FileSystem.GetParentPath(FileName.FullName))
        ' This overwrites any existing file. The text is written as ASCII, the same encoding the
        ' database template uses for its bytes.
        FileIO.FileSystem.WriteAllText(FileName.FullName, Rtf.Rtf, False, System.Text.Encoding.ASCII)
    End Sub

    Public Overrides Sub Delete()
        _FileName.Delete()
    End Sub

    Public Overrides Sub Edit()
        ' Opens the file with the application associated with .rtf and returns at once. The edited
        ' file is not read back into Rtf.
        Process.Start(FileName.FullName)
    End Sub

    ''' <summary>
    ''' This matches on the simple type name only, so any type with the same Name shares the folder.
    ''' Every other type uses its own Name as the folder.
    ''' </summary>
    Public Shared Function GetReportSubDir(ByVal ReportType As Type) As String
        If ReportType.Name = GetType(BatchReport.RtfBatchReport).Name Then
            Return "BatchReport"
        ElseIf ReportType.Name = GetType(ManualOperations.RtfManOpReport).Name Then
            Return "ManOpReport"
        ElseIf ReportType.Name = GetType(BatchSummary.RtfBatchSummaryReport).Name Then
            Return "BatchSummary"
        ElseIf ReportType.Name = GetType(RecipeReport.RtfRecipeReport).Name Then
            Return "RecipeReport"
        ElseIf ReportType.Name = GetType(BatchTrace.RtfBatchTraceReport).Name Then
            Return "BatchTrace"
        End If
        Return ReportType.Name
    End Function

    Public Shared Function GetReportType(ByVal ReportName As String) As Type
        If ReportName = "BatchReport" Then
            Return GetType(BatchReport.RtfBatchReport)
        ElseIf ReportName = "ManOpReport" Then
            Return GetType(ManualOperations.RtfManOpReport)
        ElseIf ReportName = "ManOp" Then
            Return GetType(ManualOperations.RtfManOpReport)
        ElseIf ReportName = "ManualOperations" Then
            Return GetType(ManualOperations.RtfManOpReport)
        ElseIf ReportName = "BatchSummary" Then
            Return GetType(BatchSummary.RtfBatchSummaryReport)
        ElseIf ReportName = "RtfRecipeReport" Then
            Return GetType(RecipeReport.RtfRecipeReport)
        ElseIf ReportName = "RecipeReport" Then
            Return GetType(RecipeReport.RtfRecipeReport)
        ElseIf ReportName = "BatchTrace" Then
            Return GetType(BatchTrace.RtfBatchTraceReport)
        End If
        ' Any unrecognised name falls back to the generic RtfReport type rather than failing.
        Return GetType(Core.Rtf.RtfReport)
    End Function

End Class
End Namespace
