Imports SeldaRio.BatchXpert.Reporting.Core.Rtf
Imports SeldaRio.BatchXpert.Reporting.Tools

''' <summary>
''' Stores the newest default report templates (those embedded in SeldaRio.BatchXpert.Reporting) where the template
''' lookup finds them: -dir="folder" as folder\report\template.rtf, -sql into BDE_REPORT_TEMPLATES of the BDE database
''' that BatchXpert.config names. A template is written where it is missing or older than the default.
''' Exit code 0 on success, 1 with the message on the error output on failure.
''' </summary>
Module Main

    Function Main(args As String()) As Integer
        Try
            Dim dir As String = Nothing
            Dim sql As Boolean = False
            For Each arg In args
                If arg.StartsWith("-dir=", StringComparison.OrdinalIgnoreCase) Then
                    dir = arg.Substring(5)
                ElseIf arg.Equals("-sql", StringComparison.OrdinalIgnoreCase) Then
                    sql = True
                Else
                    Throw New ArgumentException("unknown argument " & arg)
                End If
            Next
            If dir Is Nothing AndAlso Not sql Then Throw New ArgumentException("usage: BxUpdateReportTokens -dir=""<folder>"" | -sql")

            For Each template In New RtfResourceTemplateExplorer().GetTemplates()
                If dir IsNot Nothing Then Update(template, New RtfFileTemplate(template.Report, template.TemplateName, Path.Combine(dir, RtfFileTemplate.GetReportSubDir(template.Report), template.TemplateName & ".rtf")))
                If sql Then Update(template, New RtfSqlTemplate(template.Report, template.TemplateName))
            Next
            Return 0
        Catch ex As Exception
            Console.Error.WriteLine("BxUpdateReportTokens failed: " & ex.Message)
            Return 1
        End Try
    End Function

    Private Sub Update(template As RtfTemplate, target As RtfTemplate)
        If target.CanLoad AndAlso target.ModificationDate >= template.ModificationDate Then Return
        template.Load()
        target.Rtf = template.Rtf
        target.Save()
        Console.WriteLine("{0} {1} updated", target.Report.Name, target.TemplateName)
    End Sub
End Module
