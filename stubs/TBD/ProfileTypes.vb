' Stand-in for the host's TBD type library: profile types, under each family of names the callers use.
Public Enum ProfileTypes
    ticNoProfile = 0
    ' one value for every hour
    Hourly = 1
    ifNone = 1
    ticValueProfile = 1
    tbdProfileAllHours = 1
    ' 24 hourly values
    Daily = 2
    ifHourly = 2
    ticHourlyProfile = 2
    tbdProfileByHour = 2
    ' 8760 values
    ticYearlyProfile = 3
    ifAnnSched = 3
    tbdProfileByDay = 3
    ' 12 monthly values
    Monthly = 4
    ' value and setback on a schedule
    ticScheduleProfile = 5
    ' function strings on the three shapes (lighting that changes to keep its level)
    HourlyChangeToKeepValue = 6
    ticFunctionProfile = 6
    ifDocNone = 6
    DailyChangeToKeepValue = 7
    ifDocHourly = 7
    MonthlyChangeToKeepValue = 8
    ifDocSched = 9
    ' the names 025 uses: a value, 24 values, 8760 values and function strings on them
    Constant = 1
    Annual = 3
    Function_method = 6
    Function_method_hourly = 7
    Function_method_annual = 10
    ' the same kinds under the names of 039's callers (constant is above)
    yearly = 3
    avfile = 6
    schedule = 7
    yearlySchedule = 10
    ' the function kinds under the names of 027's callers
    functionalMonthlyWithDaytypeHourlyChoice = 9
    functionalMonthlyWithYearlyHourlyChoice = 10
    functionPeriodDayWeekYear = 11
    ' the names 028 uses
    ptConstant = 1
    ptYearly = 3
    ' the names 015 uses: the gain and set-point profiles it reads (GetProfile codes) and the constant kind
    iNone = 0
    iSetPointMax = 1
    iSetPointMin = 2
    iInfiltration = 7
    iLighting = 9
    iPlugLoad = 12
    CONSTANT_PROFILE = 1
End Enum
