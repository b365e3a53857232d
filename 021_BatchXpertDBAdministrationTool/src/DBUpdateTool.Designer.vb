Imports SeldaRio.Forms

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DBUpdateTool
    Inherits ToolViewBase

    'Control overrides dispose to clean up the component list.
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

    'Required by the Control Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Control Designer
    'It can be modified using the Control Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DBUpdateTool))
        Me.ListViewFiles = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader()
        Me.ImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.OpenFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.BackgroundWorkerUpdate = New System.ComponentModel.BackgroundWorker()
        Me.BackgroundWorkerVersion = New System.ComponentModel.BackgroundWorker()
        Me.PanelStatus = New System.Windows.Forms.Panel()
        Me.AdvancedProgressBar = New System.Windows.Forms.ProgressBar()
        Me.Ribbon1 = New System.Windows.Forms.Ribbon()
        Me.RibbonTab = New System.Windows.Forms.RibbonTab()
        Me.RibbonPanelUpdateLatest = New System.Windows.Forms.RibbonPanel()
        Me.RibbonButtonUpdateToLatest = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonUpdateFromFile = New System.Windows.Forms.RibbonButton()
        Me.RibbonPanelAdminPrivs = New System.Windows.Forms.RibbonPanel()
        Me.RibbonButtonAdminPrivs = New System.Windows.Forms.RibbonButton()
        Me.PanelVersion = New System.Windows.Forms.Panel()
        Me.TextBoxUpdateVersion = New System.Windows.Forms.TextBox()
        Me.TextBoxDBVersion = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PanelStatus.SuspendLayout()
        Me.PanelVersion.SuspendLayout()
        Me.SuspendLayout()
        '
        'ListViewFiles
        '
        Me.ListViewFiles.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        resources.ApplyResources(Me.ListViewFiles, "ListViewFiles")
        Me.ListViewFiles.LargeImageList = Me.ImageList
        Me.ListViewFiles.Name = "ListViewFiles"
        Me.ListViewFiles.SmallImageList = Me.ImageList
        Me.ListViewFiles.UseCompatibleStateImageBehavior = False
        Me.ListViewFiles.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        resources.ApplyResources(Me.ColumnHeader1, "ColumnHeader1")
        '
        'ColumnHeader2
        '
        resources.ApplyResources(Me.ColumnHeader2, "ColumnHeader2")
        '
        'ImageList
        '
        Me.ImageList.ImageStream = CType(resources.GetObject("ImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList.Images.SetKeyName(0, "Pause")
        Me.ImageList.Images.SetKeyName(1, "Play")
        Me.ImageList.Images.SetKeyName(2, "OK")
        Me.ImageList.Images.SetKeyName(3, "Failure")
        '
        'OpenFileDialog
        '
        Me.OpenFileDialog.FileName = "BatchXpert DB Update.BXsql"
        resources.ApplyResources(Me.OpenFileDialog, "OpenFileDialog")
        '
        'BackgroundWorkerUpdate
        '
        '
        'BackgroundWorkerVersion
        '
        '
        'PanelStatus
        '
        Me.PanelStatus.Controls.Add(Me.AdvancedProgressBar)
        resources.ApplyResources(Me.PanelStatus, "PanelStatus")
        Me.PanelStatus.Name = "PanelStatus"
        '
        'AdvancedProgressBar
        '
        resources.ApplyResources(Me.AdvancedProgressBar, "AdvancedProgressBar")
        '
        'Ribbon1
        '
        Me.Ribbon1.CaptionBarVisible = False
        resources.ApplyResources(Me.Ribbon1, "Ribbon1")
        Me.Ribbon1.Minimized = False
        Me.Ribbon1.Name = "Ribbon1"
        '
        '
        '
        Me.Ribbon1.OrbDropDown.BorderRoundness = 8
        Me.Ribbon1.OrbDropDown.Location = CType(resources.GetObject("Ribbon1.OrbDropDown.Location"), System.Drawing.Point)
        Me.Ribbon1.OrbDropDown.Name = ""
        Me.Ribbon1.OrbDropDown.Size = CType(resources.GetObject("Ribbon1.OrbDropDown.Size"), System.Drawing.Size)
        Me.Ribbon1.OrbDropDown.TabIndex = CType(resources.GetObject("Ribbon1.OrbDropDown.TabIndex"), Integer)
        Me.Ribbon1.OrbImage = Nothing
        Me.Ribbon1.OrbStyle = System.Windows.Forms.RibbonOrbStyle.Office_2013
        Me.Ribbon1.OrbText = "File"
        Me.Ribbon1.RibbonTabFont = New System.Drawing.Font("Trebuchet MS", 9.0!)
        Me.Ribbon1.Tabs.Add(Me.RibbonTab)
        Me.Ribbon1.TabsMargin = New System.Windows.Forms.Padding(12, 2, 20, 0)
        Me.Ribbon1.ThemeColor = System.Windows.Forms.RibbonTheme.Blue
        '
        'RibbonTab
        '
        Me.RibbonTab.Panels.Add(Me.RibbonPanelUpdateLatest)
        Me.RibbonTab.Panels.Add(Me.RibbonPanelAdminPrivs)
        resources.ApplyResources(Me.RibbonTab, "RibbonTab")
        '
        'RibbonPanelUpdateLatest
        '
        Me.RibbonPanelUpdateLatest.ButtonMoreVisible = False
        Me.RibbonPanelUpdateLatest.Items.Add(Me.RibbonButtonUpdateToLatest)
        Me.RibbonPanelUpdateLatest.Items.Add(Me.RibbonButtonUpdateFromFile)
        resources.ApplyResources(Me.RibbonPanelUpdateLatest, "RibbonPanelUpdateLatest")
        '
        'RibbonButtonUpdateToLatest
        '
        Me.RibbonButtonUpdateToLatest.Image = CType(resources.GetObject("RibbonButtonUpdateToLatest.Image"), System.Drawing.Image)
        Me.RibbonButtonUpdateToLatest.MinimumSize = New System.Drawing.Size(110, 0)
        Me.RibbonButtonUpdateToLatest.SmallImage = CType(resources.GetObject("RibbonButtonUpdateToLatest.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonUpdateToLatest, "RibbonButtonUpdateToLatest")
        '
        'RibbonButtonUpdateFromFile
        '
        Me.RibbonButtonUpdateFromFile.Image = CType(resources.GetObject("RibbonButtonUpdateFromFile.Image"), System.Drawing.Image)
        Me.RibbonButtonUpdateFromFile.MinimumSize = New System.Drawing.Size(100, 0)
        Me.RibbonButtonUpdateFromFile.SmallImage = CType(resources.GetObject("RibbonButtonUpdateFromFile.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonUpdateFromFile, "RibbonButtonUpdateFromFile")
        '
        'RibbonPanelAdminPrivs
        '
        Me.RibbonPanelAdminPrivs.ButtonMoreVisible = False
        Me.RibbonPanelAdminPrivs.Items.Add(Me.RibbonButtonAdminPrivs)
        resources.ApplyResources(Me.RibbonPanelAdminPrivs, "RibbonPanelAdminPrivs")
        '
        'RibbonButtonAdminPrivs
        '
        Me.RibbonButtonAdminPrivs.Image = CType(resources.GetObject("RibbonButtonAdminPrivs.Image"), System.Drawing.Image)
        Me.RibbonButtonAdminPrivs.MinimumSize = New System.Drawing.Size(150, 0)
        Me.RibbonButtonAdminPrivs.SmallImage = CType(resources.GetObject("RibbonButtonAdminPrivs.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonAdminPrivs, "RibbonButtonAdminPrivs")
        '
        'PanelVersion
        '
        Me.PanelVersion.Controls.Add(Me.TextBoxUpdateVersion)
        Me.PanelVersion.Controls.Add(Me.TextBoxDBVersion)
        Me.PanelVersion.Controls.Add(Me.Label2)
        Me.PanelVersion.Controls.Add(Me.Label1)
        resources.ApplyResources(Me.PanelVersion, "PanelVersion")
        Me.PanelVersion.Name = "PanelVersion"
        '
        'TextBoxUpdateVersion
        '
        resources.ApplyResources(Me.TextBoxUpdateVersion, "TextBoxUpdateVersion")
        Me.TextBoxUpdateVersion.Name = "TextBoxUpdateVersion"
        Me.TextBoxUpdateVersion.ReadOnly = True
        '
        'TextBoxDBVersion
        '
        resources.ApplyResources(Me.TextBoxDBVersion, "TextBoxDBVersion")
        Me.TextBoxDBVersion.Name = "TextBoxDBVersion"
        Me.TextBoxDBVersion.ReadOnly = True
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'DBUpdateTool
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ListViewFiles)
        Me.Controls.Add(Me.PanelStatus)
        Me.Controls.Add(Me.PanelVersion)
        Me.Controls.Add(Me.Ribbon1)
        Me.Name = "DBUpdateTool"
        Me.PanelStatus.ResumeLayout(False)
        Me.PanelVersion.ResumeLayout(False)
        Me.PanelVersion.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ListViewFiles As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents OpenFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ImageList As System.Windows.Forms.ImageList
    Friend WithEvents BackgroundWorkerUpdate As System.ComponentModel.BackgroundWorker
    Friend WithEvents BackgroundWorkerVersion As System.ComponentModel.BackgroundWorker
    Friend WithEvents PanelStatus As System.Windows.Forms.Panel
    Friend WithEvents AdvancedProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Ribbon1 As System.Windows.Forms.Ribbon
    Friend WithEvents RibbonTab As System.Windows.Forms.RibbonTab
    Friend WithEvents RibbonPanelUpdateLatest As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonPanelAdminPrivs As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonButtonUpdateToLatest As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonUpdateFromFile As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonAdminPrivs As System.Windows.Forms.RibbonButton
    Friend WithEvents PanelVersion As System.Windows.Forms.Panel
    Friend WithEvents TextBoxUpdateVersion As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxDBVersion As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
