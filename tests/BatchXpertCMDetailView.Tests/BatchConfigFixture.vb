Imports System.IO
Imports TestSupport

''' <summary>
''' Starts the SQL Server stand-in on a free loopback port with a BatchConfig database made from the shipped schema
''' (one controller with the actuator 1 "Valve 1" and the user "engineer" who may edit control modules), points the
''' suite's settings at it (BatchXpert.config in a temporary installation folder), stops it after.
''' </summary>
Public NotInheritable Class BatchConfigFixture
    Inherits SqlStandIn

    Public Sub New()
        MyBase.New(Path.Combine(Path.GetTempPath(), "CMDetailView.Tests." & Guid.NewGuid().ToString("N")), "sql")
        Try
            CreateDatabases("BatchConfig")
            Scalar("BatchConfig", "INSERT INTO BC_ENG_UNITS (TEXT_0, TEXT_1, TEXT_2) VALUES (@p0, @p0, @p0)", "kg")
            Scalar("BatchConfig", "INSERT INTO BC_PLCS (NO, TEXT_0, TEXT_1, TEXT_2, PLC_ADDRESS, PLC_TYPE, PLC_CONN_PARAMS) VALUES (@p0, @p1, @p1, @p1, @p2, @p3, @p4)",
                    1, "PLC 1", "127.0.0.1", "S7", "")
            Scalar("BatchConfig", "INSERT INTO BC_ACT (BC_PLC_NO, NO, CODE, TEXT_0, TEXT_1, TEXT_2, MAINT_SW, MAINT_RUNTIME, MAINT_SW_VAL, MAINT_RUNTIME_VAL, COMMENT, " &
                    "IO_ADRESS, STATION_ADRESS, STATION_NAME, FBA1_IO_ADRESS, FBA2_IO_ADRESS, IO_TYPE) VALUES (@p0, @p0, @p1, @p2, @p2, @p2, @p3, @p3, @p3, @p3, @p4, @p5, @p0, @p6, @p4, @p4, @p3)",
                    1, "V1", "Valve 1", 0, "", "E1.0", "ET200")
            Scalar("BatchConfig", "INSERT INTO BC_USERS (ID, USER_NAME, PASSWORD, FLAGS, DEFAULT_LANG_ID) VALUES (@p0, @p1, @p2, @p3, @p4)",
                    1, "engineer", WeldeNia.LoginHelper.GetPasswordKey(1, "secret"), 1 << (WeldeNia.LoginHelper.EditorUserLevel.PlantConfigEdit - 1), 0)
        Catch
            Dispose()
            Throw
        End Try
        WriteBatchXpertConfig(Folder, "BatchConfig")
    End Sub

    Public Overrides Function ConnectionString(database As String) As String
        Return String.Format("Data Source=127.0.0.1,{0};Initial Catalog={1};User ID=sa;Password=sa", Port, database)
    End Function

    Public Overloads Function Scalar(sql As String) As Object
        Return Scalar("BatchConfig", sql)
    End Function
End Class
