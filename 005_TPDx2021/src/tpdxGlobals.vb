' Holds the application-wide state of a TPDx session and the routines that load, save and import a
' project. A project file is a zip archive with one entry, "database", holding an XML document
' whose TPDx2021 root carries a Version number and a Project element that the Model serialises
' itself into and out of. ImportTSD drives a results import: it opens the building file named by
' the results document, then ImportZones, ImportSurfaces and ImportDesignDays merge zones,
' surfaces and design conditions into the Model in that order, and the project is saved. SaveLock
' serialises saves coming from different threads, and OurLanguage caches a culture name read once
' from the registry.
Imports System.ComponentModel
Imports Ionic.Zip
Imports System.Xml
Imports System.IO

<System.Runtime.InteropServices.ComVisible(False)>
Friend Module tpdxGlobals
    ''' <summary>
    ''' Written into the Version element of every file SaveProject produces.
    ''' </summary>
    Const TPDxVersionNumber As Integer = 2

    Public activeDoc As TPD.TPDDoc
    Public activePath As String

    Private activeGridField As PropertyGrid

    Public Property ActiveGrid() As PropertyGrid
        Get
            Return activeGridField
        End Get
        Set(ByVal value As PropertyGrid)
            activeGridField = value
        End Set
    End Property

    Private LaunchClientField As tpdxEnums.LaunchClientType
    Public ReadOnly Property LaunchClient() As tpdxEnums.LaunchClientType
        Get
            Return LaunchClientField
        End Get
    End Property
    ''' <summary>
    ''' Only way to change LaunchClient, since the property itself is read-only.
    ''' </summary>
    Public Sub SetLaunchClient(type As tpdxEnums.LaunchClientType)
        LaunchClientField = type
    End Sub

    'Warn user about fan heat
    Private fanWarningShownField As Boolean = False
    ''' <summary>
    ''' Reading has a side effect: the first read returns False and sets the flag, so every later
    ''' read returns True, letting a caller show the warning once per session.
    ''' </summary>
    Public ReadOnly Property FanWarningShown As Boolean
        Get
            If fanWarningShownField = True Then Return True

            fanWarningShownField = True
            Return False
        End Get
    End Property

    Public GLOBAL_UKBR_DHW_PUMPS_LOAD_DAYS_ONLY As Boolean = True

    ''' <summary>
    ''' Creates the converter lazily on first read; assigning Nothing makes the next read create a
    ''' fresh one.
    ''' </summary>
    Public Property Converter As TasConv.TasConverter
        Get
            If ConverterObj Is Nothing Then
                ConverterObj = New TasConv.TasConverterClass()
            End If
            Return ConverterObj
        End Get
        Set(value As TasConv.TasConverter)
            ConverterObj = value
        End Set
    End Property
    Private ConverterObj As TasConv.TasConverter

    'Fuel Sources
    Private customFuelSourcesField As New Collections.ObjectModel.Collection(Of TPD.FuelSource)
    ''' <summary>
    ''' Read-only only as a reference; callers add and remove fuel sources in this same collection.
    ''' </summary>
    Public ReadOnly Property CustomFuelSources() As Collections.ObjectModel.Collection(Of TPD.FuelSource)
        Get
            Return customFuelSourcesField
        End Get
    End Property

    Private customPopulatedField As Boolean = False
    Public Property CustomPopulated As Boolean
        Get
            Return customPopulatedField
        End Get
        Set(value As Boolean)
            customPopulatedField = value
        End Set
    End Property

    Public ExistingFile As Boolean = False
    Public ExistingPlantroom As TPD.PlantRoom = Nothing

    Public ReadOnly Property RM As Resources.ResourceManager
        Get
            Return My.Resources.Resources.ResourceManager
        End Get
    End Property

    ''' <summary>
    ''' Returns False without saving if the building file is missing, cannot be opened, or any
    ''' import step fails; progress values 3 to 6 are reported to the worker in order. Both
    ''' documents are released in the Finally block, so the caller cannot use tsdDoc after this
    ''' returns.
    ''' </summary>
    Public Function ImportTSD(Project As Model, tsdDoc As TSD.TSDDocument, _thread As BackgroundWorker) As Boolean
        Dim strBuildingPath As String = tsdDoc.SimulationData.buildingPath
        If File.Exists(strBuildingPath) = False Then
            MessageBox.Show(RM.GetString("STR_BuildingFileCannotBeFound") & vbCrLf & strBuildingPath & vbCrLf & vbCrLf & RM.GetString("STR_CannotContinueImport"))
            Return False
        End If

        'Check whether the building path is in our list of paths already
        Dim bBuildingPathFound As Boolean = True
        ' The flag stays True only when the path is not yet listed; the comparison ignores case,
        ' so C:\A.tbd and c:\a.tbd count as the same path.
        For Each path In Project.TBDFilePaths
            If path.ToLower() = strBuildingPath.ToLower() Then
                bBuildingPathFound = False
                Exit For
            End If
        Next
        If bBuildingPathFound Then
            Project.TBDFilePaths.Add(strBuildingPath)
        End If

        Dim tbdDoc As New TBD.TBDDocument
        ' The path is added to TBDFilePaths before this check, so it stays listed even when the
        ' file cannot be opened.
        If EDSL.Controls.FileAccess.TryOpenFileReadOnly(strBuildingPath, False) = False Then
            Return False
        End If
        tbdDoc.openReadOnly(strBuildingPath)

        Try
            _thread.ReportProgress(3, RM.GetString("LBL_ImportingZones"))
            If ImportZones(Project, tsdDoc, tbdDoc) = False Then
                Return False
            End If

            _thread.ReportProgress(4, RM.GetString("LBL_ImportingSurfaces"))
            If ImportSurfaces(Project, tsdDoc, tbdDoc) = False Then
                Return False
            End If

            _thread.ReportProgress(5, RM.GetString("LBL_ImportingDesignDays"))
            If ImportDesignDays(Project, tbdDoc) = False Then
                Return False
            End If
        Finally
            'The following COM objects will cause locking if not explicitly cleaned up
            EDSL.Controls.FileAccess.ClearCOMObject(tbdDoc)
            EDSL.Controls.FileAccess.ClearCOMObject(tsdDoc)
        End Try

        ' Reached only when all three imports returned True, since each failure returns early.
        _thread.ReportProgress(6, RM.GetString("LBL_SavingDotDotDot"))
        SaveProject(Project, Project.Path)

        Return True
    End Function

    Private Function ImportZones(Project As Model, tsdDoc As TSD.TSDDocument, tbdDoc As TBD.TBDDocument) As Boolean

        ' Existing zones are keyed by GUID so imported zones update in place; ToDictionary throws
        ' if two project zones share a GUID.
        Dim LocalZones As Dictionary(Of String, Zone) = Project.Zones.ToDictionary(Of String)(Function(x) x.GUID)
        Dim BuildingZones As New Dictionary(Of String, TBD.zone)
        Dim i As Integer = 0
        ' Building zones are indexed from 0 and the loop stops at the first index returning
        ' Nothing; Add throws if two building zones share a GUID.
        While tbdDoc.Building.GetZone(i) IsNot Nothing
            Dim tbdZone As TBD.zone = tbdDoc.Building.GetZone(i)
            BuildingZones.Add(tbdZone.GUID, tbdZone)
            i += 1
        End While

        ' Results zone data is indexed from 1, unlike the building's zones.
        i = 1
        Dim buildingData As TSD.BuildingData = tsdDoc.SimulationData.GetBuildingData
        While buildingData.GetZoneData(i) IsNot Nothing
            Dim rZone As TSD.ZoneData = buildingData.GetZoneData(i)
            Dim tbdZone As TBD.zone

            ' Every zone with results must exist in the building file; one missing zone aborts the
            ' import, leaving zones already merged in the project.
            If BuildingZones.ContainsKey(rZone.zoneGUID) = False Then
                MessageBox.Show(RM.GetString("STR_ZoneInResultsFileNotFoundInBuildingFile") & vbCrLf & rZone.name & vbCrLf & vbCrLf & RM.GetString("STR_CannotProceedWithImport"))
                Return False
            End If
            tbdZone = BuildingZones(rZone.zoneGUID)

            Dim newZone As Zone = Nothing

            'Insert zone into TPD
            If LocalZones.ContainsKey(tbdZone.GUID) Then
                newZone = LocalZones(tbdZone.GUID)
            Else
                newZone = New Zone(Project, tbdZone.name, tbdZone.volume, tbdZone.floorArea)
                newZone.GUID = tbdZone.GUID

                Project.Zones.Add(newZone)
            End If

            ' Name, volume and area are set for found and new zones alike, so a renamed building
            ' zone renames its project zone.
            newZone.SetName(tbdZone.name)
            newZone.SetVolume(CStr(tbdZone.volume))
            newZone.SetArea(CStr(tbdZone.floorArea))
            If tbdZone.GetIC(0) IsNot Nothing Then 'Frontier does not export the initial conditions
                newZone.UpperLimit = tbdZone.GetUpperLimitForDeltaT
                newZone.LowerLimit = tbdZone.GetLowerLimitForDeltaT
            Else
                ' Without initial conditions the delta-T limits fall back to 150 and -50.
                newZone.UpperLimit = 150
                newZone.LowerLimit = -50
            End If

            'Convert Zone Groups from TBD Zone Group and put them back into the zone
            newZone.ZoneGroups.Clear()
            ' Zone groups are rebuilt from scratch: each is matched by name, created in the
            ' project when absent, and added to the zone at most once; a Nothing group within the
            ' count is skipped rather than ending the loop.
            Dim j As Integer = 0
            Dim tbdZoneGroup As TBD.ZoneGroup = tbdZone.GetZoneGroup(j)
            While j < tbdZone.GetZoneGroupCount
                If tbdZoneGroup IsNot Nothing Then
                    Dim tpdxZoneGroup As ZoneGroup = Project.ZoneGroupByName(tbdZoneGroup.name)
                    If tpdxZoneGroup Is Nothing Then
                        'New Zone Group
                        tpdxZoneGroup = New ZoneGroup(Project)
                        tpdxZoneGroup.Name = tbdZoneGroup.name
                        Project.ZoneGroups.Add(tpdxZoneGroup)
                    End If
                    If newZone.ZoneGroups.Contains(tpdxZoneGroup) = False Then
                        newZone.ZoneGroups.Add(tpdxZoneGroup)
                    End If
                End If
                j += 1
                tbdZoneGroup = tbdZone.GetZoneGroup(j)
            End While

            i += 1
        End While

        Return True
    End Function
    Private Function ImportSurfaces(Project As Model, tsdDoc As TSD.TSDDocument, tbdDoc As TBD.TBDDocument) As Boolean

        'Get zones with results in the TSD file
        Dim resultsZones As New List(Of String)
        ' Collects GUIDs of zones having results, indexed from 1 as in ImportZones; the list is
        ' searched linearly for each surface.
        Dim i As Integer = 1
        While tsdDoc.SimulationData.GetBuildingData.GetZoneData(i) IsNot Nothing
            resultsZones.Add(tsdDoc.SimulationData.GetBuildingData.GetZoneData(i).zoneGUID)
            i += 1
        End While

        'Iterate through surface output specs of type none and notruncate
        '-thus only considering those entered into Tas Model rather than those being referenced from elsewhere
        Dim k As Integer = 0
        ' Output specs and their surfaces are both indexed from 0, each loop ending at the first
        ' Nothing.
        Dim sos As TBD.SurfaceOutputSpec = tbdDoc.Building.GetSurfaceOutputSpec(k)
        While sos IsNot Nothing
            'Check solar incidence setting
            Dim bPVEligible As Boolean = False
            Dim bSolarEligible As Boolean = False
            Dim bDisplacementEligible As Boolean = False

            Dim soflag As Integer

            ' A flag equal to -1, the COM true value, marks the surface eligible; PV and solar
            ' eligibility are both read from solarGain, displacement from dryBulbTemp.
            soflag = sos.solarGain
            If soflag = -1 Then
                bPVEligible = True
            End If

            soflag = sos.solarGain
            If soflag = -1 Then
                bSolarEligible = True
            End If

            soflag = sos.dryBulbTemp
            If soflag = -1 Then
                bDisplacementEligible = True
            End If

            Dim j As Integer = 0
            Dim bs As TBD.zoneSurface = sos.GetSurface(j)
            While bs IsNot Nothing
                Dim zone As TBD.zone = bs.zone
                'Get zones with -a. 'none' output level and 'notruncate' or b. output level set to 1. 
                'The second catches results via COMFA/Regression in cases where we appear not to have results at all.
                If ((Not zone.output) <> 0 OrElse resultsZones.Contains(zone.GUID) = False) Then
                    ' A surface is kept only when Not output is 0, which holds just when the
                    ' zone's output flag is true (-1), and its zone has results; the index
                    ' advances before Continue so the same surface is not revisited.
                    j += 1
                    bs = sos.GetSurface(j)
                    Continue While
                End If

                'Check whether surface already exists
                Dim bSurfaceExisting As Boolean = False
                ' Surfaces match on zone GUID plus surface number, so a number only identifies a
                ' surface within its zone; a match clears bRemove and refreshes area, eligibility
                ' and, when present, the element name.
                For Each surf As Surface In Project.Surfaces
                    Dim bZ As TBD.zone = bs.zone
                    If surf.Zone.GUID = bZ.GUID AndAlso surf.Number = bs.number Then
                        'Surface already exists, so just bring update
                        surf.bRemove = False
                        surf.Area = bs.area
                        surf.DisplacementEligible = bDisplacementEligible
                        surf.SolarEligible = bSolarEligible
                        surf.PVEligible = bPVEligible
                        If Not bs.buildingElement Is Nothing Then
                            surf.BEName = bs.buildingElement.name
                        End If
                        bSurfaceExisting = True

                        Exit For
                    End If
                Next

                If bSurfaceExisting = False Then
                    'Create new Tpd Surface
                    Dim newSurface As New Surface(Project, Project.ZoneByGUID(bs.zone.GUID), bPVEligible, bSolarEligible, bDisplacementEligible, bs.number, bs.area)
                    If Not bs.buildingElement Is Nothing Then
                        newSurface.BEName = bs.buildingElement.name
                    End If

                    newSurface.bRemove = False
                    Project.Surfaces.Add(newSurface)
                End If

                j += 1
                bs = sos.GetSurface(j)
            End While

            k += 1
            sos = tbdDoc.Building.GetSurfaceOutputSpec(k)
        End While
        Return True
    End Function

    Private Function ImportDesignDays(Project As Model, tbdDoc As TBD.TBDDocument) As Boolean

        Dim l As Integer = 0
        ' Heating then cooling design days, each indexed from 0, become design conditions with the
        ' fixed arguments 1 and 24.
        Dim hdd As TBD.HeatingDesignDay = tbdDoc.Building.GetHeatingDesignDay(l)
        While hdd IsNot Nothing
            Dim dc As New DesignCondition(tpdxEnums.DesignConditionType.HeatingDay, hdd.name, 1, 24)
            Dim bFound As Boolean = False
            ' The name check spans existing conditions of both types, so a cooling day sharing a
            ' heating day's name is not added, and rerunning the import adds nothing already
            ' present.
            For Each e As DesignCondition In Project.Plantroom.DesignConditions
                If e.Name = dc.Name Then
                    bFound = True
                    Exit For
                End If
            Next
            If bFound = False Then
                Project.Plantroom.DesignConditions.Add(dc)
            End If

            l += 1
            hdd = tbdDoc.Building.GetHeatingDesignDay(l)
        End While

        l = 0
        Dim cdd As TBD.CoolingDesignDay = tbdDoc.Building.GetCoolingDesignDay(l)
        While cdd IsNot Nothing
            Dim dc As New DesignCondition(tpdxEnums.DesignConditionType.CoolingDay, cdd.name, 1, 24)
            Dim bFound As Boolean = False
            For Each e As DesignCondition In Project.Plantroom.DesignConditions
                If e.Name = dc.Name Then
                    bFound = True
                    Exit For
                End If
            Next
            If bFound = False Then
                Project.Plantroom.DesignConditions.Add(dc)
            End If

            l += 1
            cdd = tbdDoc.Building.GetCoolingDesignDay(l)
        End While
        Return True
    End Function

    ''' <summary>
    ''' Only clears the caller's variable through ByRef; nothing is saved or disposed.
    ''' </summary>
    Public Sub CloseProject(ByRef Project As Model)
        Project = Nothing
    End Sub

    Public Sub OpenProject(ByRef Project As Model, ByVal strFileName As String)
        Try
            Dim databaseDoc As New XmlDocument
            Dim databaseElement As XmlElement
            ' The "database" entry is extracted into memory and rewound so the XML loader reads
            ' from its start; a missing entry or invalid XML lands in the Catch.
            Using zf As ZipFile = ZipFile.Read(strFileName)
                Using strm As MemoryStream = New MemoryStream
                    zf("database").Extract(strm)
                    strm.Seek(0, SeekOrigin.Begin)

                    databaseDoc.Load(strm)
                End Using
            End Using

            databaseElement = databaseDoc.DocumentElement
            TasAssert(databaseElement.Name = "TPDx2021")
            Dim iVersion As Integer = CInt(databaseElement.SelectSingleNode("Version").FirstChild.Value)

            Dim xr As New XmlWrapperReader(databaseDoc, databaseElement.SelectSingleNode("Project"), New List(Of XmlWrapperDelayLoadBase)())
            ' Project is assigned before Serialise runs, so if reading fails the caller's variable
            ' holds a partly loaded Model and the error is only shown in a message box.
            Project = New Model()
            Project.Path = strFileName
            Project.Serialise(xr)
            xr.Finalise()
            ' ProjectDirectory is shared across Model instances and is set only after a successful
            ' read.
            Model.ProjectDirectory = IO.Path.GetDirectoryName(strFileName)

        Catch ex As Exception
            MsgBox(FmtStr("FMT_ErrorOpeningMessage", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' No file is written here; Path is stored for a later SaveProject.
    ''' </summary>
    Public Sub NewProject(ByRef Project As Model, ByVal strFileName As String)
        Project = New Model()
        Project.Path = strFileName
    End Sub

    Public Sub CopyProjectFromStudio(strFileName As String, tpdxModel As Model)
        Try
            SaveProject(tpdxModel, strFileName)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' A Nothing or empty name returns without saving or reporting. Errors are shown in a message
    ''' box and not rethrown, so callers such as ImportTSD cannot tell a failed save from a good
    ''' one.
    ''' </summary>
    Public Sub SaveProject(Project As Model, ByVal strFileName As String)
        If strFileName Is Nothing Then Exit Sub
        If strFileName = "" Then Exit Sub

        ' The wizard saves on the UI thread while the TSD import saves on its worker: one save at a time.
        SyncLock SaveLock
        Try
            Dim databaseDocument As New XmlDocument

            databaseDocument.AppendChild(databaseDocument.CreateXmlDeclaration("1.0", "UTF-8", ""))
            Dim databaseElement As XmlElement = databaseDocument.CreateElement("TPDx2021")
            Dim versionElement As XmlElement = databaseDocument.CreateElement("Version")
            versionElement.AppendChild(databaseDocument.CreateTextNode(CStr(TPDxVersionNumber)))
            databaseElement.AppendChild(versionElement)

            databaseDocument.AppendChild(databaseElement)
            ' The writer's Project element is attached under the root before Serialise fills it.
            Dim xw As New XmlWrapperWriter(databaseDocument, databaseDocument.CreateElement("Project"))
            databaseElement.AppendChild(xw._node)
            Project.Serialise(xw)

            Using zf As New ZipFile
                Using strm As MemoryStream = New MemoryStream()
                    databaseDocument.Save(strm)
                    ' Rewinding lets the zip entry read the XML from the start; the stream stays
                    ' open until zf.Save because the entry's content is read when the archive is
                    ' written.
                    strm.Seek(0, SeekOrigin.Begin)
                    zf.AddEntry("database", strm)
                    zf.Save(strFileName)
                End Using
            End Using
        Catch ex As Exception
            MsgBox("Error saving file: " & ex.Message)
        End Try
        End SyncLock
    End Sub
    ''' <summary>
    ''' Shared by every caller of SaveProject, so two saves cannot build or write a file at the same
    ''' time.
    ''' </summary>
    Private ReadOnly SaveLock As New Object

    Public Function FileNameFromPath(ByVal strPath As String) As String
        ' Splits only on forward slashes: "a/b/c.tpdx" yields "c.tpdx", while a path using only
        ' backslashes comes back whole.
        Dim strParts() As String = strPath.Split("/"c)
        Return strParts(strParts.Length - 1)
    End Function

    Private LangString As String
    ' Primary language ids of the Windows language codes stored in the Language key.
    Private Const LANG_CHINESE As Integer = &H4, LANG_ENGLISH As Integer = &H9, LANG_GERMAN As Integer = &H7, LANG_RUSSIAN As Integer = &H19, LANG_ITALIAN As Integer = &H10
    ''' <summary>
    ''' The result is cached in LangString after the first call. CreateSubKey creates the key if
    ''' absent, leaving the value missing and i at 0, which maps to en-GB. Only the low byte of the
    ''' stored code is compared, so &amp;H0407 gives &amp;H07 and de-DE, and any unlisted language
    ''' falls back to en-GB.
    ''' </summary>
    Public Function OurLanguage() As String
        If String.IsNullOrEmpty(LangString) Then
            'Check for installation language
            Dim i As Integer = 0
            Dim key As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.CreateSubKey("Software\EDSL\TasManager\Language")
            If Not key Is Nothing Then
                i = CInt(key.GetValue("Language", 0))
                key.Close()
            End If

            Select Case (i And &HFF)
                Case LANG_CHINESE : LangString = "zh-CHS"
                Case LANG_ENGLISH : LangString = "en-GB"
                Case LANG_GERMAN : LangString = "de-DE"
                Case LANG_RUSSIAN : LangString = "ru-RU"
                Case LANG_ITALIAN : LangString = "it-IT"
                Case Else : LangString = "en-GB"
            End Select
        End If
        Return LangString
    End Function

    Public Sub TasAssert(ByVal t As Boolean)

    End Sub

End Module
