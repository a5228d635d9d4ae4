' Adjusts the internal conditions of a TBD building model using zone data found by GUID in the
' TPDx source and in a UKBRData SourceSet. AdjustICDesign rewrites infiltration, thermostat and
' ventilation settings of each internal condition according to the system type of its first zone.
' ICBySystemType and ICByDaylightStrategy split each internal condition into copies, so that zones
' which differ in system and demand control, or in lighting and daylight settings, move onto
' separate conditions. AdjustICDesign reads only one zone per condition, so it treats every zone
' correctly only where all zones of a condition share a system type, as ICBySystemType arranges.
' CalcBuildingAlpha sums exposed and ground surface areas and area times U-value, weighted by
' system multiplicity, and stores rounded totals and an alpha figure in the SourceSet fields for
' the design, notional or reference build.
Imports System.Math
Imports System.IO
Imports TPDx
Imports TCD
Imports TBD
Imports TAS3D
Imports System.ComponentModel
Imports Ionic.Zip
Imports System.Xml.XPath

Partial Public Class Building

    ''' <summary>
    ''' Walks the internal conditions by index from 0 and stops at the first index where GetIC
    ''' returns Nothing. Every condition gets its infiltration reset; the thermostat and ventilation
    ''' changes happen only when its first zone is found in both the TPDx source and the SourceSet.
    ''' </summary>
    Private Sub AdjustICDesign(ByVal tbdBuilding As TBD.Building, ByVal mySourceSet As UKBRData.SourceSet)

        'check zone parameters match that expected from tpd file
        Dim N As Integer = 0
        Do While Not tbdBuilding.GetIC(N) Is Nothing

            Dim tbdIC As TBD.InternalCondition = tbdBuilding.GetIC(N)
            ' The gain and thermostat objects are fetched once and then edited through their
            ' profiles, so every change below lands on this condition.
            Dim tbdInternalGain As TBD.InternalGain = tbdIC.GetInternalGain
            Dim tbdThermostat As TBD.Thermostat = tbdIC.GetThermostat

            'Infiltration
            tbdInternalGain.GetProfile(eGains.eInfiltration).value = Project.AverageInfiltrationRate(mySourceSet.CIBSEBuildingSize, mySourceSet.AirPermeability)
            ' Factor 1 and no schedule leave the infiltration value just computed from building
            ' size and air permeability unscaled and unscheduled. Every condition gets this, even
            ' one with no zones.
            tbdInternalGain.GetProfile(eGains.eInfiltration).factor = 1
            tbdInternalGain.GetProfile(eGains.eInfiltration).schedule = Nothing

            ' Only zone 0 decides the system type of the whole condition; any other zones assigned
            ' to it get the same settings.
            If Not tbdIC.GetZone(0) Is Nothing Then

                Dim tbdZone As TBD.zone = tbdIC.GetZone(0)
                Dim tpdxZone As TPDx.Zone = TPDxSource.ZoneByGUID(tbdZone.GUID)
                Dim ukbrdataZone As UKBRData.Zone = mySourceSet.ZoneByGUID(tbdZone.GUID)

                ' If either lookup fails, the condition keeps its existing thermostat and
                ' ventilation settings and only the infiltration change above applies.
                If Not tpdxZone Is Nothing And Not ukbrdataZone Is Nothing Then

                    ' -1 marks a zone with no system attached, and Case -1 handles it, so the
                    ' System property is never read when it is Nothing.
                    Dim mySysType As tpdxEnums.SystemType = -1
                    If Not tpdxZone.System Is Nothing Then mySysType = tpdxZone.System.Type

                    Select Case mySysType

                        Case -1
                            ' A zone without a system gets both the AHU and the transient
                            ' ventilation gains set to a type 1 value of 0 with no schedule.
                            tbdInternalGain.GetProfile(eGains.eAHU).type = 1
                            tbdInternalGain.GetProfile(eGains.eAHU).value = 0
                            tbdInternalGain.GetProfile(eGains.eAHU).schedule = Nothing

                            tbdInternalGain.GetProfile(eGains.eTransientVentilation).type = 1
                            tbdInternalGain.GetProfile(eGains.eTransientVentilation).value = 0
                            tbdInternalGain.GetProfile(eGains.eTransientVentilation).schedule = Nothing

                            ' Heating is held at 150 and cooling at -50, both type 1, factor 1 and
                            ' unscheduled, the same pair used for unassigned systems below.
                            tbdThermostat.GetProfile(eThermostatProfile.eHTC).type = 1
                            tbdThermostat.GetProfile(eThermostatProfile.eHTC).value = 150 'as fahrenheit for IDF
                            tbdThermostat.GetProfile(eThermostatProfile.eHTC).factor = 1
                            tbdThermostat.GetProfile(eThermostatProfile.eHTC).schedule = Nothing

                            tbdThermostat.GetProfile(eThermostatProfile.eCTC).type = 1
                            tbdThermostat.GetProfile(eThermostatProfile.eCTC).value = -50 'as fahrenheit for IDF
                            tbdThermostat.GetProfile(eThermostatProfile.eCTC).factor = 1
                            tbdThermostat.GetProfile(eThermostatProfile.eCTC).schedule = Nothing

                        Case tpdxEnums.SystemType.sysUnassigned

                            'Heating values are set to 150oF (65oC) which is a value sufficient to keep the domestic system within the model, but is outside the likely temperature range for the space in which it is located. Therefore, under normal modelling conditions, it is expected to function as though it were an unconditioned space through providing a complete thermal barrier resulting from zero natural ventilation.

                            tbdThermostat.GetProfile(eThermostatProfile.eHTC).type = 1
                            tbdThermostat.GetProfile(eThermostatProfile.eHTC).value = 150 'as fahrenheit for IDF
                            tbdThermostat.GetProfile(eThermostatProfile.eHTC).factor = 1
                            tbdThermostat.GetProfile(eThermostatProfile.eHTC).schedule = Nothing

                            tbdThermostat.GetProfile(eThermostatProfile.eCTC).type = 1
                            tbdThermostat.GetProfile(eThermostatProfile.eCTC).value = -50 'as fahrenheit for IDF
                            tbdThermostat.GetProfile(eThermostatProfile.eCTC).factor = 1
                            tbdThermostat.GetProfile(eThermostatProfile.eCTC).schedule = Nothing

                            ' Both flags False is the same call used for extract-only systems and
                            ' for mechanical ventilation without demand control.
                            SetVentilationFunction(tbdIC, False, False)

                        Case tpdxEnums.SystemType.sysMechVent

                            ' On-Site Update - 13/10/2017
                            tbdThermostat.GetProfile(eThermostatProfile.eHTC).type = 1
                            ' Mechanical ventilation gets the same fixed heating value of 150 as
                            ' the extract-only and supply cases.
                            tbdThermostat.GetProfile(eThermostatProfile.eHTC).value = 150 'as fahrenheit for IDF
                            tbdThermostat.GetProfile(eThermostatProfile.eHTC).factor = 1
                            tbdThermostat.GetProfile(eThermostatProfile.eHTC).schedule = Nothing

                            ' On-Site Update - 06/10/2017
                            ' Demand control is governed by the regs object
                            Dim tpdxSystem As BRUKL_System = tpdxZone.System.RegsObject
                            ' System is not Nothing here, because a missing system leaves
                            ' mySysType at -1. A gas sensor sets only the second flag, and any
                            ' demand control type other than these two leaves the ventilation
                            ' function as it was.
                            If tpdxSystem.DemandControlType.Type = DemandControlType.None Then
                                SetVentilationFunction(tbdIC, False, False)
                            ElseIf tpdxSystem.DemandControlType.Type = DemandControlType.ControlGasSensor Then
                                SetVentilationFunction(tbdIC, False, True)
                            End If

                        ' The heating profile is rewritten to 27 while any value already at 150 is
                        ' kept, so an existing 150 setting survives this change.
                        Case tpdxEnums.SystemType.OpenableWindows

                            ' On-Site Update - 12/10/2017
                            If tbdThermostat.GetProfile(eThermostatProfile.eHTC).type = ProfileTypes.ticYearlyProfile Then
                                ' Indexes 1 to 8760 give one value per hour of a 365-day year, and
                                ' index 0 is never touched. Example: hourly values 21, 150, 18
                                ' become 27, 150, 27.
                                For Hr As Integer = 1 To 8760
                                    If tbdThermostat.GetProfile(eThermostatProfile.eHTC).yearlyValues(Hr) <> 150 Then tbdThermostat.GetProfile(eThermostatProfile.eHTC).yearlyValues(Hr) = 27
                                Next
                            Else
                                ' A profile that is not yearly becomes a type 1 value of 27, so
                                ' any previous hourly data is no longer used.
                                tbdThermostat.GetProfile(eThermostatProfile.eHTC).type = 1
                                tbdThermostat.GetProfile(eThermostatProfile.eHTC).value = 27
                            End If

                            ' Factor and schedule are cleared in both branches so the 27 is
                            ' applied unscaled.
                            tbdThermostat.GetProfile(eThermostatProfile.eHTC).factor = 1
                            tbdThermostat.GetProfile(eThermostatProfile.eHTC).schedule = Nothing

                        Case tpdxEnums.SystemType.sysExtractOnly

                            ' On-Site Update - 13/10/2017
                            tbdThermostat.GetProfile(eThermostatProfile.eHTC).type = 1
                            ' Extract-only systems get the fixed heating value and the ventilation
                            ' call with both flags False, whatever their demand control type.
                            tbdThermostat.GetProfile(eThermostatProfile.eHTC).value = 150 'as fahrenheit for IDF
                            tbdThermostat.GetProfile(eThermostatProfile.eHTC).factor = 1
                            tbdThermostat.GetProfile(eThermostatProfile.eHTC).schedule = Nothing

                            ' On-Site Update - 06/10/2017
                            SetVentilationFunction(tbdIC, False, False)

                        ' These three types change only the heating profile. Cooling, gains and
                        ' ventilation keep their values, and any system type not listed in this
                        ' Select changes nothing.
                        Case tpdxEnums.SystemType.Supply, _
                            tpdxEnums.SystemType.Combined, _
                            tpdxEnums.SystemType.sysChilledCeilingChilledBeam

                            ' On-Site Update - 12/10/2017
                            tbdThermostat.GetProfile(eThermostatProfile.eHTC).type = 1
                            tbdThermostat.GetProfile(eThermostatProfile.eHTC).value = 150 'as fahrenheit for IDF
                            tbdThermostat.GetProfile(eThermostatProfile.eHTC).factor = 1
                            tbdThermostat.GetProfile(eThermostatProfile.eHTC).schedule = Nothing

                    End Select

                End If

            End If

            N += 1

        Loop

    End Sub

    ''' <summary>
    ''' Visits every zone by index and skips zones whose facadeLength is -1 or whose
    ''' fixedConvectionCoefficient is -4. It sums exposed and ground surfaces into three totals
    ''' weighted by system multiplicity, then rounds the totals and writes them into the SourceSet
    ''' fields chosen by buildType.
    ''' </summary>
    Public Sub CalcBuildingAlpha(ByVal tbdBuilding As TBD.Building, ByVal buildType As BuildFileType, ByVal mySourceSet As SourceSet)

        'Exposed External Wall Alpha

        'Tests to be applied to zones:
        '	isUnderground = false
        '	             or  unconditioned = false and fixedConvectionCoefficient = -4

        'Include External walls (external surfaces facing an external zone with facadeLength = -1)
        'Include Ground floor slabs (external surfaces facing the ground)
        'Ignore Party walls (internal surfaces facing another zone and link surfaces)

        Dim n As Integer = 1
        ' aWallArea sums internalArea, aSurfaceArea sums area, and aSurfaceUA sums area times the
        ' chosen U-value, all multiplied by the zone multiplicity n.
        Dim aWallArea As Single = 0
        Dim aSurfaceArea As Single = 0
        Dim aSurfaceUA As Single = 0

        ' Holds the late-bound array from GetUValue. It is read only by position, and which index
        ' is used depends on surface type, tilt and transparency.
        Dim U As Object

        Dim tbdZone As TBD.zone
        Dim tbdZoneSurface As TBD.zoneSurface
        Dim tbdBuildingElement As TBD.buildingElement
        Dim tbdConstruction As TBD.Construction
        Dim testSF As TBD.zoneSurface
        Dim testBEG As Boolean


        Dim bn As Integer = 0
        tbdZone = tbdBuilding.GetZone(bn)
        Do While Not tbdZone Is Nothing

            ' n is reset for each zone and stays 1 when the zone has no TPDx match or no system,
            ' so it never carries over from the previous zone.
            n = 1
            Dim tpdxZone As TPDx.Zone = TPDxSource.ZoneByGUID(tbdZone.GUID)
            If Not tpdxZone Is Nothing Then
                If Not tpdxZone.System Is Nothing Then
                    n = tpdxZone.System.Multiplicity
                Else
                    n = 1
                End If
            End If

            ' Both tests must pass, so a zone is left out when either facadeLength is -1 or
            ' fixedConvectionCoefficient is -4.
            If tbdZone.facadeLength <> -1 And tbdZone.fixedConvectionCoefficient <> -4 Then

                Dim sn As Integer = 0
                tbdZoneSurface = tbdZone.GetSurface(sn)
                Do While Not tbdZoneSurface Is Nothing

                    testBEG = False

                    'test for ext wall facing internal surface (in invisible air gap)
                    testSF = tbdZoneSurface.linkSurface 'internal surface test facing external in invisible air gap
                    ' A surface whose link surface belongs to a zone with facadeLength -1 is
                    ' counted as exposed, even when its own type is not tbdExposed.
                    If Not testSF Is Nothing Then
                        If tbdZoneSurface.linkSurface.zone.facadeLength = -1 Then
                            testBEG = True
                        End If
                    End If

                    'test for intentional eternal surface OR internal surface facing external
                    If tbdZoneSurface.type = TBD.SurfaceType.tbdExposed Or testBEG Then

                        tbdBuildingElement = tbdZoneSurface.buildingElement

                        ' Ghost elements add nothing to any total.
                        If Not tbdBuildingElement.ghost Then

                            tbdConstruction = tbdBuildingElement.GetConstruction
                            U = tbdConstruction.GetUValue

                            ' Example: a surface of area 12 and internal area 11 in a zone with
                            ' multiplicity 3 adds 33 to aWallArea and 36 to aSurfaceArea.
                            aWallArea += tbdZoneSurface.internalArea * n
                            aSurfaceArea += tbdZoneSurface.area * n

                            ' Surfaces at 70 degrees or steeper use U(1) when transparent, flatter
                            ' transparent ones use U(2), and opaque ones always use U(7). Example:
                            ' 10 m² of glazing at 90 degrees with U(1) = 1.6 and n = 2 adds 32
                            ' W/K.
                            If tbdZoneSurface.inclination >= 70 Then
                                If tbdConstruction.type = TBD.ConstructionTypes.tcdTransparentConstruction Then
                                    aSurfaceUA += tbdZoneSurface.area * U(1) * n
                                Else
                                    aSurfaceUA += tbdZoneSurface.area * U(7) * n
                                End If
                            Else
                                If tbdConstruction.type = TBD.ConstructionTypes.tcdTransparentConstruction Then
                                    aSurfaceUA += tbdZoneSurface.area * U(2) * n
                                Else
                                    aSurfaceUA += tbdZoneSurface.area * U(7) * n
                                End If
                            End If

                        End If

                    'test for intentional ground or air surface
                    'internal surface facing ground test not available
                    ElseIf tbdZoneSurface.type = TBD.SurfaceType.tbdGround Then

                        ' Ground surfaces are checked only by their own type, so a ground contact
                        ' reached through a link surface is not detected here.
                        tbdBuildingElement = tbdZoneSurface.buildingElement

                        ' A ghost value of -1, which is True as an integer, excludes the element
                        ' here as in the exposed branch.
                        If tbdBuildingElement.ghost <> -1 Then

                            tbdConstruction = tbdBuildingElement.GetConstruction
                            U = tbdConstruction.GetUValue

                            aWallArea += tbdZoneSurface.internalArea * n
                            aSurfaceArea += tbdZoneSurface.area * n

                            ' Ground surfaces do not use the inclination test: transparent ones
                            ' use U(3) and opaque ones U(7).
                            If tbdConstruction.type = TBD.ConstructionTypes.tcdTransparentConstruction Then
                                aSurfaceUA += tbdZoneSurface.area * U(3) * n
                            Else
                                aSurfaceUA += tbdZoneSurface.area * U(7) * n
                            End If

                        End If

                    End If

                    ' GetSurface is asked for the next index, and the loop ends when it returns
                    ' Nothing.
                    sn += 1
                    tbdZoneSurface = tbdZone.GetSurface(sn)
                Loop

            End If

            bn += 1
            tbdZone = tbdBuilding.GetZone(bn)

        Loop

        ' Capping aWallArea at aSurfaceArea keeps the difference used in alpha from going below
        ' zero, so alpha is never negative.
        If aWallArea > aSurfaceArea Then aWallArea = aSurfaceArea

        ' Each build type writes its own four fields. Any other buildType value computes the
        ' totals but stores nothing.
        Select Case buildType

            Case BuildFileType.Design

                mySourceSet.ActualAreaExt = Round(aSurfaceArea, 0)
                mySourceSet.ActualWPerK = Round(aSurfaceUA, 0)
                ' Both operands are Single, so an area of zero gives Infinity or NaN here instead
                ' of raising an exception.
                mySourceSet.ActualWPerM2K = Round(aSurfaceUA / aSurfaceArea, 2)

                ' Alpha is twice the gross-minus-internal area over internal area, as a
                ' percentage, then scaled by 1.15 and rounded after each step. Example: area 1100
                ' and internal 1000 give 2 × 100 / 1000 × 100 = 20, then 23.
                mySourceSet.ActualAlpha = Round(2 * ((aSurfaceArea - aWallArea) / aWallArea) * 100, 2)
                mySourceSet.ActualAlpha = Round(mySourceSet.ActualAlpha * 1.15, 2) 'fudge factor

            Case BuildFileType.Notional

                ' Notional totals use the same formulas as the design case.
                mySourceSet.NotionalAreaExt = Round(aSurfaceArea, 0)
                mySourceSet.NotionalWPerK = Round(aSurfaceUA, 0)
                mySourceSet.NotionalWPerM2K = Round(aSurfaceUA / aSurfaceArea, 2)

                mySourceSet.NotionalAlpha = Round(2 * ((aSurfaceArea - aWallArea) / aWallArea) * 100, 2)
                mySourceSet.NotionalAlpha = Round(mySourceSet.NotionalAlpha * 1.15, 2) 'fudge factor

            Case BuildFileType.Reference

                ' Reference totals use the same formulas as the design case.
                mySourceSet.ReferenceAreaExt = Round(aSurfaceArea, 0)
                mySourceSet.ReferenceWPerK = Round(aSurfaceUA, 0)
                mySourceSet.ReferenceWPerM2K = Round(aSurfaceUA / aSurfaceArea, 2)

                mySourceSet.ReferenceAlpha = Round(2 * ((aSurfaceArea - aWallArea) / aWallArea) * 100, 2)
                mySourceSet.ReferenceAlpha = Round(mySourceSet.ReferenceAlpha * 1.15, 2) 'fudge factor

        End Select


    End Sub

    ''' <summary>
    ''' For each internal condition, keeps one representative zone for each distinct pair of system
    ''' type and demand control type. The first pair stays on the original condition. For each
    ''' further pair, a new condition is added and renamed, and the matching zones are moved onto it
    ''' from the original.
    ''' </summary>
    Private Sub ICBySystemType(ByVal tbdBuilding As TBD.Building, ByVal mySourceSet As UKBRData.SourceSet, ByVal bgw As BackgroundWorker)

        ' ReportLine records the stage reached and is the only detail passed out when anything in
        ' the Try fails.
        Dim ReportLine As Integer = 2009

        Try

            Dim N As Integer = 0

            Do While Not tbdBuilding.GetIC(N) Is Nothing

                Dim tbdIC As TBD.InternalCondition = tbdBuilding.GetIC(N)
                Dim tbdZone As TBD.zone
                Dim tbdNewIC As TBD.InternalCondition
                ' coll is rebuilt for every condition, and its index i gives the group number used
                ' in the name of a split condition.
                Dim coll As New System.Collections.ObjectModel.Collection(Of CombinedZone)
                Dim Z As CombinedZone
                Dim i As Integer

                Dim t As Integer = 0
                ' Zone indexes are counted from 0 until GetZone returns Nothing, and t advances on
                ' both branches, so this pass only reads and never reassigns.
                Do While Not tbdIC.GetZone(t) Is Nothing

                    ReportLine = 2009

                    'set tbdZone here
                    tbdZone = tbdIC.GetZone(t)

                    'check smallest zone size...
                    If Not ZoneOKToImport(tbdZone) Then
                        ' Zones rejected by ZoneOKToImport are not grouped, so they stay on the
                        ' original condition.
                        t += 1
                    Else

                        Z = New CombinedZone
                        Z.tpdxZone = TPDxSourceField.ZoneByGUID(tbdZone.GUID)
                        Z.ukbrdataZone = mySourceSet.ZoneByGUID(tbdZone.GUID)

                        'check zone parameters match that expected from tpd file
                        If Z.tpdxZone Is Nothing Or Z.ukbrdataZone Is Nothing Then
                            ' A zone missing from TPDxSourceField or the SourceSet shows a message
                            ' and throws. The Catch then stops work on all remaining conditions,
                            ' while splits already made stay in place.
                            MsgBox("Zone Name '" & tbdZone.name & "' assigned to Internal Condition '" & _
                                    tbdIC.name & "' not found in zones list.", , "Error")
                            Throw New Exception
                        End If

                        ReportLine = 2010

                        'is the zone system type already present in the expanded ic collection?
                        Dim flg As Boolean = False
                        For i = 0 To coll.Count - 1

                            ' -1 stands for no system or no regs object. All zones without a
                            ' system group together, and so do zones whose system has no regs
                            ' object, as long as the system types match.
                            Dim ICType1 As tpdxEnums.SystemType = -1
                            Dim ICType2 As tpdxEnums.SystemType = -1
                            Dim ICDCType1 As DemandControlType = -1
                            Dim ICDCType2 As DemandControlType = -1

                            If Not coll(i).tpdxZone.System Is Nothing Then

                                ICType1 = coll(i).tpdxZone.System.Type

                                If Not coll(i).tpdxZone.System.RegsObject Is Nothing Then
                                    ICDCType1 = CType(coll(i).tpdxZone.System.RegsObject, BRUKL_System).DemandControlType.Type
                                End If

                            End If

                            If Not Z.tpdxZone.System Is Nothing Then

                                ICType2 = Z.tpdxZone.System.Type

                                If Not Z.tpdxZone.System.RegsObject Is Nothing Then
                                    ICDCType2 = CType(Z.tpdxZone.System.RegsObject, BRUKL_System).DemandControlType.Type
                                End If

                            End If

                            ' The zone joins an existing group only if both values match. Example:
                            ' zones A (MechVent, None), B (MechVent, ControlGasSensor) and C
                            ' (MechVent, None) leave A and B in coll, so B later moves to group 1.
                            If ICType1 = ICType2 And ICDCType1 = ICDCType2 Then
                                flg = True
                                Exit For
                            End If
                        Next

                        ' Only the first zone seen with each pair is stored, so coll order follows
                        ' zone order and group 0 is the pair of the first importable zone.
                        If flg = False Then coll.Add(Z)

                        t += 1

                    End If

                Loop

                ReportLine = 2010

                'rebuild _ics
                For i = 0 To coll.Count - 1

                    ' Group 0 needs no new condition: once every other group has moved out, its
                    ' zones are the only importable ones left on tbdIC.
                    If i = 0 Then
                        '... just reassign
                    Else
                        ' The new condition is added from tbdIC, and its name gets "_st_", the
                        ' condition index and the group index. Example: condition 3, group 2
                        ' appends "_st_3-2".
                        tbdNewIC = tbdBuilding.AddIC(tbdIC)
                        tbdNewIC.name = tbdNewIC.name & "_st_" & N & "-" & i

                        ' The zone list of tbdIC is scanned again from the start for each group,
                        ' because earlier groups have already removed zones from it.
                        t = 0

                        ' t is not advanced after a zone is moved. The loop depends on the zone
                        ' leaving tbdIC, so that the next zone takes index t and the scan ends.
                        Do While Not tbdIC.GetZone(t) Is Nothing
                            'set tbdZone here
                            tbdZone = tbdIC.GetZone(t)

                            'check smallest zone size...
                            If Not ZoneOKToImport(tbdZone) Then
                                t += 1
                            Else

                                Z = New CombinedZone
                                Z.tpdxZone = TPDxSourceField.ZoneByGUID(tbdZone.GUID)
                                Z.ukbrdataZone = mySourceSet.ZoneByGUID(tbdZone.GUID)

                                'check zone parameters match that expected from tpd file
                                If Z.tpdxZone Is Nothing Or Z.ukbrdataZone Is Nothing Then
                                    MsgBox("Zone Name '" & tbdZone.name & "' assigned to Internal Condition '" & _
                                            tbdIC.name & "' not found in zones list.", , "Error")
                                    ' ReportLine is set back to 2009 so a failure here reports the
                                    ' same stage as the same error in the grouping pass.
                                    ReportLine = 2009
                                    Throw New Exception
                                End If

                                ' The key is worked out exactly as in the grouping pass, so each
                                ' zone lands in the group it matched there.
                                Dim ICType1 As tpdxEnums.SystemType = -1
                                Dim ICType2 As tpdxEnums.SystemType = -1
                                Dim ICDCType1 As DemandControlType = -1
                                Dim ICDCType2 As DemandControlType = -1

                                If Not coll(i).tpdxZone.System Is Nothing Then

                                    ICType1 = coll(i).tpdxZone.System.Type

                                    If Not coll(i).tpdxZone.System.RegsObject Is Nothing Then
                                        ICDCType1 = CType(coll(i).tpdxZone.System.RegsObject, BRUKL_System).DemandControlType.Type
                                    End If

                                End If

                                If Not Z.tpdxZone.System Is Nothing Then

                                    ICType2 = Z.tpdxZone.System.Type

                                    If Not Z.tpdxZone.System.RegsObject Is Nothing Then
                                        ICDCType2 = CType(Z.tpdxZone.System.RegsObject, BRUKL_System).DemandControlType.Type
                                    End If

                                End If

                                If ICType1 = ICType2 And ICDCType1 = ICDCType2 Then
                                    ' Assigning the new condition and then unassigning the old one
                                    ' moves the zone instead of leaving it on both.
                                    tbdZone.AssignIC(tbdNewIC, True)
                                    tbdZone.AssignIC(tbdIC, False)
                                Else
                                    t += 1
                                End If
                            End If
                        Loop

                    End If

                Next

                N += 1

            Loop

        Catch ex As Exception

            ' The exception is swallowed. The only trace is a progress report of -10 carrying
            ' ReportLine, and the caller carries on as if the method had returned.
            bgw.ReportProgress(-10, ReportLine)

        End Try

    End Sub

    ''' <summary>
    ''' Follows the same two-pass split as ICBySystemType, but groups zones by the lighting and
    ''' daylight settings of their SourceSet zone, not their TPDx system. Split conditions get
    ''' "_ds_" in their name, and any failure is reported as -10 with the stage code in ReportLine.
    ''' </summary>
    Private Sub ICByDaylightStrategy(ByVal tbdBuilding As TBD.Building, ByVal mySourceSet As UKBRData.SourceSet, ByVal bgw As BackgroundWorker)

        Dim ReportLine As Integer = 2011

        Try

            Dim N As Integer = 0

            Do While Not tbdBuilding.GetIC(N) Is Nothing

                Dim tbdIC As TBD.InternalCondition = tbdBuilding.GetIC(N)
                Dim tbdZone As TBD.zone
                Dim tbdNewIC As TBD.InternalCondition
                ' Here coll holds the SourceSet zones themselves, since only SourceSet data is
                ' compared.
                Dim coll As New System.Collections.ObjectModel.Collection(Of Zone)
                Dim Z As Zone
                Dim i As Integer

                Dim t As Integer = 0
                Do While Not tbdIC.GetZone(t) Is Nothing

                    ReportLine = 2011

                    'set tbdZone here
                    tbdZone = tbdIC.GetZone(t)

                    'check smallest zone size...
                    If Not ZoneOKToImport(tbdZone) Then
                        t += 1
                    Else

                        ' Only the SourceSet is searched here. A zone missing only from the TPDx
                        ' source is not an error in this method.
                        Z = mySourceSet.ZoneByGUID(tbdZone.GUID)
                        'check zone parameters match that expected from tpd file
                        If Z Is Nothing Then
                            MsgBox("Zone Name '" & tbdZone.name & "' assigned to Internal Condition '" & _
                                    tbdIC.name & "' not found in generator zones list.", , "Error")
                            Throw New Exception
                        End If

                        ReportLine = 2012

                        'is the zone daylight strategy already present in the expanded ic collection?
                        Dim flg As Boolean = False
                        For i = 0 To coll.Count - 1

                            ' The fields compared depend on the daylight control of the stored
                            ' zone. A stored zone whose control is none of the listed cases never
                            ' matches, so every later zone is added to coll as a new group.
                            Select Case coll(i).DaylightControl

                                Case DaylightControlType.None

                                    ' With no daylight control, zones that differ only in fields
                                    ' this case leaves out, such as MinimumPercentage or
                                    ' AreaCutOff, still share one condition.
                                    If coll(i).APD = Z.APD And _
                                        coll(i).DaylightControl = Z.DaylightControl And _
                                        coll(i).bEfficacyLightingFunc = Z.bEfficacyLightingFunc And _
                                        Functions.LightingEfficacyEfficiencyLookup(coll(i)) = Functions.LightingEfficacyEfficiencyLookup(Z) And _
                                        coll(i).DisplayLightingATS = Z.DisplayLightingATS And _
                                        coll(i).DisplayLightingLampEfficacy = Z.DisplayLightingLampEfficacy And _
                                        coll(i).TargetIlluminance = Z.TargetIlluminance Then
                                        flg = True
                                        Exit For
                                    End If

                                Case DaylightControlType.Manual

                                    ' Manual control adds MinimumPercentage and AreaCutOff to the
                                    ' fields that must match.
                                    If coll(i).APD = Z.APD And _
                                        coll(i).DaylightControl = Z.DaylightControl And _
                                        coll(i).bEfficacyLightingFunc = Z.bEfficacyLightingFunc And _
                                        Functions.LightingEfficacyEfficiencyLookup(coll(i)) = Functions.LightingEfficacyEfficiencyLookup(Z) And _
                                        coll(i).MinimumPercentage = Z.MinimumPercentage And _
                                        coll(i).AreaCutOff = Z.AreaCutOff And _
                                        coll(i).DisplayLightingATS = Z.DisplayLightingATS And _
                                        coll(i).DisplayLightingLampEfficacy = Z.DisplayLightingLampEfficacy And _
                                        coll(i).TargetIlluminance = Z.TargetIlluminance Then
                                        flg = True
                                        Exit For
                                    End If

                                Case DaylightControlType.PhotocellOnOff, _
                                    DaylightControlType.PhotocellDimming

                                    ' Both photocell types add minimum percentage, minimum
                                    ' illuminance, parasitic power and the timer clock flag.
                                    ' DaylightControl is compared too, so on/off and dimming zones
                                    ' never share a group.
                                    If coll(i).APD = Z.APD And _
                                        coll(i).DaylightControl = Z.DaylightControl And _
                                        coll(i).bEfficacyLightingFunc = Z.bEfficacyLightingFunc And _
                                        Functions.LightingEfficacyEfficiencyLookup(coll(i)) = Functions.LightingEfficacyEfficiencyLookup(Z) And _
                                        coll(i).MinimumPercentage = Z.MinimumPercentage And _
                                        coll(i).MinIlluminance = Z.MinIlluminance And _
                                        coll(i).ParasiticPower = Z.ParasiticPower And _
                                        coll(i).PhotocellOnTimerClock = Z.PhotocellOnTimerClock And _
                                        coll(i).DisplayLightingATS = Z.DisplayLightingATS And _
                                        coll(i).DisplayLightingLampEfficacy = Z.DisplayLightingLampEfficacy And _
                                        coll(i).TargetIlluminance = Z.TargetIlluminance Then
                                        flg = True
                                        Exit For
                                    End If

                            End Select

                        Next

                        ' As in ICBySystemType, the first zone of each distinct setting becomes
                        ' the representative that later zones are compared against.
                        If flg = False Then coll.Add(Z)

                        t += 1

                    End If

                Loop

                'rebuild _ics
                For i = 0 To coll.Count - 1

                    ' Group 0 stays on the original condition, and only groups 1 and up get a new
                    ' one.
                    If i = 0 Then
                        '... just reassign
                    Else
                        tbdNewIC = tbdBuilding.AddIC(tbdIC)
                        ' Example: group 1 of condition 0 appends "_ds_0-1" to the name of the
                        ' added condition.
                        tbdNewIC.name = tbdNewIC.name & "_ds_" & N & "-" & i

                        t = 0

                        Do While Not tbdIC.GetZone(t) Is Nothing

                            ' The same stage code 2013 is set for every zone of this rebuild pass.
                            ReportLine = 2013

                            'set tbdZone here
                            tbdZone = tbdIC.GetZone(t)

                            'check smallest zone size...
                            If Not ZoneOKToImport(tbdZone) Then
                                t += 1
                            Else

                                ' The zone is looked up again because Z still holds the last zone
                                ' from the grouping pass.
                                Z = mySourceSet.ZoneByGUID(tbdZone.GUID)

                                'check zone parameters match that expected from tpd file
                                If Z Is Nothing Then
                                    MsgBox("Zone Name '" & tbdZone.name & "' assigned to Internal Condition '" & _
                                            tbdIC.name & "' not found in generator zones list.", , "Error")
                                    t += 1
                                    Throw New Exception
                                End If

                                ReportLine = 2014

                                'is the zone daylight strategy already present in the expanded ic collection?
                                Dim flg As Boolean = False
                                ' This repeats the comparison from the grouping pass against
                                ' coll(i) only, so each zone moves to the group whose settings it
                                ' matched there.
                                Select Case coll(i).DaylightControl

                                    Case DaylightControlType.None

                                        If coll(i).APD = Z.APD And _
                                            coll(i).DaylightControl = Z.DaylightControl And _
                                            coll(i).bEfficacyLightingFunc = Z.bEfficacyLightingFunc And _
                                            Functions.LightingEfficacyEfficiencyLookup(coll(i)) = Functions.LightingEfficacyEfficiencyLookup(Z) And _
                                            coll(i).DisplayLightingATS = Z.DisplayLightingATS And _
                                            coll(i).DisplayLightingLampEfficacy = Z.DisplayLightingLampEfficacy And _
                                            coll(i).TargetIlluminance = Z.TargetIlluminance Then
                                            flg = True
                                        End If

                                    Case DaylightControlType.Manual

                                        If coll(i).APD = Z.APD And _
                                            coll(i).DaylightControl = Z.DaylightControl And _
                                            coll(i).bEfficacyLightingFunc = Z.bEfficacyLightingFunc And _
                                            Functions.LightingEfficacyEfficiencyLookup(coll(i)) = Functions.LightingEfficacyEfficiencyLookup(Z) And _
                                            coll(i).MinimumPercentage = Z.MinimumPercentage And _
                                            coll(i).AreaCutOff = Z.AreaCutOff And _
                                            coll(i).DisplayLightingATS = Z.DisplayLightingATS And _
                                            coll(i).DisplayLightingLampEfficacy = Z.DisplayLightingLampEfficacy And _
                                            coll(i).TargetIlluminance = Z.TargetIlluminance Then
                                            flg = True
                                        End If

                                    Case DaylightControlType.PhotocellOnOff, _
                                        DaylightControlType.PhotocellDimming

                                        If coll(i).APD = Z.APD And _
                                            coll(i).DaylightControl = Z.DaylightControl And _
                                            coll(i).bEfficacyLightingFunc = Z.bEfficacyLightingFunc And _
                                            Functions.LightingEfficacyEfficiencyLookup(coll(i)) = Functions.LightingEfficacyEfficiencyLookup(Z) And _
                                            coll(i).MinimumPercentage = Z.MinimumPercentage And _
                                            coll(i).MinIlluminance = Z.MinIlluminance And _
                                            coll(i).ParasiticPower = Z.ParasiticPower And _
                                            coll(i).PhotocellOnTimerClock = Z.PhotocellOnTimerClock And _
                                            coll(i).DisplayLightingATS = Z.DisplayLightingATS And _
                                            coll(i).DisplayLightingLampEfficacy = Z.DisplayLightingLampEfficacy And _
                                            coll(i).TargetIlluminance = Z.TargetIlluminance Then
                                            flg = True
                                        End If

                                End Select

                                ' On a match the zone moves from tbdIC to the new condition and t
                                ' stays put, because the next zone now sits at index t. Otherwise
                                ' t advances past the zone.
                                If flg Then
                                    tbdZone.AssignIC(tbdNewIC, True)
                                    tbdZone.AssignIC(tbdIC, False)
                                Else
                                    t += 1
                                End If

                            End If

                        Loop

                    End If

                Next

                'clear _ic
                coll = Nothing

                ' The outer index advances only after all groups of this condition are handled.
                N += 1

            Loop

        Catch ex As Exception

            ' As in ICBySystemType, the exception is swallowed and only -10 with the last stage
            ' code in ReportLine reaches the BackgroundWorker.
            bgw.ReportProgress(-10, ReportLine)

        End Try

    End Sub

End Class
