Imports System.Data.SqlClient
Imports SeldaRio.BatchXpert.DataBase

''' <summary>
''' Carries the two connections that GetValues uses: BatchConfig for configuration lookups and BDE
''' for recorded values.
''' </summary>
Public Class BDETrendItemLoader


    Public ReadOnly Property BDE As BDE
        Get
            Return _BDE
        End Get
    End Property
    Private _BDE As BDE
    Public ReadOnly Property BatchConfig As BatchConfig
        Get
            Return _BatchConfig
        End Get
    End Property
    Private _BatchConfig As BatchConfig

    Public Sub New()
        ' The parameterless form creates default BDE and BatchConfig instances.
        Me.New(New BDE, New BatchConfig)
    End Sub

    Public Sub New(Bde As BDE, BatchConfig As BatchConfig)
        ' A null argument of either kind is rejected up front, so GetValues always receives both
        ' connections.
        If Bde Is Nothing Then Throw New ArgumentNullException("Bde")
        If BatchConfig Is Nothing Then Throw New ArgumentNullException("BatchConfig")
        _BDE = Bde
        _BatchConfig = BatchConfig
    End Sub

End Class
