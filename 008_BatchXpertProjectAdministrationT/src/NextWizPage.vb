''' <summary>
''' Wizard page with Next and Cancel buttons that forwards their clicks to the shared page manager.
''' Subclasses supply the following page by overriding NextPage. When the page is shown, Next is
''' enabled only if NextPage returns a page, so with the base value of Nothing the button stays
''' disabled.
''' </summary>
Public Class NextWizPage
    Inherits WizzardPageBase

    Public Sub New()
        MyBase.New()

        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        'Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

    End Sub

    Public Overridable ReadOnly Property NextPage As WizzardPageBase
        Get
            Return Nothing
        End Get
    End Property

    Protected Overridable Sub OnNextButtonClicked()
        ' NextPage is read again here instead of reusing the value read in WizzardPageShown, so an
        ' override runs on each access.
        Me.WizzardPageManager.GoToNextPage(NextPage)
    End Sub

    Public Property NextButtonEnabled
        Get
            Return ButtonNext.Enabled
        End Get
        Set(ByVal value)
            ' The property is untyped, so the value goes through CBool, and a string such as "yes"
            ' throws InvalidCastException.
            ButtonNext.Enabled = CBool(value)
        End Set
    End Property

    Private Sub ButtonNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonNext.Click
        OnNextButtonClicked()
    End Sub

    Protected Overridable Sub OnCanceldButtonClicked()
        Me.WizzardPageManager.Cancel()
    End Sub

    Public Property CancelButtonVisible
        Get
            Return ButtonCancel.Visible
        End Get
        Set(ByVal value)
            ButtonCancel.Visible = CBool(value)
        End Set
    End Property


    Private Sub ButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click
        OnCanceldButtonClicked()

    End Sub

    Friend Overrides Sub WizzardPageShown()
        MyBase.WizzardPageShown()

        Me.ButtonNext.Enabled = (NextPage IsNot Nothing)

        ButtonCancel.Enabled = (Me.WizzardPageManager.CurrentPage IsNot Me.WizzardPageManager.InitialPage)
    End Sub
End Class
