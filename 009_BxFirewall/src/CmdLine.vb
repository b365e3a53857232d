Imports SeldaRio.CommandLine

''' <summary>
''' The switches of this tool, read once from the command line of the process.
''' </summary>
Public Class CmdLine
    ''' <summary>
    ''' Created on first access, so the switches are registered and parsed once and then shared.
    ''' </summary>
    Private Shared _Instance As CmdLine
    Public Shared ReadOnly Property Instance As CmdLine
        Get
            If _Instance Is Nothing Then _Instance = New CmdLine
            Return _Instance
        End Get
    End Property

    ''' <summary>
    ''' Kept as a field so ShowHelp prints from the same parser that holds the five switches.
    ''' </summary>
    Private Parser As New CommandLineParser

    ''' <summary>
    ''' Each Description is the text PrintHelp lists next to the switch name.
    ''' </summary>
    Public ReadOnly Property Install As New BooleanCmdArguement("Install") With {.Description = "Installs the default BatchXpert firewall exceptions"}
    Public ReadOnly Property Uninstall As New BooleanCmdArguement("Uninstall") With {.Description = "Removes the default BatchXpert firewall exceptions"}
    Public ReadOnly Property ListRules As New BooleanCmdArguement("ListRules") With {.Description = "Lists the default BatchXpert firewall exceptions and their state"}
    Public ReadOnly Property ArePortsEnabled As New BooleanCmdArguement("ArePortsEnabled") With {.Description = "Exit code 1 when all default exceptions are installed and enabled, else 0"}
    Public ReadOnly Property IsEchoEnabled As New BooleanCmdArguement("IsEchoEnabled") With {.Description = "Exit code 1 when ICMP echo (ping) is enabled, else 0"}

    Private Sub New()
        ' The property initializers have already run when this body starts, so the five argument
        ' objects exist here; they must be in Parser.Arguments before DefaultCmdLineHandling so
        ' the parser can fill them.
        Parser.Arguments.AddRange({Install, Uninstall, ListRules, ArePortsEnabled, IsEchoEnabled})
        Parser.DefaultCmdLineHandling()
    End Sub

    Public Sub ShowHelp()
        Parser.PrintHelp()
    End Sub
End Class
