' Provides a base for detail views that wires error display, grid colouring and binding rollback
' into the control tree, plus logging helpers for subclasses. On the first Load it walks every
' nested control once: grids get a DataError handler and an EnabledChanged handler, and every
' Binding gets a BindingComplete handler. Failed bindings put an error icon beside their control,
' and a later successful binding clears it. BeforeDeactivate runs validation before asking
' CanDeactivate, and Escape reloads the focused control's bound values from its data source.
Imports SeldaRio.Forms.ExceptionDialog
Imports SeldaRio.Logging

Public Class DetailViewBase

    ''' <summary>
    ''' The logger is named after the runtime type, so each subclass logs under its own class name.
    ''' </summary>
    Private Log As Logger = New Logger(Me.GetType.Name)

#Region "Fields"

    Private _ViewModel As IViewModel = Nothing
    ''' <summary>
    ''' Guards Load so that handlers are attached only once; a second Load would otherwise add
    ''' duplicate handlers, and each error would then be shown and logged twice.
    ''' </summary>
    Private _HandlerAssigned As Boolean = False
    ''' <summary>
    ''' Holds the controls currently showing a binding error icon. A failed binding adds its
    ''' control, and a successful binding removes it.
    ''' </summary>
    Private ReadOnly _ErrorControls As New List(Of Control)

#End Region

#Region "Properties"

    Public Overridable Property ViewModel() As IViewModel
        Get
            Return Me._ViewModel
        End Get
        Set(ByVal value As IViewModel)
            Me._ViewModel = value
        End Set
    End Property
#End Region

#Region "Constructor"

    Public Sub New(ByVal ViewModel As IViewModel)
        Me.InitializeComponent()
        Me._ViewModel = ViewModel
    End Sub

    Public Sub New()
        Me.InitializeComponent()
    End Sub

#End Region

#Region "Event Handler"

    ''' <summary>
    ''' Handlers are attached to the controls and bindings present at the first Load; controls or
    ''' bindings added later get none.
    ''' </summary>
    Private Sub DetailViewBase_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load

        If Me._HandlerAssigned Then
            Return
        End If
        Me._HandlerAssigned = True

        Me.SetDataGridViewErrorHandlers(Me)
        Me.SetBindingErrorHandlers(Me)

        Me.SetupGridViewEnableHandlers(Me)

    End Sub

    ''' <summary>
    ''' Recurses into every child, so grids inside panels or tabs are included. The colour is
    ''' applied at once, so a grid that starts disabled is already grey.
    ''' </summary>
    Private Sub SetupGridViewEnableHandlers(ByVal parent As Control)
        For Each ctrl As Control In parent.Controls
            If TypeOf ctrl Is DataGridView Then
                Dim DGV As DataGridView = CType(ctrl, DataGridView)
                AddHandler DGV.EnabledChanged, AddressOf GridViewEnableChanged
                Me.AsignColorToGridView(DGV)
            End If
            Me.SetupGridViewEnableHandlers(ctrl)
        Next
    End Sub

    Private Sub GridViewEnableChanged(sender As System.Object, e As System.EventArgs)
        Me.AsignColorToGridView(CType(sender, DataGridView))
    End Sub

    ''' <summary>
    ''' A disabled grid uses the system control colour and an enabled grid uses white, so read-only
    ''' grids look inactive.
    ''' </summary>
    Private Sub AsignColorToGridView(DGV As DataGridView)
        If Not DGV.Enabled Then
            DGV.DefaultCellStyle.BackColor = SystemColors.Control
        Else
            DGV.DefaultCellStyle.BackColor = Color.White
        End If
    End Sub

    Private Sub OnBindingComplete(ByVal sender As Object, ByVal e As System.Windows.Forms.BindingCompleteEventArgs)
        ' If the binding completed successfully, clear any previous errors.
        If e.BindingCompleteState = BindingCompleteState.Success Then
            ' An empty string clears the error icon for this control. Only a control that shows one is
            ' cleared: Mono places an icon beside every control it is asked about, which a full table refuses.
            If _ErrorControls.Remove(CType(e.Binding.BindableComponent, Control)) Then ErrorProvider.SetError(CType(e.Binding.BindableComponent, Control), "")
        Else
            ' Remembering the control lets the next successful binding of it clear the icon.
            _ErrorControls.Add(CType(e.Binding.BindableComponent, Control))
            ' If the binding did not complete successfully, use the ErrorProvider
            ' to display the validation error.
            ErrorProvider.SetError(CType(e.Binding.BindableComponent, Control), e.ErrorText)
            ErrorProvider.SetIconAlignment(CType(e.Binding.BindableComponent, Control),
            ErrorIconAlignment.MiddleLeft)
            ' The binding failure is logged only at debug level; the user already sees the icon.
            Log.Debug(e.Exception)
        End If
    End Sub 'OnBindingComplete

    ''' <summary>
    ''' A data error without an exception is ignored, and the edit is not cancelled.
    ''' </summary>
    Private Sub OnDataGridViewDataError(ByVal sender As Object, ByVal e As DataGridViewDataErrorEventArgs)
        If e.Exception Is Nothing Then
            Exit Sub
        Else
            Dim grid As DataGridView = CType(sender, DataGridView)
            ' The row index can be -1 or outside the rows, so the message is attached only to a
            ' real row.
            If e.RowIndex >= 0 AndAlso e.RowIndex < grid.Rows.Count Then
                grid.Rows(e.RowIndex).ErrorText = e.Exception.Message
            End If
        End If
        ' Cancelling stops the failed operation so the bad value is not committed. The message
        ' stays on the affected row.
        e.Cancel = True
        Log.Error(e.Exception)
    End Sub

#End Region

#Region " Handle Binding and Validation errors "

    ''' <summary>
    ''' BindingComplete is raised only when formatting is enabled, so formatting is switched on for
    ''' every binding before the handler is attached.
    ''' </summary>
    Private Sub SetBindingErrorHandlers(ByVal control As Control)

        ' Set error event handling for all Binding objects on the control.
        For Each cBinding As Binding In control.DataBindings
            cBinding.FormattingEnabled = True
            AddHandler cBinding.BindingComplete, AddressOf OnBindingComplete
        Next

        For Each ctrl As Control In control.Controls
            SetBindingErrorHandlers(ctrl)
        Next
    End Sub

    ''' <summary>
    ''' Checks the control itself and then recurses into its children, so nested grids also get the
    ''' handler.
    ''' </summary>
    Private Sub SetDataGridViewErrorHandlers(ByVal control As Control)
        ' When the DataGridView is the control.
        If TypeOf control Is DataGridView Then
            AddHandler CType(control, DataGridView).DataError, AddressOf OnDataGridViewDataError
        End If

        For Each ctrl As Control In control.Controls
            SetDataGridViewErrorHandlers(ctrl)
        Next
    End Sub
#End Region

#Region "Implementation IDetailView"

    ''' <summary>
    ''' The default always allows leaving the view; subclasses override it to veto deactivation.
    ''' </summary>
    Public Overridable ReadOnly Property CanDeactivate() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overridable Sub Activate()
    End Sub

    ''' <summary>
    ''' Validation runs first, so a failing field keeps the view active even when CanDeactivate
    ''' would allow leaving.
    ''' </summary>
    Public Overridable Function BeforeDeactivate() As Boolean
        If Not Me.Validate() Then
            Return False
        End If
        Return Me.CanDeactivate()
    End Function

    Public Overridable Sub AfterDeactivate()
    End Sub

#End Region

#Region "overwriting ProcessCmdKey"

    ''' <summary>
    ''' On Escape, ReadValue reloads each binding of the focused control from its data source,
    ''' discarding the unsaved edit. The key is still passed to the base class afterwards, so Escape
    ''' handling elsewhere, such as a cancel button, still runs.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean

        If keyData = Keys.Escape Then
            Dim ctrl As Control = Me.ActiveControl
            If ctrl IsNot Nothing Then
                For Each bind As Binding In ctrl.DataBindings
                    bind.ReadValue()
                Next
            End If
        End If

        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

#End Region

#Region "Logging"

    ''' <summary>
    ''' The error is logged before the modal dialog is shown, and the Using block disposes the
    ''' dialog when it closes.
    ''' </summary>
    Protected Sub HandleError(ex As Exception)
        Me.LogError(ex)
        Using dialog As New SeldaRio.Forms.ExceptionDialog(ex)
            dialog.ShowDialog()
        End Using
    End Sub

    ''' <summary>
    ''' These overloads forward to the shared logger at the named level, so subclasses log under
    ''' their own type name.
    ''' </summary>
    Protected Sub LogInfo(message As String, obj As Object)
        Log.Info(message, obj)
    End Sub

    Protected Sub LogInfo(message As String)
        Log.Info(message)
    End Sub

    Protected Sub LogInfo(obj As Object)
        Log.Info(obj)
    End Sub

    Protected Sub LogError(message As String, obj As Object)
        Log.Error(message, obj)
    End Sub

    Protected Sub LogError(message As String)
        Log.Error(message)
    End Sub

    Protected Sub LogError(obj As Object)
        Log.Error(obj)
    End Sub

    Protected Sub LogDebug(message As String, obj As Object)
        Log.Debug(message, obj)
    End Sub

    Protected Sub LogDebug(message As String)
        Log.Debug(message)
    End Sub

    Protected Sub LogDebug(obj As Object)
        Log.Debug(obj)
    End Sub

    Protected Sub LogCritical(message As String, obj As Object)
        Log.Critical(message, obj)
    End Sub

    Protected Sub LogCritical(message As String)
        Log.Critical(message)
    End Sub

    Protected Sub LogCritical(obj As Object)
        Log.Critical(obj)
    End Sub

#End Region


End Class
