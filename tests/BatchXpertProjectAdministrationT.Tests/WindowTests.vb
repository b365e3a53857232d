Imports System.IO
Imports System.IO.Compression
Imports System.Reflection
Imports System.Windows.Forms
Imports BatchXpert_Project_Administration_Tool
Imports SeldaRio.Forms

''' <summary>The wizard and the advanced view, each making a backup of the databases.</summary>
<Collection("Project")>
Public Class WindowTests
    ''' <summary>
    ''' The same fixture instance serves both tests, so they share the databases and Folder. Each
    ''' test writes its backup under its own file name in out.
    ''' </summary>
    Private ReadOnly _Project As ProjectFixture

    Public Sub New(project As ProjectFixture)
        _Project = project
    End Sub

    <Fact>
    Public Sub WizardMakesADatabaseBackup()
        ' A file stands where the first backup's folder would be, so that backup can't be written.
        Dim failing As String = Path.Combine(_Project.Project, "Notes.txt", "Wizard.bxbak")
        Dim backup As String = Path.Combine(_Project.Folder, "out", "Wizard.bxbak")
        Using wizard As New WizzardMain()
            wizard.Show()
            ' The container is fetched before any click, so its page manager can still be read
            ' after the wizard hides and shows again. Single throws unless exactly one descendant
            ' has the name.
            Dim container = CType(wizard.Controls.Find("ProjectBackupWizzard1", True).Single(), ProjectBackupWizzard)
            ' ButtonBackup and then Button2 lead to the page that holds FileNameSelectionTextBox.
            Click(wizard, "ButtonBackup")
            Click(wizard, "Button2")
            Dim fileName = CType(wizard.Controls.Find("FileNameSelectionTextBox", True).Single(), FileNameSelectionTextBox)
            fileName.FileNameString = failing
            Dim errorShown As Boolean = False
            ' A WinForms Timer ticks on the UI thread only while messages are pumped, either by
            ' WaitFor's DoEvents or by a modal dialog's own loop. Each tick closes any open
            ' ExceptionDialog and records that one appeared.
            Dim closeError As New Timer With {.Interval = 200}
            AddHandler closeError.Tick, Sub()
                                            ' ToList copies OpenForms first, because closing a
                                            ' dialog changes that collection while it is being
                                            ' enumerated.
                                            For Each dialog In Application.OpenForms.OfType(Of ExceptionDialog)().ToList()
                                                errorShown = True
                                                dialog.Close()
                                            Next
                                        End Sub
            closeError.Start()
            Click(wizard, "ButtonNext")
            ' Both conditions must hold: the error was seen, and the wizard is visible again after
            ' the failed attempt. Otherwise WaitFor throws after 60 s.
            WaitFor(Function() errorShown AndAlso wizard.Visible)
            closeError.Stop()
            ' A failed backup keeps the wizard on its file page.
            Assert.IsType(Of BackupSelectFile)(container.WizzardPageManager.CurrentPage)
            fileName.FileNameString = backup
            Click(wizard, "ButtonNext")
            ' The wizard hides while the backup runs and comes back on its start page.
            WaitFor(Function() wizard.Visible AndAlso TypeOf container.WizzardPageManager.CurrentPage Is WelcomePage)
        End Using
        ' The archive is checked after the wizard is disposed. The backup file stays on disk.
        AssertHoldsTheDatabases(backup)
    End Sub

    <Fact>
    Public Sub AdvancedViewMakesABackupOfANewDatabaseConfiguration()
        Dim backup As String = Path.Combine(_Project.Folder, "out", "Advanced.bxbak")
        Using advanced As New AdvancedMain()
            advanced.Show()
            Dim tool = advanced.Controls.Find("CreateBackupTool", True).Single()
            ' Ribbon items are read by property name through reflection, not found through
            ' Controls.
            RibbonItem(tool, "RibbonButtonNewDatabaseConfig").PerformClick()
            ' The save dialog offers the configuration's file name; accept it.
            Globals.BackupProject.Filename = backup
            ' If the Create Backup click opens a modal save dialog, that dialog's loop runs this
            ' timer, which presses Save on it every 500 ms.
            Dim accept As New Timer With {.Interval = 500}
            AddHandler accept.Tick, Sub() AcceptFileDialog(advanced)
            accept.Start()
            RibbonItem(tool, "RibbonButtonCreateBackup").PerformClick()
            ' The timer stops as soon as the click returns, so it cannot press Save on a later
            ' dialog.
            accept.Stop()
        End Using
        AssertHoldsTheDatabases(backup)
    End Sub

    Private Shared Sub AssertHoldsTheDatabases(backup As String)
        ' The backup is read as a zip archive. GetEntry returns Nothing for a missing entry, and
        ' entry names use forward slashes.
        Using archive As ZipArchive = ZipFile.OpenRead(backup)
            Assert.NotNull(archive.GetEntry("01 DB/BDE.bak"))
            Assert.NotNull(archive.GetEntry("01 DB/BatchConfig.bak"))
        End Using
    End Sub

    Private Shared Sub Click(form As Form, name As String)
        CType(form.Controls.Find(name, True).Single(), Button).PerformClick()
        ' DoEvents handles the messages the click queued, such as page changes, before the next
        ' control lookup.
        Application.DoEvents()
    End Sub

    Private Shared Function RibbonItem(owner As Control, name As String) As RibbonItem
        ' GetProperty matches public or non-public instance properties on the runtime type. An
        ' unknown name returns Nothing, so the GetValue call fails with NullReferenceException.
        Return CType(owner.GetType().GetProperty(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(owner), RibbonItem)
    End Function

    ''' <summary>Presses Save on the file dialog that is open over the form.</summary>
    Private Shared Sub AcceptFileDialog(owner As Form)
        For Each dialog As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If dialog Is owner Then Continue For
            ' Mnemonic ampersands are removed, so "&Save" matches. Every other open form that has
            ' a Save button is clicked.
            Dim save = FindAll(dialog).OfType(Of Button)().FirstOrDefault(Function(b) b.Text.Replace("&", "") = "Save")
            If save IsNot Nothing Then save.PerformClick()
        Next
    End Sub

    ''' <summary>
    ''' Descendants come out depth-first, each child before its own children.
    ''' </summary>
    Private Shared Iterator Function FindAll(parent As Control) As IEnumerable(Of Control)
        For Each child As Control In parent.Controls
            Yield child
            For Each grandChild In FindAll(child)
                Yield grandChild
            Next
        Next
    End Function

    Private Shared Sub WaitFor(condition As Func(Of Boolean))
        Dim until As DateTime = DateTime.Now.AddSeconds(60)
        ' The condition is checked every 20 ms, with DoEvents letting timers, clicks and page
        ' changes run in between.
        While Not condition()
            If DateTime.Now > until Then Throw New TimeoutException()
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
    End Sub
End Class
