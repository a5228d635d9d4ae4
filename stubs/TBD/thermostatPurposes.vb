' Stand-in for the host's TBD type library: what a thermostat profile is for (GetProfile codes).
Public Enum thermostatPurposes
    cooling = 1
    heating = 2
End Enum
