' Main window of an audit viewer. It loads audit headers from the database within a date window
' and drops insert records that come soon after related inserts. It wraps each remaining header in
' a view model and hands the list to one of two tree controls. When the batch tree panel is shown,
' its selection feeds the audit tree, whose selection feeds the detail view. Loading first checks
' that auditing is installed, and panel visibility and sort order are saved to user settings when
' the form closes.
Imports System.ComponentModel
Imports System.Data.Entity
Imports SeldaRio.BatchXpert.DataBase

Public Class Main

    Private Log As New SeldaRio.Logging.Logger(Me.GetType.Name)

    Public Property fromDate As DateTime
    Public Property toDate As DateTime
    ''' <summary>
    ''' Has no backing field: the value is the collapsed state of the first panel of
    ''' SplitContainer2, so it can only be used once InitializeComponent has created that container.
    ''' </summary>
    Public Property ShowBatchTreeview As Boolean
        Get
            Return Not SplitContainer2.Panel1Collapsed
        End Get
        Set(value As Boolean)
            SplitContainer2.Panel1Collapsed = Not value
        End Set
    End Property

    ''' <summary>
    ''' The 90-day start set below is always replaced by ApplySettings with Now minus the stored
    ''' ViewTimeSpan; only toDate keeps its value from here.
    ''' </summary>
    Public Sub New()


        fromDate = Now.Subtract(TimeSpan.FromDays(90)) ' standard 90 days before Datetime.Now
        toDate = Now.Add(TimeSpan.FromHours(1)) ' one hour after Datetime.Now  

        InitializeComponent()

        ' This must run before ApplySettings so values stored by an earlier build are read.
        ' It runs only while this build has no stored value of its own. Reading a setting first loads
        ' the stored values, so that PropertyValues holds them.
        Dim storedShowBatchTree As Boolean = My.Settings.ShowBatchTree
        If My.Settings.PropertyValues("ShowBatchTree").UsingDefaultValue Then
            My.Settings.Upgrade()
        End If

        ApplySettings()

    End Sub

    ''' <summary>
    ''' If auditing is missing, hides this form and shows the install dialog modally, then checks
    ''' again. It closes the form and returns False if auditing is still missing, otherwise shows
    ''' the form and returns True.
    ''' </summary>
    Public Function IsInstalled() As Boolean

        If Not InstallAuditing.IsInstalled(Audit.DefaultSql) Then
            Me.Hide()
            Dim MyInstallDialog As New Auditinginstalls
            MyInstallDialog.ShowDialog()

            If Not InstallAuditing.IsInstalled(Audit.DefaultSql) Then

                Me.Close()
                Return False
            Else

                Me.Show()
                Return True
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' In batch tree mode the batch tree gets the audit tree's image list, rebuilds its nodes and
    ''' receives the headers; the audit tree is then filled from the batch tree's selection by the
    ''' SelectedAuditViewModelsChanged handler. Errors are shown here and not rethrown, so callers
    ''' go on.
    ''' </summary>
    Private Sub RefreshData()
        Try

            If ShowBatchTreeview Then
                AuditBatchTreeView.AuditTreeviewImageList = AuditTreeView.ImageList

                AuditBatchTreeView.RefreshTreeViewWithoutAuditData()
                AuditBatchTreeView.AuditViewModels = GetAuditHeaders()
            Else
                AuditTreeView.AuditViewModels = GetAuditHeaders()

            End If
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    Private Sub HandleError(ex As Exception)
        Log.Error(ex)
        Dim ex_dialog As New SeldaRio.Forms.ExceptionDialog(ex)
        ex_dialog.ShowDialog()
    End Sub

    Protected Sub ErrorHandler(ByVal ex As Exception)
        Log.Error(ex)
        Dim ex_dialog As New SeldaRio.Forms.ExceptionDialog(ex)
        ex_dialog.ShowDialog()
    End Sub

    ''' <summary>
    ''' Same as the overload above, but passes an extra message to the dialog.
    ''' </summary>
    Protected Sub ErrorHandler(ByVal ex As Exception, ByVal Message As String)
        Log.Error(ex)
        Dim ex_dialog As New SeldaRio.Forms.ExceptionDialog(ex, Message)
        ex_dialog.ShowDialog()
    End Sub

    Private Sub RefreshTimeView()
        RibbonButtonTime.ToolTip = fromDate.ToString & " - " & toDate.ToString
    End Sub

    ''' <summary>
    ''' Both date bounds are exclusive. Ordering by AuditDate is required because
    ''' FindAuditsNearRelatedAudits assumes chronological order.
    ''' </summary>
    Private Function GetAuditHeaders() As IEnumerable(Of AuditViewModelBase)
        Dim _AuditHeaders As IQueryable(Of AuditHeader) = (From H In Audit.Instance.AuditHeaders Where H.AuditDate > fromDate And H.AuditDate < toDate)
        ' Inserts into bc_step_setpoints are left out entirely, whatever their time.
        Dim ListAuditHeaders As List(Of AuditHeader) = (From H In _AuditHeaders Where Not (H.Operation = "i" And H.TableName = "[dbo].[bc_step_setpoints]") Order By H.AuditDate).ToList

        Dim ListToRemove As New List(Of AuditHeader)
        ' Both searches run on the full list before anything is removed, so a bc_recipes insert
        ' removed by the second search still acts as an anchor for bc_step_phases inserts here.
        ListToRemove.AddRange(FindAuditsNearRelatedAudits(ListAuditHeaders, "[dbo].[bc_step_phases]", "[dbo].[bc_recipes]"))
        ListToRemove.AddRange(FindAuditsNearRelatedAudits(ListAuditHeaders, "[dbo].[bc_recipes]", "[dbo].[bc_recipe_text]"))

        ' A header not in the list makes Remove return False without error.
        For Each m As AuditHeader In ListToRemove
            ListAuditHeaders.Remove(m)
        Next

        Dim _ListAuditViewModel As New List(Of AuditViewModelBase)

        For Each _AuditHeader As AuditHeader In ListAuditHeaders
            ' View models keep the date order of the headers.
            _ListAuditViewModel.Add(AuditViewModelFactory.GetAuditTreeNode(_AuditHeader))
        Next

        Return _ListAuditViewModel
    End Function


    ''' <summary>Returns a List with AuditHeaders which the relatedTable.. was changed soon before AudiTableName  </summary>
    ''' <param name="ListToSearch"></param>
    ''' <param name="TableNameToFind"></param>
    ''' <param name="TableNameOfRelated"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function FindAuditsNearRelatedAudits(ListToSearch As List(Of AuditHeader), TableNameToFind As String, TableNameOfRelated As String) As List(Of AuditHeader)

        ' Walks the list once, keeping the time of the latest insert into TableNameOfRelated.
        ' Table names are lowercased before comparing, so both name arguments must be given in
        ' lower case, as the callers do. Example: a related insert at 10:00:00 sets the limit to
        ' 10:00:02; a matching insert at 10:00:01 is found, one at 10:00:03 is not.
        Dim _ListFound As New List(Of AuditHeader)

        ' The minimum-date default is the threshold until the first related insert is seen, so no
        ' earlier matching insert counts as found.
        Dim lastTime As DateTime = DateTime.MinValue
        Dim lastTimePlus2Sec As DateTime = DateTime.MinValue

        For Each AudH As AuditHeader In ListToSearch
            If AudH.Operation = "i" And AudH.TableName.ToLower = TableNameOfRelated Then
                '' all Audits with tableName== TableName   

                lastTime = AudH.AuditDate
                ' Only this upper limit is tested; the sorted order ensures matching inserts seen
                ' later are not earlier than lastTime.
                lastTimePlus2Sec = lastTime.AddSeconds(2)
            End If
            If AudH.Operation = "i" And AudH.TableName.ToLower = TableNameToFind Then
                If AudH.AuditDate <= lastTimePlus2Sec Then '' insertions that are sooner than 2 sec after last RelatedTable Insertion
                    _ListFound.Add(AudH)
                End If
            End If
        Next

        Return _ListFound
    End Function

    ''' <summary> Loads settings and applies them to the form </summary>
    ''' <remarks></remarks>
    Private Sub ApplySettings()
        ' Setting ShowBatchTreeview here expands or collapses the panel at once.
        ShowBatchTreeview = My.Settings.ShowBatchTree
        fromDate = Now.Subtract(My.Settings.ViewTimeSpan)
        ' The stored text must name a SortOrderEnum member, or Enum.Parse throws; since this runs
        ' in the constructor, that exception leaves New.
        AuditTreeView.SortOrder = [Enum].Parse(GetType(AuditTreeView.SortOrderEnum), My.Settings.SortMode)
    End Sub

    ''' <summary>Stores the settings </summary>
    ''' <remarks></remarks>
    Private Sub SaveSettings()
        ' The time window chosen with the time button is not stored.
        My.Settings.ShowBatchTree = ShowBatchTreeview
        My.Settings.SortMode = AuditTreeView.SortOrder.ToString()
        My.Settings.Save()
    End Sub

#Region " Control Events "

    Private Sub Main_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' Nothing else is loaded when IsInstalled returns False, because the form has then
            ' been closed.
            If IsInstalled() Then
                RefreshData()
                RefreshGroupDropDown()
                RefreshTimeView()

                Me.RibbonButtonTreeView.Checked = ShowBatchTreeview

                ' Subscribed only after a successful install check, so culture changes refresh the
                ' group captions only in that case.
                AddHandler SeldaRio.Localization.UICultureChanger.UICultureChanged, AddressOf UICultureChanged
            End If
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    Private Sub Main_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        SaveSettings()
    End Sub

    Private Sub UICultureChanged(sender As Object, e As SeldaRio.Localization.UICultureChangedEventArgs)
        RefreshGroupDropDown()
    End Sub

    Private Sub AuditTreeView_SelectedAuditViewModelChanged(sender As Object, e As System.EventArgs) Handles AuditTreeView.SelectedAuditViewModelChanged
        AuditDetailView.AuditVM = AuditTreeView.SelectedAuditViewModel
    End Sub

    ''' <summary>
    ''' The batch tree's current selection replaces the whole contents of the audit tree.
    ''' </summary>
    Private Sub AuditBatchTreeView_SelectedAuditViewModelsChanged(sender As Object, e As EventArgs) Handles AuditBatchTreeView.SelectedAuditViewModelsChanged
        AuditTreeView.AuditViewModels = AuditBatchTreeView.SelectedAuditViewModels
    End Sub

    Private Sub AuditBatchTreeView_SelectedAuditViewModelChanged(sender As Object, e As EventArgs) Handles AuditBatchTreeView.SelectedAuditViewModelChanged
        ' Clearing the batch tree selection leaves the audit tree's selection as it is.
        If AuditBatchTreeView.SelectedAuditViewModel IsNot Nothing Then
            AuditTreeView.SelectedAuditViewModel = AuditBatchTreeView.SelectedAuditViewModel
        End If

    End Sub

    Private Sub RibbonButtonUninstall_Click(sender As System.Object, e As System.EventArgs) Handles RibbonButtonUninstall.Click
        Try
            Dim MyUninstallDialog As New AuditingUnInstall

            MyUninstallDialog.ShowDialog()

            ' After uninstalling, this check offers the install dialog again and closes the form
            ' if auditing is not reinstalled; its return value is not used.
            IsInstalled()
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub


    Private Sub RibbonButtonRefresh_Click(sender As System.Object, e As System.EventArgs) Handles RibbonButtonRefresh.Click
        Try
            RefreshData()
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub


    Private Sub RibbonButtonSettings_Click(sender As System.Object, e As System.EventArgs) Handles RibbonButtonSettings.Click
        Try
            Dim MySettingsDialog As New AuditSettingsDialog
            ' Nothing is reloaded or reapplied after this dialog closes.
            MySettingsDialog.ShowDialog()

        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Each group button sets the sort order and then syncs the dropdown checks and caption.
    ''' </summary>
    Private Sub RibbonButtonGroupNone_Click(sender As Object, e As EventArgs) Handles RibbonButtonGroupNone.Click
        AuditTreeView.SortOrder = AuditTreeView.SortOrderEnum.None
        RefreshGroupDropDown()
    End Sub

    Private Sub RibbonButtonGroupTime_Click(sender As Object, e As EventArgs) Handles RibbonButtonGroupTime.Click
        AuditTreeView.SortOrder = AuditTreeView.SortOrderEnum.Time
        RefreshGroupDropDown()
    End Sub

    Private Sub RibbonButtonGroupCategory_Click(sender As Object, e As EventArgs) Handles RibbonButtonGroupCategory.Click
        AuditTreeView.SortOrder = AuditTreeView.SortOrderEnum.Category
        RefreshGroupDropDown()
    End Sub

    ''' <summary>Refreshes the Groupdropdown with checkbox and text</summary>
    ''' <remarks></remarks>
    Private Sub RefreshGroupDropDown()
        ' Exactly one of the three buttons ends up checked when SortOrder is None, Time or
        ' Category.
        Me.RibbonButtonGroupNone.Checked = Me.AuditTreeView.SortOrder = AuditTreeView.SortOrderEnum.None
        Me.RibbonButtonGroupTime.Checked = Me.AuditTreeView.SortOrder = AuditTreeView.SortOrderEnum.Time
        Me.RibbonButtonGroupCategory.Checked = Me.AuditTreeView.SortOrder = AuditTreeView.SortOrderEnum.Category

        ' The dropdown caption takes the text of the checked item; if none is checked the caption
        ' stays as it was, and if several are, the last one wins.
        For Each ribbonitem As RibbonItem In Me.RibbonButtonGroup.DropDownItems
            If ribbonitem.Checked Then
                Me.RibbonButtonGroup.Text = ribbonitem.Text
            End If
        Next
    End Sub


    Private Sub RibbonOrbMenuItemClose_Click(sender As System.Object, e As System.EventArgs) Handles RibbonOrbMenuItemClose.Click
        Me.Close()
    End Sub

    Private Sub RibbonOrbMenuItemRefresh_Click(sender As System.Object, e As System.EventArgs) Handles RibbonOrbMenuItemRefresh.Click
        ' Needs no Try because RefreshData handles its own errors.
        Me.RefreshData()
    End Sub

    Private Sub RibbonOrbOptionButtonAbout_Click(sender As Object, e As EventArgs) Handles RibbonOrbOptionButtonAbout.Click
        Dim dlg As New SeldaRio.Forms.AboutDialog()
        dlg.ShowDialog()
    End Sub


    Private Sub RibbonOrbOptionButtonLanguage_Click(sender As System.Object, e As System.EventArgs) Handles RibbonOrbOptionButtonLanguage.Click
        Dim dlg As New SeldaRio.Forms.CultureSelectionDialog()
        dlg.ShowDialog()

        ' Reloads whatever the dialog result was.
        Me.RefreshData()
    End Sub


    Private Sub RibbonButtonTime_Click(sender As Object, e As EventArgs) Handles RibbonButtonTime.Click
        Try
            Dim dlg As New SeldaRio.Forms.TimeSpanSelectionDialog()
            ' The dialog opens with the current range, and the range changes only when it returns
            ' OK.
            dlg.fromDate = fromDate
            dlg.toDate = toDate
            If dlg.ShowDialog = DialogResult.OK Then
                fromDate = dlg.fromDate
                toDate = dlg.toDate
                RefreshTimeView()
                RefreshData()
            End If

        Catch ex As Exception
            ' Behaves the same as HandleError: logs and shows the exception dialog.
            ErrorHandler(ex)
        End Try
    End Sub

    Private Sub RibbonButtonExportBC_Click(sender As Object, e As EventArgs) Handles RibbonButtonExportBC.Click
        Dim dlg As New ExportDataDialog()

        dlg.ShowDialog()
    End Sub

    Private Sub RibbonButtonTreeView_Click(sender As Object, e As EventArgs) Handles RibbonButtonTreeView.Click
        ' Reloading after the toggle sends the headers to whichever tree is now shown.
        ShowBatchTreeview = Not ShowBatchTreeview

        Me.RibbonButtonTreeView.Checked = ShowBatchTreeview

        RefreshData()
    End Sub
#End Region

End Class
