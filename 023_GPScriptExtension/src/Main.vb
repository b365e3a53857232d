' Hosts a GPScriptExtensionManager in a window. On load it sets up the default log listeners,
' shows the application version, creates the manager, subscribes to its before-execute and failure
' events, and starts it. Both event handlers show the command and the local time in their own pair
' of text boxes. The Run button passes the typed text to the manager. Closed, FormClosed and
' Disposed each call Close on the manager whenever it exists, so Close can run several times in
' one form's lifetime.
Imports GP_Script_Extension.GPScriptExtensionManager
Imports SeldaRio.Logging

Public Class Main
    Private Log As New Logger("GPScriptExtension")

    Dim SEx As GPScriptExtensionManager
    Private Sub Main_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            LogManager.SetUpDefaultListeners()
            LabelVersion.Text = My.Application.Info.Version.ToString()

            SEx = New GPScriptExtensionManager
            AddHandler SEx.BeforeCommandExecuted, AddressOf OnCommandExecuted
            AddHandler SEx.CommandExecutionFailed, AddressOf OnCommandExeuctionFailed
            SEx.start()
        Catch ex As Exception
            ' If startup fails, it is logged and the window closes. SEx may still be Nothing at
            ' that point, which is why the close handlers check for it.
            Log.Critical("some fatal error occurred during Startup: {0}", ex)
            Close()
        End Try
    End Sub
    Private Sub Main_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        If SEx IsNot Nothing Then SEx.Close()
    End Sub
    Private Sub Main_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        If SEx IsNot Nothing Then SEx.Close()
    End Sub
    Private Sub OnCommandExecuted(ByVal sender As Object, ByVal e As GPScriptExtensionManager.CommandExecuteArg)
        ' The manager may raise events off the UI thread. The handler reposts itself with
        ' BeginInvoke and returns at once, so the text boxes change only on the UI thread, after
        ' the raising call has gone on.
        If InvokeRequired Then BeginInvoke(New Action(Of Object, GPScriptExtensionManager.CommandExecuteArg)(AddressOf OnCommandExecuted), New Object() {sender, e}) : Return
        TextBoxLastCmd.Text = e.Command
        TextBoxLastCmdTime.Text = Now.ToString()
    End Sub
    Private Sub OnCommandExeuctionFailed(ByVal sender As Object, ByVal e As GPScriptExtensionManager.CommandExecuteArg)
        If InvokeRequired Then BeginInvoke(New Action(Of Object, GPScriptExtensionManager.CommandExecuteArg)(AddressOf OnCommandExeuctionFailed), New Object() {sender, e}) : Return
        TextBoxLastError.Text = e.Command
        TextBoxLastErrorTime.Text = Now.ToString()
    End Sub

    Private Sub Main_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        If SEx IsNot Nothing Then SEx.Close()
    End Sub
    Private Sub ButtonRun_Click(sender As Object, e As EventArgs) Handles ButtonRun.Click
        SEx.RunCommand(TextBoxRunCmd.Text)
    End Sub
End Class
