' Copies parsed command-line values onto the writable public properties of any settings object,
' matching each property name to a parameter key through reflection.
Namespace Settings
Public Class CommandLineSettingsParser

    Public Shared Sub ParseSettings(Settings As Object)
        ParseSettings(Settings, Environment.CommandLine)
    End Sub

    Public Shared Sub ParseSettings(Settings As Object, cmdLine As String)
        Dim Parser As New CommandLineParser(cmdLine)
        For Each prop As System.Reflection.PropertyInfo In Settings.GetType().GetProperties()
            If prop.CanWrite AndAlso Parser.Items.ContainsKey(prop.Name) Then
                Dim val As Object = Parser(prop.Name)
                ' No conversion is attempted; a value whose runtime type the property cannot
                ' accept is silently skipped.
                If prop.PropertyType.IsAssignableFrom(val.GetType()) Then
                    prop.SetValue(Settings, val, Nothing)
                End If
            End If
        Next
    End Sub

End Class
End Namespace
