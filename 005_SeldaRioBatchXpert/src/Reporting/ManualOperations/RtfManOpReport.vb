' Builds an RTF report listing manual-operation events, and a provider that exposes the three
' template keys the report uses. On init the report fetches its header, row and footer templates
' by key and registers them. Rendering then appends the header, one row per event and the footer.
' Progress counts events, and a cancellation request ends the row loop while the footer is still
' written.
Imports SeldaRio.BatchXpert.DataBase.ManualOperations
Imports SeldaRio.BatchXpert.Reporting.Core.Rtf

Namespace SeldaRio.BatchXpert.Reporting.ManualOperations

    Public Class RtfManOpTemplateProvider
        Inherits RtfTemplateProvider

        ''' <summary>
        ''' Fetches the templates under the same three keys, keyed by the report type, that
        ''' RtfManOpReport loads in OnReportInit, so the two lists must be kept in step.
        ''' </summary>
        Public Shared Function GetTemplates() As List(Of RtfTemplate)
            Return New List(Of RtfTemplate) From {
                GetTemplate(GetType(RtfManOpReport), "ManOp_DocumentHeader"),
                GetTemplate(GetType(RtfManOpReport), "ManOp_DocumentFooter"),
                GetTemplate(GetType(RtfManOpReport), "ManOp_ManOpRow")
            }
        End Function

        ''' <summary>
        ''' Same three keys as GetTemplates, but each is built with GetDefaultTemplate instead of
        ''' GetTemplate.
        ''' </summary>
        Public Shared Function GetDefaultTemplates() As List(Of RtfTemplate)
            Return New List(Of RtfTemplate) From {
                GetDefaultTemplate(GetType(RtfManOpReport), "ManOp_DocumentHeader"),
                GetDefaultTemplate(GetType(RtfManOpReport), "ManOp_DocumentFooter"),
                GetDefaultTemplate(GetType(RtfManOpReport), "ManOp_ManOpRow")
            }
        End Function

        ''' <summary>
        ''' Probes only the header key, so a true result is taken to stand for all three file
        ''' templates.
        ''' </summary>
        Public Shared Function FileBaseTemplatesAvailable() As Boolean
            Return New RtfFileTemplate(GetType(RtfManOpReport), "ManOp_DocumentHeader").CanLoad
        End Function

    End Class


    Public Class RtfManOpReport
        Inherits RtfReport

        Private _ManOpList As IList(Of ManOpEvent)
        Private _DocumentHeader As RtfTemplate
        Private _DocumentFooter As RtfTemplate
        Private _ManOpRow As RtfTemplate

        Public Sub New(ManOpList As IList(Of ManOpEvent))
            MyBase.New("ManOpReport")
            ' An empty list passes this check and renders only the header and the footer.
            If ManOpList Is Nothing Then Throw New ArgumentException("ManOpList can not be NULL", "ManOpList")
            _ManOpList = ManOpList
            ReportTitle = "Manual Operations"
        End Sub

        Protected Overrides Sub OnReportInit()
            MyBase.OnReportInit()

            _DocumentHeader = RtfTemplateProvider.GetTemplate(Me.GetType, "ManOp_DocumentHeader")
            _DocumentFooter = RtfTemplateProvider.GetTemplate(Me.GetType, "ManOp_DocumentFooter")
            _ManOpRow = RtfTemplateProvider.GetTemplate(Me.GetType, "ManOp_ManOpRow")

            Templates.Add(_DocumentHeader)
            Templates.Add(_ManOpRow)
            Templates.Add(_DocumentFooter)
        End Sub

        ''' <summary>
        ''' Rows are appended in list order between exactly one header and one footer.
        ''' </summary>
        Protected Overrides Sub DoRendering()
            ReportTitle = "Manual Operations"
            AppendDocumentTemplate(_DocumentHeader)

            ProgressTotal = _ManOpList.Count

            For Each manOp As ManOpEvent In _ManOpList
                AppendDocumentTemplate(_ManOpRow, manOp)
                ' The check comes after the row is appended, so the current event is written but
                ' not counted; with 10 events and a cancel during the 4th, 4 rows appear and
                ' Progress stays at 3.
                If (CancellationPending) Then Exit For
                Progress += 1
            Next
            AppendDocumentTemplate(_DocumentFooter)
        End Sub

    End Class
End Namespace
