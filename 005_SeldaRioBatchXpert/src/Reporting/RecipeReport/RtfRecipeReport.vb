' Renders one recipe as an RTF document: a document header, a recipe header, then for each recipe
' class a class header followed by its steps, each step followed by its setpoints, then a footer.
' OnReportInit fetches the six templates by key into fields that DoRendering reads, so it must run
' before rendering. Progress is measured in recipe classes, not steps. On cancellation rendering
' returns before the footer.
Imports SeldaRio.BatchXpert.DataBase.BatchConfiguration
Imports SeldaRio.BatchXpert.Reporting.Core.Rtf

Namespace SeldaRio.BatchXpert.Reporting.RecipeReport
    Public Class RtfRecipeReport
        Inherits RtfReport

        Private _Recipe As Recipe
        Private _DocumentHeader As RtfTemplate
        Private _DocumentFooter As RtfTemplate
        Private _RecipeClassHeader As RtfTemplate
        Private _RecipeHeader As RtfTemplate
        Private _RecipeStep As RtfTemplate
        Private _Setpoint As RtfTemplate

        Public Sub New(Recipe As Recipe)
            MyBase.New("Recipe")
            ' The recipe is checked here because the title line below and every rendering step
            ' read from it.
            If Recipe Is Nothing Then Throw New ArgumentException("Recipe can not be NULL", "Recipe")
            _Recipe = Recipe
            ReportTitle = "Recipe " & _Recipe.No & "-" & _Recipe.Name
        End Sub


        Protected Overrides Sub OnReportInit()
            ' Keys here must match those listed by RtfRecipeReportTemplateProvider.
            MyBase.OnReportInit()
            _DocumentHeader = RtfTemplateProvider.GetTemplate(Me.GetType, "DocumentHeader")
            _DocumentFooter = RtfTemplateProvider.GetTemplate(Me.GetType, "DocumentFooter")
            _RecipeClassHeader = RtfTemplateProvider.GetTemplate(Me.GetType, "RecipeClassHeader")
            _RecipeHeader = RtfTemplateProvider.GetTemplate(Me.GetType, "RecipeHeader")
            _RecipeStep = RtfTemplateProvider.GetTemplate(Me.GetType, "RecipeStep")
            _Setpoint = RtfTemplateProvider.GetTemplate(Me.GetType, "Setpoint")

            ' All six templates fetched above are registered, in an order that differs from the
            ' order they are rendered in.
            Templates.Add(_DocumentFooter)
            Templates.Add(_DocumentHeader)
            Templates.Add(_RecipeClassHeader)
            Templates.Add(_RecipeHeader)
            Templates.Add(_RecipeStep)
            Templates.Add(_Setpoint)
        End Sub


        Protected Overrides Sub DoRendering()
            ReportTitle = "Recipe " & _Recipe.No & "-" & _Recipe.Name

            AppendDocumentTemplate(_DocumentHeader)
            AppendDocumentTemplate(_RecipeHeader, _Recipe)

            ' A class with many steps still advances Progress by one; with 3 classes the total is
            ' 3.
            ProgressTotal = _Recipe.RecipeClasses.Count

            For Each recClass As RecipeClass In _Recipe.RecipeClasses
                AppendDocumentTemplate(_RecipeClassHeader, recClass)
                For Each recStep As RecipeStep In recClass.RecipeSteps
                    AppendDocumentTemplate(_RecipeStep, recStep)
                    For Each setpoint As RecipeParameter In recStep.RecipeParameters
                        ' Each setpoint row is filled from two sources, the recipe parameter and
                        ' its Parameter.
                        AppendDocumentTemplate(_Setpoint, setpoint, setpoint.Parameter)
                    Next
                Next
                ' Checked only after a whole class with its steps and setpoints is written; Return
                ' skips the footer, so a cancelled document ends without it.
                If (CancellationPending) Then Return
                Progress += 1
            Next
            AppendDocumentTemplate(_DocumentFooter)
        End Sub
    End Class
End Namespace
