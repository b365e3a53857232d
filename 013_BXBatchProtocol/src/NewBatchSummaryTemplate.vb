' Dialog form where the user names a new batch summary report template and picks an existing one
' to start from. When shown, it fills the combo box with the default templates followed by all
' stored templates and selects the first entry. Reading Template then builds a new RtfFileTemplate
' for the batch summary report type, named after the text box and carrying the loaded RTF of the
' chosen template.
Imports System.Windows.Forms
Imports SeldaRio.BatchXpert
Imports SeldaRio.BatchXpert.Reporting.Core.Rtf
Public Class NewBatchSummaryTemplate
    Public Property TemplateName() As String
        Get
            Return TextBoxTemplateName.Text
        End Get
        Set(ByVal value As String)
            TextBoxTemplateName.Text = value
        End Set
    End Property

    Friend ReadOnly Property Template() As RtfFileTemplate
        Get
            'neue Vorlage Erstellen und Laden der Definition
            Dim DefaultTemplate = TryCast(ComboBoxDefTemplate.SelectedItem, Reporting.Core.Rtf.RtfTemplate)
            ' Each read of Template builds a fresh object, so reading it twice gives two separate
            ' templates.
            Dim newTemplate As New Reporting.Core.Rtf.RtfFileTemplate(GetType(Reporting.BatchSummary.RtfBatchSummaryReport), TemplateName)
            ' If nothing is selected, or the item is not an RtfTemplate, the new template keeps
            ' its initial content.
            If (DefaultTemplate IsNot Nothing) Then
                DefaultTemplate.Load()
                newTemplate.rtf = DefaultTemplate.rtf
            End If
            Return newTemplate
        End Get
    End Property

    Private Sub NewBatchSummaryTemplate_Shown(sender As System.Object, e As System.EventArgs) Handles Me.Shown
        ComboBoxDefTemplate.Items.Clear()
        For Each _t In Reporting.BatchSummary.RtfBatchSummaryReportTemplateProvider.GetDefaultTemplates
            ComboBoxDefTemplate.Items.Add(_t)
        Next
        For Each _t In Reporting.BatchSummary.RtfBatchSummaryReportTemplateProvider.GetAllTemplates
            ComboBoxDefTemplate.Items.Add(_t)
        Next
        ' Default templates are added first, so index 0 preselects the first default whenever one
        ' exists.
        ComboBoxDefTemplate.SelectedIndex = 0
    End Sub
End Class
