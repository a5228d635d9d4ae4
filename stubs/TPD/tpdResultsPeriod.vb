' Stand-in for the host's TPD type library: results period (names as the callers use them; same value = same period).
Public Enum tpdResultsPeriod
    VAV_Average = 0
    tpHour = 0
    tpdResultsHour = 0
    tpdResultsHourly = 0
    tpdAllData = 0
    tpdResultsPeriod_All = 0
    tpdResultsPeriod_EveryPeriod = 0
    tpdResultsPeriodAnnualDailyAverages = 1
    rpMonthly = 2
    tpdMonthly = 2
    tpdResultsMonth = 2
    tpdResultsAnnual = 0 ' its one caller (015) reads hours 1 to 8760 under this name
    tpdResultsPeriodAnnual = 3
    ResultsPeriodAnnual = 3
    pdANNUAL = 3
    tpdANNUALRESULTS = 3
    tpdAnnual = 3
    dnTotal = 3
End Enum
