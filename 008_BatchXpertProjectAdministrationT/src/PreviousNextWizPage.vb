' Wizard page with Previous, Next and Cancel buttons that routes each click to the shared page
' manager. Subclasses override NextPage to name the following page. WizzardPageShown sets the
' buttons' enabled state from three things: NextPage, the manager's page history, and whether this
' is the initial page. Each click handler catches any exception from navigation and shows it in an
' ExceptionDialog, so the error is reported to the user instead of escaping the handler.
Imports SeldaRio.Forms

Public Class PreviousNextWizPage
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
        Me.WizzardPageManager.GoToNextPage(NextPage)
    End Sub

    Private Sub ButtonNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonNext.Click
        Try
            OnNextButtonClicked()
        Catch ex As Exception
            Dim exc As New ExceptionDialog(ex)
            exc.ShowDialog()
        End Try
    End Sub

    Protected Overridable Sub OnCanceldButtonClicked()
        Me.WizzardPageManager.Cancel()
    End Sub

    Private Sub ButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click
        Try
            OnCanceldButtonClicked()
        Catch ex As Exception
            Dim exc As New ExceptionDialog(ex)
            exc.ShowDialog()
        End Try
    End Sub

    Private Sub ButtonPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonPrevious.Click
        Try
            Me.WizzardPageManager.GoToPreviousPage()
        Catch ex As Exception
            Dim exc As New ExceptionDialog(ex)
            exc.ShowDialog()
        End Try
    End Sub

    Public Property CancelButtonVisible
        Get
            Return ButtonCancel.Visible
        End Get
        Set(ByVal value)
            ButtonCancel.Visible = CBool(value)
        End Set
    End Property
    ''' <summary>
    ''' This property is untyped, like CancelButtonVisible, and its setter converts with CBool. A
    ''' value set before the page is shown is replaced by WizzardPageShown, which recomputes Next
    ''' from NextPage.
    ''' </summary>
    Public Property NextButtonEnabled
        Get
            Return ButtonNext.Enabled
        End Get
        Set(ByVal value)
            ButtonNext.Enabled = CBool(value)
        End Set
    End Property


    Friend Overrides Sub WizzardPageShown()
        MyBase.WizzardPageShown()

        Me.ButtonNext.Enabled = (NextPage IsNot Nothing)
        ButtonPrevious.Enabled = Me.WizzardPageManager.HasPreviousPage
        ' The pages are compared by reference: on the manager's initial page Cancel is disabled,
        ' and on any other page it is enabled.
        ButtonCancel.Enabled = (Me.WizzardPageManager.CurrentPage IsNot Me.WizzardPageManager.InitialPage)
    End Sub
End Class
