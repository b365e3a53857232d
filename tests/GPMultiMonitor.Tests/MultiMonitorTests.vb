Imports System.IO
Imports System.Threading
Imports GP_MultiMonitor
Imports Velvibex.GaldaTia.GpClientIntf
Imports Velvibex.GaldaTia.Types

''' <summary>
''' All tests share one runtime process and data folder. The module's Settings.xml sits under
''' DataFolder\MultiMon, so each test writes or removes it first.
''' </summary>
Public Class MultiMonitorTests
    Implements IClassFixture(Of GaldaTiaStandInFixture)

    Private ReadOnly _GaldaTia As GaldaTiaStandInFixture

    Public Sub New(galdaTia As GaldaTiaStandInFixture)
        _GaldaTia = galdaTia
    End Sub

    ''' <summary>
    ''' Controls.Find with True also searches nested containers. Index 0 throws when no control has
    ''' that name.
    ''' </summary>
    Private Shared Function Control(Of T As Control)(dialog As Form, name As String) As T
        Return CType(dialog.Controls.Find(name, True)(0), T)
    End Function

    <Fact>
    Public Sub ConfigurationIsSavedToSettingsXmlAndReloaded()
        ' Removes a Settings.xml left by another test so the editor starts without a saved file.
        ' The HMI1 and HMI2 choices come from the project's modules.
        File.Delete(Path.Combine(_GaldaTia.DataFolder, "MultiMon", "Settings.xml"))
        Dim editor As New ConfigDialog
        editor.Show()
        Application.DoEvents()
        Dim primary = Control(Of ComboBox)(editor, "ComboBoxPrimScreen")
        primary.SelectedItem = "HMI1"
        Control(Of ComboBox)(editor, "ComboBoxSecScreen").SelectedItem = "HMI2"
        Control(Of CheckBox)(editor, "CheckBoxSync").Checked = True
        Control(Of Button)(editor, "ButtonSave").PerformClick()
        editor.Close()

        ' Reads the file with the typed dataset to check what Save wrote, independently of the
        ' dialog.
        Dim saved As New MultiMonitorSettings
        saved.ReadXml(Path.Combine(_GaldaTia.DataFolder, "MultiMon", "Settings.xml"))
        Assert.Equal("HMI2", saved.MultiMonitor.First.SecMonitor)

        Dim reopened As New ConfigDialog
        reopened.Show()
        Application.DoEvents()
        Assert.Equal("HMI1", Control(Of ComboBox)(reopened, "ComboBoxPrimScreen").SelectedItem)
        Assert.Equal("HMI2", Control(Of ComboBox)(reopened, "ComboBoxSecScreen").SelectedItem)
        Assert.True(Control(Of CheckBox)(reopened, "CheckBoxSync").Checked)
        ' HMI startup was never checked in the first dialog, so it must load as unchecked.
        Assert.False(Control(Of CheckBox)(reopened, "CheckBoxHMIStartup").Checked)
        reopened.Close()
    End Sub

    <Fact>
    Public Sub AnUnreadableSettingsFileClosesTheEditorInsteadOfOfferingDefaults()
        Directory.CreateDirectory(Path.Combine(_GaldaTia.DataFolder, "MultiMon"))
        ' The XML is cut off with its elements left unclosed, so reading it fails.
        File.WriteAllText(Path.Combine(_GaldaTia.DataFolder, "MultiMon", "Settings.xml"), "<MultiMonitorSettings><MultiMonitor>")
        Dim editor As New ConfigDialog
        editor.Show()
        Application.DoEvents()
        Assert.False(editor.Visible)
        editor.Dispose()
    End Sub

    <Fact>
    Public Sub RuntimeModeCopiesTheNewerVisuGpAndStartsThePrimaryHmi()
        ' Writes the settings directly, with sync and HMI startup on, HMI1 as primary and HMI2 as
        ' secondary.
        Dim settings As New MultiMonitorSettings
        Dim row = settings.MultiMonitor.NewMultiMonitorRow
        row.Syncronize = True
        row.HandleHMIStartup = True
        row.PrimMonitor = "HMI1"
        row.SecMonitor = "HMI2"
        settings.MultiMonitor.AddMultiMonitorRow(row)
        Directory.CreateDirectory(Path.Combine(_GaldaTia.DataFolder, "MultiMon"))
        settings.WriteXml(Path.Combine(_GaldaTia.DataFolder, "MultiMon", "Settings.xml"))
        Dim older As String = Path.Combine(_GaldaTia.DataFolder, "Visu1", "Visu.gp")
        Dim newer As String = Path.Combine(_GaldaTia.DataFolder, "Visu2", "Visu.gp")
        Directory.CreateDirectory(Path.GetDirectoryName(older))
        Directory.CreateDirectory(Path.GetDirectoryName(newer))
        File.WriteAllText(older, "old project")
        ' Visu1's copy is dated an hour back, which makes Visu2's copy the newer one. The program
        ' must copy Visu2's copy over Visu1's.
        File.SetLastWriteTimeUtc(older, DateTime.UtcNow.AddHours(-1))
        File.WriteAllText(newer, "new project")

        ' The SCADA side watches the command variable that starts modules.
        Dim scada As New ApplicationIntf
        ' A second client, named Scada, subscribes to $SystemCommands:ActivateModule. The primary
        ' HMI's start shows up as that variable becoming "HMI1".
        scada.ConnectToGp("/N=Scada")
        Dim commands As New ItemGroup With {.GroupName = "$SystemCommands"}
        Dim activate As New ValueItem With {.ItemName = "ActivateModule"}
        commands.Items.Add(activate)
        scada.Groups.Add(commands)
        activate.Mode = ItemMode.Update

        Dim program = GaldaTiaStandInFixture.StartProgram(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "GP MultiMonitor.exe"), "/a /N=MultiMon")
        Try
            Dim deadline As DateTime = DateTime.Now.AddSeconds(30)
            ' Polls for both results for up to 30 s. The asserts that follow report whichever one
            ' is missing.
            While (File.ReadAllText(older) <> "new project" OrElse Not Object.Equals(activate.Value, "HMI1")) AndAlso DateTime.Now < deadline
                Thread.Sleep(100)
            End While
            Assert.Equal("new project", File.ReadAllText(older))
            Assert.Equal("HMI1", activate.Value)
        Finally
            ' The program is killed and the client disconnected even when an assert fails.
            If Not program.HasExited Then program.Kill()
            scada.DisconnectFromGp()
        End Try
    End Sub
End Class
