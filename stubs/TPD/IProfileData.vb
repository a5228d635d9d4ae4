' Stand-in for the host's TPD type library: the interface of ProfileData (members as the callers use them).
Public Interface IProfileData
    Property Value As Double
    Sub ClearModifiers()
    Function AddModifierTable() As ProfileDataModifierTable
End Interface
