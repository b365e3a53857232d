Option Strict Off

Imports System.Runtime.Serialization
Imports System.Xml.Serialization

Namespace Global.SeldaRio.BatchXpert.DataBase

    ''' <summary>
    ''' Entity Framework entity for one changed column of an audit header in AuditModel: the column's
    ''' old and new value as text.
    ''' </summary>
    <Serializable()>
    <EdmEntityTypeAttribute(NamespaceName:="AuditModel", Name:="AuditDetail")>
    <DataContractAttribute(IsReference:=True)>
    Public Class AuditDetail
        Inherits EntityObject

        ''' <summary>
        ''' The entity key of the detail row; the database fills it through IDENTITY(1,1).
        ''' </summary>
        Private _AuditDetailID As Integer
        <EdmScalarPropertyAttribute(EntityKeyProperty:=True, IsNullable:=False)>
        <DataMemberAttribute()>
        Public Property AuditDetailID() As Integer
            Get
                Return _AuditDetailID
            End Get
            Set(value As Integer)
                ' This is the only setter in the class that reports a change only when the value
                ' differs; the others report on every assignment.
                If (_AuditDetailID <> value) Then
                    ReportPropertyChanging("AuditDetailID")
                    ' For a value type, SetValidValue returns the value as given.
                    _AuditDetailID = StructuralObject.SetValidValue(value)
                    ReportPropertyChanged("AuditDetailID")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Points to the AuditHeader row the change belongs to. It is Long because that column is
        ''' bigint.
        ''' </summary>
        Private _AuditHeaderID As Long
        <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=False)>
        <DataMemberAttribute()>
        Public Property AuditHeaderID() As Long
            Get
                Return _AuditHeaderID
            End Get
            Set(value As Long)
                ' ReportPropertyChanging and ReportPropertyChanged must bracket the field write so
                ' that the ObjectContext records the property as modified.
                ReportPropertyChanging("AuditHeaderID")
                _AuditHeaderID = StructuralObject.SetValidValue(value)
                ReportPropertyChanged("AuditHeaderID")
            End Set
        End Property

        ''' <summary>
        ''' The column name as the trigger writes it, with brackets, for example "[NAME]".
        ''' </summary>
        Private _ColumnName As String
        <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=False)>
        <DataMemberAttribute()>
        Public Property ColumnName() As String
            Get
                Return _ColumnName
            End Get
            Set(value As String)
                ReportPropertyChanging("ColumnName")
                ' IsNullable False: Entity Framework raises a ConstraintException when Nothing is
                ' assigned here.
                _ColumnName = StructuralObject.SetValidValue(value, False)
                ReportPropertyChanged("ColumnName")
            End Set
        End Property

        ''' <summary>
        ''' The value before the change, as text. It is NULL for inserts, because the trigger writes
        ''' NULL as the old value of inserted rows.
        ''' </summary>
        Private _OldValue As String
        <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)>
        <DataMemberAttribute()>
        Public Property OldValue() As String
            Get
                Return _OldValue
            End Get
            Set(value As String)
                ReportPropertyChanging("OldValue")
                ' True allows Nothing, matching the NULL that the trigger stores.
                _OldValue = StructuralObject.SetValidValue(value, True)
                ReportPropertyChanged("OldValue")
            End Set
        End Property

        ''' <summary>
        ''' The value after the change, as text. It is NULL for deletes, because the trigger writes
        ''' NULL as the new value of deleted rows.
        ''' </summary>
        Private _NewValue As String
        <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)>
        <DataMemberAttribute()>
        Public Property NewValue() As String
            Get
                Return _NewValue
            End Get
            Set(value As String)
                ReportPropertyChanging("NewValue")
                _NewValue = StructuralObject.SetValidValue(value, True)
                ReportPropertyChanged("NewValue")
            End Set
        End Property

        ''' <summary>
        ''' XmlIgnore and SoapIgnore keep XML and SOAP serialization from following the link to the
        ''' header. DataMember includes it for data contracts, where IsReference:=True on the class
        ''' handles the reference back.
        ''' </summary>
        <XmlIgnoreAttribute()>
        <SoapIgnoreAttribute()>
        <DataMemberAttribute()>
        <EdmRelationshipNavigationPropertyAttribute("AuditModel", "fkAuditHeader", "AuditHeader")>
        Public Property AuditHeader() As AuditHeader
            Get
                ' The relationship name and role must match the EdmRelationshipAttribute
                ' "AuditModel.fkAuditHeader" declared in AuditEntities.vb; the reference is
                ' resolved through the entity's RelationshipManager.
                Return DirectCast(Me, IEntityWithRelationships).RelationshipManager.GetRelatedReference(Of AuditHeader)("AuditModel.fkAuditHeader", "AuditHeader").Value
            End Get
            Set(value As AuditHeader)
                ' Assigning Value re-points this detail to another header through the same
                ' relationship reference.
                DirectCast(Me, IEntityWithRelationships).RelationshipManager.GetRelatedReference(Of AuditHeader)("AuditModel.fkAuditHeader", "AuditHeader").Value = value
            End Set
        End Property
    End Class

End Namespace
