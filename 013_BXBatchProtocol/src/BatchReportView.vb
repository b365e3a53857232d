''' <summary>
''' Shows batches in one tree, the selected batch's units and sequences in a second tree, and a
''' detail control for the selected sequence or event. Selecting a batch hands it to the units tree.
''' Selecting a sequence or event puts a single docked control in the detail panel, reusing the one
''' already there when its type matches. The inherited ribbon is removed at construction. The units
''' tree's icon size follows a user setting through a data binding.
''' </summary>
Public Class BatchReportView
    Inherits TreeReportViewBase

    ''' <summary>
    ''' Removes the ribbon from the form and disposes it, leaving RibbonMain as Nothing. It does
    ''' nothing in the designer, when the ribbon is already gone, or while it is being disposed.
    ''' </summary>
    Private Sub InitalizeRibbon()
        If DesignMode OrElse RibbonMain Is Nothing OrElse RibbonMain.Disposing Then Exit Sub

        RibbonMain.Tabs.Clear() 'Tabs löschen

        Controls.Remove(RibbonMain)
        RibbonMain.Dispose()
        RibbonMain = Nothing
    End Sub

    Public Sub New()
        Try
            InitializeComponent()

            InitalizeRibbon()

            ' Ribbon removal and the settings binding run after InitializeComponent. An exception
            ' in any of the three steps goes to ErrorHandler, and the constructor still completes.
            SetupSettingsBindings()

        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub

    Public Overrides Sub RefreshData()
        ' Both panes are emptied before reloading, so no units or events from the earlier data
        ' remain.
        UnitsTreeView.Clear()
        UnitEventView.Clear()
        ' Only an event detail control is cleared here; a unit detail control in the panel is left
        ' as it is.
        If PanelDetail.Controls.Count = 1 AndAlso TypeOf (PanelDetail.Controls(0)) Is SeldaRio.BatchXpert.Forms.Controls.UnitEventView Then
            DirectCast(PanelDetail.Controls(0), SeldaRio.BatchXpert.Forms.Controls.UnitEventView).Clear()
        End If
        BatchTreeView.LoadData()
    End Sub

    Private Sub ClearDetailPanel()
        ' The loop runs from the end so that RemoveAt does not shift the indexes still to be
        ' visited.
        For i As Integer = PanelDetail.Controls.Count - 1 To 0 Step -1
            Dim tmpItem As Control = PanelDetail.Controls(i)
            PanelDetail.Controls.RemoveAt(i)
            ' The UnitEventView member is kept undisposed because RefreshData still calls Clear on
            ' it; every other removed control is disposed.
            If tmpItem IsNot UnitEventView Then tmpItem.Dispose()
        Next
    End Sub

    Private Sub SetupSettingsBindings()
        With UnitsTreeView
            ' The last argument enables formatting, which is needed for the Format handler below
            ' to run.
            Dim tmpBinding As New Binding("IconSize", My.Settings, "TreeViewImageSize", True)
            ' The setting's index is turned into IconSizeType.
            AddHandler tmpBinding.Format, Sub(sender As Object, args As ConvertEventArgs)
                                              ' The handler reads the setting directly instead of
                                              ' args.Value. Enum.Parse accepts the numeric text,
                                              ' so a setting of 1 becomes "1" and maps to the
                                              ' IconSizeType member whose value is 1.
                                              args.Value = [Enum].Parse(GetType(SeldaRio.BatchXpert.Forms.IconSizeType), CStr(My.Settings.TreeViewImageSize))
                                          End Sub
            .DataBindings.Add(tmpBinding)
        End With
    End Sub

    Private Sub BatchTreeView_AfterSelectedBatch(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles Me.AfterSelectedBatch
        Try
            ' With no selected batch, the units tree keeps showing the last batch.
            If BatchTreeView.SelectedBatch IsNot Nothing Then
                UnitsTreeView.SelectedBatch = BatchTreeView.SelectedBatch
            End If
        Catch ex As Exception
            ErrorHandler(ex, GettingDataErrorMessage.ToString)
        End Try
    End Sub

    Private Sub UnitsTreeView_AfterSelectedSeqEvent(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles UnitsTreeView.AfterSelectedSeqEvent
        Try
            If UnitsTreeView.SelectedEvent Is Nothing Then Exit Sub
            Dim tmpCtrl As SeldaRio.BatchXpert.Forms.Controls.UnitEventView
            ' The existing detail control is reused only if it is the panel's sole control and has
            ' the right type. Otherwise the panel is emptied and a new docked control is added.
            If PanelDetail.Controls.Count <> 1 OrElse Not (TypeOf (PanelDetail.Controls(0)) Is SeldaRio.BatchXpert.Forms.Controls.UnitEventView) Then
                ClearDetailPanel()

                tmpCtrl = New SeldaRio.BatchXpert.Forms.Controls.UnitEventView
                PanelDetail.Controls.Add(tmpCtrl)
                tmpCtrl.Dock = DockStyle.Fill
                tmpCtrl.Visible = True
            Else
                tmpCtrl = DirectCast(PanelDetail.Controls(0), SeldaRio.BatchXpert.Forms.Controls.UnitEventView)
            End If

            ' The event is assigned after the control is added and docked, and this applies to
            ' both a new and a reused control.
            tmpCtrl.SelectedEvent = UnitsTreeView.SelectedEvent
        Catch ex As Exception
            ErrorHandler(ex, GettingDataErrorMessage.ToString)
        End Try
    End Sub

    Private Sub UnitsTreeView_AfterSelectedSequence(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles UnitsTreeView.AfterSelectedSequence
        Try
            ' When an event is selected, the event detail takes priority, so this handler leaves
            ' the panel alone.
            If UnitsTreeView.SelectedEvent IsNot Nothing Then Exit Sub
            Dim tmpCtrl As SeldaRio.BatchXpert.Forms.Controls.UnitView
            If PanelDetail.Controls.Count <> 1 OrElse Not (TypeOf (PanelDetail.Controls(0)) Is SeldaRio.BatchXpert.Forms.Controls.UnitView) Then
                ClearDetailPanel()

                tmpCtrl = New SeldaRio.BatchXpert.Forms.Controls.UnitView
                PanelDetail.Controls.Add(tmpCtrl)
                tmpCtrl.Dock = DockStyle.Fill
                tmpCtrl.Visible = True
            Else
                tmpCtrl = DirectCast(PanelDetail.Controls(0), SeldaRio.BatchXpert.Forms.Controls.UnitView)
            End If

            ' The selected sequence node is passed as the unit view's SelectedUnit.
            tmpCtrl.SelectedUnit = UnitsTreeView.SelectedSequence
        Catch ex As Exception
            ErrorHandler(ex, GettingDataErrorMessage.ToString)
        End Try
    End Sub
End Class
