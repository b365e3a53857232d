Imports SeldaRio.CommandLine

''' <summary>
''' The command line: /PlcNo (the controller shown first), /Profinet or /Profibus (the n-th network of that type
''' shown first) and /AutoRefresh (refresh every 5 s), e.g. /PlcNo=1 /Profibus=1 /AutoRefresh.
''' </summary>
Public Class CmdLineArgs

    Private Shared _Instance As CmdLineArgs

    Public Shared ReadOnly Property Instance As CmdLineArgs
        Get
            If _Instance Is Nothing Then _Instance = New CmdLineArgs(Environment.GetCommandLineArgs.Skip(1))
            Return _Instance
        End Get
    End Property

    Public ReadOnly PlcNo As New IntegerCmdArguement("PlcNo")
    Public ReadOnly Profinet As New IntegerCmdArguement("Profinet", 1)
    Public ReadOnly Profibus As New IntegerCmdArguement("Profibus", 1)
    Public ReadOnly AutoRefresh As New BooleanCmdArguement("AutoRefresh")

    Private Sub New(args As IEnumerable(Of String))
        Dim parser As New CommandLineParser
        parser.Arguments.AddRange({PlcNo, Profinet, Profibus, AutoRefresh})
        parser.Parse(args)
    End Sub

End Class
