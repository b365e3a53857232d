' Provides a WinForms editor control whose toolbar menus insert operators, function calls and
' signatures into ReportingScriptTextBox, and whose check button test-parses the script. On load,
' the Functions drop-down is filled by reflecting over the public methods of several evaluation
' types, and the BatchXpert drop-down is filled from function descriptions for the current
' ReportFunctionContext. Changing that context rebuilds the BatchXpert menu and passes the new
' value to the text box. The check button parses the text with an ExpressionEvaluator that is
' loaded with mockup report objects, and it reports the outcome in a message box.
Imports SeldaRio.ExpressionEvaluation
Imports SeldaRio.ExpressionEvaluation.Extensions
Imports SeldaRio.BatchXpert.DataBase
Imports SeldaRio.BatchXpert.Reporting.Core.ReportBase

Public Class ReportingScriptEditor
    Inherits UserControl

    ''' <summary>
    ''' Load uses this BatchSummary default unless the property is set first.
    ''' </summary>
    Private _ReportFunctionContext As ReportingFunctionDescriptionProvider.BxReportFunctionFilter = ReportingFunctionDescriptionProvider.BxReportFunctionFilter.BatchSummary

    Public Property ReportFunctionContext As ReportingFunctionDescriptionProvider.BxReportFunctionFilter
        Get
            Return _ReportFunctionContext
        End Get
        Set(value As ReportingFunctionDescriptionProvider.BxReportFunctionFilter)
            _ReportFunctionContext = value
            ' InitBatchXpertFunctions clears the menu before rebuilding it, so setting the
            ' property before Load and again at Load does not duplicate entries.
            InitBatchXpertFunctions()
            ReportingScriptTextBox.ReportFunctionContext = value
        End Set
    End Property

    Private Sub ReportingScriptEditor_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' InitFunctions appends groups without clearing them, so it relies on Load running once.
        InitFunctions()
        InitBatchXpertFunctions()
    End Sub

    Private Sub AdditionToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AdditionToolStripMenuItem.Click
        ReportingScriptTextBox.InsertText(" + ")
    End Sub
    Private Sub SubtractionToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SubtractionToolStripMenuItem.Click
        ReportingScriptTextBox.InsertText(" - ")
    End Sub
    Private Sub MultiplicationToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles MultiplicationToolStripMenuItem.Click
        ReportingScriptTextBox.InsertText(" * ")
    End Sub
    Private Sub DivitionToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DivitionToolStripMenuItem.Click
        ReportingScriptTextBox.InsertText(" / ")
    End Sub
    Private Sub PowerToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PowerToolStripMenuItem.Click
        ReportingScriptTextBox.InsertText(" Pow(base,exponent) ")
    End Sub
    Private Sub RootToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RootToolStripMenuItem.Click
        ReportingScriptTextBox.InsertText(" Sqrt(value) ")
    End Sub

    Private Sub IfToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles IfToolStripMenuItem.Click
        ReportingScriptTextBox.InsertText(" if(condition = true) ")
    End Sub

    Private Sub ANDToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ANDToolStripMenuItem.Click
        ReportingScriptTextBox.InsertText(" AND ")
    End Sub

    Private Sub ORToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ORToolStripMenuItem.Click
        ReportingScriptTextBox.InsertText(" OR ")
    End Sub

    Private Sub ExlusiveOrToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExlusiveOrToolStripMenuItem.Click
        ReportingScriptTextBox.InsertText(" XOR ")
    End Sub

    Private Sub ToolStripMenuItem2_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem2.Click
        ' These numbered items insert their own caption text rather than a fixed string.
        ReportingScriptTextBox.InsertText(CType(sender, ToolStripItem).Text)
    End Sub

    Private Sub ToolStripMenuItem3_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem3.Click
        ReportingScriptTextBox.InsertText(CType(sender, ToolStripItem).Text)
    End Sub

    Private Sub ToolStripMenuItem4_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem4.Click
        ReportingScriptTextBox.InsertText(CType(sender, ToolStripItem).Text)
    End Sub

    Private Sub ToolStripMenuItem6_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem6.Click
        ReportingScriptTextBox.InsertText(CType(sender, ToolStripItem).Text)
    End Sub

    Private Sub ToolStripMenuItem5_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem5.Click
        ReportingScriptTextBox.InsertText(CType(sender, ToolStripItem).Text)
    End Sub

    Private Sub ToolStripButtonPlus_Click(sender As Object, e As EventArgs) Handles ToolStripButtonPlus.Click
        ' Clicking the button part of a split button opens its drop-down, so the whole button acts
        ' as a menu.
        ToolStripButtonPlus.ShowDropDown()
    End Sub

    Private Sub ToolStripSplitButton1_Click(sender As Object, e As EventArgs) Handles ToolStripSplitButton1.Click
        ToolStripSplitButton1.ShowDropDown()
    End Sub

    Private Sub ToolStripSplitButtonFunctions_Click(sender As Object, e As EventArgs) Handles ToolStripSplitButtonFunctions.Click
        ToolStripSplitButtonFunctions.ShowDropDown()
    End Sub

    Private Sub InitFunctions()
        AddFunctionGroup(GetType(EvalConvert), ToolStripSplitButtonFunctions)
        AddFunctionGroup(GetType(EvalDate), ToolStripSplitButtonFunctions)
        AddFunctionGroup(GetType(EvalMath), ToolStripSplitButtonFunctions)
        AddFunctionGroup(GetType(EvalStrings), ToolStripSplitButtonFunctions)
        AddFunctionGroup(GetType(BasicTokens), ToolStripSplitButtonFunctions)
    End Sub

    Private Sub AddFunctionGroup(type As Type, Parent As ToolStripDropDownItem)
        ' The group caption drops "Eval", so EvalMath becomes "Math", while BasicTokens keeps its
        ' name.
        Dim FunctionGroup As New ToolStripMenuItem(type.Name.Replace("Eval", ""))
        Parent.DropDownItems.Add(FunctionGroup)
        ' These flags return both static and instance public methods, including inherited ones.
        ' The next line skips the four inherited from Object. Property getters arrive as get_Name
        ' and are listed as Name.
        For Each MI In type.GetMethods(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Static Or Reflection.BindingFlags.Public)
            If MI.Name = "Equals" OrElse MI.Name = "GetHashCode" OrElse MI.Name = "ToString" OrElse MI.Name = "GetType" Then Continue For
            Dim TS As ToolStripItem = FunctionGroup.DropDownItems.Add(MI.Name.Replace("get_", ""))
            ' The caption shows only the name, while Tag holds the full call text that the click
            ' handler inserts. For a method Pow(base, exponent), the caption is "Pow" and the
            ' inserted text is "Pow(base, exponent)".
            TS.Tag = GetSignature(MI)
            AddHandler TS.Click, Sub(sender As Object, e As EventArgs)
                                     ReportingScriptTextBox.InsertText(DirectCast(sender, ToolStripItem).Tag)
                                 End Sub
        Next
    End Sub

    Public Function GetSignature(MI As Reflection.MethodInfo) As String
        Dim sb As New Text.StringBuilder
        For Each p In MI.GetParameters
            sb.Append(p.Name)
            sb.Append(", ")
        Next
        ' Trace for parameters a and b: sb is "a, b, ", TrimEnd gives "a, b,", and TrimEnd(",")
        ' gives "a, b", so the result is "Name(a, b)". A method with no parameters gives "Name()".
        Return MI.Name.Replace("get_", "") & "(" & sb.ToString.TrimEnd.TrimEnd(","c) & ")"
    End Function

    Private Sub InitBatchXpertFunctions()
        Dim Dict As New Dictionary(Of String, List(Of ReportingFunctionDescriptionBase))
        ' Items are grouped by the name of their Parent, and the first item seen for each name
        ' creates that group's list and submenu.
        For Each item In ReportingFunctionDescriptionProvider.GetBatchXpertFunction(ReportFunctionContext)
            Dim key = item.Parent.Name
            If Not Dict.ContainsKey(key) Then Dict.Add(key, New List(Of ReportingFunctionDescriptionBase))
            Dict(key).Add(item)
        Next
        ToolStripButtonBatchXpert.DropDownItems.Clear()
        For Each key In Dict.Keys
            Dim Menu = New ToolStripMenuItem(key)
            ToolStripButtonBatchXpert.DropDownItems.Add(Menu)
            For Each item In Dict(key)
                ' In VB, each For Each iteration has its own item variable, so each handler
                ' inserts the signature of the item it was created for.
                AddHandler Menu.DropDownItems.Add(item.GetSignature).Click, Sub(sender As Object, e As EventArgs)
                                                                                ReportingScriptTextBox.InsertText(item.GetSignature())
                                                                            End Sub
            Next
        Next
    End Sub

    Private Sub ToolStripButtonBatchXpert_Click(sender As Object, e As EventArgs) Handles ToolStripButtonBatchXpert.Click
        ToolStripButtonBatchXpert.ShowDropDown()
    End Sub

    Private Sub ToolStripButtonCheck_Click(sender As Object, e As EventArgs) Handles ToolStripButtonCheck.Click
        Try
            ' The evaluator gets environment functions from the mockup report, its first unit,
            ' that unit's first event, the event's first parameter, and a BatchSumReader, so names
            ' used in scripts can resolve during parsing. If the mockup lacks any of these first
            ' elements, indexing throws and its message is shown like a syntax error.
            Dim EV As New ExpressionEvaluator
            Dim BatchReport = Tools.DatabaseMockupProvider.GetBatchReportMockup
            EV.AddEnvironmentFunctions(BatchReport)
            EV.AddEnvironmentFunctions(BatchReport.Units(0))
            EV.AddEnvironmentFunctions(BatchReport.Units(0).Events(0))
            EV.AddEnvironmentFunctions(BatchReport.Units(0).Events(0).Parameters(0))
            EV.AddEnvironmentFunctions(New BatchSumReader)
            ' The script is only parsed, not evaluated. Any exception raised here or above ends in
            ' the message box instead of "Syntax ok".
            EV.Parse(ReportingScriptTextBox.Text)
            MsgBox("Syntax ok")
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
End Class
