' Stand-in for the host's TPD type library: tpdBoilerSequence (members are the names the callers use).
Public Enum tpdBoilerSequence
    tpdBS_Parallel
    tpdBS_Serial
    tpdBS_SerialPlus
    tpdBlr_Parallel
    tpdBlr_Serial
    tpdBlr_SerialPlus
    bsParallel
    bsSerial
    bsSerialPlus
    tpdBoilerSequenceParallel
    tpdBoilerSequenceSerial
    tpdBoilerSequenceSerialPlus
End Enum
