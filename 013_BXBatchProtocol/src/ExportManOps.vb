' Exports manual-operation events to an xlsx, csv or rtf file, limited to a supplied list, a date
' range or one batch id. For xlsx and csv the form starts the BxExportHistoricData command-line
' tool with arguments built from its controls. For rtf it renders RtfManOpReport in process, from
' events read through ManOpReader or the batch. The export button runs DoExport on a thread-pool
' thread; BeginExport, EndExport and WriteError marshal onto the UI thread through TextBoxError,
' so input is locked during the run and unlocked with "Done" after it. Radio-button handlers and
' bindings keep the file extension and the enabled scope options in line with the chosen format.
Imports SeldaRio.BatchXpert.DataBase
Imports SeldaRio.BatchXpert.DataBase.BatchReport
Imports SeldaRio.BatchXpert.Utils
Imports SeldaRio.BatchXpert.DataBase.ManualOperations
Imports SeldaRio.BatchXpert.Reporting.ManualOperations
Public Class ExportManOps
    ''' <summary>
    ''' Events for the "selected" scope; Nothing and an empty list are treated alike by
    ''' hasSelectedManOps.
    ''' </summary>
    Dim _selectedManOps As IList(Of ManOpEvent)

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Property selectedManOps As IList(Of ManOpEvent)
        Get
            Return _selectedManOps
        End Get
        Set(value As IList(Of ManOpEvent))
            _selectedManOps = value

            ' The selected option is enabled only when the list has at least one item; if it was
            ' checked and becomes unavailable, the scope falls back to the time range.
            RadioButtonSelected.Enabled = hasSelectedManOps
            If (Not RadioButtonSelected.Enabled) And RadioButtonSelected.Checked Then
                RadioButtonTimeRange.Checked = True
            End If
        End Set
    End Property

    Private ReadOnly Property hasSelectedManOps() As Boolean
        Get
            If _selectedManOps Is Nothing Then Return False
            Return _selectedManOps.Count > 0
        End Get
    End Property
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Property FromDate As DateTime
        Get
            Return DateTimePickerFrom.Value
        End Get
        Set(value As DateTime)
            DateTimePickerFrom.Value = value
        End Set
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Property ToDate As DateTime
        Get
            Return DateTimePickerTo.Value
        End Get
        Set(value As DateTime)
            DateTimePickerTo.Value = value
        End Set
    End Property

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Sub New(Batch As Batch)
        ' Delegates to the batch-id constructor using the batch's Prid.
        Me.New(Batch.Prid)
    End Sub

    Public Sub New(Batch As Integer)
        Me.New()
        ' Presets the batch scope with the given id.
        NumericUpDownPrid.Value = Batch
        RadioButtonPrid.Checked = True
    End Sub

    Public Sub New(manOps As IList(Of ManOpEvent))
        Me.New()
        Me.selectedManOps = manOps

        ' The selected scope is checked only for a non-empty list; otherwise the designer's
        ' default choice stays.
        If hasSelectedManOps Then
            RadioButtonSelected.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Callable from any thread: off the UI thread it re-invokes itself through Invoke and blocks
    ''' until the text is appended. Nothing is ignored, which covers the Nothing that
    ''' ErrorDataReceived passes when the stream closes.
    ''' </summary>
    Private Sub WriteError(text As String)
        If TextBoxError.InvokeRequired Then
            TextBoxError.Invoke(New Action(Of String)(AddressOf WriteError), text)
            Return
        End If
        If text IsNot Nothing Then
            TextBoxError.Text += text
        End If
    End Sub

    Private Function BuildCmdForExportHistoricDataUtility() As ProcessStartInfo
        Dim ret As New ProcessStartInfo

        ' Redirecting the streams requires UseShellExecute to be False; the tool runs without a
        ' window.
        ret.RedirectStandardOutput = True
        ret.RedirectStandardError = True
        ret.UseShellExecute = False
        ret.CreateNoWindow = True
        ret.WindowStyle = ProcessWindowStyle.Hidden

        ret.FileName = SeldaRio.BatchXpert.Environment.BxInstallation.GetBatchXpertCommandLineToolsPath() & "BxExportHistoricData.exe"

        ' The tool gets a copy of the current connection string with its Application Name key
        ' removed, quoted into -sql, plus the language id and a fixed ManOp type.
        Dim builder = New System.Data.SqlClient.SqlConnectionStringBuilder(Globals.BDE.ConnectionString)
        builder.Remove("Application Name")

        ret.Arguments += String.Format(" -sql=""{0}""", builder.ToString)
        ret.Arguments += String.Format(" -LangID={0}", CInt(Globals.BDE.LanguageID))
        ret.Arguments += " -Type=""ManOp"""


        If RadioButtonXlsx.Checked Then
            ret.Arguments += String.Format(" -xlsx=""{0}""", FileNameSelectionTextBox.FileNameString)
        ElseIf RadioButtonCsv.Checked Then
            ret.Arguments += String.Format(" -csv=""{0}""", FileNameSelectionTextBox.FileNameString)
        End If

        If (RadioButtonTimeRange.Checked) Then
            ' Dates are formatted by DateTime.ToString, so in the current culture's format; the
            ' time range takes precedence over the batch id, and the selected scope adds no
            ' filter.
            ret.Arguments += String.Format(" -from=""{0}""", DateTimePickerFrom.Value.ToString)
            ret.Arguments += String.Format(" -to=""{0}""", DateTimePickerTo.Value.ToString)
        ElseIf (RadioButtonPrid.Checked) Then
            ret.Arguments += String.Format(" -Prid={0}", NumericUpDownPrid.Value)
        End If

        Return ret

    End Function


    Private Sub DoExport()

        ' BeginExport is invoked synchronously, so input is locked before either exporter starts;
        ' each exporter calls EndExport itself when it finishes.
        BeginExport()

        If Not RadioButtonRtf.Checked Then

            ExportByHistorcDataExporter()
        Else
            ExportByRtfReport()
        End If
    End Sub

    Private Sub ExportByHistorcDataExporter()
        Dim proc As New Process
        proc.StartInfo = BuildCmdForExportHistoricDataUtility()

        ' Each stderr line is appended followed by a newline.
        AddHandler proc.ErrorDataReceived, Sub(sender, e)
                                               WriteError(e.Data)
                                               WriteError(vbNewLine)
                                           End Sub
        ' Exited is raised only because EnableRaisingEvents is set below; the parameterless
        ' WaitForExit also waits for the asynchronous reads to finish, so the last error lines
        ' appear before "Done".
        AddHandler proc.Exited, Sub(sender, e)
                                    proc.WaitForExit()
                                    EndExport()
                                    proc.Dispose()
                                End Sub

        proc.EnableRaisingEvents = True

        Try
            proc.Start()

            proc.BeginErrorReadLine()
            ' Standard output is read asynchronously with no handler, which drains it so the tool
            ' is not blocked by a full pipe.
            proc.BeginOutputReadLine()
        Catch ex As Exception
            WriteError(ex.Message)
            WriteError(vbNewLine)
            proc.Dispose()
            EndExport()
        End Try

    End Sub

    Private Sub ExportByRtfReport()
        Try

            ' If no scope option is checked, manOps stays Nothing and is passed to the report as
            ' is.
            Dim manOps As IList(Of ManOpEvent) = Nothing

            If RadioButtonSelected.Checked Then
                manOps = selectedManOps
            ElseIf RadioButtonTimeRange.Checked Then
                Dim manOpDataReader As New ManOpReader(Globals.BDE)

                Dim filterOption As New ManOpFilterOption
                filterOption.fromDate = FromDate
                filterOption.toDate = ToDate

                manOps = manOpDataReader.GetManOpEvents(filterOption)
            ElseIf RadioButtonPrid.Checked Then
                ' Loads the batch by the numeric id and takes its manual operations.
                manOps = Batch.GetBatch(Globals.BDE, CInt(NumericUpDownPrid.Value)).GetManualOperations()
            End If

            With New RtfManOpReport(manOps)
                .Render()
                .GetFileRenderer.SaveToDisk(FileNameSelectionTextBox.FileName)
            End With

        Catch ex As Exception
            WriteError(ex.Message)
            WriteError(vbNewLine)
        Finally
            ' Runs whether reading, rendering or saving failed, so the input panel is always
            ' unlocked again.
            EndExport()
        End Try
    End Sub

    ''' <summary>
    ''' Clears earlier output, shows the status panel and running indicator, and locks the input
    ''' panel.
    ''' </summary>
    Private Sub BeginExport()
        If Me.TextBoxError.InvokeRequired Then
            TextBoxError.Invoke(New Action(AddressOf BeginExport))
            Return
        End If

        TextBoxError.Text = ""
        TextBoxError.Visible = True
        PanelStatus.Visible = True
        PictureBoxRunning.Visible = True
        Panel1.Enabled = False
    End Sub
    ''' <summary>
    ''' The message box stays visible so output remains readable; "Done" is appended after any
    ''' errors.
    ''' </summary>
    Private Sub EndExport()

        If Me.TextBoxError.InvokeRequired Then
            TextBoxError.Invoke(New Action(AddressOf EndExport))
            Return
        End If

        PictureBoxRunning.Visible = False
        Panel1.Enabled = True
        WriteError("Done")

    End Sub

    Private Sub SetUpBindings()
        DateTimePickerFrom.DataBindings.Add(New Binding("Enabled", RadioButtonTimeRange, "Checked"))
        DateTimePickerTo.DataBindings.Add(New Binding("Enabled", RadioButtonTimeRange, "Checked"))

        NumericUpDownPrid.DataBindings.Add(New Binding("Enabled", RadioButtonPrid, "Checked"))

        ' The time range starts 90 days before now by default.
        DateTimePickerFrom.Value = Now.Subtract(TimeSpan.FromDays(90))

        ' The selected option is enabled only when rtf is chosen and the list has items; for
        ' example, rtf checked with an empty list turns Checked True into Enabled False.
        Dim selectedBinding As New Binding("Enabled", RadioButtonRtf, "Checked")
        AddHandler selectedBinding.Format, Sub(sender, e) e.Value = CBool(e.Value) AndAlso hasSelectedManOps
        RadioButtonSelected.DataBindings.Add(selectedBinding)

    End Sub

    ''' <summary>
    ''' Example: "C:\out\ops.xlsx" with csv checked becomes "C:\out\ops.csv"; with no format checked
    ''' the extension is ".xlsx". CheckedChanged fires for both the cleared and the newly checked
    ''' button, so this runs twice per switch with the same result.
    ''' </summary>
    Private Sub ChangeFileExtension()
        Dim newExtension = ".xlsx"

        If RadioButtonCsv.Checked Then
            newExtension = ".csv"
        ElseIf RadioButtonXlsx.Checked Then
            newExtension = ".xlsx"
        ElseIf RadioButtonRtf.Checked Then
            newExtension = ".rtf"
        End If


        FileNameSelectionTextBox.FileNameString = System.IO.Path.ChangeExtension(FileNameSelectionTextBox.FileNameString, newExtension)
    End Sub


    Private Sub ExportManOps_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Mono answers InvokeRequired with False while the box has no window handle yet, so the
        ' export thread would create it; it is created here on the UI thread instead.
        TextBoxError.Handle.ToInt64()
        SetUpBindings()
    End Sub

    Private Sub ButtonExport_Click(sender As Object, e As EventArgs) Handles ButtonExport.Click
        ' The export runs off the UI thread so the form stays responsive; every UI update inside
        ' it goes through Invoke.
        Threading.ThreadPool.QueueUserWorkItem(Sub()
                                                   DoExport()
                                               End Sub)
    End Sub

    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
        Me.Close()
    End Sub

    Private Sub RadioButtonCsv_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonCsv.CheckedChanged
        ChangeFileExtension()
    End Sub

    Private Sub RadioButtonXlsx_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonXlsx.CheckedChanged
        ChangeFileExtension()
    End Sub

    Private Sub RadioButtonRtf_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonRtf.CheckedChanged
        ChangeFileExtension()
    End Sub

    Private Sub RadioButtonSelected_EnabledChanged(sender As Object, e As EventArgs) Handles RadioButtonSelected.EnabledChanged
        ' Whenever the enabled state changes while this option is checked, the scope moves to the
        ' time range, so the selected option does not stay the active choice after it is disabled.
        If RadioButtonSelected.Checked Then
            RadioButtonTimeRange.Checked = True
        End If
    End Sub
End Class
