' Audit view model that adds nothing to the base class: its LoadHistoricData override is empty, so
' it queries no historic rows.
Imports SeldaRio.Commons
Imports SeldaRio.BatchXpert
Imports SeldaRio.BatchXpert.DataBase
Imports SeldaRio.BatchXpert.BxLanguageConverter
Imports System.Data.SqlClient

Public Class DefaultAuditVM
    Inherits AuditViewModelBase

    Public Sub New(AuditHeader As AuditHeader)
        MyBase.New(AuditHeader)
    End Sub

    Protected Overrides Sub LoadHistoricData()
    End Sub

End Class
