Imports System.Reflection
Imports BatchXpert_Report_Creation_Helper
Imports SeldaRio.BatchXpert.DataBase

''' <summary>
''' xUnit creates a single BatchConfigFixture, before the first test, for every class in the
''' "BatchConfig" collection.
''' </summary>
<CollectionDefinition("BatchConfig")>
Public Class BatchConfigCollection
    Implements ICollectionFixture(Of BatchConfigFixture)
End Class

''' <summary>
''' The dialogs' jobs as an author uses them: choosing a report function and its arguments, the value pickers, and the
''' script editor's syntax check.
''' </summary>
<Collection("BatchConfig")>
Public Class ReportCreationHelperTests

    ''' <summary>
    ''' The fixture is taken only so it exists first. Its setup assigns the BatchConfig on
    ''' ReportSelectionData that the editors' pickers read.
    ''' </summary>
    Public Sub New(fixture As BatchConfigFixture)
    End Sub

    Private Shared Function Find(Of T As Control)(parent As Control, name As String) As T
        ' Indexing (0) throws IndexOutOfRangeException when no control has the name. CType fails
        ' if the control is of another type.
        Return CType(parent.Controls.Find(name, True)(0), T)
    End Function

    Private Shared Sub Choose(editor As ReportParameterEditor, itemText As String)
        Dim combo = Find(Of ComboBox)(editor, "ComboBoxParameterValue")
        ' Items are matched by their displayed text, which has the form "number: text". First
        ' throws if no item matches.
        combo.SelectedItem = combo.Items.Cast(Of Object)().First(Function(i) i.ToString() = itemText)
    End Sub

    <Fact>
    Public Sub TokenBuilder_ChoosingClassAndPhaseGivesTheToken()
        Dim editor As New ReportMethodEditor
        ' Setting Method fills PanelParameters with one ReportParameterEditor per parameter of
        ' PhaseEvent.
        editor.Method = GetType(BatchSumReader).GetMethod("PhaseEvent")
        Dim parameterEditors = Find(Of Panel)(editor, "PanelParameters").Controls.OfType(Of ReportParameterEditor)().ToList()

        ' The class is chosen first, because the phase list depends on it. Class 2 has phases 1
        ' "Heat" and 2 "Rest" in the fixture.
        Choose(parameterEditors.Single(Function(p) p.Parameter.Name = "ClassNo"), "2: Mash tun")
        ' The phase list follows the chosen class.
        Choose(parameterEditors.Single(Function(p) p.Parameter.Name = "PhaseNo"), "1: Heat")

        ' The token is the method name followed by the chosen numbers in parameter order: class 2,
        ' then phase 1.
        Assert.Equal("<%PhaseEvent(2,1)%>", Find(Of TextBox)(editor, "TextBoxCommand").Text)
    End Sub

    <Fact>
    Public Sub TokenBuilder_IgnoresAStepNumberBeyondTheIntegerRange()
        Dim editor As New ReportMethodEditor
        editor.Method = GetType(BatchSumReader).GetMethod("StepEvent")
        Dim stepEditor = Find(Of Panel)(editor, "PanelParameters").Controls.OfType(Of ReportParameterEditor)().Single(Function(p) p.Parameter.Name = "StepNo")
        Dim stepText = Find(Of TextBox)(stepEditor, "TextBoxParameterValue")

        stepText.Text = "7"
        ' 99999999999 is larger than Int32.MaxValue (2147483647). The command keeps the earlier 7,
        ' and the other two arguments stay 0.
        stepText.Text = "99999999999"

        Assert.Equal("<%StepEvent(0,7,0)%>", Find(Of TextBox)(editor, "TextBoxCommand").Text)
    End Sub

    <Fact>
    Public Sub RecipeSections_OfferTheRecipeLevelsThatEncloseThem()
        ' The result maps a section filter to the Parent types of the functions it offers.
        Dim levels = Function(section As ReportingFunctionDescriptionProvider.BxReportFunctionFilter) ReportingFunctionDescriptionProvider.GetBatchXpertFunction(section).Select(Function(f) f.Parent).ToList()

        Assert.Contains(GetType(BatchConfiguration.Recipe), levels(ReportingFunctionDescriptionProvider.BxReportFunctionFilter.Recipe_RecipeClassHeader))
        Dim setpoint = levels(ReportingFunctionDescriptionProvider.BxReportFunctionFilter.Recipe_Setpoint)
        Assert.Contains(GetType(BatchConfiguration.RecipeParameter), setpoint)
        ' The setpoint section offers recipe parameters but not BatchReport.UnitParameter.
        Assert.DoesNotContain(GetType(BatchReport.UnitParameter), setpoint)
    End Sub

    ''' <summary>
    ''' This method only supplies an Integer parameter named UnitNo. The test shows that such a
    ''' parameter gets the unit picker.
    ''' </summary>
    Private Sub UnitSample(UnitNo As Integer)
    End Sub

    <Fact>
    Public Sub UnitPicker_ListsTheUnitsOfEveryPlc()
        Dim editor As New ReportParameterEditor
        ' NonPublic Or Instance is needed because UnitSample is a private instance method.
        editor.Parameter = GetType(ReportCreationHelperTests).GetMethod("UnitSample", BindingFlags.NonPublic Or BindingFlags.Instance).GetParameters()(0)

        Dim combo = Find(Of ComboBox)(editor, "ComboBoxParameterValue")
        Assert.True(editor.Enabled)
        ' The fixture's single unit, NO 3 on PLC 1, is the only entry.
        Assert.Equal({"3: Mash tun 1"}, combo.Items.Cast(Of Object)().Select(Function(i) i.ToString()))
    End Sub

    ''' <summary>
    ''' Clicks "Check Syntax" and returns the text of the message box it shows (read from Mono's message box form).
    ''' </summary>
    Private Shared Function CheckSyntax(script As String) As String
        Dim editor As New ReportingScriptEditor
        Find(Of ReportingScriptTextBox)(editor, "ReportingScriptTextBox").Text = script
        Dim message As String = Nothing
        ' The message box's modal loop lets this 100 ms timer tick. Forms without a msgbox_text
        ' field are skipped, and the first form that has it supplies the text and is closed.
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                       Dim field = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                                       If field IsNot Nothing Then
                                           message = CStr(field.GetValue(f))
                                           f.Close()
                                       End If
                                   Next
                               End Sub
        timer.Start()
        ' PerformClick returns only after the box is closed. The result stays Nothing if no box
        ' appeared.
        Find(Of ToolStrip)(editor, "ToolStripMain").Items("ToolStripButtonCheck").PerformClick()
        timer.Stop()
        Return message
    End Function

    <Fact>
    Public Sub SyntaxCheck_AcceptsAValidScriptAndReportsAnInvalidOne()
        Assert.Equal("Syntax ok", CheckSyntax("Round(TotalTimeOfUnit(1).TotalMinutes * 2, 1) + Prid"))
        ' The closing parenthesis is missing. The test only requires that some message other than
        ' "Syntax ok" is shown.
        Dim message = CheckSyntax("Round(Prid * 2, 1")
        Assert.NotNull(message)
        Assert.NotEqual("Syntax ok", message)
    End Sub
End Class
