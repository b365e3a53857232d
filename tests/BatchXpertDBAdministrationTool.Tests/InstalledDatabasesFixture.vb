Imports System.Data.SqlClient
Imports System.IO
Imports BatchXpert_DB_Administration_Tool
Imports SeldaRio.BatchXpert.Filesystem.BxSQLUpdate

''' <summary>
''' The stand-in with the suite's databases, made by the tool's update processor from the shipped package, and a
''' BatchXpert.config in the fixture's folder that points the suite's connections at it.
''' </summary>
Public Class InstalledDatabasesFixture
    Inherits SqlStandInFixture

    Public Sub New()
        Dim package As String = Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DataBase", "Update"), "*.bxsql").Single()
        Dim processor As New SQLUpdateProcessor(New SqlConnection(ConnectionString("master"))) With {.ThrowException = True}
        processor.ProcessUpdateFile(SQLUpdateFile.LoadNew(package))
        WriteBatchXpertConfig(Folder)
    End Sub
End Class
