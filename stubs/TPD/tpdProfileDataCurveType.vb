' Stand-in for the host's TPD type library: tpdProfileDataCurveType (members are the names the callers use).
Public Enum tpdProfileDataCurveType
    tpdProfileDataCurveLinear
    tpdPDCT_QPower
End Enum
