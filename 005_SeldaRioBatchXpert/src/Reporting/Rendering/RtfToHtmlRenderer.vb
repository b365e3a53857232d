Imports Itenso.Rtf2Html
Namespace SeldaRio.BatchXpert.Reporting.Rendering
    Public Class RtfToHtmlRenderer
        Implements IhtmlRenderer

        Private _report As Core.Rtf.RtfReport
        Public Sub New(rtfReport As Core.Rtf.RtfReport)
            _report = rtfReport
        End Sub

        ''' <summary>
        ''' Images are embedded in the returned string and nothing is saved to disk; each tab
        ''' becomes five non-breaking spaces.
        ''' </summary>
        Public Function GetHtml() As String Implements IhtmlRenderer.GetHtml
            ' Like the other renderers, it renders a report that is not rendered yet first.
            If Not _report.IsRendered Then _report.RenderWithDialog()
            ' Convert the RTF string to a HTML string
            Dim converter As New Itenso.Rtf2Html.Rtf2Html
            converter.settings.EmbedImage = True
            converter.settings.SaveHtml = False
            converter.settings.SaveImage = False
            converter.settings.UseInlineStyles = True
            converter.settings.SpecialCharsRepresentation = "Tabulator=&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;"
            Dim result As String = converter.Convert(_report.Rtf.Rtf)
            Return result
        End Function
    End Class
End Namespace
