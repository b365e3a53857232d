' Shows the recipe steps of one PLC, unit and program as rows in a list, and highlights the active
' step. Changing the PLC, unit or program number raises its change event and reloads the rows
' through RefreshPhasesList. Changing ActiveStep or GAl raises an event that every row listens to,
' so each row recolours itself. Rows subscribe to these events when built and must be detached
' before the list is cleared.
Imports SeldaRio.BatchXpert.DataBase

Public Class UnitRecipePhasesView

    Public Event PLCNoChanged As EventHandler(Of EventArgs)
    Public Event UnitNoChanged As EventHandler(Of EventArgs)
    Public Event ProgNoChanged As EventHandler(Of EventArgs)

    Public Event ActiveStepChanged As EventHandler(Of EventArgs)
    Public Event GAlChanged As EventHandler(Of EventArgs)


    Private _PLCNo As Integer = 1
    Private _UnitNo As Integer = 1
    Private _ProgNo As Integer = 1
    ''' <summary>
    ''' Starts at -1, so no row is highlighted until a step number is assigned, unless a step is
    ''' numbered -1.
    ''' </summary>
    Private _ActiveStep As Integer = -1
    Private _GAl As Boolean = False

    Public Property PLCNo() As Integer
        Get
            Return _PLCNo
        End Get
        Set(ByVal value As Integer)
            ' Assigning the current value does nothing, so no event is raised and the list is not
            ' reloaded.
            If _PLCNo <> value Then
                _PLCNo = value
                RaiseEvent PLCNoChanged(Me, EventArgs.Empty)
                Me.RefreshPhasesList()
            End If
        End Set
    End Property

    Public Property UnitNo() As Integer
        Get
            Return _UnitNo
        End Get
        Set(ByVal value As Integer)
            If _UnitNo <> value Then
                _UnitNo = value
                RaiseEvent UnitNoChanged(Me, EventArgs.Empty)
                Me.RefreshPhasesList()
            End If
        End Set
    End Property

    Public Property ProgNo() As Integer
        Get
            Return _ProgNo
        End Get
        Set(ByVal value As Integer)
            If _ProgNo <> value Then
                _ProgNo = value
                RaiseEvent ProgNoChanged(Me, EventArgs.Empty)
                Me.RefreshPhasesList()
            End If
        End Set
    End Property

    Public Property ActiveStep() As Integer
        Get
            Return _ActiveStep
        End Get
        Set(ByVal value As Integer)
            If _ActiveStep <> value Then
                _ActiveStep = value
                RaiseEvent ActiveStepChanged(Me, EventArgs.Empty)
            End If
        End Set
    End Property

    Public Property GAl() As Boolean
        Get
            Return _GAl
        End Get
        Set(ByVal value As Boolean)
            If _GAl <> value Then
                _GAl = value
                RaiseEvent GAlChanged(Me, EventArgs.Empty)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Setting this does not reload the list; call RefreshPhasesList afterwards or change one of
    ''' the numbers.
    ''' </summary>
    Public Property BatchConfig() As BatchConfig
        Get
            Return Me._BatchConfig
        End Get
        Set(ByVal value As BatchConfig)
            Me._BatchConfig = value
        End Set
    End Property

    ''' <summary>
    ''' A list row bound to one recipe step that recolours itself whenever the parent's active step
    ''' or GAl flag changes.
    ''' </summary>
    Private Class UnitPhaseListViewItem
        Inherits ListViewItem
        Private _Phase As BatchConfiguration.RecipeStep
        Private _parent As UnitRecipePhasesView

        Public Sub New(ByVal Phase As BatchConfiguration.RecipeStep, ByVal Parent As UnitRecipePhasesView)
            MyBase.New()
            Me._Phase = Phase
            Me._parent = Parent
            Me.Init()
        End Sub

        ''' <summary>
        ''' The first column shows the step number and the second shows its name.
        ''' </summary>
        Private Sub Init()
            Text = CStr(Me._Phase.StepNo)
            SubItems.Add(Me._Phase.Name)

            ' The row is not yet in the list when this runs, so RefreshPhasesList scrolls to the
            ' active row again after adding it.
            Me.Refresh()
            AddHandler Me._parent.ActiveStepChanged, AddressOf OnActivePhaseChanged
            AddHandler Me._parent.GAlChanged, AddressOf OnActivePhaseChanged
        End Sub

        ''' <summary>
        ''' For example, with ActiveStep 3 the row for step 3 turns light green, or salmon if GAl is
        ''' True, and every other row turns white.
        ''' </summary>
        Private Sub Refresh()
            If Me._parent.ActiveStep = Me._Phase.StepNo Then
                Dim myColor = Color.LightGreen

                If Me._parent.GAl Then
                    myColor = Color.Salmon
                End If

                BackColor = myColor
                EnsureVisible()
            Else
                BackColor = Color.White
            End If
        End Sub

        Private Sub OnActivePhaseChanged(sender As Object, e As EventArgs)
            Me.Refresh()
        End Sub

        ''' <summary>
        ''' Removes the two handlers Init added, so the parent no longer refreshes this row.
        ''' </summary>
        Friend Sub Detach()
            RemoveHandler Me._parent.ActiveStepChanged, AddressOf OnActivePhaseChanged
            RemoveHandler Me._parent.GAlChanged, AddressOf OnActivePhaseChanged
        End Sub



    End Class

    ''' <summary>
    ''' Does nothing until BatchConfig is set.
    ''' </summary>
    Public Sub RefreshPhasesList()
        If Me.BatchConfig IsNot Nothing Then
            Dim rd = New RecipeReader(Me._BatchConfig)

            ' Old rows are detached before clearing so they stop handling the parent's events.
            For Each item As ListViewItem In ListView.Items
                Dim oldRow = TryCast(item, UnitPhaseListViewItem)
                If oldRow IsNot Nothing Then oldRow.Detach()
            Next
            ListView.Items.Clear()

            Dim li As ListViewItem = Nothing
            Dim liActive As ListViewItem = Nothing
            For Each step_ In rd.GetPhasesByUnit(Me._PLCNo, Me._UnitNo, Me._ProgNo)

                li = ListView.Items.Add(New UnitPhaseListViewItem(step_, Me))
                ' Remembers the row whose step number matches ActiveStep, so the list can scroll
                ' to it once all rows are added.
                If step_.StepNo = Me.ActiveStep Then liActive = li

            Next

            If Not liActive Is Nothing Then
                liActive.EnsureVisible()
            End If

        End If
    End Sub

End Class
