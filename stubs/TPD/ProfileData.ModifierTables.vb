' Stand-in for the host's TPD type library: a value with modifiers (tables, Lua code) that the host applies when it simulates.
Partial Public Class ProfileData

    ' ---- stand-in's own API ----
    ''' <summary>The index-th table modifier (1-based, Lua modifiers not counted), as the tests read a saved document back.</summary>
    Public Function GetModifierTable(index As Integer) As ProfileDataModifierTable
        Return Modifiers.OfType(Of ProfileDataModifierTable)().ElementAtOrDefault(index - 1)
    End Function
End Class
