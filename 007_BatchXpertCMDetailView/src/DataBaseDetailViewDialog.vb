Imports SeldaRio
Imports WeldeNia

Public Class DataBaseDetailViewDialog

    ''' <summary>
    ''' Holds the configuration whose DataSet backs the view. It is loaded on form load and on
    ''' refresh, and saved from the toolbar or on closing. Its isDirty flag drives the save button.
    ''' </summary>
    Private Data As SeldaRio.BatchXpert.DataBase.BatchConfig

    Public Sub New()
        Data = New SeldaRio.BatchXpert.DataBase.BatchConfig
        ' The language switch happens before InitializeComponent, so the controls are built under
        ' the chosen UI culture. LangId 1 and 2 pick SystemLanguage1 and SystemLanguage2, and
        ' every other value picks SystemLanguage0.
        If Cmd.Instance.LangId.wasPresent Then
            Select Case Cmd.Instance.LangId.Value
                Case 1
                    SeldaRio.Localization.UICultureChanger.ChangeCulture(BatchXpert.Configuration.GeneralBatchXpertSettings.Instance.SystemLanguage1)
                Case 2
                    SeldaRio.Localization.UICultureChanger.ChangeCulture(BatchXpert.Configuration.GeneralBatchXpertSettings.Instance.SystemLanguage2)
                Case Else
                    SeldaRio.Localization.UICultureChanger.ChangeCulture(BatchXpert.Configuration.GeneralBatchXpertSettings.Instance.SystemLanguage0)
            End Select
        End If

        InitializeComponent()
        ' This runs before Data.Load, so Data.UserName and the user label are set as soon as the
        ' form is constructed.
        RefreshUser()
    End Sub


    Private Sub ToolStripButtonRefresh_Click(sender As Object, e As System.EventArgs) Handles ToolStripButtonRefresh.Click
        ' The view's row is cleared before reloading so it shows no row from the old DataSet.
        ' HandleCommandline then reselects a row from the fresh data, or leaves the view empty if
        ' nothing matches.
        Me.ControlModuleViewvb1.DataRow = Nothing
        Data.Load()
        HandleCommandline()
    End Sub

    Private Sub ToolStripButtonSave_Click(sender As Object, e As System.EventArgs) Handles ToolStripButtonSave.Click
        Data.Save()
    End Sub

    Private Sub ToolStripButtonLogin_Click(sender As Object, e As EventArgs) Handles ToolStripButtonLogin.Click
        LoginHelper.Login()
    End Sub

    Private Sub ToolStripButtonLogout_Click(sender As Object, e As EventArgs) Handles ToolStripButtonLogout.Click
        LoginHelper.Logout()
    End Sub

    Private Sub DataBaseDetailViewDialog_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        Data.Load()

        ' Both handlers are attached in the Load handler, once for each time Load fires.
        AddHandler LoginHelper.CurrentUserChanged, AddressOf CurrentUserChanged
        AddHandler Data.isDirtyChanged, AddressOf Data_isDirtyChanged

        RefreshUser()
        RefreshSaveButton()

        ' HandleCommandline needs the tables filled by Data.Load above, because it looks up tables
        ' and rows in Data.DataSet.
        HandleCommandline()

    End Sub

    Private Sub CurrentUserChanged(sender As Object, e As EventArgs)
        RefreshUser()
        RefreshSaveButton()
    End Sub

    Private Sub RefreshUser()
        ToolStripLabelUserName.Text = LoginHelper.CurrentUser
        ' The detail view is editable only when the current user holds the EditDataBaseSettings
        ' right.
        ControlModuleViewvb1.Enabled = LoginHelper.HasRight(SeldaRio.BatchXpert.UserRights.EditDataBaseSettings)
        Data.UserName = LoginHelper.CurrentUser
    End Sub

    Private Sub Data_isDirtyChanged(sender As Object, e As EventArgs)
        RefreshSaveButton()
    End Sub

    Private Sub RefreshSaveButton()
        ' Saving needs both the edit right and unsaved changes. Without the right, the button
        ' stays disabled even when the data is dirty.
        If LoginHelper.HasRight(BatchXpert.UserRights.EditDataBaseSettings) Then
            ToolStripButtonSave.Enabled = Data.isDirty
        Else
            ToolStripButtonSave.Enabled = False
        End If
    End Sub

    Private Sub HandleCommandline()
        If Cmd.Instance.User.wasPresent Then
            LoginHelper.SetUser(Cmd.Instance.User.Value)
        End If

        Dim TableName As String = Nothing
        ' TableName overrides Type when both are given, because it is assigned afterwards.
        If Cmd.Instance.Type.wasPresent Then
            TableName = BatchXpert.DataBase.ControlModuleTableNameConverter.GetDataBaseTableName(Cmd.Instance.Type.Value)
        End If

        If Cmd.Instance.TableName.wasPresent Then
            TableName = Cmd.Instance.TableName.Value
        End If

        If TableName IsNot Nothing Then
            ' An unknown table throws from the Load handler or from the refresh click.
            If Not Data.DataSet.Tables.Contains(TableName) Then
                Throw New ArgumentException(String.Format("the provided table name '{0}' does not exist", TableName))
            End If

            ' For example, NO 12 and PLC 3 give the filter NO='12' AND BC_PLC_NO='3'. Only the
            ' first matching row is shown.
            Dim selection() As DataRow = Data.DataSet.Tables(TableName).Select(String.Format("NO='{0}' AND BC_PLC_NO='{1}'", Cmd.Instance.NO.Value, Cmd.Instance.PLC.Value))
            If selection.Length > 0 Then
                Me.ControlModuleViewvb1.DataRow = selection(0)
            End If
        End If

    End Sub

    Private Sub DataBaseDetailViewDialog_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The prompt appears only for user-initiated closes. Other close reasons skip it and close
        ' without saving.
        If e.CloseReason = CloseReason.UserClosing Then
            If Data.isDirty AndAlso LoginHelper.HasRight(BatchXpert.UserRights.EditDataBaseSettings) Then
                If MsgBox(LocalizedTextUnsavedChanges.ToString, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    Data.Save()
                End If
            End If
        End If
    End Sub
End Class
