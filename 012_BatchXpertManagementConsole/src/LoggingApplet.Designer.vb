<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LoggingApplet
    Inherits BatchXpert_Management_Console.Core.ManagementAppletBase

    'Das Formular überschreibt den Löschvorgang.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LoggingApplet))
        Me.GroupBoxLogging = New System.Windows.Forms.GroupBox()
        Me.TextBoxLogDirectory = New SeldaRio.Forms.FileNameSelectionTextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ComboBoxLogLevel = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ButtonViewLogFiles = New System.Windows.Forms.Button()
        Me.BackgroundWorker = New System.ComponentModel.BackgroundWorker()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.PrivilegeElevationText1 = New SeldaRio.Forms.PrivilegeElevationText()
        Me.ButtonSave = New System.Windows.Forms.Button()
        Me.GroupBoxLogging.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBoxLogging
        '
        Me.GroupBoxLogging.Controls.Add(Me.TextBoxLogDirectory)
        Me.GroupBoxLogging.Controls.Add(Me.Label2)
        Me.GroupBoxLogging.Controls.Add(Me.ComboBoxLogLevel)
        Me.GroupBoxLogging.Controls.Add(Me.Label1)
        resources.ApplyResources(Me.GroupBoxLogging, "GroupBoxLogging")
        Me.GroupBoxLogging.Name = "GroupBoxLogging"
        Me.GroupBoxLogging.TabStop = False
        '
        'TextBoxLogDirectory
        '
        resources.ApplyResources(Me.TextBoxLogDirectory, "TextBoxLogDirectory")
        Me.TextBoxLogDirectory.FileFilter = Nothing
        Me.TextBoxLogDirectory.FileNameString = "C:\Daten\Log"
        Me.TextBoxLogDirectory.InvalidFileNameColor = System.Drawing.Color.Salmon
        Me.TextBoxLogDirectory.Name = "TextBoxLogDirectory"
        Me.TextBoxLogDirectory.SelectionType = SeldaRio.Forms.FileNameSelectionTextBox.EnumSelectionType.FolderSelection
        Me.TextBoxLogDirectory.ValidFileNameColor = System.Drawing.Color.LightGreen
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'ComboBoxLogLevel
        '
        Me.ComboBoxLogLevel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.ComboBoxLogLevel, "ComboBoxLogLevel")
        Me.ComboBoxLogLevel.FormattingEnabled = True
        Me.ComboBoxLogLevel.Name = "ComboBoxLogLevel"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'ButtonViewLogFiles
        '
        resources.ApplyResources(Me.ButtonViewLogFiles, "ButtonViewLogFiles")
        Me.ButtonViewLogFiles.Name = "ButtonViewLogFiles"
        Me.ButtonViewLogFiles.UseVisualStyleBackColor = True
        '
        'BackgroundWorker
        '
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.PrivilegeElevationText1)
        Me.GroupBox4.Controls.Add(Me.ButtonSave)
        Me.GroupBox4.Controls.Add(Me.ButtonViewLogFiles)
        resources.ApplyResources(Me.GroupBox4, "GroupBox4")
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.TabStop = False
        '
        'PrivilegeElevationText1
        '
        Me.PrivilegeElevationText1.AutoVisible = True
        resources.ApplyResources(Me.PrivilegeElevationText1, "PrivilegeElevationText1")
        Me.PrivilegeElevationText1.Name = "PrivilegeElevationText1"
        '
        'ButtonSave
        '
        resources.ApplyResources(Me.ButtonSave, "ButtonSave")
        Me.ButtonSave.Name = "ButtonSave"
        Me.ButtonSave.UseVisualStyleBackColor = True
        '
        'LoggingApplet
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBoxLogging)
        Me.Name = "LoggingApplet"
        Me.GroupBoxLogging.ResumeLayout(False)
        Me.GroupBoxLogging.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBoxLogging As System.Windows.Forms.GroupBox
    Friend WithEvents BackgroundWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents ButtonSave As System.Windows.Forms.Button
    Friend WithEvents ComboBoxLogLevel As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TextBoxLogDirectory As SeldaRio.Forms.FileNameSelectionTextBox
    Friend WithEvents ButtonViewLogFiles As System.Windows.Forms.Button
    Friend WithEvents PrivilegeElevationText1 As SeldaRio.Forms.PrivilegeElevationText

End Class
