Imports System.Data.SqlClient
Imports TestSupport

''' <summary>Starts the SQL Server stand-in (SqlServerStandIn.exe) on a free loopback port with an empty data folder, stops it after.</summary>
Public NotInheritable Class SqlStandInFixture
    Inherits SqlStandIn

    Public Overrides Function ConnectionString(database As String) As String
        Return String.Format("Data Source=127.0.0.1,{0};Initial Catalog={1};User ID=sa;Password=sa", Port, database)
    End Function

    ''' <summary>Runs a batch on the given database and returns its rows.</summary>
    Public Function Query(database As String, sql As String) As List(Of Object())
        Dim rows As New List(Of Object())
        Using connection As New SqlConnection(ConnectionString(database))
            connection.Open()
            Using reader As SqlDataReader = New SqlCommand(sql, connection).ExecuteReader()
                Do
                    While reader.Read()
                        Dim row(reader.FieldCount - 1) As Object
                        reader.GetValues(row)
                        rows.Add(row)
                    End While
                Loop While reader.NextResult()
            End Using
        End Using
        Return rows
    End Function
End Class
