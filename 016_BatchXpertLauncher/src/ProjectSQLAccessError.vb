' Modal error form for failed project SQL access. The first button closes it with a Cancel result,
' and the second shows the stored exception in an ExceptionDialog owned by this form.
Imports SeldaRio.Forms

Public Class ProjectSQLAccessError

    Dim Exception As Exception

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Public Sub New(ex As Exception)
        Me.New()
        Exception = ex
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' With the parameterless constructor no exception is stored, so the details button does
        ' nothing.
        If Not Exception Is Nothing Then
            Dim dialog As New ExceptionDialog(Exception)
            dialog.ShowDialog(Me)
        End If

    End Sub
End Class
