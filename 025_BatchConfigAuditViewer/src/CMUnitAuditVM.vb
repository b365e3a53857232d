' Builds the display name of a unit/control-module audit entry from historic rows looked up at the
' audit's date. GetHistoricAuditData fills Unit from the units recovery function, keyed by
' PrimaryKey and PrimaryKey2. It then fills ControlModule from a function whose name embeds
' PrimaryKey5, keyed by PrimaryKey3 and PrimaryKey4. LoadHistoricData combines both as "unit ->
' module" and uses raw key paths wherever a row is missing.
Imports SeldaRio.Commons
Imports SeldaRio.BatchXpert
Imports SeldaRio.BatchXpert.DataBase
Imports SeldaRio.BatchXpert.BxLanguageConverter
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Public Class CMUnitAuditVM
    Inherits AuditViewModelBase

    Public Sub New(AuditHeader As AuditHeader)
        MyBase.New(AuditHeader)
    End Sub

    Private ControlModule As DataRow
    Private Unit As DataRow

    Private Shared Function IsSafeSqlName(Name As String) As Boolean
        Return Name IsNot Nothing AndAlso Regex.IsMatch(Name, "^[\w.]+$")
    End Function

    Private Sub GetHistoricAuditData(AuditHeader As AuditHeader)
        Dim Command As New SqlCommand("Select * from BC_UNITS_TableRecoveryRow(@Date,@PLC,@ModNo)")
        Command.CommandTimeout = 5 * Command.CommandTimeout
        Command.Parameters.Add("@Date", SqlDbType.DateTime).Value = GetDateToConsider(AuditHeader)
        Command.Parameters.Add("@ModNo", SqlDbType.Int).Value = AuditHeader.PrimaryKey2
        Command.Parameters.Add("@PLC", SqlDbType.Int).Value = AuditHeader.PrimaryKey
        Dim DT = ExecuteHistoricalQuery(Command)
        If DT.Rows.Count > 0 Then Unit = DT.Rows(0)

        ' PrimaryKey5 becomes part of the function name. Any character other than a letter, digit,
        ' underscore or dot skips the second lookup and leaves ControlModule as Nothing.
        If Not IsSafeSqlName(Convert.ToString(AuditHeader.PrimaryKey5)) Then Exit Sub
        Command = New SqlCommand(String.Format("Select * from BC_{0}_TableRecoveryRow(@Date,@PLC,@ModNo)", AuditHeader.PrimaryKey5))
        Command.CommandTimeout = 5 * Command.CommandTimeout
        Command.Parameters.Add("@Date", SqlDbType.DateTime).Value = GetDateToConsider(AuditHeader)
        Command.Parameters.Add("@ModNo", SqlDbType.Int).Value = AuditHeader.PrimaryKey4
        Command.Parameters.Add("@PLC", SqlDbType.Int).Value = AuditHeader.PrimaryKey3
        DT = ExecuteHistoricalQuery(Command)
        If DT.Rows.Count > 0 Then ControlModule = DT.Rows(0)
    End Sub

    Protected Overrides Sub LoadHistoricData()
        GetHistoricAuditData(AuditHeader)
        ' Without a unit row, PrimaryKey 1 and PrimaryKey2 7 give "PLC1.UNITS.7". With a row, the
        ' text is "CODE: text", taken from the column that GetLangFiledName names.
        Dim UnitPart = If(Unit Is Nothing, String.Format("PLC{0}.UNITS.{1}", AuditHeader.PrimaryKey, AuditHeader.PrimaryKey2), String.Format("{0}: {1}", Unit.Item("CODE"), Unit.Item(GetLangFiledName)))
        If Not ControlModule Is Nothing Then
            Name = String.Format("{0} -> {1}: {2}", UnitPart, ControlModule.Item("CODE"), ControlModule.Item(GetLangFiledName))
        Else
            Dim EC = String.Format("PLC{0}.{1}.{2}", AuditHeader.PrimaryKey3, AuditHeader.PrimaryKey5, AuditHeader.PrimaryKey4)
            Name = String.Format("{0} -> {1}", UnitPart, EC)
        End If
    End Sub
End Class
