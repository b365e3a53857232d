Imports SeldaRio.BatchXpert.DataBase.BatchReport

''' <summary>
''' Names the batch that another view is to show.
''' </summary>
Public Class BatchReportEventArgs
    Inherits EventArgs

    Public Sub New(ByVal Batch As Batch)
        Me.Batch = Batch
    End Sub

    Public ReadOnly Property Batch As Batch

End Class
