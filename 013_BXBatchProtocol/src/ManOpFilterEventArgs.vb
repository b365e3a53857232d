Imports SeldaRio.BatchXpert.DataBase.ManualOperations

''' <summary>
''' Carries the filter with which the manual operations view is to load.
''' </summary>
Public Class ManOpFilterEventArgs
    Inherits EventArgs

    Public Sub New(ByVal ManOpFilter As ManOpFilterOption)
        Me.ManOpFilter = ManOpFilter
    End Sub

    Public ReadOnly Property ManOpFilter As ManOpFilterOption

End Class
