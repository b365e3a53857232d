' A toolstrip control that shows a PLC unit's run, pause and hold state by colouring three
' buttons, and lets the host hide groups of toolstrip items. Assigning Unit subscribes to the
' unit's UnitStateChanged event and paints the buttons at once; every later event repaints them.
' BatchConfig looks up the matching database record from the current unit's unit and PLC number,
' so Unit must be assigned before BatchConfig. Each visibility property toggles its items and then
' recomputes which separators are shown.
Imports SeldaRio.BatchXpert
Imports SeldaRio.BatchXpert.PLC.Unit

Public Class UnitControl


    ''' <summary>
    ''' The unit whose state drives the button colours; it is replaced only through Unit, so the
    ''' event handler is always moved along with it.
    ''' </summary>
    Private _UnitPLC As BxUnit
    ''' <summary>
    ''' Derived in the BatchConfig setter and Nothing whenever no configuration is set.
    ''' </summary>
    Private _UnitDataBase As DataBase.BatchConfiguration.Unit
    Private _BatchConfig As DataBase.BatchConfig

    ''' <summary>
    ''' All flags start True, so every toolstrip group is visible until the host hides it.
    ''' </summary>
    Private _UnitControlVisible As Boolean = True
    Private _StepcontrolVisible As Boolean = True
    Private _UnitNameVisible As Boolean = True
    Private _RecipeVisible As Boolean = True
    Private _PhaseRecipeVisible As Boolean = True

#Region "Eigenschaften"

    Public Property Unit As BxUnit
        Get
            Return _UnitPLC
        End Get
        Set(value As BxUnit)
            ' Reassigning the same unit does nothing, which avoids attaching a second handler that
            ' would repaint twice per event.
            If _UnitPLC IsNot value Then
                'First unregister Events
                If _UnitPLC IsNot Nothing Then
                    ' Detaching from the old unit stops its events from repainting this control;
                    ' assigning Nothing detaches but leaves the button colours as they were.
                    RemoveHandler _UnitPLC.UnitStateChanged, AddressOf Unit_UnitStateChanged
                End If

                'Replace Unit reference
                _UnitPLC = value

                'Next Register Unit Fields
                If _UnitPLC IsNot Nothing Then
                    AddHandler _UnitPLC.UnitStateChanged, AddressOf Unit_UnitStateChanged

                    'Init Controls
                    InitControls()

                End If
            End If
        End Set
    End Property

    Public Property BatchConfig As DataBase.BatchConfig
        Get
            Return _BatchConfig
        End Get
        Set(value As DataBase.BatchConfig)

            _BatchConfig = value


            If _BatchConfig Is Nothing Then
                _UnitDataBase = Nothing
            Else
                ' Dereferences _UnitPLC, so a BatchConfig assigned while Unit is still Nothing
                ' fails here.
                _UnitDataBase = DataBase.BatchConfiguration.Unit.GetUnit(_BatchConfig, _UnitPLC.Unit, _UnitPLC.Plc.PLCNo)
            End If

        End Set
    End Property

    Public Property UnitControlVisible As Boolean
        Get
            Return _UnitControlVisible
        End Get
        Set(value As Boolean)
            _UnitControlVisible = value
            Me.ToolStripButtonHold.Visible = value
            Me.ToolStripButtonRun.Visible = value
            Me.ToolStripButtonPause.Visible = value
            RefreshControlSeperator()
        End Set
    End Property

    Public Property StepControlVisible As Boolean
        Get
            Return _StepcontrolVisible
        End Get
        Set(value As Boolean)
            _StepcontrolVisible = value
            Me.ToolStripButtonStepMinus.Visible = value
            Me.ToolStripButtonStepPlus.Visible = value
            RefreshControlSeperator()
        End Set
    End Property

    Public Property UnitNameVisible As Boolean
        Get
            Return _UnitNameVisible
        End Get
        Set(value As Boolean)
            _UnitNameVisible = value
            Me.ToolStripLabelUnitName.Visible = value
            RefreshControlSeperator()
        End Set
    End Property

    Public Property RecipeVisible As Boolean
        Get
            Return _RecipeVisible
        End Get
        Set(value As Boolean)
            _RecipeVisible = value
            Me.ToolStripLabelRecipe.Visible = value
            RefreshControlSeperator()
        End Set
    End Property

    Public Property PhaseVisible As Boolean
        Get
            Return _PhaseRecipeVisible
        End Get
        Set(value As Boolean)
            _PhaseRecipeVisible = value
            Me.ToolStripLabelPhase.Visible = value
            RefreshControlSeperator()
        End Set
    End Property

#End Region


    Private Sub RefreshControlSeperator()

        ' Separator2 stays visible while at least one of the three labels is shown, for example
        ' when only the phase label remains.
        If Me.ToolStripLabelUnitName.Visible Or Me.ToolStripLabelRecipe.Visible Or Me.ToolStripLabelPhase.Visible Then
            Me.ToolStripSeparator2.Visible = True
        Else
            Me.ToolStripSeparator2.Visible = False
        End If

        ' Separator1 follows only the step button flag, not the run, pause and hold buttons.
        If StepControlVisible Then
            Me.ToolStripSeparator1.Visible = True
        Else
            Me.ToolStripSeparator1.Visible = False
        End If

    End Sub

#Region "Initialisierung / Status-Updates vom Unit"

    Private Sub InitControls()

        ' Each button is green only while its own state flag is set, otherwise it returns to the
        ' system control colour; the flags are checked independently, so several buttons can be
        ' green at once.
        If _UnitPLC.UnitState.Run Then Me.ToolStripButtonRun.BackColor = Drawing.Color.Green Else Me.ToolStripButtonRun.BackColor = Drawing.SystemColors.Control
        If _UnitPLC.UnitState.Pause Then Me.ToolStripButtonPause.BackColor = Drawing.Color.Green Else Me.ToolStripButtonPause.BackColor = Drawing.SystemColors.Control
        If _UnitPLC.UnitState.Hold Then Me.ToolStripButtonHold.BackColor = Drawing.Color.Green Else Me.ToolStripButtonHold.BackColor = Drawing.SystemColors.Control


    End Sub

    ''' <summary>
    ''' Every property change on the unit repaints all three buttons, whatever property e names.
    ''' </summary>
    Private Sub Unit_UnitStateChanged(sender As Object, e As ComponentModel.PropertyChangedEventArgs)
        InitControls()
    End Sub

#End Region

End Class
