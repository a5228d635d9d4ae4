' Builds a 24-entry secondary-circuit pump energy array for a file set by walking the circuits of
' the template plantroom. For each recognised circuit type, it calls AddPumpEnergyToArray with a
' matching circuit class as the type argument. Boiler tank circuits are passed directly, while
' heat pump and CHP tank circuits pass their DHWCircuit instead. The same array is handed to every
' call, so all contributions land in one result.
Imports TPDx2021

Partial Public Class SBEMSecondaryCircPumpEnergy


    Public Shared Function CalculateSecondaryCircuitPumpEnergy(ByVal fs As FileSet) As Double()
        ' New Double(23) gives indices 0 to 23.
        Dim secondaryCircuitPumpEnergy As Double() = New Double(23) {}

        ' Circuit types not listed in the Select add nothing.
        For Each circuit As TPDx2021.BaseCircuit In fs.TPDxTemplate.Plantroom.Circuits
            Select Case circuit.Type
                Case tpdxEnums.CircuitType.D_BoilerTank
                    AddPumpEnergyToArray(Of dcircBoilerTank)(fs, circuit, secondaryCircuitPumpEnergy)
                Case tpdxEnums.CircuitType.D_BoilerTankSHW
                    AddPumpEnergyToArray(Of dcircBoiler1TankSHW)(fs, circuit, secondaryCircuitPumpEnergy)
                Case tpdxEnums.CircuitType.D_Boiler2TankSHW
                    AddPumpEnergyToArray(Of dcircBoiler2TankSHW)(fs, circuit, secondaryCircuitPumpEnergy)
                Case tpdxEnums.CircuitType.circHeatpumpTank
                    ' TryCast yields Nothing when the circuit object is not of the expected class,
                    ' and that circuit is then skipped without error.
                    Dim heatPumpTankCircuit As TPDx2021.hdcircBoilerTank = TryCast(circuit, TPDx2021.hdcircBoilerTank)
                    If heatPumpTankCircuit IsNot Nothing Then AddPumpEnergyToArray(Of dcircTank)(fs, heatPumpTankCircuit.DHWCircuit, secondaryCircuitPumpEnergy)
                Case tpdxEnums.CircuitType.circHeatpump1TankSHW
                    Dim heatpump1TankSHWcircuit As TPDx2021.hdcircBoiler1TankSHW = TryCast(circuit, TPDx2021.hdcircBoiler1TankSHW)
                    If heatpump1TankSHWcircuit IsNot Nothing Then AddPumpEnergyToArray(Of dcircTank)(fs, heatpump1TankSHWcircuit.DHWCircuit, secondaryCircuitPumpEnergy)
                Case tpdxEnums.CircuitType.circHeatpump2TankSHW
                    Dim heatpump2TankSHWcircuit As TPDx2021.hdcircBoiler2TankSHW = TryCast(circuit, TPDx2021.hdcircBoiler2TankSHW)
                    If heatpump2TankSHWcircuit IsNot Nothing Then AddPumpEnergyToArray(Of dcirc2Tank)(fs, heatpump2TankSHWcircuit.DHWCircuit, secondaryCircuitPumpEnergy)
                Case tpdxEnums.CircuitType.HD_BoilerCHPTank
                    Dim CHPTankCircuit As TPDx2021.hdcircBoilerCHPTank = TryCast(circuit, TPDx2021.hdcircBoilerCHPTank)
                    If CHPTankCircuit IsNot Nothing Then AddPumpEnergyToArray(Of dcircBoilerExchTank)(fs, CHPTankCircuit.DHWCircuit, secondaryCircuitPumpEnergy)
            End Select
        Next

        Return secondaryCircuitPumpEnergy
    End Function

End Class
