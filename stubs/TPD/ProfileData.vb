' Stand-in for the host's TPD type library: a value with modifiers (tables, Lua code) that the host applies when it simulates.
Public Class ProfileData
    Friend ReadOnly Modifiers As New List(Of Object)

    Public Property Value As Double

    Public Sub ClearModifiers()
        Modifiers.Clear()
    End Sub

    Public Function GetModifierCount() As Integer
        Return Modifiers.Count
    End Function

    ''' <summary>1-based, as the callers remove the table just added at index GetModifierCount().</summary>
    Public Sub RemoveModifier(index As Integer)
        If index >= 1 AndAlso index <= Modifiers.Count Then Modifiers.RemoveAt(index - 1)
    End Sub

    Public Function AddModifierTable() As ProfileDataModifierTable
        Dim m As New ProfileDataModifierTable
        Modifiers.Add(m)
        Return m
    End Function

    Public Function AddModifierLua() As ProfileDataModifierLua
        Dim m As New ProfileDataModifierLua
        Modifiers.Add(m)
        Return m
    End Function
End Class
