' Chooses which kind of audit tree node to build for one audit header, based solely on the audited
' table's name, and returns it as the common AuditTreeNode base type. Recipes, recipe steps, step
' setpoints, classes, phases and parameters get their own node types. Eleven tables share
' CMAuditTreeNode, and every other table falls back to DefaultAuditTreeNode. The label a node
' shows and the historic lookups it runs depend on this choice, so a table that needs its own
' handling must be added as a Case here.
Imports BatchConfig_AuditViewer.AuditTreeNode

Public Class AuditTreeNodeFactory

    Public Shared Function GetAuditTreeNode(ByVal AuditHeader As AuditHeader) As AuditTreeNode


        Dim AuditTreeNode As AuditTreeNode

        ' The match is against the full bracketed, schema-qualified string, so "[dbo].[BC_PARAMS]"
        ' selects ParameterAuditTreeNode while an unbracketed "BC_PARAMS" drops through to Case
        ' Else.
        Select Case AuditHeader.TableName

            Case "[dbo].[BC_ACT]"

                AuditTreeNode = New CMAuditTreeNode(AuditHeader)


            Case "[dbo].[BC_DIN]"

                AuditTreeNode = New CMAuditTreeNode(AuditHeader)


            Case "[dbo].[BC_AIN]"

                AuditTreeNode = New CMAuditTreeNode(AuditHeader)


            Case "[dbo].[BC_FC]"

                AuditTreeNode = New CMAuditTreeNode(AuditHeader)


            Case "[dbo].[BC_MODULEX]"

                AuditTreeNode = New CMAuditTreeNode(AuditHeader)


            Case "[dbo].[BC_MSG]"

                AuditTreeNode = New CMAuditTreeNode(AuditHeader)


            Case "[dbo].[BC_PID]"

                AuditTreeNode = New CMAuditTreeNode(AuditHeader)


            Case "[dbo].[BC_SWITCH]"

                AuditTreeNode = New CMAuditTreeNode(AuditHeader)


            Case "[dbo].[BC_UNITS]"

                AuditTreeNode = New CMAuditTreeNode(AuditHeader)


            Case "[dbo].[BC_VALUES]"

                AuditTreeNode = New CMAuditTreeNode(AuditHeader)

            Case "[dbo].[BC_COUNTER]"

                AuditTreeNode = New CMAuditTreeNode(AuditHeader)


            Case "[dbo].[BC_PLCS]"

                AuditTreeNode = New DefaultAuditTreeNode(AuditHeader)
            Case "[dbo].[BC_RECIPE_TEXT]"

                AuditTreeNode = New DefaultAuditTreeNode(AuditHeader)
            Case "[dbo].[BC_RECIPES]"

                AuditTreeNode = New RecipeAuditTreeNode(AuditHeader)


            Case "[dbo].[BC_STEP_PHASES]"

                AuditTreeNode = New RecipeStepAuditTreeNode(AuditHeader)

            Case "[dbo].[BC_STEP_SETPOINTS]"

                AuditTreeNode = New RecipeParameterAuditTreeNode(AuditHeader)

            Case "[dbo].[BC_AREAS]"

                AuditTreeNode = New DefaultAuditTreeNode(AuditHeader)

            Case "[dbo].[BC_CLASSES]"

                AuditTreeNode = New ClassAuditTreeNode(AuditHeader)


            Case "[dbo].[BC_PHASES]"

                AuditTreeNode = New PhaseAuditTreeNode(AuditHeader)

            Case "[dbo].[BC_PARAMS]"

                AuditTreeNode = New ParameterAuditTreeNode(AuditHeader)

            Case "[dbo].[BC_PROPERTIES]"

                AuditTreeNode = New DefaultAuditTreeNode(AuditHeader)

            ' Any unlisted table still gets a DefaultAuditTreeNode, so every path assigns the
            ' variable and the function never returns Nothing.
            Case Else

                AuditTreeNode = New DefaultAuditTreeNode(AuditHeader)

        End Select

        Return AuditTreeNode

    End Function
End Class
