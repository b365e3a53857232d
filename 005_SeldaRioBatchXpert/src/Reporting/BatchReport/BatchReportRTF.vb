' Renders the batch report as RTF. The provider class lists the six named templates the report
' uses, and RtfBatchReport loads those same six in OnReportInit. DoRendering then fills the page
' header and footer and appends the batch header. For each unit it adds a unit header, then for
' each event an event row followed by one setpoint block per parameter, and it closes with the
' document footer. Both classes look templates up by report type plus name, so the names must
' match in every place they appear.
Imports SeldaRio.BatchXpert.DataBase.BatchReport

Namespace SeldaRio.BatchXpert.Reporting.BatchReport
Public Class RtfBatchReportTemplateProvider
	Inherits Core.Rtf.RtfTemplateProvider

	''' <summary>
	''' Lists the same six template names that OnReportInit requests, so a template added to the
	''' report must also be added here and in GetDefaultTemplates.
	''' </summary>
	Public Shared Function GetTemplates() As List(Of Core.Rtf.RtfTemplate)
		Return New List(Of Core.Rtf.RtfTemplate) From {
		 GetTemplate(GetType(RtfBatchReport), "BR_DocumentHeader"),
		 GetTemplate(GetType(RtfBatchReport), "BR_DocumentFooter"),
		 GetTemplate(GetType(RtfBatchReport), "BR_BatchHeader"),
		 GetTemplate(GetType(RtfBatchReport), "BR_EventRow"),
		 GetTemplate(GetType(RtfBatchReport), "BR_Setpoint"),
		 GetTemplate(GetType(RtfBatchReport), "BR_UnitHeader")
		}
	End Function
	Public Shared Function GetDefaultTemplates() As List(Of Core.Rtf.RtfTemplate)
		Return New List(Of Core.Rtf.RtfTemplate) From {
		 GetDefaultTemplate(GetType(RtfBatchReport), "BR_DocumentHeader"),
		 GetDefaultTemplate(GetType(RtfBatchReport), "BR_DocumentFooter"),
		 GetDefaultTemplate(GetType(RtfBatchReport), "BR_BatchHeader"),
		 GetDefaultTemplate(GetType(RtfBatchReport), "BR_EventRow"),
		 GetDefaultTemplate(GetType(RtfBatchReport), "BR_Setpoint"),
		 GetDefaultTemplate(GetType(RtfBatchReport), "BR_UnitHeader")
		}
	End Function
	''' <summary>
	''' Probes only the document header file, so the other five templates are treated as present or
	''' absent together with it.
	''' </summary>
	Public Shared Function FileBaseTemplatesAvailable() As Boolean
		Dim test = New Core.Rtf.RtfFileTemplate(GetType(RtfBatchReport), "BR_DocumentHeader")
		Return test.CanLoad
	End Function
End Class

Public Class RtfBatchReport
	Inherits Core.Rtf.RtfReport

	''' <summary>
	''' Set once in the constructor and never Nothing afterwards; every render step reads from it.
	''' </summary>
	Private _Batch As DataBase.BatchReport.Batch

	' Templates für das Dokument
	Private _DocumentHeader, _DocumentFooter As Core.Rtf.RtfTemplate
	Private _BatchHeader As Core.Rtf.RtfTemplate
	Private _EventRow As Core.Rtf.RtfTemplate
	Private _Setpoint As Core.Rtf.RtfTemplate
	Private _UnitHeader As Core.Rtf.RtfTemplate

	Public Sub New(ByVal Batch As DataBase.BatchReport.Batch)
		MyBase.New("BatchReport")
		If Batch Is Nothing Then Throw New ArgumentNullException("Batch")
		_Batch = Batch
		Me.ReportTitle = "Batch " & CStr(_Batch.BatchNo) & "-" & _Batch.ProgName
	End Sub

	''' <summary>
	''' Fetches each template by this report's runtime type and name. It keeps a field reference for
	''' DoRendering and also registers the template in the base class Templates list.
	''' </summary>
	Protected Overrides Sub OnReportInit()
		MyBase.OnReportInit()

		_DocumentHeader = Core.Rtf.RtfTemplateProvider.GetTemplate(Me.GetType, "BR_DocumentHeader")
		_DocumentFooter = Core.Rtf.RtfTemplateProvider.GetTemplate(Me.GetType, "BR_DocumentFooter")
		_BatchHeader = Core.Rtf.RtfTemplateProvider.GetTemplate(Me.GetType, "BR_BatchHeader")
		_EventRow = Core.Rtf.RtfTemplateProvider.GetTemplate(Me.GetType, "BR_EventRow")
		_Setpoint = Core.Rtf.RtfTemplateProvider.GetTemplate(Me.GetType, "BR_Setpoint")
		_UnitHeader = Core.Rtf.RtfTemplateProvider.GetTemplate(Me.GetType, "BR_UnitHeader")

		Me.Templates.Add(_DocumentHeader)
		Me.Templates.Add(_BatchHeader)
		Me.Templates.Add(_EventRow)
		Me.Templates.Add(_Setpoint)
		Me.Templates.Add(_UnitHeader)
		Me.Templates.Add(_DocumentFooter)
	End Sub

	Protected Overrides Sub DoRendering()
		' The title is recomputed at render time from the batch's BatchNo and ProgName, e.g.
		' BatchNo 42 and ProgName "CIP" give "Batch 42-CIP".
		Me.ReportTitle = "Batch " & CStr(_Batch.BatchNo) & "-" & _Batch.ProgName

		Me.ExtractAndProcessHeader(_DocumentHeader, _Batch)
		Me.ExtractAndProcessFooter(_DocumentHeader, _Batch)

		Me.InitalizeDocument(_DocumentHeader, _Batch)

		' Festtext ausgeben
		Me.AppendDocumentTemplate(_BatchHeader, _Batch)

		' Anzahl der Berichtteile für den Fortgang bestimmen
		Me.ProgressTotal = _Batch.Units.Count

		' Jetzt werden die Units und Events ausgegeben.
		For Each Unit As Unit In _Batch.Units
			' Unit Header ausgeben
			Me.AppendDocumentTemplate(_UnitHeader, Unit)

			' The nesting places each event row directly before its parameters' setpoint rows, all
			' under the current unit header.
			For Each Event_ As UnitEvent In Unit.Events
				' Jetzt den Event ausgeben
				Me.AppendDocumentTemplate(_EventRow, Event_)

				' Jetzt die Parameter ausgeben
				For Each Parameter As UnitParameter In Event_.Parameters
					Me.AppendDocumentTemplate(_Setpoint, Parameter)
				Next
			Next

			' Cancellation is checked only after a whole unit, with all its events and parameters,
			' has been appended, and returning here skips the document footer. Progress advances
			' by one per unit to match ProgressTotal = Units.Count, so 4 units step from 1 to 4.
			If Me.CancellationPending Then Return
			Me.Progress += 1
		Next

		' Fußtext ausgeben
		Me.AppendDocumentTemplate(_DocumentFooter)
	End Sub
End Class
End Namespace
