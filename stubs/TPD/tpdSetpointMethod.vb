' Stand-in for the host's TPD type library: tpdSetpointMethod (members are the names the callers use).
Public Enum tpdSetpointMethod
    tpdSetpointMethodConst
    SI_SetpointAirIn
End Enum
