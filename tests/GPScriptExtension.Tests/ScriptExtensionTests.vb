Imports System.Threading
Imports GP_Script_Extension
Imports Velvibex.GaldaTia.GpClientIntf
Imports Velvibex.GaldaTia.Types

Public Class ScriptExtensionTests
    Implements IClassFixture(Of StandInsFixture)

    ''' <summary>
    ''' The fixture is taken only so xUnit starts it for this class. Nothing from it is kept.
    ''' </summary>
    Public Sub New(standIns As StandInsFixture)
    End Sub

    Private Shared Function Control(Of T As Control)(form As Form, name As String) As T
        Return CType(form.Controls.Find(name, True)(0), T)
    End Function

    ''' <summary>Runs the window's message loop until the condition holds (at most 20 s).</summary>
    Private Shared Sub WaitFor(condition As Func(Of Boolean))
        ' Pumping messages lets the form's handlers run while waiting. Reaching the deadline only
        ' ends the wait, and the caller's asserts then fail.
        Dim deadline As DateTime = DateTime.Now.AddSeconds(20)
        While Not condition() AndAlso DateTime.Now < deadline
            Application.DoEvents()
            Thread.Sleep(50)
        End While
    End Sub

    ''' <summary>
    ''' Runs the command typed in the module's window, lets pick choose in the dialog it opens (on the dialog's thread)
    ''' and returns the value the module then writes to the SCADA variable Plant:&lt;variable&gt; (0 before).
    ''' </summary>
    Private Shared Function RunSelection(Of T As Form)(command As String, variable As String, pick As Action(Of T)) As Object
        ' Each call connects its own client and subscribes to Plant:<variable>. It waits for the
        ' first value so the subscription is live before the command runs.
        Dim scada As New ApplicationIntf
        scada.ConnectToGp("/N=Scada")
        Dim plant As New ItemGroup With {.GroupName = "Plant"}
        Dim target As New ValueItem With {.ItemName = variable}
        plant.Items.Add(target)
        scada.Groups.Add(plant)
        target.Mode = ItemMode.Update
        Dim main As New Main
        main.Show()
        WaitFor(Function() target.Value IsNot Nothing)
        Control(Of TextBox)(main, "TextBoxRunCmd").Text = command
        Control(Of Button)(main, "ButtonRun").PerformClick()
        Dim dialog As T = Nothing
        WaitFor(Function()
                    dialog = Application.OpenForms.OfType(Of T)().FirstOrDefault()
                    Return dialog IsNot Nothing AndAlso dialog.IsHandleCreated
                End Function)
        ' Invoke runs pick on the dialog's own thread and blocks until pick returns.
        dialog.Invoke(Sub() pick(dialog))
        ' The value before the pick is 0, so any other value means the module has written the
        ' choice.
        WaitFor(Function() Not Equals(target.Value, 0))
        ' Assigning to the function name sets the return value and still lets the cleanup below
        ' run.
        RunSelection = target.Value
        main.Close()
        scada.DisconnectFromGp()
    End Function

    <Fact>
    Public Sub MaterialSelectionWritesThePickedMaterial()
        Assert.Equal(2, RunSelection(Of SeldaRio.BatchXpert.Forms.MaterialConfiguration.MaterialTreeSelectionDialog)("ShowMaterialSelection(1, ""Plant:Material"")", "Material",
            Sub(dialog)
                Dim tree = dialog.Controls.OfType(Of TreeView)().Single()
                ' Picks the root node's first child's second child.
                tree.SelectedNode = tree.Nodes(0).Nodes(0).Nodes(1)   ' Grain / Flour / 2 Flour B
                dialog.AcceptButton.PerformClick()
            End Sub))
    End Sub

    <Fact>
    Public Sub ProgramSelectionShowsRecipesWithoutDatesAndWritesThePickedProgram()
        ' The dialog must list the recipes Bread and Cake in its second column. With no date on
        ' the chosen recipe, TextBoxChanged holds only ": ". Choosing Cake must write 8.
        Assert.Equal(8, RunSelection(Of ProgramSelectionDialog)("ShowProgramSelection(1, 2, ""Plant:Program"")", "Program",
            Sub(dialog)
                Dim list = Control(Of ListView)(dialog, "ListView")
                Assert.Equal({"Bread", "Cake"}, list.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(1).Text))
                list.Items(1).Selected = True
                Assert.Equal(": ", Control(Of TextBox)(dialog, "TextBoxChanged").Text)
                Control(Of Button)(dialog, "ButtonOK").PerformClick()
            End Sub))
    End Sub

    <Fact>
    Public Sub EnumerationSelectionWrittenToExecuteWritesTheChosenValue()
        Dim scada As New ApplicationIntf
        scada.ConnectToGp("/N=Scada")
        Dim plant As New ItemGroup With {.GroupName = "Plant"}
        Dim colour As New ValueItem With {.ItemName = "Colour"}
        plant.Items.Add(colour)
        Dim extension As New ItemGroup With {.GroupName = "$ScriptExtension"}
        Dim execute As New ValueItem With {.ItemName = "Execute"}
        Dim alive As New ValueItem With {.ItemName = "Alive"}
        extension.Items.Add(execute)
        extension.Items.Add(alive)
        scada.Groups.Add(plant)
        scada.Groups.Add(extension)
        colour.Mode = ItemMode.Update
        execute.Mode = ItemMode.Update
        alive.Mode = ItemMode.Update

        Dim main As New Main
        main.Show()
        ' A value on Alive shows that the module is connected before Execute is written.
        WaitFor(Function() alive.Value IsNot Nothing)
        Assert.NotNull(alive.Value)

        ' Writing a command to $ScriptExtension:Execute runs it without typing. The module must
        ' then show it in TextBoxLastCmd and reset Execute to "".
        execute.Value = "ShowEnumerationSelection(5, ""Plant:Colour"")"
        Dim dialog As EnumerationSelectionDialog = Nothing
        WaitFor(Function()
                    dialog = Application.OpenForms.OfType(Of EnumerationSelectionDialog)().FirstOrDefault()
                    Return dialog IsNot Nothing AndAlso dialog.IsHandleCreated
                End Function)
        WaitFor(Function() Control(Of TextBox)(main, "TextBoxLastCmd").Text <> "")
        Assert.Equal("ShowEnumerationSelection(5, ""Plant:Colour"")", Control(Of TextBox)(main, "TextBoxLastCmd").Text)
        WaitFor(Function() Equals(execute.Value, ""))
        Assert.Equal("", execute.Value)
        dialog.Invoke(Sub()
                          Dim list = Control(Of ListView)(dialog, "ListView")
                          Assert.Equal({"Red", "Green", "Blue"}, list.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(1).Text))
                          ' The dialog opens with 1.0 selected. Picking the second row, Green,
                          ' must write 2 to Plant:Colour.
                          Assert.Equal(1.0F, dialog.SelectedValue)
                          list.Items(1).Selected = True
                          Control(Of Button)(dialog, "ButtonOK").PerformClick()
                      End Sub)
        WaitFor(Function() Equals(colour.Value, 2))
        Assert.Equal(2, colour.Value)
        main.Close()
        scada.DisconnectFromGp()
    End Sub

    <Fact>
    Public Sub TypedCommandThatFailsIsShownAsFailed()
        Dim main As New Main
        main.Show()
        Application.DoEvents()
        Control(Of TextBox)(main, "TextBoxRunCmd").Text = "NoSuchFunction(1)"
        Control(Of Button)(main, "ButtonRun").PerformClick()
        WaitFor(Function() Control(Of TextBox)(main, "TextBoxLastError").Text <> "")
        Assert.Equal("NoSuchFunction(1)", Control(Of TextBox)(main, "TextBoxLastError").Text)
        Assert.Equal("NoSuchFunction(1)", Control(Of TextBox)(main, "TextBoxLastCmd").Text)
        main.Close()
    End Sub
End Class
