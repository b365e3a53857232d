Imports System.Xml
Imports System.Reflection

Public Class XmlDocuProvider

    ''' <summary>
    ''' The resource is parsed once, before the first use of this class.
    ''' </summary>
    Shared Sub New()
        DocuXml = SetupXmlDocument()
    End Sub

    Private Shared Property DocuXml As XmlDocument
    Public Shared Function GetMethodSummary(mi As MethodInfo) As String
        If mi Is Nothing Then Return ""
        ' Matching the name with or without a parameter list also catches overloads, so "M:Ns.Report.Sum"
        ' returns the first Sum member found.
        Dim uid = "M:" & mi.DeclaringType.FullName & "." & mi.Name

        Dim xn As XmlNode = DocuXml.SelectSingleNode("//member[@name='" & uid & "' or starts-with(@name, '" & uid & "(') or starts-with(@name, '" & uid & "``')]")
        If xn Is Nothing Then Return ""
        Dim sn As XmlNode = xn.SelectSingleNode("summary")
        If sn Is Nothing Then Return ""
        Return sn.InnerText.Trim
    End Function

    Private Shared Function SetupXmlDocument() As XmlDocument
        Dim Result As New XmlDocument
        Result.LoadXml(My.Resources.XmlDocuFile)
        Return Result
    End Function


End Class
