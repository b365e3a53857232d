' Builds list-view rows that show the live state of control modules next to their configuration
' data. Each constructor keeps the configuration object, sets the row icon key from its runtime
' type name and calls RefreshData at once. RefreshData then writes the symbol, name and module ID
' into fixed columns, blanks the live columns until the first online update and picks a row
' colour. CMListViewItemDefault also works out pending maintenance by comparing PLC run time and
' switch counts with configured limits. CMListViewItemUnit instead shows the step number and phase
' name and run state, looking the phase name up among the parent's phases.
Imports SeldaRio.BatchXpert.PLC
Imports SeldaRio
Imports SeldaRio.BatchXpert.DataBase.BatchConfiguration
Imports System.Drawing
Imports SeldaRio.BatchXpert.DataBase
Imports BatchXpert_CM_Online_Data.Language

Public Class CMListViewItemDefault
    Inherits CMListViewItemBase

    ''' <summary>
    ''' Configuration record kept for the life of the row; RefreshData reads its Data columns and
    ''' Symbol on every refresh.
    ''' </summary>
    Private _ConfigData As SeldaRio.BatchXpert.DataBase.BatchConfiguration.ControlModules.DatabaseControlModuleBase
    Public ReadOnly Property ConfigData() As SeldaRio.BatchXpert.DataBase.BatchConfiguration.ControlModules.DatabaseControlModuleBase
        Get
            Return _ConfigData
        End Get
    End Property

    Public Sub New(plcTagData As SeldaRio.BatchXpert.PLC.ControlModules.CMBase, configData As SeldaRio.BatchXpert.DataBase.BatchConfiguration.ControlModules.DatabaseControlModuleBase)
        MyBase.New(plcTagData)
        _ConfigData = configData
        ' The icon key is the configuration's runtime type name, so an icon appears only if the
        ' list's image list holds an image under that exact class name.
        ImageKey = configData.GetType.Name
        ' Fills the row straight away so it never shows empty columns before the first refresh.
        RefreshData()
    End Sub

    Public Overrides ReadOnly Property isMaintenancePending() As Boolean
        Get
            ' Uses Or, not OrElse, so both checks always run; the result is true as soon as either
            ' limit has been reached.
            Return MaintReqByRuntime() Or MaintReqBySwitchCount()
        End Get
    End Property

    Private Function MaintReqByRuntime() As Boolean
        If PlcTagData.Tags.ContainsKey("RunTimeVal") Then
            ' A missing MAINT_RUNTIME column or a limit of zero or below means no limit is set, so
            ' the answer is false. AndAlso makes sure the column is read only when it exists.
            If _ConfigData.Data.Table.Columns.Contains("MAINT_RUNTIME") AndAlso _ConfigData.Data("MAINT_RUNTIME") > 0 Then
                ' RunTimeVal counts seconds while MAINT_RUNTIME is in hours. For example, 36000 s
                ' is 10 h, which against a limit of 8 returns true.
                Dim currentRuntime As TimeSpan = TimeSpan.FromSeconds(PlcTagData.Tags("RunTimeVal").Value)
                Dim maxRuntime As TimeSpan = TimeSpan.FromHours(_ConfigData.Data("MAINT_RUNTIME"))
                Return currentRuntime >= maxRuntime
            Else : Return False
            End If
        Else : Return False
        End If
    End Function

    Private Function MaintReqBySwitchCount() As Boolean
        If PlcTagData.Tags.ContainsKey("SwCntVal") Then
            ' Same pattern as the run-time check: a missing or non-positive MAINT_SW disables it.
            ' A count of 1000 against a limit of 1000 already counts as due, because the test is
            ' >=.
            If _ConfigData.Data.Table.Columns.Contains("MAINT_SW") AndAlso _ConfigData.Data("MAINT_SW") > 0 Then
                Return PlcTagData.Tags("SwCntVal").Value >= _ConfigData.Data("MAINT_SW")
            Else : Return False
            End If
        Else : Return False
        End If
    End Function

    Public Overrides ReadOnly Property isInMaintenance() As Boolean
        Get
            ' Modules without a Maint tag are treated as never in maintenance.
            If PlcTagData.Tags.ContainsKey("Maint") Then
                Return PlcTagData.Tags("Maint").Value
            Else : Return False
            End If
        End Get
    End Property

    Protected Overrides Sub RefreshData()
        If Not ConfigData Is Nothing Then
            Text = _ConfigData.Symbol
            SubItems(1).Text = _ConfigData.Description
            SubItems(9).Text = _ConfigData.GetStandardModlueIDString

            ' MinValue means no online data has arrived yet, so columns 2 to 8 are cleared rather
            ' than showing default tag values.
            If PlcTagData.LastOnlineUpdate = DateTime.MinValue Then
                SubItems(2).Text = ""
                SubItems(3).Text = ""
                SubItems(4).Text = ""
                SubItems(5).Text = ""
                SubItems(6).Text = ""
                SubItems(7).Text = ""
                SubItems(8).Text = ""
            Else
                ' The alarm column follows this order: GAl, then GAls, then the operator message,
                ' then "no Alarm". Only the first matching text is shown.
                If PlcTagData.GAl Then
                    SubItems(2).Text = GetTextFromResource("Alarm Coming")
                ElseIf PlcTagData.GAls Then
                    SubItems(2).Text = GetTextFromResource("Alarm Gone")

                ElseIf PlcTagData.Tags.ContainsKey("OpMsg") AndAlso PlcTagData.Tags("OpMsg").Value = True Then
                    SubItems(2).Text = GetTextFromResource("Op. Message")
                    BackColor = Color.Blue
                Else : SubItems(2).Text = GetTextFromResource("no Alarm")
                End If

                If PlcTagData.Sim Then
                    SubItems(3).Text = GetTextFromResource("Simulated")
                ElseIf PlcTagData.Ign Then
                    SubItems(3).Text = GetTextFromResource("Alarm Ignored")
                Else : SubItems(3).Text = GetTextFromResource("Normal")
                End If

                ' The value column uses the first tag that exists, in this order: PVal, then the
                ' On/Off pair, then Sig.
                If PlcTagData.Tags.ContainsKey("PVal") Then
                    SubItems(4).Text = PlcTagData.Tags("PVal").Value

                ElseIf PlcTagData.Tags.ContainsKey("On") Then
                    If PlcTagData.Tags("On").Value = True Then
                        SubItems(4).Text = GetTextFromResource("On")
                    End If
                    ' Off is checked after On, so if both are true the text ends up as "Off". Off
                    ' is read without a key check, so any module with an On tag must also carry an
                    ' Off tag.
                    If PlcTagData.Tags("Off").Value = True Then
                        SubItems(4).Text = GetTextFromResource("Off")
                    End If
                    If Not PlcTagData.Tags("Off").Value = True And Not PlcTagData.Tags("On").Value = True Then
                        SubItems(4).Text = GetTextFromResource("Moving")
                    End If
                ElseIf PlcTagData.Tags.ContainsKey("Sig") Then
                    SubItems(4).Text = PlcTagData.Tags("Sig").Value
                Else : SubItems(4).Text = ""
                End If

                ' An active Maint flag outranks the Auto/Manual mode text.
                If PlcTagData.Tags.ContainsKey("Maint") AndAlso PlcTagData.Tags("Maint").Value = True Then
                    SubItems(5).Text = GetTextFromResource("Maintenance")
                ElseIf PlcTagData.Tags.ContainsKey("Auto") Then
                    If PlcTagData.Tags("Auto").Value = True Then
                        SubItems(5).Text = GetTextFromResource("Automatic")
                    Else
                        SubItems(5).Text = GetTextFromResource("Manual")
                    End If
                Else
                    SubItems(5).Text = ""
                End If

                ' Without a SwCntVal tag, column 6 keeps whatever text it already had. With a
                ' limit, it shows count/limit, for example 1200/1000.
                If PlcTagData.Tags.ContainsKey("SwCntVal") Then
                    If _ConfigData.Data.Table.Columns.Contains("MAINT_SW") AndAlso _ConfigData.Data("MAINT_SW") > 0 Then
                        SubItems(6).Text = PlcTagData.Tags("SwCntVal").Value & "/" & _ConfigData.Data("MAINT_SW")
                        If PlcTagData.Tags("SwCntVal").Value >= _ConfigData.Data("MAINT_SW") Then ForeColor = Color.DarkCyan
                    Else : SubItems(6).Text = PlcTagData.Tags("SwCntVal").Value
                    End If
                End If

                If PlcTagData.Tags.ContainsKey("RunTimeVal") Then
                    If _ConfigData.Data.Table.Columns.Contains("MAINT_RUNTIME") AndAlso _ConfigData.Data("MAINT_RUNTIME") > 0 Then
                        Dim currentRuntime As TimeSpan = TimeSpan.FromSeconds(PlcTagData.Tags("RunTimeVal").Value)
                        Dim maxRuntime As TimeSpan = TimeSpan.FromHours(_ConfigData.Data("MAINT_RUNTIME"))
                        ' Both values are shown as hours with one decimal in the current culture.
                        ' For example, 36000 s against 8 h gives "10.0 / 8.0".
                        SubItems(7).Text = currentRuntime.TotalHours.ToString("N1") & " / " & maxRuntime.TotalHours.ToString("N1")
                        If currentRuntime >= maxRuntime Then ForeColor = Color.DarkCyan
                    Else
                        Dim currentRuntime As TimeSpan = TimeSpan.FromSeconds(PlcTagData.Tags("RunTimeVal").Value)
                        SubItems(7).Text = currentRuntime.TotalHours.ToString("N1")
                    End If
                End If

                ' The timestamp is turned into text by implicit conversion, so its format follows
                ' the current culture.
                SubItems(8).Text = PlcTagData.LastOnlineUpdate
            End If

            ' Colour priority runs alarm coming, alarm gone, simulated, ignored, maintenance
            ' pending, in maintenance, then operator message. When none of these apply, the
            ' row returns to its normal colours.
            If PlcTagData.GAl Then
                BackColor = Color.Salmon
                ForeColor = Color.Red
            ElseIf PlcTagData.GAls Then
                BackColor = Color.White
                ForeColor = Color.Orange
            ElseIf PlcTagData.Sim Then
                BackColor = Color.Yellow
                ForeColor = Color.Black
            ElseIf PlcTagData.Ign Then
                BackColor = Color.HotPink
                ForeColor = Color.Black
            ElseIf isMaintenancePending Then
                BackColor = Color.Cyan
                ForeColor = Color.Black
            ElseIf isInMaintenance Then
                BackColor = Color.Black
                ForeColor = Color.White
            ElseIf PlcTagData.Tags.ContainsKey("OpMsg") AndAlso PlcTagData.Tags("OpMsg").Value = True Then
                BackColor = Color.Blue
                ForeColor = Color.White
            Else
                ForeColor = SystemColors.WindowText
                BackColor = SystemColors.Window
            End If
        End If
    End Sub
End Class

Public Class CMListViewItemUnit
    Inherits CMListViewItemBase

    ''' <summary>
    ''' Unit configuration for this row; RefreshData reads Symbol, Name and module ID from it, and
    ''' GetCurrentPhase reads its Parent.
    ''' </summary>
    Private _ConfigData As Unit
    Public ReadOnly Property ConfigData() As Unit
        Get
            Return _ConfigData
        End Get
    End Property

    Public Sub New(plcTagData As SeldaRio.BatchXpert.PLC.ControlModules.CMBase, configData As Unit)
        MyBase.New(plcTagData)
        _ConfigData = configData
        ImageKey = configData.GetType.Name
        RefreshData()
    End Sub

    Protected Overrides Sub RefreshData()
        ' The layout matches the default row for the name, alarm, simulation and timestamp
        ' columns. Columns 6 and 7 are only ever cleared here and never filled with online data.
        If Not ConfigData Is Nothing Then
            Text = _ConfigData.Symbol
            SubItems(1).Text = _ConfigData.Name
            SubItems(9).Text = _ConfigData.GetStandardModlueIDString


            If PlcTagData.LastOnlineUpdate = DateTime.MinValue Then
                SubItems(2).Text = ""
                SubItems(3).Text = ""
                SubItems(4).Text = ""
                SubItems(5).Text = ""
                SubItems(6).Text = ""
                SubItems(7).Text = ""
                SubItems(8).Text = ""
            Else
                If PlcTagData.GAl Then
                    SubItems(2).Text = GetTextFromResource("Alarm Coming")
                ElseIf PlcTagData.GAls Then
                    SubItems(2).Text = GetTextFromResource("Alarm Gone")
                ElseIf PlcTagData.Tags.ContainsKey("OpMsg") AndAlso PlcTagData.Tags("OpMsg").Value = True Then
                    SubItems(2).Text = GetTextFromResource("Op. Message")
                    BackColor = Color.Blue
                Else : SubItems(2).Text = GetTextFromResource("no Alarm")
                End If

                If PlcTagData.Sim Then
                    SubItems(3).Text = GetTextFromResource("Simulated")
                ElseIf PlcTagData.Ign Then
                    SubItems(3).Text = GetTextFromResource("Alarm Ignored")
                Else : SubItems(3).Text = GetTextFromResource("Normal")
                End If

                ' StepNo and Phase are read without a key check, so every unit's tag set must
                ' contain both. The Phase value is converted to Integer when it is passed to
                ' GetCurrentPhase.
                SubItems(4).Text = String.Format("{0}: {1}", PlcTagData.Tags("StepNo"), GetCurrentPhase(PlcTagData.Tags("Phase").Value))

                ' Run outranks Pause, and anything else is shown as Hold. Pause is read unchecked
                ' whenever a Run tag exists.
                If PlcTagData.Tags.ContainsKey("Run") Then
                    If PlcTagData.Tags("Run").Value = True Then
                        SubItems(5).Text = GetTextFromResource("Run")
                    ElseIf PlcTagData.Tags("Pause").Value = True Then
                        SubItems(5).Text = GetTextFromResource("Pause")
                    Else
                        SubItems(5).Text = GetTextFromResource("Hold")
                    End If
                Else
                    SubItems(5).Text = ""
                End If

                SubItems(8).Text = PlcTagData.LastOnlineUpdate
            End If

            ' Unlike the default row, this chain has no in-maintenance step. When nothing applies,
            ' it falls back to fixed black on white instead of the system window colours.
            If PlcTagData.GAl Then
                BackColor = Color.Salmon
                ForeColor = Color.Red
            ElseIf PlcTagData.GAls Then
                ForeColor = Color.Orange
                BackColor = Color.White
            ElseIf PlcTagData.Sim Then
                ForeColor = Color.Black
                BackColor = Color.Yellow
            ElseIf PlcTagData.Ign Then
                ForeColor = Color.Black
                BackColor = Color.HotPink
            ElseIf isMaintenancePending Then
                ForeColor = Color.Black
                BackColor = Color.Cyan
            ElseIf PlcTagData.Tags.ContainsKey("OpMsg") AndAlso PlcTagData.Tags("OpMsg").Value = True Then
                ForeColor = Color.White
                BackColor = Color.Blue
            Else
                ForeColor = Color.Black
                BackColor = Color.White
            End If
        End If
    End Sub

    ''' <summary>
    ''' Searches the parent's phases in order and returns the first name whose No matches. It
    ''' returns an empty string when none match, which leaves the text after the colon in column 4
    ''' blank.
    ''' </summary>
    Private Function GetCurrentPhase(CurrentPhaseNo As Integer) As String
        For Each ph As Phase In ConfigData.Parent.GetPhases
            If ph.No = CurrentPhaseNo Then Return ph.Name
        Next
        Return ""
    End Function

End Class
