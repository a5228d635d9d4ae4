Imports TAS3D
Imports TasPeerWCFComm

''' <summary>
''' The module-level state below is shared by all callers. sort resets it, and assignGroupt3d reads
''' and updates it during recursion.
''' </summary>
Public Module t3dSplit

    Public Event progressUpdated(ByVal percent As Integer)
    Public Event progressMessage(ByVal msg As String)
    ''' <summary>
    ''' Maps a zone GUID to its group number, where -1 means not yet assigned.
    ''' </summary>
    Friend sortList As Dictionary(Of String, Integer)
    Friend numZonesInCurGroup As Integer = 0
    Friend curGroup As Integer = 1
    ''' <summary>
    ''' Maps a T3D element GUID to its transparent flag. assignGroupt3d uses it to keep zones
    ''' together across glazing.
    ''' </summary>
    Friend transElements As Dictionary(Of String, Boolean)

    '                       Using Data from T3d open
    '               Save the data to a tbd file so that import can be done on that file
    '              store this tbd as individial buildings in a temp folder
    '               the outputs should be:
    '               a list of tbds to import
    '               a list of tbds to insert in in tbd (ordered by zone ID)
    '               Open t3d
    '                   -when doing data look for a colour set stop it form being any of them
    '                   -add that to a exclusion list of all colours used.
    '                    when setting Z
    '                   -set the colour of the zone
    '                   get the colour from a system that will generate X different colours and cycle through them for each zone, this will act as the Z value.

    Public Function split(ByRef t3dFile As T3DDocument, ByVal outDirectory As String, ByVal zoneSortList As Dictionary(Of String, Integer)) As Boolean


        ' zoneSortList must not be empty, because Max throws on an empty collection. Groups are
        ' expected to be numbered 1 to this value.
        Dim maxSplitNum As Integer = zoneSortList.Values.Max
        Dim sourceT3dPath As String = t3dFile.filePath
        Dim destT3dPath As String = ""
        Dim editT3D As T3DDocument = Nothing
        Dim curZoneNum As Integer = 1

        Dim curZone As Zone = Nothing
        Dim zonesToDelete As Microsoft.VisualBasic.Collection = Nothing

        If checkValidDirectory(outDirectory) = False Then Throw New Exception("Unsuitable Output Directory")
        If t3dFile Is Nothing Then Throw New Exception("Invalid T3D")


        '       Save source file for safety's sake
        '       save as numbered t3ds first for speed of the set.
        RaiseEvent progressMessage("Creating baby T3Ds")
        ' Each group first gets a full copy of the model as "<group>.t3d". Any older file with
        ' that name is replaced.
        For i = 1 To maxSplitNum
            destT3dPath = My.Computer.FileSystem.CombinePath(outDirectory, i.ToString + ".t3d")
            If IO.File.Exists(destT3dPath) = True Then
                IO.File.Delete(destT3dPath)
            End If
            t3dFile.Save(destT3dPath)
            RaiseEvent progressUpdated(CInt((i / maxSplitNum) * 100.0))
        Next

        t3dFile.Save(sourceT3dPath)

        '       create t3d instance remove the zones we don't want
        editT3D = AutomationHelper.CreateInstanceT3D(10, 50)
        Try
        For i = 1 To maxSplitNum

            destT3dPath = My.Computer.FileSystem.CombinePath(outDirectory, i.ToString + ".t3d")

            editT3D.Open(destT3dPath)



            '       delete any zones with the wrong group No
            '       Import them by group no
            zonesToDelete = New Microsoft.VisualBasic.Collection
            curZoneNum = 1

            RaiseEvent progressMessage("Deleting unwanted zones")

            ' T3D zones are numbered from 1, and the scan stops at the first missing number. Zones
            ' whose GUID is absent from zoneSortList are kept in every output file.
            Do While editT3D.Building.GetZone(curZoneNum) IsNot Nothing
                curZone = editT3D.Building.GetZone(curZoneNum)
                If zoneSortList.ContainsKey(editT3D.Building.GetZone(curZoneNum).GUID) AndAlso zoneSortList(editT3D.Building.GetZone(curZoneNum).GUID) <> i Then
                    zonesToDelete.Add(curZone)
                End If
                curZoneNum += 1
            Loop

            '       You cant delete in an enumerator foreach loop (EnumBreakException)
            For Each zoneToDelete As Zone In zonesToDelete
                zoneToDelete.Delete()
            Next


            editT3D.Save(destT3dPath)
            RaiseEvent progressUpdated(CInt((i / maxSplitNum) * 100.0))

        Next
        Finally
            closeObject(editT3D)
        End Try
        RaiseEvent progressUpdated(100)
        RaiseEvent progressMessage("Finished.")
        Return True


    End Function

    ''' <summary>
    ''' ZonesPerFile is a soft limit. Zones linked to the current group are all pulled into it, so a
    ''' group can grow past the limit.
    ''' </summary>
    Public Function sort(ByVal t3dFile As T3DDocument, ByVal ZonesPerFile As Integer, Optional ByVal tempDirectory As String = "temp") As Dictionary(Of String, Integer)
        Dim utilityTBD As TBD.TBDDocument
        Dim curZone As TBD.zone = Nothing
        Dim curZoneNum As Integer = 0
        Dim utilityTbdPath As String = My.Computer.FileSystem.CombinePath(tempDirectory, "temp.tbd")
        Dim t3dZonenum As Integer = 1
        Dim totalZones As Integer
        transElements = New Dictionary(Of String, Boolean)
        sortList = New Dictionary(Of String, Integer)

        '   Build a temporary database of which T3D elements are transparent

        ' to ensure sillicones and other attached elements are not put in separate groups
        ' ie if they are attached to a glass element at some depth.

        'when importing we can reference the built t3d and see 
        ' if there is a solid/transparent boolean flag and be certain to keep those together


        If t3dFile Is Nothing Then Throw New Exception("Invalid T3D")
        ' T3D elements are numbered from 1. A duplicate element GUID makes Add throw.
        Do While t3dFile.Building.GetElement(t3dZonenum) IsNot Nothing
            Dim curElement As Element = t3dFile.Building.GetElement(t3dZonenum)

            transElements.Add(curElement.GUID, curElement.transparent)
            t3dZonenum += 1
        Loop

        '       Create the temp directory for utility 
        If IO.Directory.Exists(tempDirectory) = False Then
            MkDir(tempDirectory)
        End If

        '       remove the utility tbd path for safety - so not checking if saving to current doc.
        If IO.File.Exists(utilityTbdPath) = True Then
            IO.File.Delete(utilityTbdPath)
        End If

        '       Export the t3d
        RaiseEvent progressMessage("Generating TBD")
        ' Handlers must accept -1 here, a value outside 0 to 100.
        RaiseEvent progressUpdated(-1)
        t3dFile.ExportNew(1, 1, 1, 1, 0, 1, utilityTbdPath, 0, 0, 0)


        '       Open the t3d in a tbd object.
        '       SORTING :-
        '        Need utility T3d database we query to see what the current zone is ID list is

        utilityTBD = New TBD.TBDDocumentClass
        If Not utilityTBD.open(utilityTbdPath) Then Throw New Exception("Sort: Could not open generated TBD.")

        totalZones = countZonesInTBD(utilityTBD)

        RaiseEvent progressMessage("Generating Dictionary..")

        ' TBD zones are numbered from 0. All of them get -1 before grouping, so the lookups in
        ' assignGroupt3d find every zone.
        For i = 0 To totalZones - 1
            sortList.Add(utilityTBD.Building.GetZone(i).GUID, -1)
        Next

        curGroup = 1
        numZonesInCurGroup = 0

        RaiseEvent progressMessage("Sorting Zones...")
        For i = 0 To totalZones - 1
            curZone = utilityTBD.Building.GetZone(i)


            '       make it so that the next group is being built if
            '       the zone amount has been reached.
            If numZonesInCurGroup >= ZonesPerFile Then
                curGroup += 1
                numZonesInCurGroup = 0
            End If

            ' Skips zones that an earlier recursion already placed.
            If sortList.Item(curZone.GUID) = -1 Then

                assignGroupt3d(curZone)

                If i Mod 5 = 0 Then RaiseEvent progressUpdated(CInt((i / totalZones) * 100.0))
            End If


        Next

        closeObject(utilityTBD)
        RaiseEvent progressUpdated(100)
        RaiseEvent progressMessage("Finished.")
        Return sortList


    End Function

    ''' <summary>
    ''' Only the default relative path is resolved against the current directory and cleared first.
    ''' A caller-supplied path is written as given.
    ''' </summary>
    Public Function colourSource(ByRef t3dDoc As T3DDocument, ByVal sortList As Dictionary(Of String, Integer), Optional ByVal outPath As String = "temp\coloured.t3d") As Boolean

        Dim curColor As Long = 0
        Dim curNum As Integer = 0
        Dim curGUID As String = ""
        ' sortList must not be empty, because Max throws on an empty collection.
        Dim maxGroup As Integer = sortList.Values.Max

        '       make coloured version

        If outPath = "temp\coloured.t3d" Then
            Dim value1 As String = outPath
            Dim key1 As String = My.Computer.FileSystem.CurrentDirectory
            outPath = My.Computer.FileSystem.CombinePath(key1, value1)
            If IO.File.Exists(outPath) = True Then
                IO.File.Delete(outPath)

            End If
        End If

        Dim origT3dPath = t3dDoc.filePath

        t3dDoc.Save(outPath)
        t3dDoc.Save(origT3dPath)

        RaiseEvent progressMessage("Copying and opening source t3d")

        Dim coloured As T3DDocument = AutomationHelper.CreateInstanceT3D(10, 50)
        If coloured.Open(outPath) = True Then

            Dim totalZones As Integer = countZonesInT3D(coloured)


            For zoneNum = 1 To totalZones
                '       get the zone
                Dim curZone As Zone = coloured.Building.GetZone(zoneNum)
                curGUID = curZone.GUID


                If sortList.ContainsKey(curGUID) = True Then
                    curColor = GetColour(sortList(curGUID), maxGroup)
                Else
                    ' Zones without a group are coloured black.
                    curColor = RGB(0, 0, 0)
                End If
                curZone.colour = curColor
                If zoneNum Mod 10 = 0 Then RaiseEvent progressUpdated(CInt((zoneNum / totalZones) * 100.0))

            Next
            coloured.Save(coloured.filePath)

            closeObject(coloured)

            RaiseEvent progressUpdated(100)
            RaiseEvent progressMessage("Finished.")
            Return True

        Else
            closeObject(coloured)
        End If


    End Function

    Public Function getGuidsInGroup(ByVal sortList As Dictionary(Of String, Integer), ByVal groupNumber As Integer) As List(Of String)

        Dim guidList As New List(Of String)

        Dim BuildingGuids = From kp As KeyValuePair(Of String, Integer) In sortList Where kp.Value = groupNumber Select kp.Key

        Return BuildingGuids.ToList

    End Function

    ''' <summary>
    ''' Proves the directory is writable by creating test.txt in it. An existing test.txt is
    ''' truncated, and the file is left in place.
    ''' </summary>
    Private Function checkValidDirectory(ByVal outDirectory As String) As Boolean

        Dim outFile As String = My.Computer.FileSystem.CombinePath(outDirectory, "test.txt")

        If IO.Directory.Exists(outDirectory) = False Then Return False

        Try
            IO.File.Create(outFile).Dispose()
        Catch ex As Exception

            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Counts TBD zones indexed from 0, stopping at the first gap.
    ''' </summary>
    Private Function countZonesInTBD(ByVal mybd As TBD.TBDDocument) As Integer
        Dim zoneNum As Integer = 0
        Do While mybd.Building.GetZone(zoneNum) IsNot Nothing
            zoneNum += 1
        Loop


        Return zoneNum

    End Function

    ''' <summary>
    ''' T3D zones are indexed from 1, so the loop ends one past the last zone.
    ''' </summary>
    Private Function countZonesInT3D(ByVal my3d As T3DDocument) As Integer
        Dim zoneNum As Integer = 1
        Do While my3d.Building.GetZone(zoneNum) IsNot Nothing
            zoneNum += 1
        Loop


        Return zoneNum - 1

    End Function


    ''' <summary>
    ''' Recursive flood fill that puts curZone and every zone reachable through qualifying link
    ''' surfaces into curGroup. The -1 check stops revisits. whereFrom only skips the link straight
    ''' back to the calling zone, matched by name.
    ''' </summary>
    Private Sub assignGroupt3d(ByRef curZone As TBD.zone, Optional ByVal whereFrom As String = "")

        Dim curSurface As TBD.zoneSurface = Nothing
        Dim surface As Integer = 0

        If sortList.Item(curZone.GUID) = -1 Then
            sortList.Item(curZone.GUID) = curGroup
            numZonesInCurGroup += 1
            surface = 0
            Do While curZone.GetSurface(surface) IsNot Nothing
                curSurface = curZone.GetSurface(surface)

                If curSurface.type <> TBD.SurfaceType.SurfaceType_INTERIOR Then
                    ' Ghost elements link zones regardless of transparency. Openings are the only
                    ' surfaces not followed.
                    If curSurface.buildingElement.ghost = -1 Then

                        If curSurface.type <> TBD.SurfaceType.SurfaceType_OPENING Then
                            If curSurface.linkSurface.zone.name <> whereFrom Then
                                assignGroupt3d(curSurface.linkSurface.zone, curZone.name)
                            End If
                        End If


                    ElseIf curSurface.buildingElement.name.Length >= 4 Then

                        'link windows go to the zone the trans element is going to
                        If Not (curSurface.type = TBD.SurfaceType.SurfaceType_OPENING) And curSurface.buildingElement.name.Substring(curSurface.buildingElement.name.Length - 4) = "pane" Then  'possible window
                            If curSurface.linkSurface.zone.name <> whereFrom Then
                                assignGroupt3d(curSurface.linkSurface.zone, curZone.name)
                            End If
                        End If

                        ' Elements not found in the T3D transparency map are not followed.
                        If transElements.ContainsKey(curSurface.buildingElement.GUID) Then
                            If Not (curSurface.type = TBD.SurfaceType.SurfaceType_OPENING) And transElements.Item(curSurface.buildingElement.GUID) Then
                                If curSurface.linkSurface.zone.name <> whereFrom Then
                                    assignGroupt3d(curSurface.linkSurface.zone, curZone.name)
                                End If
                            End If
                        End If

                    End If



                End If
                surface += 1
            Loop
        End If

    End Sub

    Private Function generateT3Ddictionary(ByRef t3dDoc As T3DDocument) As Dictionary(Of String, Integer)

        Dim returnDictionary As New Dictionary(Of String, Integer)
        Dim zoneCount As Integer = 0

        Do While t3dDoc.Building.GetZone(zoneCount) IsNot Nothing
            returnDictionary.Add(t3dDoc.Building.GetZone(zoneCount).GUID, zoneCount)
            zoneCount += 1
        Loop

        Return returnDictionary

    End Function

    ''' <summary>
    ''' Maps group/total onto a blue, cyan, green, yellow, red ramp with channels capped at 244.
    ''' Example: group 1 of 4 gives ratio 0.25 and RGB(0,244,244). Group 3 of 4 gives ratio 0.75 and
    ''' RGB(244,244,0). Group 4 of 4 gives red.
    ''' </summary>
    Public Function GetColour(ByVal groupNumber As Integer, ByVal totalNumberofGroups As Double) As Long
        Dim totalColours As Double = totalNumberofGroups
        Dim GmCurrent As Single
        Dim Ratio As Single

        Dim half, Rm, Bm, Gm As Single

        Dim Gmbeg As Single = 0

        Gmbeg = 0
        GmCurrent = groupNumber
        totalColours = totalNumberofGroups
        ' A total of 0 would divide by zero, so it returns plain blue instead.
        If Gmbeg <> totalColours Then
            half = (totalColours + Gmbeg) / 2
            Ratio = (GmCurrent / (totalColours - Gmbeg)) - (Gmbeg / (totalColours - Gmbeg))
            If Ratio > 1 Then Ratio = 1
            If Ratio < 0 Then Ratio = 0
            '                               profound sadness at some if statement chain. - abandoned the originial red blue yellow palette as it would be confusing..
            If Ratio <= 0 Then
                Rm = 0
                Gm = 0
                Bm = 244
            ElseIf Ratio < (1 / 4) Then
                Rm = 0
                Gm = 976 * Ratio
                Bm = 244
            ElseIf Ratio >= (1 / 4) And Ratio < (1 / 2) Then
                Rm = 0
                Gm = 244
                Bm = (-976 * Ratio) + 488
            ElseIf Ratio >= (1 / 2) And Ratio < (3 / 4) Then
                Rm = (976 * Ratio) - 488
                Gm = 244
                Bm = 0
            ElseIf Ratio >= (3 / 4) And Ratio < 1 Then
                Rm = 244
                Gm = (-976 * Ratio) + 976
                Bm = 0
            ElseIf Ratio >= 1 Then
                Rm = 244
                Gm = 0
                Bm = 0
            End If

            If Rm < 0 Then Rm = 0
            If Bm < 0 Then Bm = 0
            If Gm < 0 Then Gm = 0
            If Rm > 244 Then Rm = 244
            If Bm > 244 Then Bm = 244
            If Gm > 244 Then Gm = 244
            '               value to be used to set T3D coloured version Z      

            Return RGB(CInt(Rm), CInt(Gm), CInt(Bm))
        Else
            Return RGB(0, 0, 244)

        End If
    End Function

    ''' <summary>
    ''' Releases until the count reaches 0, so every runtime-callable-wrapper reference is dropped.
    ''' Any other variable still holding this wrapper will throw when used.
    ''' </summary>
    Private Sub ClearCOMObject(obj As Object)
        If (obj IsNot Nothing) Then
            Dim remainingCount As Int32 = 0
            Do
                remainingCount = System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            Loop While (remainingCount > 0)
            obj = Nothing
        End If
    End Sub
    Private Sub closeObject(obj As Object)
        ' The call is late-bound, so obj must expose close. The document is closed before its COM
        ' references are released.
        obj.close()
        ClearCOMObject(obj)
        obj = Nothing
    End Sub
End Module
