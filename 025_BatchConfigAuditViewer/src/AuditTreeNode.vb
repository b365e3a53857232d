' Shows one audit header as a tree node whose text and icon come from its view model, with child
' nodes for the audit date and for each changed column. The node is built in the constructor and
' rebuilt whenever the view model raises HistoricDataLoaded, so a name that is filled in later
' replaces the first text.
Imports SeldaRio.BatchXpert.DataBase
Imports SeldaRio.BatchXpert
Imports System.Data.SqlClient

Public Class AuditTreeNode
    Inherits TreeNode

    Private _AuditVM As AuditViewModelBase
    Public ReadOnly Property AuditVM() As AuditViewModelBase
        Get
            Return _AuditVM
        End Get
    End Property

    Public Sub New(ByVal AuditHeader As AuditViewModelBase)
        _AuditVM = AuditHeader
        RefreshNode()
        ' If the node is already in a TreeView, BeginInvoke queues the rebuild on the thread that
        ' owns that control. A node not yet attached has no control to marshal to, so it is
        ' rebuilt directly.
        AddHandler AuditVM.HistoricDataLoaded, Sub(sender As Object, e As EventArgs)
                                                   If Not TreeView Is Nothing Then
                                                       TreeView.BeginInvoke(New MethodInvoker(AddressOf RefreshNode))
                                                   Else
                                                       RefreshNode()
                                                   End If
                                               End Sub
    End Sub

    Private Sub RefreshNode()
        Text = AuditVM.Name
        Tag = AuditVM
        ImageKey = _AuditVM.GetAuditHeaderIconName()
        SelectedImageKey = ImageKey
        RefreshChildNodes()
    End Sub

    Private Sub RefreshChildNodes()

        ' Clearing first keeps repeated rebuilds from stacking duplicate children.
        Nodes.Clear()


        Dim DateNode As TreeNode = Nodes.Add(AuditVM.AuditHeader.AuditDate)
        DateNode.ImageKey = "Information"
        DateNode.SelectedImageKey = DateNode.ImageKey
        DateNode.Tag = AuditVM

        For Each AuditDetail As AuditDetail In AuditVM.AuditHeader.AuditDetails

            ' A detail changing a column from 5 to 7 reads "<friendly name>: 5 -> 7". The detail
            ' itself goes in Tag, while the date node carries the view model.
            Dim DetailCaption As String = String.Format("{0}: {1} -> {2}", AuditVM.GetFriedndlyFieldName(AuditVM.AuditHeader.TableName, AuditDetail.ColumnName), AuditDetail.OldValue, AuditDetail.NewValue)

            Dim DetailNode As TreeNode = Nodes.Add(DetailCaption)
            DetailNode.ImageKey = "Property"
            DetailNode.SelectedImageKey = DetailNode.ImageKey
            DetailNode.Tag = AuditDetail

        Next

    End Sub

End Class
