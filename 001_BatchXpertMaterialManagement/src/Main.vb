' Main window for browsing and editing material master data. A tree lists base materials and
' suppliers through view models built over one shared MaterialConfig. Selecting a node sets
' SelectedViewModel, which closes the previous detail view, opens the new one in PanelView, looks
' up delete, new and print handlers, and merges the view's ribbon extensions. Ribbon and orb
' commands reload, save, log in or out, administer users and print, and every caught error goes
' through HandleError. Dragging one node onto another rewrites a foreign key on the dragged row or
' on a copy of it, after a user-right check.
imports System.Windows.Forms.Ribbon
imports System.Windows.Forms
imports SeldaRio.Forms
imports SeldaRio.Forms.Printing
imports SeldaRio.Logging
Imports SeldaRio.Commons
Imports SeldaRio.BatchXpert.User
Imports SeldaRio.BatchXpert.User.Administration
Imports SeldaRio.BatchXpert.User.Login
Imports SeldaRio.Localization
Imports SeldaRio.BatchXpert.Localization
Imports SeldaRio.BatchXpert.DataBase
Imports SeldaRio.BatchXpert.Forms

Public Class Main

    Inherits Form

    ''' <summary>
    ''' Logger named after the form's runtime type; HandleError writes each caught exception to it.
    ''' </summary>
    Private Log As Logger = New Logger(Me.GetType.Name)

    ''' <summary>
    ''' Ribbon tab and edit panel contributed by the open detail view. They are kept so the
    ''' SelectedViewModel setter can remove exactly these before the next view adds its own.
    ''' </summary>
    Private _SelectedViewModelExtendedTab As IRibbonTabExtender = Nothing
    Private _SelectedViewModelExtendedEditPanel As IRibbonEditTabExtender = Nothing
    Private _SelectedViewModel As ViewModelBase = Nothing
    ''' <summary>
    ''' Toolbar capability handlers. Each is looked up on the view model first, then on the detail
    ''' view, then on the model; a Nothing value disables the matching buttons.
    ''' </summary>
    Private _SelectedViewModelDeleteable As IDeleteable
    Private _SelectedViewModelNewDialog As INewDialog
    Private _SelectedViewModelPrintable As IPrintable

    Private _SelectedDetailView As DetailViewBase
    ''' <summary>
    ''' One configuration instance shared by the tree view models, the language manager, the close
    ''' prompt, Save and Reject, so loading it again in RefreshViewModel affects all of them.
    ''' </summary>
    Private _MaterialConfig As MaterialConfig = New MaterialConfig
    Private _BXLangIDManager = New BXLangIDManager() With {
        .MaterialConfig = _MaterialConfig
    }
    ''' <summary>
    ''' Drop choice for tree drag and drop: User asks each time through a dialog, Move edits the
    ''' dragged row, Copy adds a clone, and Cancel aborts.
    ''' </summary>
    Enum EnumMaterialDropOperation
        User
        Move
        Copy
        Cancel
    End Enum
    ''' <summary>
    ''' View model of the node where the current drag started; ItemDrag sets it and DragOver and
    ''' DragDrop read it.
    ''' </summary>
    Private _DragViewModel As ViewModelBase
    ''' <summary>
    ''' Remembered drop choice; it stays User until the dialog's remember option stores a choice for
    ''' the life of this form.
    ''' </summary>
    Private _DropOperation As EnumMaterialDropOperation = EnumMaterialDropOperation.User

    ''' <summary>
    ''' Any exception raised during construction is shown through HandleError and not propagated.
    ''' </summary>
    Sub New()
        Try
            ' Upgrade copies user settings stored for an earlier application version, so it runs
            ' before any other setting is read, once: the flag is saved with the others at close.
            If My.Settings.UpgradeRequired Then
                My.Settings.Upgrade()
                My.Settings.UpgradeRequired = False
            End If
            InitializeComponent()
            Theme.ColorTable = New RibbonProfesionalRendererColorTableWindows8()
            If My.Settings.Maximized Then WindowState = FormWindowState.Maximized

            ' Re-evaluates the tree icons whenever TreeViewImageSize changes; the call below
            ' applies the current value once at start.
            AddHandler My.Settings.PropertyChanged, Sub(a, b)
                                                        If b.PropertyName = "TreeViewImageSize" Then
                                                            RefreshIconSize()
                                                        End If
                                                    End Sub
            RefreshIconSize()

        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Picks the tree image list from the TreeViewImageSize values 0 and 1; any other value leaves
    ''' the current list in place.
    ''' </summary>
    Private Sub RefreshIconSize()
        If My.Settings.TreeViewImageSize = 0 Then
            TreeView.ImageList = ImageListTreeViewMedium
        ElseIf My.Settings.TreeViewImageSize = 1 Then
            TreeView.ImageList = ImageListTreeViewMedium
        End If
    End Sub
    ''' <summary>
    ''' Central selection switch. If the open detail view refuses to close, the setter exits and
    ''' nothing changes, so callers read the property back to learn whether the change took effect.
    ''' Otherwise it removes the old ribbon extensions, opens the new detail view, resolves the
    ''' capabilities and refreshes the toolbar, in that order.
    ''' </summary>
    Private Property SelectedViewModel As ViewModelBase
        Get
            Return _SelectedViewModel
        End Get
        Set(value As ViewModelBase)
            If Not CloseCurrentDetailView() Then Exit Property

            ' Extensions of the outgoing view are removed before the view is replaced;
            ' RefreshMainMenu makes the ribbon lay out the changed tabs again.
            If _SelectedViewModelExtendedTab IsNot Nothing Then
                MainMenu.Tabs.Remove(_SelectedViewModelExtendedTab.RibbonTab)
                RefreshMainMenu()
            End If

            If _SelectedViewModelExtendedEditPanel IsNot Nothing Then
                RibbonTabEdit.Panels.Remove(_SelectedViewModelExtendedEditPanel.RibbonPanel)
                RefreshMainMenu()
            End If

            ' Nothing is accepted: no detail view opens, and every capability ends up Nothing
            ' because TryCast of Nothing yields Nothing.
            _SelectedViewModel = value
            OpenDetailViewFromSelected()

            _SelectedViewModelDeleteable = TryCast(SelectedViewModel, IDeleteable)
            _SelectedViewModelNewDialog = TryCast(SelectedViewModel, INewDialog)
            _SelectedViewModelPrintable = TryCast(SelectedViewModel, IPrintable)

            ' The first non-Nothing match wins. Example: a view model that is not IPrintable,
            ' whose detail view is IPrintable, still enables Print and Preview.
            If _SelectedViewModelDeleteable Is Nothing Then _SelectedViewModelDeleteable = TryCast(SelectedDetailView, IDeleteable)
            If _SelectedViewModelNewDialog Is Nothing Then _SelectedViewModelNewDialog = TryCast(SelectedDetailView, INewDialog)
            If _SelectedViewModelPrintable Is Nothing Then _SelectedViewModelPrintable = TryCast(SelectedDetailView, IPrintable)

            ' The model lookup needs a view model; the detail-view casts above work with Nothing.
            If _SelectedViewModel IsNot Nothing Then
                If _SelectedViewModelDeleteable Is Nothing Then _SelectedViewModelDeleteable = TryCast(SelectedViewModel.Model, IDeleteable)
                If _SelectedViewModelNewDialog Is Nothing Then _SelectedViewModelNewDialog = TryCast(SelectedViewModel.Model, INewDialog)
                If _SelectedViewModelPrintable Is Nothing Then _SelectedViewModelPrintable = TryCast(SelectedViewModel.Model, IPrintable)
            End If

            ' Ribbon extensions come only from the detail view, never from the view model or the
            ' model.
            _SelectedViewModelExtendedTab = TryCast(SelectedDetailView, IRibbonTabExtender)
            If _SelectedViewModelExtendedTab IsNot Nothing Then
                MainMenu.Tabs.Add(_SelectedViewModelExtendedTab.RibbonTab)
                RefreshMainMenu()
            End If

            _SelectedViewModelExtendedEditPanel = TryCast(SelectedDetailView, IRibbonEditTabExtender)
            If _SelectedViewModelExtendedEditPanel IsNot Nothing Then
                RibbonTabEdit.Panels.Add(_SelectedViewModelExtendedEditPanel.RibbonPanel)
                RefreshMainMenu()
            End If

            ' Runs last because it reads the capability fields set just above.
            RefreshToolbarAccesRights()
        End Set
    End Property
    Private ReadOnly Property SelectedDetailView As DetailViewBase
        Get
            Return _SelectedDetailView
        End Get
    End Property
    ''' <summary>
    ''' Switching ActiveTab to a throwaway tab and back forces the ribbon to lay out again after
    ''' tabs or panels change, while the user keeps seeing the same tab.
    ''' </summary>
    Private Sub RefreshMainMenu()

        Dim tmp = MainMenu.ActiveTab
        MainMenu.ActiveTab = New RibbonTab
        MainMenu.ActiveTab = tmp
    End Sub
    ''' <summary>
    ''' Parses the stored MaterialGrouping setting into a MaterialGroupingOption, checks only the
    ''' matching button, and copies that button's text to the dropdown caption. A value that is not
    ''' a valid option makes Enum.Parse throw.
    ''' </summary>
    Private Sub RefreshMaterialGroupingButton()
        Dim MaterialGrouping As MaterialGroupingOption = [Enum].Parse(GetType(MaterialGroupingOption), My.Settings.MaterialGrouping)
        RibbonButtonMGBaseMaterial.Checked = MaterialGrouping = MaterialGroupingOption.ByBaseMaterial
        RibbonButtonMGMaterialType.Checked = MaterialGrouping = MaterialGroupingOption.ByMaterialType
        RibbonButtonMGStatus.Checked = MaterialGrouping = MaterialGroupingOption.ByStatus
        RibbonButtonMGSupplier.Checked = MaterialGrouping = MaterialGroupingOption.BySupplier
        For Each btn As RibbonItem In RibbonButtonMaterialGrouping.DropDownItems
            If btn.Checked Then RibbonButtonMaterialGrouping.Text = btn.Text
        Next
    End Sub

    ''' <summary>
    ''' Re-applies the grouping caption so it copies the current button texts.
    ''' </summary>
    Private Sub ltUnsavedChanges_TextChanged(sender As Object, e As EventArgs) Handles ltUnsavedChanges.TextChanged
        RefreshMaterialGroupingButton()
    End Sub

    ''' <summary>
    ''' Returns True when no view is open or the view was closed. It returns False when
    ''' BeforeDeactivate vetoes, and then the view stays attached and active. On success the view is
    ''' removed from PanelView before it is disposed, and the field is cleared.
    ''' </summary>
    Private Function CloseCurrentDetailView() As Boolean
        If SelectedDetailView Is Nothing Then
            Return True
        End If

        If Not SelectedDetailView.BeforeDeactivate() Then
            Return False
        End If
        SelectedDetailView.AfterDeactivate()

        PanelView.Controls.Clear()
        SelectedDetailView.Dispose()
        _SelectedDetailView = Nothing
        Return True
    End Function

    ''' <summary>
    ''' Opens the detail view supplied by the selected view model; with no selection the panel stays
    ''' empty.
    ''' </summary>
    Private Sub OpenDetailViewFromSelected()
        If _SelectedViewModel Is Nothing Then
            Exit Sub
        End If
        OpenDetailView(_SelectedViewModel.DetailView)
    End Sub

    ''' <summary>
    ''' Activates the view before adding it and docks it to fill the panel. It does not clear
    ''' PanelView, so callers must close the previous view first.
    ''' </summary>
    Private Sub OpenDetailView(ByVal dv As DetailViewBase)
        _SelectedDetailView = dv
        SelectedDetailView.Activate()
        PanelView.Controls.Add(SelectedDetailView)
        SelectedDetailView.Dock = DockStyle.Fill
    End Sub

    ''' <summary>
    ''' Error sink: writes the exception to the log and the console, then shows it in a modal
    ''' ExceptionDialog that is disposed afterwards.
    ''' </summary>
    Private Sub HandleError(ByVal ex As Exception)
        Log.Error(ex)
        Console.LogMessage(ex)

        Using exd = New ExceptionDialog(ex)
            exd.ShowDialog()
        End Using
    End Sub

    ''' <summary>
    ''' Clears the tree, loads the config, then resets the selection. If the open view vetoes
    ''' closing, it stays open while the tree is rebuilt. Two root nodes are added, base materials
    ''' and then suppliers, both over the shared config.
    ''' </summary>
    Public Sub RefreshViewModel()
        TreeView.Nodes.Clear()
        _MaterialConfig.Load()
        SelectedViewModel = Nothing
        Dim basemat = New BaseMaterialListVM(_MaterialConfig)
        TreeView.Nodes.Add(basemat.GetTreeNodeView)
        Dim supplier = New SupplierListVM(_MaterialConfig)
        TreeView.Nodes.Add(supplier.GetTreeNodeView)
    End Sub

    ''' <summary>
    ''' Runs on login and logout. It reads the user name back from RibbonPanelUser, so the config
    ''' receives "[Nobody]" when no user is logged in.
    ''' </summary>
    Private Sub CurentUserChanged(sender As Object, e As EventArgs)
        Try
            RefreshUserView()
            RefreshToolbarAccesRights()
            _MaterialConfig.UserName = RibbonPanelUser.Text
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Example: with user op1 logged in, the title becomes the application title followed by "
    ''' [op1]", and the panel shows op1.
    ''' </summary>
    Private Sub RefreshUserView()
        If Globals.LoginManager.CurrentUser Is Nothing Then
            Me.Text = My.Application.Info.Title & " [Nobody]"
            RibbonPanelUser.Text = "[Nobody]"
        Else
            Me.Text = My.Application.Info.Title & " [" & Globals.LoginManager.CurrentUser.UserName & "]"
            RibbonPanelUser.Text = Globals.LoginManager.CurrentUser.UserName
        End If
    End Sub
    ''' <summary>
    ''' New and Delete need both the capability and the view model's permission flag. AndAlso stops
    ''' SelectedViewModel from being read when the capability is Nothing. Print and Preview need
    ''' only a printable handler.
    ''' </summary>
    Private Sub RefreshToolbarAccesRights()
        RibbonButtonNew.Enabled = _SelectedViewModelNewDialog IsNot Nothing AndAlso SelectedViewModel.AlowAddNew
        RibbonButtonDelete.Enabled = _SelectedViewModelDeleteable IsNot Nothing AndAlso SelectedViewModel.AlowDelete

        RibbonButtonPrint.Enabled = _SelectedViewModelPrintable IsNot Nothing
        RibbonButtonPreview.Enabled = _SelectedViewModelPrintable IsNot Nothing
    End Sub
    ''' <summary>
    ''' Only a user close with unsaved changes prompts. Yes saves and then closes, No closes without
    ''' saving, and Cancel keeps the form open. If anything throws, the close is cancelled and the
    ''' form stays open with its changes.
    ''' </summary>
    Private Sub Main_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        Try
            If e.CloseReason = CloseReason.UserClosing AndAlso _MaterialConfig.IsDirty Then
                Select Case MsgBox(ltUnsavedChanges.ToString, MsgBoxStyle.YesNoCancel)
                    Case MsgBoxResult.Yes : _MaterialConfig.Save()
                    Case MsgBoxResult.No : Exit Sub
                    Case MsgBoxResult.Cancel : e.Cancel = True
                End Select
            End If
        Catch ex As Exception
            e.Cancel = True
            HandleError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Saves the maximized state and all settings, including the UpgradeRequired flag cleared in
    ''' the constructor.
    ''' </summary>
    Private Sub Main_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        My.Settings.Maximized = WindowState = FormWindowState.Maximized
        My.Settings.Save()
    End Sub

    Private Sub Main_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' When database validation fails, the process ends at once with exit code 0, before
            ' any handler is attached.
            If Not DatabaseValidator.Validate(_MaterialConfig) Then Environment.Exit(0)

            ' Handlers are attached before the first refresh so that later login and settings
            ' changes reach the ribbon.
            AddHandler Globals.LoginManager.CurrentUserChanged, AddressOf CurentUserChanged
            AddHandler My.Settings.PropertyChanged, AddressOf Settings_PropertyChanged
            RefreshMaterialGroupingButton()
            RefreshUserView()

            RefreshViewModel()

            RefreshToolbarAccesRights()

            If My.Settings.Maximized Then WindowState = FormWindowState.Maximized
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Any settings change, not only MaterialGrouping, re-syncs the grouping buttons. The grouping
    ''' buttons write the setting, and this handler makes the ribbon follow.
    ''' </summary>
    Private Sub Settings_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs)
        RefreshMaterialGroupingButton()
    End Sub

    ''' <summary>
    ''' Only nodes whose Tag holds a view model change the selection; other nodes leave the current
    ''' view open.
    ''' </summary>
    Private Sub TreeView_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles TreeView.AfterSelect
        Dim vm = TryCast(e.Node.Tag, ViewModelBase)
        If vm IsNot Nothing Then SelectedViewModel = vm
    End Sub

    Private Sub RibbonButtonRefresh_Click(sender As Object, e As EventArgs) Handles RibbonButtonRefresh.Click
        Try
            RefreshViewModel()
            Console.LogMessage("data loaded from server")
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Reverts unsaved config changes and logs the action to the console.
    ''' </summary>
    Private Sub RibbonButtonReject_Click(sender As Object, e As EventArgs)
        Try
            _MaterialConfig.Reject()
            Console.LogMessage("data changes reverted")
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub
    Private Sub RibbonButtonSave_Click(sender As Object, e As EventArgs) Handles RibbonButtonSave.Click
        Try
            ' Validate makes the focused control commit its pending edit to the bound data before
            ' the config is saved.
            Me.Validate()
            _MaterialConfig.Save()
            Console.LogMessage("data saved to server")
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    Private Sub RibbonButtonLogin_Click(sender As Object, e As EventArgs) Handles RibbonButtonLogin.Click
        Try
            Globals.LoginManager.DoLogin()
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    Private Sub RibbonButtonLogout_Click(sender As Object, e As EventArgs) Handles RibbonButtonLogout.Click
        Try
            Globals.LoginManager.DoLogout()
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Opens user administration on a fresh UserConfig with the role editor shown first; the dialog
    ''' is disposed when it closes.
    ''' </summary>
    Private Sub RibbonButtonEditRoles_Click(sender As Object, e As EventArgs) Handles RibbonButtonEditRoles.Click
        Try
            Using adialog = New UserAdministationDialog(New UserConfig())
                adialog.ShowRoleEditor()
                adialog.ShowDialog()
            End Using
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    Private Sub RibbonButtonEditUsers_Click(sender As Object, e As EventArgs) Handles RibbonButtonEditUsers.Click
        Try
            Using adialog = New UserAdministationDialog(New UserConfig())
                adialog.ShowUserEditor()
                adialog.ShowDialog()
            End Using
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    Private Sub RibbonButtonChangePassword_Click(sender As Object, e As EventArgs) Handles RibbonButtonChangePassword.Click
        Try
            ' With no current user, a login is offered first. Declining it, or lacking the
            ' USER.CHANGE_OWN_PASSWORD right, ends here without the dialog.
            If Globals.LoginManager.CurrentUser Is Nothing AndAlso Not Globals.LoginManager.DoLogin Then Exit Sub
            If Not Globals.LoginManager.CheckUserRightWithDialog("USER.CHANGE_OWN_PASSWORD") Then Exit Sub

            Using dlg = New ChangePasswordDialog(Globals.LoginManager)
                dlg.ShowDialog()
            End Using
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    Private Sub RibbonOrbOptionButtonLanguage_Click(sender As Object, e As EventArgs) Handles RibbonOrbOptionButtonLanguage.Click
        Try
            Using dlg = New CultureSelectionDialog()
                dlg.ShowDialog()
            End Using
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub
    Private Sub RibbonOrbOptionButtonAbout_Click(sender As Object, e As EventArgs) Handles RibbonOrbOptionButtonAbout.Click
        Try
            Using adialog = New SeldaRio.Forms.AboutDialog()
                adialog.ShowDialog()
            End Using
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub
    Private Sub OrbText_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OrbText.TextChanged
        ' Mirrors the localized OrbText resource into the ribbon orb caption whenever its text
        ' changes.
        MainMenu.OrbText = OrbText.ToString()
    End Sub

    Private Sub RibbonOrbMenuItemLogIn_Click(sender As Object, e As EventArgs) Handles RibbonOrbMenuItemLogIn.Click
        Try
            Globals.LoginManager.DoLogin()
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    Private Sub RibbonOrbMenuItemLogOut_Click(sender As Object, e As EventArgs) Handles RibbonOrbMenuItemLogOut.Click
        Try
            Globals.LoginManager.DoLogout()
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    Private Sub RibbonOrbMenuItemSave_Click(sender As Object, e As EventArgs) Handles RibbonOrbMenuItemSave.Click
        Try
            Me.Validate()
            _MaterialConfig.Save()
            Console.LogMessage("data saved to server")
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    Private Sub RibbonOrbMenuItemRefresh_Click(sender As Object, e As EventArgs) Handles RibbonOrbMenuItemRefresh.Click
        Try
            RefreshViewModel()
            Console.LogMessage("data loaded from server")
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    Private Sub RibbonOrbMenuItemClose_Click(sender As Object, e As EventArgs) Handles RibbonOrbMenuItemClose.Click

        ' Close raises FormClosing, so the unsaved-changes prompt applies here too.
        Me.Close()
    End Sub

    Private Sub RibbonButtonSettings_Click(sender As Object, e As EventArgs) Handles RibbonButtonSettings.Click
        ' The settings form is shown modeless and is not disposed here.
        Dim frm = New SettingsForm()
        frm.Show()
    End Sub

    Private Sub RibbonButtonNew_Click(sender As Object, e As EventArgs) Handles RibbonButtonNew.Click

        If _SelectedViewModelNewDialog Is Nothing Then Exit Sub
        Try
            ' A view that refuses to close keeps the current selection and the new dialog is not
            ' shown. Afterwards the selected view model is selected again, which reopens its
            ' detail view together with its capabilities and ribbon extensions.
            Dim dlg = _SelectedViewModelNewDialog
            Dim vm = SelectedViewModel
            SelectedViewModel = Nothing
            If SelectedViewModel IsNot Nothing Then Exit Sub
            ' NewDialog runs while nothing is selected, so no detail view is open during it.
            dlg.NewDialog()
            SelectedViewModel = vm
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Delete acts on whichever of view model, detail view or model supplied the capability; the
    ''' tree is not rebuilt here.
    ''' </summary>
    Private Sub RibbonButtonDelete_Click(sender As Object, e As EventArgs) Handles RibbonButtonDelete.Click
        If _SelectedViewModelDeleteable Is Nothing Then Exit Sub
        Try
            _SelectedViewModelDeleteable.Delete()
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Walks from the given node up through its parents and returns the first material type row
    ''' found in a node's view model, or Nothing after the root. Example: from a material under a
    ''' type under a base material, it returns the type's row.
    ''' </summary>
    Private Function TryGetMaterialTypeParentTreeNode(ReferenceNode As TreeNode) As SeldaRio.BatchXpert.MaterialDataSet.M_MATERIAL_TYPERow
        Dim CurrentNode As TreeNode = ReferenceNode
        While CurrentNode IsNot Nothing
            Dim mtn = TryCast(CurrentNode, TreeViewItemBase)
            If mtn IsNot Nothing AndAlso mtn.ViewModel IsNot Nothing Then
                Dim mtr = TryCast(mtn.ViewModel.Model, SeldaRio.BatchXpert.MaterialDataSet.M_MATERIAL_TYPERow)
                If mtr IsNot Nothing Then Return mtr
            End If
            CurrentNode = CurrentNode.Parent
        End While
        Return Nothing
    End Function
    ''' <summary>
    ''' Same upward walk as above, but it stops at the first supplier row.
    ''' </summary>
    Private Function TryGetSupplierParentTreeNode(ReferenceNode As TreeNode) As SeldaRio.BatchXpert.MaterialDataSet.M_SUPPLIERRow
        Dim CurrentNode As TreeNode = ReferenceNode
        While CurrentNode IsNot Nothing
            Dim mtn = TryCast(CurrentNode, TreeViewItemBase)
            If mtn IsNot Nothing AndAlso mtn.ViewModel IsNot Nothing Then
                Dim mtr = TryCast(mtn.ViewModel.Model, SeldaRio.BatchXpert.MaterialDataSet.M_SUPPLIERRow)
                If mtr IsNot Nothing Then Return mtr
            End If
            CurrentNode = CurrentNode.Parent
        End While
        Return Nothing
    End Function
    ''' <summary>
    ''' Each grouping button only writes the setting; Settings_PropertyChanged then updates the
    ''' check marks and the caption.
    ''' </summary>
    Private Sub RibbonButtonMGMaterialType_Click(sender As Object, e As EventArgs) Handles RibbonButtonMGMaterialType.Click
        My.Settings.MaterialGrouping = MaterialGroupingOption.ByMaterialType
    End Sub

    Private Sub RibbonButtonMGBaseMaterial_Click(sender As Object, e As EventArgs) Handles RibbonButtonMGBaseMaterial.Click
        My.Settings.MaterialGrouping = MaterialGroupingOption.ByBaseMaterial
    End Sub

    Private Sub RibbonButtonMGSupplier_Click(sender As Object, e As EventArgs) Handles RibbonButtonMGSupplier.Click
        My.Settings.MaterialGrouping = MaterialGroupingOption.BySupplier
    End Sub

    Private Sub RibbonButtonMGStatus_Click(sender As Object, e As EventArgs) Handles RibbonButtonMGStatus.Click
        My.Settings.MaterialGrouping = MaterialGroupingOption.ByStatus
    End Sub

    Private Sub RibbonButtonPrint_Click(sender As Object, e As EventArgs) Handles RibbonButtonPrint.Click
        If _SelectedViewModelPrintable Is Nothing Then Exit Sub
        Try
            ' Prints the document at once without a print dialog.
            _SelectedViewModelPrintable.GetPrintDocument.Print()
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    Private Sub RibbonButtonPreview_Click(sender As Object, e As EventArgs) Handles RibbonButtonPreview.Click
        If _SelectedViewModelPrintable Is Nothing Then Exit Sub
        Try
            ' Modal preview of the same document that Print would send; the dialog is disposed
            ' afterwards.
            Using dlg = New AdvancedPrintPreviewDialog()
                dlg.Document = _SelectedViewModelPrintable.GetPrintDocument
                dlg.ShowDialog()
            End Using
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' While the remembered choice is User, a dialog asks, and any result but OK yields Cancel.
    ''' With RememberSelection ticked, the chosen value is stored, so later drops skip the dialog.
    ''' </summary>
    Private Function HandleDropOperation() As EnumMaterialDropOperation

        If _DropOperation = EnumMaterialDropOperation.User Then
            Using dlg = New MaterialDropOperationDialog()
                dlg.MaterialDropOperation = _DropOperation
                If dlg.ShowDialog <> DialogResult.OK Then
                    Return EnumMaterialDropOperation.Cancel
                End If
                If dlg.RememberSelection Then _DropOperation = dlg.MaterialDropOperation
                Return dlg.MaterialDropOperation
            End Using
        Else
            Return _DropOperation
        End If
    End Function
    ''' <summary>
    ''' Builds a detached row of the same table with each non-auto-increment column copied.
    ''' Auto-increment columns keep the values NewRow assigns, so the copy gets its own key. The row
    ''' is not added to the table here.
    ''' </summary>
    Private Function CloneRowWithoutPrimaryKey(Row As DataRow) As DataRow
        Dim NewRow = Row.Table.NewRow
        For Each col As DataColumn In Row.Table.Columns
            If col.AutoIncrement Then Continue For
            If Row(col.ColumnName) Is Nothing Then
                NewRow(col.ColumnName) = DBNull.Value
            Else
                NewRow(col.ColumnName) = Row(col.ColumnName)
            End If
        Next
        Return NewRow
    End Function

    ''' <summary>
    ''' Finds the node under the cursor, asks for move or copy, and requires both the target and the
    ''' dragged item to be backed by a DataRow. Move edits the dragged row in place, while Copy
    ''' edits a clone. Which foreign key is written depends on the pair of view model types.
    ''' </summary>
    Private Sub TreeView_DragDrop(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TreeView.DragDrop
        Try
            Dim Node = TreeView.GetNodeAt(TreeView.PointToClient(New Point(e.X, e.Y)))
            If Node Is Nothing Then Exit Sub
            ' The choice is asked before the rows are checked, so the dialog can appear for a drop
            ' that then changes nothing.
            Dim DropOperation As EnumMaterialDropOperation = HandleDropOperation()
            Dim TargetModel = TryCast(Node, TreeViewItemBase).ViewModel
            Dim TargetRow = TryCast(TargetModel.Model, DataRow)
            If TargetRow Is Nothing Then Exit Sub

            Dim SourceModel = _DragViewModel
            Dim SourceRow = TryCast(_DragViewModel.Model, DataRow)
            If SourceRow Is Nothing Then Exit Sub

            Dim NewRow As DataRow = Nothing
            If DropOperation = EnumMaterialDropOperation.Move Then
                NewRow = SourceRow
            ElseIf DropOperation = EnumMaterialDropOperation.Copy Then
                NewRow = CloneRowWithoutPrimaryKey(SourceRow)
            End If
            ' Cancel or User leaves NewRow as Nothing and ends the drop.
            If NewRow Is Nothing Then Exit Sub

            ' Material onto material type. Example: dropping a material on the type row with NO 7
            ' stores 7 in M_MATERIAL_TYPE_NO. A denied right leaves a moved row untouched and
            ' discards a clone.
            If TypeOf (TargetModel) Is MaterialTypeVM AndAlso TypeOf (SourceModel) Is MaterialVM Then
                If Not Globals.LoginManager.CheckUserRightWithDialog("MAT.EDIT_MATERIAL_TYPE") Then Exit Sub
                NewRow("M_MATERIAL_TYPE_NO") = CInt(TargetRow("NO"))
            End If

            ' Material type onto base material sets the type's M_MATERIAL_BASIC_NO to the target's
            ' NO.
            If TypeOf (TargetModel) Is BaseMaterialVM AndAlso TypeOf (SourceModel) Is MaterialTypeVM Then
                If Not Globals.LoginManager.CheckUserRightWithDialog("MAT.EDIT_MATERIAL_BASIC") Then Exit Sub
                NewRow("M_MATERIAL_BASIC_NO") = TargetRow("NO")
            End If

            ' Material onto supplier sets M_SUPPLIER_NO to the supplier's NO.
            If TypeOf (TargetModel) Is SupplierVM AndAlso TypeOf (SourceModel) Is MaterialVM Then
                If Not Globals.LoginManager.CheckUserRightWithDialog("MAT.EDIT_MATERIAL") Then Exit Sub
                NewRow("M_SUPPLIER_NO") = TargetRow("NO")
            End If

            ' Only a clone is added to its table; a moved row already belongs to it. A clone whose
            ' type pair matched none of the cases above is still added with unchanged values.
            If DropOperation = EnumMaterialDropOperation.Copy Then NewRow.Table.Rows.Add(NewRow)

        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    Private Sub TreeView_DragEnter(sender As System.Object, e As System.Windows.Forms.DragEventArgs) Handles TreeView.DragEnter
        ' Every effect is accepted on entry; DragOver narrows it for each node under the cursor.
        e.Effect = DragDropEffects.All
    End Sub

    ''' <summary>
    ''' A drop is shown only for material onto material type or supplier, and for material type onto
    ''' base material; every other pair, including any material target, shows no drop. The effect
    ''' shown is Copy even when the drop will move.
    ''' </summary>
    Private Sub TreeView_DragOver(sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TreeView.DragOver
        Dim Node = TreeView.GetNodeAt(TreeView.PointToClient(New Point(e.X, e.Y)))
        If Node IsNot Nothing Then
            Dim TargetModel = TryCast(Node, TreeViewItemBase).ViewModel

            Dim SourceModel = _DragViewModel

            e.Effect = DragDropEffects.None
            If TypeOf (TargetModel) Is MaterialVM Then Return

            If TypeOf (TargetModel) Is MaterialTypeVM AndAlso TypeOf (SourceModel) Is MaterialVM Then
                e.Effect = DragDropEffects.Copy
            End If

            If TypeOf (TargetModel) Is BaseMaterialVM AndAlso TypeOf (SourceModel) Is MaterialTypeVM Then
                e.Effect = DragDropEffects.Copy
            End If

            If TypeOf (TargetModel) Is SupplierVM AndAlso TypeOf (SourceModel) Is MaterialVM Then
                e.Effect = DragDropEffects.Copy
            End If
        End If
    End Sub

    ''' <summary>
    ''' Stores the dragged node's view model for DragOver and DragDrop and starts a drag that
    ''' carries that view model. DoDragDrop blocks until the drop ends.
    ''' </summary>
    Private Sub TreeView_ItemDrag(sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles TreeView.ItemDrag
        Dim nodeitem = TryCast(e.Item, TreeViewItemBase)
        If nodeitem IsNot Nothing Then
            _DragViewModel = nodeitem.ViewModel
            TreeView.DoDragDrop(nodeitem.ViewModel, DragDropEffects.All)
        End If
    End Sub
End Class
