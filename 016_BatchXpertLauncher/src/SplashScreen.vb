''' <summary>
''' The splash window: the application's title, its version and the current status line. The status and title may be
''' set from any thread. Closing it fades it out unless FadeOut is off; the close button shows only when asked for.
''' </summary>
Partial Public Class SplashScreen

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Property ApplicationTitleText As String
        Get
            Return LabelApplicationTitle.Text
        End Get
        Set(ByVal value As String)
            LabelApplicationTitle.Text = value
        End Set
    End Property

    Public Property VersionText As String
        Get
            Return LabelVersion.Text
        End Get
        Set(ByVal value As String)
            LabelVersion.Text = value
        End Set
    End Property

    Public Property CloseButtonVisible As Boolean
        Get
            Return ButtonClose.Visible
        End Get
        Set(ByVal value As Boolean)
            ButtonClose.Visible = value
        End Set
    End Property

    Public Property FadeOut As Boolean = True

    Public Sub SetStatusText(ByVal text As String)
        If InvokeRequired Then
            Invoke(New Action(Of String)(AddressOf SetStatusText), text)
        Else
            LabelStatus.Text = text
        End If
    End Sub

    Public Sub SetApplicationTitleText(ByVal text As String)
        If InvokeRequired Then
            Invoke(New Action(Of String)(AddressOf SetApplicationTitleText), text)
        Else
            ApplicationTitleText = text
        End If
    End Sub

    Private Sub ButtonClose_Click(sender As Object, e As EventArgs) Handles ButtonClose.Click
        Close()
    End Sub

    Private Sub SplashScreen_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If FadeOut AndAlso Visible Then
            For step_ As Integer = 1 To 10
                Opacity = 1 - step_ / 10
                Refresh()
                Threading.Thread.Sleep(30)
            Next
        End If
    End Sub

End Class
