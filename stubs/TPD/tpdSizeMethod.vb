' Stand-in for the host's TPD type library: tpdSizeMethod (members are the names the callers use).
Public Enum tpdSizeMethod
    ccSpecified
    tpdSizeAsRecorded
    tpdSizeFixed
    SizeToInputs
    tpdSIZEMETHODALL
    tpdSIZEMETHODHEATING
    tpdSIZEMETHODDHW
    tpdSIZEMETHODCOOLING
End Enum
