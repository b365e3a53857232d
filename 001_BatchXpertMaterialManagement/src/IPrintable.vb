''' <summary>
''' Contract for objects that supply a PrintDocument for the caller to print.
''' </summary>
Public Interface IPrintable
    Function GetPrintDocument() As System.Drawing.Printing.PrintDocument
End Interface
