' Lists the six template keys that RtfRecipeReport loads, all tied to that report type. The two
' list methods return the same keys in the same order, one built with GetTemplate and one with
' GetDefaultTemplate. A third method checks whether file-based templates can be loaded.
Imports SeldaRio.BatchXpert.Reporting.Core.Rtf

Namespace SeldaRio.BatchXpert.Reporting.RecipeReport
    Public Class RtfRecipeReportTemplateProvider
        Inherits RtfTemplateProvider


        ''' <summary>
        ''' Keys must match those fetched in RtfRecipeReport.OnReportInit.
        ''' </summary>
        Public Shared Function GetTemplates() As List(Of RtfTemplate)
            Return New List(Of RtfTemplate) From {
                GetTemplate(GetType(RtfRecipeReport), "DocumentHeader"),
                GetTemplate(GetType(RtfRecipeReport), "DocumentFooter"),
                GetTemplate(GetType(RtfRecipeReport), "RecipeClassHeader"),
                GetTemplate(GetType(RtfRecipeReport), "RecipeHeader"),
                GetTemplate(GetType(RtfRecipeReport), "RecipeStep"),
                GetTemplate(GetType(RtfRecipeReport), "Setpoint")
            }
        End Function

        ''' <summary>
        ''' Same keys and order as GetTemplates.
        ''' </summary>
        Public Shared Function GetDefaultTemplates() As List(Of RtfTemplate)
            Return New List(Of RtfTemplate) From {
                GetDefaultTemplate(GetType(RtfRecipeReport), "DocumentHeader"),
                GetDefaultTemplate(GetType(RtfRecipeReport), "DocumentFooter"),
                GetDefaultTemplate(GetType(RtfRecipeReport), "RecipeClassHeader"),
                GetDefaultTemplate(GetType(RtfRecipeReport), "RecipeHeader"),
                GetDefaultTemplate(GetType(RtfRecipeReport), "RecipeStep"),
                GetDefaultTemplate(GetType(RtfRecipeReport), "Setpoint")
            }
        End Function

        ''' <summary>
        ''' Probes only the DocumentHeader key, taking it to stand for all six.
        ''' </summary>
        Public Shared Function FileBaseTemplatesAvailable() As Boolean
            Return New RtfFileTemplate(GetType(RtfRecipeReport), "DocumentHeader").CanLoad
        End Function

    End Class

End Namespace
