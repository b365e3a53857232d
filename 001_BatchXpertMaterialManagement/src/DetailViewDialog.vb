''' <summary>
''' Hosts the control returned by a view model's GetDetailView in a panel, docked to fill it.
''' Setting the ViewModel property or using the constructor replaces the hosted view. The OK and
''' Cancel buttons set the matching DialogResult and close the dialog.
''' </summary>
Public Class DetailViewDialog

#Region "Fields"
    Private _ViewModel As ViewModelBase
#End Region

#Region "Properties"
    Public Property ViewModel() As ViewModelBase
        Get
            Return _ViewModel
        End Get
        Set(value As ViewModelBase)
            Me._ViewModel = value
            Me.Init(_ViewModel)
        End Set
    End Property

#End Region

#Region "Constructor"
    Public Sub New()
        Me.InitializeComponent()
    End Sub

    Public Sub New(vM As ViewModelBase)
        Me.New()
        Me.Init(vM)
    End Sub
#End Region

#Region "Methods"
    ''' <summary>
    ''' Clearing first keeps exactly one detail view in the panel when the view model is replaced.
    ''' </summary>
    Private Sub Init(vM As ViewModelBase)
        Me._ViewModel = vM
        Me.PanelDetailView.Controls.Clear()
        Dim DV As Control = vM.GetDetailView()
        Me.PanelDetailView.Controls.Add(DV)
        DV.Visible = True
        DV.Dock = DockStyle.Fill
    End Sub
#End Region

    Private Sub ButtonCancel_Click(sender As System.Object, e As System.EventArgs) Handles ButtonCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub ButtonOK_Click(sender As System.Object, e As System.EventArgs) Handles ButtonOK.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
End Class
