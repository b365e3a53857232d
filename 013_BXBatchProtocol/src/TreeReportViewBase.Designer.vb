<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TreeReportViewBase
    Inherits ReportViewBase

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TreeReportViewBase))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.ReportclientArea = New System.Windows.Forms.Panel
        Me.GettingDataMessage = New SeldaRio.Localization.LocalizedText
        Me.BatchRepReader = New SeldaRio.BatchXpert.DataBase.BatchRepReader
        Me.PleaseSelectBatchtoPrintMessage = New SeldaRio.Localization.LocalizedText
        Me.RibbonMain = New System.Windows.Forms.Ribbon
        Me.RibbonTabBatchReport = New System.Windows.Forms.RibbonTab
        Me.RibbonPanel1 = New System.Windows.Forms.RibbonPanel
        Me.RibbonButtonRefresh = New System.Windows.Forms.RibbonButton
        Me.RibbonButtonSortOrder = New System.Windows.Forms.RibbonButton
        Me.RibbonButtonByTime = New System.Windows.Forms.RibbonButton
        Me.RibbonButtonByProgram = New System.Windows.Forms.RibbonButton
        Me.RibbonButtonByUnit = New System.Windows.Forms.RibbonButton
        Me.RibbonButtonByDay = New System.Windows.Forms.RibbonButton
        Me.RibbonPanel2 = New System.Windows.Forms.RibbonPanel
        Me.RibbonButtonTime = New System.Windows.Forms.RibbonButton
        Me.RibbonPanel3 = New System.Windows.Forms.RibbonPanel
        Me.RibbonButtonPrint = New System.Windows.Forms.RibbonButton
        Me.RibbonButtonToFile = New System.Windows.Forms.RibbonButton
        Me.byTimeText = New SeldaRio.Localization.LocalizedText
        Me.byProgramText = New SeldaRio.Localization.LocalizedText
        Me.byUnitText = New SeldaRio.Localization.LocalizedText
        Me.GettingDataErrorMessage = New SeldaRio.Localization.LocalizedText
        Me.ByDayText = New SeldaRio.Localization.LocalizedText
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        resources.ApplyResources(Me.SplitContainer1, "SplitContainer1")
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.ReportclientArea)
        '
        'ReportclientArea
        '
        resources.ApplyResources(Me.ReportclientArea, "ReportclientArea")
        Me.ReportclientArea.Name = "ReportclientArea"
        '
        'GettingDataMessage
        '
        resources.ApplyResources(Me.GettingDataMessage, "GettingDataMessage")
        '
        'BatchRepReader
        '
        '
        'PleaseSelectBatchtoPrintMessage
        '
        resources.ApplyResources(Me.PleaseSelectBatchtoPrintMessage, "PleaseSelectBatchtoPrintMessage")
        '
        'RibbonMain
        '
        Me.RibbonMain.CaptionBarVisible = False
        resources.ApplyResources(Me.RibbonMain, "RibbonMain")
        Me.RibbonMain.Minimized = False
        Me.RibbonMain.Name = "RibbonMain"
        '
        '
        '
        Me.RibbonMain.OrbDropDown.BorderRoundness = 8
        Me.RibbonMain.OrbDropDown.Location = CType(resources.GetObject("RibbonMain.OrbDropDown.Location"), System.Drawing.Point)
        Me.RibbonMain.OrbDropDown.Name = ""
        Me.RibbonMain.OrbDropDown.Size = CType(resources.GetObject("RibbonMain.OrbDropDown.Size"), System.Drawing.Size)
        Me.RibbonMain.OrbDropDown.TabIndex = CType(resources.GetObject("RibbonMain.OrbDropDown.TabIndex"), Integer)
        Me.RibbonMain.OrbImage = Nothing
        Me.RibbonMain.OrbStyle = System.Windows.Forms.RibbonOrbStyle.Office_2013
        Me.RibbonMain.RibbonTabFont = New System.Drawing.Font("Trebuchet MS", 9.0!)
        Me.RibbonMain.Tabs.Add(Me.RibbonTabBatchReport)
        Me.RibbonMain.TabsMargin = New System.Windows.Forms.Padding(12, 2, 20, 0)
        Me.RibbonMain.ThemeColor = System.Windows.Forms.RibbonTheme.Blue
        '
        'RibbonTabBatchReport
        '
        Me.RibbonTabBatchReport.Panels.Add(Me.RibbonPanel1)
        Me.RibbonTabBatchReport.Panels.Add(Me.RibbonPanel2)
        Me.RibbonTabBatchReport.Panels.Add(Me.RibbonPanel3)
        resources.ApplyResources(Me.RibbonTabBatchReport, "RibbonTabBatchReport")
        Me.RibbonTabBatchReport.Value = "BatchReport"
        '
        'RibbonPanel1
        '
        Me.RibbonPanel1.ButtonMoreEnabled = False
        Me.RibbonPanel1.ButtonMoreVisible = False
        Me.RibbonPanel1.Items.Add(Me.RibbonButtonRefresh)
        Me.RibbonPanel1.Items.Add(Me.RibbonButtonSortOrder)
        resources.ApplyResources(Me.RibbonPanel1, "RibbonPanel1")
        '
        'RibbonButtonRefresh
        '
        Me.RibbonButtonRefresh.Image = CType(resources.GetObject("RibbonButtonRefresh.Image"), System.Drawing.Image)
        Me.RibbonButtonRefresh.SmallImage = CType(resources.GetObject("RibbonButtonRefresh.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonRefresh, "RibbonButtonRefresh")
        '
        'RibbonButtonSortOrder
        '
        Me.RibbonButtonSortOrder.DropDownItems.Add(Me.RibbonButtonByTime)
        Me.RibbonButtonSortOrder.DropDownItems.Add(Me.RibbonButtonByProgram)
        Me.RibbonButtonSortOrder.DropDownItems.Add(Me.RibbonButtonByUnit)
        Me.RibbonButtonSortOrder.DropDownItems.Add(Me.RibbonButtonByDay)
        Me.RibbonButtonSortOrder.Image = CType(resources.GetObject("RibbonButtonSortOrder.Image"), System.Drawing.Image)
        Me.RibbonButtonSortOrder.SmallImage = CType(resources.GetObject("RibbonButtonSortOrder.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonSortOrder.Style = System.Windows.Forms.RibbonButtonStyle.DropDown
        resources.ApplyResources(Me.RibbonButtonSortOrder, "RibbonButtonSortOrder")
        '
        'RibbonButtonByTime
        '
        Me.RibbonButtonByTime.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonByTime.Image = CType(resources.GetObject("RibbonButtonByTime.Image"), System.Drawing.Image)
        Me.RibbonButtonByTime.SmallImage = CType(resources.GetObject("RibbonButtonByTime.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonByTime, "RibbonButtonByTime")
        Me.RibbonButtonByTime.Value = "Time"
        '
        'RibbonButtonByProgram
        '
        Me.RibbonButtonByProgram.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonByProgram.Image = CType(resources.GetObject("RibbonButtonByProgram.Image"), System.Drawing.Image)
        Me.RibbonButtonByProgram.SmallImage = CType(resources.GetObject("RibbonButtonByProgram.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonByProgram, "RibbonButtonByProgram")
        Me.RibbonButtonByProgram.Value = "Program"
        '
        'RibbonButtonByUnit
        '
        Me.RibbonButtonByUnit.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonByUnit.Image = CType(resources.GetObject("RibbonButtonByUnit.Image"), System.Drawing.Image)
        Me.RibbonButtonByUnit.SmallImage = CType(resources.GetObject("RibbonButtonByUnit.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonByUnit, "RibbonButtonByUnit")
        Me.RibbonButtonByUnit.Value = "Unit"
        '
        'RibbonButtonByDay
        '
        Me.RibbonButtonByDay.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonByDay.Image = CType(resources.GetObject("RibbonButtonByDay.Image"), System.Drawing.Image)
        Me.RibbonButtonByDay.SmallImage = CType(resources.GetObject("RibbonButtonByDay.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonByDay, "RibbonButtonByDay")
        Me.RibbonButtonByDay.Value = "Day"
        '
        'RibbonPanel2
        '
        Me.RibbonPanel2.ButtonMoreVisible = False
        Me.RibbonPanel2.Items.Add(Me.RibbonButtonTime)
        resources.ApplyResources(Me.RibbonPanel2, "RibbonPanel2")
        '
        'RibbonButtonTime
        '
        Me.RibbonButtonTime.Image = CType(resources.GetObject("RibbonButtonTime.Image"), System.Drawing.Image)
        Me.RibbonButtonTime.SmallImage = CType(resources.GetObject("RibbonButtonTime.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonTime, "RibbonButtonTime")
        '
        'RibbonPanel3
        '
        Me.RibbonPanel3.ButtonMoreEnabled = False
        Me.RibbonPanel3.ButtonMoreVisible = False
        Me.RibbonPanel3.Items.Add(Me.RibbonButtonPrint)
        Me.RibbonPanel3.Items.Add(Me.RibbonButtonToFile)
        resources.ApplyResources(Me.RibbonPanel3, "RibbonPanel3")
        '
        'RibbonButtonPrint
        '
        Me.RibbonButtonPrint.Image = CType(resources.GetObject("RibbonButtonPrint.Image"), System.Drawing.Image)
        Me.RibbonButtonPrint.SmallImage = CType(resources.GetObject("RibbonButtonPrint.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonPrint, "RibbonButtonPrint")
        '
        'RibbonButtonToFile
        '
        Me.RibbonButtonToFile.Image = CType(resources.GetObject("RibbonButtonToFile.Image"), System.Drawing.Image)
        Me.RibbonButtonToFile.SmallImage = CType(resources.GetObject("RibbonButtonToFile.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonToFile, "RibbonButtonToFile")
        '
        'byTimeText
        '
        resources.ApplyResources(Me.byTimeText, "byTimeText")
        '
        'byProgramText
        '
        resources.ApplyResources(Me.byProgramText, "byProgramText")
        '
        'byUnitText
        '
        resources.ApplyResources(Me.byUnitText, "byUnitText")
        '
        'GettingDataErrorMessage
        '
        resources.ApplyResources(Me.GettingDataErrorMessage, "GettingDataErrorMessage")
        '
        'ByDayText
        '
        resources.ApplyResources(Me.ByDayText, "ByDayText")
        '
        'TreeReportViewBase
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.RibbonMain)
        Me.Name = "TreeReportViewBase"
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents GettingDataMessage As SeldaRio.Localization.LocalizedText
    Friend WithEvents BatchRepReader As SeldaRio.BatchXpert.DataBase.BatchRepReader
    Friend WithEvents PleaseSelectBatchtoPrintMessage As SeldaRio.Localization.LocalizedText
    Friend WithEvents RibbonMain As System.Windows.Forms.Ribbon
    Friend WithEvents RibbonPanel1 As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonButtonRefresh As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonSortOrder As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonByTime As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonByProgram As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonByUnit As System.Windows.Forms.RibbonButton
    Friend WithEvents byTimeText As SeldaRio.Localization.LocalizedText
    Friend WithEvents byProgramText As SeldaRio.Localization.LocalizedText
    Friend WithEvents byUnitText As SeldaRio.Localization.LocalizedText
    Friend WithEvents RibbonPanel2 As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonButtonTime As System.Windows.Forms.RibbonButton
    Friend WithEvents GettingDataErrorMessage As SeldaRio.Localization.LocalizedText
    Friend WithEvents RibbonPanel3 As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonButtonPrint As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonByDay As System.Windows.Forms.RibbonButton
    Friend WithEvents ByDayText As SeldaRio.Localization.LocalizedText
    Friend WithEvents RibbonButtonToFile As System.Windows.Forms.RibbonButton
    Public WithEvents ReportclientArea As System.Windows.Forms.Panel
    Public WithEvents RibbonTabBatchReport As System.Windows.Forms.RibbonTab

End Class
