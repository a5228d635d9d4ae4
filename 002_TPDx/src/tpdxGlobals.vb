' Imports building and results data from a simulation into a project model, and saves and loads
' that model as a zipped XML file. ImportTSD is the entry point: it records the building file
' path, then runs ImportZones, ImportSurfaces and ImportDesignDays in that order, releases both
' COM documents and saves. The order matters because ImportSurfaces looks up zones by GUID and
' expects ImportZones to have created them. SaveProject and OpenProject share one layout, a zip
' entry named "database" that holds a TPDx root with Version and Project children. The module also
' keeps shared application state such as the active grid, the launch client, a converter that is
' created on first use, and a cached language string.
Imports System.Collections.ObjectModel
Imports EDSL.Controls
Imports Ionic.Zip
Imports System.Xml

Module tpdxGlobals
    Private activeGridField As PropertyGrid
    Const TPDxVersionNumber As Integer = 2
    Public activeDoc As TPD.TPDDoc
    Public activePath As String
    Private LaunchClientField As tpdxEnums.LaunchClientType
    Private ConverterObj As TasConv.TasConverter
    Private LangString As String

    ''' <summary>
    ''' The property exposes this collection read-only, but callers can still add and remove fuel
    ''' sources in it.
    ''' </summary>
    Private customFuelSourcesField As New Collection(Of TPD.FuelSource)
    Private customPopulatedField As Boolean = False
    Public ExistingFile As Boolean = False
    Public ExistingPlantroom As TPD.PlantRoom = Nothing

    Private fanWarningShownField As Boolean = False


    ''' <summary>
    ''' Creates the converter on first read if none has been set, so the getter never returns
    ''' Nothing unless the setter stored Nothing.
    ''' </summary>
    Public Property Converter() As TasConv.TasConverter
        Get
            If ConverterObj Is Nothing Then
                ConverterObj = New TasConv.TasConverterClass()
            End If
            Return ConverterObj
        End Get
        Set(ByVal value As TasConv.TasConverter)
            ConverterObj = value
        End Set
    End Property

    Public ReadOnly Property CustomFuelSources() As Collection(Of TPD.FuelSource)
        Get
            Return customFuelSourcesField
        End Get
    End Property

    Public Property CustomPopulated() As Boolean
        Get
            Return customPopulatedField
        End Get
        Set(ByVal value As Boolean)
            customPopulatedField = value
        End Set
    End Property

    ''' <summary>
    ''' This getter has a side effect: the first read returns False and sets the flag, and every
    ''' later read returns True. A caller can use it to show a warning only once per session.
    ''' </summary>
    Public ReadOnly Property FanWarningShown() As Boolean
        Get
            If fanWarningShownField = True Then
                Return True
            Else
                fanWarningShownField = True
                Return False
            End If
        End Get
    End Property

    Public ReadOnly Property LaunchClient() As tpdxEnums.LaunchClientType
        Get
            Return LaunchClientField
        End Get
    End Property

    Public Sub SetLaunchClient(ByVal type As tpdxEnums.LaunchClientType)
        LaunchClientField = type
    End Sub

    Public ReadOnly Property RM() As Resources.ResourceManager
        Get
            Return My.Resources.ResourceManager
        End Get
    End Property

    ''' <summary>
    ''' Returns False without saving if the building file is missing, cannot be opened, or any
    ''' import step fails. The Finally block releases both COM documents even on those early
    ''' returns. Progress values 3 to 6 are reported through the background worker.
    ''' </summary>
    Public Function ImportTSD(Project As Model, tsdDoc As TSD.TSDDocument, _
                              _thread As System.ComponentModel.BackgroundWorker) As Boolean

        Dim strTBD As String = tsdDoc.simulationData.buildingPath

        If Not System.IO.File.Exists(strTBD) Then
            MessageBox.Show(RM.GetString("STR_BuildingFileCannotBeFound") & vbCrLf & strTBD & vbCrLf & vbCrLf & RM.GetString("STR_CannotContinueImport"))
            Return False
        End If

        Dim addTBDPath As Boolean = True
        ' Matching ignores case, so "C:\A.tbd" and "c:\a.TBD" count as the same path and the path
        ' is stored only once.
        For Each file In Project.TBDFilePaths
            If file.ToLower = strTBD.ToLower Then
                addTBDPath = False
                Exit For
            End If
        Next

        If addTBDPath Then Project.TBDFilePaths.Add(strTBD)

        Dim tbdDoc As TBD.TBDDocument = New TBD.TBDDocument()

        If Not FileAccess.TryOpenFileReadOnly(strTBD, False) Then Return False
        tbdDoc.openReadOnly(strTBD)

        Try
            _thread.ReportProgress(3, RM.GetString("LBL_ImportingZones"))
            If Not ImportZones(Project, tsdDoc, tbdDoc) Then Return False

            _thread.ReportProgress(4, RM.GetString("LBL_ImportingSurfaces"))
            If Not ImportSurfaces(Project, tsdDoc, tbdDoc) Then Return False

            _thread.ReportProgress(5, RM.GetString("LBL_ImportingDesignDays"))
            If Not ImportDesignDays(Project, tbdDoc) Then Return False
        Finally
            FileAccess.ClearCOMObject(tbdDoc)
            FileAccess.ClearCOMObject(tsdDoc)
        End Try

        _thread.ReportProgress(6, RM.GetString("LBL_SavingDotDotDot"))
        SaveProject(Project, Project.Path)

        Return True
    End Function

    ''' <summary>
    ''' Returns False and shows a message if any results zone GUID is missing from the building
    ''' file. The zones already processed by then stay changed in the project.
    ''' </summary>
    Private Function ImportZones(Project As Model, tsdDoc As TSD.TSDDocument, tbdDoc As TBD.TBDDocument) As Boolean
        ' ToDictionary throws if two project zones share a GUID.
        Dim dictZones = Project.Zones.ToDictionary(Function(x) x.GUID)
        Dim dictTSDZones = New Dictionary(Of String, TBD.zone)
        Dim zoneIdx As Integer = 0
        ' Building zones are read from index 0 until GetZone returns Nothing. Add throws on a
        ' repeated GUID.
        Do While (Not tbdDoc.Building.GetZone(zoneIdx) Is Nothing)
            Dim Zone As TBD.zone = tbdDoc.Building.GetZone(zoneIdx)
            dictTSDZones.Add(Zone.GUID, Zone)
            zoneIdx += 1
        Loop

        zoneIdx = 1 ' TSD collections are 1-based!
        Dim buildingData As TSD.BuildingData = tsdDoc.simulationData.GetBuildingData
        Do While Not buildingData.GetZoneData(zoneIdx) Is Nothing
            Dim zoneData As TSD.ZoneData = buildingData.GetZoneData(zoneIdx)
            If Not dictTSDZones.ContainsKey(zoneData.zoneGUID) Then
                MessageBox.Show(RM.GetString("STR_ZoneInResultsFileNotFoundInBuildingFile") & vbCrLf & zoneData.name & vbCrLf & vbCrLf & RM.GetString("STR_CannotProceedWithImport"))
                ImportZones = False
                Exit Function
            End If

            Dim code As TBD.zone = dictTSDZones(zoneData.zoneGUID)
            Dim potentialZone As Zone = Nothing


            ' Existing zones are matched by GUID, so renaming a zone in the building file updates
            ' the project zone instead of creating a new one.
            If dictZones.ContainsKey(code.GUID) Then
                potentialZone = dictZones(code.GUID)
            Else
                potentialZone = New Zone(Project, code.name, code.volume, code.floorArea)
                potentialZone.GUID = code.GUID
                Project.Zones.Add(potentialZone)
            End If

            potentialZone.SetName(code.name)
            potentialZone.SetVolume(code.volume)
            potentialZone.SetArea(code.floorArea)

            ' A zone without an entry at GetIC(0) gets the fixed limits 150 and -50 instead of the
            ' zone's own delta-T limits.
            If code.GetIC(0) IsNot Nothing Then
                potentialZone.UpperLimit = code.GetUpperLimitForDeltaT()
                potentialZone.LowerLimit = code.GetLowerLimitForDeltaT()
            Else
                potentialZone.UpperLimit = 150
                potentialZone.LowerLimit = -50
            End If

            ' Turn off all current zone groups
            potentialZone.ZoneGroups.Clear()
            ' The loop is bounded by GetZoneGroupCount, and Nothing entries are skipped. Groups
            ' are matched to project groups by name, and a missing group is created and added to
            ' the project. After this loop the zone belongs only to the groups listed in the
            ' building file.
            Dim zoneGroupIdx As Integer = 0
            Dim group As TBD.ZoneGroup = code.GetZoneGroup(zoneGroupIdx)
            Do While zoneGroupIdx < code.GetZoneGroupCount()
                If group IsNot Nothing Then

                    Dim matchingGroup = Project.ZoneGroupByName(group.name)
                    If matchingGroup Is Nothing Then
                        matchingGroup = New ZoneGroup(Project)
                        matchingGroup.Name = group.name
                        Project.ZoneGroups.Add(matchingGroup)
                    End If
                    If Not potentialZone.ZoneGroups.Contains(matchingGroup) Then
                        potentialZone.ZoneGroups.Add(matchingGroup)
                    End If
                End If
                zoneGroupIdx += 1
                group = code.GetZoneGroup(zoneGroupIdx)
            Loop
            zoneIdx += 1
        Loop
        Return True
    End Function

    ''' <summary>
    ''' Only surfaces whose zone has output enabled and appears in the results file are imported.
    ''' Each surface is matched to a project surface by zone GUID and surface number. A match is
    ''' updated in place; otherwise a new surface is added.
    ''' </summary>
    Private Function ImportSurfaces(Project As Model, tsdDoc As TSD.TSDDocument, tbdDoc As TBD.TBDDocument) As Boolean

        ' The loop reads from index 1 until GetZoneData returns Nothing.
        Dim zoneGuids As New List(Of String)

        ' Loop through zones in data and get the zonedata for each zone
        Dim zoneIdx As Integer = 1 ' TSD collections are 1 based
        Do While (Not tsdDoc.simulationData.GetBuildingData.GetZoneData(zoneIdx) Is Nothing)
            zoneGuids.Add(tsdDoc.simulationData.GetBuildingData.GetZoneData(zoneIdx).zoneGUID)
            zoneIdx += 1
        Loop

        zoneIdx = 0 ' TBD collections are 0 based!

        ' zoneIdx is reused here as the index of the surface output spec, starting at 0.
        Dim surfaceOutput As TBD.SurfaceOutputSpec = tbdDoc.Building.GetSurfaceOutputSpec(zoneIdx)
        Do While (Not surfaceOutput Is Nothing)
            Dim importSolar As Boolean = False
            Dim importCurrentPV As Boolean = False
            Dim importDisplacement As Boolean = False
            ' The solar and PV flags both follow solarGain. A value of -1 turns the flag on, and
            ' any other value leaves it off. The displacement flag follows dryBulbTemp in the same
            ' way.
            If surfaceOutput.solarGain = -1 Then importSolar = True
            If surfaceOutput.solarGain = -1 Then importCurrentPV = True
            If surfaceOutput.dryBulbTemp = -1 Then importDisplacement = True

            Dim surfIdx As Integer = 0
            Dim surf As TBD.zoneSurface = surfaceOutput.GetSurface(surfIdx)
            Do While (Not surf Is Nothing)
                ' Skip if we should not output the surface, or it's not in the current zonelist
                If Not surf.zone.output OrElse Not zoneGuids.Contains(surf.zone.GUID) Then
                    surfIdx += 1
                    surf = surfaceOutput.GetSurface(surfIdx)
                    Continue Do
                End If

                Dim found As Boolean = False
                ' This is a linear scan of every project surface for each building surface, so the
                ' cost grows with the product of the two counts.
                For Each existingSurf In Project.Surfaces
                    ' If surface already exists, set it to not be deleted
                    If existingSurf.Zone.GUID = surf.zone.GUID AndAlso existingSurf.Number = surf.number Then
                        existingSurf.bRemove = False
                        existingSurf.Area = surf.area
                        existingSurf.DisplacementEligible = importDisplacement
                        existingSurf.SolarEligible = importSolar
                        existingSurf.PVEligible = importCurrentPV
                        If Not surf.buildingElement Is Nothing Then
                            existingSurf.BEName = surf.buildingElement.name
                        End If
                        found = True
                        Exit For
                    End If
                Next
                If found = False Then
                    ' ZoneByGUID relies on ImportZones having already added this zone, since only
                    ' zones listed in the results file get this far.
                    Dim newSurf As Surface = New Surface(Project, Project.ZoneByGUID(surf.zone.GUID), importSolar, importCurrentPV, _
                                                         importDisplacement, surf.number, surf.area)
                    If Not surf.buildingElement Is Nothing Then
                        newSurf.BEName = surf.buildingElement.name
                    End If
                    newSurf.bRemove = False
                    Project.Surfaces.Add(newSurf)
                End If
                surfIdx += 1
                surf = surfaceOutput.GetSurface(surfIdx)
            Loop
            zoneIdx += 1
            surfaceOutput = tbdDoc.Building.GetSurfaceOutputSpec(zoneIdx)
        Loop
        Return True
    End Function

    ''' <summary>
    ''' Heating days are read from index 0 and then cooling days, each until the getter returns
    ''' Nothing. Both are added with the arguments 1 and 24. The name check covers every existing
    ''' condition whatever its type. For example, a cooling day named the same as an existing
    ''' heating day is not added.
    ''' </summary>
    Private Function ImportDesignDays(Project As Model, tbdDoc As TBD.TBDDocument) As Boolean
        Dim dayIdx = 0
        Dim hd As TBD.HeatingDesignDay = tbdDoc.Building.GetHeatingDesignDay(dayIdx)

        Do While (Not hd Is Nothing)
            Dim dc As New DesignCondition(tpdxEnums.DesignConditionType.HeatingDay, hd.name, 1, 24)
            Dim alreadyExists As Boolean = False
            For Each DayFromProject As DesignCondition In Project.Plantroom.DesignConditions
                If DayFromProject.Name = dc.Name Then
                    alreadyExists = True
                    Exit For
                End If
            Next
            If alreadyExists = False Then
                Project.Plantroom.DesignConditions.Add(dc)
            End If
            dayIdx = dayIdx + 1
            hd = tbdDoc.Building.GetHeatingDesignDay(dayIdx)
        Loop

        dayIdx = 0
        Dim cd As TBD.CoolingDesignDay = tbdDoc.Building.GetCoolingDesignDay(dayIdx)
        Do While (Not cd Is Nothing)
            Dim dc As New DesignCondition(tpdxEnums.DesignConditionType.CoolingDay, cd.name, 1, 24)
            Dim alreadyExists As Boolean = False
            For Each DayFromProject As DesignCondition In Project.Plantroom.DesignConditions
                If DayFromProject.Name = dc.Name Then
                    alreadyExists = True
                    Exit For
                End If
            Next

            If alreadyExists = False Then Project.Plantroom.DesignConditions.Add(dc)

            dayIdx = dayIdx + 1
            cd = tbdDoc.Building.GetCoolingDesignDay(dayIdx)
        Loop

        Return True
    End Function

    ''' <summary>
    ''' Because Project is ByRef, the caller's variable is set to Nothing.
    ''' </summary>
    Public Sub CloseProject(ByRef Project As Model)
        Project = Nothing
    End Sub

    ''' <summary>
    ''' On any exception a message is shown and the caller's Project keeps its previous value,
    ''' because the loaded model is assigned only after Serialise and Finalise succeed.
    ''' </summary>
    Public Sub OpenProject(ByRef Project As Model, ByVal strFileName As String)
        Try
            Dim doc As New XmlDocument()
            Using zip As ZipFile = ZipFile.Read(strFileName)
                Using ms As New System.IO.MemoryStream()
                    ' Extract leaves the stream position at the end, so the Seek back to 0 is
                    ' needed before Load can read the XML.
                    zip("database").Extract(ms)
                    ms.Seek(0, System.IO.SeekOrigin.Begin)
                    doc.Load(ms)
                End Using
            End Using

            Dim doccelement As XmlElement = doc.DocumentElement
            TasAssert(doccelement.Name = "TPDx")
            Dim version As Integer = CInt(doccelement.SelectSingleNode("Version").FirstChild.Value)

            ' The reader is rooted at the Project element, which matches the node that SaveProject
            ' fills through XmlWrapperWriter.
            Dim reader As New XmlWrapperReader(doc, doccelement.SelectSingleNode("Project"), New List(Of XmlWrapperDelayLoadBase))

            Dim loaded As New Model()
            loaded.Path = strFileName
            loaded.Serialise(reader)
            reader.Finalise()
            Project = loaded

            ' ProjectDirectory is shared and set only after a successful load.
            Model.ProjectDirectory = System.IO.Path.GetDirectoryName(strFileName)
        Catch ex As System.Exception
            MsgBox(FmtStr("FMT_ErrorOpeningMessage", ex.Message))
        End Try
    End Sub

    Public Sub NewProject(ByRef Project As Model, ByVal strFileName As String)
        Project = New Model()
        Project.Path = strFileName
    End Sub

    ''' <summary>
    ''' Exceptions are discarded here, and SaveProject also catches its own errors, so a failed save
    ''' gives the caller no sign of failure.
    ''' </summary>
    Public Sub CopyProjectFromStudio(ByVal strFileName As String, ByVal tpdxModel As Model)
        Try
            SaveProject(tpdxModel, strFileName)
        Catch ex As System.Exception
        End Try
    End Sub

    ''' <summary>
    ''' A Nothing or empty file name returns without writing anything. Other errors are reported in
    ''' a message box and not rethrown.
    ''' </summary>
    Public Sub SaveProject(ByVal Project As Model, ByVal strFileName As String)
        If strFileName Is Nothing OrElse strFileName = "" Then Return

        Try
            Dim doc As New XmlDocument()
            doc.AppendChild(doc.CreateXmlDeclaration("1.0", "UTF-8", ""))

            Dim x As XmlElement = doc.CreateElement("TPDx")
            Dim version As XmlElement = doc.CreateElement("Version")
            ' The version written is TPDxVersionNumber, so saved files carry the value 2.
            version.AppendChild(doc.CreateTextNode(CStr(TPDxVersionNumber)))
            x.AppendChild(version)

            doc.AppendChild(x)
            Dim writer As New XmlWrapperWriter(doc, doc.CreateElement("Project"))
            ' The Project element is attached under the root before serialising, so everything the
            ' model writes ends up inside the document.
            x.AppendChild(writer._node)
            Project.Serialise(writer)

            Using zip As New ZipFile()
                Using ms As New System.IO.MemoryStream()
                    ' Save leaves the stream at its end, so it is rewound before AddEntry.
                    ' zip.Save is called inside the MemoryStream's Using block so the stream is
                    ' still open when the entry is written.
                    doc.Save(ms)
                    ms.Seek(0, System.IO.SeekOrigin.Begin)
                    zip.AddEntry("database", ms)
                    zip.Save(strFileName)
                End Using
            End Using
        Catch ex As System.Exception
            MsgBox("Error saving file: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Splits only on forward slashes. For example, "a/b/c.tpdx" gives "c.tpdx", while a path with
    ''' only backslashes comes back unchanged. An empty string gives an empty string.
    ''' </summary>
    Public Function FileNameFromPath(ByVal strPath As String) As String
        Dim astr() As String = strPath.Split(New Char() {"/"c})
        Return astr(astr.Length - 1)
    End Function

    Public Property ActiveGrid() As PropertyGrid
        Get
            Return activeGridField
        End Get
        Set(ByVal value As PropertyGrid)
            activeGridField = value
        End Set
    End Property

    ''' <summary>
    ''' The result is cached in LangString, so the registry is read only on the first call.
    ''' CreateSubKey opens the key, or creates it if it is missing. A missing value reads as 0 and
    ''' falls through to "en-GB".
    ''' </summary>
    Public Function OurLanguage() As String
        If String.IsNullOrEmpty(LangString) Then
            Dim lang As Integer = 0
            Dim studioKey As Microsoft.Win32.RegistryKey
            studioKey = My.Computer.Registry.CurrentUser.CreateSubKey("Software\CYDAFEN\TasManager\Language")
            If (studioKey IsNot Nothing) Then
                lang = CInt(studioKey.GetValue("Language", 0))
                studioKey.Close()
            End If

            ' Only the low byte is compared. For example, 0x0407 masks to 0x07 and gives "de-DE".
            Select Case lang And &HFF
                Case &H4   ' == CHINESE
                    LangString = "zh-CHS"
                Case &H9
                    LangString = "en-GB"
                Case &H7
                    LangString = "de-DE"
                Case &H19
                    LangString = "ru-RU"
                Case &H10
                    LangString = "it-IT"
                Case Else
                    LangString = "en-GB"
            End Select
        End If
        Return LangString

    End Function

    Public Sub TasAssert(ByVal t As Boolean)
    End Sub

End Module
