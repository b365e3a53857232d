' Declares three separate renderer capabilities: saving to disk, producing HTML, and printing or
' showing a print preview.
Namespace SeldaRio.BatchXpert.Reporting.Rendering
    Public Interface IdiskRenderer
        Sub SaveToDisk(filename As IO.FileInfo)

        Sub SaveToDisk()
    End Interface

    Public Interface IhtmlRenderer
        Function GetHtml() As String
    End Interface

    Public Interface IprinterRenderer
        Sub ShowPrintPreview()

        Sub Print(withDialog As Boolean)
    End Interface

End Namespace
