''' <summary>
''' Hosts a ReportMethodsEditor and a culture button; layout and texts come from localized
''' resources.
''' </summary>
Public Class SelectReportFunctionDialog

    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie alle Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

    End Sub
End Class
