' Stand-in for the host's TAS3D 3D model library: the document's store of CBDM calculations.
Public Interface IWrCBDM_Data
    Function AddCBDM_Calc() As WrCBDM_Calc
    Function GetCBDM_Calc(index As Integer) As WrCBDM_Calc
End Interface
