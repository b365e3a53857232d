Imports System.Data.SqlClient
Imports System.Diagnostics
Imports System.Text.RegularExpressions
Imports SeldaRio.BatchXpert.Configuration
Imports SeldaRio.BatchXpert.Reporting.Core.Rtf
Imports SeldaRio.BatchXpert.Reporting.Tools

''' <summary>
''' Runs bin/BxUpdateReportTokens.exe as the launcher does, with a temporary installation folder (BX_INSTALLATION_PATH)
''' whose BatchXpert.config points the BDE connection at the SQL Server stand-in.
''' </summary>
Public Class UpdateReportTokensTests
    Implements IDisposable

    ''' <summary>
    ''' Repository root, found once per class by walking up to BatchXpert.sln.
    ''' </summary>
    Private Shared ReadOnly Root As String = RepositoryRoot()
    Private ReadOnly _Temp As String = Path.Combine(Path.GetTempPath(), "BxUpdateReportTokensTests." & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' The built-in templates, counted to check that the tool wrote or stored each of them.
    ''' </summary>
    Private ReadOnly _Defaults As List(Of RtfResourceTemplate) = New RtfResourceTemplateExplorer().GetTemplates().ToList()

    Public Sub New()
        Directory.CreateDirectory(_Temp)
        ' Both the installation path and the data path point at the per-instance temp folder,
        ' which Dispose deletes.
        Environment.SetEnvironmentVariable("BX_INSTALLATION_PATH", _Temp)
        Environment.SetEnvironmentVariable("BX_DATA_PATH", _Temp)
    End Sub

    <Fact>
    Public Sub DirWritesTheDefaultTemplatesWhereTheyAreMissing()
        Dim reports As String = Path.Combine(_Temp, "Reports")
        Dim own As String = Path.Combine(reports, "BatchReport", "BR_EventRow.rtf")
        Directory.CreateDirectory(Path.GetDirectoryName(own))
        ' A template already present must survive the run unchanged.
        File.WriteAllText(own, "{\rtf1 own}")

        Assert.Equal(0, Run("-dir=""" & reports & """"))

        ' The template lookup finds every default in the folder; the newer own template stays.
        Assert.Equal(_Defaults.Count, New RtfFileTemplateExplorer(reports & Path.DirectorySeparatorChar).GetTemplates().Count())
        Assert.Equal("{\rtf1 own}", File.ReadAllText(own))
        ' A written default template still carries its <% tokens.
        Assert.Contains("<%", File.ReadAllText(Path.Combine(reports, "BatchTrace", "Default.rtf")))
    End Sub

    <Fact>
    Public Sub SqlStoresTheDefaultTemplatesInBde()
        ' Starts the SQL server program on port 0 with a data folder under the temp folder and the
        ' BDE.sql script. Its first output line names the picked port; its second confirms the
        ' database.
        Dim server As Process = Process.Start(New ProcessStartInfo("mono", String.Format("""{0}"" 0 ""{1}"" ""{2}""",
            Path.Combine(Root, "bin", "SqlServerStandIn.exe"), Path.Combine(_Temp, "sql"), Path.Combine(Root, "005_SeldaRioBatchXpert", "src", "DataBase", "Sql", "BDE.sql"))) With {
            .UseShellExecute = False, .RedirectStandardOutput = True})
        Try
            Dim port As String = Regex.Match(server.StandardOutput.ReadLine(), "127\.0\.0\.1:(\d+)").Groups(1).Value
            Assert.StartsWith("created database BDE", server.StandardOutput.ReadLine())
            ' Pooling=false keeps no pooled connection open to the server that is killed below.
            Dim bde As String = "Data Source=127.0.0.1," & port & ";Initial Catalog=BDE;User ID=sa;Password=sa;Pooling=false"
            ' Saving the settings with this BDE connection is how the tool, started with the same
            ' installation path, finds the database.
            Call New GeneralBatchXpertSettings With {.BdeConnection = bde}.Save()

            Assert.Equal(0, Run("-sql"))

            ' The database must hold as many templates as the built-in set. BatchTrace's Default
            ' template must load with its tokens.
            Assert.Equal(_Defaults.Count, New RtfSqlTemplateExplorer(bde).GetTemplates().Count())
            Dim stored As New RtfSqlTemplate(GetType(SeldaRio.BatchXpert.Reporting.BatchTrace.RtfBatchTraceReport), "Default", bde)
            stored.Load()
            Assert.Contains("<%", stored.Rtf.Rtf)
        Finally
            ' The server is killed even when an assertion above fails.
            server.Kill()
            server.WaitForExit(5000)
        End Try
    End Sub

    Private Function Run(arguments As String) As Integer
        ' The tool always runs through mono here. Its output is read to the end before
        ' WaitForExit, so a full pipe cannot stall it.
        Dim tool As Process = Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(Root, "bin", "BxUpdateReportTokens.exe") & """ " & arguments) With {
            .UseShellExecute = False, .RedirectStandardOutput = True})
        tool.StandardOutput.ReadToEnd()
        tool.WaitForExit()
        Return tool.ExitCode
    End Function

    Private Shared Function RepositoryRoot() As String
        Dim folder As String = AppDomain.CurrentDomain.BaseDirectory
        ' Trimming the trailing separator first makes GetDirectoryName return the parent folder.
        While Not File.Exists(Path.Combine(folder, "BatchXpert.sln"))
            folder = Path.GetDirectoryName(folder.TrimEnd(Path.DirectorySeparatorChar))
        End While
        Return folder
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(_Temp, True)
    End Sub
End Class
