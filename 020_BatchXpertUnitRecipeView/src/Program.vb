''' <summary>
''' The start of the program: "BatchXpert UnitRecipeView" /PLC=1 /Unit=2 /ProgNo=0 /LangID=0 shows the phases of
''' program ProgNo (0: the program the unit runs) of unit Unit of PLC PLC; without /Unit the view stays empty.
''' </summary>
Module Program

    Sub Main(ByVal args As String())
        Application.EnableVisualStyles()
        Dim cmd As New SeldaRio.Settings.CommandLineParser(args)
        Dim view As New UnitSequenceView
        view.ShowDialog(GetArgument(cmd, "PLC", My.MySettings.Default.DefaultPlcNo), GetArgument(cmd, "Unit", -1), GetArgument(cmd, "ProgNo", 0), GetArgument(cmd, "LangID", 0))
    End Sub

    Private Function GetArgument(ByVal cmd As SeldaRio.Settings.CommandLineParser, ByVal name As String, ByVal defaultValue As Integer) As Integer
        If cmd.Items.ContainsKey(name) Then Return CInt(cmd.Items(name))
        Return defaultValue
    End Function

End Module
