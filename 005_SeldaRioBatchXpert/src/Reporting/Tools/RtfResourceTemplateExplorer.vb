' Lists the .rtf files embedded as manifest resources of the running assembly as
' RtfResourceTemplate objects. Each resource name is split on dots: the fourth part names the
' report directory, which RtfFileTemplate turns into a report type, and the fifth part is the
' template name. The typed overload keeps only directories matching that type and returns all
' templates for Nothing.
Imports SeldaRio.BatchXpert.Reporting.Core.Rtf

Namespace SeldaRio.BatchXpert.Reporting.Tools
Public Class RtfResourceTemplateExplorer
    Public Function GetTemplates() As IEnumerable(Of RtfResourceTemplate)
        Dim templates As New List(Of RtfResourceTemplate)
        For Each manifest As String In Reflection.Assembly.GetExecutingAssembly.GetManifestResourceNames 'List Different Files
            ' EndsWith here is case-sensitive, so a resource ending in ".RTF" is not listed.
            If manifest.EndsWith(".rtf") Then 'Filter rtfs
                Try
                    ' For "A.B.C.Dir.Name.rtf", index 3 is "Dir" and index 4 is "Name". A name
                    ' with fewer than five parts throws, and the catch skips that resource.
                    Dim TempSplit As String() = manifest.Split("."c)
                    Dim dirName As String = TempSplit(3)
                    Dim TemplateName As String = TempSplit(4)
                    Dim template As New RtfResourceTemplate(RtfFileTemplate.GetReportType(dirName), TemplateName)
                    templates.Add(template)
                Catch ex As Exception
                    'ignore
                End Try
            End If
        Next
        Return templates
    End Function
    Public Function GetTemplates(ReportType As Type) As IEnumerable(Of RtfResourceTemplate)
        If ReportType Is Nothing Then Return GetTemplates()
        Dim templates As New List(Of RtfResourceTemplate)
        For Each manifest As String In Reflection.Assembly.GetExecutingAssembly.GetManifestResourceNames 'List Different Files
            If manifest.EndsWith(".rtf") Then 'Filter rtfs
                Try
                    Dim TempSplit As String() = manifest.Split("."c)
                    Dim dirName As String = TempSplit(3)
                    ' If GetReportSubDir or GetReportType throws, the catch skips that resource
                    ' the same way.
                    If dirName <> RtfFileTemplate.GetReportSubDir(ReportType) Then Continue For
                    Dim TemplateName As String = TempSplit(4)
                    Dim template As New RtfResourceTemplate(RtfFileTemplate.GetReportType(dirName), TemplateName)
                    templates.Add(template)
                Catch ex As Exception
                    'ignore
                End Try
            End If
        Next
        Return templates
    End Function
End Class
End Namespace
