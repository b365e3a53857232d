' Picks the view model class for an audit header from its table name, so that each kind of table
' gets its own way of naming the audited record. The name is compared as a whole string that
' includes the schema and the brackets. Any other spelling, such as "BC_ACT" without brackets,
' reaches Case Else and gets DefaultAuditVM.
Imports SeldaRio.BatchXpert
Imports SeldaRio.BatchXpert.DataBase
Imports System.Data.SqlClient

Public Class AuditViewModelFactory

    Public Shared Function GetAuditTreeNode(ByVal AuditHeader As AuditHeader) As AuditViewModelBase

        ' The eleven module tables from BC_ACT to BC_COUNTER all share CMAuditVM, which names a
        ' record by its code and text. The tables after them each get their own class.
        Select Case AuditHeader.TableName
            Case "[dbo].[BC_ACT]"
                Return New CMAuditVM(AuditHeader)
            Case "[dbo].[BC_DIN]"
                Return New CMAuditVM(AuditHeader)
            Case "[dbo].[BC_AIN]"
                Return New CMAuditVM(AuditHeader)
            Case "[dbo].[BC_FC]"
                Return New CMAuditVM(AuditHeader)
            Case "[dbo].[BC_MODULEX]"
                Return New CMAuditVM(AuditHeader)
            Case "[dbo].[BC_MSG]"
                Return New CMAuditVM(AuditHeader)
            Case "[dbo].[BC_PID]"
                Return New CMAuditVM(AuditHeader)
            Case "[dbo].[BC_SWITCH]"
                Return New CMAuditVM(AuditHeader)
            Case "[dbo].[BC_UNITS]"
                Return New CMAuditVM(AuditHeader)
            Case "[dbo].[BC_VALUES]"
                Return New CMAuditVM(AuditHeader)
            Case "[dbo].[BC_COUNTER]"
                Return New CMAuditVM(AuditHeader)

            Case "[dbo].[BC_UNIT_CM]"
                Return New CMUnitAuditVM(AuditHeader)

            Case "[dbo].[BC_PLCS]"
                Return New PLCAuditVM(AuditHeader)

            Case "[dbo].[BC_RECIPE_TEXT]"
                Return New RecipeTextAuditVM(AuditHeader)

            Case "[dbo].[BC_RECIPES]"
                Return New RecipeAuditVM(AuditHeader)
            Case "[dbo].[BC_STEP_PHASES]"
                Return New RecipeStepAuditVM(AuditHeader)

            ' Step setpoints go to RecipeParameterAuditVM, while BC_PARAMS further down goes to
            ' ParameterAuditVM; the two parameter tables are named differently.
            Case "[dbo].[BC_STEP_SETPOINTS]"
                Return New RecipeParameterAuditVM(AuditHeader)

            ' BC_AREAS and BC_PROPERTIES are listed, but they end in DefaultAuditVM exactly as an
            ' unlisted table would.
            Case "[dbo].[BC_AREAS]"
                Return New DefaultAuditVM(AuditHeader)
            Case "[dbo].[BC_CLASSES]"
                Return New ClassAuditVM(AuditHeader)
            Case "[dbo].[BC_PHASES]"
                Return New PhaseAuditVM(AuditHeader)
            Case "[dbo].[BC_PARAMS]"
                Return New ParameterAuditVM(AuditHeader)
            Case "[dbo].[BC_PROPERTIES]"
                Return New DefaultAuditVM(AuditHeader)

            Case Else
                Return New DefaultAuditVM(AuditHeader)
        End Select

    End Function

End Class
