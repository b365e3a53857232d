' Builds a flow panel of module tiles, one per module, each time Modules is assigned. Slot 0 gets
' a DPModuleCPView and every other slot a DPModuleView. Both are given the module itself.
Imports BatchXpert.Library


Public Class DPModulesView

    Private _Modules As IEnumerable(Of FieldbusModule)

    <ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property Modules As IEnumerable(Of FieldbusModule)
        Get
            Return _Modules
        End Get
        Set(value As IEnumerable(Of FieldbusModule))
            _Modules = value
            Call RefreshView()
        End Set
    End Property

    Private Sub RefreshView()
        ' Disposing a control removes it from its parent's collection, so the count shrinks each
        ' pass and index 0 is always the next remaining tile.
        Do While FlowModules.Controls.Count > 0
            FlowModules.Controls(0).Dispose()
        Loop
        FlowModules.Controls.Clear()
        If Modules IsNot Nothing Then
            For Each sm In Modules
                If sm.Slot = 0 Then
                    Dim v As New DPModuleCPView
                    v.ModuleStatus = sm
                    v.Margin = New Padding(0)
                    FlowModules.Controls.Add(v)
                    v.Visible = True
                Else
                    Dim v As New DPModuleView
                    v.ModuleStatus = sm
                    v.Margin = New Padding(0)
                    FlowModules.Controls.Add(v)
                    v.Visible = True
                End If

            Next
        End If
    End Sub
End Class
