Imports SeldaRio.Forms

Namespace Core
Public Class ManagementAppletBase

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.

    End Sub

    Public Overridable Sub ToolActivate()
        'Called whenever the applet is activated.
    End Sub

    Public Overridable Sub ToolDeactivate()
        'Called whenever the applet is deactivated.
    End Sub

    'Called if need to open a ExceptionDialog.
    Protected Sub Exception(ByVal ex As Exception)
        ' Modal, so the caller is blocked until the user closes the dialog.
        Dim dialog As New ExceptionDialog(ex)
        dialog.ShowDialog()
    End Sub

    Protected Sub Exception(ByVal ex As Exception, ByVal message As String)
        Dim dialog As New ExceptionDialog(ex, message)
        dialog.ShowDialog()
    End Sub

    ''' <summary>
    ''' Always allows closing. It is not overridable, so applets cannot veto closing here.
    ''' </summary>
    Public Function BeforeClose() As Boolean
        Return True
    End Function
End Class
End Namespace
