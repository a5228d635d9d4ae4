' Keeps application-wide state for the project being edited and imports simulation results into
' it. One object space (os) backs the project file: OpenProject, NewProject and
' CopyProjectFromStudio each create it and set tpdxFilePath, SaveProject persists through it, and
' CloseProject releases it. ImportTSD takes a results document, registers its building file, then
' merges zones, surfaces and design days from that building into TheProject in that order before
' saving. The rest of the state here, such as the active grid, launch client, converter, custom
' fuel sources and language string, is shared module-wide and set or read by callers.
Imports System.Collections.ObjectModel
Imports EDSL.Controls
Imports System.IO
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Resources
Imports System.Reflection
Imports System.Windows.Forms
<System.Runtime.InteropServices.ComVisible(False)> _
Module tpdxGlobals
    Private activeGridField As PropertyGrid

    ''' <summary>
    ''' Current project model. OpenProject and NewProject replace it, CloseProject clears it, and
    ''' the import functions read and change it in place.
    ''' </summary>
    Dim tpdxProject As Model
    ''' <summary>
    ''' The model and assembly names are passed to every new object space, so all project files are
    ''' opened with the same schema.
    ''' </summary>
    Const modelName As String = "TPDx4.kvtmodel"
    Const assemblyName As String = "TPDx"
    ''' <summary>
    ''' Shared object space for the open project file. While it is Nothing, SaveProject does nothing
    ''' and CloseProject leaves TheProject alone.
    ''' </summary>
    Dim os As MP.Karvonite.ObjectSpace
    Dim tpdxFilePath As String
    Public activeDoc As TPD.TPDDoc
    Public activePath As String

    Private ConverterObj As TasConv.TasConverter
    Private LangString As String
    Private LaunchClientField As tpdxEnums.LaunchClientType
    Private customFuelSourcesField As New Collection(Of TPD.FuelSource)
    Private customPopulatedField As Boolean = False
    Private doGarbageCollectField As Boolean = True

    Public ExistingFile As Boolean = False
    Public ExistingPlantroom As TPD.PlantRoom = Nothing

    Dim fanWarningShownField As Boolean = False

    ''' <summary>
    ''' Source of the localized message and progress text used by the import and file routines.
    ''' </summary>
    Dim rm As System.Resources.ResourceManager = My.Resources.ResourceManager

    Public Property Converter As TasConv.TasConverter
        Get
            ' Created lazily on first read. Assigning Nothing through the setter makes the next
            ' read build a fresh converter.
            If ConverterObj Is Nothing Then
                ConverterObj = New TasConv.TasConverter
            End If

            Return ConverterObj
        End Get
        Set(value As TasConv.TasConverter)
            ConverterObj = value
        End Set
    End Property

    Public ReadOnly Property CustomFuelSources As Collection(Of TPD.FuelSource)
        Get
            Return customFuelSourcesField
        End Get
    End Property

    Public Property CustomPopulated As Boolean
        Get
            Return customPopulatedField
        End Get
        Set(value As Boolean)
            customPopulatedField = value
        End Set
    End Property

    ''' <summary>
    ''' Reading this property changes it: the first read returns False and sets the flag, and every
    ''' later read returns True. Callers can use a False result as the one cue to show the warning.
    ''' </summary>
    Public ReadOnly Property FanWarningShown As Boolean
        Get
            If fanWarningShownField Then
                Return True
            End If

            fanWarningShownField = True
            Return False
        End Get
    End Property

    Property TheProject() As Model
        Get
            Return tpdxProject
        End Get
        Set(ByVal tpProject As Model)
            tpdxProject = tpProject
        End Set
    End Property

    ReadOnly Property TheProjectPath() As String
        Get
            Dim strReturn As String = ""
            Try
                strReturn = tpdxFilePath
            Catch ex As Exception

            End Try

            Return strReturn
        End Get
    End Property

    ReadOnly Property LaunchClient() As tpdxEnums.LaunchClientType
        Get
            Return LaunchClientField
        End Get
    End Property

    Sub SetLaunchClient(ByVal type As tpdxEnums.LaunchClientType)
        LaunchClientField = type
    End Sub

    ''' <summary>
    ''' Merges a results document into the project. The building file it names must exist, otherwise
    ''' it shows a message and returns False. Both COM documents are released in the Finally block
    ''' even on an early return, so the caller must not use tsdDoc afterwards. The project is saved
    ''' only when all three import steps succeed.
    ''' </summary>
    Function ImportTSD(ByVal tsdDoc As TSD.TSDDocument, ByVal _thread As BackgroundWorker) As Boolean
        Dim strTBDPath As String = tsdDoc.SimulationData.buildingPath

        If Not File.Exists(strTBDPath) Then
            MessageBox.Show(rm.GetString("STR_BuildingFileCannotBeFound") & vbCrLf & strTBDPath & vbCrLf + vbCrLf + rm.GetString("STR_CannotContinueImport"))
            Return False
        End If

        Dim shouldAdd As Boolean = True
        ' Paths are compared case-insensitively, so "C:\A.tbd" and "c:\a.tbd" are stored once.
        For Each str As String In TheProject.TBDFilePaths
            If str.ToLower = strTBDPath.ToLower Then
                shouldAdd = False
                Exit For
            End If
        Next

        If shouldAdd Then
            TheProject.TBDFilePaths.Add(strTBDPath)
        End If

        Dim tbdDoc As New TBD.TBDDocument

        ' This runs after the path has been recorded, so a file that cannot be opened still leaves
        ' its path in TBDFilePaths.
        If Not EDSL.Controls.FileAccess.TryOpenFileReadOnly(strTBDPath, False) Then
            Return False
        End If

        tbdDoc.openReadOnly(strTBDPath)

        Try
            _thread.ReportProgress(3, rm.GetString("LBL_ImportingZones"))
            ' Zones must be imported before surfaces, because new surfaces look up their zone with
            ' ZoneByGUID.
            If Not ImportZones(tsdDoc, tbdDoc) Then
                Return False
            End If

            _thread.ReportProgress(4, rm.GetString("LBL_ImportingSurfaces"))
            If Not ImportSurfaces(tsdDoc, tbdDoc) Then
                Return False
            End If

            _thread.ReportProgress(5, rm.GetString("LBL_ImportingDesignDays"))
            If Not ImportDesignDays(tbdDoc) Then
                Return False
            End If
        Finally
            EDSL.Controls.FileAccess.ClearCOMObject(tbdDoc)
            EDSL.Controls.FileAccess.ClearCOMObject(tsdDoc)
        End Try

        _thread.ReportProgress(6, rm.GetString("LBL_SavingDotDotDot"))
        tpdxGlobals.SaveProject()

        Return True
    End Function

    ''' <summary>
    ''' Brings each zone listed in the results into the project, matched to the building by GUID.
    ''' Matched zones are updated and the rest are created. If a results zone is missing from the
    ''' building, it returns False and stops, and zones already handled keep their changes.
    ''' </summary>
    Private Function ImportZones(ByVal tsdDoc As TSD.TSDDocument, ByVal tbdDoc As TBD.TBDDocument) As Boolean

        ' ToDictionary and the Add below both throw on a repeated GUID, so GUIDs must be unique in
        ' the project and in the building.
        Dim dictExistingZones As Dictionary(Of String, Zone) = TheProject.Zones.ToDictionary(Function(x) x.GUID)

        Dim dictZonesFromTBD As New Dictionary(Of String, TBD.zone)

        Dim i As Integer = 0
        ' Building zones are read from index 0 until GetZone returns Nothing.
        While Not tbdDoc.Building.GetZone(i) Is Nothing
            Dim tbdZone As TBD.zone = tbdDoc.Building.GetZone(i)
            dictZonesFromTBD.Add(tbdZone.GUID, tbdZone)
            i = i + 1
        End While

        ' Results zone data is indexed from 1, unlike the building zones, which start at 0.
        i = 1
        Dim buildingData As TSD.BuildingData = tsdDoc.SimulationData.GetBuildingData()
        While Not buildingData.GetZoneData(i) Is Nothing
            Dim zoneData As TSD.ZoneData = buildingData.GetZoneData(i)

            If Not dictZonesFromTBD.ContainsKey(zoneData.zoneGUID) Then
                MessageBox.Show(rm.GetString("STR_ZoneInResultsFileNotFoundInBuildingFile") & vbCrLf & zoneData.name & vbCrLf + vbCrLf + rm.GetString("STR_CannotProceedWithImport"))
                Return False
            End If

            Dim zoneFromTBD As TBD.zone = dictZonesFromTBD(zoneData.zoneGUID)

            Dim projectZone As Zone = Nothing

            If dictExistingZones.ContainsKey(zoneFromTBD.GUID) Then
                projectZone = dictExistingZones(zoneFromTBD.GUID)
            Else
                projectZone = New Zone(zoneFromTBD.name, zoneFromTBD.volume, zoneFromTBD.floorArea)
                projectZone.GUID = zoneFromTBD.GUID
                TheProject.Zones.Add(projectZone)
            End If

            projectZone.SetName(zoneFromTBD.name)
            projectZone.SetVolume(zoneFromTBD.volume)
            projectZone.SetArea(zoneFromTBD.floorArea)

            ' Limits come from the building only when the zone has an entry at GetIC(0); otherwise
            ' fixed defaults of 150 and -50 are used.
            If Not zoneFromTBD.GetIC(0) Is Nothing Then
                projectZone.UpperLimit = zoneFromTBD.GetUpperLimitForDeltaT
                projectZone.LowerLimit = zoneFromTBD.GetLowerLimitForDeltaT
            Else
                projectZone.UpperLimit = 150
                projectZone.LowerLimit = -50
            End If

            ' Group membership is rebuilt from the building each time, so groups the zone has left
            ' are dropped. Groups are shared by name across zones, and a new project group is made
            ' only when no group of that name exists.
            projectZone.ZoneGroups.Clear()
            Dim g As Integer = 0
            Dim tbdZoneGroup As TBD.ZoneGroup = zoneFromTBD.GetZoneGroup(g)
            While g < zoneFromTBD.GetZoneGroupCount
                If Not tbdZoneGroup Is Nothing Then
                    Dim group As ZoneGroup = TheProject.ZoneGroupByName(tbdZoneGroup.name)
                    If group Is Nothing Then
                        group = New ZoneGroup
                        group.Name = tbdZoneGroup.name
                        TheProject.ZoneGroups.Add(group)
                    End If

                    If Not projectZone.ZoneGroups.Contains(group) Then
                        projectZone.ZoneGroups.Add(group)
                    End If
                End If

                g = g + 1
                tbdZoneGroup = zoneFromTBD.GetZoneGroup(g)
            End While

            i = i + 1
        End While

        Return True
    End Function

    ''' <summary>
    ''' Adds or updates a project surface for every surface in the building's output specs whose
    ''' zone is both marked for output and present in the results. Each zone is looked up by GUID;
    ''' the surface number tells surfaces within a zone apart.
    ''' </summary>
    Private Function ImportSurfaces(ByVal tsdDoc As TSD.TSDDocument, ByVal tbdDoc As TBD.TBDDocument) As Boolean
        ' GUIDs of the zones in the results, read from index 1 in the same way as ImportZones.
        Dim zoneGuids As New List(Of String)
        Dim i As Integer = 1
        While Not tsdDoc.SimulationData.GetBuildingData().GetZoneData(i) Is Nothing
            zoneGuids.Add(tsdDoc.SimulationData.GetBuildingData().GetZoneData(i).zoneGUID)

            i = i + 1
        End While

        i = 0
        Dim surfaceOutput As TBD.SurfaceOutputSpec = tbdDoc.Building.GetSurfaceOutputSpec(i)
        While Not surfaceOutput Is Nothing
            Dim blnPV As Boolean = False
            Dim blnSolar As Boolean = False
            Dim blnDisplacement As Boolean = False

            ' A spec-level value of -1 marks every surface in that spec as eligible. PV and solar
            ' eligibility both depend on solarGain, and displacement depends on dryBulbTemp.
            If surfaceOutput.solarGain = -1 Then
                blnPV = True
            End If

            If surfaceOutput.solarGain = -1 Then
                blnSolar = True
            End If

            If surfaceOutput.dryBulbTemp = -1 Then
                blnDisplacement = True
            End If

            Dim j As Integer = 0
            Dim zoneSurface As TBD.zoneSurface = surfaceOutput.GetSurface(j)
            While Not zoneSurface Is Nothing
                Dim comparisonZone As TBD.zone = zoneSurface.zone
                ' Surfaces that are skipped still have to advance j; without it the loop would
                ' repeat the same surface forever.
                If Not comparisonZone.output Or Not zoneGuids.Contains(comparisonZone.GUID) Then
                    j = j + 1
                    zoneSurface = surfaceOutput.GetSurface(j)

                    Continue While
                End If

                Dim blnFoundSurface As Boolean = False
                For Each existingSurface As Surface In TheProject.Surfaces
                    ' A surface matches only when both the zone GUID and the surface number agree,
                    ' e.g. zone G number 3 updates only the existing G/3 entry.
                    If existingSurface.Zone.GUID = CType(zoneSurface.zone, TBD.IZone).GUID AndAlso existingSurface.Number = zoneSurface.number Then
                        ' bRemove is cleared on every surface matched or created here, so surfaces
                        ' missing from this import keep whatever value they already had.
                        existingSurface.bRemove = False
                        existingSurface.Area = zoneSurface.area
                        existingSurface.DisplacementEligible = blnDisplacement
                        existingSurface.SolarEligible = blnSolar
                        existingSurface.PVEligible = blnPV
                        If Not zoneSurface.buildingElement Is Nothing Then
                            ' BEName is overwritten only when a building element is present, so a
                            ' surface that has lost its element keeps its old name.
                            existingSurface.BEName = zoneSurface.buildingElement.name
                        End If

                        blnFoundSurface = True
                        Exit For
                    End If
                Next

                If Not blnFoundSurface Then
                    Dim newSurface As New Surface( _
                                       TheProject.ZoneByGUID(zoneSurface.zone.GUID), _
                                      blnPV, blnSolar, blnDisplacement, zoneSurface.number, _
                                      zoneSurface.area _
                                        )

                    If Not zoneSurface.buildingElement Is Nothing Then
                        newSurface.BEName = zoneSurface.buildingElement.name
                    End If

                    newSurface.bRemove = False
                    TheProject.Surfaces.Add(newSurface)
                End If

                j = j + 1
                zoneSurface = surfaceOutput.GetSurface(j)
            End While

            i = i + 1
            surfaceOutput = tbdDoc.Building.GetSurfaceOutputSpec(i)
        End While

        Return True
    End Function
    
    ''' <summary>
    ''' Adds one design condition for each heating design day and then each cooling design day, all
    ''' spanning 1 to 24. A day is skipped if any condition with the same name exists, whatever its
    ''' type. So a cooling day named like an existing heating day is not added.
    ''' </summary>
    Private Function ImportDesignDays(ByVal tbdDoc As TBD.TBDDocument) As Boolean
        Dim i As Integer = 0
        Dim designDay As TBD.HeatingDesignDay = tbdDoc.Building.GetHeatingDesignDay(i)
        While Not designDay Is Nothing
            Dim newCondition As New DesignCondition(tpdxEnums.DesignConditionType.HeatingDay, designDay.name, 1, 24)
            Dim blnFound As Boolean = False
            For Each con As DesignCondition In TheProject.Plantroom.DesignConditions
                If con.Name = newCondition.Name Then
                    blnFound = True
                    Exit For
                End If
            Next
            If Not blnFound Then
                TheProject.Plantroom.DesignConditions.Add(newCondition)
            End If

            i = i + 1
            designDay = tbdDoc.Building.GetHeatingDesignDay(i)
        End While

        i = 0
        Dim ccd As TBD.CoolingDesignDay = tbdDoc.Building.GetCoolingDesignDay(i)
        While Not ccd Is Nothing
            Dim newCondition As New DesignCondition(tpdxEnums.DesignConditionType.CoolingDay, ccd.name, 1, 24)
            Dim blnFound As Boolean = False
            For Each con As DesignCondition In TheProject.Plantroom.DesignConditions
                If con.Name = newCondition.Name Then
                    blnFound = True
                    Exit For
                End If
            Next
            If Not blnFound Then
                TheProject.Plantroom.DesignConditions.Add(newCondition)
            End If

            i = i + 1
            ccd = tbdDoc.Building.GetCoolingDesignDay(i)
        End While

        Return True
    End Function

    ''' <summary>
    ''' Closes the object space and clears TheProject, but only when a file is open.
    ''' </summary>
    Sub CloseProject()
        If Not os Is Nothing Then
            os.Close()
            os = Nothing
            TheProject = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Opens an existing project file and makes its first Model the current project. If opening
    ''' fails, the error is shown and TheProject stays as the new empty Model set at the start. A
    ''' file with no Model makes First throw, and that error takes the same path.
    ''' </summary>
    Sub OpenProject(ByVal strFileName As String)
        Try
            TheProject = New Model()
            tpdxFilePath = strFileName

            os = New MP.Karvonite.ObjectSpace(modelName, assemblyName)
            os.Open(tpdxFilePath, MP.Karvonite.ObjectSpaceOpenMode.ReadWrite)

            TheProject = os.OfType(Of Model).First()
            ' Shared directory setting, updated only after the model has loaded successfully.
            Model.ProjectDirectory = System.IO.Path.GetDirectoryName(tpdxFilePath)

        Catch ex As Exception
            MsgBox(String.Format(rm.GetString("FMT_ErrorOpeningMessage"), ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Creates a project file, overwriting any file at that path, then stores and saves an empty
    ''' Model as the current project.
    ''' </summary>
    Sub NewProject(ByVal strFileName As String)
        Try
            tpdxFilePath = strFileName

            os = New MP.Karvonite.ObjectSpace(modelName, assemblyName)
            os.CreateObjectLibrary(strFileName, MP.Karvonite.ExistingFileAction.Overwrite)
            os.Open(strFileName, MP.Karvonite.ObjectSpaceOpenMode.ReadWrite)

            TheProject = New Model()
            os.Add(TheProject)
            SaveProject()

        Catch ex As Exception
            MsgBox(String.Format(rm.GetString("FMT_ErrorNewingMessage"), ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Writes a clone of the given model to a new file that overwrites any existing one, and leaves
    ''' the object space open on it. TheProject is not changed here, and errors are not reported.
    ''' </summary>
    Public Sub CopyProjectFromStudio(ByVal strFileName As String, ByVal tpdxModel As Model)
        Try
            tpdxFilePath = strFileName

            os = New MP.Karvonite.ObjectSpace(modelName, assemblyName)
            os.CreateObjectLibrary(strFileName, MP.Karvonite.ExistingFileAction.Overwrite)
            os.Open(strFileName, MP.Karvonite.ObjectSpaceOpenMode.ReadWrite)

            os.Add(tpdxModel.Clone())
            SaveProject()

        Catch ex As Exception
        End Try
    End Sub

    Sub SaveProject()
        If Not os Is Nothing Then
            os.Save()
        End If
    End Sub

    ''' <summary>
    ''' Returns the text after the last forward slash, e.g. "a/b/c.tsd" gives "c.tsd". Backslashes
    ''' are not split on, so "a\b.tsd" comes back whole.
    ''' </summary>
    Function FileNameFromPath(ByVal strPath As String) As String
        Dim arr() As String = strPath.Split(CChar("/"))
        Return arr(arr.Length - 1)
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
    ''' Works out the culture name once and caches it in LangString. Only the low byte of the stored
    ''' value is used: a value whose low byte is &amp;H9 gives "en-GB". A missing value reads as 0
    ''' and also falls to "en-GB".
    ''' </summary>
    Function OurLanguage() As String
        If String.IsNullOrEmpty(LangString) Then
            Dim langValue As Integer = 0

            ' CreateSubKey opens the key, or creates it when it does not exist.
            Dim regkey As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.CreateSubKey("Software\CYDAFEN\TasManager\Language")
            If regkey IsNot Nothing Then
                langValue = CType(regkey.GetValue("Language", 0), Integer)
                regkey.Close()
            End If

            Select Case (langValue And &HFF)
                Case &H4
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
                    ' default to English
                    LangString = "en-GB"
            End Select
        End If

        Return LangString
    End Function

    Sub TasAssert(t As Boolean)
    End Sub

End Module
