Imports System.IO

''' <summary>The tool's command line on a server without the suite's databases.</summary>
Public Class CommandLineTests
    Implements IClassFixture(Of SqlStandInFixture)

    Private ReadOnly _Sql As SqlStandInFixture

    Public Sub New(sql As SqlStandInFixture)
        _Sql = sql
    End Sub

    <Fact>
    Public Sub UpdateCreatesTheDatabasesFromTheShippedPackage()
        Dim package As String = Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DataBase", "Update"), "*.bxsql").Single()
        ' The update first backs up all databases through the Project Administration Tool (008) of the installation
        ' folder, which reads the suite's connections from the BatchXpert.config there.
        Dim config As String = _Sql.WriteBatchXpertConfig(AppDomain.CurrentDomain.BaseDirectory)
        Try
            Assert.Equal(0, _Sql.RunTool("-update", "-f=" & SqlStandInFixture.Quoted(package), "-sql=" & SqlStandInFixture.Quoted(_Sql.ConnectionString("master"))))
        Finally
            File.Delete(config)
        End Try
        Assert.Equal(3, CInt(_Sql.Scalar("master", "SELECT COUNT(*) FROM sys.databases WHERE name IN ('BDE', 'BatchConfig', 'Material')")))
        Assert.Equal("1.6.0.0", _Sql.Scalar("BDE", "SELECT MAX(VERSION) FROM BDE_VERSION"))
    End Sub

    <Fact>
    Public Sub UpdateFromAnUnknownFileEndsWithMinusOne()
        Assert.Equal(-1, _Sql.RunTool("-update", "-f=" & SqlStandInFixture.Quoted(Path.Combine(_Sql.Folder, "missing.bxsql")), "-sql=" & SqlStandInFixture.Quoted(_Sql.ConnectionString("master"))))
    End Sub
End Class
