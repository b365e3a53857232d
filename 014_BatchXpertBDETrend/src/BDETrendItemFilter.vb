Imports System.Data.SqlClient

''' <summary>
''' By default the window runs from 90 days before construction to the moment of construction, for
''' batch numbers 0 through 100000.
''' </summary>
Public Class BDETrendItemFilter

    Public Property StartTime As Date
    Public Property EndTime As Date
    Public Property StartBatchNo As Integer
    Public Property EndBatchNo As Integer

    Public Sub New()
        StartTime = Now.Subtract(TimeSpan.FromDays(90))
        EndTime = Now
        StartBatchNo = 0
        EndBatchNo = 100000
    End Sub

End Class
