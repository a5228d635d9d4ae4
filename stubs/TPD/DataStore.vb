' Stand-in for the host's TPD type library: the energy centre's key/value store (absent keys read as 0 / "").
Imports System.Globalization

Public Class DataStore
    Private ReadOnly _values As New SortedDictionary(Of String, String)

    Public Function GetInt(key As String) As Integer
        Dim s As String = Nothing
        Return If(_values.TryGetValue(key, s), CInt(Double.Parse(s, CultureInfo.InvariantCulture)), 0)
    End Function

    Public Function GetDbl(key As String) As Double
        Dim s As String = Nothing
        Return If(_values.TryGetValue(key, s), Double.Parse(s, CultureInfo.InvariantCulture), 0)
    End Function

    Public Function GetString(key As String) As String
        Dim s As String = Nothing
        Return If(_values.TryGetValue(key, s), s, "")
    End Function

    Public Sub SetInt(key As String, value As Integer)
        _values(key) = value.ToString(CultureInfo.InvariantCulture)
    End Sub

    Public Sub SetDbl(key As String, value As Double)
        _values(key) = value.ToString("R", CultureInfo.InvariantCulture)
    End Sub

    Public Sub SetString(key As String, value As String)
        _values(key) = value
    End Sub

    ''' <summary>The whole store as key-tab-value lines (how the stand-in saves it).</summary>
    Public Property Text As String
        Get
            Return String.Join(vbLf, _values.Select(Function(kv) kv.Key & vbTab & kv.Value))
        End Get
        Set(value As String)
            _values.Clear()
            For Each line In value.Split(New Char() {ChrW(10)}, StringSplitOptions.RemoveEmptyEntries)
                Dim tab = line.IndexOf(vbTab)
                If tab > 0 Then _values(line.Substring(0, tab)) = line.Substring(tab + 1)
            Next
        End Set
    End Property
End Class
