' Imports the TBD, TPDx and UI libraries used to turn a TBD building file into a SourceSet of
' zones and to work out the zones' daylight factors. LoadSourceSet opens the TBD document, checks
' it, and hands it to LoadSourceData. It then offers to save the file if bSavePostImport was set,
' and re-validates the PCM file of each source set whose timestamp has changed. FindSourceSet
' reuses or creates the SourceSet for a path and zeroes its TotalVolume, which NewSourceSetZone
' and UpdateSourceSetZone then add each zone's volume back into. SetbRemoveTrue marks every
' element, zone and group for removal, the zone updaters clear the mark on each zone they refresh,
' and the CheckXXbRemove routines delete whatever is still marked. CalcDF writes a design,
' notional or reference daylight factor into the zones, chosen by the file type passed in.
Imports System.IO
Imports System.Collections.ObjectModel
Imports TBD
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Threading
Imports TPDx
Imports Ionic.Zip

Imports EDSL.Controls
Imports System.Security.Cryptography
Imports TCD
Imports System.Windows.Forms
Imports UKBRData.HelperClasses

Partial Public Class Building

    ' Set when the source file had to be changed during import and must be saved

#Region "BREL Calculations"
    ''' <summary>
    ''' Function to calculate Daylight Factor
    ''' </summary>
    ''' <param name="tbdBuilding"></param>
    Sub CalcDF(ByVal tbdBuilding As TBD.Building, ByVal tbdType As BuildFileType, ByVal mySourceSet As SourceSet)

        ' Get all the zones
        Dim myUKBRDFZones As Collection(Of Zone) = mySourceSet.Zones

        ' Create a dictionary.  The key is the zone GUID, and the value the zone.
        Dim UKBRDFzones As Dictionary(Of String, Zone) = myUKBRDFZones.ToDictionary(Function(z As Zone) z.GUID)

        ' Zones are reached by index and the loop ends at the first index for which GetZone
        ' returns Nothing, so every path through the loop body must advance this index.
        Dim intTBDIndex As Integer = 0

        Dim tbdZone As TBD.zone

        ' Divisor of the daylight factor. It sums the area of every surface in the zone of every
        ' type, not only the floor.
        Dim zonesfT2 As Double

        Dim tbdSurf As TBD.zoneSurface
        Dim dFloorArea As Double
        Dim tbdElement As TBD.buildingElement
        Dim tbdConst As TBD.Construction
        Dim thisZone As Zone
        Dim intSurfaceIndex As Integer
        ' Numerator of the daylight factor: the angle-weighted, transmittance-scaled glazing area
        ' summed over the zone's exposed windows.
        Dim zonesfdfA As Double
        Dim lightT As Single
        Dim surfaceArea As Single
        Dim surfaceInc As Single
        Dim surfaceE As Double
        Dim surfaceS As Double
        Dim surfaceA As Double
        Dim bExternal As Boolean

        ' Loop through the zones in the building
        While tbdBuilding.GetZone(intTBDIndex) IsNot Nothing

            tbdZone = tbdBuilding.GetZone(intTBDIndex)

            zonesfT2 = 0
            zonesfdfA = 0

            intSurfaceIndex = 0

            ' TBD zones that have no matching Zone in the source set are skipped. The index is
            ' advanced before Continue, otherwise the same zone would be fetched forever.
            If UKBRDFzones.ContainsKey(tbdZone.GUID) = False Then
                intTBDIndex += 1
                Continue While
            End If

            thisZone = UKBRDFzones(tbdZone.GUID)

            ' Loop through the surfaces in the zone
            While tbdZone.GetSurface(intSurfaceIndex) IsNot Nothing
                tbdSurf = tbdZone.GetSurface(intSurfaceIndex)

                ' sum the surface area
                dFloorArea = tbdSurf.area
                ' Every surface adds its area here before any window test, so opaque and internal
                ' surfaces count towards the divisor as well.
                zonesfT2 += dFloorArea

                ' A link surface whose linked zone has the default facade length is handled like
                ' an exposed surface, so its glazing also counts as a window.
                bExternal = isLinkToExternalZone(tbdSurf)


                ' is it a window?
                If tbdSurf.type = TBD.SurfaceType.tbdExposed Or bExternal = True Then

                    ' Get the building element
                    tbdElement = tbdSurf.buildingElement

                    ' ignore ghost surfaces
                    If (Not tbdElement.ghost) = 0 Then
                        ' Ghost elements are skipped, and the surface index is advanced first so
                        ' that the inner loop keeps moving.
                        intSurfaceIndex += 1
                        Continue While
                    End If

                    ' Get the construction
                    tbdConst = tbdElement.GetConstruction

                    ' ignore if its not glazing
                    If tbdConst.type <> TBD.ConstructionTypes.tbdTransparentConstruction Then
                        ' Only transparent constructions add to the window sum, but the area of
                        ' opaque exposed surfaces has already gone into the divisor above.
                        intSurfaceIndex += 1
                        Continue While
                    End If

                    ' get light transmittance
                    lightT = tbdConst.lightTransmittance

                    ' surface area
                    surfaceArea = tbdSurf.area

                    ' Inclination or slope (in degrees) of the surface.(0 degrees = facing straight up, 90 means vertical, 180 is straight down)

                    ' surface inc
                    surfaceInc = tbdSurf.inclination

                    ' The weight falls from 90 for a surface facing straight up to 45 at vertical.
                    ' Example: inclination 30 gives E = 30/90*45 = 15 and S = 75; with lightT 0.76
                    ' and area 2 this adds (75*0.76/0.76)*2 = 150.
                    If tbdSurf.inclination < 90 Then

                        surfaceE = ((surfaceInc / 90) * 45)
                        surfaceS = 90 - surfaceE
                        surfaceA = ((surfaceS * lightT) / 0.76) * surfaceArea

                    Else

                        ' At 90 degrees or more, the weight is fixed at 45 scaled by lightT/0.76,
                        ' which matches the sloped formula as the inclination approaches 90.
                        ' Example: lightT 0.38 and area 4 gives 22.5*4 = 90.
                        surfaceE = ((45 * lightT) / 0.76)
                        surfaceA = surfaceE * surfaceArea

                    End If

                    ' add to the window area count
                    zonesfdfA += surfaceA

                End If

                intSurfaceIndex += 1
            End While

            If thisZone IsNot Nothing Then

                ' Write the result
                Select Case tbdType

                    ' Only the factor for the file type passed in is written, and the other two
                    ' are left as they were. If the zone has no surfaces the divisor is zero, and
                    ' Double division then gives NaN or Infinity rather than throwing.
                    Case BuildFileType.Design
                        thisZone.DesignDaylightFactor = zonesfdfA / zonesfT2

                    Case BuildFileType.Notional
                        thisZone.NotionalDaylightFactor = zonesfdfA / zonesfT2

                    Case BuildFileType.Reference
                        thisZone.ReferenceDaylightFactor = zonesfdfA / zonesfT2

                End Select

            End If

            ' This is the single increment reached by zones that were not skipped earlier.
            intTBDIndex += 1

        End While

    End Sub

    ''' <summary>
    ''' Returns True only when the surface is a link, its linked surface and that surface's zone
    ''' both exist, and that zone's facadeLength equals -1. Every other case returns False.
    ''' </summary>
    Function isLinkToExternalZone(ByVal tbdSurf As TBD.zoneSurface) As Boolean

        'TBD supports MultiZones.
        'On MultiZone facades, TBD does not store a facade length for the second zone, 
        'We check for an external space by checking for a facade length of -1 (default, no level of containment)
        'If a -1 is found, we will treat the window as an external window.

        Dim returnValue As Boolean = False
        Dim ls As TBD.zoneSurface

        ' Exposed and other surface types never qualify here; CalcDF tests for exposed surfaces
        ' separately.
        If tbdSurf.type = TBD.SurfaceType.tbdLink Then

            If tbdSurf.linkSurface IsNot Nothing Then

                ls = tbdSurf.linkSurface

                If ls.zone IsNot Nothing Then

                    If ls.zone.facadeLength = -1 Then

                        returnValue = True

                    End If
                End If
            End If

        End If

        Return returnValue

    End Function
#End Region

#Region "Create SourceSet"

    ''' <summary>
    ''' Returns False if the file cannot be opened, if the building fails isSourceTBDOkay, if
    ''' LoadSourceData fails, if the user declines a required save, if a PCM file cannot be opened,
    ''' or on any exception. The COM document is released on each of these paths.
    ''' </summary>
    Function LoadSourceSet(ByVal sourceFile As String, ByVal bUpdateSS As Boolean, Optional ByVal thread As BackgroundWorker = Nothing) As Boolean

        ' Cleared first so that only changes made during this load can trigger the save prompt
        ' further down.
        bSavePostImport = False

        Dim bReturnValue = True
        Dim strerror As String = ""
        Dim tbdDoc As TBD.TBDDocument = Nothing

        Try

            ' strerror names the current step, so that the catch-all message can report where the
            ' load stopped.
            strerror = "Opening """ & sourceFile & """"

            If thread IsNot Nothing Then
                thread.ReportProgress(1, strerror)
            End If

            ' A file that cannot be opened ends the load before any COM object is created.
            If EDSL.Controls.FileAccess.TryOpenFile(sourceFile) = False Then
                Return False
            End If

            ' The COM document is created through Retry.RetryAction rather than directly.
            Retry.RetryAction(Sub() tbdDoc = New TBD.TBDDocument, 5, 100)


            tbdDoc.open(sourceFile)

            Dim sourceTBD As TBD.Building = tbdDoc.Building


            ' A building that fails validation shows the message from Project.LastError, releases
            ' the document and resets the progress bar to 0 before returning False.
            If isSourceTBDOkay(sourceTBD, Nothing) = False Then

                MsgBox(Project.LastError.strMessage, MsgBoxStyle.OkOnly, "Error")

                ' If we have an old one open, close it
                sourceTBD = Nothing

                EDSL.Controls.FileAccess.ClearCOMObject(tbdDoc)
                tbdDoc = Nothing
                If thread IsNot Nothing Then
                    thread.ReportProgress(0, "")
                End If
                Return False

            End If

            strerror = "TBD Parsing"
            If thread IsNot Nothing Then
                If bUpdateSS = True Then
                    thread.ReportProgress(2, "Starting tbd update process...")
                Else
                    thread.ReportProgress(2, "Starting tbd import process...")
                End If
            End If


            strerror = "Reading Source Data"

            ' The bUpdateSS flag and the progress worker are passed on to LoadSourceData, which
            ' fills the source set from the open document.
            If LoadSourceData(tbdDoc, sourceTBD, sourceFile, bUpdateSS, thread) = False Then
                bReturnValue = False
            Else
                If bSavePostImport = True Then
                    If MsgBox("Changes to the source file had to be made." & vbCrLf & "If these changes are not saved, the studio cannot progress." & vbCrLf & "Would you like to save?", MsgBoxStyle.YesNo, "Save Required") = MsgBoxResult.Yes Then
                        tbdDoc.save()
                        ' The previous set's TotalVolume is read before FindSourceSet runs,
                        ' because FindSourceSet resets TotalVolume to 0; it is restored two lines
                        ' below. The path match ignores case, the same as in FindSourceSet.
                        Dim prevSS As SourceSet = SourceSets.FirstOrDefault(Function(s) s IsNot Nothing AndAlso s.SourceTBD.FilePath.ToLower = sourceFile.ToLower)
                        Dim prevVolume = If(prevSS Is Nothing, 0, prevSS.TotalVolume)
                        Dim ss As SourceSet = FindSourceSet(sourceFile, tbdDoc)
                        ' Restamps LastModified after the save, so the saved file is not seen as
                        ' changed since import.
                        ss.SourceTBD.LastModified = File.GetLastWriteTime(ss.SourceTBD.FilePath)
                        ss.TotalVolume = prevVolume
                    Else
                        ' Declining the save makes the whole load report failure, even though the
                        ' data has already been read.
                        bReturnValue = False

                    End If

                End If
            End If

            ' Close and empty the source TBD
            sourceTBD = Nothing
            EDSL.Controls.FileAccess.ClearCOMObject(tbdDoc)
            tbdDoc = Nothing

            ''Now we want to check the pcm files (if any exist)
            For Each ss As SourceSet In SourceSets
                ' An empty path means the source set has no PCM file, so there is nothing to
                ' check.
                If ss.PCMSourceTBD.FilePath <> "" Then
                    If EDSL.Controls.FileAccess.TryOpenFile(ss.PCMSourceTBD.FilePath) Then
                        ' The PCM file is validated again only when its write time differs from
                        ' the stored one. Failing clears the PCM path, and passing stores the new
                        ' timestamp.
                        If File.GetLastWriteTime(ss.PCMSourceTBD.FilePath) <> (ss.PCMSourceTBD.LastModified) Then
                            If checkPCMSourceTBD(ss.PCMSourceTBD.FilePath, ss) = False Then
                                ss.PCMSourceTBD.FilePath = ""
                            Else
                                ' all is well so update the new date
                                ss.PCMSourceTBD.UpdateLastModified()
                            End If
                        End If
                    Else
                        ' A PCM file that cannot be opened ends the load with False at once, and
                        ' any later source sets are not checked.
                        Return False
                    End If
                End If
            Next

        Catch ex As Exception
            ' Any exception turns into a False result plus a message box naming the last step
            ' reached. The document is released here because the normal release may not have run.
            bReturnValue = False
            If tbdDoc IsNot Nothing Then
                EDSL.Controls.FileAccess.ClearCOMObject(tbdDoc)
                tbdDoc = Nothing
            End If
            MsgBox("Failed at step: " & strerror & ", " & "Error: " & ex.Message, MsgBoxStyle.OkOnly, "Error")
        End Try

        Return bReturnValue

    End Function

    ''' <summary>
    ''' Opens the PCM file read-only and accepts it only if its building GUID matches the source
    ''' set's. Every non-external zone shared with the source set must match that zone's first IC
    ''' activity ID, volume and floor area, and must not be marked as PCM. At least one zone that is
    ''' not in the source set must be marked as PCM. Each failure shows its own message box, and the
    ''' document is released in Finally.
    ''' </summary>
    Function checkPCMSourceTBD(strNewPCMpath As String, mySS As SourceSet) As Boolean

        Dim strError As String
        Dim bReturnValue As Boolean
        Dim tbdDoc As TBD.TBDDocument = Nothing

        ' This creation is outside the Try, so the Finally release only covers work done after the
        ' document exists.
        Retry.RetryAction(Sub() tbdDoc = New TBD.TBDDocument, 5, 100)

        strError = "PCM Source TBD File"

        Dim bExit As Boolean = False

        Try
        tbdDoc.openReadOnly(strNewPCMpath)

        ' Now check that there is the same number of zones, matching IC's, and matching Zone GUIDs
        bReturnValue = False

        ' Check the Building GUID
        If tbdDoc.Building.GUID = mySS.GUID Then

            ' Loop throught the zones in the PCM file
            Dim intZoneindex = 0
            ' bExit records that a mismatch has already been reported, so that the final "no PCM
            ' zones" message is not shown on top of it.
            While Not tbdDoc.Building.GetZone(intZoneindex) Is Nothing

                ' Check the zone is in the sourceset
                Dim pcmZone As TBD.zone = tbdDoc.Building.GetZone(intZoneindex)

                ' is in the sourceset
                If (mySS.ZoneByGUID(pcmZone.GUID)) IsNot Nothing Then

                    'zone is in sourceset, check its not an external zone
                    Dim sourcezone As Zone = mySS.ZoneByGUID(pcmZone.GUID)

                    ' External zones are not compared at all.
                    If sourcezone.IsExternal = True Then

                        ' Go to next zone of check
                        intZoneindex += 1
                        Continue While

                    End If




                    ' is in the sourceset, so check the ICs (only checking one at the moment)
                    If pcmZone.GetIC(0).GetInternalGain.activityID <> sourcezone.ActivityID Then

                        ' Has the wrong ids
                        bReturnValue = False
                        ' Only the first internal condition, GetIC(0), is compared against the
                        ' zone's stored ActivityID.
                        MsgBox("PCM TBD file has different internal conditions applied to non-PCM zones.", MsgBoxStyle.Exclamation, strError)

                        bExit = True
                        Exit While

                    End If

                    'Check is the volume is ok
                    If CSng(pcmZone.volume) <> CSng(sourcezone.Volume) Then

                        ' Has the wrong volumes
                        bReturnValue = False
                        ' Volumes, and floor areas in the next check, are compared after
                        ' conversion to Single, so differences below Single precision do not
                        ' count.
                        MsgBox("PCM TBD file has different zone volumes.", MsgBoxStyle.Exclamation, strError)

                        bExit = True
                        Exit While

                    End If

                    'Check is the floor-area is ok
                    If CSng(pcmZone.floorArea) <> CSng(sourcezone.Area) Then

                        ' Has the wrong floor areas
                        bReturnValue = False
                        MsgBox("PCM TBD file has different zone floor areas.", MsgBoxStyle.Exclamation, strError)

                        bExit = True
                        Exit While
                    End If

                    ' check if its got PCM applied to a zone
                    If pcmZone.fixedConvectionCoefficient = -4 Then

                        ' the source tbd has pcm so return false, and exit

                        ' has a zone with PCM in it
                        bReturnValue = False
                        ' A fixedConvectionCoefficient of -4 is the value this code treats as PCM
                        ' applied. For a zone shared with the source set it is a failure.
                        MsgBox("Source TBD file has PCM zones.", MsgBoxStyle.Exclamation, strError)

                        bExit = True
                        Exit While
                    End If


                Else
                    ' is not in the sourceset, it should have a PCM applied

                    ' check if its got PCM applied to a zone
                    If pcmZone.fixedConvectionCoefficient = -4 Then

                        ' Any one PCM-marked zone that is not in the source set is enough to set
                        ' the result True. Later mismatches still reset it to False and stop the
                        ' loop.
                        bReturnValue = True

                    End If
                End If

                intZoneindex += 1
            End While

            ' the new file contains no PCM zones
            If bReturnValue = False And bExit = False Then
                ' This message is reached only when the loop finished without a mismatch but found
                ' no PCM-marked zone of its own.
                MsgBox("PCM TBD file contains no PCM zones.", MsgBoxStyle.Exclamation, strError)
            End If

        Else
            ' A different building GUID is rejected before any zones are looked at.
            MsgBox("PCM TBD file has a different building GUID to Source TBD file.", MsgBoxStyle.Exclamation, strError)
            bReturnValue = False
        End If

        Finally
            ' The COM document is released on every path, including when a check throws.
            EDSL.Controls.FileAccess.ClearCOMObject(tbdDoc)
            tbdDoc = Nothing
        End Try

        Return bReturnValue

    End Function

    ''' <summary>
    ''' Returns the SourceSet whose SourceTBD path matches strPath, ignoring case, or a new one
    ''' appended to SourceSets. Either way the set is tied to this building, unmarked for removal
    ''' and has its TotalVolume reset to 0. Callers then rebuild that total zone by zone.
    ''' </summary>
    Function FindSourceSet(ByVal strPath As String, ByVal tbddoc As TBDDocument)

        Dim S As SourceSet = Nothing

        For i = 0 To SourceSets.Count - 1

            S = SourceSets.Item(i)

            ' On a match, the stored path takes the casing of strPath, and the timestamps and 3D
            ' path are read again from disk and from the document.
            If S IsNot Nothing And S.SourceTBD.FilePath.ToLower = strPath.ToLower Then

                S.SourceTBD.FilePath = strPath
                S.SourceTBD.LastModified = System.IO.File.GetLastWriteTime(strPath)
                S.SourceT3D.FilePath = tbddoc.Building.path3DFile

                ' When the document has no 3D path, the stored 3D LastModified keeps its previous
                ' value.
                If S.SourceT3D.FilePath <> "" Then
                    S.SourceT3D.LastModified = System.IO.File.GetLastWriteTime(tbddoc.Building.path3DFile)
                End If
                S.Building = Me
                S.bRemove = False
                S.TotalVolume = 0
                FindSourceSet = S
                Exit Function

            End If

        Next

        ' A new set points its notional TBD and notional 3D file at the same paths and timestamps
        ' as the source ones.
        S = New SourceSet
        S.SourceTBD.FilePath = strPath
        S.SourceTBD.LastModified = System.IO.File.GetLastWriteTime(strPath)
        S.NotionalTBD.FilePath = strPath
        S.NotionalTBD.LastModified = S.SourceTBD.LastModified

        If tbddoc.Building.path3DFile <> "" Then
            S.SourceT3D.FilePath = tbddoc.Building.path3DFile
            S.SourceT3D.LastModified = System.IO.File.GetLastWriteTime(tbddoc.Building.path3DFile)
            S.NotionalT3D.FilePath = tbddoc.Building.path3DFile
            S.NotionalT3D.LastModified = S.SourceT3D.LastModified
        End If

        S.Building = Me
        S.bRemove = False
        S.TotalVolume = 0

        ' The set was only just created, so this check stops a double add only if
        ' SourceSets.Contains treats separate instances as equal.
        If SourceSets.Contains(S) = False Then
            SourceSets.Add(S)
        End If
        FindSourceSet = S

    End Function

    ''' <summary>
    ''' Mark phase of the removal sweep. Everything is flagged here, the import clears the flag on
    ''' items it sees again, and the CheckXXbRemove routines delete whatever is still flagged.
    ''' </summary>
    Sub SetbRemoveTrue(ByRef mySourceSet As SourceSet)

        For Each BE As BuildingElement In mySourceSet.BuildingElements
            BE.bRemove = True
        Next

        For Each z As Zone In mySourceSet.Zones
            z.bRemove = True
        Next

        For Each zg As ZoneGroup In mySourceSet.ZoneGroups
            zg.bRemove = True
        Next

    End Sub

    Sub CheckBEbRemove(ByRef mySourceSet As SourceSet)

        Dim BE As BuildingElement = Nothing

        ' The loop runs from the end to the start, so removing an item does not shift the indexes
        ' still to be visited. The same pattern is used for zones and zone groups.
        For i As Integer = mySourceSet.BuildingElements.Count - 1 To 0 Step -1
            BE = mySourceSet.BuildingElements.Item(i)
            If BE.bRemove Then
                mySourceSet.BuildingElements.Remove(BE)
                BE = Nothing
            End If
        Next

    End Sub

    ''' <summary>
    ''' Sweeps marked zones from the source set. Each zone's TPDx counterpart, found by GUID, is
    ''' also taken out of its system and out of the TPDx zone list.
    ''' </summary>
    Sub CheckZonebRemove(ByRef mySourceSet As SourceSet)

        Dim myZone As Zone = Nothing
        Dim tpdZ As TPDx.Zone

        For i As Integer = mySourceSet.Zones.Count - 1 To 0 Step -1
            myZone = mySourceSet.Zones.Item(i)
            If myZone.bRemove Then
                tpdZ = TPDxSource.ZoneByGUID(myZone.GUID)
                If tpdZ IsNot Nothing Then
                    If tpdZ.System IsNot Nothing Then
                        ' The system is kept in a local so that it can still be checked for
                        ' emptiness after the zone has been removed from it.
                        Dim tpdsystem = tpdZ.System
                        tpdZ.System.RemoveZone(tpdZ)
                        ' If this was the last zone of the system then remove the system from TPD
                        If tpdsystem.Zones.Count = 0 Then
                            ' A system left with no zones is removed too; this goes through
                            ' Project.Building rather than through the source set's building.
                            Project.Building.TPDxSource.Systems.Remove(tpdsystem)
                        End If
                    End If
                    ' Zones with no TPDx counterpart skip this block and are only removed from the
                    ' source set.
                    mySourceSet.Building.TPDxSource.Zones.Remove(tpdZ)
                    tpdZ = Nothing
                End If
                mySourceSet.Zones.Remove(myZone)
                myZone = Nothing
            End If
        Next

    End Sub

    ''' <summary>
    ''' Sweeps zone groups still flagged after the import, in the same reverse order as the other
    ''' sweeps.
    ''' </summary>
    Sub CheckZGbRemove(ByRef mySourceSet As SourceSet)

        Dim ZG As ZoneGroup = Nothing

        For i As Integer = mySourceSet.ZoneGroups.Count - 1 To 0 Step -1
            ZG = mySourceSet.ZoneGroups.Item(i)
            If ZG.bRemove Then
                mySourceSet.ZoneGroups.Remove(ZG)
                ZG = Nothing
            End If
        Next

    End Sub

    ''' <summary>
    ''' Refreshes an existing zone from its TBD zone. If the NCM activity is unchanged, only values
    ''' derived from the activity are refreshed and user lighting choices are kept. If it has
    ''' changed, the zone is reset to the same defaults NewSourceSetZone gives. Errors are shown in
    ''' a message box and swallowed, which can leave the zone partly updated.
    ''' </summary>
    Sub UpdateSourceSetZone(ByRef mySourceSet As SourceSet, ByRef myZone As Zone, ByVal tbdZone As TBD.zone, ByVal tbdBuilding As TBD.Building, ByVal thread As BackgroundWorker)

        Try

            myZone.Name = tbdZone.name
            myZone.Area = tbdZone.floorArea
            myZone.Volume = tbdZone.volume
            myZone.WallFloorAreaRatio = tbdZone.wallFloorAreaRatio
            myZone.bRemove = False

            ' Adds to the total that FindSourceSet set to 0, so after a full pass it holds this
            ' load's summed zone volume.
            mySourceSet.TotalVolume += tbdZone.volume

            myZone.UserDaylightFactor = tbdZone.daylightFactor


            ' Only a positive factor counts as user-supplied. Zero or negative values are stored
            ' as 0 with the flag cleared.
            If myZone.UserDaylightFactor > 0 Then

                myZone.bUserDaylightFactor = True

            Else

                myZone.UserDaylightFactor = 0
                myZone.bUserDaylightFactor = False

            End If

            Dim tbdIC As TBD.InternalCondition = Nothing

            ' When GetNCMIC returns Nothing, the zone keeps its geometry refresh and all of its
            ' previous lighting and activity settings.
            tbdIC = GetNCMIC(tbdBuilding, tbdZone, thread)

            Dim MyActivityData As ActivityData = Nothing

            If tbdIC IsNot Nothing Then

                MyActivityData = Project.ActivityLookupv4_1d(tbdIC.GetInternalGain.activityID)

                If MyActivityData IsNot Nothing Then

                    ' Same activity: daylight control, lamp efficacy, minimum percentage and the
                    ' other user-editable settings are left untouched.
                    If myZone.ActivityID = tbdIC.GetInternalGain.activityID Then

                        ' Update Zone Data for an existing Zone thats un-changed icwise 

                        myZone.TopLitSideLit = MyActivityData.TopLitSideLit
                        myZone.dhw = tbdIC.GetInternalGain.domesticHotWater
                        myZone.IsCorridorCirculationArea = MyActivityData.isCorridororCirculation
                        myZone.IsOfficeStorageSpace = MyActivityData.isOfficeStorageSpace

                        myZone.TargetIlluminance = tbdIC.GetInternalGain.targetIlluminance

                        ' Fresh air rate from people density and floor area
                        Dim dPeople As Double = (MyActivityData.PeopleDensity * tbdZone.floorArea)
                        ' The people count is density times floor area. Example: freshAirRate 10,
                        ' PeopleDensity 0.1 and floorArea 50 give 5 people, FARmax 50 and FARlower
                        ' 30 (60 percent).
                        myZone.FARmax = tbdIC.GetInternalGain.freshAirRate * dPeople
                        myZone.FARlower = myZone.FARmax * 0.6

                        ' The notional parasitic power is recalculated only for dimming
                        ' activities; ParasiticPower itself is not changed in this branch.
                        If MyActivityData.bDimming = True Then
                            myZone.NotionalParasiticPower = CalcNotionalParasiticPower(tbdZone, tbdIC.GetInternalGain.targetIlluminance)
                        Else
                            myZone.NotionalParasiticPower = 0
                        End If

                        ' Display lamp efficacy is cleared only when the activity has no display
                        ' lighting; otherwise the user's value is kept.
                        If MyActivityData.DisplayLighting <= 0 Then
                            myZone.DisplayLightingLampEfficacy = 0
                        End If

                        If MyActivityData.intSolarGainCheck = 0 Then

                            myZone.bSolarGainCheck = False
                        Else

                            myZone.bSolarGainCheck = True

                        End If

                    Else

                        ' Set Zone Data for an existing zone thats changed icwise
                        myZone.ActivityID = tbdIC.GetInternalGain.activityID
                        ' Changed activity: from here the zone receives the full set of defaults
                        ' used for a brand-new zone.
                        myZone.dhw = tbdIC.GetInternalGain.domesticHotWater


                        myZone.TopLitSideLit = MyActivityData.TopLitSideLit

                        ' Roof-lit activities get a back-space sensor, which in turn sets the
                        ' dimming minimum percentage to 0 instead of 50.
                        If myZone.TopLitSideLit = LitType.Roof_Lit Then
                            myZone.bBackSpaceSensor = True
                        Else
                            myZone.bBackSpaceSensor = False
                        End If

                        myZone.APD = APDType.None
                        myZone.AreaCutOff = 30

                        If MyActivityData.intSolarGainCheck = 0 Then

                            myZone.bSolarGainCheck = False
                        Else

                            myZone.bSolarGainCheck = True

                        End If

                        myZone.TargetIlluminance = tbdIC.GetInternalGain.targetIlluminance

                        If MyActivityData.bDimming = True Then

                            myZone.DaylightControl = DaylightControlType.PhotocellDimming
                            myZone.NotionalParasiticPower = CalcNotionalParasiticPower(tbdZone, tbdIC.GetInternalGain.targetIlluminance)
                            myZone.MinIlluminance = 0.0

                            If myZone.bBackSpaceSensor = True Then
                                myZone.MinimumPercentage = 0
                            Else
                                myZone.MinimumPercentage = 50
                            End If

                        Else

                            ' Without dimming, corridors get no daylight control and other spaces
                            ' get manual control; both get MinimumPercentage 100 and zero notional
                            ' parasitic power.
                            If MyActivityData.isCorridororCirculation = True Then
                                myZone.DaylightControl = DaylightControlType.None
                                myZone.NotionalParasiticPower = 0
                                myZone.MinimumPercentage = 100
                            Else
                                myZone.DaylightControl = DaylightControlType.Manual
                                myZone.NotionalParasiticPower = 0
                                myZone.MinimumPercentage = 100
                            End If

                        End If

                        myZone.bEfficacyLightingFunc = True
                        myZone.LampType = ZoneLampType.UserDefined
                        myZone.LampEfficacy = 55

                        If MyActivityData.isOfficeStorageSpace = True Then
                            ' The default lamp efficiency per 100 lux depends only on the office
                            ' or storage flag: 3.75 for those spaces, 5.2 for all others.
                            myZone.LampEfficiencyPer100Lux = 3.75
                        Else
                            myZone.LampEfficiencyPer100Lux = 5.2
                        End If

                        If MyActivityData.DisplayLighting > 0 Then
                            myZone.DisplayLightingLampEfficacy = 22
                        Else
                            myZone.DisplayLightingLampEfficacy = 0
                        End If

                        myZone.DisplayLightingATS = False

                        myZone.IsCorridorCirculationArea = MyActivityData.isCorridororCirculation
                        myZone.IsExternal = False
                        myZone.IsOfficeStorageSpace = MyActivityData.isOfficeStorageSpace

                        ' ParasiticPower is set from the notional calculation whether or not the
                        ' activity dims, unlike NotionalParasiticPower above.
                        myZone.ParasiticPower = CalcNotionalParasiticPower(tbdZone, tbdIC.GetInternalGain.targetIlluminance)

                        myZone.PhotocellOnTimerClock = False

                        ' Fresh air rate from people density and floor area
                        myZone.FARmax = tbdIC.GetInternalGain.freshAirRate * (MyActivityData.PeopleDensity * tbdZone.floorArea)
                        myZone.FARlower = myZone.FARmax * 0.6

                    End If

                Else

                    ' ICs that are not found in the activity lookup are reported through the
                    ' worker with code -2, except the one named "Unoccupied and Unconditioned",
                    ' which is accepted silently.
                    If tbdIC.name <> "Unoccupied and Unconditioned" Then
                        If thread IsNot Nothing Then thread.ReportProgress(-2, tbdIC.name & " is not an NCM Internal Condition")
                    End If

                End If

            End If


        Catch ex As Exception

            ' The exception is shown and swallowed, so the caller carries on with the next zone.
            MsgBox("Error: " & ex.Message, MsgBoxStyle.OkOnly, "Error")
        End Try


    End Sub

    ''' <summary>
    ''' Builds a Zone from a TBD zone with default lighting settings and appends it to the source
    ''' set. It returns the zone even when something failed. If an exception stops it before the
    ''' append, the partly built zone is returned but is not in mySourceSet.Zones.
    ''' </summary>
    Function NewSourceSetZone(ByRef mySourceSet As SourceSet, ByVal tbdZone As TBD.zone, ByVal tbdBuilding As TBD.Building, ByVal thread As BackgroundWorker) As Zone

        Dim myZone As Zone = Nothing

        Try

            myZone = New Zone

            ' The volume is counted before the zone is built, so it stays in the total even if a
            ' later step throws.
            mySourceSet.TotalVolume += tbdZone.volume
            myZone.GUID = tbdZone.GUID
            myZone.Name = tbdZone.name
            myZone.Area = tbdZone.floorArea
            myZone.Volume = tbdZone.volume
            myZone.WallFloorAreaRatio = tbdZone.wallFloorAreaRatio
            myZone.bRemove = False

            myZone.UserDaylightFactor = tbdZone.daylightFactor


            If myZone.UserDaylightFactor > 0 Then

                myZone.bUserDaylightFactor = True

            Else

                myZone.UserDaylightFactor = 0
                myZone.bUserDaylightFactor = False

            End If

            Dim tbdIC As TBD.InternalCondition = Nothing

            tbdIC = GetNCMIC(tbdBuilding, tbdZone, thread)

            If tbdIC IsNot Nothing Then

                ' ActivityID is stored before the lookup, so a zone whose IC is not in the
                ' activity table still keeps that activity ID.
                myZone.ActivityID = tbdIC.GetInternalGain.activityID
                myZone.dhw = tbdIC.GetInternalGain.domesticHotWater

                Dim MyActivityData As ActivityData = Nothing

                ' Look-up activity data
                MyActivityData = Project.ActivityLookupv4_1d(myZone.ActivityID)

                If MyActivityData IsNot Nothing Then

                    myZone.TopLitSideLit = MyActivityData.TopLitSideLit

                    If myZone.TopLitSideLit = LitType.Roof_Lit Then
                        myZone.bBackSpaceSensor = True
                    Else
                        myZone.bBackSpaceSensor = False
                    End If

                    myZone.APD = APDType.None
                    myZone.AreaCutOff = 30

                    If MyActivityData.intSolarGainCheck = 0 Then

                        myZone.bSolarGainCheck = False
                    Else

                        myZone.bSolarGainCheck = True

                    End If

                    myZone.TargetIlluminance = tbdIC.GetInternalGain.targetIlluminance

                    If MyActivityData.bDimming = True Then

                        myZone.DaylightControl = DaylightControlType.PhotocellDimming
                        myZone.NotionalParasiticPower = CalcNotionalParasiticPower(tbdZone, tbdIC.GetInternalGain.targetIlluminance)
                        myZone.MinIlluminance = 0.0

                        If myZone.bBackSpaceSensor = True Then
                            myZone.MinimumPercentage = 0
                        Else
                            myZone.MinimumPercentage = 50
                        End If

                    Else

                        If MyActivityData.isCorridororCirculation = True Then
                            myZone.DaylightControl = DaylightControlType.None
                            myZone.NotionalParasiticPower = 0
                            myZone.MinimumPercentage = 100
                        Else
                            myZone.DaylightControl = DaylightControlType.Manual
                            myZone.NotionalParasiticPower = 0
                            myZone.MinimumPercentage = 100
                        End If

                    End If

                    myZone.bEfficacyLightingFunc = True
                    myZone.LampType = ZoneLampType.UserDefined
                    myZone.LampEfficacy = 55

                    If MyActivityData.isOfficeStorageSpace = True Then
                        myZone.LampEfficiencyPer100Lux = 3.75
                    Else
                        myZone.LampEfficiencyPer100Lux = 5.2
                    End If

                    If MyActivityData.DisplayLighting > 0 Then
                        myZone.DisplayLightingLampEfficacy = 22
                    Else
                        myZone.DisplayLightingLampEfficacy = 0
                    End If

                    myZone.DisplayLightingATS = False

                    myZone.IsCorridorCirculationArea = MyActivityData.isCorridororCirculation
                    myZone.IsExternal = False
                    myZone.IsOfficeStorageSpace = MyActivityData.isOfficeStorageSpace

                    myZone.ParasiticPower = CalcNotionalParasiticPower(tbdZone, tbdIC.GetInternalGain.targetIlluminance)

                    myZone.PhotocellOnTimerClock = False

                    ' Fresh air rate from people density and floor area
                    myZone.FARmax = tbdIC.GetInternalGain.freshAirRate * (MyActivityData.PeopleDensity * tbdZone.floorArea)
                    myZone.FARlower = myZone.FARmax * 0.6


                Else

                    ' This is reported with code -1, while UpdateSourceSetZone uses -2 for the
                    ' same condition.
                    If tbdIC.name <> "Unoccupied and Unconditioned" Then
                        If thread IsNot Nothing Then thread.ReportProgress(-1, tbdIC.name & " is not an NCM Internal Condition")
                    End If

                End If

            End If

            ' Zones whose IC is missing or not in the lookup are still added, holding only their
            ' GUID, geometry and daylight factor.
            mySourceSet.Zones.Add(myZone)

        Catch ex As Exception

            MsgBox("Error: " & ex.Message, MsgBoxStyle.OkOnly, "Error")

        End Try

        ' Returns Nothing only if the Zone constructor itself throws.
        Return myZone

    End Function

#End Region

End Class
