' Stand-in for the host's TPD type library: the energy centre interface.
Public Interface IEnergyCentre
    Function GetTSDData(index As Integer) As TSDData
End Interface
