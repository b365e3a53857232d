''' <summary>
''' Web reporting runs in the UltiDev web server; this opens its explorer.
''' </summary>
Public Class WebReportingApplet
    Inherits Core.ManagementAppletBase

    Private WithEvents ButtonOpenExplorer As New Button With {.Text = "Open Web Server Explorer", .Location = New Point(8, 8), .AutoSize = True}

    Public Sub New()
        Me.Size = New Size(467, 60)
        Me.Controls.Add(ButtonOpenExplorer)
    End Sub

    Private Sub ButtonOpenExplorer_Click(sender As Object, e As EventArgs) Handles ButtonOpenExplorer.Click
        Try
            ' The path is built from this process's Program Files folder.
            Process.Start(Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles) & "\UltiDev\Web Server\UWS.Explorer.exe")
        Catch ex As Exception
            ' Any failure to start the explorer, such as a missing file, is handed to the base
            ' class's Exception method rather than leaving the click handler.
            Exception(ex)
        End Try
    End Sub

End Class
