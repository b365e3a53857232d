Imports SeldaRio.BatchXpert.Environment

''' <summary>
''' Start page: the program, the installed version and the installation folder.
''' </summary>
Public Class HomeApplet
    Inherits Core.ManagementAppletBase

    Private LabelInfo As New Label With {.Dock = DockStyle.Fill, .Padding = New Padding(8)}

    Public Sub New()
        Me.Size = New Size(467, 120)
        Me.Controls.Add(LabelInfo)
    End Sub

    Public Overrides Sub ToolActivate()
        MyBase.ToolActivate()
        LabelInfo.Text = String.Format("{0}{1}{1}Version {2}{1}{3}", My.Application.Info.AssemblyName, vbCrLf, BxInstallation.GetBatchXpertVersion, BxInstallation.GetBatchXpertPath)
    End Sub

End Class
