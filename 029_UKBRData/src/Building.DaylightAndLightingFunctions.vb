' Prepares a TBD building model for lighting simulation from the generator's zone data, which is
' looked up by GUID through the SourceSet. ICByDaylightStrategy and ICByNotionalDaylightStrategy
' split each internal condition so that the importable zones left under one internal condition
' share the lighting settings that matter, moving every other group into a copy of it.
' SetDFTBDValues writes a daylight factor onto each TBD zone that has a generator match, scaled
' according to the build file type. ICAdjustLightingGain visits each internal condition and uses
' only its first zone, so it depends on the split having grouped the zones; it has
' SetLightingFunction, SetNotionalLightingFunction or SetReferenceLightingFunction rewrite the
' lighting profile as a function string. The methods that take a BackgroundWorker report a failure
' as progress -10, carrying a numeric stage code.
#Region "Option Statements"

Option Strict On
Option Explicit On
Option Infer Off

#End Region

#Region "Imports Statements"

Imports System.Collections.ObjectModel
Imports System.ComponentModel

#End Region

#Region "UKBRData Component Classes"

Partial Public Class Building
    Implements TPDx.IXmlSerialise
    ''' <summary>
    ''' Splits each internal condition (IC) by the lighting settings of its importable zones, for
    ''' the design model. A first pass builds zonelist, which holds one representative generator
    ''' zone for each distinct lighting group, in order of first appearance. A second pass copies
    ''' the IC with AddIC for each group after the first and moves the matching zones into that
    ''' copy, so the zones of group 0 stay on the original IC. Example: zones A, B and C where only
    ''' B differs give zonelist [A, B], so one copy is made and only B moves into it.
    ''' </summary>
    Private Sub ICByDaylightStrategy(tbdBuilding As TBD.Building, mySourceSet As SourceSet, bgw As BackgroundWorker)
        ' iErr records the stage reached, from 2011 to 2014, so the Catch can report which step
        ' failed; it is reset to 2011 for each zone in the first pass.
        Dim iErr As Integer = 2011
        Try
            'ICs that need to be split into separate ones
            Dim iTBDIC As TBD.InternalCondition
            Dim iTBDZone As TBD.zone
            Dim iInternalGain1 As TBD.InternalGain
            Dim iInternalGain2 As TBD.InternalGain
            Dim iICNamebase As String
            Dim iICName As String
            Dim iNewIC As TBD.InternalCondition
            Dim iprofile1 As TBD.profile
            Dim iprofile2 As TBD.profile
            Dim iZone As UKBRData.Zone
            Dim zonelist As Collection(Of Zone)

            'for each TBD internal conditions
            Dim ih As Integer = 0
            ' ICs are read by index until GetIC returns Nothing, so the count is re-read on every
            ' pass rather than fixed at the start.
            While tbdBuilding.GetIC(ih) IsNot Nothing
                iTBDIC = tbdBuilding.GetIC(ih)
                ' zonelist is rebuilt for each IC, so grouping never crosses IC boundaries; its
                ' index later doubles as the group number in the names of the new ICs.
                zonelist = New Collection(Of UKBRData.Zone)
                'for each TBD zone in the IC
                Dim ii As Integer = 0
                While iTBDIC.GetZone(ii) IsNot Nothing
                    iErr = 2011
                    iTBDZone = iTBDIC.GetZone(ii)
                    'Don't import corridors and office+storage spaces here
                    If Not ZoneOKToImport(iTBDZone) Then
                        ' Skipped zones still advance the index but join no group, so they always
                        ' stay on the original IC.
                        ii += 1
                    Else
                        'get the matching generator zone
                        iZone = mySourceSet.ZoneByGUID(iTBDZone.GUID)
                        ' A zone with no generator counterpart aborts the whole method: the Throw
                        ' lands in the Catch, which reports code 2011, and ICs already split at
                        ' earlier indexes keep their changes.
                        If iZone Is Nothing Then
                            MsgBox("Zone Name '" & iTBDZone.name & "' assigned to Internal Condition '" & iTBDIC.name _
                                & "' not found in generator zones list.", MsgBoxStyle.OkOnly, "Error")
                            Throw New Exception
                        Else
                            iErr = 2012
                            ' iNewZone becomes True when iZone matches an existing representative,
                            ' meaning it is not a new group; only when no representative matches
                            ' is iZone added to zonelist.
                            Dim iNewZone As Boolean = False
                            Dim ik As Integer
                            For ik = 0 To zonelist.Count - 1
                                ' The representative's daylight control type picks which fields
                                ' must be equal. DaylightControl itself is compared in every case,
                                ' so zones with different control types never share a group, and a
                                ' representative whose type is none of the listed cases matches
                                ' nothing.
                                Select Case zonelist(ik).CurrentLights.DaylightControl
                                    Case DaylightControlType.None
                                        ' VB's And does not short-circuit, so both lookups on each
                                        ' side are evaluated for every comparison. With no
                                        ' daylight control, the fields compared are the
                                        ' efficacy-function flag, APD, efficacy lookup, display
                                        ' lighting ATS and lamp efficacy, constant-illuminance
                                        ' control and room illuminance.
                                        If (zonelist(ik).CurrentLights.bEfficacyLightingFunc = iZone.CurrentLights.bEfficacyLightingFunc And _
                                                zonelist(ik).CurrentLights.APD = iZone.CurrentLights.APD And _
                                                zonelist(ik).CurrentLights.DaylightControl = iZone.CurrentLights.DaylightControl And _
                                                LightingEfficacyEfficiencyLookup(zonelist(ik)) = LightingEfficacyEfficiencyLookup(iZone) And _
                                                zonelist(ik).CurrentLights.DisplayLightingATS = iZone.CurrentLights.DisplayLightingATS And _
                                                zonelist(ik).CurrentLights.DisplayLightingLampEfficacy = iZone.CurrentLights.DisplayLightingLampEfficacy And _
                                                zonelist(ik).CurrentLights.bConstantIlluminanceControl = iZone.CurrentLights.bConstantIlluminanceControl And _
                                                RoomIlluminanceLookup(zonelist(ik)) = RoomIlluminanceLookup(iZone)) Then
                                            'If there is an efficacy function then maintenance factor comes into play
                                            If iZone.CurrentLights.bEfficacyLightingFunc Then
                                                ' Maintenance factor only separates groups when the
                                                ' efficacy lighting function is on; with it off, two
                                                ' zones that differ only in maintenance factor share
                                                ' one IC.
                                                If zonelist(ik).CurrentLights.MaintenanceFactor = iZone.CurrentLights.MaintenanceFactor Then
                                                    iNewZone = True
                                                    Exit For
                                                End If
                                            Else
                                                iNewZone = True
                                                Exit For
                                            End If
                                        End If
                                    Case DaylightControlType.Manual
                                        ' Manual control adds minimum percentage and area cut-off
                                        ' to the fields compared when there is no daylight
                                        ' control.
                                        If (zonelist(ik).CurrentLights.bEfficacyLightingFunc = iZone.CurrentLights.bEfficacyLightingFunc And _
                                            zonelist(ik).CurrentLights.APD = iZone.CurrentLights.APD And _
                                            zonelist(ik).CurrentLights.DaylightControl = iZone.CurrentLights.DaylightControl And _
                                            LightingEfficacyEfficiencyLookup(zonelist(ik)) = LightingEfficacyEfficiencyLookup(iZone) And _
                                            zonelist(ik).CurrentLights.MinimumPercentage = iZone.CurrentLights.MinimumPercentage And _
                                            zonelist(ik).CurrentLights.AreaCutOff = iZone.CurrentLights.AreaCutOff And _
                                            zonelist(ik).CurrentLights.DisplayLightingATS = iZone.CurrentLights.DisplayLightingATS And _
                                            zonelist(ik).CurrentLights.DisplayLightingLampEfficacy = iZone.CurrentLights.DisplayLightingLampEfficacy And _
                                            zonelist(ik).CurrentLights.bConstantIlluminanceControl = iZone.CurrentLights.bConstantIlluminanceControl And _
                                            RoomIlluminanceLookup(zonelist(ik)) = RoomIlluminanceLookup(iZone)) Then
                                            'If there is an efficacy function then maintenance factor comes into play
                                            If iZone.CurrentLights.bEfficacyLightingFunc Then
                                                ' For manual control, the efficacy function also
                                                ' brings parasitic power into the test, whereas the
                                                ' photocell case compares parasitic power in every
                                                ' case.
                                                If ((zonelist(ik).CurrentLights.MaintenanceFactor = iZone.CurrentLights.MaintenanceFactor) And (zonelist(ik).CurrentLights.ParasiticPower = iZone.CurrentLights.ParasiticPower)) Then
                                                    iNewZone = True
                                                    Exit For
                                                End If
                                            Else
                                                iNewZone = True
                                                Exit For
                                            End If
                                        End If


                                    Case DaylightControlType.PhotocellOnOff, DaylightControlType.PhotocellDimming
                                        ' Photocell on/off and dimming share one test, which adds
                                        ' minimum percentage, parasitic power and the photocell
                                        ' timer-clock setting. Because DaylightControl is still
                                        ' compared, on/off zones and dimming zones stay in
                                        ' separate groups.
                                        If (zonelist(ik).CurrentLights.bEfficacyLightingFunc = iZone.CurrentLights.bEfficacyLightingFunc And _
                                            zonelist(ik).CurrentLights.APD = iZone.CurrentLights.APD And _
                                            zonelist(ik).CurrentLights.DaylightControl = iZone.CurrentLights.DaylightControl And _
                                            LightingEfficacyEfficiencyLookup(zonelist(ik)) = LightingEfficacyEfficiencyLookup(iZone) And _
                                            zonelist(ik).CurrentLights.MinimumPercentage = iZone.CurrentLights.MinimumPercentage And _
                                            zonelist(ik).CurrentLights.ParasiticPower = iZone.CurrentLights.ParasiticPower And _
                                            zonelist(ik).CurrentLights.PhotocellOnTimerClock = iZone.CurrentLights.PhotocellOnTimerClock And _
                                            zonelist(ik).CurrentLights.DisplayLightingATS = iZone.CurrentLights.DisplayLightingATS And _
                                            zonelist(ik).CurrentLights.DisplayLightingLampEfficacy = iZone.CurrentLights.DisplayLightingLampEfficacy And _
                                            zonelist(ik).CurrentLights.bConstantIlluminanceControl = iZone.CurrentLights.bConstantIlluminanceControl And _
                                            RoomIlluminanceLookup(zonelist(ik)) = RoomIlluminanceLookup(iZone)) Then
                                            'If there is an efficacy function then maintenance factor comes into play
                                            If iZone.CurrentLights.bEfficacyLightingFunc Then
                                                If zonelist(ik).CurrentLights.MaintenanceFactor = iZone.CurrentLights.MaintenanceFactor Then
                                                    iNewZone = True
                                                    Exit For
                                                End If
                                            Else
                                                iNewZone = True
                                                Exit For
                                            End If
                                        End If
                                End Select
                            Next
                            ' Example: if zonelist holds only A, with no daylight control, and
                            ' iZone uses photocell dimming, no test matches and iZone becomes
                            ' group 1.
                            If Not iNewZone Then
                                zonelist.Add(iZone)
                            End If
                            ii += 1
                        End If
                    End If
                End While 'End of zone enumeration

                ' Group 0 needs no copy, because its zones are the ones left on the original IC
                ' after the other groups move out. If no zone was importable, zonelist is empty
                ' and nothing happens.
                For j As Integer = 0 To zonelist.Count - 1
                    If j <> 0 Then
                        ' AddIC(iTBDIC) produces the copy that receives the group's zones. The
                        ' copy's name is then given a suffix built from the IC index and the group
                        ' number: for example, index 3 and group 2 give "_ds_3-2".
                        iNewIC = tbdBuilding.AddIC(iTBDIC)
                        iNewIC.name = iNewIC.name + "_ds_" & ih & "-" & j
                        ' For each group, the second pass restarts at zone 0 of the original IC
                        ' and tests every remaining zone against representative j only.
                        ii = 0
                        'Assign the ZoneGUID Then reassign the zones to the new IC
                        While iTBDIC.GetZone(ii) IsNot Nothing
                            iErr = 2013
                            iTBDZone = iTBDIC.GetZone(ii)
                            'Don't import corridors and office+storage spaces here
                            If Not ZoneOKToImport(iTBDZone) Then
                                ii += 1
                            Else
                                'get the matching generator zone
                                iZone = mySourceSet.ZoneByGUID(iTBDZone.GUID)
                                If iZone Is Nothing Then
                                    MsgBox("Zone Name '" & iTBDZone.name & "' assigned to Internal Condition '" & iTBDIC.name _
                                        & "' not found in generator zones list.", MsgBoxStyle.OkOnly, "Error")
                                    ii += 1
                                    Throw New Exception
                                Else
                                    iErr = 2014
                                    Dim iNewZone As Boolean = False
                                    ' This repeats the first-pass comparison for each daylight
                                    ' control type, but against the single representative
                                    ' zonelist(j), so there is no loop to leave early.
                                    Select Case zonelist(j).CurrentLights.DaylightControl
                                        Case DaylightControlType.None
                                            If (zonelist(j).CurrentLights.bEfficacyLightingFunc = iZone.CurrentLights.bEfficacyLightingFunc And _
                                                    zonelist(j).CurrentLights.APD = iZone.CurrentLights.APD And _
                                                    zonelist(j).CurrentLights.DaylightControl = iZone.CurrentLights.DaylightControl And _
                                                    LightingEfficacyEfficiencyLookup(zonelist(j)) = LightingEfficacyEfficiencyLookup(iZone) And _
                                                    zonelist(j).CurrentLights.DisplayLightingATS = iZone.CurrentLights.DisplayLightingATS And _
                                                    zonelist(j).CurrentLights.DisplayLightingLampEfficacy = iZone.CurrentLights.DisplayLightingLampEfficacy And _
                                                    zonelist(j).CurrentLights.bConstantIlluminanceControl = iZone.CurrentLights.bConstantIlluminanceControl And _
                                                    RoomIlluminanceLookup(zonelist(j)) = RoomIlluminanceLookup(iZone)) Then
                                                'If there is an efficacy function then maintenance factor comes into play
                                                If iZone.CurrentLights.bEfficacyLightingFunc Then
                                                    If zonelist(j).CurrentLights.MaintenanceFactor = iZone.CurrentLights.MaintenanceFactor Then
                                                        iNewZone = True
                                                    End If
                                                Else
                                                    iNewZone = True
                                                End If
                                            End If
                                        Case DaylightControlType.Manual
                                            If (zonelist(j).CurrentLights.bEfficacyLightingFunc = iZone.CurrentLights.bEfficacyLightingFunc And _
                                                zonelist(j).CurrentLights.APD = iZone.CurrentLights.APD And _
                                                zonelist(j).CurrentLights.DaylightControl = iZone.CurrentLights.DaylightControl And _
                                                LightingEfficacyEfficiencyLookup(zonelist(j)) = LightingEfficacyEfficiencyLookup(iZone) And _
                                                zonelist(j).CurrentLights.MinimumPercentage = iZone.CurrentLights.MinimumPercentage And _
                                                zonelist(j).CurrentLights.AreaCutOff = iZone.CurrentLights.AreaCutOff And _
                                                zonelist(j).CurrentLights.DisplayLightingATS = iZone.CurrentLights.DisplayLightingATS And _
                                                zonelist(j).CurrentLights.DisplayLightingLampEfficacy = iZone.CurrentLights.DisplayLightingLampEfficacy And _
                                                zonelist(j).CurrentLights.bConstantIlluminanceControl = iZone.CurrentLights.bConstantIlluminanceControl And _
                                                RoomIlluminanceLookup(zonelist(j)) = RoomIlluminanceLookup(iZone)) Then
                                                'If there is an efficacy function then maintenance factor comes into play
                                                If iZone.CurrentLights.bEfficacyLightingFunc Then
                                                    If ((zonelist(j).CurrentLights.MaintenanceFactor = iZone.CurrentLights.MaintenanceFactor) And (zonelist(j).CurrentLights.ParasiticPower = iZone.CurrentLights.ParasiticPower)) Then
                                                        iNewZone = True
                                                    End If
                                                Else
                                                    iNewZone = True
                                                End If
                                            End If
                                        Case DaylightControlType.PhotocellOnOff, DaylightControlType.PhotocellDimming
                                            If (zonelist(j).CurrentLights.bEfficacyLightingFunc = iZone.CurrentLights.bEfficacyLightingFunc And _
                                            zonelist(j).CurrentLights.APD = iZone.CurrentLights.APD And _
                                            zonelist(j).CurrentLights.DaylightControl = iZone.CurrentLights.DaylightControl And _
                                            LightingEfficacyEfficiencyLookup(zonelist(j)) = LightingEfficacyEfficiencyLookup(iZone) And _
                                            zonelist(j).CurrentLights.MinimumPercentage = iZone.CurrentLights.MinimumPercentage And _
                                            zonelist(j).CurrentLights.ParasiticPower = iZone.CurrentLights.ParasiticPower And _
                                            zonelist(j).CurrentLights.PhotocellOnTimerClock = iZone.CurrentLights.PhotocellOnTimerClock And _
                                            zonelist(j).CurrentLights.DisplayLightingATS = iZone.CurrentLights.DisplayLightingATS And _
                                            zonelist(j).CurrentLights.DisplayLightingLampEfficacy = iZone.CurrentLights.DisplayLightingLampEfficacy And _
                                            zonelist(j).CurrentLights.bConstantIlluminanceControl = iZone.CurrentLights.bConstantIlluminanceControl And _
                                            RoomIlluminanceLookup(zonelist(j)) = RoomIlluminanceLookup(iZone)) Then
                                                'If there is an efficacy function then maintenance factor comes into play
                                                If iZone.CurrentLights.bEfficacyLightingFunc Then
                                                    If zonelist(j).CurrentLights.MaintenanceFactor = iZone.CurrentLights.MaintenanceFactor Then
                                                        iNewZone = True
                                                    End If
                                                Else
                                                    iNewZone = True
                                                End If
                                            End If
                                    End Select 'end select case
                                    ' A matching zone is assigned to the copy and unassigned from
                                    ' the original. ii is not advanced, so the walk relies on the
                                    ' moved zone leaving the original IC's zone list, which brings
                                    ' the next zone to index ii.
                                    If iNewZone Then
                                        'new zone -  assign to new IC
                                        Dim iNewzoneAssignbOK As Boolean = (iTBDZone.AssignIC(iNewIC, True) <> 0)
                                        'modify current zone assignment
                                        Dim iCurzoneAssignbOK As Boolean = (iTBDZone.AssignIC(iTBDIC, False) <> 0)
                                    Else
                                        ii += 1
                                    End If
                                End If
                            End If
                        End While 'end while loop to modify the zone ic assigment
                    End If
                Next
                zonelist = Nothing
                ih += 1
            End While 'End While tbdBuilding.GetIC(ih) <> Nothing
        Catch ex As Exception
            ' Any exception ends up here, including the Throw for a missing generator zone. The
            ' progress value -10, with iErr as the user state, tells the BackgroundWorker listener
            ' which stage failed, and nothing is rethrown.
            bgw.ReportProgress(-10, iErr)
        End Try
    End Sub
    ''' <summary>
    ''' Splits each IC for the notional model with the same two passes as ICByDaylightStrategy, but
    ''' groups zones only by notional parasitic power and by whether notional daylight is available.
    ''' There is no Try/Catch here, so exceptions go to the caller, and a missing generator zone
    ''' only shows a message and is skipped rather than stopping the run.
    ''' </summary>
    Private Sub ICByNotionalDaylightStrategy(tbdBuilding As TBD.Building, mySourceSet As SourceSet)

        'ICs that need to be split into separate ones
        Dim iTBDIC As TBD.InternalCondition
        Dim iTBDZone As TBD.zone
        Dim iInternalGain1 As TBD.InternalGain
        Dim iInternalGain2 As TBD.InternalGain
        Dim iICNamebase As String
        Dim iICName As String
        Dim iNewIC As TBD.InternalCondition
        Dim iprofile1 As TBD.profile
        Dim iprofile2 As TBD.profile
        Dim iZone As UKBRData.Zone
        Dim zonelist As Collection(Of Zone)

        'for each TBD internal conditions
        Dim ih As Integer = 0
        While tbdBuilding.GetIC(ih) IsNot Nothing
            iTBDIC = tbdBuilding.GetIC(ih)
            zonelist = New Collection(Of UKBRData.Zone)
            'for each TBD zone in the IC
            Dim ii As Integer = 0
            While iTBDIC.GetZone(ii) IsNot Nothing
                iTBDZone = iTBDIC.GetZone(ii)
                'Don't import corridors and office+storage spaces here
                If Not ZoneOKToImport(iTBDZone) Then
                    ii += 1
                Else
                    'get the matching generator zone
                    iZone = mySourceSet.ZoneByGUID(iTBDZone.GUID)
                    ' Unlike the design version, a missing generator zone is skipped after the
                    ' message, so it joins no group and stays on the original IC.
                    If iZone Is Nothing Then
                        MsgBox("Zone Name '" & iTBDZone.name & "' assigned to Internal Condition '" & iTBDIC.name _
                            & "' not found in generator zones list.", MsgBoxStyle.OkOnly, "Error")
                    Else
                        Dim iNewZone As Boolean = False
                        Dim ik As Integer
                        For ik = 0 To zonelist.Count - 1
                            ' Two zones share a group only when both values are equal. For
                            ' example, equal parasitic power with notional daylight available for
                            ' one zone and not for the other gives two groups and one IC copy.
                            If ((zonelist(ik).CurrentLights.NotionalParasiticPower = iZone.CurrentLights.NotionalParasiticPower) And
                                (zonelist(ik).CurrentLights.IsNotionalDaylightAvailable() = iZone.CurrentLights.IsNotionalDaylightAvailable())) Then
                                iNewZone = True
                                Exit For
                            End If
                        Next
                        If Not iNewZone Then
                            zonelist.Add(iZone)
                        End If
                    End If
                    ii += 1
                End If
            End While 'End of zone enumeration

            ' As in the design version, group 0 stays on the original IC and every later group
            ' gets its own copy, named with the "_ds_" suffix.
            For j As Integer = 0 To zonelist.Count - 1
                If j <> 0 Then
                    iNewIC = tbdBuilding.AddIC(iTBDIC)
                    iNewIC.name = iNewIC.name + "_ds_" & ih & "-" & j
                    ii = 0
                    'Assign the ZoneGUID Then reassign the zones to the new IC
                    While iTBDIC.GetZone(ii) IsNot Nothing
                        iTBDZone = iTBDIC.GetZone(ii)
                        'Don't import corridors and office+storage spaces here
                        If Not ZoneOKToImport(iTBDZone) Then
                            ii += 1
                        Else
                            'get the matching generator zone
                            iZone = mySourceSet.ZoneByGUID(iTBDZone.GUID)
                            If iZone Is Nothing Then
                                MsgBox("Zone Name '" & iTBDZone.name & "' assigned to Internal Condition '" & iTBDIC.name _
                                    & "' not found in generator zones list.", MsgBoxStyle.OkOnly, "Error")
                                ii += 1
                            Else
                                Dim iNewZone As Boolean = False
                                If ((zonelist(j).CurrentLights.NotionalParasiticPower = iZone.CurrentLights.NotionalParasiticPower) And
                                    (zonelist(j).CurrentLights.IsNotionalDaylightAvailable() = iZone.CurrentLights.IsNotionalDaylightAvailable())) Then
                                    iNewZone = True
                                End If
                                ' A moved zone is expected to be gone from iTBDIC's list, so only
                                ' zones that do not match advance ii.
                                If iNewZone Then
                                    'new zone -  assign to new IC
                                    Dim iNewzoneAssignbOK As Boolean = (iTBDZone.AssignIC(iNewIC, True) <> 0)
                                    'modify current zone assignment
                                    Dim iCurzoneAssignbOK As Boolean = (iTBDZone.AssignIC(iTBDIC, False) <> 0)
                                Else
                                    ii += 1
                                End If
                            End If
                        End If
                    End While 'end while loop to modify the zone ic assigment
                End If
            Next
            zonelist = Nothing
            ih += 1
        End While 'End While tbdBuilding.GetIC(ih) <> Nothing
    End Sub
    ''' <summary>
    ''' Writes a daylight factor onto every TBD zone in the building, not per IC, taking the source
    ''' value from the generator zone according to buildType; zones with no generator match keep
    ''' their current value. The design and notional paths can scale by 1.75: for example, a design
    ''' factor of 2.0 in a photocell zone without a back-space sensor becomes 3.5.
    ''' </summary>
    Private Sub SetDFTBDValues(tbdBuilding As TBD.Building, buildType As BuildFileType, mySourceSet As SourceSet, bgw As BackgroundWorker)
        Dim iErr As Integer = 2015
        Try
            'Define some toolkit objects
            Dim iTBDZone As TBD.zone
            Dim iZone As UKBRData.Zone
            Dim ij As Integer = 0
            'For each zone, assign the retrieved daylight factor
            While tbdBuilding.GetZone(ij) IsNot Nothing
                iTBDZone = tbdBuilding.GetZone(ij)
                iZone = mySourceSet.ZoneByGUID(iTBDZone.GUID)
                If Not iZone Is Nothing Then
                    'assign daylightfactors here...
                    Select Case buildType
                        Case BuildFileType.Design
                            iErr = 2015
                            ' In the design model only photocell zones are scaled: with a
                            ' back-space sensor the factor is kept as given, otherwise it is
                            ' multiplied by 1.75. The user factor replaces the design factor
                            ' whenever bUserDaylightFactor is set.
                            If (iZone.CurrentLights.DaylightControl = DaylightControlType.PhotocellDimming Or iZone.CurrentLights.DaylightControl = DaylightControlType.PhotocellOnOff) Then
                                If iZone.CurrentLights.bBackSpaceSensor Then
                                    If iZone.CurrentLights.bUserDaylightFactor Then
                                        iTBDZone.daylightFactor = CSng(iZone.CurrentLights.UserDaylightFactor)
                                    Else
                                        iTBDZone.daylightFactor = CSng(iZone.CurrentLights.DesignDaylightFactor)
                                    End If
                                Else
                                    If iZone.CurrentLights.bUserDaylightFactor Then
                                        iTBDZone.daylightFactor = CSng(iZone.CurrentLights.UserDaylightFactor * 1.75)
                                    Else
                                        iTBDZone.daylightFactor = CSng(iZone.CurrentLights.DesignDaylightFactor * 1.75)
                                    End If
                                End If
                            Else
                                ' Zones with no daylight control or with manual control take the
                                ' user or design factor unscaled.
                                If iZone.CurrentLights.bUserDaylightFactor Then
                                    iTBDZone.daylightFactor = CSng(iZone.CurrentLights.UserDaylightFactor)
                                Else
                                    iTBDZone.daylightFactor = CSng(iZone.CurrentLights.DesignDaylightFactor)
                                End If
                            End If
                        Case BuildFileType.Notional
                            ' If its not roof lit then multiply by 1.75
                            iErr = 2016
                            ' The roof-lit test uses the generator zone's own TopLitSideLit. For
                            ' example, a notional factor of 4.0 becomes 7.0 for any zone that is
                            ' not roof-lit.
                            If iZone.TopLitSideLit <> LitType.Roof_Lit Then
                                iTBDZone.daylightFactor = CSng(iZone.CurrentLights.NotionalDaylightFactor * 1.75)
                            Else
                                iTBDZone.daylightFactor = CSng(iZone.CurrentLights.NotionalDaylightFactor)
                            End If
                        Case BuildFileType.Reference
                            iErr = 2017
                            ' The reference factor is copied unchanged, whatever the lighting
                            ' control or lit type.
                            iTBDZone.daylightFactor = CSng(iZone.CurrentLights.ReferenceDaylightFactor)
                    End Select
                End If
                ij += 1
            End While 'end while loop on zones
        Catch ex As Exception
            ' Codes 2015 to 2017 show which build type was being processed when the failure
            ' happened; the loop stops at the first failure and leaves later zones untouched.
            bgw.ReportProgress(-10, iErr)
        End Try
    End Sub
    ''' <summary>
    ''' Rewrites the lighting function of every IC that has at least one zone, dispatching on
    ''' tbdType to the design, notional or reference routine. Only the first zone of each IC is
    ''' consulted, so every zone under an IC is treated as having that zone's lighting settings. ICs
    ''' with no zones, or whose first zone has no generator match, are left unchanged.
    ''' </summary>
    Private Sub ICAdjustLightingGain(tbdBuilding As TBD.Building, tbdType As BuildFileType, mySourceSet As SourceSet, bgw As BackgroundWorker)
        Dim iErr As Integer = 2018
        Try
            Dim iTBDIC As TBD.InternalCondition
            Dim iTBDZone As TBD.zone
            Dim iZone As UKBRData.Zone

            'for all TBD ICs..
            Dim ie As Integer = 0
            While tbdBuilding.GetIC(ie) IsNot Nothing
                iTBDIC = tbdBuilding.GetIC(ie)
                If iTBDIC.GetZone(0) IsNot Nothing Then
                    iTBDZone = iTBDIC.GetZone(0)
                    'get the matching generator zone
                    iZone = mySourceSet.ZoneByGUID(iTBDZone.GUID)
                    If iZone IsNot Nothing Then
                        ' Here check which type of TBD we are working on...
                        Select Case tbdType
                            Case BuildFileType.Design
                                iErr = 2018
                                ' The return values of the three routines are not used, so a
                                ' failure inside them shows only as an exception, caught below
                                ' with the current code.
                                Call SetLightingFunction(iZone, iTBDIC)
                            Case BuildFileType.Notional
                                iErr = 2019
                                Call SetNotionalLightingFunction(iZone, iTBDIC, tbdType)
                            Case BuildFileType.Reference
                                iErr = 2020
                                Call SetReferenceLightingFunction(iZone, iTBDIC, tbdType)
                        End Select 'select case
                    End If
                End If
                ie += 1 ' increment ie
            End While  'End While tbdBuilding.GetIC(ih) <> Nothing
        Catch ex As Exception
            ' Reports 2018, 2019 or 2020 for the build type in progress; the remaining ICs are not
            ' processed after a failure.
            bgw.ReportProgress(-10, iErr)
        End Try
    End Sub
    ''' <summary>
    ''' Turns the IC's lighting gain profile into an 'mlclg' function built from the zone's target
    ''' illuminance and the activity's display lighting. Returns True on every path. The profile is
    ''' left as it is when the activity ID has no ActivityLookupv5_2 entry, and corridor and
    ''' circulation activities are also left untouched.
    ''' </summary>
    Private Function SetReferenceLightingFunction(myZone As UKBRData.Zone, tbdIC As TBD.InternalCondition, tbdType As BuildFileType) As Boolean
        Dim iInternalGain1 As TBD.InternalGain
        Dim iprofile1 As TBD.profile
        Dim iindex As Integer
        Dim iTotalLighting As Single
        Dim iTotalEquipment As Single
        Dim i83pcOccup As Single
        Dim isensibleHeat As Single
        Dim idisplaylighting As Single
        Dim itarget As Single
        Dim iillum As Single
        Dim iCIBSEDivide As Single
        Dim iday As String
        Dim iequip As String
        Dim ilight As String
        iInternalGain1 = tbdIC.GetInternalGain
        iprofile1 = iInternalGain1.GetProfile(9) 'sensible profile for internal gain1 (lighting)
        'Define iCIBSEDivide
        If myZone.IsOfficeStorageSpace Then
            ' The divisor converts target illuminance into lighting power per 100 units of
            ' illuminance: office/storage spaces use 3.75 and all other spaces use 5.2.
            iCIBSEDivide = 3.75F
        Else
            iCIBSEDivide = 5.2F
        End If
        If iprofile1.type = CType(3, TBD.ProfileTypes) Then
            For iindex = 1 To 8760
                If iprofile1.yearlyValues(iindex) <> 0 Then
                    i83pcOccup = iprofile1.yearlyValues(iindex)
                    Exit For
                End If
            Next
        End If
        'Check name of activity data
        Dim iCurrentActivityData As HelperClasses.ActivityData
        iCurrentActivityData = _
            Me.Project.ActivityLookupv5_2(iInternalGain1.activityID)
        If iCurrentActivityData Is Nothing Then
            Return True
        Else
            idisplaylighting = iCurrentActivityData.DisplayLighting
            isensibleHeat = 0
            ' Example: a non-office zone with a target of 500 gives 5.2 × 500 / 100 = 26.0, and
            ' display lighting of 3 then raises this to 29.0.
            iTotalLighting = CSng(iCIBSEDivide * (myZone.CurrentLights.TargetIlluminance / 100))
            itarget = CSng(myZone.CurrentLights.TargetIlluminance)
            If Not iCurrentActivityData.isCorridororCirculation Then
                ' The profile type is switched to 5, with factor 1, before the function text is
                ' set; corridor and circulation activities skip this and keep their existing
                ' profile.
                iprofile1.type = CType(5, TBD.ProfileTypes)
                iprofile1.factor = 1
                iTotalLighting = iTotalLighting + idisplaylighting
                isensibleHeat = isensibleHeat + idisplaylighting
                ' The target is written with no decimals, so it needs no separator replacement.
                ilight = Format(itarget, "0")
                ' Format follows the current culture, so the culture's number decimal
                ' separator is replaced to keep "." in the function text.
                iday = Format(iTotalLighting, "0.00").Replace(System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
                ' isensibleHeat starts at 0, so this field carries display lighting alone. With a
                ' target of 500, display lighting of 3 and a non-office zone, the function becomes
                ' "mlclg,0,500,500,29.00,3.00,30".
                iequip = Format(isensibleHeat, "0.00").Replace(System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
                'For use with photocells
                iprofile1.function = "mlclg,0," + ilight + "," + ilight + "," + iday + "," + iequip + "," + "30"
            End If
            Return True
        End If
    End Function
    ''' <summary>
    ''' Builds the notional lighting function for the IC's lighting profile: a 'plcle' function when
    ''' the zone has a positive notional daylight factor, and otherwise an 'mlcle' function, with
    ''' different constants for corridor and circulation activities. The country chooses a location
    ''' number and an illuminance value that are written into the text; for Scotland, so does
    ''' whether the TPDx zone is heated and naturally ventilated. Returns True on every path;
    ''' nothing changes when the activity has no lookup entry or when the gain's activity ID is 0.
    ''' </summary>
    Private Function SetNotionalLightingFunction(myZone As UKBRData.Zone, tbdIC As TBD.InternalCondition, tbdType As BuildFileType) As Boolean
        Dim iInternalGain1 As TBD.InternalGain
        Dim iprofile1 As TBD.profile
        Dim iindex As Integer
        Dim iTotalLighting As Single
        Dim iTotalEquipment As Single
        Dim i83pcOccup As Single
        Dim isensibleHeat As Single
        Dim idisplaylighting As Single
        Dim itarget As Single
        Dim iillum As Single
        Dim iCIBSEDivide As Single
        Dim iilluminanceT3 As Single
        Dim idaylightfactor As Single
        Dim iintercept As Single
        Dim iparisite As Single
        Dim iparasiticpower As Single
        Dim iday As String
        Dim ilight As String
        Dim idf As String
        Dim itarget2 As String
        Dim icompday As String
        Dim iequip As String
        Dim iIlum2 As String
        Dim itarget2s As String
        Dim iintercepts As String
        iInternalGain1 = tbdIC.GetInternalGain
        iprofile1 = iInternalGain1.GetProfile(9) 'sensible profile for internal gain1 (lighting)
        Dim tpdzone As TPDx.Zone = Nothing
        Dim bolHeated As Boolean = False
        ' The TPDx zone is found by the same GUID as the generator zone. If it is missing,
        ' bolHeated stays False, which only affects the Scotland case.
        tpdzone = Project.Building.TPDxSource.ZoneByGUID(myZone.GUID)
        If Not tpdzone Is Nothing Then
            bolHeated = Project.IsTPDxZoneHeatedAndNatVent(tpdzone)
        End If
        Dim locationnumber As String
        locationnumber = "1"
        ' England and any unlisted country give location "1" with 60, and Wales gives "2" with 65.
        ' Scotland picks between these two pairs on bolHeated: heated gives "1" and 60, otherwise
        ' "2" and 65.
        Select Case Country
            Case CountryType.England
                locationnumber = "1"
                iilluminanceT3 = 60
            Case CountryType.Wales
                locationnumber = "2"
                iilluminanceT3 = 65
            Case CountryType.Scotland
                If bolHeated Then
                    locationnumber = "1"
                    iilluminanceT3 = 60
                Else
                    locationnumber = "2"
                    iilluminanceT3 = 65
                End If
            Case Else
                locationnumber = "1"
                iilluminanceT3 = 60
        End Select

        Dim iCurrentActivityData As HelperClasses.ActivityData
        iCurrentActivityData = _
           Me.Project.ActivityLookupv5_2(iInternalGain1.activityID)
        If iCurrentActivityData Is Nothing Then
            Return True
        Else
            ' Display lighting from the activity data is scaled by a fixed factor to give the
            ' value written in the equipment field; for example, 10 becomes 6.82 once formatted
            ' with two decimals.
            iTotalLighting = iCurrentActivityData.DisplayLighting
            ' idisplaylighting is reused here as a fixed lamp value of 0.82, not as the activity's
            ' display lighting.
            idisplaylighting = 0.82F
            idaylightfactor = 1.0F
            iintercept = 0.8F
            iTotalLighting = CSng(0.6818181818181818 * iTotalLighting)
            itarget = CSng(myZone.CurrentLights.TargetIlluminance)
            'parasitic is set to 0.3 just now, but is same as minimum
            iparasiticpower = 0.3F
            ' iparisite adds 0.3 to the zone's notional parasitic power and is used only in the
            ' 'plcle' text. The 'mlcle' texts write the 0.3 constant instead, or 0 for corridors.
            iparisite = CSng(myZone.CurrentLights.NotionalParasiticPower + iparasiticpower)
            'parasitic illum is same as target min
            iillum = itarget

            If iprofile1.type = CType(3, TBD.ProfileTypes) Then
                For iindex = 1 To 8760
                    If iprofile1.yearlyValues(iindex) <> 0 Then
                        i83pcOccup = iprofile1.yearlyValues(iindex)
                        Exit For
                    End If
                Next
            End If
            ' An activity ID of 0 leaves the profile untouched, including its type and factor.
            If iInternalGain1.activityID = 0 Then
            Else
                iprofile1.type = CType(5, TBD.ProfileTypes)
                iprofile1.factor = 1

                ' Example of the positive-factor case in England, for a side-lit space with a
                ' target of 400, notional parasitic power 0.1 and display lighting 10:
                ' "plcle,0,0.82,60.0,50,400,200,0.40,0,6.82,0.80,1".
                If myZone.CurrentLights.NotionalDaylightFactor > 0.0 Then
                    'If its not roof lit then half the illuminance target and set day to 50%
                    Dim iIlluminanceT3R As Single = 0
                    Dim iDayInitial As Single = 0
                    ' The side-lit test reads TopLitSideLit from the activity data, whereas
                    ' SetDFTBDValues reads it from the zone. For roof-lit activities, both the
                    ' initial day value and the reduced target stay 0.
                    If iCurrentActivityData.TopLitSideLit <> LitType.Roof_Lit Then
                        iIlluminanceT3R = CSng(myZone.CurrentLights.TargetIlluminance / 2.0)
                        iDayInitial = 50.0F
                    End If
                    ' dlg1 - idisplaylighting *1.0
                    ilight = Format(idisplaylighting * idaylightfactor, "0.00").Replace(System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
                    'idlamp2 is already 0.82
                    idf = Format(iilluminanceT3, "0.0").Replace(System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
                    ' Fields formatted as integers carry no decimal separator, so they are used
                    ' without the replacement.
                    itarget2 = Format(iDayInitial, "0")
                    iIlum2 = Format(itarget, "0")
                    itarget2s = Format(iIlluminanceT3R, "0")
                    icompday = Format(iparisite, "0.00").Replace(System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
                    iequip = Format(iTotalLighting, "0.00").Replace(System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
                    iintercepts = Format(iintercept, "0.00").Replace(System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
                    ' Field order matters here: the parasitic value is followed by a fixed 0 and
                    ' then the equipment value, whereas the 'mlcle' texts put equipment before
                    ' parasitic.
                    iprofile1.function = "plcle,0," + ilight + "," + idf + "," + itarget2 + "," + iIlum2 + "," + itarget2s + "," + icompday + ",0," + iequip + "," + iintercepts + "," + locationnumber
                Else
                    ' Without a positive notional daylight factor, corridor and circulation spaces
                    ' write a lamp value of 1.00, a reduced target of 0 and parasitic 0.00, while
                    ' other spaces keep 0.82, 30 and 0.30.
                    If iCurrentActivityData.isCorridororCirculation Then
                        ' doors and corridors
                        idisplaylighting = 1.0F
                        iparasiticpower = 0.0F

                        ilight = Format(idisplaylighting, "0.00").Replace(System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
                        idf = Format(iilluminanceT3, "0.0").Replace(System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
                        itarget2 = "100"
                        iIlum2 = Format(itarget, "0")
                        itarget2s = Format(0, "0")
                        iequip = Format(iTotalLighting, "0.00").Replace(System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
                        icompday = Format(iparasiticpower, "0.00").Replace(System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
                        iintercepts = Format(iintercept, "0.00").Replace(System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
                        ' For an English corridor with a target of 100 and display lighting 0,
                        ' this gives "mlcle,0,1.00,60.0,100,100,0,0.00,0.00,0.80,1".
                        iprofile1.function = "mlcle,0," + ilight + "," + idf + "," + itarget2 + "," + iIlum2 + "," + itarget2s + "," + iequip + "," + icompday + "," + iintercepts + "," + locationnumber
                    Else
                        ' all other spaces
                        ilight = Format(idisplaylighting, "0.00").Replace(System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
                        idf = Format(iilluminanceT3, "0.0").Replace(System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
                        itarget2 = "100"
                        iIlum2 = Format(itarget, "0")
                        itarget2s = Format(30, "0")
                        iequip = Format(iTotalLighting, "0.00").Replace(System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
                        icompday = Format(iparasiticpower, "0.00").Replace(System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
                        iintercepts = Format(iintercept, "0.00").Replace(System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")

                        ' Example for an English non-corridor space with a target of 300 and
                        ' display lighting 10: "mlcle,0,0.82,60.0,100,300,30,6.82,0.30,0.80,1".
                        iprofile1.function = "mlcle,0," + ilight + "," + idf + "," + itarget2 + "," + iIlum2 + "," + itarget2s + "," + iequip + "," + icompday + "," + iintercepts + "," + locationnumber
                    End If
                End If
            End If
            Return True
        End If
    End Function
End Class

#End Region
