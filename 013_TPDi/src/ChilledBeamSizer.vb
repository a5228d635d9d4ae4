Imports System.Resources

''' <summary>
''' Sizes one chilled beam type for one zone. Callers fill the public inputs, call
''' CalcBeamDesignValues, then read the outputs, bValid and strStatus, or ScheduleString.
''' </summary>
Public Class ChilledBeamSizer

    ''' <summary>
    ''' Status messages and schedule labels are looked up by key from the project's resources.
    ''' </summary>
    Dim rm As ResourceManager = My.Resources.ResourceManager

    ''' CIC BEAM VARIABLES
    'TPD Information
    Public tpdZoneCoolingLoad As Single
    Public tpdZoneHeatingLoad As Single
    Public tpdZoneSupplyAirVolume As Single
    Public tpdZoneUpperLimit As Single
    Public tpdZoneLowerLimit As Single
    Public tpdChilledWaterFlowTemp As Single
    Public tpdChilledWaterReturnTemp As Single
    Public tpdHotWaterFlowTemp As Single
    Public tpdHotWaterReturnTemp As Single
    Public tpdCoolingfluidCp As Single
    Public tpdHeatingfluidCp As Single
    Public tpdIsActive As Boolean

    'TBD Zone Information
    Public tbdCoolingRadiantProportion As Single
    Public tbdHeatingRadiantProportion As Single
    Public tpdZoneName As String

    'Beam Information
    Public strName As String
    Public strDescription As String
    Public bActive As Boolean

    'Calculated beam performance information
    Public minMassFlowRate As Single
    ''' <summary>
    ''' Per-beam water flow bounds. The max sets the starting beam count, and the min is both the
    ''' lowest zone flow accepted and the floor for flow per beam while beams are added.
    ''' </summary>
    Public maxMassFlowRate As Single
    Public minMassFlowRateHeating As Single
    Public maxMassFlowRateHeating As Single
    Public minBeamLength As Single
    Public maxBeamLength As Single
    ''' <summary>
    ''' Step of the length search. A found length is minBeamLength plus a multiple of this, which is
    ''' why ScheduleString rounds length to one decimal place.
    ''' </summary>
    Public beamLengthIncrement As Single = 0.1
    ''' <summary>
    ''' constanta scales the cooling capacity of codes 1 and 2 only. constantb and constantc are
    ''' used only by the cooling pressure drop of code 1.
    ''' </summary>
    Public constanta As Single
    Public constantb As Single
    Public constantc As Single

    Public minVdividedbyL As Single
    Public maxVdividedbyL As Single

    ''' <summary>
    ''' Codes picking which formula each lookup uses. A code with no case gives 0, so no length ever
    ''' meets the load.
    ''' </summary>
    Public coolingQEquation As Integer
    Public heatingQEquation As Integer
    Public coolingdPEquation As Integer
    Public heatingdPEquation As Integer

    'Required Beam information input by calling program
    Public RadiantProportion As Single
    Public TotalAreaCWMassFlowRate As Single 'Total zone CW mass flow if beam was 100% radiant.
    Public NoBeams As Single  'Number of beams required on TPD zone.
    Public MassFlowRatePerBeam As Single 'Mass flow rate per beam = zone total CW mass flow / no of beams
    Public coolingLoadPerBeam As Single 'Cooling load per beam = total cooling load / no of beams
    Public beamSupplyAirVolume As Single 'Air volume per beam = total supply air volume / no of beams
    Public dT As Single 'Difference between set point temperature and average water temperature
    Public beamLength As Single

    'Beam calculated performance output
    Public QHeating As Single 'Heating capacity Q
    Public dPHeating As Single 'Pressure drop
    Public QCooling As Single 'Cooling capacity Q
    Public dPCooling As Single 'Pressure drop

    ''' ECO Heating
    Public HeatingTotalAreaCWMassFlowRate As Single
    Public HeatingNoBeams As Single
    Public HeatingMassFlowRatePerBeam As Single
    Public HeatingLoadPerBeam As Single
    Public HeatingDeltaT As Single
    Public HeatingBeamSupplyAirVolume As Single
    Public HeatingBeamLength As Single

    ''' <summary>
    ''' Both are reset at the start of CalcBeamDesignValues, so they describe only the last run.
    ''' </summary>
    Public bValid As Boolean = True
    Public strStatus As String = ""

    ''' <summary>
    ''' Cooling is sized first. Heating is sized only for an active zone, and then both are forced
    ''' onto one beam count and length.
    ''' </summary>
    Sub CalcBeamDesignValues()

        'Reset values
        Dim i As Single
        Dim j As Single
        ' A length of 0 means "not found" and is tested after each search, so both lengths must
        ' start at 0.
        beamLength = 0
        HeatingBeamLength = 0
        strStatus = ""
        bValid = True

        'Calculate required zone CW mass flow if beam was 100% radiant
        TotalAreaCWMassFlowRate = tpdZoneCoolingLoad / ((tpdChilledWaterReturnTemp - tpdChilledWaterFlowTemp) * tpdCoolingfluidCp)

        'Check that TotalAreaCWMassFlowRate >= minMassFlowRate or else fail
        If (TotalAreaCWMassFlowRate < minMassFlowRate) Then
            bValid = False
            strStatus = rm.GetString("STR_MassFlowRateBelowMin")
            Exit Sub
        End If

        'Calculate required number of beams for zone
        NoBeams = Math.Ceiling(TotalAreaCWMassFlowRate / maxMassFlowRate)

        'Calculate dT (use average chilled water temperature) 
        dT = tpdZoneUpperLimit - ((tpdChilledWaterFlowTemp + tpdChilledWaterReturnTemp) / 2) 'zone cooling set point - chiller water average temperature

        'Cooling - Loop for number of beams and calcualte beam length for selected equation that delivers value <= water flow rate per beam
        Dim bcountb As Boolean = False
        ' Example: load 2000, water 14 to 16, Cp 4186 gives a zone flow of 2000 / (2 * 4186) =
        ' 0.239. With max 0.1 this starts at ceiling(2.39) = 3 beams. With min 0.02 it tries up to
        ' 11 beams, since 0.239 / 12 = 0.0199 is not above 0.02. A zone flow equal to the min
        ' passes the check above but never enters this loop.
        While ((TotalAreaCWMassFlowRate / NoBeams) > (minMassFlowRate))
            MassFlowRatePerBeam = TotalAreaCWMassFlowRate / NoBeams
            coolingLoadPerBeam = tpdZoneCoolingLoad / NoBeams
            beamSupplyAirVolume = tpdZoneSupplyAirVolume / NoBeams

            QCooling = 0
            ' Lengths are tried shortest first, so the kept length is the shortest on the grid
            ' that meets the per-beam load.
            For k As Integer = 0 To CInt(Math.Floor((maxBeamLength - minBeamLength) / beamLengthIncrement + 0.001))
                i = minBeamLength + k * beamLengthIncrement
                ' Example dT: set point 24 with water 14 to 16 gives 24 - 15 = 9. Codes 3 to 14
                ' return 0 when air per metre is outside their band, so those lengths simply fail
                ' the test.
                QCooling = QCoolingLookup(coolingQEquation, i, dT, beamSupplyAirVolume, constanta, MassFlowRatePerBeam)
                If (QCooling >= coolingLoadPerBeam) Then
                    beamLength = i
                    bcountb = True
                    Exit For
                End If
            Next

            ' bcountb is set only when a length is found, so the beam count that worked is kept.
            If bcountb = True Then
                Exit While
            End If

            ' Another beam divides flow, load and air among more beams. For example, 0.239 / 3 =
            ' 0.080 becomes 0.239 / 4 = 0.060.
            NoBeams += 1
        End While

        ' Processing continues after this. The pressure drop is computed for length 0, and a later
        ' heating failure replaces this status.
        If (beamLength = 0) Then
            strStatus = rm.GetString("STR_NoAvailableBeamLengthCooling")
            bValid = False
        End If

        'Calculate dP Pressure Drop for beam
        dPCooling = dPCoolingLookup(coolingdPEquation, beamLength, constantb, constantc, MassFlowRatePerBeam)

        'For passive beams, only do cooling
        If (tpdIsActive) Then
            ' A zone flagged active needs heating, and a beam that is not active cannot supply it.
            ' The result is marked invalid, and the cooling figures already computed are kept.
            If (Not bActive) Then
                bValid = False
                strStatus = rm.GetString("STR_PassiveNoHeating")
                Exit Sub
            End If

            'Do Heating - Loop for number of beams and calcualte beam length for selected equation that delivers value <= water flow rate per beam
            HeatingTotalAreaCWMassFlowRate = tpdZoneHeatingLoad / ((tpdHotWaterFlowTemp - tpdHotWaterReturnTemp) * tpdHeatingfluidCp)
            'Check that HeatingTotalAreaCWMassFlowRate >= minMassFlowRateHeating else fail
            If (HeatingTotalAreaCWMassFlowRate < minMassFlowRateHeating) Then
                ' The same message key is used as for cooling, so the status does not tell which
                ' water circuit was too low.
                bValid = False
                strStatus = rm.GetString("STR_MassFlowRateBelowMin")
                Exit Sub
            End If

            'Calculate required number of beams for zone
            HeatingNoBeams = Math.Ceiling(HeatingTotalAreaCWMassFlowRate / maxMassFlowRateHeating)

            'Calculate dT (use average hot water temperature) 
            HeatingDeltaT = (tpdHotWaterFlowTemp + tpdHotWaterReturnTemp) / 2 - tpdZoneLowerLimit 'hot water average temperature - zone heating set point

            'Calculate beam length
            Dim bcounth As Boolean = False
            ' Same search as for cooling, using the heating flow bounds. Example HeatingDeltaT:
            ' water 45 to 35 with set point 21 gives 40 - 21 = 19.
            While (HeatingTotalAreaCWMassFlowRate / HeatingNoBeams) > (minMassFlowRateHeating)
                HeatingMassFlowRatePerBeam = HeatingTotalAreaCWMassFlowRate / HeatingNoBeams
                HeatingLoadPerBeam = tpdZoneHeatingLoad / HeatingNoBeams
                HeatingBeamSupplyAirVolume = tpdZoneSupplyAirVolume / HeatingNoBeams

                QHeating = 0
                ' Heating uses the same length range and step as cooling.
                For k As Integer = 0 To CInt(Math.Floor((maxBeamLength - minBeamLength) / beamLengthIncrement + 0.001))
                    j = minBeamLength + k * beamLengthIncrement
                    QHeating = QHeatingLookup(heatingQEquation, j, HeatingDeltaT, HeatingBeamSupplyAirVolume, HeatingMassFlowRatePerBeam)
                    If QHeating >= HeatingLoadPerBeam Then
                        HeatingBeamLength = j
                        bcounth = True
                        Exit For
                    End If
                Next

                If bcounth = True Then
                    Exit While
                End If

                HeatingNoBeams += 1
            End While

            ' As with cooling, processing continues to the shared selection below.
            If (HeatingBeamLength = 0) Then
                strStatus = rm.GetString("STR_NoAvailableBeamLengthHeating")
                bValid = False
            End If

            'Calculate pressure drop for beam
            dPHeating = dPHeatingLookup(heatingdPEquation, HeatingBeamLength, HeatingMassFlowRatePerBeam)

            'Final check is to use the larger number of beams and the larger beam length for both cooling and heating, then re-do the performance calculations
            ' This is to make sure there are no mis-matches between field inputs and chilled beams as there are no passive-only chilled beams!
            NoBeams = Math.Max(NoBeams, HeatingNoBeams)
            HeatingNoBeams = NoBeams
            beamLength = Math.Max(beamLength, HeatingBeamLength)
            HeatingBeamLength = beamLength

            'Cooling performance
            MassFlowRatePerBeam = TotalAreaCWMassFlowRate / NoBeams
            coolingLoadPerBeam = tpdZoneCoolingLoad / NoBeams
            beamSupplyAirVolume = tpdZoneSupplyAirVolume / NoBeams
            QCooling = QCoolingLookup(coolingQEquation, beamLength, dT, beamSupplyAirVolume, constanta, MassFlowRatePerBeam)
            dPCooling = dPCoolingLookup(coolingdPEquation, beamLength, constantb, constantc, MassFlowRatePerBeam)

            'Heating performance
            HeatingMassFlowRatePerBeam = HeatingTotalAreaCWMassFlowRate / HeatingNoBeams
            HeatingLoadPerBeam = tpdZoneHeatingLoad / HeatingNoBeams
            HeatingBeamSupplyAirVolume = tpdZoneSupplyAirVolume / HeatingNoBeams
            QHeating = QHeatingLookup(heatingQEquation, HeatingBeamLength, HeatingDeltaT, HeatingBeamSupplyAirVolume, HeatingMassFlowRatePerBeam)
            dPHeating = dPHeatingLookup(heatingdPEquation, HeatingBeamLength, HeatingMassFlowRatePerBeam)

            If (QCooling < coolingLoadPerBeam) Then
                strStatus = rm.GetString("STR_NoAvailableBeamLengthCooling")
                bValid = False
            End If
            If (QHeating < HeatingLoadPerBeam) Then
                strStatus = rm.GetString("STR_NoAvailableBeamLengthHeating")
                bValid = False
            End If

        End If

    End Sub

    ''' <summary>
    ''' Lookup Cooling Performance Data
    ''' </summary>
    Function QCoolingLookup(enumEquation As Integer, L As Double, deltaT As Double, V As Double, a As Double, m As Double) As Double
        Dim dReturn As Double = 0
        ' Codes 1 and 2 scale by constanta and ignore air volume. Codes 3 to 14 are the C3, C4 and
        ' C5 manifolds, each at 100, 80, 60 and 40 Pa in that order, and they use air volume
        ' instead.
        Select Case enumEquation
            Case 1
                dReturn = CICBXWingManifoldC1(L, deltaT, a, m)
            Case 2
                dReturn = CICBXWingManifoldC2(L, deltaT, a, m)
            Case 3
                dReturn = ECOManifoldTypeC3_100Pa(L, deltaT, V, m)
            Case 4
                dReturn = ECOManifoldTypeC3_80Pa(L, deltaT, V, m)
            Case 5
                dReturn = ECOManifoldTypeC3_60Pa(L, deltaT, V, m)
            Case 6
                dReturn = ECOManifoldTypeC3_40Pa(L, deltaT, V, m)
            Case 7
                dReturn = ECOManifoldTypeC4_100Pa(L, deltaT, V, m)
            Case 8
                dReturn = ECOManifoldTypeC4_80Pa(L, deltaT, V, m)
            Case 9
                dReturn = ECOManifoldTypeC4_60Pa(L, deltaT, V, m)
            Case 10
                dReturn = ECOManifoldTypeC4_40Pa(L, deltaT, V, m)
            Case 11
                dReturn = ECOManifoldTypeC5_100Pa(L, deltaT, V, m)
            Case 12
                dReturn = ECOManifoldTypeC5_80Pa(L, deltaT, V, m)
            Case 13
                dReturn = ECOManifoldTypeC5_60Pa(L, deltaT, V, m)
            Case 14
                dReturn = ECOManifoldTypeC5_40Pa(L, deltaT, V, m)
            Case Else
                dReturn = 0
        End Select
        Return dReturn
    End Function

    ''' <summary>
    ''' Lookup Heating Performance Data
    ''' </summary>
    Function QHeatingLookup(enumEquation As Integer, L As Double, deltaT As Double, V As Double, m As Double) As Double
        Dim dReturn As Double = 0
        ' Codes 1 to 4 are 100, 80, 60 and 40 Pa in that order.
        Select Case enumEquation
            Case 1
                dReturn = ECOHeating_100Pa(L, deltaT, V, m)
            Case 2
                dReturn = ECOHeating_80Pa(L, deltaT, V, m)
            Case 3
                dReturn = ECOHeating_60Pa(L, deltaT, V, m)
            Case 4
                dReturn = ECOHeating_40Pa(L, deltaT, V, m)
            Case Else
                dReturn = 0
        End Select
        Return dReturn
    End Function

    ''' <summary>
    ''' Lookup Cooling Pressure Drop Data
    ''' </summary>
    Function dPCoolingLookup(enumEquation As Integer, L As Double, b As Double, c As Double, m As Double) As Double
        Dim dReturn As Double = 0
        ' These codes do not match the capacity codes. C3 is code 2 here but codes 3 to 6 for
        ' capacity, so the two settings must be chosen together.
        Select Case enumEquation
            Case 1
                dReturn = XWingPressureDrop(b, m, L, c)
            Case 2
                dReturn = ECOC3PressureDrop(m, L)
            Case 3
                dReturn = ECOC4PressureDrop(m, L)
            Case 4
                dReturn = ECOC5PressureDrop(m, L)
            Case Else
                dReturn = 0
        End Select
        Return dReturn
    End Function

    ''' <summary>
    ''' Lookup Heating Pressure Drop Data
    ''' </summary>
    Function dPHeatingLookup(enumEquation As Integer, L As Double, m As Double) As Double
        Dim dReturn As Double = 0
        ' Only code 1 has a formula. Any other code reports a drop of 0.
        Select Case enumEquation
            Case 1
                dReturn = ECOHeatingPressureDrop(m, L)
            Case Else
                dReturn = 0
        End Select
        Return dReturn
    End Function


    ''' <summary>
    ''' C-Line C1 Manifold Cooling Capacity Calculation
    ''' </summary>
    Function CICBXWingManifoldC1(L As Double, deltaT As Double, a As Double, m As Double) As Double
        ' Capacity is length times dT times a fifth-order polynomial in flow per beam, scaled by
        ' a.
        Return L * deltaT * a * (7098068.8 * m ^ 5 - 2378266.64 * m ^ 4 + 313366.55 * m ^ 3 - 20912.46 * m ^ 2 + 780.13 * m + 19.66)
    End Function

    ''' <summary>
    ''' C-Line C2 Manifold Cooling Capacity Calculation
    ''' </summary>
    Function CICBXWingManifoldC2(L As Double, deltaT As Double, a As Double, m As Double) As Double
        Return L * deltaT * a * (7044713.7 * m ^ 5 - 2137867.8 * m ^ 4 + 254807.1 * m ^ 3 - 15933.78 * m ^ 2 + 632.89 * m + 17.53)
    End Function

    ''' <summary>
    ''' C-Line Pressure Drop Calculation
    ''' </summary>
    Function XWingPressureDrop(b As Double, m As Double, L As Double, c As Double) As Double
        ' A fixed term in flow squared plus a term that grows with length.
        Return (b * m ^ 2) + (L * (c * m ^ 1.75))
    End Function


#Region "ECO Cooling Performance "

    ''' <summary>
    ''' ECO Manifold Type C3 100Pa Cooling Capacity Calculation
    ''' </summary>
    Function ECOManifoldTypeC3_100Pa(L As Double, deltaT As Double, V As Double, m As Double) As Double
        Dim dReturn As Double = 0
        ' V / L is air volume per unit length. Outside the band the result is 0, so short beams
        ' with too much air per unit length are rejected before capacity counts. For example, V =
        ' 30 passes at L = 2 (15) but fails at L = 1 (30). The bands narrow as pressure falls: 6
        ' to 24, 5 to 22, 4.3 to 19.6, 3.3 to 16.
        If (V / L >= 6 And V / L <= 24) Then
            ' A cubic in flow whose four coefficients are each quadratics in V / L.
            dReturn = L * deltaT * ((-25.31 * (V / L) ^ 2 + 1143.9 * (V / L) + 27525) * m ^ 3 - (((V / L) ^ 2) * -10.706 + 487.17 * (V / L) + 6637.8) * m ^ 2 + (((V / L) ^ 2) * -1.675 + 77.317 * (V / L) + 469.5) * m + (((V / L) ^ 2) * -0.015 + 0.6797 * (V / L) + 15.242))
        End If
        Return dReturn
    End Function

    ''' <summary>
    ''' ECO Manifold Type C3 80Pa Cooling Capacity Calculation
    ''' </summary>
    Function ECOManifoldTypeC3_80Pa(L As Double, deltaT As Double, V As Double, m As Double) As Double
        Dim dReturn As Double = 0
        If (V / L >= 5 And V / L <= 22) Then
            dReturn = L * deltaT * ((-14.401 * (V / L) ^ 2 + 959.29 * (V / L) + 26412) * m ^ 3 - (((V / L) ^ 2) * -7.8042 + 414.92 * (V / L) + 6346.1) * m ^ 2 + (((V / L) ^ 2) * -1.5147 + 70.715 * (V / L) + 434.71) * m + (((V / L) ^ 2) * -0.0161 + 0.6652 * (V / L) + 15.409))
        End If
        Return dReturn
    End Function

    ''' <summary>
    ''' ECO Manifold Type C3 60Pa Cooling Capacity Calculation
    ''' </summary>
    Function ECOManifoldTypeC3_60Pa(L As Double, deltaT As Double, V As Double, m As Double) As Double
        Dim dReturn As Double = 0
        If (V / L >= 4.3 And V / L <= 19.6) Then
            dReturn = L * deltaT * ((-142.31 * (V / L) ^ 2 + 4386.4 * (V / L) + 3664.9) * m ^ 3 - (((V / L) ^ 2) * -34.068 + 1186.5 * (V / L) + 662.05) * m ^ 2 + (((V / L) ^ 2) * -3.2846 + 123.05 * (V / L) + 26.644) * m + (((V / L) ^ 2) * -0.0216 + 0.8398 * (V / L) + 13.693))
        End If
        Return dReturn
    End Function

    ''' <summary>
    ''' ECO Manifold Type C3 40Pa Cooling Capacity Calculation
    ''' </summary>
    Function ECOManifoldTypeC3_40Pa(L As Double, deltaT As Double, V As Double, m As Double) As Double
        Dim dReturn As Double = 0
        If (V / L >= 3.3 And V / L <= 16) Then
            dReturn = L * deltaT * ((-376.3 * (V / L) ^ 2 + 8299.5 * (V / L) - 11436) * m ^ 3 - (((V / L) ^ 2) * -59.892 + 1620.3 * (V / L) - 1785.7) * m ^ 2 + (((V / L) ^ 2) * -3.9786 + 131.8 * (V / L) - 95.584) * m + (((V / L) ^ 2) * -0.0767 + 1.7228 * (V / L) + 10.784))
        End If
        Return dReturn
    End Function

    ''' <summary>
    ''' ECO Manifold Type C3 Pressure Drop Calculation
    ''' </summary>
    Function ECOC3PressureDrop(m As Double, L As Double) As Double
        ' Example: m = 0.08 and L = 2 give 2 * 324 * 0.08 ^ 1.6413, which is about 10.3.
        Return L * (324 * m ^ 1.6413)
    End Function

    ''' <summary>
    ''' ECO Manifold Type C4 100Pa Cooling Capacity Calculation
    ''' </summary>
    Function ECOManifoldTypeC4_100Pa(L As Double, deltaT As Double, V As Double, m As Double) As Double
        Dim dReturn As Double = 0
        If (V / L >= 6 And V / L <= 24) Then
            dReturn = L * deltaT * ((-14.023 * (V / L) ^ 2 + 641.14 * (V / L) + 13782) * m ^ 3 - (((V / L) ^ 2) * -6.8528 + 310.88 * (V / L) + 4273.3) * m ^ 2 + (((V / L) ^ 2) * -1.3371 + 60.791 * (V / L) + 391.08) * m + (((V / L) ^ 2) * -0.012 + 0.5913 * (V / L) + 14.423))
        End If
        Return dReturn
    End Function

    ''' <summary>
    ''' ECO Manifold Type C4 80Pa Cooling Capacity Calculation
    ''' </summary>
    Function ECOManifoldTypeC4_80Pa(L As Double, deltaT As Double, V As Double, m As Double) As Double
        Dim dReturn As Double = 0
        If (V / L >= 5 And V / L <= 22) Then
            dReturn = L * deltaT * ((-44.438 * (V / L) ^ 2 + 1696 * (V / L) + 7317.8) * m ^ 3 - (((V / L) ^ 2) * -14.305 + 559.91 * (V / L) + 2607) * m ^ 2 + (((V / L) ^ 2) * -1.8641 + 76.19 * (V / L) + 261.86) * m + (((V / L) ^ 2) * -0.0029 + 0.2602 * (V / L) + 16.172))
        End If
        Return dReturn
    End Function

    ''' <summary>
    ''' ECO Manifold Type C4 60Pa Cooling Capacity Calculation
    ''' </summary>
    Function ECOManifoldTypeC4_60Pa(L As Double, deltaT As Double, V As Double, m As Double) As Double
        Dim dReturn As Double = 0
        If (V / L >= 4.3 And V / L <= 19.6) Then
            dReturn = L * deltaT * ((-41.369 * (V / L) ^ 2 + 1432.4 * (V / L) + 7554) * m ^ 3 - (((V / L) ^ 2) * -14.564 + 563.01 * (V / L) + 1849.4) * m ^ 2 + (((V / L) ^ 2) * -2.1946 + 86.372 * (V / L) + 114.67) * m + (((V / L) ^ 2) * -0.0214 + 0.8068 * (V / L) + 12.628))
        End If
        Return dReturn
    End Function

    ''' <summary>
    ''' ECO Manifold Type C4 40Pa Cooling Capacity Calculation
    ''' </summary>
    Function ECOManifoldTypeC4_40Pa(L As Double, deltaT As Double, V As Double, m As Double) As Double
        Dim dReturn As Double = 0
        If (V / L >= 3.3 And V / L <= 16) Then
            dReturn = L * deltaT * ((-364.95 * (V / L) ^ 2 + 7248.2 * (V / L) - 11453) * m ^ 3 - (((V / L) ^ 2) * -83.393 + 1811.5 * (V / L) - 2613.1) * m ^ 2 + (((V / L) ^ 2) * -6.4198 + 161.07 * (V / L) - 186.86) * m + (((V / L) ^ 2) * -0.0126 + 0.5505 * (V / L) + 13.139))
        End If
        Return dReturn
    End Function

    ''' <summary>
    ''' ECO Manifold Type C4 Pressure Drop Calculation
    ''' </summary>
    Function ECOC4PressureDrop(m As Double, L As Double) As Double
        Return L * (128 * m ^ 1.5971)
    End Function

    ''' <summary>
    ''' ECO Manifold Type C5 100Pa Cooling Capacity Calculation
    ''' </summary>
    Function ECOManifoldTypeC5_100Pa(L As Double, deltaT As Double, V As Double, m As Double) As Double
        Dim dReturn As Double = 0
        If (V / L >= 6 And V / L <= 24) Then
            dReturn = L * deltaT * ((-3.8514 * (V / L) ^ 2 + 497.42 * (V / L) + 7151.2) * m ^ 3 - (((V / L) ^ 2) * -3.7648 + 250.91 * (V / L) + 2677) * m ^ 2 + (((V / L) ^ 2) * -1.0538 + 53.643 * (V / L) + 301) * m + (((V / L) ^ 2) * -0.0104 + 0.4151 * (V / L) + 14.945))
        End If
        Return dReturn
    End Function

    ''' <summary>
    ''' ECO Manifold Type C5 80Pa Cooling Capacity Calculation
    ''' </summary>
    Function ECOManifoldTypeC5_80Pa(L As Double, deltaT As Double, V As Double, m As Double) As Double
        Dim dReturn As Double = 0
        If (V / L >= 5 And V / L <= 22) Then
            dReturn = L * deltaT * ((-15.268 * (V / L) ^ 2 + 866.71 * (V / L) + 5019) * m ^ 3 - (((V / L) ^ 2) * -6.4911 + 330.72 * (V / L) + 2138) * m ^ 2 + (((V / L) ^ 2) * -1.2176 + 56.359 * (V / L) + 259.27) * m + (((V / L) ^ 2) * -0.0105 + 0.403 * (V / L) + 14.767))
        End If
        Return dReturn
    End Function

    ''' <summary>
    ''' ECO Manifold Type C5 60Pa Cooling Capacity Calculation
    ''' </summary>
    Function ECOManifoldTypeC5_60Pa(L As Double, deltaT As Double, V As Double, m As Double) As Double
        Dim dReturn As Double = 0
        If (V / L >= 4.3 And V / L <= 19.6) Then
            dReturn = L * deltaT * ((-54.531 * (V / L) ^ 2 + 1646.7 * (V / L) + 1426) * m ^ 3 - (((V / L) ^ 2) * -17.685 + 582.74 * (V / L) + 600.6) * m ^ 2 + (((V / L) ^ 2) * -2.3196 + 83.886 * (V / L) + 54.896) * m + (((V / L) ^ 2) * -0.014 + 0.5931 * (V / L) + 12.996))
        End If
        Return dReturn
    End Function

    ''' <summary>
    ''' ECO Manifold Type C5 40Pa Cooling Capacity Calculation
    ''' </summary>
    Function ECOManifoldTypeC5_40Pa(L As Double, deltaT As Double, V As Double, m As Double) As Double
        Dim dReturn As Double = 0
        If (V / L >= 3.3 And V / L <= 16) Then
            dReturn = L * deltaT * ((-208.8 * (V / L) ^ 2 + 4340.3 * (V / L) - 7215.5) * m ^ 3 - (((V / L) ^ 2) * -58.713 + 1308.7 * (V / L) - 1995) * m ^ 2 + (((V / L) ^ 2) * -5.5291 + 139.5 * (V / L) - 172.89) * m + (((V / L) ^ 2) * -0.0045 + 0.3265 * (V / L) + 13.617))
        End If
        Return dReturn
    End Function

    ''' <summary>
    ''' ECO Manifold Type C5 Pressure Drop Calculation
    ''' </summary>
    Function ECOC5PressureDrop(m As Double, L As Double) As Double
        Return L * (71 * m ^ 1.6033)
    End Function

#End Region

#Region "ECO Heating Performance"

    ''' <summary>
    ''' ECO Heating 100Pa Capacity Calculation
    ''' </summary>
    Function ECOHeating_100Pa(L As Double, deltaT As Double, V As Double, m As Double) As Double
        Dim dReturn As Double = 0
        If (V / L >= 6 And V / L <= 24) Then
            ' Same form and bands as the cooling formulas, with heating coefficients.
            dReturn = L * deltaT * ((223.88 * (V / L) ^ 2 + -3966.3 * (V / L) + 68063) * m ^ 3 - (((V / L) ^ 2) * 16.765 + 128.33 * (V / L) + 6434) * m ^ 2 + (((V / L) ^ 2) * 0.3072 + 8.795 * (V / L) + 198.81) * m + (((V / L) ^ 2) * -0.0195 + 0.7888 * (V / L) + 3.3832))
        End If
        Return dReturn
    End Function

    ''' <summary>
    ''' ECO Heating 80Pa Capacity Calculation
    ''' </summary>
    Function ECOHeating_80Pa(L As Double, deltaT As Double, V As Double, m As Double) As Double
        Dim dReturn As Double = 0
        If (V / L >= 5 And V / L <= 22) Then
            dReturn = L * deltaT * ((606.59 * (V / L) ^ 2 + -14155 * (V / L) + 129181) * m ^ 3 - (((V / L) ^ 2) * 53.375 + -1105.4 * (V / L) + 12282) * m ^ 2 + (((V / L) ^ 2) * 1.3642 + -19.063 * (V / L) + 362.49) * m + (((V / L) ^ 2) * -0.033 + 1.099 * (V / L) + 1.5397))
        End If
        Return dReturn
    End Function

    ''' <summary>
    ''' ECO Heating 60Pa Capacity Calculation
    ''' </summary>
    Function ECOHeating_60Pa(L As Double, deltaT As Double, V As Double, m As Double) As Double
        Dim dReturn As Double = 0
        If (V / L >= 4.3 And V / L <= 19.6) Then
            dReturn = L * deltaT * ((430.42 * (V / L) ^ 2 + -830.73 * (V / L) + 24810) * m ^ 3 - (((V / L) ^ 2) * 36.66 + 111.18 * (V / L) + 2569.5) * m ^ 2 + (((V / L) ^ 2) * 0.8605 + 14.624 * (V / L) + 85.605) * m + (((V / L) ^ 2) * -0.0335 + 0.8866 * (V / L) + 3.1884))
        End If
        Return dReturn
    End Function

    ''' <summary>
    ''' ECO Heating 40Pa Capacity Calculation
    ''' </summary>
    Function ECOHeating_40Pa(L As Double, deltaT As Double, V As Double, m As Double) As Double
        Dim dReturn As Double = 0
        If (V / L >= 3.3 And V / L <= 16) Then
            dReturn = L * deltaT * ((-677.69 * (V / L) ^ 2 + 21044 * (V / L) - 61425) * m ^ 3 - (((V / L) ^ 2) * -68.914 + 2190.2 * (V / L) - 5742.9) * m ^ 2 + (((V / L) ^ 2) * -2.3338 + 76.745 * (V / L) - 166.39) * m + (((V / L) ^ 2) * -0.0079 + 0.3614 * (V / L) + 4.8873))
        End If
        Return dReturn
    End Function

    ''' <summary>
    ''' ECO Heating Pressure Drop Calculation
    ''' </summary>
    Function ECOHeatingPressureDrop(m As Double, L As Double) As Double
        ' Proportional to length, like the cooling pressure drops.
        Return L * (1302.9 * m ^ 1.7064)
    End Function

#End Region

    ''' <summary>
    ''' Thirteen labels separated by ", ". They must stay in the same order as the values in
    ''' ScheduleString.
    ''' </summary>
    Public Function ScheduleHeaderString() As String

        ScheduleHeaderString = ""
        ScheduleHeaderString = ScheduleHeaderString & rm.GetString("STR_BeamSchZone") & ", "
        ScheduleHeaderString = ScheduleHeaderString & rm.GetString("STR_BeamSchModel") & ", "
        ScheduleHeaderString = ScheduleHeaderString & rm.GetString("STR_BeamSchDescription") & ", "
        ScheduleHeaderString = ScheduleHeaderString & rm.GetString("STR_BeamSchType") & ", "
        ScheduleHeaderString = ScheduleHeaderString & rm.GetString("STR_BeamSchNumber") & ", "
        ScheduleHeaderString = ScheduleHeaderString & rm.GetString("STR_BeamSchLength") & ", "
        ScheduleHeaderString = ScheduleHeaderString & rm.GetString("STR_BeamSchCoolingCap") & ", "
        ScheduleHeaderString = ScheduleHeaderString & rm.GetString("STR_BeamSchCoolingMassFlow") & ", "
        ScheduleHeaderString = ScheduleHeaderString & rm.GetString("STR_BeamSchCoolingPressureDrop") & ", "
        ScheduleHeaderString = ScheduleHeaderString & rm.GetString("STR_BeamSchHeatingCap") & ", "
        ScheduleHeaderString = ScheduleHeaderString & rm.GetString("STR_BeamSchHeatingMassFlow") & ", "
        ScheduleHeaderString = ScheduleHeaderString & rm.GetString("STR_BeamSchHeatingPressureDrop") & ", "
        ScheduleHeaderString = ScheduleHeaderString & rm.GetString("STR_BeamSchErrorStatus")

    End Function

    Public Function ScheduleString() As String

        ' The column order must match ScheduleHeaderString. Length is rounded to 1 decimal place,
        ' capacities and pressure drops to whole numbers, and flows to 3 decimal places.
        ScheduleString = ""

        'Zone name
        ScheduleString = ScheduleString & tpdZoneName & ", "

        'Beam name
        ScheduleString = ScheduleString & strName & ", "

        'Beam description
        ScheduleString = ScheduleString & strDescription & ", "

        'Beam active / passive
        If bActive = True Then
            ' Reports the beam's own active flag, not the zone's.
            ScheduleString = ScheduleString & rm.GetString("LBL_Active") & ", "
        Else
            ScheduleString = ScheduleString & rm.GetString("LBL_Passive") & ", "
        End If

        'Number of beams
        ScheduleString = ScheduleString & NoBeams & ", "

        'Beam length
        ScheduleString = ScheduleString & Math.Round(beamLength, 1) & ", "

        'Cooling capacity
        ScheduleString = ScheduleString & Math.Round(QCooling, 0) & ", "

        'Cooling water mass flow
        ScheduleString = ScheduleString & Math.Round(MassFlowRatePerBeam, 3) & ", "

        'Cooling pressure drop
        ScheduleString = ScheduleString & Math.Round(dPCooling, 0) & ", "

        'Heating capacity
        ScheduleString = ScheduleString & Math.Round(QHeating, 0) & ", "

        'Heating water mass flow
        ScheduleString = ScheduleString & Math.Round(HeatingMassFlowRatePerBeam, 3) & ", "

        'Heating pressure drop
        ScheduleString = ScheduleString & Math.Round(dPHeating, 0) & ", "

        'Status message
        ScheduleString = ScheduleString & strStatus


    End Function

End Class
