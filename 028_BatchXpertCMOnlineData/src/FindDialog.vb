''' <summary>
''' A modeless search box over the module list: each "Find next" raises FindNext with the text. Closing only hides
''' it, so the same dialog is shown again with its last text.
''' </summary>
Public Class FindDialog
    Inherits Form

    Public Class FindNextEventArgs
        Inherits EventArgs

        Public Property FindText As String
    End Class

    Public Event FindNext As EventHandler(Of FindNextEventArgs)

    Private WithEvents TextBoxFind As New TextBox With {.Location = New Point(12, 12), .Width = 220}
    Private WithEvents ButtonFindNext As New Button With {.Location = New Point(240, 10), .Width = 90, .Text = "Find next"}

    Public Sub New()
        Text = "Find"
        FormBorderStyle = FormBorderStyle.FixedToolWindow
        ClientSize = New Size(342, 44)
        StartPosition = FormStartPosition.CenterParent
        TopMost = True
        Controls.Add(TextBoxFind)
        Controls.Add(ButtonFindNext)
        AcceptButton = ButtonFindNext
    End Sub

    Private Sub ButtonFindNext_Click(sender As Object, e As EventArgs) Handles ButtonFindNext.Click
        RaiseEvent FindNext(Me, New FindNextEventArgs With {.FindText = TextBoxFind.Text})
    End Sub

    Private Sub FindDialog_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Hide()
        End If
    End Sub
End Class
