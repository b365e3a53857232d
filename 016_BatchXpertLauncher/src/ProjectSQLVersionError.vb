' Modal form for an SQL Server version mismatch. It shows the version the server reports for the
' BatchConfig connection next to the version that ProjectStartupManager stored in the project file
' at the last start. The buttons either close with Cancel or open an ExceptionDialog for the
' stored exception.
Imports SeldaRio.SQL
Imports SeldaRio.Forms
Imports SeldaRio.BatchXpert.Configuration


Public Class ProjectSQLVersionError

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
        ' The server is queried inside the constructor, so a failing query stops the form from
        ' being created at all.
        Me.LabelServerVersion.Text = SQLTools.GetVersionFromServer(GeneralBatchXpertSettings.Instance.BatchConfigConnection).ToString()
        ' Without a project file, the file version label keeps its designer text.
        If (Not GeneralBatchXpertSettings.Instance.ProjectFile Is Nothing) Then
            Me.LabelFileVersion.Text = GeneralBatchXpertSettings.Instance.ProjectFile.LastStartedSQLServerVersion.ToString()
        End If
        Exception = ex
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        If Not Exception Is Nothing Then
            Dim dialog As New ExceptionDialog(Exception)
            dialog.ShowDialog()
        End If


    End Sub
End Class
