Imports System.IO
Imports System.Threading
Imports System.Windows.Forms
Imports BatchXpert_DB_Administration_Tool

''' <summary>Backup and restore through the command line, metrics and clean-up through the window.</summary>
Public Class InstalledDatabasesTests
    Implements IClassFixture(Of InstalledDatabasesFixture)

    Private ReadOnly _Sql As InstalledDatabasesFixture

    Public Sub New(sql As InstalledDatabasesFixture)
        _Sql = sql
    End Sub

    <Fact>
    Public Sub BackupThenRestoreBringsBackRowsDeletedInBetween()
        _Sql.Scalar("BDE", "INSERT INTO BDE_MANUAL_OP (TELEGR_NO, TIME_ID) VALUES (7, GETDATE())")
        ' The space in the backup's file name checks that the quoted value reaches the tool as one
        ' argument.
        Dim backup As String = SqlStandInFixture.Quoted(Path.Combine(_Sql.Folder, "BDE with space.bak"))
        Dim bde As String = SqlStandInFixture.Quoted(_Sql.ConnectionString("BDE"))
        Assert.Equal(0, _Sql.RunTool("-backup", "-f=" & backup, "-sql=" & bde))
        ' The row is deleted only after the backup, so the count of exactly 1 after the restore
        ' shows it came back from the file.
        _Sql.Scalar("BDE", "DELETE FROM BDE_MANUAL_OP WHERE TELEGR_NO = 7")

        Assert.Equal(0, _Sql.RunTool("-restore", "-f=" & backup, "-sql=" & bde))
        Assert.Equal(1, CInt(_Sql.Scalar("BDE", "SELECT COUNT(*) FROM BDE_MANUAL_OP WHERE TELEGR_NO = 7")))

        ' Again with -bde, whose connection in the settings carries the OLE DB provider keyword.
        _Sql.Scalar("BDE", "DELETE FROM BDE_MANUAL_OP WHERE TELEGR_NO = 7")
        ' The config goes into the tool's own folder because RunTool removes BX_INSTALLATION_PATH,
        ' so that folder is the installation the tool reads for -bde.
        Dim config As String = _Sql.WriteBatchXpertConfig(AppDomain.CurrentDomain.BaseDirectory)
        Try
            ' Every setting written holds one "<value>", so all three connections get the provider
            ' prefix, not only BDE's.
            File.WriteAllText(config, File.ReadAllText(config).Replace("<value>", "<value>Provider=SQLOLEDB.1;"))
            Assert.Equal(0, _Sql.RunTool("-restore", "-f=" & backup, "-bde"))
        Finally
            File.Delete(config)
        End Try
        Assert.Equal(1, CInt(_Sql.Scalar("BDE", "SELECT COUNT(*) FROM BDE_MANUAL_OP WHERE TELEGR_NO = 7")))
    End Sub

    <Fact>
    Public Sub BackupWithDateNamesTheFileAfterThe24HourClock()
        ' The tool runs in the time zone (Etc/GMT-14 … Etc/GMT+12) where it is now about a quarter past three in the afternoon.
        Dim offset As Integer = CInt(Math.Round(15.25 - DateTime.UtcNow.TimeOfDay.TotalHours + 24)) Mod 24
        ' Example: at 10:00 UTC, 15.25 − 10 + 24 = 29.25 rounds to 29, and 29 Mod 24 gives 5, so
        ' TZ is Etc/GMT-5, which is UTC+5 and local 15:00. At 00:30 UTC the result is 15; that is
        ' above 14, so it becomes −9, giving Etc/GMT+9 and local 15:30.
        If offset > 14 Then offset -= 24
        Dim folder As String = Directory.CreateDirectory(Path.Combine(_Sql.Folder, "dated")).FullName
        ' The tool is started with UseShellExecute False and inherits this process's environment,
        ' so the TZ set here reaches it.
        Environment.SetEnvironmentVariable("TZ", "Etc/GMT" & If(offset > 0, "-", "+") & Math.Abs(offset))
        Try
            Assert.Equal(0, _Sql.RunTool("-backup", "-date", "-f=" & SqlStandInFixture.Quoted(Path.Combine(folder, "BDE.bak")), "-sql=" & SqlStandInFixture.Quoted(_Sql.ConnectionString("BDE"))))
        Finally
            ' TZ is cleared again so that later tool runs in this process use the normal zone.
            Environment.SetEnvironmentVariable("TZ", Nothing)
        End Try
        ' Rounding leaves the local time between about 14:45 and 15:45, so the hour is 14 or 15. A
        ' 12-hour clock would show 02 or 03 and fail the pattern.
        Assert.Matches(" 1[45]_\d\d\.bak$", Directory.GetFiles(folder).Single())
    End Sub

    <Fact>
    Public Sub WindowShowsTheMetricsAndDeletesBatchesOlderThanTheAgeChosen()
        ' One batch is 400 days old and one is 10 days old. With the one-year age chosen below,
        ' only the first is deleted, which leaves a count of 1 and PRID 2.
        _Sql.Scalar("BDE", "INSERT INTO BDE_CHARGE (PRID, TIME_ID) VALUES (1, DATEADD(day, -400, GETDATE()))")
        _Sql.Scalar("BDE", "INSERT INTO BDE_CHARGE (PRID, TIME_ID) VALUES (2, DATEADD(day, -10, GETDATE()))")
        ' These variables point the window, which runs in this process, at the fixture's folder
        ' and its BatchXpert.config.
        Environment.SetEnvironmentVariable("BX_INSTALLATION_PATH", _Sql.Folder)
        Environment.SetEnvironmentVariable("BX_DATA_PATH", Path.Combine(_Sql.Folder, "data"))
        Using window As New Main()
            window.Show()
            Dim batches As Control = window.Controls.Find("TextBoxBatchCount", True).Single()
            Assert.Equal("2", WaitFor(Function() batches.Text, "2"))
            ' The version box and the remove button are found by searching down from two levels
            ' above the batch count.
            Dim administration As Control = batches.Parent.Parent
            Assert.Equal("1.6.0.0", administration.Controls.Find("TextBoxVersion", True).Single().Text)

            ' The age dialog opens modally: a timer answers it with one year.
            Dim answer As New System.Windows.Forms.Timer With {.Interval = 100}
            ' ShowDialog blocks the click until the dialog closes. The timer still ticks in the
            ' dialog's message loop, and setting DialogResult closes the dialog. Stopping the
            ' timer first means it answers only once.
            AddHandler answer.Tick,
                Sub()
                    For Each dialog In Application.OpenForms.OfType(Of DeleteOldBdeDataSelectionDialog)().ToList()
                        answer.Stop()
                        dialog.SelectedAge = TimeSpan.FromDays(365)
                        dialog.DialogResult = DialogResult.OK
                    Next
                End Sub
            answer.Start()
            DirectCast(administration.Controls.Find("ButtonRemoveBatches", True).Single(), Button).PerformClick()

            Assert.Equal("1", WaitFor(Function() batches.Text, "1"))
            Assert.Equal(2, CInt(_Sql.Scalar("BDE", "SELECT PRID FROM BDE_CHARGE")))
        End Using
    End Sub

    <Fact>
    Public Sub LogWithAWarningWithoutOriginIsLoaded()
        _Sql.Scalar("BDE", "INSERT INTO BDE_LOG (TIME, CATEGORY, MESSAGE) VALUES (GETDATE(), 'WARNING', 'Disk almost full')")
        Dim events = DBLogEventProvider.GetLogEvents(New SeldaRio.BatchXpert.DataBase.BDE(_Sql.ConnectionString("BDE")))
        Assert.Contains(events, Function(logEvent) logEvent.Message = "Disk almost full" AndAlso logEvent.Origen = "")
    End Sub

    <Fact>
    Public Sub AgeDialogTakesADateLessThanThirtyDaysBackAsThirtyDays()
        Using dialog As New DeleteOldBdeDataSelectionDialog()
            dialog.SelectedDate = DateTime.Now.AddDays(-7)
            Assert.Equal(30, dialog.SelectedAge.TotalDays)
        End Using
    End Sub

    ''' <summary>
    ''' This polls on the test thread, which also owns the window. DoEvents lets the form process
    ''' its messages and update while the test waits. After 20 s it returns whatever value is
    ''' current, so the assert reports the actual text.
    ''' </summary>
    Private Shared Function WaitFor(value As Func(Of String), expected As String) As String
        Dim deadline As DateTime = DateTime.Now.AddSeconds(20)
        While value() <> expected AndAlso DateTime.Now < deadline
            Application.DoEvents()
            Thread.Sleep(50)
        End While
        Return value()
    End Function
End Class
