Imports TestSupport
Imports SeldaRio.BatchXpert.DataBase
Imports SeldaRio.BatchXpert.DataBase.BatchConfiguration
Imports SeldaRio.BatchXpert.Reporting.Core.Rtf
Imports SeldaRio.BatchXpert.Reporting.RecipeReport

''' <summary>
''' Starts the SQL Server stand-in (bin/SqlServerStandIn.exe) on a free loopback port with an empty
''' data folder and creates the BatchConfig database from the script shipped in DataBase/Sql; a
''' recipe is read from there, as the recipe report needs it.
''' </summary>
Public Class BatchConfigServerFixture
    Implements IDisposable

    Private ReadOnly _Server As New SqlStandIn(Path.Combine(Path.GetTempPath(), "bx-reporting-sql-" & Guid.NewGuid().ToString("N")))

    Public Sub New()
        Try
            _Server.CreateDatabases("BatchConfig")
        Catch
            Dispose()
            Throw
        End Try
    End Sub

    Public Function ConnectionString(catalog As String) As String
        Return _Server.ConnectionString(catalog)
    End Function

    ''' <summary>
    ''' Runs SQL on BatchConfig; the values are its parameters @p0, @p1, ...
    ''' </summary>
    Public Sub Execute(sql As String, ParamArray values() As Object)
        _Server.Scalar("BatchConfig", sql, values)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _Server.Dispose()
    End Sub
End Class

Public Class RecipeReportTests
    Implements IClassFixture(Of TemplateFolderFixture), IClassFixture(Of BatchConfigServerFixture)

    Private ReadOnly _Folder As TemplateFolderFixture
    Private ReadOnly _Server As BatchConfigServerFixture

    Public Sub New(folder As TemplateFolderFixture, server As BatchConfigServerFixture)
        _Folder = folder
        _Server = server
    End Sub

    ''' <summary>
    ''' A recipe of one class with one step and one setpoint; the setpoint row shows the step's
    ''' value (64.5), not the parameter's default (60).
    ''' </summary>
    <Fact>
    Public Sub RecipeReportHoldsRecipeClassStepAndSetpoint()
        _Server.Execute("INSERT INTO BC_AREAS (NO, TEXT_0) VALUES (@p0, @p1)", 1, "Brewhouse")
        _Server.Execute("INSERT INTO BC_CLASSES (NO, BC_AREA_NO, TEXT_0) VALUES (@p0, @p1, @p2)", 1, 1, "Mashing")
        _Server.Execute("INSERT INTO BC_PHASES (ID, NO, BC_CLASS_NO, TEXT_0) VALUES (@p0, @p1, @p2, @p3)", 1, 12, 1, "Heating")
        _Server.Execute("INSERT INTO BC_PARAMS (ID, NO, BC_PHASE_ID, TEXT_0, VAL, MIN_VAL, MAX_VAL, FORMAT, BC_PARAM_TYPE, BC_PARAM_VISU, BC_ENG_UNIT_TEXT, BC_ENUM_NO) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10, @p11)",
                        1, 1, 1, "Mash temperature", 60.0, 0.0, 100.0, "#.##", 0, 0, "degC", 0)
        _Server.Execute("INSERT INTO BC_RECIPE_TEXT (ID, NO, BC_AREA_NO, TEXT_0, VERSION, STATUS, TYPE, CREATOR, CREATED_DATE, CHANGED_BY, CHANGED_DATE) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10)",
                        1, 3, 1, "Pils", "1.2", 0, 0, "brewmaster", New DateTime(2026, 1, 2), "brewer", New DateTime(2026, 2, 3))
        _Server.Execute("INSERT INTO BC_RECIPES (ID, BC_RECIPE_NO, BC_CLASS_NO, VERSION, CHANGED_BY) VALUES (@p0, @p1, @p2, @p3, @p4)", 1, 3, 1, "1", "brewer")
        _Server.Execute("INSERT INTO BC_STEP_PHASES (ID, NO, BC_RECIPE_ID, BC_PHASE_ID) VALUES (@p0, @p1, @p2, @p3)", 1, 1, 1, 1)
        _Server.Execute("INSERT INTO BC_STEP_SETPOINTS (ID, BC_STEP_PHASE_ID, BC_PARAM_ID, VAL) VALUES (@p0, @p1, @p2, @p3)", 1, 1, 1, 64.5)
        For Each template In RtfRecipeReportTemplateProvider.GetDefaultTemplates()
            template.Load()
            Dim file As New RtfFileTemplate(template.Report, template.TemplateName) With {.Rtf = template.Rtf}
            file.Save()
        Next
        Dim recipe = BatchConfiguration.Recipe.GetRecipe(New BatchConfig(_Server.ConnectionString("BatchConfig")), 3, 1)

        For Each content In RenderToFiles(New RtfRecipeReport(recipe), _Folder.DataFolder, "recipe")
            Assert.Contains("Recipe 3 Pils", content)
            Assert.Contains("Class 1 Mashing", content)
            Assert.Contains("Heating", content)
            Assert.Contains("Mash temperature", content)
            Assert.Contains(64.5.ToString("0.##"), content)
            Assert.DoesNotContain("<%", content)
        Next
    End Sub
End Class
