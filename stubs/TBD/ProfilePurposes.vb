' Stand-in for the host's TBD type library: what a profile of internal gains is for (GetProfile codes).
Public Enum ProfilePurposes
    infiltrationRate = 7
    outdoorAirflowRate = 8
    lightingGainRate = 9
    occupancyRate = 10
    occupantLatentGain = 11
    equipmentSensibleGainRate = 12
    equipmentLatentGainRate = 13
    pollutantSourceRate = 18
End Enum
