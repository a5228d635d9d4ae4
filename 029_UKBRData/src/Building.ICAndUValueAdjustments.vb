' Prepares a TBD building model and measures its fabric, matching each TBD zone to its TPDx zone
' and source-set zone by GUID. ICBySystemType splits internal conditions so that each holds zones
' of one system type and demand control type, and ICRemoveUnused deletes conditions left with no
' zone. AdjustICDesign then sets each condition's infiltration, ventilation function and
' thermostat profiles from the system of its first zone. AdjustRooflightUValues moves rooflight
' and roof window surfaces onto copied elements whose copied constructions AdjustUValue raises in
' small steps. CalcBuildingAlpha sums multiplicity-weighted areas and area times U-value into the
' source set's design, notional or reference figures.
Imports System.Collections.ObjectModel
Imports TBD
Imports TPD
Imports TPDx

Partial Public Class Building
    Implements IXmlSerialise

    ''' <summary>
    ''' Adjusts the infiltration rate, ventilation characteristics and space temperatures in internal conditions
    ''' </summary>
    ''' <param name="tbdBuilding">The building model instance from the TBD</param>
    Private Sub AdjustICDesign(tbdBuilding As TBD.Building, mySourceSet As SourceSet, Optional bNV As Boolean = False)

        Dim iICIndex As Integer
        Dim iZoneIndex As Integer
        Dim tbdZone As TBD.zone
        Dim tbdIC As TBD.InternalCondition
        Dim tbdIG As TBD.InternalGain
        Dim tbdThermostat As TBD.Thermostat
        Dim tbdHE As TBD.HeatingEmitter
        Dim tpdxZone As TPDx.Zone
        Dim ukbrdataZone As Zone

        iICIndex = 0
        ' GetIC returns Nothing past the last condition, which ends the walk; conditions are
        ' neither added nor removed here, so the index only moves forward.
        Do While Not tbdBuilding.GetIC(iICIndex) Is Nothing

            tbdIC = tbdBuilding.GetIC(iICIndex)
            tbdIG = tbdIC.GetInternalGain
            tbdThermostat = tbdIC.GetThermostat
            tbdHE = tbdIC.GetHeatingEmitter

            ' Only the first zone decides the settings for the whole condition; every zone gets
            ' the same result only when all share one system type and demand control type, which
            ' holds once ICBySystemType has split the conditions.
            If Not tbdIC.GetZone(0) Is Nothing Then

                tbdZone = tbdIC.GetZone(0)
                ' Both lookups must succeed, or the condition is left unchanged, infiltration
                ' included.
                tpdxZone = TPDxSource.ZoneByGUID(tbdZone.GUID)
                ukbrdataZone = mySourceSet.ZoneByGUID(tbdZone.GUID)
                'infiltration rates

                If Not tpdxZone Is Nothing And Not ukbrdataZone Is Nothing Then

                    ' Profile 7 becomes a constant: the average rate for the building's CIBSE size
                    ' and this zone's air permeability, with factor 1 and any schedule removed.
                    tbdIG.GetProfile(7).value = CType(Project.AverageInfiltrationRate(mySourceSet.CIBSEBuildingSize, ukbrdataZone.AirPermeability), Single)
                    tbdIG.GetProfile(7).factor = 1
                    tbdIG.GetProfile(7).schedule = Nothing

                    ' -1 marks a zone with no TPDx system and is the value the first Case matches;
                    ' it stays -1 unless a system is found.
                    Dim tSystemType As tpdxEnums.SystemType = -1
                    If Not tpdxZone.System Is Nothing Then

                        tSystemType = tpdxZone.System.Type
                        If Not tpdxZone.System.RegsObject Is Nothing Then
                            Dim tHVACType As TPDx.hvacType = CType(tpdxZone.System.RegsObject, TPDx.BRUKL_System).HVACType.Type
                        End If

                    End If

                    ' System types not listed below leave the ventilation and thermostat profiles
                    ' untouched, so only infiltration changes for them.
                    Select Case tSystemType

                        ' With no system, internal gain profiles 10 and 11 become constant zero
                        ' and thermostat profiles 1 and 2 become the constants 150 and -50, each
                        ' unscheduled.
                        Case -1

                            tbdIG.GetProfile(10).type = 1
                            tbdIG.GetProfile(10).value = 0
                            tbdIG.GetProfile(10).schedule = Nothing
                            tbdIG.GetProfile(11).type = 1
                            tbdIG.GetProfile(11).value = 0
                            tbdIG.GetProfile(11).schedule = Nothing
                            tbdThermostat.GetProfile(1).type = 1
                            tbdThermostat.GetProfile(1).value = 150.0
                            tbdThermostat.GetProfile(1).factor = 1
                            tbdThermostat.GetProfile(1).schedule = Nothing
                            tbdThermostat.GetProfile(2).type = 1
                            tbdThermostat.GetProfile(2).value = -50
                            tbdThermostat.GetProfile(2).factor = 1
                            tbdThermostat.GetProfile(2).schedule = Nothing

                        ' Same thermostat constants as the no-system case, but profiles 10 and 11
                        ' are kept and the ventilation function is set with both flags False.
                        Case 16

                            tbdThermostat.GetProfile(1).type = 1
                            tbdThermostat.GetProfile(1).value = 150.0
                            tbdThermostat.GetProfile(1).factor = 1
                            tbdThermostat.GetProfile(1).schedule = Nothing
                            tbdThermostat.GetProfile(2).type = 1
                            tbdThermostat.GetProfile(2).value = -50
                            tbdThermostat.GetProfile(2).factor = 1
                            tbdThermostat.GetProfile(2).schedule = Nothing

                            SetVentilationFunction(tbdIC, False, False)

                        ' Only thermostat profile 1 is fixed here; profile 2 keeps whatever it
                        ' held.
                        Case 12

                            tbdThermostat.GetProfile(1).type = 1
                            tbdThermostat.GetProfile(1).value = 150.0
                            tbdThermostat.GetProfile(1).factor = 1
                            tbdThermostat.GetProfile(1).schedule = Nothing

                            ' bNV overrides the demand control type, so the regulation object is
                            ' not read on this path.
                            If bNV Then

                                SetVentilationFunction(tbdIC, True, False)

                            Else

                                With CType(tpdxZone.System.RegsObject, TPDx.BRUKL_System)

                                    ' Demand control type 0 gives flags (False, False) and type 3
                                    ' gives (False, True); any other type leaves the ventilation
                                    ' function as it was.
                                    If .DemandControlType.Type = 0 Then

                                        SetVentilationFunction(tbdIC, False, False)

                                    ElseIf .DemandControlType.Type = 3 Then

                                        SetVentilationFunction(tbdIC, False, True)

                                    End If

                                End With

                            End If

                        ' Like system type 12 with demand control type 0, but regardless of bNV or
                        ' the demand control type.
                        Case 9

                            tbdThermostat.GetProfile(1).type = 1
                            tbdThermostat.GetProfile(1).value = 150.0
                            tbdThermostat.GetProfile(1).factor = 1
                            tbdThermostat.GetProfile(1).schedule = Nothing
                            SetVentilationFunction(tbdIC, False, False)

                        ' These types only get the fixed thermostat profile 1; ventilation is not
                        ' changed.
                        Case 8, 10, 17

                            tbdThermostat.GetProfile(1).type = 1
                            tbdThermostat.GetProfile(1).value = 150.0
                            tbdThermostat.GetProfile(1).factor = 1
                            tbdThermostat.GetProfile(1).schedule = Nothing

                        ' Profile 1 becomes 27 either way, but a yearly profile keeps every hour
                        ' already set to exactly 150, so only the remaining hours change.
                        Case 11

                            If tbdThermostat.GetProfile(1).type = 3 Then

                                ' Type 3 is read hour by hour through yearlyValues, over the 8760
                                ' hours of a year from index 1.
                                For iHourYear As Integer = 1 To 8760

                                    If tbdThermostat.GetProfile(1).yearlyValues(iHourYear) <> 150.0 Then

                                        tbdThermostat.GetProfile(1).yearlyValues(iHourYear) = 27

                                    End If

                                Next iHourYear

                            Else

                                ' Any other profile type is replaced by a single constant value.
                                tbdThermostat.GetProfile(1).type = 1
                                tbdThermostat.GetProfile(1).value = 27

                            End If

                            ' Applies to both branches, so a yearly profile is also left with
                            ' factor 1 and no schedule.
                            tbdThermostat.GetProfile(1).factor = 1
                            tbdThermostat.GetProfile(1).schedule = Nothing

                    End Select

                End If

            End If

            ' Advances to the next condition whether or not this one was changed.
            iICIndex += 1

        Loop

    End Sub

    ''' <summary>
    ''' Calculates the alpha value for use during management of the dx source set
    ''' </summary>
    Public Sub CalcBuildingAlpha(tbdBuilding As TBD.Building, buildType As BuildFileType, mySourceSet As SourceSet)
        Dim iZoneIndex As Integer
        Dim tbdZone As TBD.zone
        Dim iSurfaceIndex As Integer
        Dim tbdSurface As TBD.zoneSurface
        Dim tbdBE As TBD.buildingElement
        Dim tbdConstruction As TBD.Construction
        Dim tbdLinkedSurface As TBD.zoneSurface
        Dim iZoneMultiplicity As Integer
        Dim vUValues As Object
        Dim dThermalMass As Single
        Dim dTotalArea As Single
        Dim dIntArea As Single
        Dim bObjectAdded As Boolean
        Dim tpdxZone As TPDx.Zone

        ' Totals start at zero and grow over every counted surface of every zone; multiplicity is
        ' set again for each zone below.
        iZoneMultiplicity = 1
        dIntArea = 0
        dTotalArea = 0
        dThermalMass = 0

        iZoneIndex = 0
        tbdZone = tbdBuilding.GetZone(iZoneIndex)
        ' GetZone returns Nothing past the last zone, which ends the walk.
        Do While Not tbdZone Is Nothing

            ' A zone counts its surfaces Multiplicity times when its TPDx zone has a system, and
            ' once otherwise, whether the TPDx zone is missing or has no system.
            tpdxZone = TPDxSource.ZoneByGUID(tbdZone.GUID)
            If Not tpdxZone Is Nothing Then

                If Not tpdxZone.System Is Nothing Then

                    iZoneMultiplicity = tpdxZone.System.Multiplicity

                Else

                    iZoneMultiplicity = 1

                End If

            Else

                iZoneMultiplicity = 1

            End If

            ' Zones with facadeLength -1 or fixedConvectionCoefficient -4 add nothing, but
            ' surfaces in other zones that link into a facadeLength -1 zone are still counted
            ' below.
            If tbdZone.facadeLength <> -1 And tbdZone.fixedConvectionCoefficient <> -4 Then

                iSurfaceIndex = 0
                tbdSurface = tbdZone.GetSurface(iSurfaceIndex)
                Do While Not tbdSurface Is Nothing

                    bObjectAdded = False
                    ' A surface whose linked surface sits in a zone with facadeLength -1 is
                    ' counted the same way as a type 1 surface, whatever its own type.
                    tbdLinkedSurface = tbdSurface.linkSurface
                    If Not tbdLinkedSurface Is Nothing Then

                        If tbdLinkedSurface.zone.facadeLength = -1 Then

                            bObjectAdded = True

                        End If

                    End If

                    ' The U-value used depends on construction type and tilt: type 1 uses index 1
                    ' at 70 degrees or more and index 2 below, and other types always use index 7.
                    If tbdSurface.type = 1 Or bObjectAdded Then

                        tbdBE = tbdSurface.buildingElement

                        If Not tbdBE.ghost Then

                            tbdConstruction = tbdBE.GetConstruction
                            vUValues = tbdConstruction.GetUValue

                            dIntArea += tbdSurface.internalArea * iZoneMultiplicity

                            dTotalArea += tbdSurface.area * iZoneMultiplicity

                            ' Example: 20 m2 at 80 degrees, type 1, index 1 value 0.35 W/m2K and
                            ' multiplicity 3 adds 20 × 0.35 × 3 = 21 to dThermalMass.
                            If tbdSurface.inclination >= 70 Then

                                If tbdConstruction.type = 1 Then

                                    dThermalMass += tbdSurface.area * vUValues(1) * iZoneMultiplicity

                                Else

                                    dThermalMass += tbdSurface.area * vUValues(7) * iZoneMultiplicity

                                End If

                            Else

                                If tbdConstruction.type = 1 Then

                                    dThermalMass += tbdSurface.area * vUValues(2) * iZoneMultiplicity

                                Else

                                    dThermalMass += tbdSurface.area * vUValues(7) * iZoneMultiplicity

                                End If

                            End If

                        End If

                    ElseIf tbdSurface.type = 0 Then

                        ' Type 0 surfaces not already counted above use index 3 of a type 1
                        ' construction and index 7 otherwise, with no tilt test.
                        tbdBE = tbdSurface.buildingElement

                        ' Ghost elements are skipped, so their surfaces add neither area nor
                        ' U-value.
                        If tbdBE.ghost <> -1 Then

                            tbdConstruction = tbdBE.GetConstruction
                            vUValues = tbdConstruction.GetUValue

                            dIntArea += tbdSurface.internalArea * iZoneMultiplicity

                            dTotalArea += tbdSurface.area * iZoneMultiplicity

                            If tbdConstruction.type = 1 Then

                                dThermalMass += tbdSurface.area * vUValues(3) * iZoneMultiplicity

                            Else

                                dThermalMass += tbdSurface.area * vUValues(7) * iZoneMultiplicity

                            End If

                        End If

                    End If

                    ' GetSurface returns Nothing past the last surface, which ends the surface
                    ' walk.
                    iSurfaceIndex += 1
                    tbdSurface = tbdZone.GetSurface(iSurfaceIndex)

                Loop

            End If


            iZoneIndex += 1
            tbdZone = tbdBuilding.GetZone(iZoneIndex)

        Loop

        ' Internal area is capped at total area, so the alpha below is never negative.
        If dIntArea > dTotalArea Then

            dIntArea = dTotalArea

        End If

        ' The same figures go to one of three sets of fields, chosen by which model is being
        ' measured; any other file type stores nothing.
        Select Case buildType

            Case BuildFileType.Design

                mySourceSet.ActualAreaExt = Math.Round(dTotalArea, 0)
                mySourceSet.ActualWPerK = Math.Round(dThermalMass, 0)
                ' Average U-value over the counted area: 21 W/K over 60 m2 gives 0.35.
                mySourceSet.ActualWPerM2K = Math.Round(dThermalMass / dTotalArea, 2)
                ' Example: total area 1000 and internal area 800 give 2 × (200 / 800) × 100 = 50,
                ' and the next line raises it to 50 × 1.15 = 57.5.
                mySourceSet.ActualAlpha = Math.Round(2 * ((dTotalArea - dIntArea) / dIntArea) * 100, 2)
                ' Rounding happens twice, once before and once after the 1.15 factor.
                mySourceSet.ActualAlpha = Math.Round(mySourceSet.ActualAlpha * 1.15, 2)

            Case BuildFileType.Notional

                mySourceSet.NotionalAreaExt = Math.Round(dTotalArea, 0)
                mySourceSet.NotionalWPerK = Math.Round(dThermalMass, 0)
                mySourceSet.NotionalWPerM2K = Math.Round(dThermalMass / dTotalArea, 2)
                mySourceSet.NotionalAlpha = Math.Round(2 * ((dTotalArea - dIntArea) / dIntArea) * 100, 2)
                mySourceSet.NotionalAlpha = Math.Round(mySourceSet.NotionalAlpha * 1.15, 2)

            Case BuildFileType.Reference

                mySourceSet.ReferenceAreaExt = Math.Round(dTotalArea, 0)
                mySourceSet.ReferenceWPerK = Math.Round(dThermalMass, 0)
                mySourceSet.ReferenceWPerM2K = Math.Round(dThermalMass / dTotalArea, 2)
                mySourceSet.ReferenceAlpha = Math.Round(2 * ((dTotalArea - dIntArea) / dIntArea) * 100, 2)
                mySourceSet.ReferenceAlpha = Math.Round(mySourceSet.ReferenceAlpha * 1.15, 2)

        End Select

    End Sub

    ''' <summary>
    ''' Removes unused internal condition assigned to zones from the old tas data
    ''' </summary>
    ''' <param name="tbdBuilding">The building model instance from the TBD</param>
    ''' <param name="bgw">The backgroundworker thread</param>
    Private Sub ICRemoveUnused(tbdBuilding As TBD.Building, bgw As System.ComponentModel.BackgroundWorker)

        Dim iProgress As Integer
        Dim iICIndex As Integer

        ' The stage code sent with the -10 progress report if removal fails.
        iProgress = 2054

        Try

            iICIndex = 0

            ' GetIC returns Nothing past the last condition, so the list length is read afresh
            ' after each removal.
            Do While Not tbdBuilding.GetIC(iICIndex) Is Nothing

                ' A condition counts as unused when it has no zone at index 0.
                If tbdBuilding.GetIC(iICIndex).GetZone(0) Is Nothing Then

                    tbdBuilding.RemoveIC(iICIndex)
                    ' Removal shifts later conditions down one place, so the index is stepped back
                    ' to check the condition that moved into this slot after the increment below.
                    iICIndex -= 1

                End If

                iICIndex += 1

            Loop

        Catch ex As Exception

            ' Any failure stops the removal where it was and is passed to the background worker as
            ' progress -10 with the stage code, not rethrown.
            bgw.ReportProgress(-10, iProgress)

        End Try

    End Sub

    ''' <summary>
    ''' Adds 0.3 to the U-Value of flat and 0.2 to the U-Value of pitched rooflights and roof windows
    ''' </summary>
    ''' <param name="tbdBuilding">The building model instance from the TBD</param>
    ''' <param name="bgw">The backgroundworker thread</param>
    Private Sub AdjustRooflightUValues(tbdBuilding As TBD.Building, mySourceSet As SourceSet, bgw As System.ComponentModel.BackgroundWorker)
        Dim iBEIndex As Integer
        Dim iSurfaceIndex As Integer
        Dim tbdBE As TBD.buildingElement
        Dim tbdSurface As TBD.zoneSurface
        Dim tbdBEFlat As TBD.buildingElement
        Dim tbdConFlat As TBD.Construction
        Dim tbdBEPitched As TBD.buildingElement
        Dim tbdConPitched As TBD.Construction
        Dim alFlat As New Dictionary(Of Object, Object)
        Dim alPitched As New Dictionary(Of Object, Object)

        ' Only source-set elements typed as rooflights or roof windows are processed; each is
        ' found in the TBD model by GUID.
        For Each myBuildElement As BuildingElement In mySourceSet.BuildingElements

            If myBuildElement.BEType = BuildingElementType.Rooflights Or myBuildElement.BEType = BuildingElementType.RoofWindows Then

                iBEIndex = 0
                ' Every TBD building element is scanned for each rooflight or roof window, so the
                ' work grows with both counts.
                Do While Not tbdBuilding.GetBuildingElement(iBEIndex) Is Nothing

                    tbdBE = tbdBuilding.GetBuildingElement(iBEIndex)

                    If tbdBE.GUID = myBuildElement.GUID Then

                        ' zoneSurfaces is read from index 1 here, until it returns Nothing.
                        iSurfaceIndex = 1
                        tbdBEFlat = Nothing
                        tbdBEPitched = Nothing

                        Do While Not tbdBE.zoneSurfaces(iSurfaceIndex) Is Nothing

                            tbdSurface = tbdBE.zoneSurfaces(iSurfaceIndex)

                            ' Inclination 0 goes to the flat copy, 0 to 90 exclusive to the
                            ' pitched copy; surfaces at 90 or more stay on the original element.
                            If tbdSurface.inclination = 0 Then

                                If tbdBEFlat Is Nothing Then

                                    ' The copy is made only when the first flat surface is met, so
                                    ' each original gets at most one flat copy, carrying its
                                    ' colour, width, ground, ghost and type.
                                    tbdBEFlat = tbdBuilding.AddBuildingElement
                                    tbdBEFlat.name = tbdBE.name & "-rl-flat"
                                    tbdBEFlat.description = "U-Value adjusted + 0.3W/m2K"
                                    tbdBEFlat.colour = tbdBE.colour
                                    tbdBEFlat.width = tbdBE.width

                                    tbdBEFlat.ground = tbdBE.ground
                                    tbdBEFlat.ghost = tbdBE.ghost
                                    tbdBEFlat.BEType = tbdBE.BEType

                                End If

                                ' The linked surface on the other side is moved too, so both faces
                                ' use the same element.
                                tbdSurface.buildingElement = tbdBEFlat
                                If Not tbdSurface.linkSurface Is Nothing Then

                                    tbdSurface.linkSurface.buildingElement = tbdBEFlat

                                End If

                            ElseIf tbdSurface.inclination > 0 And tbdSurface.inclination < 90 Then

                                ' Built the same way as the flat copy, at most once per original
                                ' element.
                                If tbdBEPitched Is Nothing Then

                                    tbdBEPitched = tbdBuilding.AddBuildingElement
                                    tbdBEPitched.name = tbdBE.name & "-rl-pitched"
                                    tbdBEPitched.description = "U-Value adjusted + 0.2W/m2K"
                                    tbdBEPitched.colour = tbdBE.colour
                                    tbdBEPitched.width = tbdBE.width
                                    tbdBEPitched.ground = tbdBE.ground
                                    tbdBEPitched.ghost = tbdBE.ghost
                                    tbdBEPitched.BEType = tbdBE.BEType

                                End If

                                tbdSurface.buildingElement = tbdBEPitched
                                If Not tbdSurface.linkSurface Is Nothing Then

                                    tbdSurface.linkSurface.buildingElement = tbdBEPitched

                                End If

                            End If

                            iSurfaceIndex += 1

                        Loop

                        ' Constructions are handled after all surfaces are moved, and only for the
                        ' copies that were created.
                        If Not tbdBEFlat Is Nothing Then

                            If Not tbdBE.GetConstruction Is Nothing Then

                                tbdConFlat = Nothing
                                ' The cache is keyed by the original construction, so elements
                                ' that share one construction also share one adjusted flat copy,
                                ' and the 0.3 rise is applied only once.
                                alFlat.TryGetValue(tbdBE.GetConstruction, tbdConFlat)
                                If tbdConFlat Is Nothing Then

                                    ' The copy starts from the original construction, and the
                                    ' original itself is not changed.
                                    tbdConFlat = tbdBuilding.AddConstruction(tbdBE.GetConstruction)
                                    tbdConFlat.name = tbdConFlat.name & "-rl-flat"
                                    AdjustUValue(tbdConFlat, 0.3F)
                                    alFlat.Add(tbdBE.GetConstruction, tbdConFlat)

                                End If

                                tbdBEFlat.AssignConstruction(tbdConFlat)

                            End If

                        End If

                        ' Uses its own cache, so the same original construction can have one flat
                        ' copy and one pitched copy.
                        If Not tbdBEPitched Is Nothing Then

                            If Not tbdBE.GetConstruction Is Nothing Then

                                tbdConPitched = Nothing
                                alPitched.TryGetValue(tbdBE.GetConstruction, tbdConPitched)
                                If tbdConPitched Is Nothing Then

                                    tbdConPitched = tbdBuilding.AddConstruction(tbdBE.GetConstruction)
                                    tbdConPitched.name = tbdConPitched.name & "-rl-pitched"
                                    AdjustUValue(tbdConPitched, 0.2F)
                                    alPitched.Add(tbdBE.GetConstruction, tbdConPitched)

                                End If

                                tbdBEPitched.AssignConstruction(tbdConPitched)

                            End If

                        End If

                    End If

                    iBEIndex += 1

                Loop

            End If

        Next

    End Sub

    ''' <summary>
    ''' Raises the additional heat transfer of a construction until its U-Value has risen by the given amount
    ''' </summary>
    ''' <param name="tbdCon">The construction in the TBD</param>
    ''' <param name="sAdjust">The amount of adjustment required for the U-Value</param>
    Private Sub AdjustUValue(tbdCon As TBD.Construction, sAdjust As Single)
        Dim sOldUValue As Single
        Dim vUValues As Object
        Dim sNewUValue As Single

        ' Index 2 is read for type 1 constructions and index 7 for others, matching the choices
        ' CalcBuildingAlpha makes for tilted surfaces.
        vUValues = tbdCon.GetUValue

        ' Example: a type 1 construction with index 2 at 1.8 and sAdjust 0.3 gives a target of
        ' 2.1.
        If tbdCon.type = 1 Then
            sOldUValue = vUValues(2)
            sNewUValue = sOldUValue + sAdjust
        Else
            sOldUValue = vUValues(7)
            sNewUValue = sOldUValue + sAdjust
        End If

        ' Only a positive sAdjust passes this test; zero or negative leaves the construction
        ' unchanged.
        If sNewUValue > sOldUValue Then

            ' At 149.99 or more nothing is added; otherwise the loop below raises the value toward
            ' its upper bound.
            If tbdCon.additionalHeatTransfer < 149.99 Then

                Dim sCalcUValue As Single
                sCalcUValue = 0.0
                Dim sIterate As Double

                ' Each pass adds 0.01 to additionalHeatTransfer and recomputes the U-value, so
                ' there are at most about 15,000 passes and the result overshoots the target by up
                ' to one step.
                For sIterate = 0.01 To 149.99 Step 0.01

                    tbdCon.additionalHeatTransfer = tbdCon.additionalHeatTransfer + 0.01
                    vUValues = tbdCon.GetUValue

                    If tbdCon.type = 1 Then

                        sCalcUValue = vUValues(2)

                    Else

                        sCalcUValue = vUValues(7)

                    End If

                    ' Stops at the first step reaching the target; if it is never reached, all
                    ' passes run and the construction keeps the largest value added.
                    If sCalcUValue >= sNewUValue Then
                        Exit For
                    End If

                Next sIterate

            End If

        End If

    End Sub

    ''' <summary>
    ''' Splits each internal condition so that its zones share one system type and demand control type,
    ''' creating the required internal condition objects to represent these
    ''' </summary>
    ''' <param name="tbdBuilding">The instance of the building object</param>
    ''' <param name="bgw">The background worker thread</param>
    Private Sub ICBySystemType(tbdBuilding As TBD.Building, mySourceSet As SourceSet, bgw As System.ComponentModel.BackgroundWorker)

        Dim iProgress As Integer

        ' Stage codes 2009 and 2010 are sent with the -10 progress report if a step fails.
        iProgress = 2009

        Try

            Dim iThisICIndex As Integer
            Dim tbdIC As TBD.InternalCondition
            Dim myCombinedZone As CombinedZone
            Dim myCombinedZoneCol As Collection(Of CombinedZone)
            Dim bTypeAlreadyFound As Boolean

            iThisICIndex = 0
            ' Conditions created by AddIC below are appended and also visited by this loop;
            ' holding zones of a single pair, they add no further copies.
            Do While Not tbdBuilding.GetIC(iThisICIndex) Is Nothing

                tbdIC = tbdBuilding.GetIC(iThisICIndex)
                ' Holds one representative zone for each distinct pair of system type and demand
                ' control type found among this condition's zones.
                myCombinedZoneCol = New Collection(Of CombinedZone)

                Dim iZoneIndex As Integer
                iZoneIndex = 0
                Dim tbdZone As TBD.zone

                Do While Not tbdIC.GetZone(iZoneIndex) Is Nothing

                    iProgress = 2009
                    tbdZone = tbdIC.GetZone(iZoneIndex)
                    ' Zones refused by ZoneOKToImport are skipped in both passes, so they always
                    ' stay on the original condition.
                    If Not ZoneOKToImport(tbdZone) Then

                        iZoneIndex += 1
                        Continue Do

                    End If

                    ' The representative pairs the TPDx zone from TPDxSourceField with the
                    ' source-set zone for the same GUID.
                    myCombinedZone = New CombinedZone
                    myCombinedZone.tpdxZone = TPDxSourceField.ZoneByGUID(tbdZone.GUID)
                    myCombinedZone.ukbrdataZone = mySourceSet.ZoneByGUID(tbdZone.GUID)

                    ' A zone missing from either list shows a message, then the throw is caught
                    ' below, so this condition and all after it are left unsplit.
                    If myCombinedZone.tpdxZone Is Nothing Or myCombinedZone.ukbrdataZone Is Nothing Then

                        MsgBox("Zone Name '" & tbdZone.name & "' assigned to Internal Condition '" & tbdIC.name & "' not found in zones list.", MsgBoxStyle.OkOnly, "Error")
                        Throw New Exception

                    End If

                    iProgress = 2010

                    ' A zone whose pair is already held is not added, so the collection keeps the
                    ' first zone found for each pair.
                    bTypeAlreadyFound = False
                    For iTypeSearchIndex As Integer = 0 To myCombinedZoneCol.Count - 1

                        ' -1 stands for a missing system or missing regulation object, so zones
                        ' without a system form a pair of their own.
                        Dim tSysTypeInCol As tpdxEnums.SystemType = -1
                        Dim tSysTypeThisZone As tpdxEnums.SystemType = -1

                        Dim tDemCtrlTypeInCol As TPDx.DemandControlType = -1
                        Dim tDemCtrlTypeThisZone As TPDx.DemandControlType = -1

                        If Not myCombinedZoneCol(iTypeSearchIndex).tpdxZone.System Is Nothing Then

                            tSysTypeInCol = myCombinedZoneCol(iTypeSearchIndex).tpdxZone.System.Type
                            If Not myCombinedZoneCol(iTypeSearchIndex).tpdxZone.System.RegsObject Is Nothing Then

                                tDemCtrlTypeInCol = CType(myCombinedZoneCol(iTypeSearchIndex).tpdxZone.System.RegsObject, TPDx.BRUKL_System).DemandControlType.Type

                            End If

                        End If

                        If Not myCombinedZone.tpdxZone.System Is Nothing Then

                            tSysTypeThisZone = myCombinedZone.tpdxZone.System.Type
                            If Not myCombinedZone.tpdxZone.System.RegsObject Is Nothing Then

                                tDemCtrlTypeThisZone = CType(myCombinedZone.tpdxZone.System.RegsObject, TPDx.BRUKL_System).DemandControlType.Type

                            End If

                        End If

                        ' Both the system type and the demand control type must match for the zone
                        ' to share a representative.
                        If tSysTypeInCol = tSysTypeThisZone And tDemCtrlTypeInCol = tDemCtrlTypeThisZone Then

                            bTypeAlreadyFound = True
                            Exit For

                        End If

                    Next iTypeSearchIndex

                    ' Example: zones with pairs (12, 0), (12, 3), (12, 0) give two
                    ' representatives, and the third zone shares the first.
                    If Not bTypeAlreadyFound Then

                        myCombinedZoneCol.Add(myCombinedZone)

                    End If

                    iZoneIndex += 1

                Loop

                Dim tbdIC_OrigNAme As TBD.InternalCondition 'given unique name
                Dim iControlTypeIndex As Integer

                iProgress = 2010

                ' The first pair stays on the original condition; each later pair gets a copied
                ' condition and its matching zones.
                For iControlTypeIndex = 0 To myCombinedZoneCol.Count - 1
                    'index 0 stays with the original internal condition

                    If iControlTypeIndex <> 0 Then
                        ' AddIC copies the original condition, so the new one starts with the same
                        ' profiles.
                        tbdIC_OrigNAme = tbdBuilding.AddIC(tbdIC)
                        ' Example: the second pair of the condition at index 4 gets the suffix
                        ' "_st_4-1".
                        tbdIC_OrigNAme.name = tbdIC_OrigNAme.name & "_st_" & CStr(iThisICIndex) & "-" & CStr(iControlTypeIndex)

                        Dim iZoneIndexNew As Integer
                        iZoneIndexNew = 0
                        Dim tbdZone_newIndex As TBD.zone
                        ' Walks the original condition's zone list again, which shrinks as zones
                        ' are moved to the copy.
                        Do While Not tbdIC.GetZone(iZoneIndexNew) Is Nothing
                            'Loop through all zones assigned to the original internal condition
                            tbdZone_newIndex = tbdIC.GetZone(iZoneIndexNew)

                            ' Zones are checked again in this pass with the same lookups and error
                            ' handling as the first.
                            If Not ZoneOKToImport(tbdZone_newIndex) Then
                                iZoneIndexNew += 1
                                Continue Do
                            End If

                            myCombinedZone = New CombinedZone
                            myCombinedZone.tpdxZone = TPDxSourceField.ZoneByGUID(tbdZone_newIndex.GUID)
                            myCombinedZone.ukbrdataZone = mySourceSet.ZoneByGUID(tbdZone_newIndex.GUID)

                            If myCombinedZone.tpdxZone Is Nothing Or myCombinedZone.ukbrdataZone Is Nothing Then
                                MsgBox("Zone Name '" & tbdZone_newIndex.name & "' assigned to Internal Condition '" & tbdIC.name & "' not found in zones list.", MsgBoxStyle.OkOnly, "Error")
                                iProgress = 2009
                                Throw New Exception
                            End If

                            Dim iSysTypeOrig As tpdxEnums.SystemType = -1
                            Dim iSysTypeNew As tpdxEnums.SystemType = -1
                            Dim iDemandControlTypeOrig As TPDx.DemandControlType = -1
                            Dim iDemandControlTypeNew As TPDx.DemandControlType = -1


                            If Not myCombinedZoneCol(iControlTypeIndex).tpdxZone.System Is Nothing Then
                                iSysTypeOrig = myCombinedZoneCol(iControlTypeIndex).tpdxZone.System.Type
                                If Not myCombinedZoneCol(iControlTypeIndex).tpdxZone.System.RegsObject Is Nothing Then
                                    iDemandControlTypeOrig = CType(myCombinedZoneCol(iControlTypeIndex).tpdxZone.System.RegsObject, TPDx.BRUKL_System).DemandControlType.Type
                                End If
                            End If

                            If Not myCombinedZone.tpdxZone.System Is Nothing Then
                                iSysTypeNew = myCombinedZone.tpdxZone.System.Type
                                If Not myCombinedZone.tpdxZone.System.RegsObject Is Nothing Then
                                    iDemandControlTypeNew = CType(myCombinedZone.tpdxZone.System.RegsObject, TPDx.BRUKL_System).DemandControlType.Type
                                End If
                            End If

                            ' Compares against the representative of the current pair; zones of
                            ' other pairs stay for a later copy or for the original.
                            If iSysTypeOrig = iSysTypeNew And iDemandControlTypeOrig = iDemandControlTypeNew Then

                                ' Assigns the zone to the copy and releases it from the original,
                                ' so it leaves the original's zone list.
                                tbdZone_newIndex.AssignIC(tbdIC_OrigNAme, True)
                                tbdZone_newIndex.AssignIC(tbdIC, False)

                            Else
                                ' The index advances only here, for zones that stay; on a match
                                ' the loop relies on the moved zone no longer being at this index.
                                iZoneIndexNew += 1
                            End If
                        Loop
                    End If
                Next

                ' Moves to the next condition, including copies appended earlier in this loop.
                iThisICIndex += 1

            Loop

        Catch ex As Exception

            ' Any failure, including a missing zone, stops the splitting and reports progress -10
            ' with the last stage code set, without rethrowing.
            bgw.ReportProgress(-10, iProgress)

        End Try

    End Sub

End Class
