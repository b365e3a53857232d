<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DPModulesListView
    Inherits System.Windows.Forms.UserControl

    'UserControl esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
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

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DPModulesListView))
        Me.ListViewStations = New System.Windows.Forms.ListView()
        Me.ColumnHeaderSlot = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeaderType = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeaderIO = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeaderStat = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ltInterface = New SeldaRio.Localization.LocalizedText()
        Me.ltModuleNotExist = New SeldaRio.Localization.LocalizedText()
        Me.ltMoudleError = New SeldaRio.Localization.LocalizedText()
        Me.SuspendLayout()
        '
        'ListViewStations
        '
        Me.ListViewStations.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeaderSlot, Me.ColumnHeaderType, Me.ColumnHeaderIO, Me.ColumnHeaderStat})
        resources.ApplyResources(Me.ListViewStations, "ListViewStations")
        Me.ListViewStations.FullRowSelect = True
        Me.ListViewStations.HideSelection = False
        Me.ListViewStations.Name = "ListViewStations"
        Me.ListViewStations.UseCompatibleStateImageBehavior = False
        Me.ListViewStations.View = System.Windows.Forms.View.Details
        '
        'ColumnHeaderSlot
        '
        resources.ApplyResources(Me.ColumnHeaderSlot, "ColumnHeaderSlot")
        '
        'ColumnHeaderType
        '
        resources.ApplyResources(Me.ColumnHeaderType, "ColumnHeaderType")
        '
        'ColumnHeaderIO
        '
        resources.ApplyResources(Me.ColumnHeaderIO, "ColumnHeaderIO")
        '
        'ColumnHeaderStat
        '
        resources.ApplyResources(Me.ColumnHeaderStat, "ColumnHeaderStat")
        '
        'ltInterface
        '
        resources.ApplyResources(Me.ltInterface, "ltInterface")
        '
        'ltModuleNotExist
        '
        resources.ApplyResources(Me.ltModuleNotExist, "ltModuleNotExist")
        '
        'ltMoudleError
        '
        resources.ApplyResources(Me.ltMoudleError, "ltMoudleError")
        '
        'DPModulesListView
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ListViewStations)
        Me.Name = "DPModulesListView"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ListViewStations As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeaderSlot As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeaderType As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeaderStat As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeaderIO As System.Windows.Forms.ColumnHeader
    Friend WithEvents ltInterface As SeldaRio.Localization.LocalizedText
    Friend WithEvents ltModuleNotExist As SeldaRio.Localization.LocalizedText
    Friend WithEvents ltMoudleError As SeldaRio.Localization.LocalizedText

End Class
