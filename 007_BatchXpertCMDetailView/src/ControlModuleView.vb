' Shows one control module record from a batch configuration data set by binding this view's input
' controls to a DataRow. Assigning the DataRow property runs a refresh that first clears the
' bindings on each direct child control and then rebinds. Optional groups of fields are bound and
' shown only when the row's table has the matching columns.
Imports SeldaRio.BatchXpert.DataBase
Public Class ControlModuleView
    Private _DataRow As DataRow
    Public Property DataRow() As DataRow
        Get
            Return _DataRow
        End Get
        Set(ByVal value As DataRow)
            _DataRow = value
            ' Every assignment rebinds. Assigning Nothing only clears the existing bindings and
            ' leaves the controls' current contents in place.
            Me.RefreshView()
        End Set
    End Property

    Private Sub RefreshView()
        ' Clearing must come first, because adding a second binding for the same property of a
        ' control throws.
        Me.TearDownView()
        Me.SetUpView()
    End Sub

    Private Sub SetUpView()
        If Not DataRow Is Nothing Then
            Me.nOTextBox.DataBindings.Add("Text", DataRow, "NO")
            Me.TextBoxPLCNo.DataBindings.Add("Text", DataRow, "BC_PLC_NO")
            Me.tEXT_0TextBox.DataBindings.Add("Text", DataRow, "TEXT_0")
            Me.tEXT_1TextBox.DataBindings.Add("Text", DataRow, "TEXT_1")
            Me.tEXT_2TextBox.DataBindings.Add("Text", DataRow, "TEXT_2")
            Me.comment_textBox.DataBindings.Add("Text", DataRow, "COMMENT")
            ' When the table has a CODE column, the symbol is editable. Otherwise it is built from
            ' the table name's module type and the row's NO value and shown read-only, so NO must
            ' not be null there.
            If DataRow.Table.Columns.Contains("CODE") Then
                Me.Symbol_textBox.DataBindings.Add("Text", DataRow, "CODE")
                Me.Symbol_textBox.Enabled = True
            Else
                Dim controlType As EnumControlModules = ControlModuleTableNameConverter.GetControlModuleType(DataRow.Table.TableName)
                Me.Symbol_textBox.Text = ControlModuleNameConverter.GetStandardModlueString(controlType, CInt(DataRow("NO")))
                Me.Symbol_textBox.Enabled = False
            End If
            ' The cast assumes the row's table belongs to a BatchConfigDataSet. TEXT_0 is used
            ' both as the display and the value member, so the row stores the unit text itself
            ' rather than a key.
            Dim BatchConfigDataSet As BatchConfigDataSet = DataRow.Table.DataSet
            Me.comboBoxEngineeringUnit.DataSource = BatchConfigDataSet.BC_ENG_UNITS
            Me.comboBoxEngineeringUnit.DisplayMember = "TEXT_0"
            Me.comboBoxEngineeringUnit.ValueMember = "TEXT_0"
            If DataRow.Table.Columns.Contains("BC_ENG_UNIT_TEXT") Then
                Me.comboBoxEngineeringUnit.DataBindings.Add("SelectedValue", DataRow, "BC_ENG_UNIT_TEXT")
            End If
            Me.comboBoxEngineeringUnit.Visible = DataRow.Table.Columns.Contains("BC_ENG_UNIT_TEXT")
            Me.label7.Visible = Me.comboBoxEngineeringUnit.Visible
            If DataRow.Table.Columns.Contains("FORMAT") Then
                Me.TextBoxFormat.DataBindings.Add("Text", DataRow, "FORMAT")
            End If
            Me.TextBoxFormat.Visible = DataRow.Table.Columns.Contains("FORMAT")

            ' IO_ADRESS stands for the whole IO group, so a table that has it must also have
            ' STATION_ADRESS and STATION_Name.
            If DataRow.Table.Columns.Contains("IO_ADRESS") Then
                Me.IO_textBox.DataBindings.Add("TEXT", DataRow, "IO_ADRESS")
                Me.IOStationAdress_textBox.DataBindings.Add("TEXT", DataRow, "STATION_ADRESS")
                Me.IOStationName_textBox.DataBindings.Add("TEXT", DataRow, "STATION_Name")
            End If
            Me.IO_textBox.Visible = DataRow.Table.Columns.Contains("IO_ADRESS")
            Me.IOStationAdress_textBox.Visible = DataRow.Table.Columns.Contains("IO_ADRESS")
            Me.IOStationName_textBox.Visible = DataRow.Table.Columns.Contains("IO_ADRESS")
            Me.label4.Visible = Me.IO_textBox.Visible
            Me.label5.Visible = Me.IOStationAdress_textBox.Visible
            Me.label6.Visible = Me.IOStationName_textBox.Visible
            ' MAINT_RUNTIME likewise gates the binding of both feedback addresses and MAINT_SW.
            If DataRow.Table.Columns.Contains("MAINT_RUNTIME") Then
                Me.IO_FB1_textBox.DataBindings.Add("TEXT", DataRow, "FBA1_IO_ADRESS")
                Me.IO_FB2_textBox.DataBindings.Add("TEXT", DataRow, "FBA2_IO_ADRESS")
                Me.NumericUpDownRuntime.DataBindings.Add("Value", DataRow, "MAINT_RUNTIME")
                Me.numericUpDownSwitchCount.DataBindings.Add("Value", DataRow, "MAINT_SW")
            End If
            Me.IO_FB1_textBox.Visible = DataRow.Table.Columns.Contains("MAINT_RUNTIME")
            Me.IO_FB2_textBox.Visible = DataRow.Table.Columns.Contains("MAINT_RUNTIME")
            Me.NumericUpDownRuntime.Visible = DataRow.Table.Columns.Contains("MAINT_RUNTIME")
            Me.numericUpDownSwitchCount.Visible = DataRow.Table.Columns.Contains("MAINT_RUNTIME")
            Me.label1.Visible = Me.IO_FB1_textBox.Visible
            Me.Label9.Visible = Me.NumericUpDownRuntime.Visible
            Me.label8.Visible = Me.numericUpDownSwitchCount.Visible
        End If
    End Sub

    Private Sub TearDownView()
        ' Clearing a control that has no bindings does nothing, so unbound children such as labels
        ' are harmless here.
        For Each theControl As Control In Me.Controls
            theControl.DataBindings.Clear()
        Next
    End Sub
End Class
