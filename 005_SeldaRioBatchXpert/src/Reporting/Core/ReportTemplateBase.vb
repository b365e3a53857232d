' Base for report templates in which every capability flag defaults to False and the matching
' Save, Delete and Edit throw NotSupportedException, so a derived template enables an operation by
' overriding the flag and the method together. Load must always be implemented, though ReportBase
' calls it only when CanLoad is True.
Namespace SeldaRio.BatchXpert.Reporting.Core
<CLSCompliant(True)>
Public MustInherit Class ReportTemplateBase

    Private _Report As System.Type
    Private _TemplateName As String
    Private _DislplayName As String

    Public Overridable ReadOnly Property CanLoad() As Boolean
        Get
            Return False
        End Get
    End Property
    Public Overridable ReadOnly Property CanSave() As Boolean
        Get
            Return False
        End Get
    End Property
    Public Overridable ReadOnly Property CanDelete() As Boolean
        Get
            Return False
        End Get
    End Property
    Public Overridable ReadOnly Property CanEdit() As Boolean
        Get
            Return False
        End Get
    End Property

    Public MustOverride Sub Load()
    Public Overridable Sub Save()
        Throw New NotSupportedException("Template Type '" & Me.GetType().Name & "' can not be saved")
    End Sub
    Public Overridable Sub Delete()
        Throw New NotSupportedException("Template Type '" & Me.GetType().Name & "' can not be Deleted")
    End Sub
    Public Overridable Sub Edit()
        Throw New NotSupportedException("Template Type '" & Me.GetType().Name & "' can not be Edited")
    End Sub

    Public ReadOnly Property Report() As Type
        Get
            Return _Report
        End Get
    End Property
    Public ReadOnly Property TemplateName() As String
        Get
            Return _TemplateName
        End Get
    End Property
    Public Property DislplayName() As String
        Get
            Return _DislplayName
        End Get
        Set(ByVal value As String)
            _DislplayName = value
        End Set
    End Property
    ''' <summary>
    ''' Returns the raw TemplateName, not the display name.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return TemplateName
    End Function
    ''' <summary>
    ''' TemplateName must not be Nothing, because the display name is derived from it right away
    ''' through StartsWith.
    ''' </summary>
    Public Sub New(ByVal Report As System.Type, ByVal TemplateName As String)
        _Report = Report
        _TemplateName = TemplateName
        DislplayName = TryCreateFriendlyDisplayName
    End Sub
    ''' <summary>
    ''' Strips a known prefix with a case-sensitive match: 'ManOp_Daily' gives 'Daily' and
    ''' 'BR_Stock' gives 'Stock', while any other name is used unchanged.
    ''' </summary>
    Private Function TryCreateFriendlyDisplayName() As String
        If TemplateName.StartsWith("ManOp_") Then
            Return TemplateName.Substring(6)
        ElseIf TemplateName.StartsWith("BR_") Then
            Return TemplateName.Substring(3)
        Else
            Return TemplateName
        End If
    End Function

    Public MustOverride ReadOnly Property CreationDate As DateTime
    Public MustOverride ReadOnly Property ModificationDate As DateTime
End Class
End Namespace
