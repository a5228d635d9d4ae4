Imports TPDx

''' <summary>Zone components written into the plant document's system zones.</summary>
Public Class ZoneComponentTests

    ''' <summary>A DX unit with a fan on an ASHRAE system (a PTHP): it is written with the ASHRAE sized flows, half
    ''' the design flow and 0.3 as minimum.</summary>
    <Fact>
    Public Sub Export_DXUnitOnAnAshraeSystem_SizesItsFlowsAsAshrae()
        Dim unit As New compFanCoilUnit(New npoPTHP(), New compFan(), Nothing, Nothing, tpdxEnums.ZoneCompPositionType.Terminal, True)

        Dim dx = CType(unit.Export(New TPD.DXCoilUnit(), False), TPD.DXCoilUnit)

        Assert.Equal(TPD.tpdFlowRateType.tpdFlowRateSized, dx.DesignFlowType)
        Assert.Equal({0.5, 0.3}, {dx.DesignFlowRate.SizeFraction, dx.MinimumFlowRate.SizeFraction})
    End Sub

    ''' <summary>A fan coil unit with a fan: its fan's part-load table is keyed on the unit's part load, so the points 0-100
    ''' are load percentages, not hours of the day.</summary>
    <Fact>
    Public Sub Export_FanCoilUnit_PartLoadTableIsKeyedOnPartLoad()
        Dim unit As New compFanCoilUnit(New sysFancoil(), New compFan(), Nothing, Nothing, tpdxEnums.ZoneCompPositionType.Terminal, False)

        Dim fcu = CType(unit.Export(New TPD.FanCoilUnit(), False), TPD.FanCoilUnit)

        Assert.Equal(TPD.tpdProfileDataVariableType.tpdProfileDataVariablePartLoad, fcu.PartLoad.GetModifierTable(1).GetVariable(1))
    End Sub
End Class
