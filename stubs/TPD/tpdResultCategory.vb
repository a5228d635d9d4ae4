' Stand-in for the host's TPD type library: tpdResultCategory, what an energy-centre consumption is for (names as the callers use them).
Public Enum tpdResultCategory
    tpdResultCategoryHeating = 1
    tpdResultCategoryCooling = 2
    tpdResultCategoryDHW = 3
    tpdResultCategoryLighting = 4
    tpdResultCategoryEquipment = 5
    tpdResultCategoryFans = 6
    tpdResultCategoryPumps = 7
    tpdResultCategoryCoolingAuxiliary = 8
End Enum
