' Stand-in for the host's TPD type library: tpdOptimiserScheduleMode (members are the names the callers use).
Public Enum tpdOptimiserScheduleMode
    tpdOptimiserScheduleModeControlsScheduledDamper
    osmFree
    tpdOptimiserScheduleModeInactiveAtStart
    tpdFreshAirOverride
    tpdOptimiserScheduleModeMinFreshAir
    tpdOptimiserScheduleModeRecirculate
    tpdMoistureControl
    tpdSchedOccupied
    tpdOnOff
    tpdAshrae
    tpdOptimiserScheduleOccupancy
    Occupancy
    tpdScheduleActive
    tpdOptimiserScheduleModeOn
    tpdOptimiserOccValue1
    tpdOptimiserScheduleModeTemperature
    tpdOptimiserScheduleModeEnthalpy
    ValueHighLimitWhenOn
    tpdOptimiserScheduleModeOnOff
    tpdOptimiserFollowSchedule
    tpdOptimiserFollowScheduleMass
    smScheduleSetpoint
    tpdUseSpecifiedSchedule
End Enum
