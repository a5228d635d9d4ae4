Imports TPDx2021

Partial Public Class SBEMSecondaryCircPumpEnergy

    ''' <summary>
    ''' Adds the circuit's secondary circulation pump energy (Wh) for each month into slots 0-11:
    ''' the stored peak pump power (kW) running every hour of the month. A circuit that is not a T
    ''' adds nothing.
    ''' </summary>
    Private Shared Sub AddPumpEnergyToArray(Of T As BaseSecondaryCirculationCircuit)(ByVal fs As FileSet, ByVal circuit As BaseCircuit, ByVal energy As Double())
        Dim c As T = TryCast(circuit, T)
        If c Is Nothing Then Return
        For m = 0 To 11
            energy(m) += c.BRUKLGroupPumpPeakPower * 1000 * TimePeriods.GetNoOfDaysInMonth(m + 1) * 24
        Next
    End Sub

End Class
