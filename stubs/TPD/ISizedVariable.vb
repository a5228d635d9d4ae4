' Stand-in for the host's TPD type library: the interface of SizedVariable (members as the callers use them).
Public Interface ISizedVariable
    Inherits IProfileData

    Property Type As tpdSizedVariable
    Property SizeFraction As Double
    Sub AddDesignCondition(condition As Object)
    Sub RemoveDesignCondition(condition As Object)
End Interface
