' Base control for report views. It holds the selected batch and exposes overridable hooks for
' activating, deactivating, saving, previewing, refreshing and saving settings. Here the
' capability flags are False and the unimplemented actions throw, so derived views override the
' ones they support. It also keeps a cross-reference context menu that hides the entry for the
' view's own ribbon tab, and it provides shared error handling that logs an error and then shows
' it.
Imports SeldaRio.Forms
Imports System.Windows.Forms
Imports SeldaRio.BatchXpert
Imports SeldaRio.BatchXpert.Reporting
Imports SeldaRio.BatchXpert.DataBase.BatchReport
Imports SeldaRio.Logging
Public Class ReportViewBase

    Private _SelectedBatch As DataBase.BatchReport.Batch
    Private _CrossReferenceContextMenu As ContextMenuStrip
    Private ReadOnly _Log As New Logger(Me.GetType.Name)
    Public Overridable Property SelectedBatch As DataBase.BatchReport.Batch
        Get
            Return _SelectedBatch
        End Get
        Set(ByVal value As DataBase.BatchReport.Batch)
            _SelectedBatch = value
        End Set
    End Property


    Public Property CrossReferenceContextMenu() As ContextMenuStrip
        Get
            Return _CrossReferenceContextMenu
        End Get
        Set(ByVal value As ContextMenuStrip)
            ' The handler is detached from the old menu before the swap, so the old menu no longer
            ' calls into this view and reassigning the same menu doesn't attach the handler twice.
            If (_CrossReferenceContextMenu IsNot Nothing) Then RemoveHandler _CrossReferenceContextMenu.Opened, AddressOf CrossReferenceContextMenu_Opened
            _CrossReferenceContextMenu = value
            If (_CrossReferenceContextMenu) IsNot Nothing Then AddHandler _CrossReferenceContextMenu.Opened, AddressOf CrossReferenceContextMenu_Opened
        End Set
    End Property

    Private Sub CrossReferenceContextMenu_Opened(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Items without a Tag are left untouched. Tagged items must hold a RibbonTab, whose Value
        ' is compared with this view's ReportTab so the menu never offers the current report.
        For Each _item As ToolStripItem In _CrossReferenceContextMenu.Items
            If (_item.Tag IsNot Nothing) Then
                If (CType(_item.Tag, RibbonTab).Value = ReportTab.Value) Then
                    _item.Visible = False
                Else
                    _item.Visible = True
                End If
            End If
        Next
    End Sub

    Public Overridable Sub Activate()

    End Sub

    Public Overridable Sub Deactivate()

    End Sub

    ''' <summary>
    ''' The base Save and PrintPreview throw NotImplementedException, so a view reporting True here
    ''' must override them.
    ''' </summary>
    Public Overridable ReadOnly Property CanPrint As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overridable Sub Save()
        Throw New NotImplementedException
    End Sub

    Public Overridable Sub PrintPreview()
        Throw New NotImplementedException
    End Sub

    ''' <summary>
    ''' The base RefreshData throws, so a view returning True here must override it.
    ''' </summary>
    Public Overridable ReadOnly Property CanRefresh As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overridable Sub RefreshData()
        Throw New NotImplementedException
    End Sub

    ''' <summary>
    ''' The base getter throws, so opening the cross-reference menu fails for any view that doesn't
    ''' override this property.
    ''' </summary>
    Friend Overridable ReadOnly Property ReportTab As Windows.Forms.RibbonTab
        Get
            Throw New NotImplementedException
        End Get
    End Property

    Public Overridable Sub SaveSettings()

    End Sub

    ''' <summary>
    ''' The logger is named after the runtime type, so derived views log under their own class name.
    ''' </summary>
    Protected ReadOnly Property Log As Logger
        Get
            Return _Log
        End Get
    End Property

    ''' <summary>
    ''' The error is logged before the modal dialog blocks, so it is recorded even if the user
    ''' leaves the dialog open.
    ''' </summary>
    Protected Sub ErrorHandler(ByVal ex As Exception)
        Log.Error(ex)
        Using _msg As New ExceptionDialog(ex)
            _msg.ShowDialog()
        End Using
    End Sub

    Protected Sub ErrorHandler(ByVal ex As Exception, ByVal Message As String)
        Log.Error(ex)
        Using _msg As New ExceptionDialog(ex, Message)
            _msg.ShowDialog()
        End Using
    End Sub
End Class
