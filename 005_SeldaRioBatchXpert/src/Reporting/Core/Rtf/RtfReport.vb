' Turns RTF templates into one report document. At the start of a render, the template parser and
' output writer are recreated and all templates are aligned with the colors and fonts of the first
' one. The derived DoRendering then calls InitalizeDocument or AppendDocumentTemplate, which
' resolve a template's tokens through ProcessRtf and append the result to the writer. Header and
' footer sections are processed separately into HeaderRtf and FooterRtf, and when the render ends
' the accumulated output is copied into Rtf.
Imports System.Dynamic
Imports SeldaRio.Forms.Rtf
Imports SeldaRio.BatchXpert.Reporting.Core
Imports SeldaRio.BatchXpert.Reporting.Rendering

Namespace SeldaRio.BatchXpert.Reporting.Core.Rtf
Public MustInherit Class RtfReport
    Inherits ReportBase
    Public Sub New(ByVal ReportKey As String)
        MyBase.New(ReportKey)
    End Sub

#Region "Rich text Document"
    ''' <summary>
    ''' Used only to convert RTF to plain text; replaced and the old one disposed on each render.
    ''' </summary>
    Private _RtfTemplateParser As New System.Windows.Forms.RichTextBox
    ''' <summary>
    ''' Accumulates the processed templates of one render; recreated in OnBeginRendering so each
    ''' render starts empty.
    ''' </summary>
    Private _RtfReportWriter As New RtfDocument
    Property Rtf As RtfDocument 'RTF of the Body
    Property HeaderRtf As RtfDocument
    Property FooterRtf As RtfDocument
#End Region

    ''' <summary>
    ''' The base call runs first so the templates are loaded before
    ''' MakeTemplatesCompatibleWithEachOther reads their RTF.
    ''' </summary>
    Protected Overrides Sub OnBeginRendering()
        MyBase.OnBeginRendering()
        Exceptions.Clear()
        If _RtfTemplateParser IsNot Nothing Then _RtfTemplateParser.Dispose()
        _RtfTemplateParser = New System.Windows.Forms.RichTextBox
        _RtfReportWriter = New RtfDocument
        MakeTemplatesCompatibleWithEachOther()
    End Sub
    Protected Overrides Sub OnEndRendering()
        MyBase.OnEndRendering()
        ' Rtf is filled from the writer only here.
        _Rtf = New RtfDocument(_RtfReportWriter.Rtf)
    End Sub

    ''' <summary>
    ''' The first template is the reference: it receives the colors and fonts of every other
    ''' template, and each other template is then adjusted to it. Every entry must be an
    ''' RtfTemplate, or the conversion in the loop throws InvalidCastException.
    ''' </summary>
    Private Sub MakeTemplatesCompatibleWithEachOther()
        Dim RefreshtemplatesTo As RtfTemplate = Templates.FirstOrDefault
        If Not RefreshtemplatesTo Is Nothing Then
            For Each tmpl As RtfTemplate In Templates
                If Not tmpl Is RefreshtemplatesTo Then
                    RefreshtemplatesTo.Rtf.ImportColorsAndFonts(tmpl.Rtf)
                    tmpl.Rtf.MakeCompatibleWith(RefreshtemplatesTo.Rtf)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Each call builds a new token parser from the given objects, so objects exposed for one
    ''' template do not carry over to the next.
    ''' </summary>
    Protected Sub AppendDocumentTemplate(ByVal Template As RtfTemplate, ByVal ParamArray ExposedObjects() As Object)
        SetUpTokenParser(ExposedObjects)
        AppendRTF(ProcessRtf(Template.Rtf.Rtf, _RtfTemplateParser))
    End Sub
    Protected Sub AppendDocumentTemplate(ByVal Template As RtfTemplate, ByVal ExposedObj As Object)
        AppendDocumentTemplate(Template, New Object() {ExposedObj})
    End Sub
    Protected Sub AppendDocumentTemplate(ByVal Template As RtfTemplate)
        AppendDocumentTemplate(Template, New Object())
    End Sub

    ''' <summary>
    ''' Adds the processed template to the writer in the same way AppendDocumentTemplate does.
    ''' </summary>
    Protected Sub InitalizeDocument(ByVal Template As RtfTemplate, ByVal ExposedObjects() As Object)
        SetUpTokenParser(ExposedObjects)
        _RtfReportWriter.AppendCompatibleRtf(ProcessRtf(Template.Rtf.Rtf, _RtfTemplateParser))
    End Sub
    Protected Sub InitalizeDocument(ByVal Template As RtfTemplate, ByVal ExposedObject As Object)
        InitalizeDocument(Template, New Object() {ExposedObject})
    End Sub
    Protected Sub InitalizeDocument(ByVal Template As RtfTemplate)
        InitalizeDocument(Template, New Object() {})
    End Sub

#Region "Process Rtf and find tokens"
    ''' <summary>
    ''' Uses its own short-lived RichTextBox, so header and footer processing leaves the shared
    ''' template parser untouched.
    ''' </summary>
    Private Function ProcessRtf(ByVal Rtf As String) As String
        Using rt As New System.Windows.Forms.RichTextBox
            Return ProcessRtf(Rtf, rt)
        End Using
    End Function


    ''' <summary>
    ''' Resolves one token at a time and always searches again from the start of the updated Rtf, so
    ''' a resolved value that itself contains a complete token is processed in a later pass. Any
    ''' exception ends the loop: the Rtf as far as it got is returned, the exception is added to
    ''' Exceptions unless the token already put it there, and the message is written into Parser.
    ''' </summary>
    Private Function ProcessRtf(ByVal Rtf As String, ByVal Parser As System.Windows.Forms.RichTextBox) As String
        Try
            Dim t As ReportToken = FindNextToken(Rtf)
            Do While t.Success
                Parser.Clear()
                Parser.ClearUndo()

                ' Wraps the token text in a minimal RTF document, so loading it into Parser drops
                ' any RTF control words inside the token and leaves plain text for the evaluator.
                Dim dnt As String = "{\rtf1\ansi\ansicpg1252\deff0\deflang2058{\fonttbl{\f0\fnil\fcharset0 Microsoft Sans Serif;}}" & vbCrLf & "\viewkind4\uc1\pard\f0\fs17\par" & t.UnresolvedText & "}"
                Parser.Rtf = dnt
                t.UnresolvedText = Parser.Text.Trim
                If TypeOf t Is IfExpressionToken Then
                    Dim ift As IfExpressionToken = CType(t, IfExpressionToken)
                    ResolveToken(ift)
                    ' Rethrowing the first token error ends the whole pass through the Catch
                    ' below.
                    If ift.Exceptions.Count > 0 Then Throw ift.Exceptions(0)
                    If ift.IfValue Then
                        ' StartMatch.EndIdx is the inclusive index of the closing marker, so
                        ' EndIdx + 1 is the first character after the tag; a '\par' found there is
                        ' removed together with the tag.
                        If ContainsAt(Rtf, ift.StartMatch.EndIdx + 1, "\par") Then
                            ift.StartMatch.Length += 4
                        End If
                        Rtf = Rtf.Remove(ift.StartMatch.Index, ift.StartMatch.Length)
                        ' The end tag shifts left by the removed length: a start tag at 10 with
                        ' length 16 and an end tag at 50 put the end tag at 34.
                        ift.EndMatch.Index -= ift.StartMatch.Length
                        Rtf = Rtf.Remove(ift.EndMatch.Index, ift.EndMatch.Length)
                    Else
                        ' The false branch removes the whole block, body included, after extending
                        ' the end match over a '\par' that directly follows it.
                        If ContainsAt(Rtf, ift.EndMatch.EndIdx + 1, "\par") Then
                            ift.EndMatch.Length += 4
                        End If
                        Rtf = Rtf.Remove(ift.Index, ift.length) ' removes from if to End if 
                    End If
                ElseIf TypeOf t Is ForEachExpressionToken Then
                    Parser.Clear()
                    Parser.ClearUndo()
                    ' Selection positions in a RichTextBox count plain-text characters, so the
                    ' foreach is found again in Parser.Text instead of reusing the RTF indexes of
                    ' t.
                    Parser.Rtf = Rtf
                    Dim fore As ForEachExpressionToken = CType(FindNextToken(Parser.Text), ForEachExpressionToken)
                    ResolveToken(fore)
                    If fore.Exceptions.Count > 0 Then Throw fore.Exceptions(0)
                    ' Selects the body between the tags and skips one character after the opening
                    ' tag: an opening tag at 0 with length 14 and a closing tag at 40 select 25
                    ' characters from 15.
                    Parser.Select(fore.StartMatch.Index + fore.StartMatch.Length + 1, fore.EndMatch.Index - fore.StartMatch.Index - fore.StartMatch.Length - 1)
                    Dim SelectedRtf As String = Parser.SelectedRtf
                    Using tmp As New System.Windows.Forms.RichTextBox
                        tmp.SelectedText = ""
                        Dim frtf As New RtfDocument
                        For Each i As Object In fore.ForEachValue
                            ' Each item is exposed as a one-member object named by the token's
                            ' resolved text and removed again afterwards, so the body sees only
                            ' the current item under that name.
                            Dim dbo As IDictionary(Of String, Object) = New ExpandoObject
                            dbo.Add(fore.ResolvedText, i)
                            AddExposedObjecs(New Object() {dbo})
                            ' Processes the body recursively with its own RichTextBox, so nested
                            ' tokens and loops resolve once per item.
                            frtf.AppendCompatibleRtf(ProcessRtf(SelectedRtf, tmp))
                            RemoveExposedObjecs(New Object() {dbo})
                        Next
                        frtf.MakeCompatibleWith(Rtf)
                        ' Replaces the span of t in the RTF itself, not the plain-text span used
                        ' for the selection.
                        Rtf = Rtf.Remove(t.Index, t.length)
                        Rtf = Rtf.Insert(t.Index, frtf.Rtf)
                    End Using
                Else
                    Rtf = Rtf.Remove(t.Index, t.length)
                    ' The resolved text is inserted into the RTF as it is.
                    Rtf = Rtf.Insert(t.Index, ResolveToken(t))
                End If
                ' Searches again from the start, since the replacement has shifted every later
                ' index.
                t = FindNextToken(Rtf)
            Loop
        Catch ex As Exception
            If Not Exceptions.Contains(ex) Then Exceptions.Add(ex)
            Parser.Text = ex.Message
        End Try
        Return Rtf
    End Function
#End Region


#Region "The processed Header and Footer"
    ''' <summary>
    ''' Loads a RTF template and processes the token of 
    ''' the header section of that template
    ''' </summary>
    ''' <param name="Template">The template used as a source</param>
    ''' <param name="ExposedObjects">Used for resolving Token Values</param>
    Protected Sub ExtractAndProcessHeader(ByVal Template As RtfTemplate, ByVal ParamArray ExposedObjects() As Object)
        ' When GetPageHeader returns Nothing, HeaderRtf stays Nothing and no parser is set up;
        ' otherwise the parser is rebuilt from ExposedObjects, replacing the one set up for any
        ' body template.
        HeaderRtf = Template.Rtf.GetPageHeader()
        If HeaderRtf Is Nothing Then
            'no header
        Else
            SetUpTokenParser(ExposedObjects)
            HeaderRtf = New RtfDocument(ProcessRtf(HeaderRtf.Rtf))
        End If
    End Sub

    ''' <summary>
    ''' Loads a RTF template and processes the token of 
    ''' the footer section of that template
    ''' </summary>
    ''' <param name="Template">The template used as a source</param>
    ''' <param name="ExposedObjects">Used for resolving Token Values</param>
    Protected Sub ExtractAndProcessFooter(ByVal Template As RtfTemplate, ByVal ParamArray ExposedObjects() As Object)
        ' Same flow as ExtractAndProcessHeader, applied to the footer section.
        FooterRtf = Template.Rtf.GetPageFooter()
        If FooterRtf Is Nothing Then
            'no footer
        Else
            SetUpTokenParser(ExposedObjects)
            FooterRtf = New RtfDocument(ProcessRtf(FooterRtf.Rtf))
        End If
    End Sub
#End Region


#Region "Append-to-RTF-File Routines"
    Private Sub AppendRTF(ByVal RTFtoAppend As String)
        _RtfReportWriter.AppendCompatibleRtf(RTFtoAppend)
    End Sub
#End Region

#Region "Renderer Factory"
    ''' <summary>
    ''' Each factory call creates a new renderer bound to this report.
    ''' </summary>
    Public Overrides Function GetFileRenderer() As IdiskRenderer
        Return New RtfToDiskRenderer(Me)
    End Function
    Public Overrides Function GetHtmlRenderer() As IhtmlRenderer
        Return New RtfToHtmlRenderer(Me)
    End Function
    Public Overrides Function GetPrinterRenderer() As IprinterRenderer
        Return New RtfToPrinterRenderer(Me)
    End Function
#End Region

    ''' <summary>
    ''' Case-insensitive test of whether contains sits at idx. The bound check is strict, so a match
    ''' ending exactly at the end of the string gives False: a length of 10 with idx 6 and '\par'
    ''' gives 10 &lt;= 10. There is no As clause, so the Boolean comes back typed as Object.
    ''' </summary>
    Public Function ContainsAt(ByVal Rtf As String, ByVal idx As Integer, ByVal contains As String)
        If Rtf.Length <= idx + contains.Length Then Return False
        Return (Rtf.Substring(idx, contains.Length).ToLower = contains.ToLower)
    End Function
End Class
End Namespace
