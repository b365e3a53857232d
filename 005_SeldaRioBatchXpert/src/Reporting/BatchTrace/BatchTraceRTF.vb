' Renders a batch trace RTF report from a single template named "Default", which OnReportInit
' looks up by report type and DoRendering loads. As with the batch summary, the header and footer
' are extracted from that template and the whole batch is supplied as one BatchSumReader. The
' provider exposes the same single template name for listing, for defaults and for a file
' availability check.
Imports SeldaRio.BatchXpert.Reporting.Core.Rtf

Namespace SeldaRio.BatchXpert.Reporting.BatchTrace
Public Class RtfBatchTraceReport
	Inherits Core.Rtf.RtfReport

	Private _Batch As DataBase.BatchReport.Batch
	Private _Template As RtfTemplate

	Public Sub New(ByVal Batch As DataBase.BatchReport.Batch)
		MyBase.New("BatchTrace")
		If Batch Is Nothing Then Throw New ArgumentNullException("Batch")
		_Batch = Batch
		Me.ReportTitle = "Batch Trace" & CStr(_Batch.BatchNo) & "-" & _Batch.ProgName
	End Sub

	Protected Overrides Sub OnReportInit()
		MyBase.OnReportInit()

		' Must run before DoRendering, which calls Load on this field without checking for
		' Nothing.
		_Template = Core.Rtf.RtfTemplateProvider.GetTemplate(Me.GetType, "Default")
	End Sub

	Protected Overrides Sub DoRendering()
		Me._Template.Load()

		Me.ExtractAndProcessHeader(_Template, _Batch)
		Me.ExtractAndProcessFooter(_Template, _Batch)

		Me.ReportTitle = "Batch Trace" & CStr(_Batch.BatchNo) & "-" & _Batch.ProgName

		Dim BatchData As New DataBase.BatchSumReader(_Batch)
		Me.AppendDocumentTemplate(_Template, BatchData)
	End Sub
End Class

Public Class RtfBatchTraceReportTemplateProvider
	Inherits Core.Rtf.RtfTemplateProvider

	Public Shared Function GetTemplates() As List(Of Core.Rtf.RtfTemplate)
		Return New List(Of Core.Rtf.RtfTemplate) From {
		 GetTemplate(GetType(RtfBatchTraceReport), "Default")
		}
	End Function
	Public Shared Function GetDefaultTemplates() As List(Of Core.Rtf.RtfTemplate)
		Return New List(Of Core.Rtf.RtfTemplate) From {
		 GetDefaultTemplate(GetType(RtfBatchTraceReport), "Default")
		}
	End Function
	''' <summary>
	''' True only when the "Default" file template for this report can be loaded.
	''' </summary>
	Public Shared Function FileBaseTemplatesAvailable() As Boolean
		Dim test = New Core.Rtf.RtfFileTemplate(GetType(RtfBatchTraceReport), "Default")
		Return test.CanLoad
	End Function
End Class
End Namespace
