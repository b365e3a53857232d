Imports SeldaRio.CommandLine
Imports SeldaRio.BatchXpert.DataBase

''' <summary>
''' The command line: /LangId (0, 1, 2: the system language), /User (the user to work as), /Type (control-module type)
''' or /TableName (its table), /NO and /PLC (number and controller of the control module), e.g.
''' /User=engineer /TableName=BC_ACT /NO=1 /PLC=1.
''' </summary>
Public Class Cmd

    Private Shared _Instance As Cmd

    Public Shared ReadOnly Property Instance As Cmd
        Get
            If _Instance Is Nothing Then _Instance = New Cmd(Environment.GetCommandLineArgs.Skip(1))
            Return _Instance
        End Get
    End Property

    Public ReadOnly LangId As New IntegerCmdArguement("LangId")
    Public ReadOnly User As New StringCmdArgument("User")
    Public ReadOnly Type As New EnumCmdArgument(Of EnumControlModules)("Type")
    Public ReadOnly TableName As New StringCmdArgument("TableName")
    Public ReadOnly NO As New IntegerCmdArguement("NO")
    Public ReadOnly PLC As New IntegerCmdArguement("PLC")

    Private Sub New(args As IEnumerable(Of String))
        Dim parser As New CommandLineParser
        parser.Arguments.AddRange({LangId, User, Type, TableName, NO, PLC})
        parser.Parse(args)
    End Sub

End Class
