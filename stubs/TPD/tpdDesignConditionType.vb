' Stand-in for the host's TPD type library: tpdDesignConditionType (members are the names the callers use).
Public Enum tpdDesignConditionType
    tpdSimpleDesignDay
    tpdCoolingDesignDay
    tpdHeatingDesignDay
    tpdDCLTypeNormal
    tpdDCLTypeDesignDayCooling
    tpdDCLTypeDesignDayHeating
    DCT_DHW
End Enum
