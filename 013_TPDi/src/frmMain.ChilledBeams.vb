' Loads a chilled beam's catalogue record from a SQLite database into a TPD chilled beam and
' configures it. ImportChilledBeam finds the beam by its applied unit name and fills
' ChilledBeamData. It then derives the design values, builds a summary description and calls the
' cooling and, when needed, heating duty helpers. Each helper sets the total duty and attaches a
' delta correction table keyed on entering dry bulb. The import also raises the parent water
' groups' design pressure drops and writes the component's schedule line to the supplied writer.
Imports System.Data.SQLite
Imports System.IO

Partial Public Class frmMain
    Inherits Form

    'imports functions

#Region "Chilled Beams"

    ''' <summary>
    ''' Returns -1 when no catalogue row matches, and then nothing is changed beyond ProductName and
    ''' ChilledBeamData and no line is written. Otherwise it returns the sum of the counts reported
    ''' by the duty correction helpers.
    ''' </summary>
    Private Function ImportChilledBeam(_chilledbeam As TPD.ChilledBeam, _cbComp As ChilledBeamComp, _cnDB As SQLiteConnection, ByRef cbWriter As StreamWriter) As Integer
        _chilledbeam.ProductName = _cbComp.AppliedUnit
        Dim totalvariablecount As Integer
        totalvariablecount = 0
        ' The inner join means a beam whose manufacturer row is absent is treated as not found. If
        ' several rows share the name, only the first one read is used.
        Dim cbCommand As New SQLiteCommand("SELECT m.Name, cb.Name, cb.Description, cb.IsActive, cb.MinMassFlowRate, cb.MaxMassFlowRate, cb.MinMassFlowRateHeating, cb.MaxMassFlowRateHeating, cb.MinBeamLength, cb.MaxBeamLength, cb.BeamLengthIncrement, cb.ConstantA, cb.ConstantB, cb.ConstantC, cb.MinVOverL, cb.MaxVOverL, cb.CoolingQEquation, cb.HeatingQEquation, cb.CoolingdPEquation, cb.HeatingdPEquation, cb.RadiantProportion FROM Manufacturer m JOIN ChilledBeam cb ON m.ManufacturerID = cb.Manufacturer_ManufacturerID WHERE cb.Name = @CBName", _cnDB)
        cbCommand.Parameters.AddWithValue("@CBName", _cbComp.AppliedUnit)
        Dim cbReader As SQLiteDataReader = cbCommand.ExecuteReader()
        If cbReader.Read Then
            _chilledbeam.ManufacturerName = cbReader.GetValue(0)
            _chilledbeam.ManufacturerLogo = GetManufacturerIconIndex(_chilledbeam.ManufacturerName)
            _cbComp.ChilledBeamData.strName = cbReader.GetValue(1)
            _cbComp.ChilledBeamData.strDescription = cbReader.GetValue(2)
            ' IsActive is read as text and assigned to a Boolean, so the column must hold text
            ' that VB can convert to Boolean or the assignment throws.
            _cbComp.ChilledBeamData.bActive = cbReader.GetString(3)
            _cbComp.ChilledBeamData.minMassFlowRate = cbReader.GetValue(4)
            _cbComp.ChilledBeamData.maxMassFlowRate = cbReader.GetValue(5)
            _cbComp.ChilledBeamData.minMassFlowRateHeating = cbReader.GetValue(6)
            _cbComp.ChilledBeamData.maxMassFlowRateHeating = cbReader.GetValue(7)
            _cbComp.ChilledBeamData.minBeamLength = cbReader.GetValue(8)
            _cbComp.ChilledBeamData.maxBeamLength = cbReader.GetValue(9)
            _cbComp.ChilledBeamData.beamLengthIncrement = cbReader.GetValue(10)
            _cbComp.ChilledBeamData.constanta = cbReader.GetValue(11)
            _cbComp.ChilledBeamData.constantb = cbReader.GetValue(12)
            _cbComp.ChilledBeamData.constantc = cbReader.GetValue(13)
            _cbComp.ChilledBeamData.minVdividedbyL = cbReader.GetValue(14)
            _cbComp.ChilledBeamData.maxVdividedbyL = cbReader.GetValue(15)
            _cbComp.ChilledBeamData.coolingQEquation = cbReader.GetValue(16)
            _cbComp.ChilledBeamData.heatingQEquation = cbReader.GetValue(17)
            _cbComp.ChilledBeamData.coolingdPEquation = cbReader.GetValue(18)
            _cbComp.ChilledBeamData.heatingdPEquation = cbReader.GetValue(19)
            _cbComp.ChilledBeamData.RadiantProportion = cbReader.GetValue(20)
            ' The reader is closed before the helpers below run further commands on the same
            ' connection.
            cbReader.Close()
            cbCommand.Dispose()

            ' QCooling, QHeating, NoBeams, beamLength, the pressure drops and the tbd radiant
            ' proportions are read after this call, so it must follow the loading of every
            ' catalogue field above.
            _cbComp.ChilledBeamData.CalcBeamDesignValues()

            ' The radiant proportion check runs only for a nonzero duty. Each mismatch appends a
            ' message plus a trailing space to strStatus, so both messages can accumulate.
            If _cbComp.ChilledBeamData.QCooling <> 0 Then
                If _cbComp.ChilledBeamData.tbdCoolingRadiantProportion <> _cbComp.ChilledBeamData.RadiantProportion Then
                    _cbComp.ChilledBeamData.strStatus += rm.GetString("STR_BeamCoolingRadiantProportionMismatch") + " "
                End If
            End If

            If _cbComp.ChilledBeamData.QHeating <> 0 Then
                If _cbComp.ChilledBeamData.tbdHeatingRadiantProportion <> _cbComp.ChilledBeamData.RadiantProportion Then
                    _cbComp.ChilledBeamData.strStatus += rm.GetString("STR_BeamHeatingRadiantProportionMismatch") + " "
                End If
            End If

            Dim strDescription As String = ""

            ' For example, NoBeams 4, beamLength 2.46, QCooling 851.6, MassFlowRatePerBeam 0.0452
            ' and dPCooling 12.3 give "4No.  2.5m  Cooling: 852W  0.045kg/s  12kPa  ". Math.Round
            ' rounds midpoints to even by default.
            strDescription = _cbComp.ChilledBeamData.NoBeams & "No.  " & Math.Round(_cbComp.ChilledBeamData.beamLength, 1) & "m  "


            strDescription &= "Cooling: " & (Math.Round(_cbComp.ChilledBeamData.QCooling, 0) & "W  " & Math.Round(_cbComp.ChilledBeamData.MassFlowRatePerBeam, 3) & "kg/s  " & Math.Round(_cbComp.ChilledBeamData.dPCooling, 0) & "kPa  ")
            ' Heating figures are appended only for an active beam with a nonzero heating duty,
            ' matching the branch that enables heating further down.
            If _cbComp.ChilledBeamData.bActive And _cbComp.ChilledBeamData.QHeating <> 0 Then
                strDescription &= "Heating: " & (Math.Round(_cbComp.ChilledBeamData.QHeating, 0) & "W  " & Math.Round(_cbComp.ChilledBeamData.HeatingMassFlowRatePerBeam, 3) & "kg/s  " & Math.Round(_cbComp.ChilledBeamData.dPHeating, 0) & "kPa  ")
            End If

            _chilledbeam.Description = strDescription

        Else
            ' Both the reader and the command are released on this path too, because the early
            ' return skips the cleanup in the found branch.
            strDebugMessages.Add("Chilled Beam '" & _cbComp.AppliedUnit & "' not found in database - aborted")
            cbReader.Close()
            cbCommand.Dispose()
            Return -1
        End If
        Dim cbCoolingVariableCount As Integer
        cbCoolingVariableCount = CorrectChilledBeamCoolingDuty(_chilledbeam, _cbComp, _cnDB)
        If cbCoolingVariableCount > 0 Then
            totalvariablecount += cbCoolingVariableCount
        End If

        If _cbComp.CoolingGroupParent.TPDObjectPointer IsNot Nothing Then
            Dim _CoolingGroup As TPD.CoolingGroup
            _CoolingGroup = _cbComp.CoolingGroupParent.TPDObjectPointer
            ' The group value only ever grows, so after several beams in one group it holds the
            ' largest figure. For example, a group at 30 with a beam dPCooling of 12 becomes
            ' max(30, 37) = 37.
            _CoolingGroup.DesignPressureDrop = Math.Max(_CoolingGroup.DesignPressureDrop, 25 + _cbComp.ChilledBeamData.dPCooling)
        End If
        ' Active beams sit inside the zone and can get heating. Inactive beams sit outside and
        ' skip heating setup entirely.
        If _cbComp.ChilledBeamData.bActive Then
            _chilledbeam.ZonePosition = TPD.tpdZoneComponentPosition.tpdZoneCompPosInside
            If _cbComp.ChilledBeamData.QHeating <> 0 Then
                ' The flag value is assigned outright rather than combined, so any other flags
                ' already on the beam are replaced.
                _chilledbeam.Flags = TPD.tpdChilledBeamFlag.tpdChilledBeamHeatingEnabled
                Dim cbHeatingVariableCount As Integer
                cbHeatingVariableCount = CorrectChilledBeamHeatingDuty(_chilledbeam, _cbComp, _cnDB)
                If cbHeatingVariableCount > 0 Then
                    totalvariablecount += cbHeatingVariableCount
                End If
                If _cbComp.HeatingGroupParent.TPDObjectPointer IsNot Nothing Then
                    Dim _HeatingGroup As TPD.HeatingGroup
                    _HeatingGroup = _cbComp.HeatingGroupParent.TPDObjectPointer
                    _HeatingGroup.DesignPressureDrop = Math.Max(_HeatingGroup.DesignPressureDrop, 25 + _cbComp.ChilledBeamData.dPHeating)
                End If
            End If
        Else
            _chilledbeam.ZonePosition = TPD.tpdZoneComponentPosition.tpdZoneCompPosOutside
        End If
        ' The schedule line is written for every beam found, whether active or not.
        cbWriter.WriteLine(_cbComp.ScheduleString) 'spot_calcs
        Return totalvariablecount
    End Function

    Private Function CorrectChilledBeamCoolingDuty(_chilledbeam As TPD.ChilledBeam, _cbComp As ChilledBeamComp, _cnDB As SQLiteConnection) As Integer

        CorrectChilledBeamCoolingDuty = 0

        ' For example, a QCooling of 600 W with NoBeams of 3 gives a zone duty of 1800 W.
        _chilledbeam.CoolingDuty.Value = _cbComp.ChilledBeamData.QCooling * _cbComp.ChilledBeamData.NoBeams 'For spot calcs multiplies QBeam by number of beams in room.
        _chilledbeam.CoolingDuty.Type = TPD.tpdSizedVariable.tpdSizedVariableUserValue
        ' Clearing first ensures that the table added below is the only modifier, so a repeated
        ' import does not stack corrections.
        _chilledbeam.CoolingDuty.ClearModifiers()

        Dim tabDutyMod As TPD.ProfileDataModifierTable = _chilledbeam.CoolingDuty.AddModifierTable

        tabDutyMod.Name = rm.GetString("LBL_CoolingDutyCorrectionEnteringDryBulb")

        If Not CorrectChilledBeamCDByEDB(tabDutyMod, _cbComp) Then
            ' The modifier count serves as the index of the table just appended, which is the last
            ' one.
            Dim i As Integer = _chilledbeam.CoolingDuty.GetModifierCount
            _chilledbeam.CoolingDuty.RemoveModifier(i)
            strDebugMessages.Add("Cooling Duty Correction for Entering Dry Bulb failed for Chilled Beam '" & _cbComp.AppliedUnit & "'")
            CorrectChilledBeamCoolingDuty += 1
        End If

    End Function

    Private Function CorrectChilledBeamCDByEDB(tabMod As TPD.ProfileDataModifierTable, _cbComp As ChilledBeamComp) As Boolean

        ' Correction can be applied vs Entering Air Db (maybe EDB of FAD if multi inlet)
        tabMod.Clear()

        ' The table is set as a delta multiplier against entering dry bulb, held in variable slot
        ' 1.
        tabMod.Multiplier = TPD.tpdProfileDataModifierMultiplier.tpdProfileDataModifierMultiplierDelta
        tabMod.SetVariable(1, TPD.tpdProfileDataVariableType.tpdProfileDataVariableTEDB)
        ' The mean of the chilled water flow and return temperatures maps to 0 and the zone upper
        ' limit maps to 1. For example, a flow of 14 and a return of 17 put 15.5 at 0, and an
        ' upper limit of 25 puts 25 at 1.
        tabMod.AddPoint(CDbl((_cbComp.ChilledBeamData.tpdChilledWaterReturnTemp + _cbComp.ChilledBeamData.tpdChilledWaterFlowTemp) / 2), 0.0)
        tabMod.AddPoint(CDbl(_cbComp.ChilledBeamData.tpdZoneUpperLimit), 1.0)


        Return True
    End Function
    ''' <summary>
    ''' Mirrors the cooling helper, using the heating duty, the hot water temperatures and the zone
    ''' lower limit. It is called only for active beams with a nonzero QHeating.
    ''' </summary>
    Private Function CorrectChilledBeamHeatingDuty(_chilledbeam As TPD.ChilledBeam, _cbComp As ChilledBeamComp, _cnDB As SQLiteConnection) As Integer

        CorrectChilledBeamHeatingDuty = 0

        ' For example, a QHeating of 400 W with NoBeams of 2 gives 800 W.
        _chilledbeam.HeatingDuty.Value = _cbComp.ChilledBeamData.QHeating * _cbComp.ChilledBeamData.NoBeams 'For spot calcs multiplies QBeam by number of beams in room.
        _chilledbeam.HeatingDuty.Type = TPD.tpdSizedVariable.tpdSizedVariableUserValue
        _chilledbeam.HeatingDuty.ClearModifiers()

        Dim tabDutyMod As TPD.ProfileDataModifierTable = _chilledbeam.HeatingDuty.AddModifierTable

        tabDutyMod.Name = rm.GetString("LBL_HeatingDutyCorrectionEnteringDryBulb")

        If Not CorrectChilledBeamHDByEDB(tabDutyMod, _cbComp) Then
            Dim i As Integer = _chilledbeam.HeatingDuty.GetModifierCount
            ' As with cooling, the count is used as the index of the last modifier, which is the
            ' table added above.
            _chilledbeam.HeatingDuty.RemoveModifier(i)
            strDebugMessages.Add("Heating Duty Correction for Entering Dry Bulb failed for Chilled Beam '" & _cbComp.AppliedUnit & "'")
            CorrectChilledBeamHeatingDuty += 1
        End If

    End Function

    Private Function CorrectChilledBeamHDByEDB(tabMod As TPD.ProfileDataModifierTable, _cbComp As ChilledBeamComp) As Boolean

        ' Correction can be applied vs Entering Air Db (maybe EDB of FAD if multi inlet)
        tabMod.Clear()

        tabMod.Multiplier = TPD.tpdProfileDataModifierMultiplier.tpdProfileDataModifierMultiplierDelta
        tabMod.SetVariable(1, TPD.tpdProfileDataVariableType.tpdProfileDataVariableTEDB)
        ' The mean of the hot water flow and return temperatures maps to 0 and the zone lower
        ' limit maps to 1. For example, a flow of 45 and a return of 35 put 40 at 0, and a lower
        ' limit of 21 puts 21 at 1.
        tabMod.AddPoint(CDbl((_cbComp.ChilledBeamData.tpdHotWaterReturnTemp + _cbComp.ChilledBeamData.tpdHotWaterFlowTemp) / 2), 0.0)
        tabMod.AddPoint(CDbl(_cbComp.ChilledBeamData.tpdZoneLowerLimit), 1.0)


        Return True
    End Function

#End Region

End Class
