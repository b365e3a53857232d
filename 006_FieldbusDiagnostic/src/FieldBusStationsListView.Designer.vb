<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FieldBusStationsListView
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FieldBusStationsListView))
        Me.ListViewStations = New System.Windows.Forms.ListView()
        Me.ColumnHeaderNo = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeaderName = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeaderStat = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ltNotReachable = New SeldaRio.Localization.LocalizedText()
        Me.ltModuleError = New SeldaRio.Localization.LocalizedText()
        Me.ltModuleMaint = New SeldaRio.Localization.LocalizedText()
        Me.SuspendLayout()
        '
        'ListViewStations
        '
        Me.ListViewStations.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeaderNo, Me.ColumnHeaderName, Me.ColumnHeaderStat})
        resources.ApplyResources(Me.ListViewStations, "ListViewStations")
        Me.ListViewStations.FullRowSelect = True
        Me.ListViewStations.HideSelection = False
        Me.ListViewStations.Name = "ListViewStations"
        Me.ListViewStations.UseCompatibleStateImageBehavior = False
        Me.ListViewStations.View = System.Windows.Forms.View.Details
        '
        'ColumnHeaderNo
        '
        resources.ApplyResources(Me.ColumnHeaderNo, "ColumnHeaderNo")
        '
        'ColumnHeaderName
        '
        resources.ApplyResources(Me.ColumnHeaderName, "ColumnHeaderName")
        '
        'ColumnHeaderStat
        '
        resources.ApplyResources(Me.ColumnHeaderStat, "ColumnHeaderStat")
        '
        'ltNotReachable
        '
        resources.ApplyResources(Me.ltNotReachable, "ltNotReachable")
        '
        'ltModuleError
        '
        resources.ApplyResources(Me.ltModuleError, "ltModuleError")
        '
        'ltModuleMaint
        '
        resources.ApplyResources(Me.ltModuleMaint, "ltModuleMaint")
        '
        'FieldBusStationsListView
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ListViewStations)
        Me.Name = "FieldBusStationsListView"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ListViewStations As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeaderNo As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeaderName As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeaderStat As System.Windows.Forms.ColumnHeader
    Friend WithEvents ltNotReachable As SeldaRio.Localization.LocalizedText
    Friend WithEvents ltModuleError As SeldaRio.Localization.LocalizedText
    Friend WithEvents ltModuleMaint As SeldaRio.Localization.LocalizedText

End Class
