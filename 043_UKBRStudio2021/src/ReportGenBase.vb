''' <summary>
''' Holds the report panel and offers shared helpers that turn one file set of a run into a
''' per-floor-area breakdown by end use: heating, cooling, DHW, lighting, auxiliary, equipment and
''' displaced electricity. A caller first maps a group number of 1 to 3 to the actual, notional or
''' reference set with GetBuildingInfoFromGroupInteger, then passes that set and its analysis type
''' to one of the Generate functions for CO2, primary energy, consumption or demand figures. Only
''' the reference analysis reads the reference auxiliary series, and displaced electricity is
''' subtracted for the other analyses only. Derived generators fill the panel set in the
''' constructor.
''' </summary>
Public MustInherit Class ReportGenBase
    ''' <summary>
    ''' The panel that derived generators write data sources, rows and parameters into; the
    ''' constructor rejects Nothing, so it is always set.
    ''' </summary>
    Protected ReportView As CYDAFEN.ReportGenerator.pnlMain

    Public Sub New(ByRef rptView As CYDAFEN.ReportGenerator.pnlMain)
        ' Failing here means derived classes can use ReportView without null checks.
        If rptView Is Nothing Then Throw New ArgumentNullException(NameOf(rptView))
        ReportView = rptView
    End Sub

    ''' <summary>
    ''' Any group other than 1, 2 or 3 matches no case, so all three ByRef outputs keep the values
    ''' the caller passed in.
    ''' </summary>
    Protected Shared Sub GetBuildingInfoFromGroupInteger(group As Integer, run As UKBRData2021.Run, ByRef _set As UKBRData2021.FileSet, ByRef typeStr As String, ByRef _type As UKBRData2021.EPCAnalysis)
        Select Case group
            Case 1
                _set = run.ActualFileSet
                _type = UKBRData2021.EPCAnalysis.ACTUAL
                typeStr = "Actual"
            Case 2
                _set = run.NotionalFileSet
                _type = UKBRData2021.EPCAnalysis.NOTIONAL
                typeStr = "Notional"
            Case 3
                _set = run.ReferenceFileSet
                _type = UKBRData2021.EPCAnalysis.REFERENCE
                typeStr = "Reference"
        End Select
    End Sub

    Protected Shared Function GenerateEPCEnergyUseObjectForCO2EmissionsResults(_set As UKBRData2021.FileSet, _type As UKBRData2021.EPCAnalysis) As CYDAFEN.ReportGenerator.objEPCEnergyUse
        ' Returns Nothing when the set or its result set is missing, so callers must handle a
        ' Nothing result.
        If _set?.ResultSet Is Nothing Then Return Nothing

        ' Each end use takes element 0 of the annual series, which is the single annual value, and
        ' divides it by floor area. For example, 5000 heating emissions over 1000 floor area gives
        ' 5. A zero floor area yields Infinity or NaN rather than an exception, because this is
        ' Double arithmetic.
        Dim bldgInfo As New CYDAFEN.ReportGenerator.objEPCEnergyUse With {.Area = _set.ResultSet.FloorArea,
                                                                      .Heating = _set.ResultSet.Heating.CalculateCO2Emissions(UKBRData2021.ResultTimeStepType.Annual)(0) / _set.ResultSet.FloorArea,
                                                                      .Cooling = _set.ResultSet.Cooling.CalculateCO2Emissions(UKBRData2021.ResultTimeStepType.Annual)(0) / _set.ResultSet.FloorArea,
                                                                      .DHW = _set.ResultSet.DHW.CalculateCO2Emissions(UKBRData2021.ResultTimeStepType.Annual)(0) / _set.ResultSet.FloorArea,
                                                                      .Lighting = _set.ResultSet.Lighting.CalculateCO2Emissions(UKBRData2021.ResultTimeStepType.Annual)(0) / _set.ResultSet.FloorArea,
                                                                      .Equipment = _set.ResultSet.Equipment.CalculateCO2Emissions(UKBRData2021.ResultTimeStepType.Annual)(0) / _set.ResultSet.FloorArea}
        ' The reference analysis has its own auxiliary series; actual and notional share the
        ' normal one.
        If _type = UKBRData2021.EPCAnalysis.REFERENCE Then
            bldgInfo.Auxiliary = _set.ResultSet.AuxiliaryReference.CalculateCO2Emissions(UKBRData2021.ResultTimeStepType.Annual)(0) / _set.ResultSet.FloorArea
        Else
            bldgInfo.Auxiliary = _set.ResultSet.Auxiliary.CalculateCO2Emissions(UKBRData2021.ResultTimeStepType.Annual)(0) / _set.ResultSet.FloorArea
        End If
        If _type = UKBRData2021.EPCAnalysis.ACTUAL Or _type = UKBRData2021.EPCAnalysis.NOTIONAL Then
            ' Displaced electricity is subtracted from DispElec and divided by shell-and-core
            ' floor area, not FloorArea, so its denominator differs from the other end uses.
            bldgInfo.DispElec -= _set.ResultSet.DisplacedElectricityLimited.CalculateCO2Emissions(UKBRData2021.ResultTimeStepType.Annual)(0) / _set.ResultSet.ShellAndCoreFloorArea
        End If

        Return bldgInfo
    End Function

    ''' <summary>
    ''' Has the same shape and branches as the CO2 version but asks each series for primary energy
    ''' instead of emissions.
    ''' </summary>
    Protected Shared Function GenerateEPCEnergyUseObjectForPrimaryEnergyResults(_set As UKBRData2021.FileSet, _type As UKBRData2021.EPCAnalysis) As CYDAFEN.ReportGenerator.objEPCEnergyUse
        If _set?.ResultSet Is Nothing Then Return Nothing

        Dim bldgInfo As New CYDAFEN.ReportGenerator.objEPCEnergyUse With {.Area = _set.ResultSet.FloorArea,
                                                                      .Heating = _set.ResultSet.Heating.CalculatePrimaryEnergyConsumption(UKBRData2021.ResultTimeStepType.Annual)(0) / _set.ResultSet.FloorArea,
                                                                      .Cooling = _set.ResultSet.Cooling.CalculatePrimaryEnergyConsumption(UKBRData2021.ResultTimeStepType.Annual)(0) / _set.ResultSet.FloorArea,
                                                                      .DHW = _set.ResultSet.DHW.CalculatePrimaryEnergyConsumption(UKBRData2021.ResultTimeStepType.Annual)(0) / _set.ResultSet.FloorArea,
                                                                      .Lighting = _set.ResultSet.Lighting.CalculatePrimaryEnergyConsumption(UKBRData2021.ResultTimeStepType.Annual)(0) / _set.ResultSet.FloorArea,
                                                                      .Equipment = _set.ResultSet.Equipment.CalculatePrimaryEnergyConsumption(UKBRData2021.ResultTimeStepType.Annual)(0) / _set.ResultSet.FloorArea}
        If _type = UKBRData2021.EPCAnalysis.REFERENCE Then
            bldgInfo.Auxiliary = _set.ResultSet.AuxiliaryReference.CalculatePrimaryEnergyConsumption(UKBRData2021.ResultTimeStepType.Annual)(0) / _set.ResultSet.FloorArea
        Else
            bldgInfo.Auxiliary = _set.ResultSet.Auxiliary.CalculatePrimaryEnergyConsumption(UKBRData2021.ResultTimeStepType.Annual)(0) / _set.ResultSet.FloorArea
        End If
        If _type = UKBRData2021.EPCAnalysis.ACTUAL Or _type = UKBRData2021.EPCAnalysis.NOTIONAL Then
            bldgInfo.DispElec -= _set.ResultSet.DisplacedElectricityLimited.CalculatePrimaryEnergyConsumption(UKBRData2021.ResultTimeStepType.Annual)(0) / _set.ResultSet.ShellAndCoreFloorArea
        End If

        Return bldgInfo
    End Function

    Protected Shared Function GenerateEPCEnergyUseObjectForAnnualConsumption(theSet As UKBRData2021.FileSet, type As UKBRData2021.EPCAnalysis, typeString As String) As CYDAFEN.ReportGenerator.objEPCEnergyUse
        If theSet?.ResultSet Is Nothing Then Return Nothing

        ' Fields are assigned one by one because the later divisions read bldgInfo.Area, which
        ' must be set first.
        Dim bldgInfo As New CYDAFEN.ReportGenerator.objEPCEnergyUse
        bldgInfo.Name = typeString
        bldgInfo.Area = theSet.ResultSet.FloorArea
        ' Divides the annual sum by 1000 times the area. For example, a heating sum of 250000 over
        ' 500 floor area gives 250000 / 500000 = 0.5.
        bldgInfo.Heating = theSet.ResultSet.Heating.SumResults(UKBRData2021.ResultTimeStepType.Annual)(0) / (1000 * bldgInfo.Area)
        bldgInfo.Cooling = theSet.ResultSet.Cooling.SumResults(UKBRData2021.ResultTimeStepType.Annual)(0) / (1000 * bldgInfo.Area)
        bldgInfo.DHW = theSet.ResultSet.DHW.SumResults(UKBRData2021.ResultTimeStepType.Annual)(0) / (1000 * bldgInfo.Area)
        bldgInfo.Lighting = theSet.ResultSet.Lighting.SumResults(UKBRData2021.ResultTimeStepType.Annual)(0) / (1000 * bldgInfo.Area)
        bldgInfo.Equipment = theSet.ResultSet.Equipment.SumResults(UKBRData2021.ResultTimeStepType.Annual)(0) / (1000 * bldgInfo.Area)
        If type = UKBRData2021.EPCAnalysis.REFERENCE Then
            ' Adds to Auxiliary's starting value rather than assigning it.
            bldgInfo.Auxiliary += theSet.ResultSet.AuxiliaryReference.SumResults(UKBRData2021.ResultTimeStepType.Annual)(0) / (1000 * bldgInfo.Area)
        Else
            bldgInfo.Auxiliary += theSet.ResultSet.Auxiliary.SumResults(UKBRData2021.ResultTimeStepType.Annual)(0) / (1000 * bldgInfo.Area)
        End If
        ' Any type other than REFERENCE subtracts displaced electricity here, unlike the explicit
        ' actual-or-notional test in the CO2 and primary energy versions.
        If type <> UKBRData2021.EPCAnalysis.REFERENCE Then
            bldgInfo.DispElec -= theSet.ResultSet.DisplacedElectricityLimited.SumResults(UKBRData2021.ResultTimeStepType.Annual)(0) / (1000 * theSet.ResultSet.ShellAndCoreFloorArea)
        End If

        Return bldgInfo
    End Function

    ''' <summary>
    ''' Unlike the other builders this has no Nothing check, so _set and its ResultSet must be
    ''' present.
    ''' </summary>
    Protected Shared Function GenerateEPCEnergyUseObjectForAnnualDemand(_set As UKBRData2021.FileSet, _type As UKBRData2021.EPCAnalysis) As CYDAFEN.ReportGenerator.objEPCEnergyUse
        Dim bldgInfo As New CYDAFEN.ReportGenerator.objEPCEnergyUse
        bldgInfo.Area = _set.ResultSet.FloorArea
        bldgInfo.Heating = _set.ResultSet.GetHeatingDemand(UKBRData2021.ResultTimeStepType.Annual)(0) / (1000 * bldgInfo.Area)
        bldgInfo.Cooling = _set.ResultSet.GetCoolingDemand(UKBRData2021.ResultTimeStepType.Annual)(0) / (1000 * bldgInfo.Area)
        bldgInfo.DHW = _set.ResultSet.GetDHWDemand(UKBRData2021.ResultTimeStepType.Annual)(0) / (1000 * bldgInfo.Area)
        bldgInfo.Lighting = _set.ResultSet.GetLightingDemand(UKBRData2021.ResultTimeStepType.Annual)(0) / (1000 * bldgInfo.Area)
        ' The analysis type is passed through so the result set can choose which auxiliary series
        ' to use.
        bldgInfo.Auxiliary = _set.ResultSet.GetAuxiliaryDemand(UKBRData2021.ResultTimeStepType.Annual, _type)(0) / (1000 * bldgInfo.Area)
        bldgInfo.Equipment = _set.ResultSet.GetEquipmentDemand(UKBRData2021.ResultTimeStepType.Annual)(0) / (1000 * bldgInfo.Area)
        If _type <> UKBRData2021.EPCAnalysis.REFERENCE Then
            bldgInfo.DispElec -= _set.ResultSet.DisplacedElectricityLimited.SumResults(UKBRData2021.ResultTimeStepType.Annual)(0) / (1000 * _set.ResultSet.ShellAndCoreFloorArea)
        End If

        Return bldgInfo
    End Function

End Class
