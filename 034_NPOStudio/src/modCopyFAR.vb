' Copies each zone's fresh-air value from one simulation document in a project to the project's
' other documents. CopyFARValues picks a source file set by choice, reads it with FillFARColl into
' a collection of zone records keyed by zone GUID and closes it. It then opens each target file,
' lets WriteFARValues apply the matching values, and saves and closes it. With choice 1 the
' proposed file feeds the four baseline files; with 2 to 5 one baseline file feeds the proposed
' file. A single document object is reused for every file, so each file is closed before the next
' one is opened.
Imports System.Collections.ObjectModel
Imports NPOData

Module modCopyFAR
    ''' <summary>
    ''' choice picks the source: 1 proposed, 2 baseline0, 3 baseline90, 4 baseline180, 5
    ''' baseline270. Any other value leaves the collection empty, so the proposed file is still
    ''' opened and saved, but no zone matches and no value changes.
    ''' </summary>
    Public Sub CopyFARValues(choice As Short, myProject As NPOData.Project)
        Dim myFARColl As New Collection(Of clsZoneFA)
        Dim myTPDDoc As New TPD.TPDDoc

        ' Only the first file in the chosen set whose name ends in ".tpd" is read, and the match
        ' is case-sensitive, so a name ending in ".TPD" is passed over.
        If choice = 1 Then
            'Fill the collection with the values from the proposed file
            For Each foundfile In myProject.ProposedFiles
                If foundfile.FileName.EndsWith(".tpd") Then
                    myTPDDoc.OpenReadOnly(foundfile.FilePath)
                    FillFARColl(myFARColl, myTPDDoc)
                    Exit For
                End If
            Next
        ElseIf choice = 2 Then
            'Fill the collection with the values from the baseline0 file
            For Each foundfile In myProject.Baseline0Files
                If foundfile.FileName.EndsWith(".tpd") Then
                    myTPDDoc.OpenReadOnly(foundfile.FilePath)
                    FillFARColl(myFARColl, myTPDDoc)
                    Exit For
                End If
            Next
        ElseIf choice = 3 Then
            'Fill the collection with the values from the baseline90 file
            For Each foundfile In myProject.Baseline90Files
                If foundfile.FileName.EndsWith(".tpd") Then
                    myTPDDoc.OpenReadOnly(foundfile.FilePath)
                    FillFARColl(myFARColl, myTPDDoc)
                    Exit For
                End If
            Next
        ElseIf choice = 4 Then
            'Fill the collection with the values from the baseline180 file
            For Each foundfile In myProject.Baseline180Files
                If foundfile.FileName.EndsWith(".tpd") Then
                    myTPDDoc.OpenReadOnly(foundfile.FilePath)
                    FillFARColl(myFARColl, myTPDDoc)
                    Exit For
                End If
            Next
        ElseIf choice = 5 Then
            'Fill the collection with the values from the baseline270 file
            For Each foundfile In myProject.Baseline270Files
                If foundfile.FileName.EndsWith(".tpd") Then
                    myTPDDoc.OpenReadOnly(foundfile.FilePath)
                    FillFARColl(myFARColl, myTPDDoc)
                    Exit For
                End If
            Next
        End If
        ' The source is closed here, before any target is opened, because the same document object
        ' is opened again for each target below.
        myTPDDoc.Close()


        If choice = 1 Then
            ' For choice 1 the targets are the first .tpd of each baseline set, in the order 0,
            ' 90, 180, 270; a set with no .tpd file adds no target.
            Dim mylst As New Collections.Generic.List(Of NPOData.FileDetails)

            'fill list with all nonfactor files
            For Each foundfile In myProject.Baseline0Files
                If foundfile.FileName.EndsWith(".tpd") Then
                    mylst.Add(foundfile)
                    Exit For
                End If
            Next
            For Each foundfile In myProject.Baseline90Files
                If foundfile.FileName.EndsWith(".tpd") Then
                    mylst.Add(foundfile)
                    Exit For
                End If
            Next
            For Each foundfile In myProject.Baseline180Files
                If foundfile.FileName.EndsWith(".tpd") Then
                    mylst.Add(foundfile)
                    Exit For
                End If
            Next
            For Each foundfile In myProject.Baseline270Files
                If foundfile.FileName.EndsWith(".tpd") Then
                    mylst.Add(foundfile)
                    Exit For
                End If
            Next

            'Open other files and put the collected data back into the files
            For Each foundfile In mylst
                myTPDDoc.Open(foundfile.FilePath)
                WriteFARValues(myFARColl, myTPDDoc)
                myTPDDoc.Save()
                myTPDDoc.Close()
            Next
        Else
            'Open other files and put the collected data back into the files
            For Each foundfile In myProject.ProposedFiles
                If foundfile.FileName.EndsWith(".tpd") Then
                    myTPDDoc.Open(foundfile.FilePath)
                    WriteFARValues(myFARColl, myTPDDoc)
                    myTPDDoc.Save()
                    myTPDDoc.Close()
                    Exit For
                End If
            Next
        End If

        ' Called once, after every open and close cycle, because one document object served every
        ' file.
        EDSL.Controls.FileAccess.ClearCOMObject(myTPDDoc) ' the stand-in is no COM object
    End Sub

    ''' <summary>
    ''' Walks plant rooms, then systems, then components, using 1-based indexes. It adds one record
    ''' for each system zone that sits directly in a system or one level inside a component group;
    ''' zones nested deeper are not visited. Records are appended in traversal order, which
    ''' WriteFARValues relies on when GUIDs repeat.
    ''' </summary>
    Public Sub FillFARColl(ByRef myFARColl As Collection(Of clsZoneFA), myTPDDoc As TPD.TPDDoc)
        Dim myPlantRoom As TPD.PlantRoom
        Dim mySystem As TPD.System
        Dim mySystemZone As TPD.SystemZone = Nothing
        Dim myComponentGroup As TPD.ComponentGroup = Nothing
        Dim myZone As TPD.ZoneLoad = Nothing

        Dim myZoneFA As clsZoneFA

        Dim myEnergyCentre As TPD.EnergyCentre = myTPDDoc.EnergyCentre

        For erdsx = 1 To myEnergyCentre.GetPlantRoomCount()
            myPlantRoom = myEnergyCentre.GetPlantRoom(erdsx)
            For erdsy = 1 To myPlantRoom.GetSystemCount()
                mySystem = myPlantRoom.GetSystem(erdsy)
                For erdscvars = 1 To mySystem.GetComponentCount()
                    If TypeOf mySystem.GetComponent(erdscvars) Is TPD.SystemZone Then
                        mySystemZone = mySystem.GetComponent(erdscvars)
                        ' Only the first zone load of each system zone is used, fetched through a
                        ' late-bound call on CObj. If that call throws, the zone is skipped and
                        ' gets no record.
                        Try
                            myZone = CObj(mySystemZone).GetZoneLoad(1)
                        Catch ex As Exception
                            ' Continue For here moves on to the next component of the system.
                            Continue For
                        End Try
                        myZoneFA = New clsZoneFA
                        ' A zone with no fresh-air sizing is recorded as 0, so writing it later
                        ' sets an explicit value of 0 instead of leaving the target zone unsized.
                        If mySystemZone.FreshAir.Type = TPD.tpdSizedVariable.tpdSizedVariableNone Then
                            myZoneFA.FARValue = 0
                        Else
                            myZoneFA.FARValue = mySystemZone.FreshAir.Value
                        End If
                        myZoneFA.ZoneGUID = myZone.GUID
                        myZoneFA.ZoneName = myZone.Name
                        myFARColl.Add(myZoneFA)
                    ElseIf TypeOf mySystem.GetComponent(erdscvars) Is TPD.ComponentGroup Then
                        myComponentGroup = mySystem.GetComponent(erdscvars)
                        For erdscg = 1 To myComponentGroup.GetComponentCount()
                            If TypeOf myComponentGroup.GetComponent(erdscg) Is TPD.SystemZone Then
                                mySystemZone = myComponentGroup.GetComponent(erdscg)
                                Try
                                    myZone = CObj(mySystemZone).GetZoneLoad(1)
                                Catch ex As Exception
                                    ' Inside the group, Continue For moves on to the next group
                                    ' member, so only this zone is skipped.
                                    Continue For
                                End Try
                                myZoneFA = New clsZoneFA
                                If mySystemZone.FreshAir.Type = TPD.tpdSizedVariable.tpdSizedVariableNone Then
                                    myZoneFA.FARValue = 0
                                Else
                                    myZoneFA.FARValue = mySystemZone.FreshAir.Value
                                End If
                                myZoneFA.ZoneGUID = myZone.GUID
                                myZoneFA.ZoneName = myZone.Name
                                myFARColl.Add(myZoneFA)
                            End If
                        Next
                    End If
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' Uses the same traversal as FillFARColl and matches each system zone to a record by GUID
    ''' only; the stored zone name plays no part. A zone with no matching record keeps its existing
    ''' fresh-air setting.
    ''' </summary>
    Public Sub WriteFARValues(myFARColl As Collection(Of clsZoneFA), ByRef myTPDDoc As TPD.TPDDoc)
        Dim myPlantRoom As TPD.PlantRoom
        Dim mySystem As TPD.System
        Dim mySystemZone As TPD.SystemZone = Nothing
        Dim myComponentGroup As TPD.ComponentGroup = Nothing
        Dim myZone As TPD.ZoneLoad = Nothing

        Dim myZoneFA As clsZoneFA

        Dim myEnergyCentre As TPD.EnergyCentre = myTPDDoc.EnergyCentre

        For erdsx = 1 To myEnergyCentre.GetPlantRoomCount()
            myPlantRoom = myEnergyCentre.GetPlantRoom(erdsx)
            For erdsy = 1 To myPlantRoom.GetSystemCount()
                mySystem = myPlantRoom.GetSystem(erdsy)
                For erdscvars = 1 To mySystem.GetComponentCount()
                    If TypeOf mySystem.GetComponent(erdscvars) Is TPD.SystemZone Then
                        mySystemZone = mySystem.GetComponent(erdscvars)
                        Try
                            myZone = CObj(mySystemZone).GetZoneLoad(1)
                        Catch ex As Exception
                            Continue For
                        End Try
                        myZoneFA = Nothing
                        ' A linear search in which the first record with an equal GUID wins. If
                        ' two source zones share a GUID, the one found earlier in traversal
                        ' supplies the value.
                        For Each myzfaSearch As clsZoneFA In myFARColl
                            If myzfaSearch.ZoneGUID = myZone.GUID Then
                                myZoneFA = myzfaSearch
                                Exit For
                            End If
                        Next
                        If myZoneFA IsNot Nothing Then
                            ' The type is forced to a fixed value before the number is set, so an
                            ' earlier sized or unsized setting in the target is replaced. For
                            ' example, a source zone recorded as 0 becomes a fixed value of 0.
                            mySystemZone.FreshAir.Type = TPD.tpdSizedVariable.tpdSizedVariableValue
                            mySystemZone.FreshAir.Value = myZoneFA.FARValue
                        End If
                    ElseIf TypeOf mySystem.GetComponent(erdscvars) Is TPD.ComponentGroup Then
                        myComponentGroup = mySystem.GetComponent(erdscvars)
                        For erdscg = 1 To myComponentGroup.GetComponentCount()
                            If TypeOf myComponentGroup.GetComponent(erdscg) Is TPD.SystemZone Then
                                mySystemZone = myComponentGroup.GetComponent(erdscg)
                                Try
                                    myZone = CObj(mySystemZone).GetZoneLoad(1)
                                Catch ex As Exception
                                    Continue For
                                End Try
                                myZoneFA = Nothing
                                For Each myzfaSearch As clsZoneFA In myFARColl
                                    If myzfaSearch.ZoneGUID = myZone.GUID Then
                                        myZoneFA = myzfaSearch
                                        Exit For
                                    End If
                                Next
                                If myZoneFA IsNot Nothing Then
                                    mySystemZone.FreshAir.Type = TPD.tpdSizedVariable.tpdSizedVariableValue
                                    mySystemZone.FreshAir.Value = myZoneFA.FARValue
                                End If
                            End If
                        Next
                    End If
                Next
            Next
        Next
    End Sub
End Module
