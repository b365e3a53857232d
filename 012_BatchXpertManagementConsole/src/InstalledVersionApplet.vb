Imports SeldaRio.BatchXpert.Environment

''' <summary>
''' The installed version: each program and library in the installation folder with its version.
''' </summary>
Public Class InstalledVersionApplet
    Inherits Core.ManagementAppletBase

    Private ListViewFiles As New ListView With {.Dock = DockStyle.Fill, .View = View.Details, .FullRowSelect = True}

    Public Sub New()
        Me.Size = New Size(467, 400)
        ListViewFiles.Columns.Add("File", 300)
        ListViewFiles.Columns.Add("Version", 140)
        Me.Controls.Add(ListViewFiles)
    End Sub

    Public Overrides Sub ToolActivate()
        MyBase.ToolActivate()
        ' The list is emptied first, so each activation rebuilds it from the folder instead of
        ' adding the same files again.
        ListViewFiles.Items.Clear()
        ' The list holds only files lying directly in the installation folder that end in .exe or
        ' .dll, in any letter case, sorted by their full path.
        For Each File In IO.Directory.GetFiles(BxInstallation.GetBatchXpertPath).Where(Function(f) f.EndsWith(".exe", StringComparison.OrdinalIgnoreCase) OrElse f.EndsWith(".dll", StringComparison.OrdinalIgnoreCase)).OrderBy(Function(f) f)
            Dim Version As String
            Try
                ' GetAssemblyName reads the assembly version of a .NET file without loading it
                ' into the process; a native program or library raises BadImageFormatException
                ' instead.
                Version = Reflection.AssemblyName.GetAssemblyName(File).Version.ToString
            Catch ex As BadImageFormatException
                ' A native file shows its Win32 file version, which is Nothing when the file has
                ' no version resource; any other exception is not caught here.
                Version = FileVersionInfo.GetVersionInfo(File).FileVersion
            End Try
            ListViewFiles.Items.Add(New ListViewItem({IO.Path.GetFileName(File), Version}))
        Next
    End Sub

End Class
