Imports System.Diagnostics
Imports System.IO
Imports System.Linq
Imports System.Threading

''' <summary>
''' Runs "BatchXpert GalmeVo.exe" on a SCADA project folder written here; its BatchConfig connection (BatchXpert.config
''' of the installation folder) points at the SQL Server stand-in.
''' </summary>
Public Class GalmeVoTests
    Implements IClassFixture(Of SqlStandInFixture), IDisposable

    Private ReadOnly _Sql As SqlStandInFixture
    ''' <summary>
    ''' Each test gets a new class instance, so each test has its own folder. The database, by
    ''' contrast, lives in the shared fixture.
    ''' </summary>
    Private ReadOnly _Folder As String = Path.Combine(Path.GetTempPath(), "GalmeVo.Tests." & Guid.NewGuid().ToString("N"))
    Private _Program As Process

    Public Sub New(sql As SqlStandInFixture)
        _Sql = sql
        Directory.CreateDirectory(Path.Combine(_Folder, "Project"))
        Directory.CreateDirectory(Path.Combine(_Folder, "Installation"))
        ' The connection string is escaped because it is placed inside an XML element's text.
        File.WriteAllText(Path.Combine(_Folder, "Installation", "BatchXpert.config"),
            "<configuration><applicationSettings><BatchXpert><setting name=""BatchConfigConnectionString""><value>" &
            Security.SecurityElement.Escape(_Sql.ConnectionString("BatchConfig")) & "</value></setting></BatchXpert></applicationSettings></configuration>")
        _Sql.Query("master", "IF DB_ID('BatchConfig') IS NULL CREATE DATABASE BatchConfig")
        _Sql.Query("BatchConfig", "IF OBJECT_ID('BC_USERS') IS NULL CREATE TABLE [dbo].[BC_USERS] ([ID] int NOT NULL PRIMARY KEY, [USER_NAME] nvarchar(50), [PASSWORD] nvarchar(50), [FLAGS] int, [DEFAULT_LANG_ID] int)")
    End Sub

    Private Sub WriteProject(batchRoleFlags As Integer, withBob As Boolean)
        ' Module 7 is the batch module and module 3 the alarm module. Only the rights on 7 count
        ' toward a user's FLAGS.
        File.WriteAllText(Path.Combine(_Folder, "Project", "GpMainPj.XML"),
            "<galdatiapj><module modtype=""Alarm"" id=""3""/><module modtype=""Batch"" id=""7""/></galdatiapj>")
        File.WriteAllText(Path.Combine(_Folder, "Project", "GpUsers.XML"),
            "<gpusers>" &
            "<role name=""Operators"" id=""1""><userref user=""1""/><rights object=""7"" flags=""1""/><rights object=""3"" flags=""8""/></role>" &
            "<role name=""Engineers"" id=""2""><userref user=""1""/>" & If(withBob, "<userref user=""2""/>", "") & "<rights object=""7"" flags=""" & batchRoleFlags & """/></role>" &
            "<user name=""anna"" id=""1"" password=""a""/>" & If(withBob, "<user name=""bob"" id=""2"" password=""b""/>", "") & "<user name=""carl"" id=""3"" password=""c""/>" &
            "</gpusers>")
    End Sub

    Private Function Users() As String
        ' Each user is written as "name=flags", ordered by ID and joined by ";", for example
        ' "anna=5;bob=4;carl=0".
        Return String.Join(";", _Sql.Query("BatchConfig", "SELECT USER_NAME, FLAGS FROM BC_USERS ORDER BY ID").Select(Function(r) r(0) & "=" & r(1)))
    End Function

    ''' <summary>
    ''' This re-reads BC_USERS every 200 ms for up to 20 s, because the program writes it in its own
    ''' time. It returns the last read so that a failed assert shows it.
    ''' </summary>
    Private Function WaitForUsers(expected As String) As String
        Dim deadline As DateTime = DateTime.Now.AddSeconds(20)
        Dim actual As String = Users()
        While actual <> expected AndAlso DateTime.Now < deadline
            Thread.Sleep(200)
            actual = Users()
        End While
        Return actual
    End Function

    <Fact>
    Public Sub WritesTheRightsOfTheBatchModuleAndFollowsChanges()
        WriteProject(4, True)
        Dim exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "BatchXpert GalmeVo.exe")
        Dim arguments As String = """" & Path.Combine(_Folder, "Project") & """"
        Dim mono As Boolean = Type.GetType("Mono.Runtime") IsNot Nothing
        Dim info As New ProcessStartInfo(If(mono, "mono", exe), If(mono, """" & exe & """ " & arguments, arguments)) With {.UseShellExecute = False}
        info.EnvironmentVariables("BX_INSTALLATION_PATH") = Path.Combine(_Folder, "Installation")
        _Program = Process.Start(info)

        ' anna: Operators (1) or Engineers (4) on the batch module 7; the alarm module's flags stay out.
        Assert.Equal("anna=5;bob=4;carl=0", WaitForUsers("anna=5;bob=4;carl=0"))

        ' The program is still running when the project is rewritten. Engineers now holds 2 and
        ' bob is gone, so anna gets 1 or 2, that is 3, and bob's row must vanish.
        WriteProject(2, False)
        Assert.Equal("anna=3;carl=0", WaitForUsers("anna=3;carl=0"))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The program is killed only if it was started and still runs. The recursive delete then
        ' removes the project and installation folders.
        If _Program IsNot Nothing AndAlso Not _Program.HasExited Then _Program.Kill()
        Directory.Delete(_Folder, True)
    End Sub
End Class
