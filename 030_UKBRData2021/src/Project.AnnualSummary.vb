' Builds the yearly figures for one HVAC system, or one zonal member, from three sources: zone
' areas from the building, fan results read from the TPD system, and circuit results passed in
' through resDict keyed by circuit. Each distinct heating or cooling group then takes a share of
' its circuit's fuel and pump energy, equal to its part of the circuit's group demand.
' Efficiencies and the auxiliary total are worked out last, from the sums that both loops build
' up.
Imports System.Collections.ObjectModel
Imports TPDx2021

Partial Public Class Project

    ''' <summary>
    ''' Annual figures of one system, or of one member of a zonal system, from the plant results:
    ''' the demand of the heating and cooling groups its coils and emitters sit on, the fuel and
    ''' pump energy of each group's circuit in proportion to that demand, the circuit's generator
    ''' efficiency, the energy of its own fans and the floor area of the zones it serves.
    ''' </summary>
    Private Function GetAnnualSummary(hvac As HVACBase, tpdSystem As TPD.System, tpddoc As TPD.TPDDoc, isMember As Boolean, resDict As Dictionary(Of BaseCircuit, Collection(Of ResultContainer))) As HelperClasses.UKBRAnnualSummary
        Dim summ As New HelperClasses.UKBRAnnualSummary
        ' A member counts only its own zone. Otherwise every zone of the system is counted.
        Dim zones As IEnumerable(Of TPDx2021.Zone) = If(isMember, {hvac.Zone}, CType(hvac, HVACSystem).Zones)
        For Each z In zones
            summ.AreaServed += Building.GetZoneByGUID(z.GUID).Area
        Next
        Dim groups As New List(Of BaseGroup)
        For Each c As compBase In hvac.Components
            If TypeOf c Is compHeatCoil Then groups.Add(CType(c, compHeatCoil).HeatingGroup)
            If TypeOf c Is compZoneHeating Then groups.Add(CType(c, compZoneHeating).Group)
            If TypeOf c Is compCoolCoil Then groups.Add(CType(c, compCoolCoil).CoolGroup)
            ' Matching fans are found by scanning the TPD system's components from index 1 and
            ' comparing GUIDs. Without a TPD system, no fan energy is added.
            If TypeOf c Is compFan AndAlso tpdSystem IsNot Nothing Then
                For i = 1 To tpdSystem.GetComponentCount
                    Dim fan As TPD.Fan = TryCast(tpdSystem.GetComponent(i), TPD.Fan)
                    If fan IsNot Nothing AndAlso fan.GUID = c.GUID Then
                        Dim vals As Array = fan.GetResultsData(TPD.tpdResultsPeriod.tpdResultsAnnual, TPD.tpdCombinerType.tpdCombinerNone, 9, 1, 8760)
                        summ.AnnualFanConsumption += New ResultContainer(fan, ResultCategoryType.ResultCatFanElectricity, Nothing, vals).GetAnnualValue
                    End If
                Next
            End If
        Next
        ' Distinct stops a group shared by several coils or emitters from being counted twice.
        For Each g In groups.Distinct()
            If g Is Nothing OrElse g.Circuit Is Nothing OrElse Not resDict.ContainsKey(g.Circuit) Then Continue For
            Dim res As Collection(Of ResultContainer) = resDict(g.Circuit)
            Dim heating As Boolean = TypeOf g Is HeatGroup
            ' With grp set to Nothing, the sum covers every result of that type on the circuit.
            ' With a group, it covers only that group's results.
            Dim annual = Function(t As ResultCategoryType, grp As BaseGroup) res.Where(Function(r) r.Type = t AndAlso (grp Is Nothing OrElse r.Obj Is grp)).Sum(Function(r) CDbl(r.GetAnnualValue))
            Dim demandType As ResultCategoryType = If(heating, ResultCategoryType.HeatGroupDemand, ResultCategoryType.CoolGroupDemand)
            Dim groupDemand As Double = annual(demandType, g)
            Dim circuitDemand As Double = annual(demandType, Nothing)
            ' For example, a group demand of 30 on a circuit demand of 120 gives a share of 0.25,
            ' so a quarter of the circuit's fuel and pump energy is charged here.
            Dim share As Double = If(circuitDemand = 0, 0, groupDemand / circuitDemand)
            Dim generated As Double = annual(If(heating, ResultCategoryType.HeatingDemand, ResultCategoryType.CoolingDemand), Nothing)
            Dim fuel As Double = annual(If(heating, ResultCategoryType.BoilerHeatingConsumption, ResultCategoryType.ChillerCoolingConsumption), Nothing)
            summ.AnnualPumpConsumption += annual(ResultCategoryType.PumpDemand, Nothing) * share
            If heating Then
                summ.AnnualHeatingDemand += groupDemand
                summ.AnnualHeatingConsumption += fuel * share
                ' This is a whole-circuit ratio that each group overwrites, so the last heating
                ' group with non-zero fuel sets it.
                If fuel <> 0 Then summ.HeatingGeneratorEfficiency = generated / fuel
            Else
                summ.AnnualCoolingDemand += groupDemand
                summ.AnnualCoolingConsumption += fuel * share
                If fuel <> 0 Then summ.CoolingGeneratorEfficiency = generated / fuel
            End If
        Next
        ' When no consumption was charged, this is left unset rather than divided by zero.
        If summ.AnnualHeatingConsumption <> 0 Then summ.SeasonalHeatingSystemEfficiency = summ.AnnualHeatingDemand / summ.AnnualHeatingConsumption
        If summ.AnnualCoolingConsumption <> 0 Then summ.SeasonalCoolingSystemEfficiency = summ.AnnualCoolingDemand / summ.AnnualCoolingConsumption
        summ.AnnualAuxiliaryConsumption = summ.AnnualFanConsumption + summ.AnnualPumpConsumption
        Return summ
    End Function

End Class
