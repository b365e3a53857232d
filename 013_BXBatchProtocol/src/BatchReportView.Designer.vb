<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BatchReportView
    Inherits BXBatchProtocol.TreeReportViewBase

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BatchReportView))
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.UnitsTreeView = New SeldaRio.BatchXpert.Forms.Controls.UnitTreeView()
        Me.PanelDetail = New System.Windows.Forms.Panel()
        Me.UnitEventView = New SeldaRio.BatchXpert.Forms.Controls.UnitEventView()
        Me.ReportclientArea.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.PanelDetail.SuspendLayout()
        Me.SuspendLayout()
        '
        'ReportclientArea
        '
        Me.ReportclientArea.Controls.Add(Me.SplitContainer2)
        '
        'SplitContainer2
        '
        resources.ApplyResources(Me.SplitContainer2, "SplitContainer2")
        Me.SplitContainer2.Name = "SplitContainer2"
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.UnitsTreeView)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.PanelDetail)
        '
        'UnitsTreeView
        '
        Me.UnitsTreeView.AbortedUnitColor = System.Drawing.Color.Gray
        Me.UnitsTreeView.Bde = Nothing
        Me.UnitsTreeView.DataBindings.Add(New System.Windows.Forms.Binding("Font", My.MySettings.Default, "TreeViewFont", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        resources.ApplyResources(Me.UnitsTreeView, "UnitsTreeView")
        Me.UnitsTreeView.Font = My.MySettings.Default.TreeViewFont
        Me.UnitsTreeView.IconSize = SeldaRio.BatchXpert.Forms.IconSizeType.Small
        Me.UnitsTreeView.MarkAbortedUnits = True
        Me.UnitsTreeView.MarkRunningUnits = True
        Me.UnitsTreeView.Name = "UnitsTreeView"
        Me.UnitsTreeView.RunningUnitColor = System.Drawing.Color.Green
        '
        'PanelDetail
        '
        Me.PanelDetail.Controls.Add(Me.UnitEventView)
        resources.ApplyResources(Me.PanelDetail, "PanelDetail")
        Me.PanelDetail.Name = "PanelDetail"
        '
        'UnitEventView
        '
        Me.UnitEventView.DataBindings.Add(New System.Windows.Forms.Binding("Font", My.MySettings.Default, "DetailViewFont", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        resources.ApplyResources(Me.UnitEventView, "UnitEventView")
        Me.UnitEventView.Font = My.MySettings.Default.DetailViewFont
        Me.UnitEventView.Name = "UnitEventView"
        '
        'BatchReportView
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Name = "BatchReportView"
        Me.ReportclientArea.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        Me.PanelDetail.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents UnitsTreeView As SeldaRio.BatchXpert.Forms.Controls.UnitTreeView
    Friend WithEvents PanelDetail As System.Windows.Forms.Panel
    Friend WithEvents UnitEventView As SeldaRio.BatchXpert.Forms.Controls.UnitEventView

End Class
