Imports System.Reflection

''' <summary>
''' One entry of the function catalogue: a public member of a report type, as offered in the menus and in the
''' autocomplete list of the script editor.
''' </summary>
Public MustInherit Class ReportingFunctionDescriptionBase

    Private _MemberInfo As MemberInfo

    Protected Sub New(member As MemberInfo)
        _MemberInfo = member
    End Sub

    Public ReadOnly Property MemberInfo As MemberInfo
        Get
            Return _MemberInfo
        End Get
    End Property

    ''' <summary>
    ''' The type the member was listed for, so that inherited members are grouped under it.
    ''' </summary>
    Public ReadOnly Property Parent As Type
        Get
            Return _MemberInfo.ReflectedType
        End Get
    End Property

    Public Function GetName() As String
        Return _MemberInfo.Name
    End Function

    ''' <summary>
    ''' The text inserted into a script, e.g. "Unit(ClassNo)" or "Prid".
    ''' </summary>
    Public MustOverride Function GetSignature() As String

    ''' <summary>
    ''' The signature with the type it belongs to and its result type, e.g. "BatchSumReader.Unit(ClassNo) As Unit".
    ''' </summary>
    Public MustOverride Function GetFunctionSignatureWithParent() As String

End Class

''' <summary>
''' A method of a report type.
''' </summary>
Public Class ReportingFunctionDescription
    Inherits ReportingFunctionDescriptionBase

    Public Sub New(method As MethodInfo)
        MyBase.New(method)
    End Sub

    Public Overrides Function GetSignature() As String
        Dim method As MethodInfo = CType(MemberInfo, MethodInfo)
        Return method.Name & "(" & String.Join(", ", method.GetParameters.Select(Function(p) p.Name)) & ")"
    End Function

    Public Overrides Function GetFunctionSignatureWithParent() As String
        Return Parent.Name & "." & GetSignature() & " As " & CType(MemberInfo, MethodInfo).ReturnType.Name
    End Function

End Class

''' <summary>
''' A property of a report type.
''' </summary>
Public Class ReportingPropertyDescription
    Inherits ReportingFunctionDescriptionBase

    Public Sub New(prop As PropertyInfo)
        MyBase.New(prop)
    End Sub

    Public Overrides Function GetSignature() As String
        Return MemberInfo.Name
    End Function

    Public Overrides Function GetFunctionSignatureWithParent() As String
        Return Parent.Name & "." & GetSignature() & " As " & CType(MemberInfo, PropertyInfo).PropertyType.Name
    End Function

End Class
