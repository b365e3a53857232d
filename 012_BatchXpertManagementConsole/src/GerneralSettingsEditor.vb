' Binds the three system languages and the startup language of a settings object to four language
' combo boxes for editing. Assigning SettingsFile clears the old bindings, stores the new object
' and binds it again; a null object leaves the boxes unbound. The boxes get their choices when the
' control loads.
Imports SeldaRio.BatchXpert.Configuration

Public Class GerneralSettingsEditor

    Private _SettingsFile As GeneralBatchXpertSettings
    Private _EditEnabled As Boolean = True

    Public Property SettingsFile As GeneralBatchXpertSettings
        Get
            Return _SettingsFile
        End Get
        Set(value As GeneralBatchXpertSettings)
            ' Old bindings must go first, because adding a second binding on SelectedCultureInfo
            ' of the same box would throw in Windows Forms.
            Me.Detach()

            _SettingsFile = value

            Me.Attach()
        End Set
    End Property

    ''' <summary>
    ''' Contrôl l'édition
    ''' </summary>
    Public Property EditEnabled() As Boolean
        Get
            Return _EditEnabled
        End Get
        Set(value As Boolean)
            _EditEnabled = value

            EnableEdit()
        End Set
    End Property

    Private Sub Attach()
        ' With Nothing the boxes stay unbound, but the edit state is still applied below.
        If (Not Me.SettingsFile Is Nothing) Then
            Me.ComboBoxLang0.DataBindings.Add(New GaldaTiaLanguageIdComboBox.CultureInfoBinding("SelectedCultureInfo", Me.SettingsFile, "SystemLanguage0"))
            Me.ComboBoxLang1.DataBindings.Add(New GaldaTiaLanguageIdComboBox.CultureInfoBinding("SelectedCultureInfo", Me.SettingsFile, "SystemLanguage1"))
            Me.ComboBoxLang2.DataBindings.Add(New GaldaTiaLanguageIdComboBox.CultureInfoBinding("SelectedCultureInfo", Me.SettingsFile, "SystemLanguage2"))
            Me.ComboBoxStartupLang.DataBindings.Add(New GaldaTiaLanguageIdComboBox.CultureInfoBinding("SelectedCultureInfo", Me.SettingsFile, "StartupLanguage"))
        End If

        Me.EnableEdit()
    End Sub

    Private Sub Detach()
        ' This clears every binding on each box, not just the language one.
        Me.ComboBoxLang0.DataBindings.Clear()
        Me.ComboBoxLang1.DataBindings.Clear()
        Me.ComboBoxLang2.DataBindings.Clear()
        Me.ComboBoxStartupLang.DataBindings.Clear()
    End Sub

    Private Sub ProjectFileEditor_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Me.ComboBoxStartupLang.Fill()

        Me.ComboBoxLang0.Fill()
        Me.ComboBoxLang1.Fill()
        Me.ComboBoxLang2.Fill()
    End Sub

    Private Sub EnableEdit()
    End Sub

End Class
