' Links the zones of a loaded building model to airscoop and sunscoop definitions held in a scoop
' document, shows them in the explorer form, and writes the build results back into the building.
' Refresh first syncs the document's zones from the building through UpdateZonesCollection, then
' repopulates the tree. The Add, Delete, Update and MakeAssociation routines edit scoops and zone
' links from the form's controls. Clearing or restoring daylight factors and building scoops each
' run on a BackgroundWorker while the UI thread pumps Application.DoEvents until the work ends.
' StartBuild appends a scoop summary to each zone description, and RestoreTBDzoneDaylightFactors
' strips it again; most routines assume myScoopDoc, myBuilding and theExplorerForm are already
' set.
Imports System.ComponentModel

Module modMain
    ''' <summary>
    ''' Form that every display routine writes into; ShutDown closes it and sets it to Nothing.
    ''' </summary>
    Public theExplorerForm As frmExplorer
    ''' <summary>
    ''' Starts True; CloseScoopUtility shows the error report only while this is True.
    ''' </summary>
    Public runErrors As Boolean = True
    Public myTBDDoc As TBD.TBDDocument
    Public myBuilding As TBD.Building
    Public myScoopData As TasScoopLib.TasScoopData
    Public myScoopDoc As TasScoopLib.ScoopDocument
    Public mySScreen As SplashScreen
    Public myAirscoopPage As AirscoopInfo
    Public mySunscoopPage As SunscoopInfo
    Public UtilityName As String
    Public UtilityVersion As String
    ''' <summary>
    ''' Running count of entries in myErrorCol; CreationThread_DoWork raises and lowers it together
    ''' with adding and removing its keyed entry, so the two stay in step.
    ''' </summary>
    Public numErrors As Long
    Public myErrorCol As New Collection
    Public AlreadyCreatedAir As Boolean
    Public AlreadyCreatedSun As Boolean
    ''' <summary>
    ''' SunAdded and AirAdded are read after the build to decide whether the pre-registered
    ''' "noneAdded" error is withdrawn; this module only reads them.
    ''' </summary>
    Public SunAdded As Boolean = False
    Public AirAdded As Boolean = False
    ''' <summary>
    ''' Flags polled by StartBuild's wait loop; the worker sets creationComplete only when
    ''' creationFailed is still False at the end of its work.
    ''' </summary>
    Public creationComplete As Boolean = False
    Public creationFailed As Boolean = False
    ''' <summary>
    ''' When True, StartBuild saves myTBDDoc itself after appending the zone descriptions.
    ''' </summary>
    Public itsacopy As Boolean = False
    ''' <summary>
    ''' Declared WithEvents so the DoWork handlers below attach through Handles; each run assigns a
    ''' fresh worker instance before starting it.
    ''' </summary>
    Private WithEvents CreationThread As BackgroundWorker
    Private WithEvents ClearDFThread As BackgroundWorker
    Private WithEvents RestoreDFThread As BackgroundWorker
    ''' <summary>
    ''' Gates both IsFileAlreadyOpen and the prompt in Quit; checkFileOpenable sets it to False when
    ''' the user cancels.
    ''' </summary>
    Private openModifiedTBD As Boolean

    ''' <summary>
    ''' Appends one child per zone under the "RootZones" node without clearing it first, so the
    ''' caller must rebuild the tree beforehand. The zone GUID serves as both node key and Tag,
    ''' which lets code find a node by key or read the GUID back from a selection.
    ''' </summary>
    Private Sub AddZonesToTreeview()
        Dim mytreenode As TreeNode
        mytreenode = theExplorerForm.TreeView.Nodes.Item("RootZones")
        For Each z As TasScoopLib.Zone In myScoopDoc.ZoneCollection
            mytreenode.Nodes.Add(z.ZoneGUID, z.ZoneName, "Zone", "Zone").Tag = z.ZoneGUID
        Next
        mytreenode = Nothing
    End Sub

    ''' <summary>
    ''' Same pattern as AddZonesToTreeview, for airscoops under "RootAir".
    ''' </summary>
    Private Sub AddAirToTreeview()
        Dim mytreenode As TreeNode
        mytreenode = theExplorerForm.TreeView.Nodes.Item("RootAir")
        For Each a As TasScoopLib.Airscoop In myScoopDoc.AirscoopCollection
            mytreenode.Nodes.Add(a.AirscoopGUID, a.AirscoopName, "Airscoop", "Airscoop").Tag = a.AirscoopGUID
        Next
        mytreenode = Nothing
    End Sub

    ''' <summary>
    ''' Same pattern as AddZonesToTreeview, for sunscoops under "RootSun".
    ''' </summary>
    Private Sub AddSunToTreeview()
        Dim mytreenode As TreeNode
        mytreenode = theExplorerForm.TreeView.Nodes.Item("RootSun")
        For Each s As TasScoopLib.Sunscoop In myScoopDoc.SunscoopCollection
            mytreenode.Nodes.Add(s.SunscoopGUID, s.SunscoopName, "Sunscoop", "Sunscoop").Tag = s.SunscoopGUID
        Next
        mytreenode = Nothing
    End Sub

    ''' <summary>
    ''' The order matters here: UpdateZonesCollection must run before AddZonesToTreeview, or the
    ''' tree would show stale zones. When no scoop document is loaded, only the tree, buttons and
    ''' the disabled terrain combo are reset.
    ''' </summary>
    Public Sub Refresh()
        'rebuild treeview; set combobox
        theExplorerForm.LoadTree()
        theExplorerForm.EnableButtons()
        theExplorerForm.lvZones.Items.Clear()
        theExplorerForm.ToolStripComboTerrain.Enabled = myScoopDoc IsNot Nothing
        If myScoopDoc IsNot Nothing Then
            ' Terrain types 0 to 3 are copied across, and any value of 4 or more becomes 0. For
            ' example, 5 gives 0, and the result is used directly as the combo's SelectedIndex.
            If myBuilding.GetGeneralDetails.TerrainType < 4 Then
                myScoopDoc.TerrainType = myBuilding.GetGeneralDetails.TerrainType
            Else
                myScoopDoc.TerrainType = 0
            End If
            theExplorerForm.ToolStripComboTerrain.SelectedIndex = myScoopDoc.TerrainType
            UpdateZonesCollection()
            AddZonesToTreeview()
            AddAirToTreeview()
            AddSunToTreeview()
        End If
        ' The zones root is selected even when no document is loaded, so the view always starts
        ' from a known node.
        theExplorerForm.TreeView.SelectedNode = theExplorerForm.TreeView.Nodes.Item("RootZones")
    End Sub


    ''' <summary>
    ''' Syncs the document's zones with the building's zones by GUID, in three phases. First it
    ''' snapshots each building zone into a new Zone, then it walks the document's zones updating
    ''' matches and removing those the building no longer has, then it adds snapshot zones the
    ''' document lacks. It ends by saving the setup file.
    ''' </summary>
    Private Sub UpdateZonesCollection()
        Dim existingZoneCol As New Collection
        Dim i As Long
        Dim j As Long

        i = 0
        ' Building zones are read by index from 0 until GetZone returns Nothing, so the first gap
        ' ends the scan.
        Do While myBuilding.GetZone(i) IsNot Nothing
            Dim newZone As New TasScoopLib.Zone
            With myBuilding.GetZone(i)
                ' ExistingDF is captured only while ScoopsBuilt is False; after a build the
                ' snapshot leaves it at the Zone default. Negative factors are stored as 0.
                If myScoopDoc.ScoopsBuilt = False Then
                    If .daylightFactor > 0 Then
                        newZone.ExistingDF = .daylightFactor
                    Else
                        newZone.ExistingDF = 0
                    End If
                End If
                newZone.HasExistingDF = .daylightFactor > 0
                newZone.FloorArea = .floorArea
                ' The zone's length is what feeds ZoneMaxDimension.
                newZone.ZoneMaxDimension = .length
                newZone.Volume = .volume
                newZone.ZoneDesc = .description
                newZone.ZoneGUID = .GUID
                newZone.ZoneName = .name
            End With
            existingZoneCol.Add(newZone)
            i += 1
        Loop

        'remove unused zones
        With myScoopDoc.ZoneCollection
            ' Walks backwards so that RemoveZone at index j cannot shift items not yet visited.
            ' ZoneCollection is indexed from 0 here, while the VB Collection existingZoneCol is
            ' indexed from 1 in the inner loop.
            For j = myScoopDoc.ZoneCollection.Count - 1 To 0 Step -1
                Dim matchfound As Boolean = False
                For i = 1 To existingZoneCol.Count
                    If existingZoneCol(i).ZoneGUID = myScoopDoc.ZoneCollection.Item(j).ZoneGUID Then
                        With myScoopDoc.ZoneCollection.Item(j)
                            ' The stored flag is only ever switched on from the building, never
                            ' off. If the flag is False, it adopts the building's flag when the
                            ' building reports a non-zero factor. If it is True, it stays True
                            ' even when the building now reads 0; for example, a stored 2.5
                            ' remains 2.5 until a non-zero unbuilt value replaces it.
                            If .HasExistingDF = False Then
                                If existingZoneCol(i).ExistingDF <> 0 Then
                                    .HasExistingDF = existingZoneCol(i).HasExistingDF
                                    If myScoopDoc.ScoopsBuilt = False Then .ExistingDF = existingZoneCol(i).ExistingDF
                                End If
                            Else
                                If Not existingZoneCol(i).ExistingDF = 0 Then
                                    If myScoopDoc.ScoopsBuilt = False Then .ExistingDF = existingZoneCol(i).ExistingDF
                                End If
                            End If
                            .FloorArea = existingZoneCol(i).FloorArea
                            .ZoneMaxDimension = existingZoneCol(i).zoneMaxDimension
                            .Volume = existingZoneCol(i).Volume
                            .ZoneDesc = existingZoneCol(i).ZoneDesc
                            ' Association records keep their own copy of the zone name, so a
                            ' rename must be pushed into both association collections.
                            If Not .ZoneName = existingZoneCol(i).ZoneName Then
                                .ZoneName = existingZoneCol(i).ZoneName
                                For Each z In myScoopDoc.ZoneAirCol
                                    If z.ZoneGUID = .ZoneGUID Then z.ZoneName = .ZoneName
                                Next
                                For Each z In myScoopDoc.ZoneSunCol
                                    If z.ZoneGUID = .ZoneGUID Then z.ZoneName = .ZoneName
                                Next
                            End If
                        End With
                        matchfound = True
                        Exit For
                    End If
                Next i
                ' A document zone whose GUID is absent from the building is removed through
                ' RemoveZone.
                If matchfound = False Then
                    myScoopDoc.RemoveZone(myScoopDoc.ZoneCollection.Item(j))
                End If
            Next j
        End With

        ' The snapshot objects themselves are added, so new zones carry the ExistingDF captured
        ' above.
        For Each z As TasScoopLib.Zone In existingZoneCol
            Dim matchfound As Boolean = False
            For Each zz In myScoopDoc.ZoneCollection
                If zz.ZoneGUID = z.ZoneGUID Then
                    matchfound = True
                    Exit For
                End If
            Next
            If Not matchfound Then myScoopDoc.ZoneCollection.Add(z)
        Next
        ' Persists the synced zones so the setup file matches what Refresh is about to display.
        modFileHandling.SaveSetupFile()
    End Sub

    ''' <summary>
    ''' Runs the clear on a worker while this thread pumps DoEvents until IsBusy is False. The
    ''' progress display stays live, yet callers still see a synchronous call. Afterwards it resets
    ''' the zone control's inputs, saves, and refreshes, and the refresh re-reads the now-zero
    ''' factors.
    ''' </summary>
    Public Sub ClearTBDzoneDaylightFactors()
        theExplorerForm.ShowProgress("Clearing daylight factors...")
        ClearDFThread = New BackgroundWorker
        ClearDFThread.RunWorkerAsync()
        Do While ClearDFThread.IsBusy
            Application.DoEvents()
        Loop
        theExplorerForm.HideProgress()
        theExplorerForm.ZoneControl.chkExistingDF.Checked = False
        theExplorerForm.ZoneControl.txtExistingDF.Text = 0
        modFileHandling.SaveSetupFile()
        Refresh()
    End Sub

    ''' <summary>
    ''' Zeroes the daylight factor of every building zone, then clears the stored factor and flag of
    ''' every document zone. The worker touches the same objects the UI displays, so the UI stays
    ''' busy in the caller's wait loop while it runs.
    ''' </summary>
    Private Sub ClearDFThread_DoWork(sender As Object, e As DoWorkEventArgs) Handles ClearDFThread.DoWork
        Dim i As Long = 0
        Do While myBuilding.GetZone(i) IsNot Nothing
            myBuilding.GetZone(i).daylightFactor = 0
            i += 1
        Loop
        For Each scoopzone As TasScoopLib.Zone In myScoopDoc.ZoneCollection
            With scoopzone
                .ExistingDF = 0
                .HasExistingDF = False
            End With
        Next
    End Sub

    ''' <summary>
    ''' Same wait-and-pump pattern as ClearTBDzoneDaylightFactors, followed by a save and a refresh,
    ''' without touching the zone control's inputs.
    ''' </summary>
    Public Sub RestoreTBDzoneDaylightFactors()
        theExplorerForm.ShowProgress("Restoring daylight factors...")
        RestoreDFThread = New BackgroundWorker
        RestoreDFThread.RunWorkerAsync()
        Do While RestoreDFThread.IsBusy
            Application.DoEvents()
        Loop
        theExplorerForm.HideProgress()
        modFileHandling.SaveSetupFile()
        Refresh()
    End Sub

    ''' <summary>
    ''' First pass writes each document zone's stored ExistingDF back to the building zone with the
    ''' same GUID, and clears the flag where the stored value is 0. Second pass removes from each
    ''' description the summary StartBuild appended. Finally ScoopsBuilt is reset so later syncs
    ''' read factors from the building again.
    ''' </summary>
    Private Sub RestoreDFThread_DoWork(sender As Object, e As DoWorkEventArgs) Handles RestoreDFThread.DoWork
        Dim i As Long = 0
        Do While myBuilding.GetZone(i) IsNot Nothing
            Dim thebuildingzone As TBD.zone = myBuilding.GetZone(i)
            For Each thescoopzone As TasScoopLib.Zone In myScoopDoc.ZoneCollection
                If thescoopzone.ZoneGUID = thebuildingzone.GUID Then
                    thebuildingzone.daylightFactor = thescoopzone.ExistingDF
                    If thescoopzone.ExistingDF = 0 Then thescoopzone.HasExistingDF = False
                End If
            Next
            i += 1
        Loop

        i = 0
        Do While myBuilding.GetZone(i) IsNot Nothing
            Dim thebuildingzone As TBD.zone = myBuilding.GetZone(i)
            ' The summary is regenerated from the current associations and names. It only matches
            ' the appended text if those are unchanged since the build; for example, after
            ' renaming a scoop the old text stays in the description.
            If ReturnDescriptionString(thebuildingzone.GUID) <> "" Then
                If thebuildingzone.description.Contains(ReturnDescriptionString(thebuildingzone.GUID)) Then
                    thebuildingzone.description = thebuildingzone.description.Replace(ReturnDescriptionString(thebuildingzone.GUID), "")
                End If
            End If
            i = i + 1
        Loop

        myScoopDoc.ScoopsBuilt = False
    End Sub

    ''' <summary>
    ''' With an empty or unmatched GUID this creates a scoop with default values; otherwise it
    ''' copies the matching scoop's fields and suffixes its name with "-copy". A fresh GUID is
    ''' always issued, so a copy never collides with its source. The new scoop is added to the
    ''' document, added to the tree under "RootAir", and selected.
    ''' </summary>
    Public Sub AddAirscoop(Optional ByVal _CopyGUID As String = "")
        Dim newscoop As New TasScoopLib.Airscoop
        Dim existingscoop As TasScoopLib.Airscoop = Nothing
        For Each Airscoop In myScoopDoc.AirscoopCollection
            If Airscoop.AirscoopGUID = _CopyGUID Then
                existingscoop = Airscoop
                Exit For
            End If
        Next
        With newscoop
            .AirscoopGUID = System.Guid.NewGuid.ToString
            If existingscoop Is Nothing Then
                .AirscoopName = "New Airscoop"
                .Height = 1
                .Model = 0
                .NorthAngle = 0
                .Porting = 0
                ' Favourable holds eight entries indexed 0 to 7, mirrored one to one by CheckBox1
                ' to CheckBox8 in DisplayAirControl and UpdateAirscoop.
                For i = 0 To 7
                    .Favourable(i) = True
                Next
            Else
                .AirscoopName = existingscoop.AirscoopName & "-copy"
                .Height = existingscoop.Height
                .Model = existingscoop.Model
                .NorthAngle = existingscoop.NorthAngle
                .Porting = existingscoop.Porting
                For i = 0 To 7
                    .Favourable(i) = existingscoop.Favourable(i)
                Next
            End If
        End With
        myScoopDoc.AirscoopCollection.Add(newscoop)
        Dim RootNode As TreeNode = theExplorerForm.TreeView.Nodes.Item("RootAir")
        Dim tn As TreeNode = RootNode.Nodes.Add(newscoop.AirscoopGUID, newscoop.AirscoopName, "Airscoop", "Airscoop")
        tn.Tag = newscoop.AirscoopGUID
        RootNode.Expand()
        theExplorerForm.TreeView.SelectedNode = tn
    End Sub

    ''' <summary>
    ''' Same create-or-copy pattern as AddAirscoop, for sunscoops under "RootSun".
    ''' </summary>
    Public Sub AddSunscoop(Optional ByVal _CopyGUID As String = "")
        Dim newscoop As New TasScoopLib.Sunscoop
        Dim existingscoop As TasScoopLib.Sunscoop = Nothing
        For Each Sunscoop In myScoopDoc.SunscoopCollection
            If Sunscoop.SunscoopGUID = _CopyGUID Then
                existingscoop = Sunscoop
                Exit For
            End If
        Next
        With newscoop
            .SunscoopGUID = System.Guid.NewGuid.ToString
            If existingscoop Is Nothing Then
                .Diameter = 0
                .TwinDome = 0
                .HighReflectance = False
                .Length = 1
                .Bends = 0
                .BendAngle = 15
                .SunscoopName = "New Sunscoop"
                .Transmittance = 0
                .CleanlinessFactor = 1
            Else
                .Diameter = existingscoop.Diameter
                .TwinDome = existingscoop.TwinDome
                .HighReflectance = existingscoop.HighReflectance
                .Length = existingscoop.Length
                .Bends = existingscoop.Bends
                .BendAngle = existingscoop.BendAngle
                .SunscoopName = existingscoop.SunscoopName & "-copy"
                .Transmittance = existingscoop.Transmittance
                ' A source CleanlinessFactor of 0 is replaced by 1, the same substitution
                ' DisplaySunControl makes when showing the value.
                If existingscoop.CleanlinessFactor = 0 Then
                    .CleanlinessFactor = 1
                Else
                    .CleanlinessFactor = existingscoop.CleanlinessFactor
                End If
            End If
        End With
        myScoopDoc.SunscoopCollection.Add(newscoop)
        Dim RootNode As TreeNode = theExplorerForm.TreeView.Nodes.Item("RootSun")
        Dim tn As TreeNode = RootNode.Nodes.Add(newscoop.SunscoopGUID, newscoop.SunscoopName, "Sunscoop", "Sunscoop")
        tn.Tag = newscoop.SunscoopGUID
        RootNode.Expand()
        theExplorerForm.TreeView.SelectedNode = tn
    End Sub

    ''' <summary>
    ''' Adds _Quantity separate association records, so three of one scoop means three entries,
    ''' which the description routines later count as "(x3)". Sunscoops are searched first, then
    ''' airscoops. A GUID matching neither does nothing, and a quantity of 0 or less adds nothing.
    ''' The scoop name is copied into each record, which is why the Update routines rewrite
    ''' association names.
    ''' </summary>
    Public Sub MakeAssociation(_ZoneName As String, _ZoneGuid As String, _ObjectGuid As String, _Quantity As Integer)
        Dim matchfoundSun As Boolean = False
        For Each s As TasScoopLib.Sunscoop In myScoopDoc.SunscoopCollection
            If s.SunscoopGUID = _ObjectGuid Then
                For i = 1 To _Quantity
                    myScoopDoc.AddSunAssociation(_ZoneGuid, _ZoneName, s.SunscoopGUID, s.SunscoopName)
                Next
                matchfoundSun = True
                Exit For
            End If
        Next
        If matchfoundSun = False Then
            For Each a As TasScoopLib.Airscoop In myScoopDoc.AirscoopCollection
                If a.AirscoopGUID = _ObjectGuid Then
                    For i = 1 To _Quantity
                        myScoopDoc.AddAirAssociation(_ZoneGuid, _ZoneName, a.AirscoopGUID, a.AirscoopName)
                    Next
                    Exit Sub
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Removes the first airscoop with this GUID and leaves the loop at once, so enumeration does
    ''' not continue over a modified collection.
    ''' </summary>
    Public Sub DeleteAirScoop(_DelGUID As String)
        For Each a As TasScoopLib.Airscoop In myScoopDoc.AirscoopCollection
            If a.AirscoopGUID = _DelGUID Then
                myScoopDoc.RemoveAirscoop(a)
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same as DeleteAirScoop, for sunscoops.
    ''' </summary>
    Public Sub DeleteSunScoop(_DelGUID As String)
        For Each s As TasScoopLib.Sunscoop In myScoopDoc.SunscoopCollection
            If s.SunscoopGUID = _DelGUID Then
                myScoopDoc.RemoveSunscoop(s)
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Builds the text appended to a zone's description at build time. It counts this zone's
    ''' associations per scoop GUID, then lists airscoop names comma-separated, followed by sunscoop
    ''' names. Counts above 1 get an "(xN)" suffix. For example, two links to A1 and one to S1 give
    ''' "A1(x2)S1", with no separator between the two groups. It returns an empty string when the
    ''' zone is unknown or has no associations.
    ''' </summary>
    Public Function ReturnDescriptionString(myZoneGuid As String) As String
        Dim z As TasScoopLib.Zone = Nothing
        For Each zz As TasScoopLib.Zone In myScoopDoc.ZoneCollection
            If zz.ZoneGUID = myZoneGuid Then
                z = zz
                Exit For
            End If
        Next
        If Not z Is Nothing Then
            Dim newdic As New Dictionary(Of String, Integer)
            For Each zzz In myScoopDoc.ZoneAirCol
                If zzz.ZoneGUID = z.ZoneGUID Then
                    ' The dictionary indexer throws for a missing key, so the first sighting of a
                    ' GUID lands in the Catch, which adds it with a count of 1. Later sightings
                    ' increment the count.
                    Try
                        Dim dummy As Integer = newdic.Item(zzz.AirscoopGUID)
                        newdic.Item(zzz.AirscoopGUID) += 1
                    Catch ex As Exception
                        newdic.Add(zzz.AirscoopGUID, 1)
                    End Try
                End If
            Next
            For Each zsun In myScoopDoc.ZoneSunCol
                If zsun.ZoneGUID = z.ZoneGUID Then
                    Try
                        Dim dummy As Integer = newdic.Item(zsun.SunscoopGUID)
                        newdic.Item(zsun.SunscoopGUID) += 1
                    Catch ex As Exception
                        newdic.Add(zsun.SunscoopGUID, 1)
                    End Try
                End If
            Next
            Dim returnstringA As String = ""
            Dim returnstringS As String = ""
            For Each itm In newdic
                For Each a As TasScoopLib.Airscoop In myScoopDoc.AirscoopCollection
                    If a.AirscoopGUID = itm.Key Then
                        Dim inlineAirCount As Integer = itm.Value
                        Dim inlineAirString As String = ""
                        ' Str puts a leading space before positive numbers, so Trim is needed; for
                        ' example, 2 becomes " 2" and then "(x2)".
                        If inlineAirCount > 1 Then inlineAirString = "(x" & Trim(Str(inlineAirCount)) & ")"
                        If returnstringA = "" Then
                            returnstringA = a.AirscoopName & inlineAirString
                        Else
                            returnstringA = returnstringA & "," & a.AirscoopName & inlineAirString
                        End If
                    End If
                Next
                For Each s As TasScoopLib.Sunscoop In myScoopDoc.SunscoopCollection
                    If s.SunscoopGUID = itm.Key Then
                        Dim inlineSunCount As Integer = itm.Value
                        Dim inlineSunString As String = ""
                        If inlineSunCount > 1 Then inlineSunString = "(x" & Trim(Str(inlineSunCount)) & ")"
                        If returnstringS = "" Then
                            returnstringS = s.SunscoopName & inlineSunString
                        Else
                            returnstringS = returnstringS & "," & s.SunscoopName & inlineSunString
                        End If
                    End If
                Next
            Next
            Return returnstringA & returnstringS
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Lists every document zone with two subitems built by the same counting and formatting as
    ''' ReturnDescriptionString. Here, airscoop names and sunscoop names go into separate columns
    ''' rather than one joined string. The list's Tag stores _ControlTag and each item's Tag stores
    ''' the zone GUID.
    ''' </summary>
    Public Sub DisplayZonesListView(_ControlTag As String)
        HideControls()
        With theExplorerForm.lvZones
            .Items.Clear()
            .Tag = _ControlTag
            .Visible = True
            If Not myScoopDoc Is Nothing Then
                For Each z As TasScoopLib.Zone In myScoopDoc.ZoneCollection
                    Dim thisitem As ListViewItem = theExplorerForm.lvZones.Items.Add(z.ZoneName)
                    thisitem.Tag = z.ZoneGUID
                    Dim newdic As New Dictionary(Of String, Integer)
                    For Each zz In myScoopDoc.ZoneAirCol
                        If zz.ZoneGUID = z.ZoneGUID Then
                            Try
                                Dim dummy As Integer = newdic.Item(zz.AirscoopGUID)
                                newdic.Item(zz.AirscoopGUID) += 1
                            Catch ex As Exception
                                newdic.Add(zz.AirscoopGUID, 1)
                            End Try
                        End If
                    Next
                    For Each zzz In myScoopDoc.ZoneSunCol
                        If zzz.ZoneGUID = z.ZoneGUID Then
                            Try
                                Dim dummy As Integer = newdic.Item(zzz.SunscoopGUID)
                                newdic.Item(zzz.SunscoopGUID) += 1
                            Catch ex As Exception
                                newdic.Add(zzz.SunscoopGUID, 1)
                            End Try
                        End If
                    Next
                    Dim returnstringA As String = ""
                    Dim returnstringS As String = ""
                    For Each itm In newdic
                        For Each a In myScoopDoc.AirscoopCollection
                            If a.AirscoopGUID = itm.Key Then
                                Dim inlineAirCount As Integer = itm.Value
                                Dim inlineAirString As String = ""
                                If inlineAirCount > 1 Then inlineAirString = "(x" & Trim(Str(inlineAirCount)) & ")"
                                If returnstringA = "" Then
                                    returnstringA = a.AirscoopName & inlineAirString
                                Else
                                    returnstringA = returnstringA & "," & a.AirscoopName & inlineAirString
                                End If
                            End If
                        Next
                        For Each s In myScoopDoc.SunscoopCollection
                            If s.SunscoopGUID = itm.Key Then
                                Dim inlineSunCount As Integer = itm.Value
                                Dim inlineSunString As String = ""
                                If inlineSunCount > 1 Then inlineSunString = "(x" & Trim(Str(inlineSunCount)) & ")"
                                If returnstringS = "" Then
                                    returnstringS = s.SunscoopName & inlineSunString
                                Else
                                    returnstringS = returnstringS & "," & s.SunscoopName & inlineSunString
                                End If
                            End If
                        Next
                    Next
                    thisitem.SubItems.Add(returnstringA)
                    thisitem.SubItems.Add(returnstringS)
                Next
            End If
        End With
    End Sub

    ''' <summary>
    ''' Fills the zone control only when the GUID matches a document zone; otherwise the current
    ''' view is left untouched. Each association record becomes its own list item, so a scoop
    ''' assigned twice appears twice. Both rich text boxes are reset to black text.
    ''' </summary>
    Public Sub DisplayZoneControl(_InGuid As String)
        Dim thisZone As TasScoopLib.Zone = Nothing
        For Each z As TasScoopLib.Zone In myScoopDoc.ZoneCollection
            If z.ZoneGUID = _InGuid Then
                thisZone = z
                Exit For
            End If
        Next
        If Not thisZone Is Nothing Then
            HideControls()
            With theExplorerForm.ZoneControl
                .Tag = _InGuid
                .txtName.Text = thisZone.ZoneName
                .txtDescription.Text = thisZone.ZoneDesc
                ' Rounds to two places with halves away from zero; for example, 3.125 shows as
                ' 3.13.
                .txtFloorArea.Text = Math.Round(thisZone.FloorArea, 2, MidpointRounding.AwayFromZero)
                .txtVolume.Text = Math.Round(thisZone.Volume, 2, MidpointRounding.AwayFromZero)
                .chkFacadeOpenings.Checked = thisZone.HasVents
                .chkExistingDF.Checked = thisZone.HasExistingDF
                .txtExistingDF.Text = thisZone.ExistingDF
                .lvAir.Items.Clear()
                For Each zz As TasScoopLib.ZoneAirAssociation In myScoopDoc.ZoneAirCol
                    If zz.ZoneGUID = _InGuid Then
                        Dim newitem As ListViewItem = .lvAir.Items.Add(zz.AirscoopName, "Airscoop")
                        newitem.Tag = zz.AirscoopGUID
                    End If
                Next
                .lvSun.Items.Clear()
                For Each zz As TasScoopLib.ZoneSunAssociation In myScoopDoc.ZoneSunCol
                    If zz.ZoneGUID = _InGuid Then
                        Dim newitem As ListViewItem = .lvSun.Items.Add(zz.SunscoopName, "Sunscoop")
                        newitem.Tag = zz.SunscoopGUID
                    End If
                Next
                .RichTextBoxSunscoop.SelectAll()
                .RichTextBoxSunscoop.SelectionColor = Color.Black
                .RichTextBoxAirscoop.SelectAll()
                .RichTextBoxAirscoop.SelectionColor = Color.Black
                .Visible = True
            End With
        End If
    End Sub

    ''' <summary>
    ''' Loads the airscoop into the air control. The search has no Exit For, so if GUIDs repeated,
    ''' the last match would win. Model and Porting are used directly as combo indices, and
    ''' ValidateNorthAngle runs after the angle text is set.
    ''' </summary>
    Public Sub DisplayAirControl(_InGuid As String)
        Dim thisAir As TasScoopLib.Airscoop = Nothing
        For Each a As TasScoopLib.Airscoop In myScoopDoc.AirscoopCollection
            If a.AirscoopGUID = _InGuid Then
                thisAir = a
            End If
        Next
        If Not thisAir Is Nothing Then
            HideControls()
            With theExplorerForm.AirControl
                .Tag = _InGuid
                .txtName.Text = thisAir.AirscoopName
                .cmbModel.SelectedIndex = thisAir.Model
                .txtHeight.Text = thisAir.Height
                .cmbPortingType.SelectedIndex = thisAir.Porting
                .CheckBox1.Checked = thisAir.Favourable(0)
                .CheckBox2.Checked = thisAir.Favourable(1)
                .CheckBox3.Checked = thisAir.Favourable(2)
                .CheckBox4.Checked = thisAir.Favourable(3)
                .CheckBox5.Checked = thisAir.Favourable(4)
                .CheckBox6.Checked = thisAir.Favourable(5)
                .CheckBox7.Checked = thisAir.Favourable(6)
                .CheckBox8.Checked = thisAir.Favourable(7)
                .txtNorthAngle.Text = Str(thisAir.NorthAngle)
                .ValidateNorthAngle()
                .Visible = True
            End With
        End If
    End Sub

    ''' <summary>
    ''' Loads the sunscoop into the sun control, using Diameter as the model combo index. Bends of
    ''' 0, 1 or 2 pick a radio button, and any other value leaves the radios as they were. A
    ''' CleanlinessFactor of 0 is shown as 1. CheckModelSelection runs both before and after the
    ''' control is made visible.
    ''' </summary>
    Public Sub DisplaySunControl(_InGuid As String)
        Dim thisSun As TasScoopLib.Sunscoop = Nothing
        For Each s As TasScoopLib.Sunscoop In myScoopDoc.SunscoopCollection
            If s.SunscoopGUID = _InGuid Then
                thisSun = s
            End If
        Next
        If Not thisSun Is Nothing Then
            HideControls()
            With theExplorerForm.SunControl
                .Tag = _InGuid
                .txtName.Text = thisSun.SunscoopName
                .cmbModel.SelectedIndex = thisSun.Diameter
                .CheckModelSelection()
                .txtLength.Text = thisSun.Length
                .RadioButtonR95.Checked = Not thisSun.HighReflectance
                .RadioButtonR98.Checked = thisSun.HighReflectance
                Select Case thisSun.Bends
                    Case 0
                        .RadioButtonNoBends.Checked = True
                    Case 1
                        .RadioButtonOneBend.Checked = True
                    Case 2
                        .RadioButtonTwoBends.Checked = True
                End Select
                If thisSun.CleanlinessFactor = 0 Then
                    .txtCleanliness.Text = 1
                Else
                    .txtCleanliness.Text = thisSun.CleanlinessFactor
                End If
                .cmbDomeType.SelectedIndex = thisSun.TwinDome
                .CheckBendSelection(thisSun.Bends)
                .txtBenDangle.Text = thisSun.BendAngle
                .Visible = True
                .CheckModelSelection()
            End With
        End If
    End Sub

    ''' <summary>
    ''' Hides all four panels so the calling display routine can show exactly one.
    ''' </summary>
    Private Sub HideControls()
        With theExplorerForm
            .ZoneControl.Visible = False
            .AirControl.Visible = False
            .SunControl.Visible = False
            .lvZones.Visible = False
        End With
    End Sub

    ''' <summary>
    ''' Writes back only the two check boxes. Every other zone field is owned by the building and is
    ''' overwritten by UpdateZonesCollection.
    ''' </summary>
    Public Sub UpdateZone(_InGuid As String)
        If Not myScoopDoc Is Nothing Then
            Dim thisZone As TasScoopLib.Zone = Nothing
            For Each d As TasScoopLib.Zone In myScoopDoc.ZoneCollection
                If d.ZoneGUID = _InGuid Then
                    thisZone = d
                    Exit For
                End If
            Next
            If Not thisZone Is Nothing Then
                With theExplorerForm.ZoneControl
                    thisZone.HasVents = .chkFacadeOpenings.Checked
                    thisZone.HasExistingDF = .chkExistingDF.Checked
                End With
            End If
        End If
    End Sub

    ''' <summary>
    ''' Acts only when the air control's Tag equals this GUID, meaning the control currently shows
    ''' this scoop; this prevents one scoop's values being written into another. CSng throws on
    ''' non-numeric height or angle text. The new name is then copied into every association for the
    ''' scoop.
    ''' </summary>
    Public Sub UpdateAirscoop(_InGuid As String)
        If Not myScoopDoc Is Nothing Then
            Dim thisAir As TasScoopLib.Airscoop = Nothing
            If theExplorerForm.AirControl.Tag = _InGuid Then
                For Each a As TasScoopLib.Airscoop In myScoopDoc.AirscoopCollection
                    If a.AirscoopGUID = _InGuid Then
                        thisAir = a
                    End If
                Next
                If Not thisAir Is Nothing Then
                    With theExplorerForm.AirControl
                        thisAir.AirscoopName = .txtName.Text
                        thisAir.Model = .cmbModel.SelectedIndex
                        thisAir.Height = CSng(.txtHeight.Text)
                        thisAir.Porting = .cmbPortingType.SelectedIndex
                        thisAir.Favourable(0) = .CheckBox1.Checked
                        thisAir.Favourable(1) = .CheckBox2.Checked
                        thisAir.Favourable(2) = .CheckBox3.Checked
                        thisAir.Favourable(3) = .CheckBox4.Checked
                        thisAir.Favourable(4) = .CheckBox5.Checked
                        thisAir.Favourable(5) = .CheckBox6.Checked
                        thisAir.Favourable(6) = .CheckBox7.Checked
                        thisAir.Favourable(7) = .CheckBox8.Checked
                        thisAir.NorthAngle = CSng(.txtNorthAngle.Text)
                    End With
                    'update copies of scoop that may have already been assigned to a zone
                    For Each z As TasScoopLib.ZoneAirAssociation In myScoopDoc.ZoneAirCol
                        If z.AirscoopGUID = thisAir.AirscoopGUID Then z.AirscoopName = thisAir.AirscoopName
                    Next
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same guard and write-back as UpdateAirscoop, for sunscoops. If no bend radio is checked,
    ''' Bends keeps its previous value.
    ''' </summary>
    Public Sub UpdateSunscoop(_InGuid As String)
        If Not myScoopDoc Is Nothing Then
            Dim thisSun As TasScoopLib.Sunscoop = Nothing
            If theExplorerForm.SunControl.Tag = _InGuid Then
                For Each a As TasScoopLib.Sunscoop In myScoopDoc.SunscoopCollection
                    If a.SunscoopGUID = _InGuid Then
                        thisSun = a
                    End If
                Next
                If Not thisSun Is Nothing Then
                    With theExplorerForm.SunControl
                        thisSun.SunscoopName = .txtName.Text
                        thisSun.Diameter = .cmbModel.SelectedIndex
                        thisSun.Length = CSng(.txtLength.Text)
                        thisSun.CleanlinessFactor = CSng(.txtCleanliness.Text)
                        thisSun.TwinDome = .cmbDomeType.SelectedIndex
                        thisSun.HighReflectance = .RadioButtonR98.Checked
                        If .RadioButtonNoBends.Checked Then thisSun.Bends = 0
                        If .RadioButtonOneBend.Checked Then thisSun.Bends = 1
                        If .RadioButtonTwoBends.Checked Then thisSun.Bends = 2
                        thisSun.BendAngle = CSng(.txtBenDangle.Text)
                    End With
                    'update copies of scoop that may have already been assigned to a zone
                    For Each z As TasScoopLib.ZoneSunAssociation In myScoopDoc.ZoneSunCol
                        If z.SunscoopGUID = thisSun.SunscoopGUID Then z.SunscoopName = thisSun.SunscoopName
                    Next
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' ScoopsBuilt is set and saved before the assignment check, so it stays True even when the
    ''' routine stops with the message. The worker runs while this thread pumps DoEvents. On
    ''' failure, the worker is asked to cancel and the application shuts down. On success, each
    ''' building zone's description gets the summary appended, the copy is saved if flagged, the
    ''' scoop data is closed, and the error report follows.
    ''' </summary>
    Public Sub StartBuild()
        myScoopDoc.ScoopsBuilt = True
        modFileHandling.SaveSetupFile()
        If myScoopDoc.ZoneAirCol.Count = 0 And myScoopDoc.ZoneSunCol.Count = 0 Then
            MsgBox("No Airscoops/Sunscoops have been assigned.", MsgBoxStyle.Information, UtilityName)
            Exit Sub
        End If
        theExplorerForm.ShowProgress("Creating Airscoops/Sunscoops...")
        creationComplete = False
        creationFailed = False
        CreationThread = New BackgroundWorker With {.WorkerSupportsCancellation = True}
        CreationThread.RunWorkerAsync()
        Do Until creationComplete
            Application.DoEvents()
            If creationFailed Then
                CreationThread.CancelAsync()
                ShutDown()
                Exit Sub
            End If
        Loop
        Dim i As Long = 0
        Do While myBuilding.GetZone(i) IsNot Nothing
            With myBuilding.GetZone(i)
                .description += ReturnDescriptionString(.GUID)
            End With
            i += 1
        Loop
        If itsacopy = True Then
            myTBDDoc.save()
            myTBDDoc = Nothing
            MsgBox("Changes applied to copied TBD file.")
        End If
        myScoopData.Close()
        myScoopData = Nothing
        System.GC.Collect()
        CloseScoopUtility()
    End Sub

    ''' <summary>
    ''' Pre-registers a fatal error keyed "noneAdded" before building. It is withdrawn, and the
    ''' count lowered, only if the build did not fail and at least one scoop type was added. Setting
    ''' creationComplete last releases StartBuild's wait loop.
    ''' </summary>
    Private Sub CreationThread_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles CreationThread.DoWork
        Dim newE As New clsErr

        numErrors = numErrors + 1
        newE.ErrMsg = "No Airscoops/Sunscoops added during build!"
        newE.ErrRef = "noneAdded"
        newE.ErrType = 4
        newE.IsFatalError = True
        myErrorCol.Add(newE, newE.ErrRef)

        BuildSunscoops()
        BuildAirScoops()

        If creationFailed = False Then
            If AirAdded Or SunAdded Then
                myErrorCol.Remove("noneAdded")
                numErrors = numErrors - 1
            End If
            creationComplete = True
        End If
    End Sub
    ''' <summary>
    ''' Closes files and both forms and clears their references. The Nothing checks allow it to be
    ''' called more than once.
    ''' </summary>
    Public Sub ShutDown()
        modFileHandling.CloseFiles()
        If theExplorerForm IsNot Nothing Then
            theExplorerForm.Close()
            theExplorerForm = Nothing
        End If
        If mySScreen IsNot Nothing Then
            mySScreen.Close()
            mySScreen = Nothing
        End If
        System.GC.Collect()
    End Sub

    ''' <summary>
    ''' When runErrors is True, creates the error form, registers it on the explorer form and builds
    ''' the report. If building the report throws, the user is told and Quit is called; when
    ''' runErrors is False nothing happens here.
    ''' </summary>
    Public Sub CloseScoopUtility()
        If runErrors = True Then
            Dim myErrorform As New errForm
            theExplorerForm.myChildErrFrm = myErrorform
            Try
                theExplorerForm.ToolStripStatusLabel.Text = "Generating error report..."
                myErrorform.createErrForm()
            Catch e As Exception
                Trace.WriteLine("errForm Failed to load")
                MsgBox("Error Form Load Error", MsgBoxStyle.Critical, UtilityName)
                Quit()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Prepares a process whose FileName is the building file path, waits one second, then checks
    ''' the file can be opened exclusively. Only when openModifiedTBD is True does it ask whether to
    ''' open the file, and both answers end in ShutDown. Any exception is caught and reported with a
    ''' message.
    ''' </summary>
    Public Sub Quit()
        Dim TBDProcess As New Process
        TBDProcess.StartInfo.FileName = modFileHandling.TBDPath
        TBDProcess.StartInfo.WindowStyle = ProcessWindowStyle.Normal

        Try
            Call Pause(1000)
            If checkFileOpenable(modFileHandling.TBDPath) = True Then
                If openModifiedTBD = True Then
                    If MsgBox("The tbd file has been updated and saved: " & vbCrLf &
                    modFileHandling.TBDPath & vbCrLf & vbCrLf &
                    "Open tbd file?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, UtilityName) = MsgBoxResult.Yes Then
                        TBDProcess.Start()
                        ShutDown()
                    Else
                        ShutDown()
                    End If
                End If
            End If
        Catch ex As Exception
            Trace.WriteLine("tbd failed to open")
            MsgBox("Error opening tbd file.", MsgBoxStyle.Exclamation, UtilityName)
        End Try
    End Sub

    ''' <summary>
    ''' Busy-waits on the wall clock while pumping DoEvents, so the UI keeps responding during the
    ''' wait; for example, Pause(1000) returns after about one second.
    ''' </summary>
    Public Sub Pause(ByVal Milliseconds As Long)
        Dim pauseEnd As Date = Now.AddMilliseconds(Milliseconds)
        Do While pauseEnd > Now
            Application.DoEvents()
        Loop
    End Sub

    ''' <summary>
    ''' True means the file could not be opened. The exclusive read with FileShare.None fails while
    ''' any other process holds the file. When openModifiedTBD is False it returns True without
    ''' trying.
    ''' </summary>
    Private Function IsFileAlreadyOpen(ByVal FileName As String) As Boolean
        'returns true if file cannot be opened
        If openModifiedTBD = True Then
            Try
                Dim fs As System.IO.FileStream = System.IO.File.Open(FileName, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.None)
                fs.Close()
                Return False
            Catch ex As Exception
                Return True
            End Try
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Retries once a second while the file is unavailable. On the fifth failure it asks the user.
    ''' Cancel sets openModifiedTBD to False, and Exit Function then returns the default, False. Any
    ''' other answer sets the count back to 4, so the next failed retry asks again after one more
    ''' second: 5, prompt, 4, pause, 5, prompt.
    ''' </summary>
    Public Function checkFileOpenable(ByVal FileName As String) As Boolean
        Dim trycount As Long = 0
        Do While IsFileAlreadyOpen(FileName)
            Call Pause(1000)
            trycount = trycount + 1
            If trycount = 5 Then
                If MsgBox("Unable to open tbd: " & vbCrLf & FileName, MsgBoxStyle.OkCancel + MsgBoxStyle.Question + MsgBoxStyle.YesNo, UtilityName) = MsgBoxResult.Cancel Then
                    openModifiedTBD = False
                    Exit Function
                Else
                    trycount = 4
                End If
            End If
        Loop
        Return True
    End Function

End Module
