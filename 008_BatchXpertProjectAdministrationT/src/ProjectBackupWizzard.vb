''' <summary>
''' Wizard container that starts on a welcome page. When the page manager reports a cancel, it
''' clears the page history and returns to that same welcome page instance.
''' </summary>
Public Class ProjectBackupWizzard
    Inherits WizzardViewContainer

    Dim Startpage As New WelcomePage

    Sub New()
        Me.WizzardPageManager.InitialPage = Startpage
        Me.WizzardPageManager.CurrentPage = Startpage
        AddHandler Me.WizzardPageManager.WizzardCanceld, AddressOf WizzardPageManager_WizzardCanceld
    End Sub

    Private Sub WizzardPageManager_WizzardCanceld(sender As Object, e As EventArgs)
        Me.WizzardPageManager.GoToInitialPage()
    End Sub
End Class
