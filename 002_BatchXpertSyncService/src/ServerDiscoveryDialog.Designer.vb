<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ServerDiscoveryDialog
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ListViewEndpoints = New System.Windows.Forms.ListView()
        Me.ColumnHeaderServer = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ButtonSearch = New System.Windows.Forms.Button()
        Me.BackgroundWorkerSearch = New System.ComponentModel.BackgroundWorker()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.SuspendLayout()
        '
        'ListViewEndpoints
        '
        Me.ListViewEndpoints.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeaderServer, Me.ColumnHeader1})
        Me.ListViewEndpoints.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListViewEndpoints.Location = New System.Drawing.Point(0, 0)
        Me.ListViewEndpoints.Name = "ListViewEndpoints"
        Me.ListViewEndpoints.Size = New System.Drawing.Size(621, 362)
        Me.ListViewEndpoints.TabIndex = 0
        Me.ListViewEndpoints.UseCompatibleStateImageBehavior = False
        Me.ListViewEndpoints.View = System.Windows.Forms.View.Details
        '
        'ColumnHeaderServer
        '
        Me.ColumnHeaderServer.Text = "Server"
        Me.ColumnHeaderServer.Width = 349
        '
        'ButtonSearch
        '
        Me.ButtonSearch.Location = New System.Drawing.Point(519, 0)
        Me.ButtonSearch.Name = "ButtonSearch"
        Me.ButtonSearch.Size = New System.Drawing.Size(102, 45)
        Me.ButtonSearch.TabIndex = 1
        Me.ButtonSearch.Text = "Search"
        Me.ButtonSearch.UseVisualStyleBackColor = True
        '
        'BackgroundWorkerSearch
        '
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Endpoint"
        '
        'ServerDiscoveryDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(621, 362)
        Me.Controls.Add(Me.ButtonSearch)
        Me.Controls.Add(Me.ListViewEndpoints)
        Me.Name = "ServerDiscoveryDialog"
        Me.Text = "ServerDiscoveryDialog"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ListViewEndpoints As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeaderServer As System.Windows.Forms.ColumnHeader
    Friend WithEvents ButtonSearch As System.Windows.Forms.Button
    Friend WithEvents BackgroundWorkerSearch As System.ComponentModel.BackgroundWorker
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
End Class
