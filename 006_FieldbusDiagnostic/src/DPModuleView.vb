' Shows one fieldbus module as a small tile. Assigning ModuleStatus stores the module and
' immediately redraws the slot, address, data type and status icons from it. Clicking PictureBox1
' opens a read-only property grid on the same module.
Imports SeldaRio.Forms
Imports BatchXpert.Library


Public Class DPModuleView

    Private _ModuleStatus As FieldbusModule

    Public Property ModuleStatus As FieldbusModule
        Get
            Return _ModuleStatus
        End Get
        Set(value As FieldbusModule)
            _ModuleStatus = value
            Call RefreshView()

        End Set
    End Property


    Private Sub RefreshView()
        Me.lblSlot.Text = "Slot " & ModuleStatus.Slot
        Me.lblAddress.Text = ModuleStatus.FirstIOAddressByte
        Me.lblIO.Text = ModuleStatus.DataType.ToString
        pbModuleError.Visible = ModuleStatus.ModuleErorr
        pbModuleMaintenance.Visible = False
        ' The module has Not applied to ModuleExist alone before Or, so the icon shows when the
        ' module is absent or not available.
        pbOnError.Visible = Not (ModuleStatus.ModuleExist) Or ModuleStatus.ModuleNotAvailable

        ' Re-parenting the icons onto PictureBox1 makes the Transparent back colour show that
        ' picture instead of the form behind it.
        pbModuleError.Parent = PictureBox1
        pbOnError.Parent = PictureBox1
        pbModuleMaintenance.Parent = PictureBox1
        pbModuleError.BackColor = Color.Transparent
        pbOnError.BackColor = Color.Transparent
        pbModuleMaintenance.BackColor = Color.Transparent
    End Sub

    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Dim s As New ReadOnlyPropertyGridDialog(ModuleStatus)
        s.Show()
    End Sub
End Class
