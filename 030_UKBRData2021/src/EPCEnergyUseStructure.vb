'	A compact set of variables to carry EPC energy information.

Public Structure EPCEnergyUseStructure
    ''' <summary>
    ''' The arrays start as Nothing. A copy of the structure shares the same arrays.
    ''' </summary>
    Public HeatingResults As Double()
    Public CoolingResults As Double()
    Public DHWResults As Double()
    Public LightingResults As Double()
    Public EquipmentResults As Double()
    Public DisplacedResults As Double()
    Public AuxResults As Double()

End Structure
