Partial Class PreviousNextWizPage
    Inherits WizzardPageBase

    Friend WithEvents ButtonNext As System.Windows.Forms.Button
    Friend WithEvents ButtonPrevious As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents PanelControls As System.Windows.Forms.Panel

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PreviousNextWizPage))
        Me.PanelControls = New System.Windows.Forms.Panel()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.ButtonPrevious = New System.Windows.Forms.Button()
        Me.ButtonNext = New System.Windows.Forms.Button()
        Me.PanelControls.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        resources.ApplyResources(Me.PanelControls, "PanelControls")
        Me.PanelControls.Controls.Add(Me.ButtonCancel)
        Me.PanelControls.Controls.Add(Me.ButtonPrevious)
        Me.PanelControls.Controls.Add(Me.ButtonNext)
        Me.PanelControls.Name = "PanelControls"
        '
        'ButtonCancel
        '
        resources.ApplyResources(Me.ButtonCancel, "ButtonCancel")
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'ButtonPrevious
        '
        resources.ApplyResources(Me.ButtonPrevious, "ButtonPrevious")
        Me.ButtonPrevious.Name = "ButtonPrevious"
        Me.ButtonPrevious.UseVisualStyleBackColor = True
        '
        'ButtonNext
        '
        resources.ApplyResources(Me.ButtonNext, "ButtonNext")
        Me.ButtonNext.Name = "ButtonNext"
        Me.ButtonNext.UseVisualStyleBackColor = True
        '
        'PreviousNextWizPage
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.PanelControls)
        Me.Name = "PreviousNextWizPage"
        Me.PanelControls.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
