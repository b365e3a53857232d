Imports SeldaRio.Logging
Imports SeldaRio.BatchXpert.PLC.Unit
Imports SeldaRio.BatchXpert.PLC
Imports SeldaRio.BatchXpert.DataBase
Imports SeldaRio.BatchXpert.DataBase.BatchConfiguration
Imports SeldaRio.BatchXpert.Configuration
Imports SeldaRio.Forms
Imports System.ComponentModel


Public Class UnitSequenceView
    Private Log As New Logger(Me.GetType.Name)
    Private _UnitData As BxUnit
    Private _Reader As BatchConfigReader

    Public Sub New()
        Try
            ' Dieser Aufruf ist für den Designer erforderlich.
            InitializeComponent()
            ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
            _Reader = New BatchConfigReader(BatchConfig)
        Catch ex As Exception
            ' Constructor errors are logged and shown, but the form is still created.
            ErrorHandler(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Standard init, main PLC = 1 and the CPU IP is the Default CPU specified in the Settings
    ''' Unit to be selected by Form, default = -1
    ''' ProgNo to be selected by Form, default = 0
    ''' DB Language LangID0
    ''' </summary>
    ''' <remarks></remarks>
    Public Overloads Sub Show()
        ' UnitNo -1 skips the unit block, so the title and label keep their designer text; the
        ' form is shown even if Init fails.
        Init(-1, -1, 0, 0)
        MyBase.Show()
    End Sub

    ''' <summary>
    ''' Standard init, main PLC = 1 and the CPU IP is the Default CPU specified in the Settings
    ''' Unit to be selected by Form, default = -1
    ''' ProgNo to be selected by Form, default = 0
    ''' DB Language LangID0
    ''' Modal
    ''' </summary>
    ''' <remarks></remarks>
    Public Overloads Sub ShowDialog()
        Init(-1, -1, 0, 0)
        MyBase.ShowDialog()
    End Sub

    ''' <summary>
    ''' Init with PLCNo, Unit, ProgNo, LangID.
    ''' ProgNo defines which Recipe should be shown. If omitted 0 is submitted.
    ''' Language ID defines the Language to be used for the recipe name resulution. If no valid LangID was submitted, LangID0 will be used.
    ''' </summary>
    ''' <param name="PLC">PLCNo of the Unit and its ProgNo to show</param>
    ''' <param name="Unit">UnitNo of the unit which should be selected</param>
    ''' <param name="ProgNo">ProgNo to Show</param>
    ''' <param name="LangID">LanguageID which should be used for Name Resultion</param>
    ''' <remarks></remarks>
    Public Overloads Sub Show(ByVal PLC As Integer, ByVal Unit As Integer, ByVal ProgNo As Integer, ByVal LangID As Integer)
        If Not Init(PLC, Unit, ProgNo, LangID) Then MyBase.Show()
    End Sub

    ''' <summary>
    ''' Init with PLCNo, Unit, ProgNo, LangID
    ''' ProgNo defines which Recipe should be shown. If omitted 0 is submitted.
    ''' Language ID defines the Language to be used for the recipe name resulution. If no valid LangID was submitted, LangID0 will be used.
    ''' Modal
    ''' </summary>
    ''' <param name="PLC">PLCNo of the Unit and its ProgNo to show</param>
    ''' <param name="Unit">UnitNo of the unit which should be selected</param>
    ''' <param name="ProgNo">ProgNo to Show</param>
    ''' <param name="LangID">LanguageID which should be used for Name Resultion</param>
    ''' <remarks></remarks>
    Public Overloads Sub ShowDialog(ByVal PLC As Integer, ByVal Unit As Integer, ByVal ProgNo As Integer, ByVal LangID As Integer)
        If Not Init(PLC, Unit, ProgNo, LangID) Then MyBase.ShowDialog()
    End Sub

    ''' <summary>
    ''' Init with PLCNo, UnnitNo, ProgNo, LangID
    ''' ProgNo defines which Recipe should be shown. If omitted 0 is submitted.
    ''' Langue ID defines the Language to be used for the Name Resolution. If Invalid Language was submitted LangID0 will be used.
    ''' Returns False on Errors
    ''' </summary>
    ''' <param name="PLCNo"></param>
    ''' <param name="UnitNo"></param>
    ''' <param name="ProgNo"></param>
    ''' <param name="LangID"></param>
    ''' <returns>Boolean</returns>
    ''' <remarks></remarks>
    Private Function Init(ByVal PLCNo As Integer, ByVal UnitNo As Integer, ByVal ProgNo As Integer, ByVal LangID As Integer) As Boolean
        ' Returns True only when an exception was caught and reported; False means success, and
        ' only then do the Show overloads display the form.
        Try
            Try
                ' Any exception from this conversion falls back to LangID0 instead of failing the
                ' whole Init.
                BatchConfig.LanguageID = [Enum].Parse(GetType(EnumLanguageID), LangID)
                If Not [Enum].IsDefined(GetType(EnumLanguageID), BatchConfig.LanguageID) Then Throw New ArgumentOutOfRangeException("LangID")
            Catch ex As Exception
                Log.Debug("Invalid Language ID was entered, using default LangID0. Given ID was: " & LangID)
                BatchConfig.LanguageID = EnumLanguageID.LangID0
            End Try
            BatchConfig.ConnectionString = GeneralBatchXpertSettings.Instance.BatchConfigConnection
            UnitRecipePhasesView.BatchConfig = BatchConfig

            BxPlcConnection.Configure(BatchConfig, PLCNo)

            If UnitNo >= 0 Then

                ' The unit of an earlier Init stops, so it no longer reports to this view.
                ReleaseUnit()
                _UnitData = New BxUnit(BxPlcConnection, UnitNo)
                ' The handler is attached before any refresh starts, so the first state change
                ' reaches the view.
                AddHandler _UnitData.UnitStateChanged, AddressOf OnUnit_UnitStateChanged

                ' ProgNo 0 means "show whatever program the unit is running": the state is read
                ' once synchronously so a real ProgNo exists before the cyclic refresh begins.
                If ProgNo = 0 Then
                    _UnitData.RefreshUnitState()
                    ProgNo = _UnitData.UnitState.ProgNo

                    _UnitData.BeginCyclicUnitStatusRefresh()
                Else
                    _UnitData.BeginCyclicUnitStatusRefresh()
                End If

                ' UnitNo and PLCNo must be set before GetRecipeText runs, because it reads them
                ' back from the view.
                UnitRecipePhasesView.UnitNo = UnitNo
                UnitRecipePhasesView.PLCNo = PLCNo
                UnitRecipePhasesView.ProgNo = ProgNo
                UnitRecipePhasesView.RefreshPhasesList()


                Me.Text = BatchConfiguration.Unit.GetUnit(BatchConfig, UnitNo, PLCNo).Name
                ToolStripLabelProgramName.Text = GetRecipeText()
            End If


            Return False
        Catch ex As Exception
            ErrorHandler(ex)
            Return True
        End Try

    End Function

    ''' <summary>
    ''' Stops the cyclic refresh of the unit shown so far and detaches its handler; also when the view is disposed.
    ''' </summary>
    Private Sub ReleaseUnit() Handles Me.Disposed
        If _UnitData IsNot Nothing Then
            RemoveHandler _UnitData.UnitStateChanged, AddressOf OnUnit_UnitStateChanged
            _UnitData.EndCyclicUnitStatusRefresh()
        End If
    End Sub

    Private Sub ErrorHandler(ByVal ex As Exception)
        Log.Error(ex)
        Dim Dialog As New SeldaRio.Forms.ExceptionDialog(ex) 'errorhandler
        Dialog.ShowDialog()
    End Sub

    Private Delegate Sub DispatchPropertyChangedEvent(ByVal sender As Object, ByVal e As PropertyChangedEventArgs)
    Private Sub OnUnit_UnitStateChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs)
        If Me.InvokeRequired Then
            ' The event can arrive off the UI thread; Invoke reruns this handler on the form's
            ' thread and waits for it.
            Me.Invoke(New DispatchPropertyChangedEvent(AddressOf OnUnit_UnitStateChanged), New Object() {sender, e})

        Else
            If e.PropertyName = "StepNo" Then
                UnitRecipePhasesView.ActiveStep = _UnitData.UnitState.StepNo

                ' The alarm flag is only refreshed together with a StepNo change.
                UnitRecipePhasesView.GAl = _UnitData.UnitState.GeneralAlarm
                ' Step 0 is idle: the timer (10000 ms) closes the form after ten seconds, and any
                ' nonzero step stops it.
                If _UnitData.UnitState.StepNo = 0 Then
                    TimerAutoClose.Start()
                Else
                    TimerAutoClose.Stop()
                End If

            ElseIf e.PropertyName = "ProgNo" Then
                UnitRecipePhasesView.ProgNo = _UnitData.UnitState.ProgNo
                ToolStripLabelProgramName.Text = GetRecipeText()
            End If

        End If

    End Sub

    Private Function GetRecipeText() As String
        ' ProgNo 0 yields an empty label without a database lookup.
        If UnitRecipePhasesView.ProgNo = 0 Then
            Return ""
        Else
            ' Recipes are looked up by ProgNo and the No of the parent of the unit's class.
            Dim Unit As SeldaRio.BatchXpert.DataBase.BatchConfiguration.Class = BatchConfiguration.Unit.GetUnit(Me.BatchConfig, UnitRecipePhasesView.UnitNo, UnitRecipePhasesView.PLCNo).Parent
            Return BatchConfiguration.Recipe.GetRecipe(BatchConfig, UnitRecipePhasesView.ProgNo, Unit.Parent.No).Name
        End If
    End Function

    Private Sub TimerAutoClose_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerAutoClose.Tick
        Me.Close()
    End Sub
End Class
