' Base for the wizard pages, holding a logger named after the concrete page type and the manager
' reference that subclasses use for navigation.
Imports SeldaRio.Logging

Public Class WizzardPageBase
    Protected Log As Logger = New Logger(Me.GetType().Name)

    Public Sub New()
        MyBase.New()

        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        'Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
    End Sub

    Private _WizzardPageManager As WizzardPageManager
    Protected ReadOnly Property WizzardPageManager As WizzardPageManager
        Get
            Return _WizzardPageManager
        End Get
    End Property

    ''' <summary>
    ''' Call this before the page is shown or clicked, since subclasses use WizzardPageManager there
    ''' without a null check.
    ''' </summary>
    Friend Sub SetWizzardPageManager(ByVal wizzardPageManager As WizzardPageManager)
        _WizzardPageManager = wizzardPageManager
    End Sub

    Friend Overridable Sub WizzardPageShown()

    End Sub

    Friend Overridable Sub WizzardPageHidden()

    End Sub
End Class
