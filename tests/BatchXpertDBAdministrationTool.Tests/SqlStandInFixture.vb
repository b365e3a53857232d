Imports System.Diagnostics
Imports System.IO
Imports TestSupport

''' <summary>Starts the SQL Server stand-in (SqlServerStandIn.exe) on a free loopback port with an empty data folder, stops it after.</summary>
Public Class SqlStandInFixture
    Inherits SqlStandIn

    Public Sub New()
        MyBase.New(Path.Combine(Path.GetTempPath(), "DBAdministrationTool.Tests." & Guid.NewGuid().ToString("N")), "sql")
    End Sub

    ''' <summary>Writes a BatchXpert.config into the folder that points the suite's connections at the stand-in; its path.</summary>
    Public Overloads Function WriteBatchXpertConfig(folder As String) As String
        Dim config As String = Path.Combine(folder, "BatchXpert.config")
        File.WriteAllText(config, "<configuration><applicationSettings><BatchXpert>" &
            "<setting name=""BDEConnectionString""><value>" & ConnectionString("BDE") & "</value></setting>" &
            "<setting name=""BatchConfigConnectionString""><value>" & ConnectionString("BatchConfig") & "</value></setting>" &
            "<setting name=""MaterialConnectionString""><value>" & ConnectionString("Material") & "</value></setting>" &
            "</BatchXpert></applicationSettings></configuration>")
        Return config
    End Function

    ''' <summary>A value for the tool's command line, in quotes, so that it reaches the tool whole also with a blank.</summary>
    Public Shared Function Quoted(value As String) As String
        Return """" & value & """"
    End Function

    ''' <summary>Runs the tool's command line; its exit code (-1 reads 255 under Mono).</summary>
    Public Function RunTool(ParamArray arguments As String()) As Integer
        Dim exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "BatchXpert DB Administration Tool.exe")
        Dim line As String = String.Join(" ", arguments) & " -silent"
        Dim mono As Boolean = Type.GetType("Mono.Runtime") IsNot Nothing
        Dim info As New ProcessStartInfo(If(mono, "mono", exe), If(mono, """" & exe & """ " & line, line)) With {.UseShellExecute = False}
        info.EnvironmentVariables("BX_DATA_PATH") = Path.Combine(Folder, "data")
        ' The installation is the tool's own folder (the window test points this process elsewhere).
        info.EnvironmentVariables.Remove("BX_INSTALLATION_PATH")
        Using tool As Process = Process.Start(info)
            If Not tool.WaitForExit(60000) Then
                tool.Kill()
                Throw New TimeoutException("the tool did not end within a minute (its window opened?): " & line)
            End If
            Return If(tool.ExitCode = 255, -1, tool.ExitCode)
        End Using
    End Function
End Class
