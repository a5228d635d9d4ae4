Imports TPDi

''' <summary>Sizing one chilled beam type for one zone.</summary>
Public Class ChilledBeamSizerTests

    ''' <summary>A passive beam on 2 kW, water 14 to 16 degC, one beam allowed by the flow bounds, 1.0 to 2.0 m
    ''' in 0.1 m steps, with a capacity per metre that only the 2.0 m beam meets.</summary>
    <Fact>
    Public Sub Sizer_FindsTheLongestLengthWhenOnlyItMeetsTheLoad()
        Dim sizer As New ChilledBeamSizer With {
            .tpdZoneCoolingLoad = 2000, .tpdZoneUpperLimit = 24, .tpdChilledWaterFlowTemp = 14, .tpdChilledWaterReturnTemp = 16,
            .tpdCoolingfluidCp = 4186, .minMassFlowRate = 0.2, .maxMassFlowRate = 1, .minBeamLength = 1, .maxBeamLength = 2,
            .beamLengthIncrement = 0.1, .coolingQEquation = 1, .coolingdPEquation = 1}
        Dim flow = CSng(2000 / (2 * 4186))
        sizer.constanta = CSng(2000 / (1.95 * sizer.QCoolingLookup(1, 1, 9, 0, 1, flow)))

        sizer.CalcBeamDesignValues()

        Assert.True(sizer.bValid, sizer.strStatus)
        Assert.Equal(1, sizer.NoBeams)
        Assert.Equal(2.0, sizer.beamLength, 3)
    End Sub
End Class
