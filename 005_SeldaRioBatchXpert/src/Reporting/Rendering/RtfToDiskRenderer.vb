' Saves a report to a file, either as raw RTF text or as a PDF printed through a PDF printer
' driver. Both SaveToDisk overloads end in the one taking a FileInfo. That overload renders the
' report if needed, supplies a default extension and picks the format from the extension.
Imports System.IO
Imports System.Text
Imports SeldaRio.BatchXpert.Reporting.Core.Rtf
Imports SeldaRio.Forms.Printing
Namespace SeldaRio.BatchXpert.Reporting.Rendering
    Public Class RtfToDiskRenderer
        Implements IdiskRenderer
        Private _report As RtfReport
        Public Sub New(rtfReport As Core.Rtf.RtfReport)
            _report = rtfReport
        End Sub
        Public ReadOnly Property FileFilter As String
            Get
                Return "" &
                    "Portable document format|*.pdf|" &
                    "Rich Text Format files|*.rtf"
            End Get
        End Property
        Public Sub SaveToDisk(filename As FileInfo) Implements IdiskRenderer.SaveToDisk
            If Not _report.IsRendered Then _report.RenderWithDialog()
            ' A name without extension becomes PDF, e.g. "Batch42" becomes "Batch42.pdf". The
            ' ".rtf" test ignores case, so ".RTF" is also written as RTF.
            filename = EnsureFileExtension(filename, ".pdf")
            If String.Equals(filename.Extension, ".rtf", StringComparison.OrdinalIgnoreCase) Then
                SaveToDiskRtf(filename)
            Else
                SaveToDiskPdf(filename)
            End If
        End Sub
        Private Sub SaveToDiskRtf(filename As FileInfo)
            ' False overwrites an existing file instead of appending to it. With Encoding.ASCII,
            ' any character above code 127 is written as '?'.
            FileIO.FileSystem.WriteAllText(filename.FullName, _report.Rtf.Rtf, False, Encoding.ASCII)
        End Sub
        Private Sub SaveToDiskPdf(filename As FileInfo)
            Dim PrintDoc As Printing.PrintDocument = GetPrintDocument()
            PrintDoc.PrinterSettings.PrinterName = "Microsoft Print to PDF"
            ' Printing to file with PrintFileName set sends the output to that path without asking
            ' for one. StandardPrintController replaces the default controller, which would show a
            ' printing-status dialog.
            PrintDoc.PrinterSettings.PrintFileName = filename.FullName
            PrintDoc.PrinterSettings.PrintToFile = True
            PrintDoc.PrintController = New Printing.StandardPrintController
            PrintDoc.Print()
        End Sub
        Public Sub SaveToDisk() Implements IdiskRenderer.SaveToDisk
            Dim filedia As New SaveFileDialog
            filedia.InitialDirectory = "C:\Daten\"
            filedia.Filter = FileFilter
            ' The dialog proposes the report title with .pdf, and PDF is the first filter entry. A
            ' cancelled dialog writes nothing.
            filedia.FileName = _report.ReportTitle & ".pdf"
            If filedia.ShowDialog() = DialogResult.OK Then
                SaveToDisk(New FileInfo(filedia.FileName))
            End If
        End Sub
        ''' <summary>
        ''' Only a name with no extension is changed. "Report.txt" stays as it is, and SaveToDisk
        ''' then writes it as PDF because it is not .rtf.
        ''' </summary>
        Private Function EnsureFileExtension(filename As FileInfo, defaultExtension As String) As FileInfo
            If filename.Extension = "" Then
                filename = New FileInfo(Path.ChangeExtension(filename.FullName, defaultExtension))
            End If
            Return filename
        End Function
        Private Function GetPrintDocument() As Printing.PrintDocument
            Dim RTFpd As New RtfNativePrintDocument
            RTFpd.RtfDocument = _report.Rtf
            ' Header and footer are attached only when HeaderRtf exists. The title page and the
            ' later pages then share the same header and footer.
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
