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

    ''' <summary>The Lua modifiers' code as the stand-in saves it (each code base64, space-separated; Nothing when none); set to rebuild them.</summary>
    Public Property LuaModifiersText As String
        Get
            Dim codes = Modifiers.OfType(Of ProfileDataModifierLua)().Select(Function(m) Convert.ToBase64String(Global.System.Text.Encoding.UTF8.GetBytes(m.Code))).ToArray()
            Return If(codes.Length = 0, Nothing, String.Join(" ", codes))
        End Get
        Set(value As String)
            Modifiers.RemoveAll(Function(m) TypeOf m Is ProfileDataModifierLua)
            For Each code In If(value, "").Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
                AddModifierLua().Code = Global.System.Text.Encoding.UTF8.GetString(Convert.FromBase64String(code))
            Next
        End Set
    End Property
End Class
