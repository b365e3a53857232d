Imports System.Globalization
Imports SeldaRio.BatchXpert.Configuration

Namespace Global.SeldaRio.BatchXpert

    ''' <summary>
    ''' The text column (TEXT_0, TEXT_1, TEXT_2) of the configuration tables that holds the current user
    ''' interface language: the index of the three system languages of the installation, 0 when the
    ''' language is none of them.
    ''' </summary>
    Public Class BxLanguageConverter
        Private Shared ReadOnly Config As GeneralBatchXpertSettings = LoadConfig()

        Private Shared Function LoadConfig() As GeneralBatchXpertSettings
            GeneralBatchXpertSettings.Instance.Load()
            Return GeneralBatchXpertSettings.Instance
        End Function

        Public Shared Function GetLangFiledName() As String
            Dim Culture As CultureInfo = CultureInfo.CurrentUICulture
            If Not Culture.IsNeutralCulture AndAlso Culture.Parent IsNot CultureInfo.InvariantCulture Then Culture = Culture.Parent
            Dim Languages() As String = {Config.SystemLanguage0, Config.SystemLanguage1, Config.SystemLanguage2}
            For i As Integer = 1 To 2
                If Not String.IsNullOrEmpty(Languages(i)) AndAlso String.Equals(New CultureInfo(Languages(i)).TwoLetterISOLanguageName, Culture.TwoLetterISOLanguageName, StringComparison.OrdinalIgnoreCase) Then Return "TEXT_" & i
            Next
            Return "TEXT_0"
        End Function
    End Class

End Namespace
