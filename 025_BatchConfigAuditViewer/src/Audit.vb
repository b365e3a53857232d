Imports SeldaRio.BatchXpert.DataBase

''' <summary>
''' The connections of the program, all to the BatchConfig database: the audit model, the connection
''' the auditing is installed over, the one the historic rows are read over, and the configuration.
''' </summary>
Public Class Audit
    Public Shared ReadOnly Instance As New AuditEntities(SeldaRio.BatchXpert.DataBase.BatchConfig.DefaultSQLConnectionString)
    Public Shared ReadOnly DefaultSql As New SqlClient.SqlConnection(SeldaRio.BatchXpert.DataBase.BatchConfig.DefaultSQLConnectionString)
    Public Shared ReadOnly HistoricalDataSql As New SqlClient.SqlConnection(SeldaRio.BatchXpert.DataBase.BatchConfig.DefaultSQLConnectionString)
    Public Shared ReadOnly BatchConfig As New SeldaRio.BatchXpert.DataBase.BatchConfig(SeldaRio.BatchXpert.DataBase.BatchConfig.DefaultSQLConnectionString)
End Class
