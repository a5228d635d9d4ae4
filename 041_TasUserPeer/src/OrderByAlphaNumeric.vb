Imports System.Runtime.CompilerServices

''' <summary>
''' Natural ordering of text keys: runs of digits compare by their value, so "Zone 2" comes before "Zone 10".
''' </summary>
Public Module OrderByAlphaNumericExtension
    <Extension>
    Public Function OrderByAlphaNumeric(Of T)(ByVal source As IEnumerable(Of T), ByVal keySelector As Func(Of T, String)) As IOrderedEnumerable(Of T)
        Dim pad As Integer = source.Select(Function(item) If(keySelector(item), "")).
            SelectMany(Function(s) Text.RegularExpressions.Regex.Matches(s, "\d+").Cast(Of Text.RegularExpressions.Match)()).
            Select(Function(m) m.Value.Length).DefaultIfEmpty(0).Max()
        Return source.OrderBy(Function(item) Text.RegularExpressions.Regex.Replace(If(keySelector(item), ""), "\d+", Function(m) m.Value.PadLeft(pad, "0"c)), StringComparer.OrdinalIgnoreCase)
    End Function
End Module
