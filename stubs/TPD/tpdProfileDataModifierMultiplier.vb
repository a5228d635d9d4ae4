' Stand-in for the host's TPD type library: tpdProfileDataModifierMultiplier (members named as the callers name them).
Public Enum tpdProfileDataModifierMultiplier
    ID_PROFILEDATA_MULTIPLIER_NONE = 0
    ID_PROFILEDATA_MULTIPLIER_PERCENT = 1
    MOD_MULT_1OVER = 2
    MOD_MULT_NONE = 0
    tpdModMulColumn = 3
    tpdModifierMultiplierNone = 0
    tpdProfileDataModifierMultiplierDelta = 4
    tpdProfileDataModifierMultiplierDivide = 5
    tpdProfileDataModifierMultiplierNone = 0
    tpdProfileDataModifierMultiplier_LinearInterpolation = 6
End Enum
