' Stand-in for the host's TPD type library: tpdFancoilControlMethod (members named as the callers name them).
Public Enum tpdFancoilControlMethod
    tpdFancoilControlMethodChilledSecondary = 0
End Enum
