' Sorts strings so that embedded numbers compare by value, placing "Zone2" before "Zone10". Each
' string is split once into text and digit parts and cached in a dictionary, which Dispose clears.
Imports System.Text.RegularExpressions

Public Class NaturalComparer
    Inherits Comparer(Of String)
    Implements IDisposable

    ''' <summary>
    ''' Cache of split parts per input string, growing by one entry for each distinct string
    ''' compared.
    ''' </summary>
    Private table As Dictionary(Of String, String())

    Public Sub New()
        table = New Dictionary(Of String, String())()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        table.Clear()
        table = Nothing
    End Sub

    Public Overrides Function Compare(ByVal x As String, ByVal y As String) As Integer
        If x = y Then
            Return 0
        End If

        Dim x1 As String()
        If Not table.TryGetValue(x, x1) Then
            ' The capture group keeps the digit runs in the result, so "Zone10" splits into
            ' "Zone", "10" and an empty trailing part.
            x1 = Regex.Split(x.Replace(" ", " "), "([0-9]+)")
            table.Add(x, x1)
        End If

        Dim y1 As String()
        If Not table.TryGetValue(y, y1) Then
            y1 = Regex.Split(y.Replace(" ", " "), "([0-9]+)")
            table.Add(y, y1)
        End If

        Dim i As Integer = 0
        While i < x1.Length AndAlso i < y1.Length
            If x1(i) <> y1(i) Then
                Return PartCompare(x1(i), y1(i))
            End If
            i += 1
        End While

        ' When all shared parts match, the string with more parts sorts first.
        If y1.Length > x1.Length Then
            Return 1
        ElseIf x1.Length > y1.Length Then
            Return -1
        Else
            Return 0
        End If
    End Function

    Private Shared Function PartCompare(ByVal left As String, ByVal right As String) As Integer
        Dim x, y As Integer
        ' Text parts, and digit runs too long for Integer, fail TryParse and fall back to ordinary
        ' string comparison.
        If Not Integer.TryParse(left, x) Then
            Return left.CompareTo(right)
        End If

        If Not Integer.TryParse(right, y) Then
            Return left.CompareTo(right)
        End If

        Return x.CompareTo(y)
    End Function

End Class
