' Audit node that keeps the base label and does no historic database lookup, because its
' LoadHistoricData override is empty.
Imports BatchConfig_AuditViewer.AuditTreeNode

Public Class DefaultAuditTreeNode
    Inherits AuditTreeNode

    Public Sub New(ByVal AuditHeader As AuditHeader)
        MyBase.New(AuditHeader)
    End Sub

    Protected Overrides Sub LoadHistoricData()

    End Sub


End Class
