Imports SeldaRio.BatchXpert.Configuration
Imports SeldaRio.BatchXpert.DataBase
Imports SeldaRio.Logging

''' <summary>
''' The connection to the batch data database that every view uses, from the BatchXpert settings. The views of Main
''' read it in their field initializers, before Main's constructor runs SetUpGlobals, so it is made on first use.
''' </summary>
Public Class Globals

    Private Shared _BDE As BDE

    Public Shared ReadOnly Property BDE As BDE
        Get
            If _BDE Is Nothing Then _BDE = New BDE(GeneralBatchXpertSettings.Instance.BdeConnection)
            Return _BDE
        End Get
    End Property

    Public Shared Sub SetUpGlobals()
        LogManager.SetUpDefaultListeners()
    End Sub

End Class
