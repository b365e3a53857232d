Imports System.Data.SqlClient
Imports System.Threading

Public Class ServerAvailabilityChecker
    ''' <summary>
    ''' Connects to master instead of the configured catalog, so the check passes before any project
    ''' database is attached. The loop makes RetryCount + 1 attempts, for example 4 when RetryCount
    ''' is 3. It sleeps RetryTime after every failure, including the last, and a negative RetryCount
    ''' makes no attempt and returns False.
    ''' </summary>
    Public Shared Function isServerAvailable(ByVal connectionString As String, ByVal RetryCount As Integer, ByVal RetryTime As TimeSpan) As Boolean

        Dim [cstr] As New SqlConnectionStringBuilder(connectionString)
        [cstr].InitialCatalog = "master"

        Using con As New SqlConnection([cstr].ToString())
            For i As Integer = 0 To RetryCount Step 1
                Try
                    con.Open()
                    ' Leaving the Using block closes the connection, so the check holds no open
                    ' connection.
                    Return True
                Catch ex As Exception
                    Thread.Sleep(CInt(RetryTime.TotalMilliseconds))
                End Try
            Next
            Return False
        End Using

    End Function
End Class
