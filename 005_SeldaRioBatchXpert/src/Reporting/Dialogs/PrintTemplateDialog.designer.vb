Namespace SeldaRio.BatchXpert.Reporting.Dialogs
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PrintTemplateDialog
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PrintTemplateDialog))
        Me.GroupBoxSQL = New System.Windows.Forms.GroupBox()
        Me.ListViewSQL = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader5 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader7 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader8 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ImageListReportIcons = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolStripSQL = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButtonEditSQL = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonDeleteSQL = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtoNewSQLTemplate = New System.Windows.Forms.ToolStripButton()
        Me.GroupBoxFile = New System.Windows.Forms.GroupBox()
        Me.ListViewFile = New System.Windows.Forms.ListView()
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader6 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader9 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader10 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ToolStripFile = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButtonEditFile = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonDeleteFile = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonNewFileTemplate = New System.Windows.Forms.ToolStripButton()
        Me.GroupBoxActions = New System.Windows.Forms.GroupBox()
        Me.ButtonUpload = New System.Windows.Forms.Button()
        Me.ButtonDownload = New System.Windows.Forms.Button()
        Me.ButtonRefresh = New System.Windows.Forms.Button()
        Me.NoTemplatesText = New SeldaRio.Localization.LocalizedText()
        Me.NewTemplateNameMessage = New SeldaRio.Localization.LocalizedText()
        Me.DeleteTemplateWarningMessage = New SeldaRio.Localization.LocalizedText()
        Me.OverwriteTemplatesText = New SeldaRio.Localization.LocalizedText()
        Me.GroupBoxSQL.SuspendLayout()
        Me.ToolStripSQL.SuspendLayout()
        Me.GroupBoxFile.SuspendLayout()
        Me.ToolStripFile.SuspendLayout()
        Me.GroupBoxActions.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBoxSQL
        '
        Me.GroupBoxSQL.Controls.Add(Me.ListViewSQL)
        Me.GroupBoxSQL.Controls.Add(Me.ToolStripSQL)
        resources.ApplyResources(Me.GroupBoxSQL, "GroupBoxSQL")
        Me.GroupBoxSQL.Name = "GroupBoxSQL"
        Me.GroupBoxSQL.TabStop = False
        '
        'ListViewSQL
        '
        Me.ListViewSQL.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader5, Me.ColumnHeader7, Me.ColumnHeader8})
        resources.ApplyResources(Me.ListViewSQL, "ListViewSQL")
        Me.ListViewSQL.FullRowSelect = True
        Me.ListViewSQL.HideSelection = False
        Me.ListViewSQL.Name = "ListViewSQL"
        Me.ListViewSQL.SmallImageList = Me.ImageListReportIcons
        Me.ListViewSQL.UseCompatibleStateImageBehavior = False
        Me.ListViewSQL.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        resources.ApplyResources(Me.ColumnHeader1, "ColumnHeader1")
        '
        'ColumnHeader2
        '
        resources.ApplyResources(Me.ColumnHeader2, "ColumnHeader2")
        '
        'ColumnHeader5
        '
        resources.ApplyResources(Me.ColumnHeader5, "ColumnHeader5")
        '
        'ColumnHeader7
        '
        resources.ApplyResources(Me.ColumnHeader7, "ColumnHeader7")
        '
        'ColumnHeader8
        '
        resources.ApplyResources(Me.ColumnHeader8, "ColumnHeader8")
        '
        'ImageListReportIcons
        '
        Me.ImageListReportIcons.ImageStream = CType(resources.GetObject("ImageListReportIcons.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListReportIcons.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListReportIcons.Images.SetKeyName(0, "Generic")
        Me.ImageListReportIcons.Images.SetKeyName(1, "BatchTrace")
        Me.ImageListReportIcons.Images.SetKeyName(2, "BatchSummary")
        Me.ImageListReportIcons.Images.SetKeyName(3, "BatchReport")
        Me.ImageListReportIcons.Images.SetKeyName(4, "Statistics")
        Me.ImageListReportIcons.Images.SetKeyName(5, "Trend")
        Me.ImageListReportIcons.Images.SetKeyName(6, "ManualOperations")
        Me.ImageListReportIcons.Images.SetKeyName(7, "Material")
        Me.ImageListReportIcons.Images.SetKeyName(8, "Recipe")
        '
        'ToolStripSQL
        '
        Me.ToolStripSQL.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStripSQL.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonEditSQL, Me.ToolStripButtonDeleteSQL, Me.ToolStripButtoNewSQLTemplate})
        resources.ApplyResources(Me.ToolStripSQL, "ToolStripSQL")
        Me.ToolStripSQL.Name = "ToolStripSQL"
        '
        'ToolStripButtonEditSQL
        '
        Me.ToolStripButtonEditSQL.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.ToolStripButtonEditSQL, "ToolStripButtonEditSQL")
        Me.ToolStripButtonEditSQL.Name = "ToolStripButtonEditSQL"
        '
        'ToolStripButtonDeleteSQL
        '
        Me.ToolStripButtonDeleteSQL.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.ToolStripButtonDeleteSQL, "ToolStripButtonDeleteSQL")
        Me.ToolStripButtonDeleteSQL.Name = "ToolStripButtonDeleteSQL"
        '
        'ToolStripButtoNewSQLTemplate
        '
        Me.ToolStripButtoNewSQLTemplate.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.ToolStripButtoNewSQLTemplate, "ToolStripButtoNewSQLTemplate")
        Me.ToolStripButtoNewSQLTemplate.Name = "ToolStripButtoNewSQLTemplate"
        '
        'GroupBoxFile
        '
        Me.GroupBoxFile.Controls.Add(Me.ListViewFile)
        Me.GroupBoxFile.Controls.Add(Me.ToolStripFile)
        resources.ApplyResources(Me.GroupBoxFile, "GroupBoxFile")
        Me.GroupBoxFile.Name = "GroupBoxFile"
        Me.GroupBoxFile.TabStop = False
        '
        'ListViewFile
        '
        Me.ListViewFile.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader3, Me.ColumnHeader4, Me.ColumnHeader6, Me.ColumnHeader9, Me.ColumnHeader10})
        resources.ApplyResources(Me.ListViewFile, "ListViewFile")
        Me.ListViewFile.FullRowSelect = True
        Me.ListViewFile.HideSelection = False
        Me.ListViewFile.Name = "ListViewFile"
        Me.ListViewFile.SmallImageList = Me.ImageListReportIcons
        Me.ListViewFile.UseCompatibleStateImageBehavior = False
        Me.ListViewFile.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader3
        '
        resources.ApplyResources(Me.ColumnHeader3, "ColumnHeader3")
        '
        'ColumnHeader4
        '
        resources.ApplyResources(Me.ColumnHeader4, "ColumnHeader4")
        '
        'ColumnHeader6
        '
        resources.ApplyResources(Me.ColumnHeader6, "ColumnHeader6")
        '
        'ColumnHeader9
        '
        resources.ApplyResources(Me.ColumnHeader9, "ColumnHeader9")
        '
        'ColumnHeader10
        '
        resources.ApplyResources(Me.ColumnHeader10, "ColumnHeader10")
        '
        'ToolStripFile
        '
        Me.ToolStripFile.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStripFile.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonEditFile, Me.ToolStripButtonDeleteFile, Me.ToolStripButtonNewFileTemplate})
        resources.ApplyResources(Me.ToolStripFile, "ToolStripFile")
        Me.ToolStripFile.Name = "ToolStripFile"
        '
        'ToolStripButtonEditFile
        '
        Me.ToolStripButtonEditFile.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.ToolStripButtonEditFile, "ToolStripButtonEditFile")
        Me.ToolStripButtonEditFile.Name = "ToolStripButtonEditFile"
        '
        'ToolStripButtonDeleteFile
        '
        Me.ToolStripButtonDeleteFile.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.ToolStripButtonDeleteFile, "ToolStripButtonDeleteFile")
        Me.ToolStripButtonDeleteFile.Name = "ToolStripButtonDeleteFile"
        '
        'ToolStripButtonNewFileTemplate
        '
        Me.ToolStripButtonNewFileTemplate.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.ToolStripButtonNewFileTemplate, "ToolStripButtonNewFileTemplate")
        Me.ToolStripButtonNewFileTemplate.Name = "ToolStripButtonNewFileTemplate"
        '
        'GroupBoxActions
        '
        Me.GroupBoxActions.Controls.Add(Me.ButtonUpload)
        Me.GroupBoxActions.Controls.Add(Me.ButtonDownload)
        Me.GroupBoxActions.Controls.Add(Me.ButtonRefresh)
        resources.ApplyResources(Me.GroupBoxActions, "GroupBoxActions")
        Me.GroupBoxActions.Name = "GroupBoxActions"
        Me.GroupBoxActions.TabStop = False
        '
        'ButtonUpload
        '
        resources.ApplyResources(Me.ButtonUpload, "ButtonUpload")
        Me.ButtonUpload.Name = "ButtonUpload"
        Me.ButtonUpload.UseVisualStyleBackColor = True
        '
        'ButtonDownload
        '
        resources.ApplyResources(Me.ButtonDownload, "ButtonDownload")
        Me.ButtonDownload.Name = "ButtonDownload"
        Me.ButtonDownload.UseVisualStyleBackColor = True
        '
        'ButtonRefresh
        '
        resources.ApplyResources(Me.ButtonRefresh, "ButtonRefresh")
        Me.ButtonRefresh.Name = "ButtonRefresh"
        Me.ButtonRefresh.UseVisualStyleBackColor = True
        '
        'NoTemplatesText
        '
        resources.ApplyResources(Me.NoTemplatesText, "NoTemplatesText")
        '
        'NewTemplateNameMessage
        '
        resources.ApplyResources(Me.NewTemplateNameMessage, "NewTemplateNameMessage")
        '
        'DeleteTemplateWarningMessage
        '
        resources.ApplyResources(Me.DeleteTemplateWarningMessage, "DeleteTemplateWarningMessage")
        '
        'OverwriteTemplatesText
        '
        resources.ApplyResources(Me.OverwriteTemplatesText, "OverwriteTemplatesText")
        '
        'PrintTemplateDialog
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GroupBoxFile)
        Me.Controls.Add(Me.GroupBoxActions)
        Me.Controls.Add(Me.GroupBoxSQL)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PrintTemplateDialog"
        Me.GroupBoxSQL.ResumeLayout(False)
        Me.GroupBoxSQL.PerformLayout()
        Me.ToolStripSQL.ResumeLayout(False)
        Me.ToolStripSQL.PerformLayout()
        Me.GroupBoxFile.ResumeLayout(False)
        Me.GroupBoxFile.PerformLayout()
        Me.ToolStripFile.ResumeLayout(False)
        Me.ToolStripFile.PerformLayout()
        Me.GroupBoxActions.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBoxSQL As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBoxFile As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBoxActions As System.Windows.Forms.GroupBox
    Friend WithEvents ButtonUpload As System.Windows.Forms.Button
    Friend WithEvents ButtonDownload As System.Windows.Forms.Button
    Friend WithEvents ButtonRefresh As System.Windows.Forms.Button
    Friend WithEvents ListViewSQL As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ListViewFile As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ToolStripSQL As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButtonEditSQL As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonDeleteSQL As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripFile As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButtonEditFile As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonDeleteFile As System.Windows.Forms.ToolStripButton
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ImageListReportIcons As System.Windows.Forms.ImageList
    Friend WithEvents ColumnHeader7 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader8 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader9 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader10 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ToolStripButtoNewSQLTemplate As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonNewFileTemplate As System.Windows.Forms.ToolStripButton
    Friend WithEvents NoTemplatesText As SeldaRio.Localization.LocalizedText
    Friend WithEvents NewTemplateNameMessage As SeldaRio.Localization.LocalizedText
    Friend WithEvents DeleteTemplateWarningMessage As SeldaRio.Localization.LocalizedText
    Friend WithEvents OverwriteTemplatesText As SeldaRio.Localization.LocalizedText

End Class
End Namespace
