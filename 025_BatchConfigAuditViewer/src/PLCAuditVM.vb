' Names a PLC audit entry as "PLC<NO> - <text>". GetName first reads the [NO] and [TEXT_0] columns
' from the audit details, using old values for updates and deletes and new values for inserts. For
' an update that lacks either column, it calls BeginLoadHistoricData. LoadHistoricData then reads
' the PLC row from the audited table's recovery function at the audit's date and overwrites both
' parts.
Imports SeldaRio.Commons
Imports SeldaRio.BatchXpert
Imports SeldaRio.BatchXpert.DataBase
Imports SeldaRio.BatchXpert.BxLanguageConverter
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Public Class PLCAuditVM
    Inherits AuditViewModelBase

    Public Sub New(AuditHeader As AuditHeader)
        MyBase.New(AuditHeader)
    End Sub

    ''' <summary>
    ''' Historic data
    ''' </summary>
    ''' <remarks></remarks>
    Private _PLC As DataRow

    ''' <summary>
    ''' Shared by GetName and LoadHistoricData. When no historic row comes back, the historic load
    ''' keeps whatever GetName found; "??" marks a part not yet known.
    ''' </summary>
    Private Code As String = "??"
    Private PLCtext As String = "??"
    Protected Overrides Function GetName() As String
        ' Reset on every call so values from an earlier call do not carry over.
        Code = "??"
        PLCtext = "??"
        Select Case AuditAction
            Case AuditViewModelBase.AuditActions.Update

                For Each ad In AuditHeader.AuditDetails
                    If ad.ColumnName = "[TEXT_0]" Then
                        PLCtext = ad.OldValue
                    End If
                    If ad.ColumnName = "[NO]" Then
                        Code = "PLC" & ad.OldValue
                    End If
                Next

                ' An update that changed only the text has no [NO] detail, so GetName returns "??
                ' - <old text>" and the historic lookup supplies the code. Deletes and inserts
                ' never trigger the lookup.
                If Code = "??" Or PLCtext = "??" Then
                    BeginLoadHistoricData()
                End If

            Case AuditViewModelBase.AuditActions.Delete

                For Each ad In AuditHeader.AuditDetails
                    If ad.ColumnName = "[TEXT_0]" Then
                        PLCtext = ad.OldValue
                    End If
                    If ad.ColumnName = "[NO]" Then
                        Code = "PLC" & ad.OldValue
                    End If
                Next

            Case AuditViewModelBase.AuditActions.New
                For Each ad In AuditHeader.AuditDetails
                    If ad.ColumnName = "[TEXT_0]" Then
                        PLCtext = ad.NewValue
                    End If
                    If ad.ColumnName = "[NO]" Then
                        Code = "PLC" & ad.NewValue
                    End If
                Next
        End Select

        Return Code & " - " & PLCtext
    End Function

    Private Shared Function IsSafeSqlName(Name As String) As Boolean
        Return Name IsNot Nothing AndAlso Regex.IsMatch(Name, "^[\w.]+$")
    End Function

    Private Sub GetHistoricAuditData(AuditHeader As AuditHeader)
        ' A name such as "[Table]" loses its brackets before being spliced into the function name.
        ' A name with any other character ends the lookup, and _PLC stays Nothing.
        Dim TableName As String = AuditHeader.TableName.Replace("[", "").Replace("]", "")
        If Not IsSafeSqlName(TableName) Then Exit Sub
        Dim Command As New SqlCommand("Select * from " & TableName & "_TableRecoveryRow (@Date,@NO)")
        Command.CommandTimeout = 5 * Command.CommandTimeout

        Command.Parameters.Add("@Date", SqlDbType.DateTime).Value = GetDateToConsider(AuditHeader)
        Command.Parameters.Add("@NO", SqlDbType.Int).Value = AuditHeader.PrimaryKey

        Dim DT = ExecuteHistoricalQuery(Command)
        If DT.Rows.Count > 0 Then _PLC = DT.Rows(0)

    End Sub

    Protected Overrides Sub LoadHistoricData()
        GetHistoricAuditData(AuditHeader)
        If Not _PLC Is Nothing Then
            Code = "PLC" & _PLC.Item("NO")
            PLCtext = _PLC.Item(GetLangFiledName())
        End If
        Name = Code & " - " & PLCtext
    End Sub

End Class
