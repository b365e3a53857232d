''' <summary>
''' Hosts a ReportingScriptEditor that fills the whole form; the form adds no logic of its own.
''' </summary>
Public Class ScriptEditorDialog

    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie alle Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

    End Sub
End Class
