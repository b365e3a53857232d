' Shows a reflected report method's documentation summary, builds one parameter editor per method
' parameter, and composes a command string of the form <%Name(args)%> from the editors' values.
' Setting Method rebuilds everything. One ReportSelectionData object is created per method and
' handed to every parameter editor, and its PropertyChanged event recomputes the command text. A
' browse button opens a shared phase-selection dialog and copies the chosen class, phase, step and
' parameter numbers into that selection object.
Imports System.ComponentModel
Imports System.Linq.Expressions
Imports System.Reflection
Imports System.Windows.Forms
Imports BatchXpert_Report_Creation_Helper.Symbols
Imports FastColoredTextBoxNS
Imports SeldaRio.BatchXpert.DataBase
Imports SeldaRio.BatchXpert.Utils.DataStorage
Imports SeldaRio.BatchXpert.Reporting

Public Class ReportMethodEditor


    Private _Method As System.Reflection.MethodInfo

    ''' <summary>
    ''' The setter always calls RefreshData, so assigning the same method again still discards and
    ''' recreates all parameter editors.
    ''' </summary>
    Public Property Method As System.Reflection.MethodInfo
        Get
            Return _Method
        End Get
        Set(value As System.Reflection.MethodInfo)
            _Method = value
            Me.RefreshData()
        End Set
    End Property

    ''' <summary>
    ''' Declared WithEvents so that each new instance assigned in RefreshData is automatically wired
    ''' to the PropertyChanged handler below, and the previous instance is unwired.
    ''' </summary>
    Private WithEvents _MethodSelection As ReportSelectionData


    Private Sub RefreshData()
        ' The controls are copied to an array and the panel is cleared before disposal, so
        ' disposing never alters the collection while it is being walked.
        Dim oldEditors(Me.PanelParameters.Controls.Count - 1) As Control
        Me.PanelParameters.Controls.CopyTo(oldEditors, 0)
        Me.PanelParameters.Controls.Clear()
        For Each oldEditor As Control In oldEditors
            oldEditor.Dispose()
        Next

        If _Method Is Nothing Then
            Me.TextBoxComment.Text = ""
            RefreshCompiledCommand()
            RefreshButtonsMenu()
            Return
        End If

        Me.TextBoxComment.Text = XmlDocuProvider.GetMethodSummary(_Method)

        _MethodSelection = New ReportSelectionData

        ' Editors are added in parameter declaration order, and RefreshCompiledCommand reads the
        ' panel's controls in that same order to build the argument list.
        For Each paraminfo As ParameterInfo In _Method.GetParameters
            Dim re As New ReportParameterEditor
            re.Parameter = paraminfo
            re.MethodSelection = Me._MethodSelection
            Me.PanelParameters.Controls.Add(re)
            re.Visible = True
            re.Dock = DockStyle.Top
        Next

        RefreshCompiledCommand()

        RefreshButtonsMenu()
    End Sub

    Private Sub RefreshButtonsMenu()
        If _Method Is Nothing Then
            PanelButtons.Visible = False
            Return
        End If

        ' The browse buttons only make sense when there is at least one parameter to fill.
        If _Method.GetParameters.Count > 0 Then
            PanelButtons.Visible = True
        Else
            PanelButtons.Visible = False
        End If
    End Sub

    Private Sub RefreshCompiledCommand()
        If Method Is Nothing Then
            TextBoxCommand.Text = ""
            Return
        End If
        Dim params As String = ""
        ' Every control in the panel is assumed to be a ReportParameterEditor. For a method Foo
        ' whose editors hold 3 and 7, params becomes "3,7,", is trimmed to "3,7", and the text
        ' reads <%Foo(3,7)%>. A method with no parameters gives <%Foo()%>.
        For Each pi As ReportParameterEditor In Me.PanelParameters.Controls
            params &= pi.Value.ToString & ","
        Next

        If params.EndsWith(",") Then params = params.Substring(0, params.Length - 1)


        TextBoxCommand.Text = String.Format("<%{0}({1})%>", Me.Method.Name, params)
    End Sub

    Private Sub _MethodSelection_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _MethodSelection.PropertyChanged
        RefreshCompiledCommand()

    End Sub

    ''' <summary>
    ''' Shared by all editors, so the dialog keeps its last selection between uses.
    ''' </summary>
    Private Shared PhaseDialog As New SelectPhaseIDDialog
    Private Sub ButtonBrowseParameters_Click(sender As System.Object, e As System.EventArgs) Handles ButtonBrowseParameters.Click
        Try
            ' There is no selection object until a method has been set.
            If _MethodSelection Is Nothing Then Return
            If Not PhaseDialog.ShowDialog = Windows.Forms.DialogResult.OK Then Return

            If PhaseDialog.SelectedClass IsNot Nothing Then
                _MethodSelection.Class = PhaseDialog.SelectedClass.NO
            End If

            ' Phase and Step both come from the selected phase row: Phase from its related
            ' BC_PHASESRow, and Step from the row's own NO.
            If PhaseDialog.SelectedPhase IsNot Nothing Then
                _MethodSelection.Phase = PhaseDialog.SelectedPhase.BC_PHASESRow.NO
            End If

            If PhaseDialog.SelectedPhase IsNot Nothing Then
                _MethodSelection.Step = PhaseDialog.SelectedPhase.NO
            End If

            If PhaseDialog.SelectedParameter IsNot Nothing Then
                _MethodSelection.Parameter = PhaseDialog.SelectedParameter.BC_PARAMSRow.NO
            End If
            ' Called explicitly because the property setters raise PropertyChanged only when a
            ' value actually changes.
            RefreshCompiledCommand()
        Catch ex As Exception
            Dim d As New SeldaRio.Forms.ExceptionDialog(ex)
            d.ShowDialog()

        End Try
    End Sub

End Class


''' <summary>
''' Holds the numeric selection that parameter editors share. Each setter raises PropertyChanged
''' with the property's name only when the stored value differs, so repeated assignments of the same
''' number are silent.
''' </summary>
Public Class ReportSelectionData
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Private _Phase As Integer
    Private _Step As Integer
    Private _Unit As Integer
    Private _Parameter As Integer
    Private _Class As Integer

    ''' <summary>
    ''' Shared across all instances, so setting BatchConfig on one object replaces it for every
    ''' object. However, only the object whose setter was called raises the event, and it does so
    ''' even when the value is unchanged.
    ''' </summary>
    Private Shared _BatchConfig As BatchConfig = New BatchConfig

    Public Property BatchConfig As BatchConfig
        Get
            Return _BatchConfig
        End Get
        Set(value As BatchConfig)
            _BatchConfig = value
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("BatchConfig"))
        End Set
    End Property

    Public Property Phase As Integer
        Get
            Return _Phase
        End Get
        Set(value As Integer)
            If _Phase <> value Then
                _Phase = value
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Phase"))
            End If
        End Set
    End Property

    Public Property [Step] As Integer
        Get
            Return _Step
        End Get
        Set(value As Integer)
            If _Step <> value Then
                _Step = value
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Step"))
            End If
        End Set
    End Property

    Public Property Unit As Integer
        Get
            Return _Unit
        End Get
        Set(value As Integer)
            If _Unit <> value Then
                _Unit = value
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Unit"))
            End If
        End Set
    End Property

    Public Property Parameter As Integer
        Get
            Return _Parameter
        End Get
        Set(value As Integer)
            If _Parameter <> value Then
                _Parameter = value
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Parameter"))
            End If
        End Set
    End Property

    Public Property [Class] As Integer
        Get
            Return _Class
        End Get
        Set(value As Integer)
            If _Class <> value Then
                _Class = value
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Class"))
            End If
        End Set
    End Property

End Class
