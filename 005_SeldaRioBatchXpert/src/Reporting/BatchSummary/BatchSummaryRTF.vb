' Builds batch summary RTF reports from a single caller-chosen template and locates template files
' on disk. Lookup uses the folder layout BatchSummary\<area>\<program> under
' RtfFileTemplate.TemplateDiskPath, and the area folder one level up holds templates shared by
' that area's programs. The provider returns matching templates for a batch, enumerates every
' program-specific template with its parsed area and program numbers, and supplies built-in
' resource defaults. RtfBatchSummaryTemplate carries those numbers and shows a readable name taken
' from the batch configuration.
Imports SeldaRio.BatchXpert.Reporting.Core.Rtf

Namespace SeldaRio.BatchXpert.Reporting.BatchSummary
Public Class RtfBatchSummaryReport
	Inherits Core.Rtf.RtfReport

	Private _Batch As DataBase.BatchReport.Batch
	Private _Template As RtfTemplate

	''' <summary>
	''' Both arguments are required. The template is not loaded here but at the start of
	''' DoRendering.
	''' </summary>
	Public Sub New(ByVal Batch As DataBase.BatchReport.Batch, ByVal Template As RtfTemplate)
		MyBase.New("BatchSummary")
		If Batch Is Nothing Then Throw New ArgumentNullException("Batch")
		If Template Is Nothing Then Throw New ArgumentNullException("Template")
		_Batch = Batch
		_Template = Template
		Me.ReportTitle = "Batch Summary" & CStr(_Batch.BatchNo) & "-" & _Batch.ProgName
	End Sub

	''' <summary>
	''' Loads the template before extracting the header and footer, because both extraction calls
	''' read the template content. The whole batch is then handed to the template as a single
	''' BatchSumReader data object rather than in per-unit pieces.
	''' </summary>
	Protected Overrides Sub DoRendering()
		Me._Template.Load()
		Me.ExtractAndProcessHeader(_Template, _Batch)
		Me.ExtractAndProcessFooter(_Template, _Batch)
		Me.ReportTitle = "Batch Summary" & CStr(_Batch.BatchNo) & "-" & _Batch.ProgName
		Dim BatchData As New DataBase.BatchSumReader(_Batch)
		Me.AppendDocumentTemplate(_Template, BatchData)
	End Sub
End Class

Public Class RtfBatchSummaryReportTemplateProvider
	Public Shared Function GetTemplates(ByVal batch As DataBase.BatchReport.Batch) As List(Of RtfTemplate)
		If batch Is Nothing Then Return New List(Of RtfTemplate)
		Return GetTemplates(batch.AreaNo, batch.ProgNo)
	End Function
	''' <summary>
	''' Program-specific files come first in the result, then the area-wide files from the parent
	''' folder; area 3 and program 12 list BatchSummary\3\12, then BatchSummary\3. Every file is
	''' taken regardless of extension, and a missing program folder still lets the area files
	''' through.
	''' </summary>
	Public Shared Function GetTemplates(ByVal BatchArea As Integer, ByVal ProgNo As Integer) As List(Of RtfTemplate)
		Dim retVal As New List(Of RtfTemplate)

		Dim directory As New IO.DirectoryInfo(RtfFileTemplate.TemplateDiskPath & BuildRelativeTemplatePath(BatchArea, ProgNo))
		If directory.Exists Then
			For Each TemplateFile As IO.FileInfo In directory.GetFiles()
				retVal.Add(New RtfFileTemplate(GetType(RtfBatchSummaryReport), TemplateFile.Name, TemplateFile.FullName))
			Next
		End If

		' Alle Templates hinzufügen, die für alle Batches gleich sind
		If directory.Parent.Exists Then
			' GetFiles on the parent is not recursive, so only files lying directly in the area
			' folder are added, not those in other programs' subfolders.
			For Each TemplateFile As IO.FileInfo In directory.Parent.GetFiles()
				retVal.Add(New RtfFileTemplate(GetType(RtfBatchSummaryReport), TemplateFile.Name, TemplateFile.FullName))
			Next
		End If

		Return retVal
	End Function
	Public Shared Function GetAllTemplates() As List(Of RtfBatchSummaryTemplate)
		Dim retVal As New List(Of RtfBatchSummaryTemplate)

		Dim BatchSummaryTemplatesFolder As New IO.DirectoryInfo(RtfFileTemplate.TemplateDiskPath & "BatchSummary\")
		If BatchSummaryTemplatesFolder.Exists Then
			' A file is kept only when both its folder name and its parent folder name parse as
			' integers. For example, BatchSummary\3\12\Shift.rtf gives area 3 and program 12. A
			' file directly in BatchSummary\3 is skipped because its parent name "BatchSummary"
			' does not parse.
			For Each TemplateFile As IO.FileInfo In BatchSummaryTemplatesFolder.GetFiles("*.rtf", IO.SearchOption.AllDirectories)
				Dim ProgNo As Integer
				Dim BatchAreaNo As Integer
				If Integer.TryParse(TemplateFile.Directory.Name, ProgNo) AndAlso
				   Integer.TryParse(TemplateFile.Directory.Parent.Name, BatchAreaNo) Then
					retVal.Add(New RtfBatchSummaryTemplate(GetType(RtfBatchSummaryReport), TemplateFile.Name, TemplateFile.FullName) With {.BatchAreaNo = BatchAreaNo, .ProgramNo = ProgNo})
				End If
			Next
		End If

		Return retVal
	End Function

	Public Shared Function BuildRelativeTemplatePath(ByVal batch As DataBase.BatchReport.Batch) As String
		Return BuildRelativeTemplatePath(batch.AreaNo, batch.ProgNo)
	End Function
	Public Shared Function BuildRelativeTemplatePath(ByVal BatchArea As Integer, ByVal ProgNo As Integer) As String
		' Produces a path such as "BatchSummary\3\12" with no trailing separator.
		Return "BatchSummary\" & BatchArea & "\" & ProgNo
	End Function

	Public Shared Function GetDefaultTemplates() As List(Of RtfTemplate)
		Return New List(Of Core.Rtf.RtfTemplate) From {
		 New RtfResourceTemplate(GetType(RtfBatchSummaryReport), "DefaultBatchSummary"),
		 New RtfResourceTemplate(GetType(RtfBatchSummaryReport), "DefaultCIPSummary")
		}
	End Function

	''' <summary>
	''' Changes and returns the passed template, pointing it at &lt;TemplateName&gt;.rtf in the
	''' batch's program folder; the file need not exist yet.
	''' </summary>
	Public Shared Function SetTemplatePathToBatch(template As RtfFileTemplate, batch As DataBase.BatchReport.Batch) As RtfFileTemplate
		template.FileName = New IO.FileInfo(RtfFileTemplate.TemplateDiskPath & BuildRelativeTemplatePath(batch) & "\" & template.TemplateName & ".rtf")
		Return template
	End Function
End Class

Public Class RtfBatchSummaryTemplate
	Inherits RtfFileTemplate

	Public Property BatchAreaNo As Integer
	Public Property ProgramNo As Integer

	Public Sub New(ByVal Report As Type, ByVal TemplateName As String)
		MyBase.New(Report, TemplateName)
	End Sub
	Public Sub New(ByVal Report As String, ByVal TemplateName As String)
		MyBase.New(Report, TemplateName)
	End Sub
	Public Sub New(ByVal Report As Type, ByVal TemplateName As String, ByVal FileName As IO.FileInfo)
		MyBase.New(Report, TemplateName, FileName)
	End Sub
	Public Sub New(ByVal Report As Type, ByVal TemplateName As String, ByVal FileName As String)
		MyBase.New(Report, TemplateName, FileName)
	End Sub

	''' <summary>
	''' Nothing marks the name as not yet computed. Once set, the display name is cached for the
	''' lifetime of the object.
	''' </summary>
	Private _Name As String = Nothing
	Private ReadOnly Property Name As String
		Get
			If _Name Is Nothing Then
				' Any failure while reading the configuration falls back to the numeric form, e.g.
				' "3: 12: Shift.rtf".
				Try
					Dim BC As New DataBase.BatchConfig
					Dim BCReader As New DataBase.BatchConfigReader(BC)
					Dim baNode = DataBase.BatchConfiguration.BatchArea.GetBatchArea(BC, Me.BatchAreaNo)
					Dim pNode = DataBase.BatchConfiguration.Recipe.GetRecipe(BC, Me.ProgramNo, Me.BatchAreaNo)
					_Name = baNode.Name & ": " & pNode.Name & ": " & Me.TemplateName
				Catch e As Exception
					_Name = Me.BatchAreaNo & ": " & Me.ProgramNo & ": " & Me.TemplateName
				End Try
			End If
			Return _Name
		End Get
	End Property

	Public Overrides Function ToString() As String
		Return Name
	End Function
End Class
End Namespace
