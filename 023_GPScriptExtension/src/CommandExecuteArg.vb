Imports System

Partial Public Class GPScriptExtensionManager
''' <summary>
''' Event argument carrying one command string, nested in GPScriptExtensionManager and referenced
''' through that class.
''' </summary>
Public Class CommandExecuteArg
    Inherits EventArgs

    Private _Command As String
    Public Property Command() As String
        Get
            Return _Command
        End Get
        Set(ByVal value As String)
            _Command = value
        End Set
    End Property
End Class
End Class
