' Edits one reflected report-method parameter against a shared ReportSelectionData, deciding from
' the parameter's name whether it holds a class, step, phase, unit or parameter number. Setting
' Parameter or MethodSelection calls RefreshData, which classifies the name and either fills the
' combo box from the batch configuration or shows the plain text box. A user's choice goes through
' the Value setter into the matching field of the selection. PropertyChanged events from the
' selection come back in: a change to this editor's own field reloads Value, and a change to a
' field it depends on rebuilds the list. The control enables itself only once both Parameter and
' MethodSelection are set.
Imports SeldaRio.BatchXpert.DataBase.BatchConfiguration
Imports SeldaRio.BatchXpert.DataBase
''' <summary>
''' Prepared to be the first basis for a parameter editor for BatchXpert report generation.
''' </summary>
Public Class ReportParameterEditor

#Region "Helper Class"
    ''' <summary>
    ''' Pairs a display caption with the number stored on selection; ToString returns the caption,
    ''' so the combo box shows entries such as "3: Fill" while Value keeps "3".
    ''' </summary>
    Private Class ComboBoxItem

        Public Property Name As String
        Public Property Value As String

        Public Sub New(ByVal Name As String, ByVal Value As String)

            _Name = Name
            _Value = Value

        End Sub

        Public Overrides Function ToString() As String

            Return _Name

        End Function

    End Class
#End Region

#Region "Member Declarations"

    ''' <summary>
    ''' Member names equal ReportSelectionData property names under a lowercase comparison, which
    ''' OnMethodSelectionPropertyChanged relies on to recognise changes to this editor's own field.
    ''' </summary>
    Private Enum ParameterType
        NotSpecified = 0
        [Class] = 1
        [Step] = 2
        Phase = 3
        Unit = 4
        Parameter = 5
    End Enum

    Private _Parameter As System.Reflection.ParameterInfo
    Private _MethodSelection As ReportSelectionData = New ReportSelectionData
    Private _ParameterType As ParameterType = ParameterType.NotSpecified
    ''' <summary>
    ''' Tracks whether OnMethodSelectionPropertyChanged is subscribed to the current selection, so
    ''' the setter adds the handler at most once and removes it before swapping. The instance
    ''' created above is not subscribed; only selections assigned through MethodSelection are.
    ''' </summary>
    Private _HandlerAdded As Boolean = False

#End Region

#Region "Properties"

    Public Property Parameter() As System.Reflection.ParameterInfo
        Get
            Return _Parameter
        End Get
        Set(ByVal value As System.Reflection.ParameterInfo)
            _Parameter = value
            RefreshData()
        End Set
    End Property

    Friend Property MethodSelection As ReportSelectionData
        Get
            Return _MethodSelection
        End Get
        Set(ByVal value As ReportSelectionData)
            ' Unhook the outgoing selection first, so its later changes no longer refresh this
            ' editor.
            If _MethodSelection IsNot Nothing Then
                If _HandlerAdded Then
                    RemoveHandler _MethodSelection.PropertyChanged, AddressOf OnMethodSelectionPropertyChanged
                    _HandlerAdded = False
                End If
            End If
            _MethodSelection = value
            If _MethodSelection IsNot Nothing Then
                If Not _HandlerAdded Then
                    AddHandler _MethodSelection.PropertyChanged, AddressOf OnMethodSelectionPropertyChanged
                    _HandlerAdded = True
                End If
            End If
            RefreshData()
        End Set
    End Property

    Private _Value As Integer
    ''' <summary>
    ''' Setting Value writes it straight into the selection field chosen by the detected type; for
    ''' NotSpecified it is only kept locally.
    ''' </summary>
    Public Property Value As Integer
        Get
            Return _Value
        End Get
        Set(ByVal value As Integer)
            _Value = value
            SetCorrespondingParameterValue()
        End Set
    End Property

#End Region

#Region "Helper Functions"

    Private Sub DetectParameterType()

        ' The checks are ordered substring tests on the lowercased name, so the first match wins.
        ' "PhaseNo" becomes Phase, and "unitParameter" becomes Unit because unit is tested before
        ' parameter.
        If _Parameter.Name.ToLower.Contains("class") Then

            _ParameterType = ParameterType.Class

        ElseIf _Parameter.Name.ToLower.Contains("step") Then

            _ParameterType = ParameterType.Step

        ElseIf _Parameter.Name.ToLower.Contains("phase") Then

            _ParameterType = ParameterType.Phase

        ElseIf _Parameter.Name.ToLower.Contains("unit") Then

            _ParameterType = ParameterType.Unit

        ElseIf _Parameter.Name.ToLower.Contains("parameter") Then

            _ParameterType = ParameterType.Parameter

        Else

            _ParameterType = ParameterType.NotSpecified

        End If

    End Sub

    Private Sub RefreshData()

        ' Without both inputs there is nothing to classify or list, so the control stays disabled
        ' until the second one arrives.
        If _Parameter Is Nothing Or _MethodSelection Is Nothing Then Me.Enabled = False : Exit Sub
        Me.Enabled = True
        ' Clears any error left by an earlier failed load before trying again.
        ErrorProvider.SetError(ComboBoxParameterValue, "")

        LabelParameterValue.Text = _Parameter.Name

        DetectParameterType()

        Select Case _ParameterType
            Case ParameterType.Class
                TextBoxParameterValue.Visible = False
                ComboBoxParameterValue.Visible = True
                RefreshClasses()
            Case ParameterType.Parameter
                TextBoxParameterValue.Visible = False
                ComboBoxParameterValue.Visible = True
                RefreshParameters()
            Case ParameterType.Phase
                TextBoxParameterValue.Visible = False
                ComboBoxParameterValue.Visible = True
                RefreshPhases()
            Case ParameterType.Unit
                TextBoxParameterValue.Visible = False
                ComboBoxParameterValue.Visible = True
                RefreshUntis()
            ' Step and NotSpecified both land here and are edited as free text.
            Case Else
                TextBoxParameterValue.Visible = True
                ComboBoxParameterValue.Visible = False
        End Select

    End Sub

    Private Sub RefreshClasses()

        ' Clearing before the Try means a failed load leaves an empty list, the error message and
        ' a disabled control.
        ComboBoxParameterValue.Items.Clear()

        Try

            Dim Reader As New BatchConfigReader(_MethodSelection.BatchConfig)
            ' Classes from every batch area go into one flat list, in reader order.
            For Each BA As BatchConfiguration.BatchArea In Reader.GetBatchAreas

                For Each cls As BatchConfiguration.Class In BA.GetClasses

                    ComboBoxParameterValue.Items.Add(New ComboBoxItem(cls.No & ": " & cls.Name, cls.No))

                Next

            Next

        Catch ex As Exception

            ErrorProvider.SetError(ComboBoxParameterValue, ex.Message)
            Me.Enabled = False

        End Try

    End Sub

    Private Sub RefreshParameters()

        ComboBoxParameterValue.Items.Clear()

        Try

            Dim Reader As New BatchConfigReader(_MethodSelection.BatchConfig)
            ' Parameters come only from the phase whose number equals the selection's Phase,
            ' looked up inside the selected class. If no phase matches, the list stays empty.
            Dim cls As BatchConfiguration.Class = BatchConfiguration.Class.GetClass(_MethodSelection.BatchConfig, _MethodSelection.Class)

            For Each Phase As Phase In cls.GetPhases

                If Phase.No = _MethodSelection.Phase Then

                    For Each Parameter As Parameter In Phase.GetParameters()

                        ComboBoxParameterValue.Items.Add(New ComboBoxItem(Parameter.No & ": " & Parameter.Name, Parameter.No))

                    Next

                End If

            Next

        Catch ex As Exception

            ErrorProvider.SetError(ComboBoxParameterValue, ex.Message)
            Me.Enabled = False

        End Try

    End Sub

    Private Sub RefreshPhases()

        ComboBoxParameterValue.Items.Clear()

        Try

            Dim Reader As New BatchConfigReader(_MethodSelection.BatchConfig)
            Dim cls As BatchConfiguration.Class = BatchConfiguration.Class.GetClass(_MethodSelection.BatchConfig, _MethodSelection.Class)

            For Each PH As Phase In cls.GetPhases

                ComboBoxParameterValue.Items.Add(New ComboBoxItem(PH.No & ": " & PH.Name, PH.No))

            Next

        Catch ex As Exception

            ErrorProvider.SetError(ComboBoxParameterValue, ex.Message)
            Me.Enabled = False

        End Try

    End Sub

    Private Sub RefreshSteps()

    End Sub

    Private Sub RefreshUntis()

        ComboBoxParameterValue.Items.Clear()

        Try

            Dim Reader As New BatchConfigReader(_MethodSelection.BatchConfig)
            ' Units are gathered across all PLCs and are not filtered by class or phase, so this
            ' list needs rebuilding only when BatchConfig changes.
            For Each plc As BatchConfiguration.PLC In Reader.GetPLCs

                For Each plcUnit As Unit In plc.GetUnits

                    ComboBoxParameterValue.Items.Add(New ComboBoxItem(plcUnit.No & ": " & plcUnit.Name, plcUnit.No))

                Next

            Next

        Catch ex As Exception

            ErrorProvider.SetError(ComboBoxParameterValue, ex.Message)
            Me.Enabled = False

        End Try

    End Sub

    ''' <summary>
    ''' Selects the first item whose stored number equals Value. With no match, the current
    ''' selection is left as it is.
    ''' </summary>
    Private Sub SelectComboBoxItem(ByVal Value As Integer)

        For Each Item As ComboBoxItem In ComboBoxParameterValue.Items

            If Item.Value = Value Then

                ComboBoxParameterValue.SelectedItem = Item
                Exit Sub

            End If

        Next

    End Sub

    Private Sub SetCorrespondingParameterValue()

        ' A NotSpecified type writes nothing to the selection.
        Select Case _ParameterType
            Case ParameterType.Class
                _MethodSelection.Class = Value
            Case ParameterType.Parameter
                _MethodSelection.Parameter = Value
            Case ParameterType.Phase
                _MethodSelection.Phase = Value
            Case ParameterType.Step
                _MethodSelection.Step = Value
            Case ParameterType.Unit
                _MethodSelection.Unit = Value
            Case Else

        End Select

    End Sub

    Private Sub GetCorrespondingParameterValue()

        Select Case _ParameterType
            Case ParameterType.Class
                _Value = _MethodSelection.Class
            Case ParameterType.Parameter
                _Value = _MethodSelection.Parameter
            Case ParameterType.Phase
                _Value = _MethodSelection.Phase
            Case ParameterType.Step
                _Value = _MethodSelection.Step
            Case ParameterType.Unit
                _Value = _MethodSelection.Unit
            Case Else

        End Select

        ' The list is rebuilt before selecting so the item for the new value is present. Setting
        ' the text then raises TextChanged, which passes the same number back through Value.
        RefreshData()
        SelectComboBoxItem(_Value)
        TextBoxParameterValue.Text = Value

    End Sub

#End Region

#Region "Event Handlers"

    Private Sub ComboBoxParameterValue_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxParameterValue.SelectedIndexChanged

        ' SelectedIndex is -1 after Items.Clear or when nothing is chosen, so the range check
        ' stops Items from being indexed out of bounds.
        If ComboBoxParameterValue.SelectedIndex >= 0 AndAlso ComboBoxParameterValue.SelectedIndex < ComboBoxParameterValue.Items.Count Then

            If _MethodSelection IsNot Nothing Then

                Dim item As ComboBoxItem = ComboBoxParameterValue.Items(ComboBoxParameterValue.SelectedIndex)
                ' The item's string number is converted to Integer and written to the selection
                ' through the Value setter.
                Value = item.Value

            End If

        End If

    End Sub

    Private Sub TextBoxParameterValue_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxParameterValue.TextChanged

        ' Non-numeric or out-of-range text is ignored. Decimal text is rounded by CInt, so "3.7" is stored as 4.
        If IsNumeric(TextBoxParameterValue.Text) Then

            If _MethodSelection IsNot Nothing Then

                Try
                    Value = CInt(TextBoxParameterValue.Text)
                Catch ex As OverflowException
                End Try

            End If

        End If

    End Sub

    Private Sub OnMethodSelectionPropertyChanged(ByVal sender As System.Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs)

        ' Matches by name, case-insensitively. For example, a Phase editor reloads when
        ' PropertyName is "Phase".
        If _ParameterType.ToString.ToLower = e.PropertyName.ToLower Then

            GetCorrespondingParameterValue()

        End If

        ' Rebuilds the list when a field it is filtered by changes. A Class change refreshes Phase
        ' and Parameter editors, while Class and Unit editors follow only BatchConfig.
        Select Case _ParameterType
            Case ParameterType.Class
                If e.PropertyName = "BatchConfig" Then RefreshData()
            Case ParameterType.Parameter
                If e.PropertyName = "BatchConfig" Or e.PropertyName = "Class" Or e.PropertyName = "Step" Or e.PropertyName = "Phase" Then RefreshData()
            Case ParameterType.Phase
                If e.PropertyName = "BatchConfig" Or e.PropertyName = "Class" Then RefreshData()
            Case ParameterType.Step
                If e.PropertyName = "BatchConfig" Or e.PropertyName = "Class" Then RefreshData()
            Case ParameterType.Unit
                If e.PropertyName = "BatchConfig" Then RefreshData()
            Case Else

        End Select

    End Sub

#End Region

End Class
