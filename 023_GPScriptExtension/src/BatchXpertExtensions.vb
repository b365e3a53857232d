Imports Velvibex.GaldaTia.Extensions
Imports Velvibex.GaldaTia.GpClientIntf
Imports Velvibex.GaldaTia.Types
Imports SeldaRio.BatchXpert.DataBase
Public Class BatchXpertExtensions

    Private _Log As New SeldaRio.Logging.Logger("BatchXpertExtensions")
    Private _GPIntf As ApplicationIntf
    ''' <summary>
    ''' Batch and material configuration shared by every dialog this class opens; the constructor's
    ''' language handler keeps the LanguageID of both in step with the SysIntern:Language item.
    ''' </summary>
    Private _Bc As New BatchConfig
    Private _Mc As New MaterialConfig
    Private _Language As ValueItem


    Public Sub New(ByVal gPintf As ApplicationIntf)
        _GPIntf = gPintf

        _Language = GPHelpers.GetOrCreateValueItem(_GPIntf, "SysIntern", "Language")
        ' Runs on both value and state changes, so the language is applied again when the item
        ' reconnects; while the item is BadNotConnected, the last LanguageID is kept.
        Dim languageChanged = Sub(a, b)
                                  If _Language.State <> ItemState.BadNotConnected Then
                                      _Bc.LanguageID = CInt(_Language.Value)
                                      _Mc.LanguageID = CInt(_Language.Value)
                                      _Log.Debug("Language Changed to {0}", _Language.Value)
                                  End If
                              End Sub
        AddHandler _Language.OnStateChange, languageChanged
        AddHandler _Language.OnValue, languageChanged
        ' Set only after both handlers are attached and never reset in this class, so the language
        ' item stays active as long as this object lives.
        _Language.Mode = ItemMode.PERIODIC
    End Sub

    Public Sub ShowEnumerationSelection(ByVal EnumID As Integer, ByVal ValueName As String)
        Try
            Dim e As BatchConfiguration.Enumeration
            ' Takes the first enumeration whose No equals EnumID; if none matches, the error is
            ' logged and no dialog is shown.
            e = (From en In (New BatchConfigReader(_Bc)).GetEnumerations Where en.No = EnumID).FirstOrDefault
            If e Is Nothing Then
                _Log.Error("Enumeration with ID {0}, not found", EnumID)
                Return
            End If
            Dim fEnum As New EnumerationSelectionDialog(e)
            ' ValueName must be "Instance:Name", e.g. "Unit1:Program" gives instance "Unit1" and
            ' name "Program"; text after a second colon is dropped, and a name without a colon
            ' throws, which the outer Catch logs.
            Dim Instance As String = ValueName.Split(New Char() {":"c})(0)
            Dim name As String = ValueName.Split(New Char() {":"c})(1)
            Dim grpUnit As ValueItem = GPHelpers.GetOrCreateValueItem(_GPIntf, Instance, name)

            ' While the dialog is open, every value or state change of the item moves the dialog's
            ' selection to the item's current value.
            Dim valueChanged = Sub(a, b) fEnum.SelectByValue(grpUnit.Value)
            AddHandler grpUnit.OnValue, valueChanged
            AddHandler grpUnit.OnStateChange, valueChanged
            Try
                grpUnit.Mode = ItemMode.PERIODIC
                ' Only OK writes the selection back to the item; any other dialog result leaves it
                ' unchanged.
                If ShowAsGaldaTiaModalDialog(fEnum) = DialogResult.OK Then
                    _Log.Debug("Dialog closed with 'OK' and Value was {0}", fEnum.SelectedValue)
                    grpUnit.Value = fEnum.SelectedValue
                End If
            Catch ex As Exception
                ' The Finally below still runs first, then the outer Catch logs the error.
                Throw
            Finally
                ' Cleanup runs whatever the dialog result: the item is deactivated and its
                ' handlers removed before the item is dropped and the dialog disposed, so no late
                ' update reaches a disposed dialog.
                grpUnit.Mode = ItemMode.None
                RemoveHandler grpUnit.OnValue, valueChanged
                RemoveHandler grpUnit.OnStateChange, valueChanged
                GPHelpers.RemoveValueItem(grpUnit)
                fEnum.Dispose()
            End Try
        Catch ex As Exception
            _Log.Error("error in function {0}: {1}", NameOf(ShowEnumerationSelection), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as ShowEnumerationSelection, but the dialog lists material types from the shared
    ''' material configuration and there is no lookup that can fail first.
    ''' </summary>
    Public Sub ShowMaterialTypeSelection(ByVal ValueName As String)
        Try
            Dim fEnum As New SeldaRio.BatchXpert.Forms.MaterialConfiguration.MaterialTypeSelectionDialog(_Mc)

            Dim Instance As String = ValueName.Split(New Char() {":"c})(0)
            Dim name As String = ValueName.Split(New Char() {":"c})(1)
            Dim grpUnit As ValueItem = GPHelpers.GetOrCreateValueItem(_GPIntf, Instance, name)

            Dim valueChanged = Sub(a, b) fEnum.SelectByValue(grpUnit.Value)
            AddHandler grpUnit.OnValue, valueChanged
            AddHandler grpUnit.OnStateChange, valueChanged
            Try
                grpUnit.Mode = ItemMode.PERIODIC
                If ShowAsGaldaTiaModalDialog(fEnum) = DialogResult.OK Then
                    _Log.Debug("Dialog closed with 'OK' and Value was {0}", fEnum.SelectedValue)
                    grpUnit.Value = fEnum.SelectedValue
                End If
            Catch ex As Exception
                Throw
            Finally
                grpUnit.Mode = ItemMode.None
                RemoveHandler grpUnit.OnValue, valueChanged
                RemoveHandler grpUnit.OnStateChange, valueChanged
                GPHelpers.RemoveValueItem(grpUnit)
                fEnum.Dispose()
            End Try

        Catch ex As Exception
            _Log.Error("error in function {0}: {1}", NameOf(ShowMaterialTypeSelection), ex)
        End Try
    End Sub
    Public Sub ShowMaterialSelection(ByVal MaterialType As Integer, ByVal ValueName As String)
        Try
            ' The tree dialog receives MaterialType along with the shared material configuration;
            ' the rest follows the same show, write back on OK and clean up pattern.
            Dim fEnum As New SeldaRio.BatchXpert.Forms.MaterialConfiguration.MaterialTreeSelectionDialog(_Mc, MaterialType)

            Dim Instance As String = ValueName.Split(New Char() {":"c})(0)
            Dim name As String = ValueName.Split(New Char() {":"c})(1)
            Dim grpUnit As ValueItem = GPHelpers.GetOrCreateValueItem(_GPIntf, Instance, name)

            Dim valueChanged = Sub(a, b) fEnum.SelectByValue(grpUnit.Value)
            AddHandler grpUnit.OnValue, valueChanged
            AddHandler grpUnit.OnStateChange, valueChanged
            Try
                grpUnit.Mode = ItemMode.PERIODIC
                If ShowAsGaldaTiaModalDialog(fEnum) = DialogResult.OK Then
                    _Log.Debug("Dialog closed with 'OK' and Value was {0}", fEnum.SelectedValue)
                    grpUnit.Value = fEnum.SelectedValue
                End If
            Catch ex As Exception
                Throw
            Finally
                grpUnit.Mode = ItemMode.None
                RemoveHandler grpUnit.OnValue, valueChanged
                RemoveHandler grpUnit.OnStateChange, valueChanged
                GPHelpers.RemoveValueItem(grpUnit)
                fEnum.Dispose()
            End Try

        Catch ex As Exception
            _Log.Error("error in function {0}: {1}", NameOf(ShowMaterialSelection), ex)
        End Try
    End Sub
    Public Sub ShowProgramSelection(ByVal PLC As Integer, ByVal UnitNo As Integer, ByVal ValueName As String)
        Try
            Dim br As New BatchConfigReader(_Bc)
            ' Looks the unit up by UnitNo within the given PLC; a missing unit is logged and no
            ' dialog opens.
            Dim unit As BatchConfiguration.Unit = BatchConfiguration.Unit.GetUnit(_Bc, UnitNo, PLC)
            If unit Is Nothing Then
                _Log.Error("Unit number {0}, not found in plc {1}", UnitNo, PLC)
                Return
            End If
            ' The dialog is built from the unit's Parent rather than from the unit itself.
            Dim fEnum As New ProgramSelectionDialog(unit.Parent)

            Dim Instance As String = ValueName.Split(New Char() {":"c})(0)
            Dim name As String = ValueName.Split(New Char() {":"c})(1)
            Dim grpUnit As ValueItem = GPHelpers.GetOrCreateValueItem(_GPIntf, Instance, name)

            Dim valueChanged = Sub(a, b) fEnum.SelectByValue(grpUnit.Value)
            AddHandler grpUnit.OnValue, valueChanged
            AddHandler grpUnit.OnStateChange, valueChanged
            Try
                grpUnit.Mode = ItemMode.PERIODIC
                If ShowAsGaldaTiaModalDialog(fEnum) = DialogResult.OK Then
                    _Log.Debug("Dialog closed with 'OK' and Value was {0}", fEnum.SelectedValue)
                    grpUnit.Value = fEnum.SelectedValue
                End If
            Catch ex As Exception
                Throw
            Finally
                grpUnit.Mode = ItemMode.None
                RemoveHandler grpUnit.OnValue, valueChanged
                RemoveHandler grpUnit.OnStateChange, valueChanged
                GPHelpers.RemoveValueItem(grpUnit)
                fEnum.Dispose()
            End Try

        Catch ex As Exception
            _Log.Error("error in function {0}: {1}", NameOf(ShowProgramSelection), ex)
        End Try
    End Sub
    ''' <summary>
    ''' Shows the Winforms.dialog as Modal to GaldaTia Visu
    ''' </summary>
    ''' <param name="form">The Dialog to be set show modal</param>
    Private Function ShowAsGaldaTiaModalDialog(ByVal form As Form) As DialogResult
        ' Owns the dialog by the visualisation's main window when that process is found; otherwise
        ' it falls back to a modal dialog with no owner.
        Dim parentForm As IWin32Window = GetGPVisuWindow()
        If parentForm Is Nothing Then
            Return form.ShowDialog
        End If
        Try
            Return form.ShowDialog(parentForm)
        Finally
            ' Detaches the wrapper from the foreign window handle even if ShowDialog throws; the
            ' window itself is not closed.
            DirectCast(parentForm, NativeWindow).ReleaseHandle()
        End Try
    End Function
    ''' <summary>
    ''' Retrives the Winforms Window of the gpVisu Process
    ''' </summary>
    Private Function GetGPVisuWindow() As IWin32Window
        Dim gpvisuprocess As Process
        ' Only the first process named gpvisur is used if several run.
        Dim processes As Process() = Process.GetProcessesByName("gpvisur")
        gpvisuprocess = processes.FirstOrDefault
        Try
            If (gpvisuprocess Is Nothing) Then Return Nothing
            Dim NativeWind As New NativeWindow
            ' The wrapper holds the raw main window handle; callers must call ReleaseHandle on it
            ' when done, as ShowAsGaldaTiaModalDialog does.
            NativeWind.AssignHandle(gpvisuprocess.MainWindowHandle)
            Return NativeWind
        Finally
            ' Every Process object is disposed, including the chosen one; its window handle was
            ' already taken, so the returned wrapper stays usable.
            For Each p As Process In processes
                p.Dispose()
            Next
        End Try
    End Function
End Class
