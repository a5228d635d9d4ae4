' Stand-in for the host's TPD type library: how a sized value is set (names as the callers use them).
Public Enum tpdSizedVariable
    tpdSizedVariableNone = 0
    tpdSizedVariableSize = 1
    tpdVarSized = 1
    tpdSizedVariable_AutoSize = 1
    tpdSizedVariableSizeDone = 2
    tpdSizedVariableValue = 3
    tpdSizedVariableUserValue = 3
    tpdSizedVariableRating = 3
    Actual = 3
End Enum
