' A user control that wraps a FastColoredTextBox to edit report scripts, colouring keywords,
' operators, strings, numbers and known function names, and offering an autocomplete menu of those
' functions. On Load it fetches the functions for the current report context, builds their
' highlight pattern and then builds the menu from them. Each text change re-styles only the
' changed range, and only while the control is visible. Setting ReportFunctionContext repeats that
' setup and re-styles the whole text.
Imports FastColoredTextBoxNS
Imports System.Text.RegularExpressions
Imports System.Text
Imports BatchXpert_Report_Creation_Helper.ReportingFunctionDescriptionProvider

Public Class ReportingScriptTextBox

    Private _ReportFunctionContext As BxReportFunctionFilter = BxReportFunctionFilter.BatchSummary



    Private KeywordStyle As New TextStyle(Brushes.Blue, Nothing, FontStyle.Bold)
    Private OperatorSyle As New TextStyle(Brushes.DarkGray, Nothing, FontStyle.Regular)
    Private StringStyle As New TextStyle(Brushes.DarkRed, Nothing, FontStyle.Regular)
    Private LiteralNumberStyle As New TextStyle(Brushes.DarkGray, Nothing, FontStyle.Regular)

    Private BasicFunctionStyle As New TextStyle(Brushes.LightBlue, Nothing, FontStyle.Regular)

    Private BaseFunctionsFilter As String = GetStyleFilter(GetBasic_Functions())

    Private BxFunctionStyle As New BatchXpertStyle()


    ''' <summary>
    ''' Stays Nothing until InitBatchXpertFunctons runs, so InitAutoComplete must not run before it.
    ''' </summary>
    Private BatchXpertFunctions As IEnumerable(Of ReportingFunctionDescriptionBase)
    ''' <summary>
    ''' Built at construction from the context field above, which must be declared earlier so that
    ''' it already holds BatchSummary here.
    ''' </summary>
    Private BatchXpertFunctionsFilter As String = GetStyleFilter(GetBatchXpertFunction(ReportFunctionContext))

    Private AutoComplete As AutocompleteMenu

    Public Sub New()
        Me.InitializeComponent()

    End Sub

    Private Sub ReportingScriptTextBox_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        InitBatchXpertFunctons()
        InitAutoComplete()
    End Sub

    Private Sub FastColoredTextBox_TextChanged(sender As Object, e As TextChangedEventArgs) Handles FastColoredTextBox.TextChanged

        ' While the control is hidden, edits get no styling; the context setter later re-styles
        ' the full range.
        If Not Me.Visible Then Exit Sub

        RefreshHighLighing(e.ChangedRange)

    End Sub

    Private Sub RefreshHighLighing(e As Range)
        ApplyBaseStyles(e)
        ApplyBaseFunctionStyles(e)
        ApplyBatchXpertFunctionStyles(e)
    End Sub

    Public Overrides Property Text() As String
        Get
            Return FastColoredTextBox.Text
        End Get
        Set(ByVal value As String)
            FastColoredTextBox.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Sends the text through the clipboard and Paste, so it lands at the caret and replaces any
    ''' selection, like a user paste.
    ''' </summary>
    Public Sub InsertText(text As String)

        Clipboard.SetData(DataFormats.Text, text)
        FastColoredTextBox.Paste()


    End Sub

    ''' <summary>
    ''' Joins the function names into one regex alternation; names "Sum" and "Avg" give "Sum|Avg|".
    ''' The names go in unescaped, so they are read as regex syntax.
    ''' </summary>
    Private Function GetStyleFilter(functions As IEnumerable(Of ReportingFunctionDescriptionBase)) As String
        Dim sBuilder As New StringBuilder
        For Each function_ In functions
            sBuilder.Append(function_.GetName())
            sBuilder.Append("|")
        Next
        Return sBuilder.ToString

    End Function



    ''' <summary>
    ''' Each style is cleared first, so text that no longer matches loses its old colour.
    ''' </summary>
    Private Sub ApplyBaseStyles(e As Range)

        e.ClearStyle(KeywordStyle)
        e.ClearStyle(OperatorSyle)
        e.ClearStyle(StringStyle)
        e.ClearStyle(LiteralNumberStyle)

        e.SetStyle(KeywordStyle, "\b(if|foreach|not)\b", RegexOptions.Multiline)
        ' Matches plus, minus, asterisk and backslash; the doubled backslash in the string is a
        ' regex escape.
        e.SetStyle(OperatorSyle, "\+|\-|\*|\\", RegexOptions.Multiline)
        ' A double-quoted run with no quote inside it; quotes cannot be nested.
        e.SetStyle(StringStyle, """[^\""]*""", RegexOptions.Multiline)

        ' Digit runs match anywhere, including the digits inside names such as "Var1".
        e.SetStyle(LiteralNumberStyle, "[0-9]+", RegexOptions.Multiline)

    End Sub

    Private Sub ApplyBaseFunctionStyles(e As Range)

        e.ClearStyle(BasicFunctionStyle)
        e.SetStyle(BasicFunctionStyle, BaseFunctionsFilter, RegexOptions.Multiline)

    End Sub

    Private Sub InitBatchXpertFunctons()

        BatchXpertFunctions = GetBatchXpertFunction(ReportFunctionContext)
        BatchXpertFunctionsFilter = GetStyleFilter(BatchXpertFunctions)

    End Sub

    Private Sub ApplyBatchXpertFunctionStyles(e As Range)

        e.ClearStyle(BxFunctionStyle)
        e.SetStyle(BxFunctionStyle, BatchXpertFunctionsFilter, RegexOptions.Multiline)

    End Sub

    ''' <summary>
    ''' The setter refreshes the function list before the menu because the menu reads
    ''' BatchXpertFunctions. It re-styles the whole text because the function pattern has changed.
    ''' </summary>
    Public Property ReportFunctionContext As BxReportFunctionFilter
        Get
            Return _ReportFunctionContext
        End Get
        Set(value As BxReportFunctionFilter)
            Me._ReportFunctionContext = value

            InitBatchXpertFunctons()
            InitAutoComplete()
            RefreshHighLighing(FastColoredTextBox.Range)

        End Set
    End Property

#Region "Autocomplete"


    Private Sub InitAutoComplete()

        ' The old menu is disposed so that repeated context changes don't leave several menus
        ' attached to the same editor.
        If AutoComplete IsNot Nothing Then AutoComplete.Dispose()

        AutoComplete = New AutocompleteMenu(FastColoredTextBox) With {
            .MinFragmentLength = 1,
            .ImageList = ImageListAutoComplete,
            .AllowTabKey = True
        }

        ' Gives the drop-down's first hosted control a minimum width of 500 pixels so long
        ' signatures fit.
        DirectCast(AutoComplete, ToolStripDropDown).Controls(0).MinimumSize = New Size(500, 0)

        'build list of autocomplete items
        Dim newAutoCompleteItems As New List(Of AutocompleteItem)

        For Each baseFunction In ReportingFunctionDescriptionProvider.GetBasic_Functions()
            newAutoCompleteItems.Add(New FunctionAutoCompleteItem(baseFunction))
        Next

        For Each bafDesc In BatchXpertFunctions
            newAutoCompleteItems.Add(New FunctionAutoCompleteItem(bafDesc))
        Next

        'set autocomplete source
        AutoComplete.Items.SetAutocompleteItems(newAutoCompleteItems)


    End Sub


    ''' <summary>
    ''' Inserts the bare name but lists the full signature. Properties get image 1 and everything
    ''' else image 0. Only function descriptions get a tooltip, taken from the method's XML
    ''' documentation summary.
    ''' </summary>
    Private Class FunctionAutoCompleteItem
        Inherits AutocompleteItem

        Public Sub New(method As ReportingFunctionDescriptionBase)
            Me.[Tag] = method
            Text = method.GetName()
            MenuText = method.GetFunctionSignatureWithParent()


            If TypeOf method Is ReportingPropertyDescription Then
                ImageIndex = 1
            Else
                ImageIndex = 0
            End If

            If TypeOf method Is ReportingFunctionDescription Then
                ToolTipText = XmlDocuProvider.GetMethodSummary(CType(method.MemberInfo, Reflection.MethodInfo))
                ToolTipTitle = method.GetName()
            End If


        End Sub


    End Class


#End Region

    Private Class BatchXpertStyle
        Inherits Style

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Draws a blue rounded outline one pixel larger than the matched range on every side. It
        ''' then registers a marker whose click shows the range's text. This runs on every repaint,
        ''' so each paint adds a new marker and handler.
        ''' </summary>
        Public Overrides Sub Draw(gr As Graphics, position As Point, range As Range)

            Dim rangeSize As Size = Style.GetSizeOfRange(range)
            Dim rect As New Rectangle(position, rangeSize)
            rect.Inflate(1, 1)
            Dim path As Drawing2D.GraphicsPath = Style.GetRoundedRectangle(rect, 3)
            gr.DrawPath(Pens.Blue, path)

            Dim marker As New StyleVisualMarker(rect, New ShortcutStyle(Pens.Azure))
            AddHandler marker.Style.VisualMarkerClick, Sub(sender, e) MsgBox(range.Text)

            Call Me.AddVisualMarker(range.tb, marker)

        End Sub

    End Class


End Class
