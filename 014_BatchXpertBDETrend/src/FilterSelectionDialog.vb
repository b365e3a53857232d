''' <summary>
''' Lets the user edit a trend filter. The constructor copies the given filter's start and end times
''' and batch numbers into two date pickers and two numeric spinners. Each read of Filter builds a
''' new filter from the controls' current values. OK and Cancel set DialogResult and close the form,
''' so after ShowDialog that result tells whether the edited Filter was confirmed.
''' </summary>
Public Class FilterSelectionDialog
	Public ReadOnly Property Filter As BDETrendItemFilter
		Get
			Return New BDETrendItemFilter() With {.EndBatchNo = NumericUpDownEndBatch.Value, _
															  .StartBatchNo = NumericUpDownStartBatch.Value, _
															  .EndTime = DateTimePickerEndTime.Value, _
															  .StartTime = DateTimePickerStartTime.Value}
		End Get
	End Property
	Public Sub New(Filter As BDETrendItemFilter)
		MyBase.New()
		' This call is required by the designer.
		InitializeComponent()
		
		DateTimePickerStartTime.Value = Filter.StartTime
		DateTimePickerEndTime.Value = Filter.EndTime
		NumericUpDownStartBatch.Value = Filter.StartBatchNo
		NumericUpDownEndBatch.Value = Filter.EndBatchNo
	End Sub

	Private Sub ButtonOK_Click(sender As Object, e As EventArgs) Handles ButtonOK.Click
		Me.DialogResult = Windows.Forms.DialogResult.OK
		Me.Close()
	End Sub

	Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
		Me.DialogResult = Windows.Forms.DialogResult.Cancel
		Me.Close()
	End Sub
End Class
