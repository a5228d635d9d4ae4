' Stand-in for the host's TPD type library: a Lua-code modifier of a profile value (kept, not run).
Public Class ProfileDataModifierLua
    Public Property Code As String = ""
End Class
