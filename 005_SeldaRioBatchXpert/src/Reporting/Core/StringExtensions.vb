Imports System.Runtime.CompilerServices

Namespace SeldaRio.BatchXpert.Reporting.Core
''' <summary>
''' Adds a prefix or suffix to a text unless it is already there, e.g. "x}".EnsureStartsWith("{")
''' gives "{x}" and "{x}".EnsureStartsWith("{") stays "{x}".
''' </summary>
Public Module StringExtensions
    <Extension()>
    Public Function EnsureStartsWith(ByVal Text As String, ByVal Prefix As String) As String
        If Text.StartsWith(Prefix) Then Return Text
        Return Prefix & Text
    End Function

    <Extension()>
    Public Function EnsureEndsWith(ByVal Text As String, ByVal Suffix As String) As String
        If Text.EndsWith(Suffix) Then Return Text
        Return Text & Suffix
    End Function
End Module
End Namespace
