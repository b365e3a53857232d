Imports System.Data.SqlClient
Imports SeldaRio.BatchXpert.DataBase

''' <summary>
''' One trend point: a value and its time, together with the number and start time of the batch it
''' belongs to.
''' </summary>
Public Class BDETrendValue
    Public Property BDETrendItem As BDETrendParameterItem
    Public Property Time As Date
    Public Property Value As Single
    Public Property BatchNo As Integer
    Public Property BatchStartTime As Date
End Class
