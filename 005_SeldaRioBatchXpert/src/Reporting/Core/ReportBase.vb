' Drives one report render as a BackgroundWorker. Render loads the loadable templates and raises
' the begin and end events around the derived DoRendering, setting progress as it goes.
' RenderWithDialog runs the same path on a worker thread while a dialog built from this report is
' shown modally. Derived reports fill the token evaluator through SetUpTokenParser and resolve
' template tokens with ResolveToken, which gathers token errors into Exceptions. FindNextToken
' locates the next delimited token in a template and pairs foreach and if tags with their closing
' tags by counting nesting depth.
Imports System.Text.RegularExpressions
Imports SeldaRio.BatchXpert.Reporting
Imports SeldaRio.BatchXpert.Reporting.Core
Imports SeldaRio.BatchXpert.Reporting.Rendering
Imports SeldaRio.Forms
Imports SeldaRio.Forms.Rtf
Imports SeldaRio.ExpressionEvaluation
Imports System.Dynamic
Imports System.Threading

Namespace SeldaRio.BatchXpert.Reporting.Core
Public MustInherit Class ReportBase
    Inherits System.ComponentModel.BackgroundWorker

#Region "Templates"
    ''' <summary>
    ''' Read by OnBeginRendering, which loads every template whose CanLoad is True before
    ''' DoRendering runs.
    ''' </summary>
    Private _Templates As New List(Of ReportTemplateBase)
    Public Overridable ReadOnly Property Templates As List(Of ReportTemplateBase)
        Get
            Return _Templates
        End Get
    End Property
#End Region


#Region "Runtime Informations"
    Private _ReportKey As String
    Public ReadOnly Property ReportKey As String
        Get
            Return _ReportKey
        End Get
    End Property
    Private _ReportTitle As String
    Public Property ReportTitle As String
        Get
            Return _ReportTitle
        End Get
        Set(ByVal value As String)
            _ReportTitle = value
        End Set
    End Property
    ''' <summary>
    ''' Collects the token and processing errors of a render so callers can inspect them afterwards;
    ''' OnReportInit clears it.
    ''' </summary>
    Private _Exceptions As New List(Of Exception)
    Public ReadOnly Property Exceptions As List(Of Exception)
        Get
            Return _Exceptions
        End Get
    End Property
    ''' <summary>
    ''' Calls the overridable OnReportInit from the base constructor, so an override runs before the
    ''' derived class's field initializers and constructor body.
    ''' </summary>
    Sub New(ByVal ReportKey As String)
        _ReportKey = ReportKey
        OnReportInit()
    End Sub

#End Region

#Region "Is Report done rendering Flag"
    ''' <summary>
    ''' Set in OnEndRendering, which runs from Render's Finally block, so it becomes True even when
    ''' DoRendering throws; nothing here resets it to False.
    ''' </summary>
    Private _IsRendered As Boolean = False
    Public ReadOnly Property IsRendered As Boolean
        Get
            Return _IsRendered
        End Get
    End Property

    Public Event BeginRendering As EventHandler
    Public Event EndRendering As EventHandler
#End Region

#Region "On Report Initialization and Token Failure Options"
    ''' <summary>
    ''' ReportProgress throws unless WorkerReportsProgress is True, and both progress setters call
    ''' it, so this has to run before any progress is set.
    ''' </summary>
    Protected Overridable Sub OnReportInit()
        WorkerReportsProgress = True
        WorkerSupportsCancellation = True
        Exceptions.Clear()
    End Sub
    Public Enum EnumTokenFailureBehaviour
        IgnoreToken = 0
        DeleteToken = 1
        PrintError = 2
        DebugMessage = 3
        LongDebugMessage = 4
    End Enum
#End Region

#Region "Render Proc "
    ''' <summary>
    ''' The Finally block runs on failure too, so progress still reaches 100 percent and
    ''' EndRendering is raised before the exception reaches the caller.
    ''' </summary>
    Public Sub Render()
        Try
            OnBeginRendering()
            Progress = 0
            DoRendering()
        Catch ex As Exception
            Throw
        Finally
            Progress = ProgressTotal
            OnEndRendering()
        End Try
    End Sub
    Protected MustOverride Sub DoRendering()
    ''' <summary>
    ''' Handlers of BeginRendering run before any template is loaded, and only templates reporting
    ''' CanLoad are loaded.
    ''' </summary>
    Protected Overridable Sub OnBeginRendering()
        RaiseEvent BeginRendering(Me, EventArgs.Empty)
        For Each tmpl In Templates
            If tmpl.CanLoad Then tmpl.Load()
        Next
    End Sub
    Protected Overridable Sub OnEndRendering()
        RaiseEvent EndRendering(Me, EventArgs.Empty)
        _IsRendered = True
    End Sub
#End Region

#Region "Renderer Factory"
    Public MustOverride Function GetPrinterRenderer() As IprinterRenderer
    Public MustOverride Function GetFileRenderer() As IdiskRenderer
    Public MustOverride Function GetHtmlRenderer() As IhtmlRenderer
#End Region

#Region "Token Evaluation"
    ''' <summary>
    ''' Gets or sets what will happen the tokens are not
    ''' succesfully parsed due to syntax error or 
    ''' missing variables. Defaults to EnumTokenFailureBehaviour.DebugMessage
    ''' </summary>
    Public Property TokenFailureBehaviour As EnumTokenFailureBehaviour = EnumTokenFailureBehaviour.DebugMessage

    Private _TokenParser As ExpressionEvaluation.ExpressionEvaluator
    Protected ReadOnly Property TokenParser As ExpressionEvaluation.ExpressionEvaluator
        Get
            Return _TokenParser
        End Get
    End Property

    ''' <summary>
    ''' Replaces the evaluator on every call, so objects exposed by an earlier call are dropped; a
    ''' fresh BasicTokens goes in first, which fixes the print date and time at this moment.
    ''' </summary>
    Protected Sub SetUpTokenParser(ByVal ExposedObjects() As Object)
        'creater new Token parser
        _TokenParser = New ExpressionEvaluation.ExpressionEvaluator
        'add built-in datetime variables

        _TokenParser.AddEnvironmentFunctions(New BasicTokens(Me))

        'add parameter objects
        If ExposedObjects IsNot Nothing Then
            For Each o In ExposedObjects
                _TokenParser.AddEnvironmentFunctions(o)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Needs SetUpTokenParser to have run first; until then _TokenParser is Nothing and the call
    ''' throws NullReferenceException. RemoveExposedObjecs has the same precondition.
    ''' </summary>
    Protected Sub AddExposedObjecs(ByVal ExposedObjects() As Object)
        If ExposedObjects IsNot Nothing Then
            For Each o In ExposedObjects
                _TokenParser.AddEnvironmentFunctions(o)
            Next
        End If
    End Sub
    Protected Sub RemoveExposedObjecs(ByVal ExposedObjects() As Object)
        If ExposedObjects IsNot Nothing Then
            For Each o In ExposedObjects
                _TokenParser.RemoveEnvironmentFunctions(o)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Copies the token's own exceptions into Exceptions, so errors from every resolved token
    ''' accumulate on the report while the returned text is whatever the token produced under
    ''' TokenFailureBehaviour.
    ''' </summary>
    Protected Function ResolveToken(ByVal Token As ReportToken) As String
        Dim s As String
        s = Token.ResolveToken(Me.TokenParser, Me.TokenFailureBehaviour)
        Exceptions.AddRange(Token.Exceptions)
        Return s
    End Function
#End Region

#Region "Find Next Tokens"
    ''' <summary>
    ''' Location of a token in a string; the defaults of Success False, indexes of -1 and an empty
    ''' Value stand for no match.
    ''' </summary>
    Public Class TokenPosition
        Public Property Success As Boolean
        Public Property Index As Integer = -1
        Public Property EndIdx As Integer = -1
        Public Property Length As Integer = -1
        Public Property Value As String = ""
        Public Sub New()
        End Sub
        ''' <summary>
        ''' Here EndIdx is exclusive, one past the last character, whereas SearchForMatch stores the
        ''' inclusive index of the closing '&gt;'.
        ''' </summary>
        Public Sub New(ByVal regexMatch As Match)
            Success = regexMatch.Success
            Index = regexMatch.Index
            Length = regexMatch.Length
            EndIdx = Index + Length
            Value = regexMatch.Value
        End Sub
        Public Overrides Function ToString() As String
            Return $"from {Index} to {EndIdx}: {Value}"
        End Function
    End Class
    ''' <summary>
    ''' Always scans from index 0; callers repeat the search after each replacement, so no position
    ''' has to be carried between calls.
    ''' </summary>
    Protected Overridable Function FindNextToken(ByVal source As String) As ReportToken
        Return FindNextToken(source, 0)
    End Function
    ''' <summary>
    ''' When the first token opens a foreach or an if, later tokens are walked with a depth counter
    ''' until the matching closing tag. Comparison uses the text lower-cased with spaces removed, so
    ''' case and spacing inside a tag do not matter. For foreach A, foreach B, endforeach,
    ''' endforeach, the count goes to 1 and back to 0, and the second endforeach closes A.
    ''' </summary>
    Private Function FindNextToken(ByVal source As String, ByVal start As Integer) As ReportToken

        Dim m As TokenPosition = SearchForMatch(source, start)
        If m.Value.ToLower().Replace(" ", "").StartsWith(ReportToken.TokenBegin & "foreach") Then
            ' Potential Foreach

            Dim ForyCount As Integer = 0
            Dim matchFory As TokenPosition = m
            Dim matchForn As TokenPosition = Nothing
            ' Each step reuses this overload and keeps only the opening match of the token it
            ' builds; nesting depth is tracked by ForyCount, not by that recursion.
            m = FindNextToken(source, m.EndIdx).StartMatch
            While m.Success
                If m.Value.ToLower().Replace(" ", "").StartsWith(ReportToken.TokenBegin & "foreach") Then
                    ForyCount += 1
                ElseIf m.Value.ToLower().Replace(" ", "").StartsWith(ReportToken.TokenBegin & "endforeach") Then
                    If ForyCount = 0 Then
                        matchForn = m
                        Return New ForEachExpressionToken(matchFory, matchForn)
                    Else
                        ForyCount -= 1
                    End If
                End If
                m = FindNextToken(source, m.Index + m.Length).StartMatch
            End While
            ' Reached when the string ends without a matching endforeach; the token is then built
            ' with Nothing as its end match.
            Return New ForEachExpressionToken(matchFory, matchForn)
        ElseIf m.Value.ToLower().Replace(" ", "").StartsWith(ReportToken.TokenBegin & "if") Then
            ' Potential IF

            Dim IfyCount As Integer = 0
            Dim matchIfy As TokenPosition = m
            Dim matchIfn As TokenPosition = Nothing
            m = FindNextToken(source, m.EndIdx).StartMatch
            While m.Success
                If m.Value.ToLower().Replace(" ", "").StartsWith(ReportToken.TokenBegin & "if") Then
                    IfyCount += 1
                ElseIf m.Value.ToLower().Replace(" ", "").StartsWith(ReportToken.TokenBegin & "endif") Then
                    If IfyCount = 0 Then
                        matchIfn = m
                        Return New IfExpressionToken(matchIfy, matchIfn)
                    Else
                        IfyCount -= 1
                    End If
                End If
                m = FindNextToken(source, m.EndIdx).StartMatch
            End While
            ' Always Nothing at this point, because a found closing tag returns inside the loop,
            ' so an unmatched if falls back to a simple token.
            If matchIfn Is Nothing Then
                'no closing tag so simple token
                Return New SimpleExpressionToken(matchIfy)
            End If
        End If
        ' Also reached when no token is left, in which case the TokenPosition from SearchForMatch
        ' carries Success False.
        Return New SimpleExpressionToken(m)
    End Function


    ''' <summary>
    ''' Scans character by character for '&lt;%' and then for the next '%&gt;'. After a backslash,
    ''' every character is skipped until a space, CR or LF, so text inside an RTF control word is
    ''' never read as a marker. For 'a&lt;%x%&gt;b' the opening marker completes at index 2 with
    ''' startIdx 1 and the closing marker at index 5, giving Index 1, EndIdx 5, Length 5 and Value
    ''' '&lt;%x%&gt;'.
    ''' </summary>
    Private Function SearchForMatch(ByVal rtf As String, ByVal start As Integer) As TokenPosition
        Dim notTokensearch As Boolean = True
        Dim token As String = "<%"
        Dim closeToken As String = "%>"
        Dim idx As Integer = 0
        Dim startIdx As Integer = -1
        Dim CloseIdx As Integer = -1
        Dim escapped As Boolean
        For i As Integer = start To rtf.Length - 1
            Dim t As Char = rtf(i)
            If t = "\" Then escapped = True
            If t = " " Or t = vbLf Or t = vbCr Then escapped = False
            If escapped Then Continue For

            If notTokensearch Then
                If t = token(idx) Then
                    idx += 1
                Else
                    idx = 0
                End If
                If idx = 1 Then startIdx = i
                If idx = token.Length Then
                    notTokensearch = False
                    idx = 0
                End If
            Else
                If t = closeToken(idx) Then
                    idx += 1
                    CloseIdx = i
                Else
                    idx = 0
                End If
                If idx = closeToken.Length Then
                    Return New TokenPosition With {
                        .Index = startIdx,
                        .EndIdx = CloseIdx,
                        .Length = (CloseIdx - startIdx) + 1,
                        .Value = rtf.Substring(startIdx, .Length),
                        .Success = True
                    }
                End If
            End If
        Next
        ' No complete token from start to the end of the string.
        Return New TokenPosition
    End Function
#End Region

    ''' <summary>
    ''' Returns the text from the first space after the first '\tx' up to, but not including, the
    ''' last '}'; when there is no '}', the rest of the string is returned.
    ''' </summary>
    Private Function StripHeader(ByVal rtf As String) As String
        Dim idx As Integer = rtf.IndexOf("\tx")
        If idx < 0 Then Debugger.Break()
        idx = rtf.IndexOf(" ", idx)
        If idx < 0 Then Debugger.Break()
        Dim lastidx As Integer = rtf.LastIndexOf("}")
        If lastidx < 0 Then
            Return rtf.Substring(idx)
        Else
            Return rtf.Substring(idx, lastidx - idx)
        End If
    End Function

#Region "Render with progress window"
    ''' <summary>
    ''' Starts the render on a worker thread, then blocks the caller in the modal dialog, which is
    ''' given this report.
    ''' </summary>
    Public Sub RenderWithDialog()
        Dim diag As New BackgroudWorkerDialog(Me)
        RunWorkerAsync()
        diag.ShowDialog()
    End Sub

    ''' <summary>
    ''' Runs on the worker thread; the handle is set again in Finally, so a waiting
    ''' EndCancelRendering is released even when Render throws.
    ''' </summary>
    Protected Overrides Sub OnDoWork(ByVal e As System.ComponentModel.DoWorkEventArgs)
        _WaitHandle.Reset()
        Try
            Render()
        Finally
            _WaitHandle.Set()
        End Try
    End Sub
    Private _WaitHandle As New EventWaitHandle(True, EventResetMode.ManualReset)

    ''' <summary>
    ''' The handle starts signalled and is reset while a render runs in the worker, so
    ''' EndCancelRendering blocks until that render ends. CancelAsync only raises
    ''' CancellationPending; DoRendering has to check for it.
    ''' </summary>
    Public Sub BeginCancelRendering()
        CancelAsync()
    End Sub
    ''' <summary>
    ''' Requests cancellation again, so it also works without BeginCancelRendering, then blocks
    ''' until OnDoWork finishes; with no worker render running, the handle is still signalled and
    ''' the call returns at once.
    ''' </summary>
    Public Sub EndCancelRendering()
        CancelAsync()
        _WaitHandle.WaitOne()
    End Sub

    Public Sub CancelRendering()
        BeginCancelRendering()
        EndCancelRendering()
    End Sub

    Private _Progress As Integer = 0
    Private _ProgressTotal As Integer = 100
    ''' <summary>
    ''' Setting either value reports Progress / ProgressTotal * 100 as a percentage; VB '/' divides
    ''' as Double and the result is converted to Integer, so progress 1 of 3 reports 33.
    ''' </summary>
    Public Property Progress As Integer

        Get
            Return _Progress
        End Get
        Set(ByVal Value As Integer)
            _Progress = Value
            Me.ReportProgress(Progress / ProgressTotal * 100)
        End Set
    End Property
    Public Property ProgressTotal As Integer
        Get
            Return _ProgressTotal
        End Get
        Set(ByVal Value As Integer)
            _ProgressTotal = Value
            Me.ReportProgress(Progress / ProgressTotal * 100)
        End Set
    End Property
#End Region

#Region "BasicReporting Tokens"
    ''' <summary>
    ''' Exposed to every parser built by SetUpTokenParser, so its members become available to token
    ''' expressions.
    ''' </summary>
    Public Class BasicTokens
        ''' <summary>
        ''' Captured once, when SetUpTokenParser creates the instance, so all date and time tokens
        ''' of one parser setup show the same instant.
        ''' </summary>
        Private _RenderDateTime As DateTime = DateTime.Now

        Private _Report As ReportBase

        Public ReadOnly Property PrintDate() As String
            Get
                ' Date keeps the DateTime type with a midnight time, so the text includes a zero
                ' time part in the current culture's format.
                Return _RenderDateTime.Date.ToString
            End Get
        End Property
        Public ReadOnly Property PrintTime() As String
            Get
                ' TimeOfDay is a TimeSpan, so the text takes the TimeSpan form with fractional
                ' seconds rather than the culture's time format.
                Return _RenderDateTime.TimeOfDay.ToString
            End Get
        End Property
        Public ReadOnly Property Now() As DateTime
            Get
                Return _RenderDateTime
            End Get
        End Property
        Public ReadOnly Property PCName() As String
            Get
                Return Global.My.Computer.Name
            End Get
        End Property
        Public ReadOnly Property OSUserName() As String
            Get
                Return Global.My.User.Name
            End Get
        End Property
        Public ReadOnly Property ReportVersion() As String
            Get
                Return Global.My.Application.Info.Version.ToString
            End Get
        End Property

        Sub New(ByVal Report As ReportBase)
            _Report = Report
        End Sub

        ''' <summary>
        ''' Returns an empty string so that, used as a token, it adds no text while switching the
        ''' report to DeleteToken; the setting stays until something sets it again.
        ''' </summary>
        Public Function TurnOffDebugMessages() As String
            _Report.TokenFailureBehaviour = EnumTokenFailureBehaviour.DeleteToken
            Return ""
        End Function

    End Class
#End Region

End Class
End Namespace
