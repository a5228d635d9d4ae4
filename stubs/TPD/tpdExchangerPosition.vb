' Stand-in for the host's TPD type library: tpdExchangerPosition (members are the names the callers use).
Public Enum tpdExchangerPosition
    tpdLeftPort2
    tpdOutputPort1
    tpdEXCHANGER_POSITION_NONE
    tpdEXCHANGER_POSITION_LEFT
    tpdEXCHANGER_POSITION_RIGHT
    EXCH_POS_RIGHT
    EXCH_POS_LEFT
    tpdEXCHANGERAUTO
    tpdEXCHANGERLEFT
    tpdEXCHANGERRIGHT
    PrimaryLeg
    SecondaryLeg
End Enum
