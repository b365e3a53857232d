' Prints a report or shows it in a print preview. Each public entry point renders the report first
' when it is not rendered yet, because GetPrintDocument reads the report's RTF, header and footer
' at the moment it builds the document. Dialogs are owned by the first open form when one exists.
Imports SeldaRio.BatchXpert.Reporting.Core.Rtf
Imports SeldaRio.Forms.Printing
Namespace SeldaRio.BatchXpert.Reporting.Rendering
    Public Class RtfToPrinterRenderer
        Implements IprinterRenderer
        Private _report As RtfReport
        Public Sub New(rtfReport As RtfReport)
            _report = rtfReport
        End Sub

        Public Sub Print(withDialog As Boolean) Implements IprinterRenderer.Print
            If withDialog Then
                Dim PrintDia As New PrintDialog
                If Not _report.IsRendered Then _report.RenderWithDialog()
                PrintDia.Document = GetPrintDocument()
                If Application.OpenForms.Count = 0 Then
                    If PrintDia.ShowDialog = DialogResult.OK Then PrintDia.Document.Print()
                Else
                    If PrintDia.ShowDialog(Application.OpenForms(0)) = DialogResult.OK Then PrintDia.Document.Print()
                End If
                ' Document and dialog are disposed whether the user printed or cancelled.
                PrintDia.Document.Dispose()
                PrintDia.Dispose()
            Else
                ' Without a dialog, the document prints with its default printer settings.
                If Not _report.IsRendered Then _report.RenderWithDialog()
                GetPrintDocument.Print()
            End If
        End Sub

        Public Sub ShowPrintPreview() Implements IprinterRenderer.ShowPrintPreview
            Dim prvDia As New AdvancedPrintPreviewDialog
            If Not _report.IsRendered Then _report.RenderWithDialog()
            prvDia.Document = GetPrintDocument()
            If Application.OpenForms.Count = 0 Then
                prvDia.ShowDialog()
            Else
                prvDia.ShowDialog(Application.OpenForms(0))
            End If
            ' ShowDialog returns only after the preview is closed, so disposing here cannot cut
            ' the preview short.
            prvDia.Document.Dispose()
            prvDia.Dispose()
        End Sub

        Public Function GetPrintDocument() As Printing.PrintDocument
            Dim RTFpd As New RtfNativePrintDocument
            RTFpd.RtfDocument = _report.Rtf
            ' Header and footer are used only when HeaderRtf is set. Title page and later pages
            ' then share the same header and footer.
            If _report.HeaderRtf IsNot Nothing Then
                RTFpd.UseExternalHeaderSource = True
                RTFpd.PageHeader = _report.HeaderRtf
                RTFpd.TitlePageHeader = _report.HeaderRtf
                RTFpd.PageFooter = _report.FooterRtf
                RTFpd.TitlePageFooter = _report.FooterRtf
            End If
            Return RTFpd
        End Function
    End Class
End Namespace
