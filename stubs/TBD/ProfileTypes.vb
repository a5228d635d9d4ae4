' Stand-in for the host's TBD type library: profile types, under each family of names the callers use.
Public Enum ProfileTypes
    ifNone = 0
    ticNoProfile = 0
    ' one value for every hour
    Hourly = 1
    ifHourly = 1
    ticValueProfile = 1
    tbdProfileAllHours = 1
    ' 24 hourly values
    Daily = 2
    ticHourlyProfile = 2
    tbdProfileByHour = 2
    ' 12 monthly values
    Monthly = 3
    ' 8760 values
    ticYearlyProfile = 4
    ifAnnSched = 4
    ' value and setback on a schedule
    ticScheduleProfile = 5
    ifDocSched = 5
    ' function strings on the three shapes
    HourlyChangeToKeepValue = 6
    ticFunctionProfile = 6
    DailyChangeToKeepValue = 7
    MonthlyChangeToKeepValue = 8
    functionalMonthlyWithDaytypeHourlyChoice = 9
    functionalMonthlyWithYearlyHourlyChoice = 10
    functionPeriodDayWeekYear = 11
End Enum
