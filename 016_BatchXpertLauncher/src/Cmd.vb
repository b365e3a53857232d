Imports SeldaRio.CommandLine

''' <summary>
''' The launcher's command line: -noui (no splash screen), -shutdown (shut the system down instead of starting it)
''' and -nostart (start the visualisation without starting its project).
''' </summary>
Public Class Cmd

    Private Shared _Instance As Cmd

    Public Shared ReadOnly Property Instance As Cmd
        Get
            If _Instance Is Nothing Then _Instance = New Cmd
            Return _Instance
        End Get
    End Property

    Public ReadOnly cmdArgNoUI As New BooleanCmdArguement("noui")
    Public ReadOnly cmdArgShutdown As New BooleanCmdArguement("shutdown")
    Public ReadOnly cmdNoStart As New BooleanCmdArguement("nostart")

    Private Sub New()
        Dim parser As New CommandLineParser
        parser.Arguments.AddRange({cmdArgNoUI, cmdArgShutdown, cmdNoStart})
        parser.Parse(Environment.GetCommandLineArgs.Skip(1))
    End Sub

End Class
