Option Strict Off

Imports System.Data.Entity.Core.EntityClient
Imports System.Data.Entity.Core.Metadata.Edm

<Assembly: EdmSchemaAttribute()>
<Assembly: EdmRelationshipAttribute("AuditModel", "fkAuditHeader", "AuditHeader", RelationshipMultiplicity.One, GetType(Global.SeldaRio.BatchXpert.DataBase.AuditHeader), "AuditDetail", RelationshipMultiplicity.Many, GetType(Global.SeldaRio.BatchXpert.DataBase.AuditDetail), True)>

Namespace Global.SeldaRio.BatchXpert.DataBase

    ''' <summary>
    ''' The Entity Framework context of the audit tables (AuditModel; its model files are embedded in
    ''' this program), on the SQL Server connection string given.
    ''' </summary>
    Public Class AuditEntities
        Inherits ObjectContext

        Public Sub New(ByVal sqlConnectionString As String)
            MyBase.New(New EntityConnectionStringBuilder With {
                .Metadata = "res://*/AuditModel.csdl|res://*/AuditModel.ssdl|res://*/AuditModel.msl",
                .Provider = "System.Data.SqlClient",
                .ProviderConnectionString = sqlConnectionString}.ToString(), "AuditEntities")
            ' With lazy loading on, navigation properties such as AuditDetail.AuditHeader can load
            ' related rows when first read.
            ContextOptions.LazyLoadingEnabled = True
        End Sub

        ''' <summary>
        ''' Each read returns a new ObjectSet over this same context for the AuditHeaders entity
        ''' set.
        ''' </summary>
        Public ReadOnly Property AuditHeaders() As ObjectSet(Of AuditHeader)
            Get
                Return CreateObjectSet(Of AuditHeader)("AuditHeaders")
            End Get
        End Property

        ''' <summary>
        ''' The audit settings rows, keyed by the IDs in Constants.
        ''' </summary>
        Public ReadOnly Property AuditSettings() As ObjectSet(Of AuditSetting)
            Get
                Return CreateObjectSet(Of AuditSetting)("AuditSettings")
            End Get
        End Property
    End Class

End Namespace
