Imports Velvibex.GaldaTia.Extensions
Imports Velvibex.GaldaTia.GpClientIntf
Imports Velvibex.GaldaTia.Types
Public Class CommonExtensions
    Private _Log As New SeldaRio.Logging.Logger("CommonExtensions")
    Private _GPIntf As ApplicationIntf

    Public Sub New(ByVal gPintf As ApplicationIntf)
        _GPIntf = gPintf
    End Sub
    ''' <summary>
    ''' Output and RetVal name items to fill; an empty string skips that item. Asking for Output
    ''' turns shell execution off, as redirecting standard output requires.
    ''' </summary>
    Public Sub Exec(ByVal Filename As String, ByVal cmdArgs As String, ByVal RetVal As String, ByVal Output As String)
        Try
            Dim info As New ProcessStartInfo(Filename, cmdArgs) With {
                                .WindowStyle = ProcessWindowStyle.Hidden,
                                .CreateNoWindow = True,
                                .UseShellExecute = (Output = ""),
                                .RedirectStandardOutput = (Output <> "")}
            Using running As Process = Process.Start(info)
                Dim stdOut As String = ""
                ' Standard output is read to the end before WaitForExit, so a child filling the
                ' pipe cannot block both processes.
                If Output <> "" Then stdOut = running.StandardOutput.ReadToEnd
                running.WaitForExit()
                If Output <> "" Then
                    Dim GP_Out As ValueItem = GPHelpers.GetOrCreateValueItem(_GPIntf, Output)
                    GP_Out.Mode = ItemMode.Write
                    GP_Out.Value = stdOut
                End If
                ' The exit code is written only after the process has exited; any failure, e.g. a
                ' missing file, is logged, not raised.
                If RetVal <> "" Then
                    Dim vicb As ValueItem = GPHelpers.GetOrCreateValueItem(_GPIntf, RetVal)
                    vicb.Mode = ItemMode.Write
                    vicb.Value = running.ExitCode
                End If
            End Using
        Catch ex As Exception
            _Log.Error("error in function {0}: {1}", NameOf(Exec), ex)
        End Try
    End Sub
    Public Sub CloseAllDialogs()
        Dim frm As Form
        ' ToList takes a snapshot because closing a form removes it from OpenForms during the
        ' loop; forms of type Main stay open.
        For Each frm In Application.OpenForms.Cast(Of Form)().ToList()
            If TypeOf (frm) IsNot Main Then
                frm.Close()
            End If
        Next
    End Sub
End Class
