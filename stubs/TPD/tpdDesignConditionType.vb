' Stand-in for the host's TPD type library: tpdDesignConditionType (members are the names the callers use).
Public Enum tpdDesignConditionType
    tpdSimpleDesignDay
    tpdCoolingDesignDay
    tpdHeatingDesignDay
    tpdDCLTypeNormal
    tpdDCLTypeDesignDayCooling = tpdCoolingDesignDay ' one kind under the later name (005) and the earlier one (040)
    tpdDCLTypeDesignDayHeating = tpdHeatingDesignDay
    DCT_DHW = 6
End Enum
