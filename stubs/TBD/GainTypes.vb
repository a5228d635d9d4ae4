' Stand-in for the host's TBD type library: internal-gain profile codes for InternalGain.GetProfile, under the names 030 uses (the codes of ProfilePurposes where they fit).
Public Enum GainTypes
    vent = 8
    lighting = 9
    people = 10
    ElecPr0 = 12
    ElecPr1 = 13
    lightingrec = 19
End Enum
