' Runs as a BackgroundWorker's DoWork handler and creates one internal condition in the active
' document for each selected zone entry. It applies the chosen day types, then gain, ventilation,
' pollutant, thermostat and humidity profiles, and assigns the new condition to its zone. Data
' flows from e.Argument (the selected zone entries plus the day types) through profile lookups on
' three profile forms into the profile objects of the new IC's internal gain and thermostat. There
' are two calculation paths: per-area inputs taken directly when isSectionJ or MZIC is set, and a
' simplified path that divides totals by zone area or volume. The shared noConvert flag is held
' True while each IC is written, and progress is reported on a 0 to 10 scale.
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Expects e.Argument to be a Collection whose item 1 holds the ZoneIC entries to generate and
    ''' whose item 2 holds a List(Of DayType); Collection indexes are 1-based. Nothing is returned
    ''' through e.Result, because all output is written into tbdActiveDoc. Under BackgroundWorker,
    ''' an exception thrown here ends the run and reaches RunWorkerCompleted as e.Error, and any ICs
    ''' already added by earlier loop passes stay in the document.
    ''' </summary>
    Private Sub bgwGenerate_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgwGenerate.DoWork
        Dim vArguments As Collection
        Dim vSelected As Collection
        Dim colDayTypes As List(Of DayType)
        Dim vTBDDayType As TBD.dayType
        Dim lTBDDayTypeIndex As Integer
        Dim vZoneIC As ZoneIC
        Dim vZone As TBD.zone
        Dim vIC As TBD.InternalCondition
        Dim vIG As TBD.InternalGain
        Dim vTherm As TBD.Thermostat
        Dim dPersonGain As Double, dPersonSens As Double
        Dim bRadProp As Boolean, vHeatEmitter As TBD.Emitter, vCoolEmitter As TBD.Emitter
        Dim vPolluProf As clsHourlyProfile = Nothing
        Dim lCount As Integer, sICName As String = ""
        Dim lHourIndex As Short

        ' get arguments

        vArguments = e.Argument

        ' get IC to be generated

        vSelected = vArguments.Item(1)

        ' get day types that will be added to IC

        colDayTypes = vArguments.Item(2)

        ' place dayTypes that will be added to IC into new collection

        Dim colTBDDayTypes As New List(Of TBD.dayType)

        ' Builds the name suffix and the list of matching calendar day types in one pass. For day
        ' types "Weekday" and "Sat", sICName becomes " - Weekday - Sat". Each requested day type
        ' is flagged Done whether or not the calendar holds a match for it.
        For Each vICDayType As DayType In colDayTypes

            sICName += " - " & vICDayType.Name
            vICDayType.Done = True

            lTBDDayTypeIndex = 1
            ' Calendar day types are scanned from index 1 until the first Nothing. Every entry
            ' whose name equals the requested one is added, so duplicated names add more than one
            ' day type and an unmatched name adds none.
            Do Until tbdActiveDoc.Building.GetCalendar.dayTypes(lTBDDayTypeIndex) Is Nothing
                If tbdActiveDoc.Building.GetCalendar.dayTypes(lTBDDayTypeIndex).name = vICDayType.Name Then
                    colTBDDayTypes.Add(tbdActiveDoc.Building.GetCalendar.dayTypes(lTBDDayTypeIndex))
                End If
                lTBDDayTypeIndex = lTBDDayTypeIndex + 1
            Loop

        Next vICDayType

        ' generate for each selected IC

        lCount = 0
        For Each vZoneIC In vSelected

            ' lCount counts every entry, ignored ones included, so the progress position stays
            ' relative to vSelected.Count.
            lCount = lCount + 1

            ' for simplicity just set noConvert
            ' when value is directly from the IC sensing a value
            ' if the IC supports multiple units then
            ' default IC units must be preserved

            noConvert = True

            If vZoneIC.Ignore = False Then   'don't generate if this zone is set to ignore generation

                ' Progress runs 0 to 10. For entry 3 of 12, 3 / 12 * 10 = 2.5, which CInt rounds
                ' to even, giving 2. The report after the loop sends 10.
                bgwGenerate.ReportProgress(CInt(lCount / vSelected.Count * 10), FmtStr("FMT_GeneratingICNoOfCount", lCount.ToString, vSelected.Count.ToString))

                ' An empty ZoneGUID leaves vZone as Nothing. The IC is still created, named and
                ' filled, but the replace step and the zone assignment below are skipped, so it
                ' stays unassigned.
                If vZoneIC.ZoneGUID = "" Then
                    vZone = Nothing
                Else
                    vZone = tbdActiveDoc.Building.FindZone(vZoneIC.ZoneGUID)
                End If

                ' A new IC is added to the building for every entry that is not ignored, even if
                ' one with the same name already exists; the replace step below only unassigns
                ' older ICs from the zone.
                vIC = tbdActiveDoc.Building.AddIC(Nothing)

                ' With MZIC the name is the zone name alone; otherwise the day-type suffix is
                ' appended, so "Office" becomes "Office - Weekday - Sat".
                If MZIC Then
                    vIC.name = vZoneIC.ZoneName
                Else
                    vIC.name = vZoneIC.ZoneName & sICName
                End If

                ' Every matched calendar day type is switched on for the new IC, and the same list
                ' is used for each zone entry.
                For Each vTBDDayType In colTBDDayTypes
                    vIC.SetDayType(vTBDDayType, True)
                Next

                ' vIG and vTherm carry every profile write below. The profile numbers written on
                ' vIG are 7, 8, 9, 10, 11, 12, 13 and 18, and those on vTherm are 1, 2, 5 and 6;
                ' each number is used for the same quantity in both paths.
                vIG = vIC.GetInternalGain()
                vTherm = vIC.GetThermostat()

                ' occupant sens gain per person is used in computing persongain (total personsensible gain)
                ' in most tools the sensible gain per occupant itself is used to show the gain in sensible personmatic (not including latent)
                ' save off sensible and latent per occupant for below as they may change with the basic IC
                ' in BB42:
                ' filling out/adjusting more details in person gain which doesn't mess with if basic IC, but only on the higher level choices,
                ' if you're happy with the basic IC (sensible/latent gain per occupant, which is ok for appendix G, then don't bother with persongain.

                dPersonGain = vZoneIC.LatentGainPerOccupant
                ' dPersonGain holds the latent gain per occupant and dPersonSens the sensible one.
                ' They are kept apart because profile 10 uses the sensible value and profile 11
                ' the latent one, while personGain takes their sum.
                dPersonSens = vZoneIC.SensibleGainPerOccupant
                ' Read once per entry. Emitter radiant proportions and view coefficients are
                ' written only when this box is checked, and are not written at all in the Section
                ' J path.
                bRadProp = checkRadPropEmit.Checked 'ignore if hide appropriate

                ' must be set here to avoid an exception later
                ' and may as will be leftover from previous impression

                vPolluProf = Nothing

                ' Unchecked boxes leave includeSolarInMRT and the three view coefficients at the
                ' values the new IC was created with.
                If checkSolarMRT.Checked Then vIC.includeSolarInMRT = 1
                If checkZeroViewCoeffs.Checked Then
                    vIC.GetInternalGain.lightingViewCoefficient = 0
                    vIC.GetInternalGain.occupantViewCoefficient = 0
                    vIC.GetInternalGain.equipmentViewCoefficient = 0
                End If

                ' Either flag selects the path that takes per-area values straight from the zone
                ' entry; the Else path derives per-area values by dividing totals by Area or
                ' Volume.
                If isSectionJ OrElse MZIC Then

                    ' Summary
                    vIG.targetIlluminance = vZoneIC.LightLevel
                    ' personGain is the total per occupant: 75 sensible plus 55 latent gives 130.
                    vIG.personGain = dPersonSens + dPersonGain

                    ' details

                    ' long process

                    ' occupant sensible gain
                    vPolluProf = myGainProfForm.ProfFromGUID(vZoneIC.OccGUID)
                    ' Each profile is written in the same three-way pattern. A constant profile
                    ' sets value from hour 0. A simple profile, when the simple-schedules box is
                    ' checked, sets value to its maximum and setbackValue to its minimum, and
                    ' attaches a schedule. Anything else switches the profile to type 2 and copies
                    ' all 24 hours. Here the factor is PersonsPerArea times the sensible gain, so
                    ' 0.1 × 75 = 7.5.
                    vIG.GetProfile(10).factor = vZoneIC.PersonsPerArea * dPersonSens
                    vIG.GetProfile(10).setbackValue = 0
                    ' AllIdentical is tested first, so a flat profile gets no schedule even when
                    ' simple schedules are switched on.
                    If vPolluProf.AllIdentical Then
                        vIG.GetProfile(10).value = vPolluProf.Value(0)
                    ElseIf checkBoxSimpleSchedules.Checked AndAlso vPolluProf.IsSimple Then
                        vIG.GetProfile(10).setbackValue = vPolluProf.MinValue
                        vIG.GetProfile(10).value = vPolluProf.MaxValue
                        vIG.GetProfile(10).schedule = CreateSchedule(vPolluProf, False)
                    Else
                        ' hourlyValues is filled from slot 1, so profile hour 0 lands in slot 1
                        ' and hour 23 in slot 24.
                        vIG.GetProfile(10).type = 2
                        For lHourIndex = 0 To 23
                            vIG.GetProfile(10).hourlyValues(lHourIndex + 1) = vPolluProf.Value(lHourIndex)
                        Next lHourIndex
                    End If

                    ' occupant latent gain
                    vPolluProf = myGainProfForm.ProfFromGUID(vZoneIC.OccGUID)
                    ' Uses the same occupancy profile as profile 10, scaled by the latent gain per
                    ' occupant instead: 0.1 × 55 = 5.5.
                    vIG.GetProfile(11).factor = vZoneIC.PersonsPerArea * dPersonGain
                    vIG.GetProfile(11).setbackValue = 0
                    If vPolluProf.AllIdentical Then
                        vIG.GetProfile(11).value = vPolluProf.Value(0)
                    ElseIf checkBoxSimpleSchedules.Checked AndAlso vPolluProf.IsSimple Then
                        vIG.GetProfile(11).setbackValue = vPolluProf.MinValue
                        vIG.GetProfile(11).value = vPolluProf.MaxValue
                        vIG.GetProfile(11).schedule = CreateSchedule(vPolluProf, False)
                    Else
                        vIG.GetProfile(11).type = 2
                        For lHourIndex = 0 To 23
                            vIG.GetProfile(11).hourlyValues(lHourIndex + 1) = vPolluProf.Value(lHourIndex)
                        Next lHourIndex
                    End If

                    ' equipment sensible gain
                    vPolluProf = myGainProfForm.ProfFromGUID(vZoneIC.EqSensGUID)
                    ' In this path the factor is EquipmentSensibleGainArea alone; the simplified
                    ' path also adds a total divided by area.
                    vIG.GetProfile(12).factor = vZoneIC.EquipmentSensibleGainArea
                    vIG.GetProfile(12).setbackValue = 0
                    If vPolluProf.AllIdentical Then
                        vIG.GetProfile(12).value = vPolluProf.Value(0)
                    ElseIf checkBoxSimpleSchedules.Checked AndAlso vPolluProf.IsSimple Then
                        vIG.GetProfile(12).setbackValue = vPolluProf.MinValue
                        vIG.GetProfile(12).value = vPolluProf.MaxValue
                        vIG.GetProfile(12).schedule = CreateSchedule(vPolluProf, False)
                    Else
                        vIG.GetProfile(12).type = 2
                        For lHourIndex = 0 To 23
                            vIG.GetProfile(12).hourlyValues(lHourIndex + 1) = vPolluProf.Value(lHourIndex)
                        Next lHourIndex
                    End If

                    ' lighting gain
                    vPolluProf = myGainProfForm.ProfFromGUID(vZoneIC.LightsGUID)
                    ' LightsPerArea is used directly as the factor; in this path LightLevel only
                    ' feeds targetIlluminance.
                    vIG.GetProfile(9).factor = vZoneIC.LightsPerArea
                    vIG.GetProfile(9).setbackValue = 0
                    If vPolluProf.AllIdentical Then
                        vIG.GetProfile(9).value = vPolluProf.Value(0)
                    ElseIf checkBoxSimpleSchedules.Checked AndAlso vPolluProf.IsSimple Then
                        vIG.GetProfile(9).setbackValue = vPolluProf.MinValue
                        vIG.GetProfile(9).value = vPolluProf.MaxValue
                        vIG.GetProfile(9).schedule = CreateSchedule(vPolluProf, False)
                    Else
                        vIG.GetProfile(9).type = 2
                        For lHourIndex = 0 To 23
                            vIG.GetProfile(9).hourlyValues(lHourIndex + 1) = vPolluProf.Value(lHourIndex)
                        Next lHourIndex
                    End If

                    ' infiltration
                    vIG.GetProfile(7).factor = vZoneIC.Infiltration
                    vIG.GetProfile(7).setbackValue = 0
                    ' The value is fixed at 1 with no schedule or hourly data, so the infiltration
                    ' rate equals the factor at every hour.
                    vIG.GetProfile(7).value = 1

                    ' summary

                    ' demand cooling
                    vTherm.GetProfile(1).factor = 1 ' to avoid fragility that must be set second
                    vPolluProf = myThermoProfForm.ProfFromGUID(vZoneIC.ThermULGUID)
                    ' The setbackValue of 150 stays in force in the constant and hourly cases;
                    ' only the simple-schedule case replaces it.
                    vTherm.GetProfile(1).setbackValue = 150
                    If vPolluProf.AllIdentical Then
                        vTherm.GetProfile(1).value = vPolluProf.Value(0)
                    ElseIf checkBoxSimpleSchedules.Checked AndAlso vPolluProf.IsSimple Then
                        ' For cooling the roles are swapped: the minimum becomes the active value,
                        ' the maximum becomes the setback, and CreateSchedule receives True,
                        ' whereas the gain profiles pass False.
                        vTherm.GetProfile(1).setbackValue = vPolluProf.MaxValue
                        vTherm.GetProfile(1).value = vPolluProf.MinValue
                        vTherm.GetProfile(1).schedule = CreateSchedule(vPolluProf, True)
                    Else
                        vTherm.GetProfile(1).type = 2
                        For lHourIndex = 0 To 23
                            vTherm.GetProfile(1).hourlyValues(lHourIndex + 1) = vPolluProf.Value(lHourIndex)
                        Next lHourIndex
                    End If

                    ' demand heating
                    vTherm.GetProfile(2).factor = 1 ' to avoid fragility that must be set second
                    vPolluProf = myThermoProfForm.ProfFromGUID(vZoneIC.ThermLLGUID)
                    ' Heating keeps a setback of -50 unless the simple case applies. In that case
                    ' the minimum becomes the setback, the maximum becomes the active value, and
                    ' CreateSchedule is called with False.
                    vTherm.GetProfile(2).setbackValue = -50
                    If vPolluProf.AllIdentical Then
                        vTherm.GetProfile(2).value = vPolluProf.Value(0)
                    ElseIf checkBoxSimpleSchedules.Checked AndAlso vPolluProf.IsSimple Then
                        vTherm.GetProfile(2).setbackValue = vPolluProf.MinValue
                        vTherm.GetProfile(2).value = vPolluProf.MaxValue
                        vTherm.GetProfile(2).schedule = CreateSchedule(vPolluProf, False)
                    Else
                        vTherm.GetProfile(2).type = 2
                        For lHourIndex = 0 To 23
                            vTherm.GetProfile(2).hourlyValues(lHourIndex + 1) = vPolluProf.Value(lHourIndex)
                        Next lHourIndex
                    End If

                    ' Section J sets only domestic hot water at this point. Ventilation,
                    ' equipment latent gain, emitters, pollutant and humidity profiles are
                    ' written only for MZIC in this branch.
                    If isSectionJ Then

                        ' Set only for Section J; the MZIC side leaves domesticHotWater as the IC
                        ' was created.
                        vIG.domesticHotWater = vZoneIC.DHWPerArea

                    Else

                        ' additional non-required inputs

                        vIG.freshAirRate = vZoneIC.FreshAir

                        ' ventilation
                        vPolluProf = myGainProfForm.ProfFromGUID(vZoneIC.VentGUID)
                        ' In this path FreshAirACH is used directly as the factor, while
                        ' freshAirRate above takes FreshAir.
                        vIG.GetProfile(8).factor = vZoneIC.FreshAirACH
                        vIG.GetProfile(8).setbackValue = 0
                        If vPolluProf.AllIdentical Then
                            vIG.GetProfile(8).value = vPolluProf.Value(0)
                        ElseIf checkBoxSimpleSchedules.Checked AndAlso vPolluProf.IsSimple Then
                            vIG.GetProfile(8).setbackValue = vPolluProf.MinValue
                            vIG.GetProfile(8).value = vPolluProf.MaxValue
                            vIG.GetProfile(8).schedule = CreateSchedule(vPolluProf, False)

                        Else
                            vIG.GetProfile(8).type = 2
                            For lHourIndex = 0 To 23
                                vIG.GetProfile(8).hourlyValues(lHourIndex + 1) = vPolluProf.Value(lHourIndex)
                            Next lHourIndex
                        End If

                        ' equipment latent gain (profile 13), per area alone, as profile 12 is
                        vPolluProf = myGainProfForm.ProfFromGUID(vZoneIC.EqLatGUID)
                        ' The factor comes only from the per-area latent value, with no total
                        ' divided by area as in the simplified path.
                        vIG.GetProfile(13).factor = vZoneIC.EquipmentLatentGainArea
                        vIG.GetProfile(13).setbackValue = 0
                        If vPolluProf.AllIdentical Then
                            vIG.GetProfile(13).value = vPolluProf.Value(0)
                        ElseIf checkBoxSimpleSchedules.Checked AndAlso vPolluProf.IsSimple Then
                            vIG.GetProfile(13).setbackValue = vPolluProf.MinValue
                            vIG.GetProfile(13).value = vPolluProf.MaxValue
                            vIG.GetProfile(13).schedule = CreateSchedule(vPolluProf, False)
                        Else
                            vIG.GetProfile(13).type = 2
                            For lHourIndex = 0 To 23
                                vIG.GetProfile(13).hourlyValues(lHourIndex + 1) = vPolluProf.Value(lHourIndex)
                            Next lHourIndex
                        End If

                        ' Both emitters are fetched only when needed, and each receives its own
                        ' radiant proportion and view coefficient from the zone entry.
                        If bRadProp Then

                            vHeatEmitter = vIC.GetHeatingEmitter
                            vCoolEmitter = vIC.GetCoolingEmitter
                            vHeatEmitter.radiantProportion = vZoneIC.HeatEmitterRadProp 'however many decimals
                            vHeatEmitter.viewCoefficient = vZoneIC.HeatEmitterViewCoeff
                            vCoolEmitter.radiantProportion = vZoneIC.CoolEmitterRadProp 'however many decimals
                            vCoolEmitter.viewCoefficient = vZoneIC.CoolEmitterViewCoeff

                        End If

                        ' Pollutants

                        vPolluProf = myGainProfForm.ProfFromGUID(vZoneIC.PollGUID)

                        ' divisor stays 1 unless PollutantByVolume is set, in which case it takes
                        ' the fixed constant below.
                        Dim divisor As Single = 1

                        If PollutantByVolume Then
                            divisor = 1.8295166F
                        End If

                        ' Generic pollutant scaled by number of occupants plus area scaled by divisor
                        vIG.GetProfile(18).factor = (vZoneIC.PersonsPerArea * vZoneIC.PollutantPerPerson + vZoneIC.PollutantPerArea) / divisor
                        ' The factor is divided by divisor, while value, setbackValue and
                        ' hourlyValues are all multiplied by it, so factor × value does not depend
                        ' on divisor. For example, PersonsPerArea 0.1, PollutantPerPerson 20 and
                        ' PollutantPerArea 1 give a factor of 3 when divisor is 1; otherwise the
                        ' factor is 3 / divisor and the values are scaled up by divisor.
                        ' CreateSchedule is given the unscaled profile.
                        vIG.GetProfile(18).setbackValue = 0
                        If vPolluProf.AllIdentical Then
                            vIG.GetProfile(18).value = vPolluProf.Value(0) * divisor
                        ElseIf checkBoxSimpleSchedules.Checked AndAlso vPolluProf.IsSimple Then
                            vIG.GetProfile(18).setbackValue = vPolluProf.MinValue * divisor
                            vIG.GetProfile(18).value = vPolluProf.MaxValue * divisor
                            vIG.GetProfile(18).schedule = CreateSchedule(vPolluProf, False)
                        Else
                            vIG.GetProfile(18).type = 2
                            For lHourIndex = 0 To 23
                                vIG.GetProfile(18).hourlyValues(lHourIndex + 1) = vPolluProf.Value(lHourIndex) * divisor
                            Next lHourIndex
                        End If

                        ' humid prof

                        vTherm.GetProfile(5).factor = 1
                        ' Dehumidification mirrors cooling. Its default setback is 100, and in the
                        ' simple case the minimum is the active value, the maximum is the setback,
                        ' and CreateSchedule receives True.
                        vPolluProf = myHumidProfForm.ProfFromGUID(vZoneIC.DehumGUID)
                        vTherm.GetProfile(5).setbackValue = 100
                        If vPolluProf.AllIdentical Then
                            vTherm.GetProfile(5).value = vPolluProf.Value(0)
                        ElseIf checkBoxSimpleSchedules.Checked AndAlso vPolluProf.IsSimple Then
                            vTherm.GetProfile(5).setbackValue = vPolluProf.MaxValue
                            vTherm.GetProfile(5).value = vPolluProf.MinValue
                            vTherm.GetProfile(5).schedule = CreateSchedule(vPolluProf, True)
                        Else
                            vTherm.GetProfile(5).type = 2
                            For lHourIndex = 0 To 23
                                vTherm.GetProfile(5).hourlyValues(lHourIndex + 1) = vPolluProf.Value(lHourIndex)
                            Next lHourIndex
                        End If

                        vTherm.GetProfile(6).factor = 1
                        ' Humidification mirrors heating and the gains. Its default setback is 0,
                        ' and in the simple case the maximum is active with the minimum as
                        ' setback.
                        vPolluProf = myHumidProfForm.ProfFromGUID(vZoneIC.HumGUID)
                        vTherm.GetProfile(6).setbackValue = 0
                        If vPolluProf.AllIdentical Then
                            vTherm.GetProfile(6).value = vPolluProf.Value(0)
                        ElseIf checkBoxSimpleSchedules.Checked AndAlso vPolluProf.IsSimple Then
                            vTherm.GetProfile(6).setbackValue = vPolluProf.MinValue
                            vTherm.GetProfile(6).value = vPolluProf.MaxValue
                            vTherm.GetProfile(6).schedule = CreateSchedule(vPolluProf, False)
                        Else
                            vTherm.GetProfile(6).type = 2
                            For lHourIndex = 0 To 23
                                vTherm.GetProfile(6).hourlyValues(lHourIndex + 1) = vPolluProf.Value(lHourIndex)
                            Next lHourIndex
                        End If

                    End If

                Else

                    'this else implements Simplified Methodology of ICupdates doc
                    vIG.targetIlluminance = vZoneIC.LightLevel
                    ' Gives the same total per-occupant gain as in the other path.
                    vIG.personGain = dPersonSens + dPersonGain

                    ' details

                    ' long process

                    ' occupant sensible gain
                    vPolluProf = myGainProfForm.ProfFromGUID(vZoneIC.OccGUID)
                    ' Total occupancy is spread over the zone area: 10 people × 75 / 100 m² gives
                    ' 7.5, the same result the other path gets from PersonsPerArea 0.1.
                    vIG.GetProfile(10).factor = vZoneIC.NumPeople * dPersonSens / vZoneIC.Area
                    vIG.GetProfile(10).setbackValue = 0
                    If vPolluProf.AllIdentical Then
                        vIG.GetProfile(10).value = vPolluProf.Value(0)
                    ElseIf checkBoxSimpleSchedules.Checked AndAlso vPolluProf.IsSimple Then
                        vIG.GetProfile(10).setbackValue = vPolluProf.MinValue
                        vIG.GetProfile(10).value = vPolluProf.MaxValue
                        vIG.GetProfile(10).schedule = CreateSchedule(vPolluProf, False)
                    Else
                        vIG.GetProfile(10).type = 2
                        For lHourIndex = 0 To 23
                            vIG.GetProfile(10).hourlyValues(lHourIndex + 1) = vPolluProf.Value(lHourIndex)
                        Next lHourIndex
                    End If

                    ' occupant latent gain
                    vPolluProf = myGainProfForm.ProfFromGUID(vZoneIC.OccGUID)
                    ' Scales the same way with the latent value: 10 × 55 / 100 = 5.5.
                    vIG.GetProfile(11).factor = vZoneIC.NumPeople * dPersonGain / vZoneIC.Area
                    vIG.GetProfile(11).setbackValue = 0
                    If vPolluProf.AllIdentical Then
                        vIG.GetProfile(11).value = vPolluProf.Value(0)
                    ElseIf checkBoxSimpleSchedules.Checked AndAlso vPolluProf.IsSimple Then
                        vIG.GetProfile(11).setbackValue = vPolluProf.MinValue
                        vIG.GetProfile(11).value = vPolluProf.MaxValue
                        vIG.GetProfile(11).schedule = CreateSchedule(vPolluProf, False)
                    Else
                        vIG.GetProfile(11).type = 2
                        For lHourIndex = 0 To 23
                            vIG.GetProfile(11).hourlyValues(lHourIndex + 1) = vPolluProf.Value(lHourIndex)
                        Next lHourIndex
                    End If

                    ' equipment sensible gain
                    vPolluProf = myGainProfForm.ProfFromGUID(vZoneIC.EqSensGUID)
                    ' Total and per-area equipment gains are combined: 500 / 100 + 10 = 15.
                    vIG.GetProfile(12).factor = vZoneIC.EquipmentSensibleGain / vZoneIC.Area + vZoneIC.EquipmentSensibleGainArea
                    vIG.GetProfile(12).setbackValue = 0
                    If vPolluProf.AllIdentical Then
                        vIG.GetProfile(12).value = vPolluProf.Value(0)
                    ElseIf checkBoxSimpleSchedules.Checked AndAlso vPolluProf.IsSimple Then
                        vIG.GetProfile(12).setbackValue = vPolluProf.MinValue
                        vIG.GetProfile(12).value = vPolluProf.MaxValue
                        vIG.GetProfile(12).schedule = CreateSchedule(vPolluProf, False)
                    Else
                        vIG.GetProfile(12).type = 2
                        For lHourIndex = 0 To 23
                            vIG.GetProfile(12).hourlyValues(lHourIndex + 1) = vPolluProf.Value(lHourIndex)
                        Next lHourIndex
                    End If

                    ' equipment latent gain
                    vPolluProf = myGainProfForm.ProfFromGUID(vZoneIC.EqLatGUID)
                    ' Section J leaves the equipment latent profile (13) untouched.
                    vIG.GetProfile(13).factor = vZoneIC.EquipmentLatentGain / vZoneIC.Area + vZoneIC.EquipmentLatentGainArea
                    ' Combined in the same way as profile 12: 200 / 100 + 1 = 3.
                    vIG.GetProfile(13).setbackValue = 0
                    If vPolluProf.AllIdentical Then
                        vIG.GetProfile(13).value = vPolluProf.Value(0)
                    ElseIf checkBoxSimpleSchedules.Checked AndAlso vPolluProf.IsSimple Then
                        vIG.GetProfile(13).setbackValue = vPolluProf.MinValue
                        vIG.GetProfile(13).value = vPolluProf.MaxValue
                        vIG.GetProfile(13).schedule = CreateSchedule(vPolluProf, False)
                    Else
                        vIG.GetProfile(13).type = 2
                        For lHourIndex = 0 To 23
                            vIG.GetProfile(13).hourlyValues(lHourIndex + 1) = vPolluProf.Value(lHourIndex)
                        Next lHourIndex
                    End If

                    ' lighting gain
                    vPolluProf = myGainProfForm.ProfFromGUID(vZoneIC.LightsGUID)
                    ' Adds the extra lighting gain per area to efficiency times LightLevel in
                    ' hundreds: 200 / 100 + 2.5 × (400 / 100) = 2 + 10 = 12.
                    vIG.GetProfile(9).factor = vZoneIC.LightAdditionalGain / vZoneIC.Area + vZoneIC.LightEfficiency * (vZoneIC.LightLevel / 100)
                    vIG.GetProfile(9).setbackValue = 0
                    If vPolluProf.AllIdentical Then
                        vIG.GetProfile(9).value = vPolluProf.Value(0)
                    ElseIf checkBoxSimpleSchedules.Checked AndAlso vPolluProf.IsSimple Then
                        vIG.GetProfile(9).setbackValue = vPolluProf.MinValue
                        vIG.GetProfile(9).value = vPolluProf.MaxValue
                        vIG.GetProfile(9).schedule = CreateSchedule(vPolluProf, False)
                    Else
                        vIG.GetProfile(9).type = 2
                        For lHourIndex = 0 To 23
                            vIG.GetProfile(9).hourlyValues(lHourIndex + 1) = vPolluProf.Value(lHourIndex)
                        Next lHourIndex
                    End If

                    ' additional non-required inputs

                    vIG.freshAirRate = vZoneIC.FreshAir

                    ' ventilation
                    vPolluProf = myGainProfForm.ProfFromGUID(vZoneIC.VentGUID)
                    ' Converts per-person fresh air into a volume-based rate and adds the fixed
                    ' air changes: 10 × 10 × 3.6 / 300 + 0.5 = 1.2 + 0.5 = 1.7.
                    vIG.GetProfile(8).factor = vZoneIC.NumPeople * vZoneIC.FreshAir * 3.6 / vZoneIC.Volume + vZoneIC.FreshAirACH
                    vIG.GetProfile(8).setbackValue = 0
                    If vPolluProf.AllIdentical Then
                        vIG.GetProfile(8).value = vPolluProf.Value(0)
                    ElseIf checkBoxSimpleSchedules.Checked AndAlso vPolluProf.IsSimple Then
                        vIG.GetProfile(8).setbackValue = vPolluProf.MinValue
                        vIG.GetProfile(8).value = vPolluProf.MaxValue
                        vIG.GetProfile(8).schedule = CreateSchedule(vPolluProf, False)
                    Else
                        vIG.GetProfile(8).type = 2
                        For lHourIndex = 0 To 23
                            vIG.GetProfile(8).hourlyValues(lHourIndex + 1) = vPolluProf.Value(lHourIndex)
                        Next lHourIndex
                    End If

                    ' infiltration
                    vIG.GetProfile(7).factor = vZoneIC.Infiltration
                    vIG.GetProfile(7).setbackValue = 0
                    vIG.GetProfile(7).value = 1

                    ' The pollutant profile uses the same divisor scheme as in the other path.
                    vPolluProf = myGainProfForm.ProfFromGUID(vZoneIC.PollGUID)

                    Dim divisor As Single = 1
                    If PollutantByVolume Then
                        divisor = 1.8295166F
                    End If

                    ' Generic pollutant scaled by number of occupants plus area scaled by divisor
                    vIG.GetProfile(18).factor = (vZoneIC.NumPeople * vZoneIC.PollutantPerPerson / vZoneIC.Area + vZoneIC.PollutantPerArea) / divisor
                    ' The per-person part is divided by Area first: 10 × 20 / 100 + 1 = 3. That
                    ' sum is then divided by divisor, and the values below are multiplied by it.
                    vIG.GetProfile(18).setbackValue = 0
                    If vPolluProf.AllIdentical Then
                        vIG.GetProfile(18).value = vPolluProf.Value(0) * divisor
                    ElseIf checkBoxSimpleSchedules.Checked AndAlso vPolluProf.IsSimple Then
                        vIG.GetProfile(18).setbackValue = vPolluProf.MinValue * divisor
                        vIG.GetProfile(18).value = vPolluProf.MaxValue * divisor
                        vIG.GetProfile(18).schedule = CreateSchedule(vPolluProf, False)
                    Else
                        vIG.GetProfile(18).type = 2
                        For lHourIndex = 0 To 23
                            vIG.GetProfile(18).hourlyValues(lHourIndex + 1) = vPolluProf.Value(lHourIndex) * divisor
                        Next lHourIndex
                    End If

                    ' summary

                    ' demand cooling
                    vTherm.GetProfile(1).factor = 1 ' to avoid fragility that must be set second

                    ' In this path the thermostat profiles are written after the gains, but they
                    ' follow the same defaults and min/max swaps as in the Section J or MZIC path.
                    vPolluProf = myThermoProfForm.ProfFromGUID(vZoneIC.ThermULGUID)

                    vTherm.GetProfile(1).setbackValue = 150
                    If vPolluProf.AllIdentical Then
                        vTherm.GetProfile(1).value = vPolluProf.Value(0)
                    ElseIf checkBoxSimpleSchedules.Checked AndAlso vPolluProf.IsSimple Then
                        vTherm.GetProfile(1).setbackValue = vPolluProf.MaxValue
                        vTherm.GetProfile(1).value = vPolluProf.MinValue
                        vTherm.GetProfile(1).schedule = CreateSchedule(vPolluProf, True)
                    Else
                        vTherm.GetProfile(1).type = 2
                        For lHourIndex = 0 To 23
                            vTherm.GetProfile(1).hourlyValues(lHourIndex + 1) = vPolluProf.Value(lHourIndex)
                        Next lHourIndex
                    End If

                    ' demand heating
                    vTherm.GetProfile(2).factor = 1 ' to avoid fragility that must be set second
                    vPolluProf = myThermoProfForm.ProfFromGUID(vZoneIC.ThermLLGUID)
                    vTherm.GetProfile(2).setbackValue = -50
                    If vPolluProf.AllIdentical Then
                        vTherm.GetProfile(2).value = vPolluProf.Value(0)
                    ElseIf checkBoxSimpleSchedules.Checked AndAlso vPolluProf.IsSimple Then
                        vTherm.GetProfile(2).setbackValue = vPolluProf.MinValue
                        vTherm.GetProfile(2).value = vPolluProf.MaxValue
                        vTherm.GetProfile(2).schedule = CreateSchedule(vPolluProf, False)
                    Else
                        vTherm.GetProfile(2).type = 2
                        For lHourIndex = 0 To 23
                            vTherm.GetProfile(2).hourlyValues(lHourIndex + 1) = vPolluProf.Value(lHourIndex)
                        Next lHourIndex
                    End If

                    ' Unlike the Section J path, this path also sets the emitters when the box is
                    ' checked.
                    If bRadProp Then

                        vHeatEmitter = vIC.GetHeatingEmitter
                        vCoolEmitter = vIC.GetCoolingEmitter
                        vHeatEmitter.radiantProportion = vZoneIC.HeatEmitterRadProp 'however many decimals
                        vHeatEmitter.viewCoefficient = vZoneIC.HeatEmitterViewCoeff
                        vCoolEmitter.radiantProportion = vZoneIC.CoolEmitterRadProp 'however many decimals
                        vCoolEmitter.viewCoefficient = vZoneIC.CoolEmitterViewCoeff

                    End If

                    'humid

                    vTherm.GetProfile(5).factor = 1
                    vPolluProf = myHumidProfForm.ProfFromGUID(vZoneIC.DehumGUID)
                    vTherm.GetProfile(5).setbackValue = 100
                    If vPolluProf.AllIdentical Then
                        vTherm.GetProfile(5).value = vPolluProf.Value(0)
                    ElseIf checkBoxSimpleSchedules.Checked AndAlso vPolluProf.IsSimple Then
                        vTherm.GetProfile(5).setbackValue = vPolluProf.MaxValue
                        vTherm.GetProfile(5).value = vPolluProf.MinValue
                        vTherm.GetProfile(5).schedule = CreateSchedule(vPolluProf, True)
                    Else
                        vTherm.GetProfile(5).type = 2
                        For lHourIndex = 0 To 23
                            vTherm.GetProfile(5).hourlyValues(lHourIndex + 1) = vPolluProf.Value(lHourIndex)
                        Next lHourIndex
                    End If

                    vTherm.GetProfile(6).factor = 1
                    vPolluProf = myHumidProfForm.ProfFromGUID(vZoneIC.HumGUID)
                    vTherm.GetProfile(6).setbackValue = 0
                    If vPolluProf.AllIdentical Then
                        vTherm.GetProfile(6).value = vPolluProf.Value(0)
                    ElseIf checkBoxSimpleSchedules.Checked AndAlso vPolluProf.IsSimple Then
                        vTherm.GetProfile(6).setbackValue = vPolluProf.MinValue
                        vTherm.GetProfile(6).value = vPolluProf.MaxValue
                        vTherm.GetProfile(6).schedule = CreateSchedule(vPolluProf, False)
                    Else
                        vTherm.GetProfile(6).type = 2
                        For lHourIndex = 0 To 23
                            vTherm.GetProfile(6).hourlyValues(lHourIndex + 1) = vPolluProf.Value(lHourIndex)
                        Next lHourIndex
                    End If

                End If

                ' replace existing if necessary

                If checkReplaceExisting.Checked AndAlso vZone IsNot Nothing Then

                    ' The zone's GetIC is indexed from 0, unlike the calendar day types, which
                    ' start at 1.
                    Dim lOtherICIndex As Integer = 0

                    ' The index advances only when the IC at that position is kept. After an
                    ' unassignment the loop reads the same index again and relies on the next IC
                    ' having moved into it. The new vIC is not yet assigned to the zone, so it
                    ' cannot match itself here.
                    Do Until vZone.GetIC(lOtherICIndex) Is Nothing

                        ' Any IC that shares at least one day type with the new IC is unassigned
                        ' from this zone; it is not removed from the building.
                        If ShareDayTypes(vZone.GetIC(lOtherICIndex), vIC) Then 'match if one day type in common

                            vZone.AssignIC(vZone.GetIC(lOtherICIndex), False) ' unassign the matching IC

                        Else

                            lOtherICIndex = lOtherICIndex + 1

                        End If

                    Loop

                End If

                ' Assigning only after the replace loop is what keeps the new IC out of that
                ' search.
                If vZone IsNot Nothing Then
                    vZone.AssignIC(vIC, True)
                End If

                ' noConvert is set back to False only inside this block, that is, only for entries
                ' that were generated.
                noConvert = False

            End If

        Next

        ' Sent after every entry has been handled, so the bar ends at 10 even when all entries
        ' were ignored.
        bgwGenerate.ReportProgress(10, FmtStr("LBL_Complete"))

    End Sub

End Class
