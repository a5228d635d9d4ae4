' Stand-in for the host's TAS3D 3D model library: the document's interface for its stored calculations.
Public Interface ITAS3D
    ReadOnly Property Building As Building
    Function GetDaylightCalculationGroup(index As Integer) As ILW_GroupCalculation
    Function GetCBDMData(index As Integer) As WrCBDM_Data
End Interface
