''' <summary>SqlRepair.exe on databases that the SQL Server stand-in marks SUSPECT (a damaged page in their files).</summary>
Public Class SqlRepairTests
    Implements IClassFixture(Of DamagedDatabasesFixture)

    Private ReadOnly _Sql As DamagedDatabasesFixture

    Public Sub New(sql As DamagedDatabasesFixture)
        _Sql = sql
    End Sub

    <Fact>
    Public Sub RepairWithDataLossBringsTheDatabaseOnlineWithTheRowsThatCouldBeRead()
        Assert.Equal("SUSPECT", _Sql.Scalar("SELECT state_desc FROM sys.databases WHERE name = 'Repairable'"))
        Assert.Equal(0, _Sql.RunSqlRepair("-database=Repairable", "-allowDataloss=true"))
        Assert.Equal("ONLINE", _Sql.Scalar("SELECT state_desc FROM sys.databases WHERE name = 'Repairable'"))
        Dim rows As Integer = CInt(_Sql.Scalar("SELECT COUNT(*) FROM Repairable.dbo.T"))
        ' The fixture's table holds 10 rows plus their 10×10×10 cross join, 1010 in all; losing
        ' the damaged page must drop some rows but not every one.
        Assert.InRange(rows, 1, DamagedDatabasesFixture.Rows - 1)
    End Sub

    <Fact>
    Public Sub RepairWithoutDataLossEndsWithMinusTwoAndLeavesTheDatabaseSuspect()
        ' RunSqlRepair turns exit codes above 127 back to negatives, so 254 under Mono reads as -2
        ' here.
        Assert.Equal(-2, _Sql.RunSqlRepair("-database=Lost"))
        Assert.Equal("SUSPECT", _Sql.Scalar("SELECT state_desc FROM sys.databases WHERE name = 'Lost'"))
    End Sub
End Class
