' Stand-in for the host's TPD type library: tpdFancoilControlMethod (members named as the callers name them).
Public Enum tpdFancoilControlMethod
    tpdFancoilControlMethodChilledSecondary = 0
    tpdFancoilVariable = 1
    tpdFancoilFixed = 2
    tpdFanCoilContinuous = 3
    tpdModulated = 4
    tpdOffWhenImpractical = 5
    tpdFancoilControlLSI = 6
End Enum
