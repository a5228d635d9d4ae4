' Imports zones and zone groups from a TBD building file into lighting zone objects, then writes
' baseline lighting back into a TBD file. LoadSourceData must run first, because it fills Zones
' keyed by GUID and SetBaselineLighting looks up each TBD zone by that GUID. SetBaselineLighting
' groups zones by their internal conditions and adds one internal condition per group.
' AdjustICLighting then rescales that condition's lighting gain profile to a target power density.
' Method chooses building-area or space-by-space grouping, bProRata chooses scaling or flat
' replacement, and the regulation year reaches the space-type path through Project.globalRegYear.
Imports System.Collections.ObjectModel
Imports EDSL.Controls

Public Class WzdLighting
    Property SourceTBD As FileDetails
    Property Project As Project
    Property Building As New LightingBuilding
    ReadOnly Property Zones As New List(Of LightingZone)
    ReadOnly Property ZoneGroups As New List(Of LightingZoneGroup)
    Property Method As LightingMethod = LightingMethod.BuildingAreaMethod
    ''' <summary>
    ''' When True, AdjustICLighting scales each positive gain value so the profile peak equals the
    ''' target density; when False, it overwrites each positive value with the target.
    ''' </summary>
    Property bProRata As Boolean = True

    ''' <summary>
    ''' The backing field starts at reg2007 without setting Project.globalRegYear, so the two agree
    ''' only after the setter has run once.
    ''' </summary>
    Private _RegYear As regYear = regYear.reg2007
    Property RegYear As regYear
        Get
            Return _RegYear
        End Get
        Set(value As regYear)
            ' Copied to the shared Project value because AdjustICLightingBySpaceType reads the
            ' year from there, not from this instance.
            NPOData.Project.globalRegYear = value
            _RegYear = value
        End Set
    End Property

    ''' <summary>
    ''' Stays at MinValue until a LoadSourceData call reaches its end.
    ''' </summary>
    Public importTime As DateTime = DateTime.MinValue

    Dim rm As Resources.ResourceManager = My.Resources.ResourceManager

    ''' <summary>
    ''' Brings Zones into line with the zones in the TBD file and rebuilds ZoneGroups, reporting
    ''' progress text through bgw. It returns False without touching Zones when the file can't be
    ''' opened read-only, but by then SourceTBD has already been replaced and ZoneGroups already
    ''' emptied.
    ''' </summary>
    Function LoadSourceData(_file As FileDetails, bgw As System.ComponentModel.BackgroundWorker) As Boolean

        bgw.ReportProgress(0, rm.GetString("LBL_OpeningBuildingDesignerFile"))
        SourceTBD = _file

        ZoneGroups.Clear()

        If FileAccess.TryOpenFileReadOnly(SourceTBD.FilePath, False) = False Then
            MsgBox(rm.GetString("STR_CouldNotAccessSourceTBDFile"))
            Return False
        End If


        Dim thisTBD As New TBD.TBDDocument
        thisTBD.openReadOnly(SourceTBD.FilePath)

        Dim thisBuilding = thisTBD.Building

        bgw.ReportProgress(0, rm.GetString("LBL_ImportingZonesDotDotDot"))
        ' Existing zones are keyed by GUID, so a re-import updates matches in place and keeps any
        ' field it does not reassign; duplicate GUIDs in Zones make ToDictionary throw.
        Dim curZones As Dictionary(Of String, LightingZone) = Zones.ToDictionary(Of String)(Function(x) x.GUID)
        Dim masterZoneGuids As New List(Of String)

        Dim i As Integer = 0
        ' GetZone is walked by index until it returns Nothing, which marks the end of the
        ' building's zone list.
        Dim curzone = thisBuilding.GetZone(i)
        Do Until curzone Is Nothing
            masterZoneGuids.Add(curzone.GUID)
            If curZones.ContainsKey(curzone.GUID) = True Then
                curZones(curzone.GUID).Name = curzone.name
                ' Group membership is cleared here because the group loop below rebuilds it from
                ' the file.
                curZones(curzone.GUID).ParentGroups.Clear()
                curZones(curzone.GUID).SpaceType.Area = curzone.floorArea
                curZones(curzone.GUID).SpaceType.Perimeter = FindPerimeterFromZone(curzone, False, 0.05F)
            Else
                Dim nz As New LightingZone
                nz.Name = curzone.name
                nz.GUID = curzone.GUID
                ' Only new zones get the default cavity height of 1.5; matched zones keep their
                ' current value.
                nz.SpaceType.RoomCavityHeight = 1.5
                nz.SpaceType.Area = curzone.floorArea
                nz.SpaceType.Perimeter = FindPerimeterFromZone(curzone, False, 0.05F)
                Zones.Add(nz)
                curZones.Add(nz.GUID, nz)
            End If
            i += 1
            curzone = thisBuilding.GetZone(i)
        Loop

        ' Removal goes through a second list because the loop runs over curZones. For example,
        ' with Zones holding A and B and the file holding B and C, A is removed, B is updated and
        ' C is added. curZones still holds A afterwards, but the group loop only looks up GUIDs
        ' read from the file.
        Dim zonesToRemove As New List(Of LightingZone)
        'remove zones no longer in the project
        For Each z In curZones
            If Not masterZoneGuids.Contains(z.Value.GUID) Then
                zonesToRemove.Add(z.Value)
            End If
        Next

        For Each z In zonesToRemove
            Zones.Remove(z)
        Next

        bgw.ReportProgress(0, rm.GetString("LBL_ImportingZoneGroupsDotDotDot"))
        ' Groups are rebuilt from scratch on each import, so ZoneGroups holds only the groups of
        ' the latest file.
        i = 0
        Dim curzonegroup = thisBuilding.GetZoneGroup(i)
        Do Until curzonegroup Is Nothing
            Dim nzg As New LightingZoneGroup
            nzg.Name = curzonegroup.name
            ZoneGroups.Add(nzg)
            Dim j As Integer = 0
            Dim curgroupzone = curzonegroup.GetZone(j)
            Do Until curgroupzone Is Nothing
                ' Each zone listed in a group must be one of the zones just read, since the
                ' dictionary indexer throws for an unknown GUID. The link is stored in both
                ' directions, on the zone and on the group.
                Dim cz As LightingZone = curZones(curgroupzone.GUID)
                cz.ParentGroups.Add(nzg)
                nzg.ChildZones.Add(cz)
                j += 1
                curgroupzone = curzonegroup.GetZone(j)
            Loop
            i += 1
            curzonegroup = thisBuilding.GetZoneGroup(i)
        Loop
        thisTBD.close()
        FileAccess.ClearCOMObject(thisTBD)

        importTime = DateTime.Now

        Return True
    End Function

    ''' <summary>
    ''' Edits the TBD file at _file in place. For each distinct pairing of a zone's internal
    ''' condition with the grouping key, it adds one internal condition, sets that condition's
    ''' lighting gain to the baseline density, and moves the grouped zones onto it. Zones are looked
    ''' up in Zones by GUID, so LoadSourceData should have run on the same building.
    ''' </summary>
    Sub SetBaselineLighting(_file As FileDetails)
        Select Case Method
            Case LightingMethod.BuildingAreaMethod
                ' The building-area key is the condition object plus Building.BuildingType.
                ' Because BuildingType is the same for every zone in one call, this yields one
                ' LightingItem per distinct condition among lighted zones.
                Dim curZones As Dictionary(Of String, LightingZone) = Zones.ToDictionary(Of String)(Function(x) x.GUID)
                Dim ICs As New Collection(Of LightingItem)
                '1. Determine unique combinations of building lighting selection and Internal Condition lighting values
                Dim thisTBD As New TBD.TBDDocument
                thisTBD.open(_file.FilePath)
                ' The Finally closes and releases the document even if a step throws, in which
                ' case save is skipped.
                Try
                Dim thisBuilding = thisTBD.Building
                Dim i As Integer = 0

                Dim curzone = thisBuilding.GetZone(i)
                Do Until curzone Is Nothing
                    Dim lz As LightingZone = curZones(curzone.GUID)
                    ' Zones whose LightedArea is False are skipped and keep their original
                    ' conditions.
                    If lz IsNot Nothing AndAlso lz.LightedArea Then
                        Dim j As Integer = 0
                        ' GetIC is indexed like GetZone and ends at Nothing.
                        Do Until curzone.GetIC(j) Is Nothing
                            Dim ic = curzone.GetIC(j)
                            Dim found As Boolean = False
                            For Each q In ICs
                                ' Conditions are compared by reference with Is, so zones share a
                                ' group only when they hold the same condition object. For
                                ' example, zones Z1 and Z2 both on condition X give one item with
                                ' two zones, while Z3 on condition Y gives a second item.
                                If q.tbdIC Is ic AndAlso CInt(q.buildingType) = CInt(Building.BuildingType) Then
                                    found = True
                                    q.tbdZoneCol.Add(curzone)
                                End If
                            Next
                            If Not found Then
                                Dim li As New LightingItem
                                li.tbdIC = ic
                                li.buildingType = CType(Building.BuildingType, BuildingType)
                                li.tbdZoneCol.Add(curzone)
                                ICs.Add(li)
                            End If
                            j += 1
                        Loop
                    End If
                    i += 1
                    curzone = thisBuilding.GetZone(i)
                Loop

                For Each lic In ICs
                    ' Each group gets its own condition built from the original, named with the
                    ' building type as a suffix, then rescaled. On each zone in the group,
                    ' AssignIC is called with True for the new condition and with False for the
                    ' original; zones outside the group are not touched.
                    Dim newIC = thisBuilding.AddIC(lic.tbdIC)
                    newIC.name &= " : " & LightingEnums.LightingBuildingTypeToString(lic.buildingType)
                    AdjustICLightingByBuildingType(newIC, lic.buildingType, RegYear)
                    For Each z In lic.tbdZoneCol
                        z.AssignIC(newIC, True)
                        z.AssignIC(lic.tbdIC, False)
                    Next
                Next

                thisTBD.save()
                Finally
                thisTBD.close()
                FileAccess.ClearCOMObject(thisTBD)
                End Try
                thisTBD = Nothing

            ' The space-by-space key is the condition object plus the zone's space type, compared
            ' with isEqual, and zones with no assigned space type are skipped. buildingType is
            ' fixed to Nonresidential and is not read again in this branch.
            Case LightingMethod.SpaceBySpaceMethod
                Dim curZones As Dictionary(Of String, LightingZone) = Zones.ToDictionary(Of String)(Function(x) x.GUID)
                Dim ICs As New Collection(Of LightingItem)
                '1. Determine unique combinations of building lighting selection and Internal Condition lighting values
                Dim thisTBD As New TBD.TBDDocument
                thisTBD.open(_file.FilePath)
                Try
                Dim thisBuilding = thisTBD.Building
                Dim i As Integer = 0

                Dim curzone = thisBuilding.GetZone(i)


                Do Until curzone Is Nothing
                    Dim lz As LightingZone = curZones(curzone.GUID)
                    If lz IsNot Nothing AndAlso lz.SpaceType.isAssigned Then
                        Dim j As Integer = 0
                        Do Until curzone.GetIC(j) Is Nothing
                            Dim ic = curzone.GetIC(j)
                            Dim found As Boolean = False
                            For Each q In ICs
                                If q.tbdIC Is ic AndAlso q.SpaceType.isEqual(q.SpaceType, lz.SpaceType) Then
                                    found = True
                                    q.tbdZoneCol.Add(curzone)
                                End If
                            Next
                            If Not found Then
                                Dim li As New LightingItem
                                li.tbdIC = ic
                                li.SpaceType = lz.SpaceType
                                li.buildingType = BuildingType.Nonresidential
                                li.tbdZoneCol.Add(curzone)
                                ICs.Add(li)
                            End If
                            j += 1
                        Loop
                    End If
                    i += 1
                    curzone = thisBuilding.GetZone(i)
                Loop

                For Each lic In ICs
                    Dim newIC = thisBuilding.AddIC(lic.tbdIC)
                    ' Both the name suffix and the target density come from the group's space
                    ' type.
                    newIC.name &= " : " & lic.SpaceType.ToString
                    AdjustICLightingBySpaceType(newIC, lic.SpaceType)
                    For Each z In lic.tbdZoneCol
                        z.AssignIC(newIC, True)
                        z.AssignIC(lic.tbdIC, False)
                    Next
                Next

                thisTBD.save()
                Finally
                thisTBD.close()
                FileAccess.ClearCOMObject(thisTBD)
                End Try
                thisTBD = Nothing
                ICs = Nothing
        End Select
    End Sub

    ''' <summary>
    ''' Picks the density table by the shared regulation year, and a year not listed leaves the
    ''' condition untouched. For 2016, the lookup gives a base density in Item2 and a percentage in
    ''' Item3, and OSFlag multiplies that percentage by 1.25. For example, Item2 = 10 and Item3 = 10
    ''' with OSFlag set give 10 × (1 − 0.10 × 1.25) = 8.75.
    ''' </summary>
    Sub AdjustICLightingBySpaceType(_ic As TBD.InternalCondition, _st As SpaceTypeWrapper)
        Select Case NPOData.Project.globalRegYear
            Case regYear.reg2007
                AdjustICLighting(_ic, LightingEnums.LightingSpaceTypeLPD(_st.spaceType2007))
            Case regYear.reg2010
                AdjustICLighting(_ic, LightingEnums.LightingSpaceType2010LPD(_st.spaceType2010, _st.GetRCRExceeded, _st.AtriumHeight))
            Case regYear.reg2013
                AdjustICLighting(_ic, LightingEnums.LightingSpaceType2013LPD(_st.spaceType2013, _st.GetRCRExceeded, _st.AtriumHeight))
            Case regYear.reg2016
                Dim PD As Tuple(Of String, Double, Double) = LightingEnums.LightingSpaceType2016AppendixGTable3_7LPD(_st.spaceType2016, _st.AtriumHeight)
                Dim osft As Double = 1
                If _st.OSFlag = True Then
                    osft = 1.25
                End If
                AdjustICLighting(_ic, PD.Item2 * (1 - PD.Item3 / 100 * osft))
        End Select
    End Sub

    ''' <summary>
    ''' Unlike the space-type path, this path receives the year from its caller.
    ''' </summary>
    Sub AdjustICLightingByBuildingType(_ic As TBD.InternalCondition, _bt As LightingBuildingType, _regYear As regYear)
        AdjustICLighting(_ic, LightingEnums.LightingBuildingTypeLPD(_bt, _regYear))
    End Sub

    ''' <summary>
    ''' Rewrites one gain profile of _ic so its peak matches _pd, in constant, 24-value hourly or
    ''' 8760-value annual form. Function-based profiles are first turned into plain values using the
    ''' level derived from their function string, and the profile type is switched to the plain
    ''' form. The peak, originalValue, is the largest of factor times each value and factor times
    ''' the setback. Factor is then folded into the values and reset to 1.
    ''' </summary>
    Sub AdjustICLighting(_ic As TBD.InternalCondition, _pd As Double)
        Dim lightGain = _ic.GetInternalGain.GetProfile(9)
        Select Case lightGain.type
            Case TBD.profileTypes.Constant, TBD.profileTypes.Function_method
                Dim originalValue As Double = 0
                If lightGain.type = TBD.profileTypes.Function_method Then
                    ' For a function profile, the constant value becomes the product of the two
                    ' FromFunc results divided by 100; for example, 20 and 300 give 60.
                    ' originalValue is then reset so the peak is taken from that new value.
                    originalValue = GetLightEffFromFunc(lightGain) * GetTargetLightLevelFromFunc(lightGain) / 100
                    lightGain.value = originalValue
                    originalValue = 0
                End If
                If originalValue < lightGain.factor * lightGain.value Then originalValue = lightGain.factor * lightGain.value
                If originalValue < lightGain.factor * lightGain.setbackValue Then originalValue = lightGain.factor * lightGain.setbackValue
                lightGain.type = TBD.profileTypes.Constant
                If originalValue > 0 Then
                    ' Pro rata keeps the ratio between value and setback. For example, value 10,
                    ' setback 2, factor 1.5 and _pd 12 give a peak of 15, so value becomes 10 ×
                    ' 12/15 × 1.5 = 12 and setback becomes 2.4. Otherwise every positive value
                    ' becomes _pd and the rest become 0.
                    If _bProRata Then
                        lightGain.value = lightGain.value * (_pd / originalValue) * lightGain.factor
                        lightGain.setbackValue = lightGain.setbackValue * (_pd / originalValue) * lightGain.factor
                    Else
                        If lightGain.value > 0 Then lightGain.value = _pd Else lightGain.value = 0
                        If lightGain.setbackValue > 0 Then lightGain.setbackValue = _pd Else lightGain.setbackValue = 0

                    End If
                Else
                    ' A zero or negative peak zeroes the gain rather than being used as a divisor.
                    lightGain.setbackValue = 0
                    lightGain.value = 0
                End If
                lightGain.factor = 1
            Case TBD.profileTypes.Hourly, TBD.profileTypes.Function_method_hourly
                Dim originalValue As Double = 0
                If lightGain.type = TBD.profileTypes.Function_method_hourly Then
                    originalValue = GetLightEffFromFunc(lightGain) * GetTargetLightLevelFromFunc(lightGain) / 100
                    ' Hourly function profiles keep their shape, because each hourly value is
                    ' multiplied by the derived level before the peak is found.
                    For i As Integer = 1 To 24
                        lightGain.hourlyValues(i) = lightGain.hourlyValues(i) * originalValue
                    Next
                    originalValue = 0
                End If
                For i As Integer = 1 To 24
                    If originalValue < lightGain.factor * lightGain.hourlyValues(i) Then originalValue = lightGain.factor * lightGain.hourlyValues(i)
                Next
                If originalValue < lightGain.factor * lightGain.setbackValue Then originalValue = lightGain.factor * lightGain.setbackValue
                lightGain.type = TBD.profileTypes.Hourly
                For i As Integer = 1 To 24
                    ' Hours whose value is not positive, and every hour when the peak is not
                    ' positive, become 0, so the division never sees a zero peak.
                    If lightGain.hourlyValues(i) > 0 And originalValue > 0 Then
                        If _bProRata Then
                            lightGain.hourlyValues(i) = lightGain.hourlyValues(i) * (_pd / originalValue) * lightGain.factor
                        Else
                            lightGain.hourlyValues(i) = _pd
                        End If
                    Else
                        lightGain.hourlyValues(i) = 0
                    End If
                Next
                If lightGain.setbackValue > 0 And originalValue > 0 Then
                    If _bProRata Then
                        lightGain.setbackValue = lightGain.setbackValue * (_pd / originalValue) * lightGain.factor
                    Else
                        lightGain.setbackValue = _pd
                    End If
                Else
                    lightGain.setbackValue = 0
                End If
                lightGain.factor = 1
            Case TBD.profileTypes.Annual, TBD.profileTypes.Function_method_annual
                Dim originalValue As Double = 0
                If lightGain.type = TBD.profileTypes.Function_method_annual Then
                    originalValue = GetLightEffFromFunc(lightGain) * GetTargetLightLevelFromFunc(lightGain) / 100
                    ' The same steps as the hourly case, run over 8760 annual values indexed from
                    ' 1.
                    For i As Integer = 1 To 8760
                        lightGain.yearlyValues(i) = lightGain.yearlyValues(i) * originalValue
                    Next
                    originalValue = 0
                End If
                For i As Integer = 1 To 8760
                    If originalValue < lightGain.factor * lightGain.yearlyValues(i) Then originalValue = lightGain.factor * lightGain.yearlyValues(i)
                Next
                If originalValue < lightGain.factor * lightGain.setbackValue Then originalValue = lightGain.factor * lightGain.setbackValue
                lightGain.type = TBD.profileTypes.Annual
                For i As Integer = 1 To 8760
                    If lightGain.yearlyValues(i) > 0 And originalValue > 0 Then
                        If _bProRata Then
                            lightGain.yearlyValues(i) = lightGain.yearlyValues(i) * (_pd / originalValue) * lightGain.factor
                        Else
                            lightGain.yearlyValues(i) = _pd
                        End If
                    Else
                        lightGain.yearlyValues(i) = 0
                    End If
                Next
                If lightGain.setbackValue > 0 And originalValue > 0 Then
                    If _bProRata Then
                        lightGain.setbackValue = lightGain.setbackValue * (_pd / originalValue) * lightGain.factor
                    Else
                        lightGain.setbackValue = _pd
                    End If
                Else
                    lightGain.setbackValue = 0
                End If
                lightGain.factor = 1
        End Select
    End Sub

    ''' <summary>
    ''' Reads the target level from the comma-separated function string. The first field names the
    ''' function, and that name decides which field index is parsed. An unknown name gives 0, and a
    ''' missing or unparsable field is caught and also gives 0.
    ''' </summary>
    Private Function GetTargetLightLevelFromFunc(myProf As TBD.profile) As Double

        Dim resultPD As Double = 0.0
        Dim funcArray() As String = myProf.function.Split(",")
        Try
            Select Case funcArray(0)
                Case "mlclg"
                    resultPD = CDbl(funcArray(3))
                Case "mlcle"
                    resultPD = CDbl(funcArray(5))
                Case "plclg"
                    resultPD = CDbl(funcArray(3))
                Case "plcle"
                    resultPD = CDbl(funcArray(5))
                Case "nlcle"
                    resultPD = CDbl(funcArray(4))
            End Select
            Return resultPD
        Catch
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Uses the same function string as GetTargetLightLevelFromFunc. Two of the names compute field
    ''' 4 × 100 / field 3. The other three compute the profile's extreme value, with the setback
    ''' included, times field 2 times defaultCRF times 60, divided by field 3. Unknown names give 0,
    ''' and parse or index errors are caught and give 0.
    ''' </summary>
    Private Function GetLightEffFromFunc(myProf As TBD.profile) As Double
        'this is a controlled fraction of peak lighting level during occupied hours, not total lighting load during occupied hours (some of the light goes immediately out the window and to the exterior environment during daytime hours)

        Dim funcArray() As String = myProf.function.Split(",")

        Dim resultPD As Double = 0
        Dim zExtremeValue As Double = myProf.GetExtremeValue(True) 'include setbackValue
        Dim defaultCRF As Double = 2.5 '1-inch concrete ceiling (default condition)
        Try

            Select Case funcArray(0)
                Case "mlclg"
                    resultPD = CDbl(funcArray(4)) * 100 / CDbl(funcArray(3)) 'equivalent to loadmax * 100 / targetLightLevel
                Case "mlcle"
                    resultPD = zExtremeValue * CDbl(funcArray(2)) * defaultCRF * 60 / CDbl(funcArray(3))
                Case "plclg"
                    resultPD = CDbl(funcArray(4)) * 100 / CDbl(funcArray(3))
                Case "plcle"
                    resultPD = zExtremeValue * CDbl(funcArray(2)) * defaultCRF * 60 / CDbl(funcArray(3))

                Case "nlcle"

                    resultPD = zExtremeValue * CDbl(funcArray(2)) * defaultCRF * 60 / CDbl(funcArray(3))

            End Select

            Return resultPD


        Catch
            Return 0
        End Try
    End Function

End Class
