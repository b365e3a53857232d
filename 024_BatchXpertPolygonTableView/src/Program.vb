''' <summary>
''' The start of the program: "BatchXpert Polygon Table View" /PLC=1 /TableNo=3 shows polygon table 3 of PLC 1
''' (Main reads the arguments itself).
''' </summary>
Module Program

    Sub Main()
        Application.EnableVisualStyles()
        Application.Run(New Main)
    End Sub

End Module
