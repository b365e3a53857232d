Partial Class RestoreSelectFile
    Inherits BatchXpert_Project_Administration_Tool.ProjectBackupWizPageBase

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RestoreSelectFile))
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.FileNameSelectionTextBox = New SeldaRio.Forms.FileNameSelectionTextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.TextBoxDate = New System.Windows.Forms.TextBox()
        Me.TextBoxComment = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.LabelStatus = New System.Windows.Forms.Label()
        Me.ButtonMoreInfo = New System.Windows.Forms.Button()
        Me.LocalizedTextFileNotExisting = New SeldaRio.Localization.LocalizedText()
        Me.PanelFileInfo = New System.Windows.Forms.Panel()
        Me.LocalizedTextFileOK = New SeldaRio.Localization.LocalizedText()
        Me.PanelFileInfo.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'FileNameSelectionTextBox
        '
        resources.ApplyResources(Me.FileNameSelectionTextBox, "FileNameSelectionTextBox")
        Me.FileNameSelectionTextBox.FileFilter = "BatchXpert Backup File|*.bxbak"
        Me.FileNameSelectionTextBox.FileNameString = "C:\Daten\Backup\Backup.bxbak"
        Me.FileNameSelectionTextBox.InvalidFileNameColor = System.Drawing.Color.Salmon
        Me.FileNameSelectionTextBox.Name = "FileNameSelectionTextBox"
        Me.FileNameSelectionTextBox.SelectionType = SeldaRio.Forms.FileNameSelectionTextBox.EnumSelectionType.OpenFile
        Me.FileNameSelectionTextBox.ValidFileNameColor = System.Drawing.Color.LightGreen
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'TextBoxDate
        '
        resources.ApplyResources(Me.TextBoxDate, "TextBoxDate")
        Me.TextBoxDate.Name = "TextBoxDate"
        Me.TextBoxDate.ReadOnly = True
        '
        'TextBoxComment
        '
        resources.ApplyResources(Me.TextBoxComment, "TextBoxComment")
        Me.TextBoxComment.Name = "TextBoxComment"
        Me.TextBoxComment.ReadOnly = True
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'LabelStatus
        '
        resources.ApplyResources(Me.LabelStatus, "LabelStatus")
        Me.LabelStatus.Name = "LabelStatus"
        '
        'ButtonMoreInfo
        '
        resources.ApplyResources(Me.ButtonMoreInfo, "ButtonMoreInfo")
        Me.ButtonMoreInfo.Name = "ButtonMoreInfo"
        Me.ButtonMoreInfo.UseVisualStyleBackColor = True
        '
        'LocalizedTextFileNotExisting
        '
        resources.ApplyResources(Me.LocalizedTextFileNotExisting, "LocalizedTextFileNotExisting")
        '
        'PanelFileInfo
        '
        Me.PanelFileInfo.Controls.Add(Me.ButtonMoreInfo)
        Me.PanelFileInfo.Controls.Add(Me.Label7)
        Me.PanelFileInfo.Controls.Add(Me.TextBoxDate)
        Me.PanelFileInfo.Controls.Add(Me.TextBoxComment)
        Me.PanelFileInfo.Controls.Add(Me.Label6)
        resources.ApplyResources(Me.PanelFileInfo, "PanelFileInfo")
        Me.PanelFileInfo.Name = "PanelFileInfo"
        '
        'LocalizedTextFileOK
        '
        resources.ApplyResources(Me.LocalizedTextFileOK, "LocalizedTextFileOK")
        '
        'RestoreSelectFile
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.PanelFileInfo)
        Me.Controls.Add(Me.LabelStatus)
        Me.Controls.Add(Me.FileNameSelectionTextBox)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Name = "RestoreSelectFile"
        Me.Controls.SetChildIndex(Me.Label2, 0)
        Me.Controls.SetChildIndex(Me.Label3, 0)
        Me.Controls.SetChildIndex(Me.FileNameSelectionTextBox, 0)
        Me.Controls.SetChildIndex(Me.LabelStatus, 0)
        Me.Controls.SetChildIndex(Me.PanelFileInfo, 0)
        Me.PanelFileInfo.ResumeLayout(False)
        Me.PanelFileInfo.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents FileNameSelectionTextBox As SeldaRio.Forms.FileNameSelectionTextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents TextBoxDate As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxComment As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents LabelStatus As System.Windows.Forms.Label
    Friend WithEvents ButtonMoreInfo As System.Windows.Forms.Button
    Friend WithEvents LocalizedTextFileNotExisting As SeldaRio.Localization.LocalizedText
    Friend WithEvents PanelFileInfo As System.Windows.Forms.Panel
    Friend WithEvents LocalizedTextFileOK As SeldaRio.Localization.LocalizedText
    Friend WithEvents Label3 As System.Windows.Forms.Label
End Class
