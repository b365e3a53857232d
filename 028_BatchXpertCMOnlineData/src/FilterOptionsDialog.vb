''' <summary>
''' Dialog that edits a CMListView.FilterOptions object in place through WinForms data bindings. The
''' constructor sets the radio buttons from ShowAll, enables the checkboxes only in filter mode, and
''' binds the checkboxes and text boxes to properties of the passed object. The OK handler writes
''' ShowAll back and closes the dialog.
''' </summary>
Public Class FilterOptionsDialog

    Private _FilterOptions As CMListView.FilterOptions
    Public Property FilterOptions() As CMListView.FilterOptions
        Get
            Return _FilterOptions
        End Get
        Set(ByVal value As CMListView.FilterOptions)
            _FilterOptions = value
        End Set
    End Property

    Public Sub New(ByVal FilterOptions As CMListView.FilterOptions)
        InitializeComponent()
        ' This field must be set before the bindings below, which read it through the
        ' FilterOptions property.
        Me._FilterOptions = FilterOptions
        Me.RadioButtonAll.Checked = FilterOptions.ShowAll
        Me.RadioButtonFilter.Checked = Not FilterOptions.ShowAll
        ' Each checkbox is enabled only while the filter radio button is checked, and the binding
        ' keeps this in step as the user switches modes.
        Me.CheckBoxGAl.DataBindings.Add(New Binding("Enabled", Me.RadioButtonFilter, "Checked"))
        Me.CheckBoxGAls.DataBindings.Add(New Binding("Enabled", Me.RadioButtonFilter, "Checked"))
        Me.CheckBoxSim.DataBindings.Add(New Binding("Enabled", Me.RadioButtonFilter, "Checked"))
        Me.CheckBoxIgn.DataBindings.Add(New Binding("Enabled", Me.RadioButtonFilter, "Checked"))
        Me.CheckBoxMaintReq.DataBindings.Add(New Binding("Enabled", Me.RadioButtonFilter, "Checked"))
        Me.CheckBoxMaint.DataBindings.Add(New Binding("Enabled", Me.RadioButtonFilter, "Checked"))
        ' These bindings write edits into the caller's own object, not into a copy.
        Me.CheckBoxGAl.DataBindings.Add(New Binding("Checked", Me.FilterOptions, "ShowGAl"))
        Me.CheckBoxGAls.DataBindings.Add(New Binding("Checked", Me.FilterOptions, "ShowGAls"))
        Me.CheckBoxSim.DataBindings.Add(New Binding("Checked", Me.FilterOptions, "ShowSim"))
        Me.CheckBoxIgn.DataBindings.Add(New Binding("Checked", Me.FilterOptions, "ShowIgn"))
        Me.CheckBoxMaintReq.DataBindings.Add(New Binding("Checked", Me.FilterOptions, "ShowMaintenanceRequest"))
        Me.CheckBoxMaint.DataBindings.Add(New Binding("Checked", Me.FilterOptions, "ShowMaintenance"))
        Me.TextBoxType.DataBindings.Add(New Binding("Text", Me.FilterOptions, "Type"))
        Me.TextBoxText.DataBindings.Add(New Binding("Text", Me.FilterOptions, "Filter"))
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        ' ShowAll has no binding, so it is stored only here; closing without OK leaves it
        ' unchanged.
        Me.FilterOptions.ShowAll = Me.RadioButtonAll.Checked
        Me.Close()
    End Sub
End Class
