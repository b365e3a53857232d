Option Strict Off

Imports System
Imports System.Data.Objects.DataClasses
Imports System.Runtime.Serialization
Imports System.Xml.Serialization


Namespace Global.SeldaRio.BatchXpert.DataBase
''' <summary>
''' Entity Framework entity for one named audit setting in AuditModel.
''' </summary>
<Serializable()>
<EdmEntityTypeAttribute(NamespaceName:="AuditModel", Name:="AuditSetting")>
<DataContractAttribute(IsReference:=True)>
Public Class AuditSetting
    Inherits EntityObject
    ''' <summary>
    ''' Sets the two non-nullable properties. SettingValue and AdditionalInfo stay Nothing until
    ''' set.
    ''' </summary>
    Public Shared Function CreateAuditSetting(auditSettingID As Integer, settingName As String) As AuditSetting
        ' The setters run here rather than the fields being assigned directly, so change reporting
        ' happens and a Nothing settingName throws before any object is returned.
        Dim newAuditSetting As AuditSetting = New AuditSetting()
        newAuditSetting.AuditSettingID = auditSettingID
        newAuditSetting.SettingName = settingName
        Return newAuditSetting
    End Function
    ''' <summary>
    ''' Backing field for the entity key; it holds 0 until the key is assigned.
    ''' </summary>
    Private _AuditSettingID As Integer
    <EdmScalarPropertyAttribute(EntityKeyProperty:=True, IsNullable:=False)>
    <DataMemberAttribute()>
    Public Property AuditSettingID() As Integer 
        Get
            Return _AuditSettingID
        End Get
        Set(value As Integer)
            ' A change is reported only when the key value really differs.
            If (_AuditSettingID <> value) Then
                ' The Changing and Changed calls wrap the assignment so that the tracker sees the
                ' old value before it is replaced, and the new value afterwards.
                ReportPropertyChanging("AuditSettingID")
                _AuditSettingID = StructuralObject.SetValidValue(value)
                ReportPropertyChanged("AuditSettingID")
            End If
        End Set
    End Property
    ''' <summary>
    ''' The column is non-nullable, yet this field starts as Nothing after New AuditSetting() and
    ''' keeps that value until SettingName is set.
    ''' </summary>
    Private _SettingName As String
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=False)>
    <DataMemberAttribute()>
    Public Property SettingName() As String 
        Get
            Return _SettingName
        End Get
        Set(value As String)
            ' Unlike the key setter, this one has no equality check, so assigning the same name
            ' again still reports a change.
            ReportPropertyChanging("SettingName")
            ' False makes a null SettingName fail, because the column is non-nullable.
            _SettingName = StructuralObject.SetValidValue(value, False)
            ReportPropertyChanged("SettingName")
        End Set
    End Property
    ''' <summary>
    ''' Optional text. A record made by CreateAuditSetting leaves this field as Nothing.
    ''' </summary>
    Private _SettingValue As String
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)>
    <DataMemberAttribute()>
    Public Property SettingValue() As String 
        Get
            Return _SettingValue
        End Get
        Set(value As String)
            ' Every assignment is reported, including one that sets Nothing over Nothing.
            ReportPropertyChanging("SettingValue")
            ' SettingValue and AdditionalInfo accept Nothing.
            _SettingValue = StructuralObject.SetValidValue(value, True)
            ReportPropertyChanged("SettingValue")
        End Set
    End Property
    Private _AdditionalInfo As String
    <EdmScalarPropertyAttribute(EntityKeyProperty:=False, IsNullable:=True)>
    <DataMemberAttribute()>
    Public Property AdditionalInfo() As String 
        Get
            Return _AdditionalInfo
        End Get
        Set(value As String)
            ReportPropertyChanging("AdditionalInfo")
            ' This follows the same pattern as SettingValue: Nothing is accepted and stored as
            ' given, and every assignment is reported as a change.
            _AdditionalInfo = StructuralObject.SetValidValue(value, True)
            ReportPropertyChanged("AdditionalInfo")
        End Set
    End Property
End Class
End Namespace
