' Collects version numbers, sizes and row counts from three SQL Server databases and judges
' whether their versions fit together. GetMetrics creates an instance and fills it by calling the
' three loaders in a fixed order. Each loader opens its own connection, stores its results in
' private fields and closes the connection in a Finally block. A database that is not found leaves
' its version as Nothing, which the Installed properties read as not installed. The BatchConfig
' loader falls back to the BDE version, so the BDE loader must run first.
Imports SeldaRio.Logging
Imports System.Data.SqlClient

Public Class DatabaseMetrics
    Private Shared Log As New Logger("DatabaseMetrics")

    Public ReadOnly Property DatabasesAreCompatible As Boolean
        Get
            If BdeInstalled AndAlso BatchConfigInstalled Then
                If BatchConfigVersion < New Version("1.6.0.0") Then 'when databases where still compatible, 1.6.0.0 is the first outoffsync versin
                    'when BC's verison is less than 1.6.0.0, the BDE and BatchConfig version can only be compatible with each other - but not with Material!
                    If MaterialInstalled Then
                        Return False
                    Else
                        Return BDEVersion = BatchConfigVersion
                    End If
                Else
                    'BatchConfig at version 1.6.0.0 or higher requires that all three databases exist with exactly equal version numbers - otherwise they are incompatible
                    If Not MaterialInstalled Then
                        Return False
                    Else
                        Return BDEVersion = BatchConfigVersion And BDEVersion = MaterialVersion
                    End If
                End If
            End If
            ' Reached when BDE or BatchConfig is not installed.
            Return False
        End Get
    End Property
    ''' <summary>
    ''' True only when none of the three versions was loaded.
    ''' </summary>
    Public ReadOnly Property NoDatabaseInstalled As Boolean
        Get
            Return Not BdeInstalled And Not BatchConfigInstalled And Not MaterialInstalled
        End Get
    End Property

    ''' <summary>
    ''' Installed means that a version was read, because the loaders leave the version field as
    ''' Nothing when the database does not exist.
    ''' </summary>
    Public ReadOnly Property BdeInstalled As Boolean
        Get
            Return Not IsNothing(BDEVersion)
        End Get
    End Property
    Public ReadOnly Property BatchConfigInstalled As Boolean
        Get
            Return Not IsNothing(BatchConfigVersion)
        End Get
    End Property
    Public ReadOnly Property MaterialInstalled As Boolean
        Get
            Return Not IsNothing(MaterialVersion)
        End Get
    End Property

    Public ReadOnly Property BDEVersion As Version
        Get
            Return _BDEVersion
        End Get
    End Property
    Public ReadOnly Property BatchConfigVersion As Version
        Get
            Return _BatchConfigVersion
        End Get
    End Property
    Public ReadOnly Property MaterialVersion As Version
        Get
            Return _MaterialVersion
        End Get
    End Property
    Public ReadOnly Property BdeSize As String
        Get
            Return _BdeSize
        End Get
    End Property
    Public ReadOnly Property BatchConfigSize As String
        Get
            Return _BatchConfigSize
        End Get
    End Property
    Public ReadOnly Property MaterialSize As String
        Get
            Return _MaterialSize
        End Get
    End Property
    Public ReadOnly Property BdeBatchCount As Integer
        Get
            Return _BdeBatchCount
        End Get
    End Property
    Public ReadOnly Property BdeManOpCount As Integer
        Get
            Return _BdeManOpCount
        End Get
    End Property

    ''' <summary>
    ''' These fields are written only by the loader methods. Each stays Nothing or zero for a
    ''' database that was not found.
    ''' </summary>
    Private _BDEVersion As Version
    Private _BatchConfigVersion As Version
    Private _MaterialVersion As Version
    Private _BdeSize As String
    Private _BatchConfigSize As String
    Private _MaterialSize As String
    Private _BdeBatchCount As Integer
    Private _BdeManOpCount As Integer

    ''' <summary>
    ''' GetBatchConfigMetrics reads BDEVersion as its fallback, so BDE must be loaded first. An
    ''' exception from any loader propagates, and no instance is returned.
    ''' </summary>
    Public Shared Function GetMetrics(ByVal bde As String, ByVal batchconfig As String, ByVal material As String) As DatabaseMetrics
        Dim dbm As New DatabaseMetrics
        dbm.GetBdeMetrics(bde)
        dbm.GetBatchConfigMetrics(batchconfig)
        dbm.GetMaterialConfigMetrics(material)
        Return dbm
    End Function


    Public Sub GetBdeMetrics(ByVal con As String)
        Dim bdeCon As SqlConnection = Nothing
        Try
            ' A missing database is not treated as an error: a warning is logged and every BDE
            ' field stays unset.
            If Not SeldaRio.SQL.SQLTools.DatabaseExists(con) Then
                Log.Warning("No Bde Database Installed")
                Return
            End If

            bdeCon = New SqlConnection
            bdeCon.ConnectionString = con
            bdeCon.Open()
            _BdeSize = SeldaRio.SQL.SQLTools.GetDatabaseSize(con)

            Dim cmd As New SqlCommand("SELECT max(Version) from BDE_VERSION", bdeCon)
            Try
                _BDEVersion = New Version(cmd.ExecuteScalar.ToString)

            Catch ex As SqlException
                ' SQL Server error 208 means an invalid object name, here a missing BDE_VERSION
                ' table, so the database is taken as version 1.0.0.0. Other SQL errors are logged,
                ' rethrown, and then logged again by the outer handler.
                If ex.Number = 208 Then
                    _BDEVersion = New Version("1.0.0.0")
                Else
                    Log.Error("Error while loading BDE database version", ex)
                    Throw
                End If
            End Try
            cmd = New SqlCommand("SELECT Count(PRID) from BDE_CHARGE", bdeCon)
            ' COUNT returns an integer, which is zero for an empty table.
            _BdeBatchCount = CInt(cmd.ExecuteScalar)
            cmd = New SqlCommand("SELECT Count(TELEGR_NO) from BDE_MANUAL_OP", bdeCon)
            _BdeManOpCount = CInt(cmd.ExecuteScalar)
        Catch ex As Exception
            Log.Error("Error while loading BDE database Metrics", ex)
            Throw
        Finally
            ' The Nothing check covers the early return, where no connection was created.
            If Not bdeCon Is Nothing Then
                If bdeCon.State = ConnectionState.Open Then bdeCon.Close()
            End If
        End Try
    End Sub
    Public Sub GetBatchConfigMetrics(ByVal con As String)
        Dim batchconfigCon As SqlConnection = Nothing
        Try
            If Not SeldaRio.SQL.SQLTools.DatabaseExists(con) Then
                Log.Warning("No BatchConfig Database Installed")
                Return
            End If
            batchconfigCon = New SqlConnection
            batchconfigCon.ConnectionString = con
            batchconfigCon.Open()
            _BatchConfigSize = SeldaRio.SQL.SQLTools.GetDatabaseSize(con)

            'get version (not in 1.4.0.0 so do workaround)
            Dim cmd As New SqlCommand("SELECT max(Version) from BC_VERSION", batchconfigCon)
            _BatchConfigVersion = New Version(cmd.ExecuteScalar.ToString)
        Catch ex As SqlException
            If ex.Number = 208 Then
                'No Version Table --> Pre 1.4.0.0
                _BatchConfigVersion = If(BDEVersion Is Nothing, New Version("1.0.0.0"), BDEVersion)
            Else
                Log.Error("Error while loading BDE database version", ex)
                Throw
            End If
        Finally
            If Not batchconfigCon Is Nothing Then
                If batchconfigCon.State = ConnectionState.Open Then batchconfigCon.Close()
            End If
        End Try
    End Sub
    Public Sub GetMaterialConfigMetrics(ByVal con As String)
        ' Unlike the other loaders, this one returns before the Try without logging when the
        ' database is absent.
        If Not SeldaRio.SQL.SQLTools.DatabaseExists(con) Then
            Return
        End If

        Dim materialCon As SqlConnection = Nothing
        Try
            materialCon = New SqlConnection
            materialCon.ConnectionString = con
            materialCon.Open()
            _MaterialSize = SeldaRio.SQL.SQLTools.GetDatabaseSize(con)

            'get version
            Dim cmd As New SqlCommand("SELECT max(Version) from M_VERSION", materialCon)
            _MaterialVersion = New Version(cmd.ExecuteScalar.ToString)
        Catch ex As Exception
            Log.Error("Error while loading Material database version", ex)
            Throw
        Finally
            If Not materialCon Is Nothing Then
                If materialCon.State = ConnectionState.Open Then materialCon.Close()
            End If
        End Try
    End Sub
End Class
