' Shows one fieldbus module as a slot label, a picture and overlay status icons, and opens a
' read-only property grid on the module when either picture is clicked. Setting ModuleStatus
' redraws through RefreshView. That needs the module, its FieldbusStation and that station's
' FieldbusNetwork all set.
Imports SeldaRio.Forms

Public Class DPModuleCPView

    Public Property ModuleStatus As FieldbusModule
        Get
            Return _ModuleStatus
        End Get
        Set(value As FieldbusModule)
            _ModuleStatus = value
            RefreshView()
        End Set
    End Property
    Dim _ModuleStatus As FieldbusModule


    Private Sub RefreshView()

        Me.lblSlot.Text = "Slot " & Me.ModuleStatus.Slot

        Me.pbModuleError.Visible = Me.ModuleStatus.ModuleErorr
        Me.pbModuleMaintenance.Visible = False
        ' Not binds tighter than Or, so the icon shows when the module is missing or flagged not
        ' available. For example, ModuleExist True with ModuleNotAvailable True still shows it.
        Me.pbOnError.Visible = Not Me.ModuleStatus.ModuleExist Or Me.ModuleStatus.ModuleNotAvailable

        Me.pbProfibus.Visible = Me.ModuleStatus.FieldbusStation.FieldbusNetwork.FieldbusType = FieldbusNetwork.FieldbusTypeEnum.ProfiBus
        If Me.pbProfibus.Visible = True Then
            Me.pbModuleError.Parent = Me.pbProfibus
            Me.pbOnError.Parent = Me.pbProfibus
            Me.pbModuleMaintenance.Parent = Me.pbProfibus
        Else
            Me.pbModuleError.Parent = Me.PictureBox1
            Me.pbOnError.Parent = Me.PictureBox1
            Me.pbModuleMaintenance.Parent = Me.PictureBox1

        End If

        ' Transparent backgrounds show the parent's image, so the icons overlay whichever picture
        ' they were just moved onto.
        Me.pbModuleError.BackColor = Color.Transparent
        Me.pbOnError.BackColor = Color.Transparent
        Me.pbModuleMaintenance.BackColor = Color.Transparent


    End Sub

    Private Sub pbProfibus_Click(sender As Object, e As EventArgs) Handles pbProfibus.Click
        PictureBox1_Click(sender, e)
    End Sub

    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

    End Sub

    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Dim Data As New ReadOnlyPropertyGridDialog(Me.ModuleStatus)

        Data.Show()
    End Sub
End Class
