Public MustInherit Class WizzardViewContainer
    Inherits UserControl

    ''' <summary>
    ''' WithEvents wires the Handles clause below.
    ''' </summary>
    Private WithEvents _WizzardPageManager As New WizzardPageManager()

    Public ReadOnly Property WizzardPageManager As WizzardPageManager
        Get
            Return _WizzardPageManager
        End Get
    End Property

    Private Sub _WizzardPageManager_CurrentPageChanged(sender As System.Object, e As System.EventArgs) Handles _WizzardPageManager.CurrentPageChanged
        ' Removes the old page before adding the new one.
        Me.Controls.Clear() 'Needed for Other WizzardPageViews whitch add other Components to the container after InitializeComponent is run
        If Me.WizzardPageManager.CurrentPage Is Nothing Then Return
        Me.Controls.Add(Me.WizzardPageManager.CurrentPage())
        ' Makes the page fill the container.
        Me.WizzardPageManager.CurrentPage.Dock = DockStyle.Fill
        Me.WizzardPageManager.CurrentPage.Visible = True
    End Sub

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

    End Sub
End Class
