' Stand-in for the host's TPD type library: tpdTimeOfUseType (members are the names the callers use).
Public Enum tpdTimeOfUseType
    tpdTimeOfUsePeak
    tpdTimeOfUseHourly
    tpdTimeOfUseByMonth
    tpdFuelTimeOfUseHourly
    tpdFuelTimeOfUseMonthly
    tpdFuelTimeOfUseSeasonal
    tpdFuelTimeOfUseYearly
End Enum
