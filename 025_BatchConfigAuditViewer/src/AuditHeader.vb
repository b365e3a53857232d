' Defines an Entity Framework entity for one audit record about an operation on a table row. It
' records when the operation happened, from which host, user and application, which table and
' operation, up to five key values, and optional text and a row version. Each scalar property
' wraps a private field and brackets its write with ReportPropertyChanging and
' ReportPropertyChanged, so the owning context's change tracking sees it.
' StructuralObject.SetValidValue enforces the nullability declared in each EDM attribute.
' CreateAuditHeader fills the required members in one call, and AuditDetails reaches related
' detail entities through the relationship manager rather than through a field.
Option Strict Off

Imports System
Imports System.Data.Objects.DataClasses
Imports System.Runtime.Serialization
Imports System.Xml.Serialization


Namespace Global.SeldaRio.BatchXpert.DataBase
''' <summary>
''' With Serializable and with DataContract set to IsReference=True, a header and its details can be
''' serialized with shared references kept. The links from header to detail and back then neither
''' repeat objects nor loop.
''' </summary>
<Serializable()>
<EdmEntityTypeAttribute(NamespaceName:="AuditModel", Name:="AuditHeader")>
<DataContractAttribute(IsReference:=True)>
Public Class AuditHeader
    Inherits EntityObject
    ''' <summary>
    ''' Sets only the members marked IsNullable:=False, so SQLStatement, PrimaryKey2 to PrimaryKey5,
    ''' RowDescription, SecondaryRow and RowVersion stay Nothing. A Nothing string argument here
    ''' makes the matching setter throw, because those setters pass False to SetValidValue.
    ''' </summary>
    Public Shared Function CreateAuditHeader(auditHeaderID As Long, auditDate As Date, hostName As String, sysUser As String, application As String, tableName As String, operation As String, primaryKey As String) As AuditHeader
        Dim newAuditHeader As AuditHeader = New AuditHeader()
        ' Each assignment goes through the property setter, so change notifications are raised
        ' even on a new object that no context tracks yet.
        newAuditHeader.AuditHeaderID = auditHeaderID
        newAuditHeader.AuditDate = auditDate
        newAuditHeader.HostName = hostName
        newAuditHeader.SysUser = sysUser
        newAuditHeader.Application = application
        newAuditHeader.TableName = tableName
        newAuditHeader.Operation = operation
        newAuditHeader.PrimaryKey = primaryKey
        Return newAuditHeader
    End Function
    Private _AuditHeaderID As Long
    ''' <summary>
    ''' Marked as the entity key, so this value identifies the record to the context.
    ''' </summary>
    <EdmScalarPropertyAttribute(EntityKeyProperty:=True, IsNullable:=False)>
    <DataMemberAttribute()>
    Public Property AuditHeaderID() As Long 
        Get
            Return _AuditHeaderID
        End Get
        Set(value As Long)
            ' Only this setter skips the notifications when the value is unchanged. The other
            ' setters report a change on every assignment, even when the value is the same.
            If (_AuditHeaderID <> value) Then
                ReportPropertyChanging("AuditHeaderID")
                _AuditHeaderID = StructuralObject.SetValidValue(value)
                ReportPropertyChanged("AuditHeaderID")
            End If
        End Set
    End Property
    Private _AuditDate As Date
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=False)>
    <DataMemberAttribute()>
    Public Property AuditDate() As Date 
        Get
            Return _AuditDate
        End Get
        Set(value As Date)
            ReportPropertyChanging("AuditDate")
            _AuditDate = StructuralObject.SetValidValue(value)
            ReportPropertyChanged("AuditDate")
        End Set
    End Property
    Private _HostName As String
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=False)>
    <DataMemberAttribute()>
    Public Property HostName() As String 
        Get
            Return _HostName
        End Get
        Set(value As String)
            ReportPropertyChanging("HostName")
            ' Passing False makes SetValidValue throw on Nothing, matching IsNullable:=False on
            ' this property.
            _HostName = StructuralObject.SetValidValue(value, False)
            ReportPropertyChanged("HostName")
        End Set
    End Property
    Private _SysUser As String
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=False)>
    <DataMemberAttribute()>
    Public Property SysUser() As String 
        Get
            Return _SysUser
        End Get
        Set(value As String)
            ReportPropertyChanging("SysUser")
            _SysUser = StructuralObject.SetValidValue(value, False)
            ReportPropertyChanged("SysUser")
        End Set
    End Property
    Private _Application As String
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=False)>
    <DataMemberAttribute()>
    Public Property Application() As String 
        Get
            Return _Application
        End Get
        Set(value As String)
            ReportPropertyChanging("Application")
            _Application = StructuralObject.SetValidValue(value, False)
            ReportPropertyChanged("Application")
        End Set
    End Property
    Private _TableName As String
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=False)>
    <DataMemberAttribute()>
    Public Property TableName() As String 
        Get
            Return _TableName
        End Get
        Set(value As String)
            ReportPropertyChanging("TableName")
            _TableName = StructuralObject.SetValidValue(value, False)
            ReportPropertyChanged("TableName")
        End Set
    End Property
    Private _Operation As String
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=False)>
    <DataMemberAttribute()>
    Public Property Operation() As String 
        Get
            Return _Operation
        End Get
        Set(value As String)
            ReportPropertyChanging("Operation")
            _Operation = StructuralObject.SetValidValue(value, False)
            ReportPropertyChanged("Operation")
        End Set
    End Property
    Private _SQLStatement As String
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)>
    <DataMemberAttribute()>
    Public Property SQLStatement() As String 
        Get
            Return _SQLStatement
        End Get
        Set(value As String)
            ReportPropertyChanging("SQLStatement")
            ' Passing True lets Nothing through, matching IsNullable:=True, so this column may be
            ' left unset.
            _SQLStatement = StructuralObject.SetValidValue(value, True)
            ReportPropertyChanged("SQLStatement")
        End Set
    End Property
    Private _PrimaryKey As String
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=False)>
    <DataMemberAttribute()>
    Public Property PrimaryKey() As String 
        Get
            Return _PrimaryKey
        End Get
        Set(value As String)
            ReportPropertyChanging("PrimaryKey")
            _PrimaryKey = StructuralObject.SetValidValue(value, False)
            ReportPropertyChanged("PrimaryKey")
        End Set
    End Property
    ''' <summary>
    ''' PrimaryKey to PrimaryKey5 hold up to five key values as strings. Only the first is required,
    ''' so a record with one key value leaves the other four Nothing.
    ''' </summary>
    Private _PrimaryKey2 As String
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)>
    <DataMemberAttribute()>
    Public Property PrimaryKey2() As String 
        Get
            Return _PrimaryKey2
        End Get
        Set(value As String)
            ReportPropertyChanging("PrimaryKey2")
            _PrimaryKey2 = StructuralObject.SetValidValue(value, True)
            ReportPropertyChanged("PrimaryKey2")
        End Set
    End Property
    Private _PrimaryKey3 As String
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)>
    <DataMemberAttribute()>
    Public Property PrimaryKey3() As String 
        Get
            Return _PrimaryKey3
        End Get
        Set(value As String)
            ReportPropertyChanging("PrimaryKey3")
            _PrimaryKey3 = StructuralObject.SetValidValue(value, True)
            ReportPropertyChanged("PrimaryKey3")
        End Set
    End Property
    Private _PrimaryKey4 As String
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)>
    <DataMemberAttribute()>
    Public Property PrimaryKey4() As String 
        Get
            Return _PrimaryKey4
        End Get
        Set(value As String)
            ReportPropertyChanging("PrimaryKey4")
            _PrimaryKey4 = StructuralObject.SetValidValue(value, True)
            ReportPropertyChanged("PrimaryKey4")
        End Set
    End Property
    Private _PrimaryKey5 As String
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)>
    <DataMemberAttribute()>
    Public Property PrimaryKey5() As String 
        Get
            Return _PrimaryKey5
        End Get
        Set(value As String)
            ReportPropertyChanging("PrimaryKey5")
            _PrimaryKey5 = StructuralObject.SetValidValue(value, True)
            ReportPropertyChanged("PrimaryKey5")
        End Set
    End Property
    Private _RowDescription As String
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)>
    <DataMemberAttribute()>
    Public Property RowDescription() As String 
        Get
            Return _RowDescription
        End Get
        Set(value As String)
            ReportPropertyChanging("RowDescription")
            _RowDescription = StructuralObject.SetValidValue(value, True)
            ReportPropertyChanged("RowDescription")
        End Set
    End Property
    Private _SecondaryRow As String
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)>
    <DataMemberAttribute()>
    Public Property SecondaryRow() As String 
        Get
            Return _SecondaryRow
        End Get
        Set(value As String)
            ReportPropertyChanging("SecondaryRow")
            _SecondaryRow = StructuralObject.SetValidValue(value, True)
            ReportPropertyChanged("SecondaryRow")
        End Set
    End Property
    ''' <summary>
    ''' As a Nullable(Of Integer), the row version may be absent, and SetValidValue passes Nothing
    ''' through unchanged.
    ''' </summary>
    Private _RowVersion As Nullable(Of Integer)
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)>
    <DataMemberAttribute()>
    Public Property RowVersion() As Nullable(Of Integer) 
        Get
            Return _RowVersion
        End Get
        Set(value As Nullable(Of Integer))
            ReportPropertyChanging("RowVersion")
            _RowVersion = StructuralObject.SetValidValue(value)
            ReportPropertyChanged("RowVersion")
        End Set
    End Property
    ''' <summary>
    ''' XmlIgnore and SoapIgnore stop XML and SOAP serializers from following this link, while
    ''' DataMember keeps it in data-contract serialization.
    ''' </summary>
    <XmlIgnoreAttribute()>
    <SoapIgnoreAttribute()>
    <DataMemberAttribute()>
    <EdmRelationshipNavigationPropertyAttribute("AuditModel", "fkAuditHeader", "AuditDetail")>
    Public Property AuditDetails() As EntityCollection(Of AuditDetail)
        Get
            ' Looks up the collection by relationship name and target role on each read. The
            ' result belongs to this entity's relationship manager and holds only the details that
            ' have been loaded or added.
            Return DirectCast(Me, IEntityWithRelationships).RelationshipManager.GetRelatedCollection(Of AuditDetail)("AuditModel.fkAuditHeader", "AuditDetail")
        End Get
        Set(value As EntityCollection(Of AuditDetail))
            ' Assigning Nothing is ignored and leaves the current collection in place. A non-null
            ' collection is attached as this entity's detail collection.
            If (value IsNot Nothing) Then
                DirectCast(Me, IEntityWithRelationships).RelationshipManager.InitializeRelatedCollection(Of AuditDetail)("AuditModel.fkAuditHeader", "AuditDetail", value)
            End If
        End Set
    End Property
End Class
End Namespace
