Imports System.Reflection

''' <summary>
''' Named by the ServiceKnownType attributes of ISyncServer and ISyncServerCallback: the serializable
''' types of this program, which the messages may carry.
''' </summary>
Public NotInheritable Class KnownTypesProvider
    Public Shared Function GetKnownTypes(provider As ICustomAttributeProvider) As IEnumerable(Of Type)
        Return GetType(KnownTypesProvider).Assembly.GetTypes().Where(Function(t) t.IsSerializable AndAlso t.IsPublic AndAlso Not t.IsEnum).ToList
    End Function
End Class
