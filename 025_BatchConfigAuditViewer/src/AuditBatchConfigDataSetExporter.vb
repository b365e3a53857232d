' Builds a BatchConfigDataSet showing the batch configuration as it stood at a chosen moment, read
' through one shared SqlConnection. CreateDataSet walks every table of the typed data set. Most
' tables are filled from a per-table recovery query given the date, while five reference tables
' are read whole, as they are now, after the loop. The connection is locked for the whole export,
' and it is opened and closed here only when it arrives closed. TableExported fires once after
' each table is filled, so a listener can count progress against the data set's table count.
Imports SeldaRio.BatchXpert.DataBase
Imports System.Data.SqlClient

Public Class AuditBatchConfigDataSetExporter

    ''' <summary>
    ''' This connection is shared with the caller. Each export locks on this object, so other code
    ''' locking on the same connection waits until the export ends.
    ''' </summary>
    Private Conection As SqlConnection

    Public Sub New(ByVal dbConection As SqlConnection)
        Me.Conection = dbConection
    End Sub

    Public Event TableExported As EventHandler
    ''' <summary>
    ''' Returns a new data set on each call. On a database error the exception propagates and no
    ''' partial data set is returned.
    ''' </summary>
    Public Function CreateDataSet(ByVal pointInTime As Date) As BatchConfigDataSet
        Dim retVal As New BatchConfigDataSet
        ' The validation and cascading switches are set before any Fill, so rows can be loaded
        ' table by table without the data set reacting to each added row.
        retVal.ConsistencyValidationDisabled = True
        retVal.LimitValidationDisabled = True
        ' Tables are filled in the data set's own order, with the reference tables last, so a
        ' child table may be filled before its parent. With constraints off, keys are not checked
        ' while loading.
        retVal.EnforceConstraints = False
        retVal.CascadingAddingDeletingDisabled = True

        SyncLock Conection
            Dim openedHere As Boolean = False
            Try
                ' A connection that is not Closed is used as it is.
                If (Conection.State = ConnectionState.Closed) Then
                    Conection.Open()
                    openedHere = True
                End If


                Dim dataAdapter As SqlDataAdapter
                Dim sqlCommand As SqlCommand

                For Each myTable As DataTable In retVal.Tables

                    'for some tables a special functions should be used
                    'check for special cases:
                    If myTable.TableName = "BC_LIMITS" OrElse myTable.TableName = "BC_PARAM_TYPES" _
                    OrElse myTable.TableName = "BC_PARAM_VISU" OrElse myTable.TableName = "BC_VERSION" OrElse myTable.TableName = "BC_UNIT_CM" Then
                        ' These five tables are skipped here and filled after the loop. Keeping
                        ' this list and the blocks below in step gives exactly one fill and one
                        ' event per table.
                        Continue For
                    End If
                    'all other tables are recovered at the given point in time:

                    Dim command As String = String.Format("Select * from {0}_TableRecovery  (@Date)", myTable.TableName)
                    ' For a table named BC_X, the query reads BC_X_TableRecovery(@Date), with the
                    ' point in time passed as a DateTime parameter.
                    sqlCommand = New SqlCommand(command, Conection)
                    sqlCommand.Parameters.Add("@Date", SqlDbType.DateTime).Value = pointInTime
                    dataAdapter = New SqlDataAdapter(sqlCommand)
                    ' This multiplies the current timeout. With the SqlCommand default of 30
                    ' seconds, each recovery query may run up to 150 seconds, while the
                    ' reference-table queries below keep the default.
                    sqlCommand.CommandTimeout = sqlCommand.CommandTimeout * 5
                    dataAdapter.Fill(myTable)
                    RaiseEvent TableExported(Me, EventArgs.Empty)
                Next

                'special case for BC_LIMITS:
                Dim sqlText As String = "Select * from BC_LIMITS"
                sqlCommand = New SqlCommand(sqlText, Conection)
                dataAdapter = New SqlDataAdapter(sqlCommand)
                ' Reference tables ignore pointInTime and return their present contents.
                dataAdapter.Fill(retVal.BC_LIMITS)
                RaiseEvent TableExported(Me, EventArgs.Empty)

                'special case for BC_PARAM_TYPES:
                sqlText = "Select * from BC_PARAM_TYPES"
                sqlCommand = New SqlCommand(sqlText, Conection)
                dataAdapter = New SqlDataAdapter(sqlCommand)
                dataAdapter.Fill(retVal.BC_PARAM_TYPES)
                RaiseEvent TableExported(Me, EventArgs.Empty)

                'special case for BC_PARAM_VISU:
                sqlText = "Select * from BC_PARAM_VISU"
                sqlCommand = New SqlCommand(sqlText, Conection)
                dataAdapter = New SqlDataAdapter(sqlCommand)
                dataAdapter.Fill(retVal.BC_PARAM_VISU)
                RaiseEvent TableExported(Me, EventArgs.Empty)

                'special case for BC_VERSION:
                sqlText = "Select * from BC_VERSION"
                sqlCommand = New SqlCommand(sqlText, Conection)
                dataAdapter = New SqlDataAdapter(sqlCommand)
                dataAdapter.Fill(retVal.BC_VERSION)
                RaiseEvent TableExported(Me, EventArgs.Empty)

                'special case for BC_UNIT_CM:
                sqlText = "Select * from BC_UNIT_CM"
                sqlCommand = New SqlCommand(sqlText, Conection)
                dataAdapter = New SqlDataAdapter(sqlCommand)
                dataAdapter.Fill(retVal.BC_UNIT_CM)
                RaiseEvent TableExported(Me, EventArgs.Empty)

                Return retVal
            Catch ex As Exception
                Throw
            Finally
                ' The connection is closed on every exit only if it was opened here; a connection
                ' that was already open is left open for the caller.
                If openedHere Then
                    Conection.Close()
                End If
            End Try
        End SyncLock
    End Function
End Class
