' Runs the design-day setup and simulation for a building document and keeps the wizard's shared
' state between pages. generate clears the cooling condition cache and starts a background worker.
' The worker removes design days left by an earlier run, builds cooling and heating design days,
' conditions and zone groups from the selected weather and zone settings, and writes the choices
' to an XML file. When the worker finishes, the simulation starts on the UI side, and its progress
' arrives as window messages that drive the progress bar and, on the final message, the move to
' the report page.
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.IO
Imports System.Threading
Imports DesignDayWizard.Misc
Imports System.Globalization
Imports System.Xml.Serialization
Imports DesignDayWizard.Data.ASHRAE

Module DesignDayGlobals
    Public tbdLock As New Object
    Public theTBD As TBD.TBDDocument
    Public theGALDAVIA As GALDAVIA.Document

    ''' <summary>
    ''' The flags are read in DoWork; each one decides whether its builder runs and whether its data
    ''' goes into the saved XML.
    ''' </summary>
    Public createHDD As Boolean = False
    Public createCDD As Boolean = False
    ''' <summary>
    ''' Only the first entry of each list is read, through its zones dictionary, so each list must
    ''' hold at least one item before generate is called.
    ''' </summary>
    Public CoolingDDZones As List(Of pnlCDDZoneSetup.TBDItem)
    Public HeatingDDZones As List(Of pnlHDDZoneSetup.TBDItem)

    Public SelectedDay As Integer = 0
    Public selectedKey As Integer = 0

    ''' <summary>
    ''' TSDFilePath is derived from TBDFilePath in DoWork and then passed to simulate, so
    ''' TBDFilePath must be set first.
    ''' </summary>
    Public TSDFilePath As String = Nothing
    Public TBDFilePath As String = Nothing

    Dim reportBWCompleted As Integer = 0
    Public XMLExists As Boolean = False
    Public savedDataFromXML As DesignDayXML = Nothing
    Public ashraeXMLData As ASHRAEXMLItem = Nothing

    ''' <summary>
    ''' Cache of cooling conditions keyed by "CDD - " plus the source condition name, so zones
    ''' sharing a source condition share one copy; generate clears it before each run.
    ''' </summary>
    Public CoolingICsDict As New Dictionary(Of String, TBD.InternalCondition)
    Dim parametersListCDD As New List(Of Microsoft.Reporting.WinForms.ReportParameter)
    Dim dataSourceCollectionCDD As New Collection
    ''' <summary>
    ''' Holds the building's own preconditioning day count while the run uses 1, so the completion
    ''' and failure paths can restore it.
    ''' </summary>
    Dim userPreCon As Integer = 0
    ''' <summary>
    ''' Repetitions given to every design day profile, and the divisor of the per-message progress
    ''' step.
    ''' </summary>
    Dim DesignDayReps As Integer = 0
    ''' <summary>
    ''' The bar is set to 20 when the simulation starts, the simulation messages add up to 75 more,
    ''' and completion sets it to 100.
    ''' </summary>
    Dim setupAndReportProgress As Double = 0.0

    ''' <summary>
    ''' Names of exported zones from both builders, each added only once, then sorted with
    ''' NaturalComparer.
    ''' </summary>
    Public orderedZoneNameList As New List(Of String)
    ''' <summary>
    ''' Heating zone copies keyed as in the page's dictionary, with ZoneTemp already converted to SI
    ''' for the reports.
    ''' </summary>
    Public ReportedHDDZones As New Dictionary(Of String, pnlHDDZoneSetup.ZoneItem)

    ''' <summary>
    ''' Filled on the first call to OurLanguage and reused afterwards, so the registry is read at
    ''' most once while a value is cached.
    ''' </summary>
    Private LangString As String

    ''' <summary>
    ''' Each entry becomes one design day, named from its key; for both dictionaries only the first
    ''' value is written into the XML.
    ''' </summary>
    Public SelectedCoolingDesignWeatherDict As New Dictionary(Of ASHRAEEnums.DesignConditionType, WeatherDayForGraphs)
    Public SelectedHeatingDesignWeatherDict As New Dictionary(Of ASHRAEEnums.DesignConditionType, WeatherDayForGraphs)
    Public ASHRAEWeatherDataName As String = Nothing

    ''' <summary>
    ''' Its events are raised through the synchronization context captured by RunWorkerAsync, which
    ''' is why the completed handler can update the form directly.
    ''' </summary>
    Private WithEvents bwDDSetup As New System.ComponentModel.BackgroundWorker
    ''' <summary>
    ''' Receives the simulation's progress messages through its window handle; the handler is
    ''' attached only just before simulate is called.
    ''' </summary>
    Private watcher As New EDSL.Controls.WinMessageInterceptor

    ''' <summary>
    ''' RunWorkerAsync throws if the worker is still busy, so generate must not be called again
    ''' before the completed handler has run.
    ''' </summary>
    Public Sub generate()
        CoolingICsDict.Clear()
        bwDDSetup.RunWorkerAsync()
    End Sub

    Private Sub bwDDSetup_DoWork(sender As Object, e As DoWorkEventArgs) Handles bwDDSetup.DoWork
        ' The worker thread is given the culture from OurLanguage before any names are looked up,
        ' so the names built here use the same language setting.
        Thread.CurrentThread.CurrentUICulture = CultureInfo.GetCultureInfo(OurLanguage)

        parametersListCDD.Clear()
        dataSourceCollectionCDD.Clear()
        ReportedHDDZones.Clear()

        reportBWCompleted = 0
        Dim Building As TBD.Building = theTBD.Building
        ' Each run starts from a building without an earlier run's design days, as the load does.
        removeDesignDays(Building)
        userPreCon = Building.GetGeneralDetails.numPreconDays

        ' The user's preconditioning day count is kept in userPreCon and set to 1 for the run. It
        ' is put back in the completion and failure branches of watcher_WindowMessageReceived, or
        ' when the setup fails.
        Building.GetGeneralDetails.numPreconDays = 1
        ' At least 25 repetitions, and always more than the user's preconditioning count: 10 gives
        ' 25 and 30 gives 31.
        If userPreCon < 25 Then DesignDayReps = 25 Else DesignDayReps = userPreCon + 1

        Dim zonesSizeFactorDict As New Dictionary(Of String, Double())
        Dim HDDXML As New HDDXmlItem
        Dim CDDXML As New CDDXmlItem

        ' Cooling runs first and fills zonesSizeFactorDict with (1, cooling factor); heating then
        ' writes only index 0, so a zone exported for both ends with (heating, cooling), whatever
        ' the order.
        If createCDD Then Call CreateCDDInTBD(Building, zonesSizeFactorDict, CDDXML)
        If createHDD Then Call CreateHDDInTBD(Building, zonesSizeFactorDict, HDDXML)
        Dim zi As Integer = 0
        ' Every group still of type 1 after removeDesignDays is turned to type 0 with both factors
        ' at 1, so only the groups created below are type 1 when the simulation runs.
        While Not Building.GetZoneGroup(zi) Is Nothing
            Dim zg As TBD.ZoneGroup = Building.GetZoneGroup(zi)
            If zg.type = 1 Then
                zg.heatingDesignFactor = 1
                zg.coolingDesignFactor = 1
                zg.type = 0
            End If
            zi = zi + 1
        End While

        Dim zoneGroups As New Dictionary(Of String, Collection)
        For Each sizeFactor In zonesSizeFactorDict
            ' Zones with the same heating and cooling factor pair share one group; for example,
            ' factors 1.2 and 1 give the key "1.2;1". A zone exported only for cooling keeps
            ' heating factor 1, and the reverse for heating only.
            Dim key As String = sizeFactor.Value(0) & ";" & sizeFactor.Value(1)
            If zoneGroups.ContainsKey(key) Then
                zoneGroups.Item(key).Add(sizeFactor.Key)
            Else
                Dim newZGGuidList As New Collection
                newZGGuidList.Add(sizeFactor.Key)
                zoneGroups.Add(key, newZGGuidList)
            End If
        Next

        ' Each distinct factor pair gets one new type-1 group; for key "1.2;1" the name is the
        ' TBD_HVACName text, " 1.2", the TBD_HVACNameP2 text and " 1".
        For Each zoneGroup In zoneGroups
            Dim newHVACzoneGroup As TBD.ZoneGroup = Building.AddZoneGroup
            newHVACzoneGroup.type = 1
            Dim sfacts() As String = zoneGroup.Key.Split(";"c)
            ' CDbl parses with the current culture, the same culture that turned the doubles into
            ' the key text, so the round trip keeps the value.
            newHVACzoneGroup.heatingDesignFactor = CDbl(sfacts(0))
            newHVACzoneGroup.coolingDesignFactor = CDbl(sfacts(1))
            newHVACzoneGroup.name = RM.GetString("TBD_HVACName") & " " & sfacts(0) & RM.GetString("TBD_HVACNameP2") & " " & sfacts(1)

            For Each guid In zoneGroup.Value
                Dim currentz As TBD.zone = Building.FindZoneNoCreate(guid)
                newHVACzoneGroup.InsertZone(currentz)
            Next
        Next

        Dim declarationComp As New NaturalComparer
        orderedZoneNameList.Sort(declarationComp)

        ' The replace ignores case; "C:\p\Office.TBD" gives "C:\p\OfficeDD.tsd".
        TSDFilePath = Replace(TBDFilePath, ".tbd", "DD.tsd", Compare:=CompareMethod.Text)

        Dim DDXML As New DesignDayXML
        DDXML.CreateCDD = createCDD
        If createCDD Then DDXML.CDDData = CDDXML
        DDXML.CreateHDD = createHDD
        If createHDD Then DDXML.HDDData = HDDXML
        DDXML.ASHRAEData = ashraeXMLData
        DDXML.VersionNumber = 1.3

        Dim lastDirIdx As Integer = TBDFilePath.LastIndexOf(Path.DirectorySeparatorChar)
        ' Cuts the path at its last separator and appends a "Report XMLs" folder:
        ' "C:\p\Office.tbd" gives "C:\p\Report XMLs".
        Dim xmlReportDir As String = TBDFilePath.Substring(0, lastDirIdx).Insert(lastDirIdx, Path.DirectorySeparatorChar & "Report XMLs")
        ' Swapping backslashes for slashes before the split takes the file name with either
        ' separator; "Office.tbd" becomes "OfficeDD.xml".
        Dim xmlReportPath As String = Replace((TBDFilePath.Replace("\", "/").Split("/"c)).Last, ".tbd", "DD.xml", Compare:=CompareMethod.Text)

        If Not My.Computer.FileSystem.DirectoryExists(xmlReportDir) Then My.Computer.FileSystem.CreateDirectory(xmlReportDir)
        Dim xmlReportSavePath As String = xmlReportDir.Insert(xmlReportDir.Length, Path.DirectorySeparatorChar & xmlReportPath)
        ' A StreamWriter built from a path overwrites an existing file, so each run replaces the
        ' previous XML for the same document.
        Dim myFile As New StreamWriter(xmlReportSavePath)
        Dim mySerializer As New XmlSerializer(GetType(DesignDayXML), New XmlRootAttribute("DesignDayXML"))
        mySerializer.Serialize(myFile, DDXML)
        myFile.Close()
    End Sub

    ''' <summary>
    ''' e.Error is set by any exception thrown in DoWork, including a First call on an empty
    ''' collection or the missing cooling weather check.
    ''' </summary>
    Private Sub bwDDSetup_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles bwDDSetup.RunWorkerCompleted
        If e.Error IsNot Nothing Then
            MessageBox.Show(RM.GetString("bwDDSetup_ErrorDuringSetup"), RM.GetString("Error1"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            theTBD.Building.GetGeneralDetails.numPreconDays = userPreCon
            theMainForm.Close()
            Exit Sub
        End If
        theMainForm.lblProgress.Text = RM.GetString("Wzg_PgGenerate_lblProgress_SimTBDProgress")
        setupAndReportProgress = 20
        theMainForm.pgbProgress.Value = CInt(setupAndReportProgress)
        AddHandler watcher.WindowMessageReceived, AddressOf watcher_WindowMessageReceived
        ' The watcher's handle is passed as an integer so the simulation can post progress to
        ' watcher_WindowMessageReceived; TSDFilePath must already have been set by DoWork.
        theTBD.simulate(1, 1, 0, 0, 1, 0, TSDFilePath, 1, CInt(watcher.Handle))
    End Sub

    ''' <summary>
    ''' Marks the design-day items from an earlier run as "_Delete_" rather than removing them,
    ''' matching names against the same lookups and prefixes used by CreateCDDInTBD and
    ''' CreateHDDInTBD.
    ''' </summary>
    Public Sub removeDesignDays(ByRef theBuilding As TBD.Building)
        theBuilding.ClearDesignDays()
        Dim theCalendar As TBD.Calendar = theBuilding.GetCalendar
        Dim numDayTypes As Integer = theCalendar.GetDayTypeCount
        ' Day types are indexed from 1 up to GetDayTypeCount and walked from the last one down.
        For ddId As Integer = numDayTypes To 1 Step -1
            If theCalendar.dayTypes(ddId).name = RM.GetString("TBD_CDD") Or theCalendar.dayTypes(ddId).name = RM.GetString("TBD_HeatDesignDayName") Then theCalendar.dayTypes(ddId).name = "_Delete_"
        Next

        Dim icId As Integer = 0
        ' Condition indices start at 0 and the loop ends at the first index that returns Nothing;
        ' every branch advances icId exactly once.
        While Not theBuilding.GetIC(icId) Is Nothing
            Dim currentIcName As String = theBuilding.GetIC(icId).name
            ' A name under six characters is left as it is, even if it could match the heating
            ' prefix.
            If currentIcName.Length < 6 Then
                icId = icId + 1
            Else
                ' "CDD - " is the prefix CreateCDDInTBD gives to every cooling condition it
                ' creates.
                If currentIcName.Substring(0, 6) = "CDD - " Then
                    theBuilding.GetIC(icId).name = "_Delete_"
                    icId = icId + 1
                Else
                    Dim heatingIcName As String = Misc.RM.GetString("TBD_HeatingICName")
                    If currentIcName.Length < heatingIcName.Length Then
                        icId = icId + 1
                    Else
                        ' Heating conditions are named with the TBD_HeatingICName text as a
                        ' prefix, so a prefix match catches every settings combination.
                        If currentIcName.Substring(0, heatingIcName.Length) = heatingIcName Then
                            theBuilding.GetIC(icId).name = "_Delete_"
                            icId = icId + 1
                        Else
                            icId = icId + 1
                        End If
                    End If
                End If
            End If
        End While

        Dim zgId As Integer = 0
        While Not theBuilding.GetZoneGroup(zgId) Is Nothing
            Dim currentZG As TBD.ZoneGroup = theBuilding.GetZoneGroup(zgId)
            If currentZG.type = 1 Then
                Dim currentName As String = currentZG.name
                ' Only type-1 groups of 30 or more characters are checked against the TBD_HVACName
                ' prefix; a matched group is also set to type 0 so it no longer counts as a design
                ' group.
                If currentName.Length < 30 Then
                    zgId = zgId + 1
                    Continue While
                Else
                    Dim zgName As String = RM.GetString("TBD_HVACName")
                    If currentName.Substring(0, zgName.Length) = zgName Then
                        currentZG.name = "_Delete_"
                        currentZG.type = 0
                        zgId = zgId + 1
                        Continue While
                    End If
                End If
            End If
            zgId = zgId + 1
        End While
    End Sub

    ''' <summary>
    ''' Points each listed gains and thermostat profile of the new condition at the existing
    ''' condition's schedule when the schedule names differ; profiles whose schedule is Nothing on
    ''' the new condition are left alone.
    ''' </summary>
    Private Sub ICScheduleCheck(ByRef NewIC As TBD.InternalCondition, existingIC As TBD.InternalCondition)
        Dim newICGains As TBD.InternalGain = NewIC.GetInternalGain
        Dim newICThermostat As TBD.Thermostat = NewIC.GetThermostat
        Dim existingICGains As TBD.InternalGain = existingIC.GetInternalGain
        Dim existingICThermostat As TBD.Thermostat = existingIC.GetThermostat

        Dim newProfile As TBD.profile = Nothing
        Dim existingProfile As TBD.profile = Nothing

        'Internal gain schedules
        newProfile = newICGains.GetProfile(7)
        existingProfile = existingICGains.GetProfile(7)
        checkScheduleNames(newProfile, existingProfile)
        newProfile = newICGains.GetProfile(8)
        existingProfile = existingICGains.GetProfile(8)
        checkScheduleNames(newProfile, existingProfile)
        newProfile = newICGains.GetProfile(9)
        existingProfile = existingICGains.GetProfile(9)
        checkScheduleNames(newProfile, existingProfile)
        newProfile = newICGains.GetProfile(10)
        existingProfile = existingICGains.GetProfile(10)
        checkScheduleNames(newProfile, existingProfile)
        newProfile = newICGains.GetProfile(11)
        existingProfile = existingICGains.GetProfile(11)
        checkScheduleNames(newProfile, existingProfile)
        newProfile = newICGains.GetProfile(12)
        existingProfile = existingICGains.GetProfile(12)
        checkScheduleNames(newProfile, existingProfile)
        newProfile = newICGains.GetProfile(13)
        existingProfile = existingICGains.GetProfile(13)
        checkScheduleNames(newProfile, existingProfile)
        newProfile = newICGains.GetProfile(18)
        existingProfile = existingICGains.GetProfile(18)
        checkScheduleNames(newProfile, existingProfile)

        'Thermostat schedules
        newProfile = newICThermostat.GetProfile(2)
        existingProfile = existingICThermostat.GetProfile(2)
        checkScheduleNames(newProfile, existingProfile)
        newProfile = newICThermostat.GetProfile(1)
        existingProfile = existingICThermostat.GetProfile(1)
        checkScheduleNames(newProfile, existingProfile)
        newProfile = newICThermostat.GetProfile(6)
        existingProfile = existingICThermostat.GetProfile(6)
        checkScheduleNames(newProfile, existingProfile)
        newProfile = newICThermostat.GetProfile(5)
        existingProfile = existingICThermostat.GetProfile(5)
        checkScheduleNames(newProfile, existingProfile)
    End Sub

    Private Sub checkScheduleNames(ByRef newICprofile As TBD.profile, existingICProfile As TBD.profile)
        ' Only the schedule reference is replaced; the existing profile is read without a null
        ' check, so it must have a schedule whenever the new one does.
        If Not newICprofile.schedule Is Nothing AndAlso newICprofile.schedule.name <> existingICProfile.schedule.name Then newICprofile.schedule = existingICProfile.schedule
    End Sub

    ''' <summary>
    ''' Copies hours 1 to 24 of every weather series into the design day; the default indexer of
    ''' weatherData supplies global radiation.
    ''' </summary>
    Private Sub SetupDDWeatherInTBD(ByRef WeatherDay As TBD.WeatherDay, weatherData As WeatherDayForGraphs)
        With WeatherDay
            For h As Integer = 1 To 24
                .globalRadiation(h) = weatherData(h)
                .diffuseRadiation(h) = weatherData.DiffuseRadiation(h)
                .cloudCover(h) = weatherData.CloudCover(h)
                .dryBulb(h) = weatherData.DryBulb(h)
                .humidity(h) = weatherData.Humidity(h)
                .windSpeed(h) = weatherData.WindSpeed(h)
                .windDirection(h) = weatherData.WindDirection(h)
            Next
        End With
    End Sub

    ''' <summary>
    ''' Adds one cooling day type, one cooling design day for each selected condition, and one "CDD
    ''' - " condition per distinct source condition among the exported zones; zone factors and items
    ''' are returned through the ByRef arguments.
    ''' </summary>
    Private Sub CreateCDDInTBD(ByRef theBuilding As TBD.Building, ByRef zonesSizeFactorDict As Dictionary(Of String, Double()), ByRef _CDDXmlItem As CDDXmlItem)
        Dim newDayType As TBD.dayType = theBuilding.GetCalendar.AddDayType
        newDayType.name = RM.GetString("TBD_CDD")

        For Each DesignCoolingWeatherDataPoint In SelectedCoolingDesignWeatherDict
            Dim newDD As TBD.CoolingDesignDay = theBuilding.AddCoolingDesignDay
            newDD.name = DesignCoolingWeatherDataPoint.Key.ToFullString()

            Dim designDayProfile As TBD.DesignDay = newDD.GetDesignDay(0)
            designDayProfile.name = RM.GetString("TBD_CDD")
            designDayProfile.repetitions = DesignDayReps
            ' The cooling design day takes its year day from the selected weather, while heating
            ' days always use day 1.
            designDayProfile.yearDay = DesignCoolingWeatherDataPoint.Value.Day

            Dim tbdWeatherDay As TBD.WeatherDay = designDayProfile.GetWeatherDay
            If DesignCoolingWeatherDataPoint.Value Is Nothing Then Throw New Exception("No Cooling Weather Data was selected!")
            Call SetupDDWeatherInTBD(tbdWeatherDay, DesignCoolingWeatherDataPoint.Value)
            designDayProfile.SetDayType(newDayType)
        Next

        Dim CoolingZonesList As New List(Of pnlCDDZoneSetup.ZoneItemCDD)
        ' Only zones marked Export are processed; every other zone keeps its current condition and
        ' sizing.
        For Each tbditem In CoolingDDZones.First.zones
            If tbditem.Value.Export = True Then
                If Not orderedZoneNameList.Contains(tbditem.Value.Name) Then orderedZoneNameList.Add(tbditem.Value.Name)
                Dim HDD_IC As String = tbditem.Value.AssignedIC
                Dim currentZone As TBD.zone = theBuilding.FindZone(tbditem.Value.guid)

                Dim ICKey As String = "CDD - " & HDD_IC
                If Not CoolingICsDict.ContainsKey(ICKey) Then
                    'Before creating a new IC, we will first copy the schedules and thermostat settings from the selected IC
                    'in Setup Zones to the new IC that will be assigned to zones in Setup DDs
                    Dim newIC As TBD.InternalCondition = theBuilding.AddIC(theBuilding.GetICByName(HDD_IC))
                    newIC.name = ICKey
                    'Then setup day types just for the single DD day type
                    Dim dayTypeCount As Integer = 1
                    ' Day types are 1-based and the loop stops at the first Nothing; only the new
                    ' cooling day type is turned on for this condition.
                    While Not theBuilding.GetCalendar.dayTypes(dayTypeCount) Is Nothing
                        Dim CurrentDayType As TBD.dayType = theBuilding.GetCalendar.dayTypes(dayTypeCount)
                        If CurrentDayType Is newDayType Then newIC.SetDayType(CurrentDayType, True) Else newIC.SetDayType(CurrentDayType, False)
                        dayTypeCount = dayTypeCount + 1
                    End While
                    Dim PrevIC As TBD.InternalCondition = theBuilding.GetICByName(HDD_IC)
                    ICScheduleCheck(newIC, PrevIC)
                    currentZone.AssignIC(newIC, True)
                    CoolingICsDict.Add(ICKey, newIC)
                Else
                    currentZone.AssignIC(CoolingICsDict.Item(ICKey), True)
                End If
                'Assign Sizing
                currentZone.sizeCooling = 1

                'Create Size factor dictionary
                If zonesSizeFactorDict.ContainsKey(tbditem.Value.guid) Then
                    ' Factors are rounded to two places before they form group keys, so 1.234 and
                    ' 1.231 both become 1.23 and share a group.
                    zonesSizeFactorDict.Item(tbditem.Value.guid)(1) = Math.Round(tbditem.Value.SizeFactor, 2)
                Else
                    Dim sizeFactor(1) As Double
                    sizeFactor(0) = 1
                    sizeFactor(1) = Math.Round(tbditem.Value.SizeFactor, 2)
                    zonesSizeFactorDict.Add(tbditem.Value.guid, sizeFactor)
                End If

                'Build zoneList to be exported into XML
                CoolingZonesList.Add(tbditem.Value)
            End If
        Next
        _CDDXmlItem.xmlCDDZoneData = CoolingZonesList
        ' Only the first selected cooling weather day is saved; First throws if nothing was
        ' selected.
        _CDDXmlItem.weatherData = SelectedCoolingDesignWeatherDict.First.Value
    End Sub

    ''' <summary>
    ''' Adds one heating day type and one heating design day per selected condition, then one new
    ''' condition for each distinct set of zone temperature, infiltration, ventilation and radiant
    ''' proportion among the exported zones.
    ''' </summary>
    Private Sub CreateHDDInTBD(ByRef theBuilding As TBD.Building, ByRef zonesSizeFactorDict As Dictionary(Of String, Double()), ByRef _HDDXmlItem As HDDXmlItem)
        Dim newDayType As TBD.dayType = theBuilding.GetCalendar.AddDayType
        newDayType.name = RM.GetString("TBD_HeatDesignDayName")

        For Each DesignHeatingWeatherDataPoint In SelectedHeatingDesignWeatherDict
            Dim newDD As TBD.HeatingDesignDay = theBuilding.AddHeatingDesignDay
            newDD.name = DesignHeatingWeatherDataPoint.Key.ToFullString()

            Dim designDayProfile As TBD.DesignDay = newDD.GetDesignDay(0)
            designDayProfile.name = RM.GetString("TBD_HeatDesignDayName")
            designDayProfile.repetitions = DesignDayReps
            designDayProfile.yearDay = 1

            Dim tbdWeatherDay As TBD.WeatherDay = designDayProfile.GetWeatherDay
            Call SetupDDWeatherInTBD(tbdWeatherDay, DesignHeatingWeatherDataPoint.Value)
            designDayProfile.SetDayType(newDayType)
        Next

        Dim HeatingZonesDict As Dictionary(Of String, pnlHDDZoneSetup.ZoneItem) = HeatingDDZones.First.zones
        Dim HDD_IC_Dict As New Dictionary(Of String, TBD.InternalCondition)
        Dim unit As TasConv.TasUnit = New TasConv.TasUnit
        ' The unit converts each zone's displayed temperature to SI, both for the thermostat value
        ' and for the reported copy.
        unit.Init(0, UnitTypes.Temparature)

        Dim HeatingZonesList As New List(Of pnlHDDZoneSetup.ZoneItem)
        For Each tbditem In HeatingZonesDict
            ' A copy takes the SI temperature for the report and the XML, so the page keeps the value it shows.
            Dim HDDZoneItem As pnlHDDZoneSetup.ZoneItem = tbditem.Value.Clone()
            If HDDZoneItem.Export = True Then
                ReportedHDDZones.Add(tbditem.Key, HDDZoneItem)
                If Not orderedZoneNameList.Contains(HDDZoneItem.Name) Then orderedZoneNameList.Add(HDDZoneItem.Name)
                HeatingZonesList.Add(HDDZoneItem)

                'Create Size factor dictionary
                If zonesSizeFactorDict.ContainsKey(HDDZoneItem.guid) Then
                    zonesSizeFactorDict.Item(HDDZoneItem.guid)(0) = Math.Round(HDDZoneItem.SizeFactor, 2)
                Else
                    Dim sizeFactor(1) As Double
                    sizeFactor(0) = Math.Round(HDDZoneItem.SizeFactor, 2)
                    sizeFactor(1) = 1
                    zonesSizeFactorDict.Add(HDDZoneItem.guid, sizeFactor)
                End If

                'Create ICs
                Dim HDD_IC As String = HDDZoneItem.ZoneTemp & ", " & HDDZoneItem.Infiltration & ", " & HDDZoneItem.Ventilation & ", " & HDDZoneItem.RadiantProportion
                Dim currentHDDzone As TBD.zone = theBuilding.FindZone(HDDZoneItem.guid)
                ' A reused condition already holds the SI temperature, but the zone copy still
                ' needs its own conversion so that every reported item is in SI.
                If HDD_IC_Dict.ContainsKey(HDD_IC) Then
                    currentHDDzone.AssignIC(HDD_IC_Dict.Item(HDD_IC), True)
                    'Assign Sizing
                    currentHDDzone.sizeHeating = 1
                    'Update the current zone in the dictionary so that when it is returned it will have the appropriate drybulb heating temp
                    'to be used in the Zones report later
                    unit.SetDisplayVal(HDDZoneItem.ZoneTemp)
                    HDDZoneItem.ZoneTemp = unit.GetSIVal
                Else
                    ' AddIC is given Nothing here, unlike the cooling branch, so the condition's
                    ' values come only from the settings below.
                    Dim newIC As TBD.InternalCondition = theBuilding.AddIC(Nothing)
                    Dim igains As TBD.InternalGain = newIC.GetInternalGain
                    Dim infil As TBD.profile = igains.GetProfile(7)
                    infil.type = 1
                    infil.value = HDDZoneItem.Infiltration
                    Dim vent As TBD.profile = igains.GetProfile(8)
                    vent.type = 1
                    vent.value = HDDZoneItem.Ventilation
                    newIC.GetHeatingEmitter.radiantProportion = HDDZoneItem.RadiantProportion
                    Dim thermostat As TBD.profile = newIC.GetThermostat.GetProfile(2)
                    thermostat.type = 1
                    'Update the current zone in the dictionary so that when it is returned it will have the appropriate drybulb heating temp
                    'to be used in the Zones report later
                    unit.SetDisplayVal(HDDZoneItem.ZoneTemp)
                    thermostat.value = unit.GetSIVal
                    HDDZoneItem.ZoneTemp = unit.GetSIVal
                    ' The name starts with the TBD_HeatingICName text and a space, which
                    ' removeDesignDays matches by prefix on the next run.
                    newIC.name = RM.GetString("TBD_HeatingICName") & " " & HDD_IC
                    ' Only the new heating day type is turned on; unlike the cooling branch, the
                    ' other day types are not set here.
                    newIC.SetDayType(newDayType, True)
                    currentHDDzone.AssignIC(newIC, True)
                    HDD_IC_Dict.Add(HDD_IC, newIC)
                    'Assign Sizing
                    currentHDDzone.sizeHeating = 1
                End If
            End If
        Next
        _HDDXmlItem.weatherData = SelectedHeatingDesignWeatherDict.First.Value
        _HDDXmlItem.xmlHDDZoneData = HeatingZonesList
    End Sub

    Private Sub watcher_WindowMessageReceived(m As Message)
        ' Only message 1025 is handled; its WParam selects a progress step, completion or failure.
        If m.Msg = 1024 + 1 Then
            Select Case m.WParam
                Case 13
                    Dim totalNumOfRuns As Integer = SelectedHeatingDesignWeatherDict.Count + SelectedCoolingDesignWeatherDict.Count
                    ' Each step adds 75 / (DesignDayReps × runs); with 25 repetitions and 2
                    ' selected days, each message adds 1.5, so 50 messages take the bar from 20 to
                    ' 95.
                    setupAndReportProgress = setupAndReportProgress + ((1 / (DesignDayReps * totalNumOfRuns)) * 75)
                    theMainForm.pgbProgress.Value = CInt(setupAndReportProgress)
                Case 14
                    Dim totalNumOfRuns As Integer = SelectedHeatingDesignWeatherDict.Count + SelectedCoolingDesignWeatherDict.Count
                    setupAndReportProgress = setupAndReportProgress + ((1 / (DesignDayReps * totalNumOfRuns)) * 75)
                    theMainForm.pgbProgress.Value = CInt(setupAndReportProgress)
                Case 5
                    theMainForm.lblProgress.Text = RM.GetString("Wzg_PgGenerate_lblProgress_ReportsGen")
                    setupAndReportProgress = 100
                    theMainForm.pgbProgress.Value = CInt(setupAndReportProgress)
                    ' The preconditioning count must be restored before the wizard moves on; the
                    ' handler is removed afterwards so a later run attaches it only once.
                    theTBD.Building.GetGeneralDetails.numPreconDays = userPreCon
                    theMainForm.wzdDesignDay.WizardButtons = 2
                    theMainForm.InitPage(theMainForm.pgReport)
                    theMainForm.wzdDesignDay.MoveNextStep()
                    RemoveHandler watcher.WindowMessageReceived, AddressOf watcher_WindowMessageReceived
                Case 11
                    ' The same restore happens before the form closes on this branch.
                    theTBD.Building.GetGeneralDetails.numPreconDays = userPreCon
                    theMainForm.Close()
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Reads the language value once, creating the registry key if it is absent, and maps its low
    ''' byte to a culture name; a missing value or any unlisted byte gives "en-GB".
    ''' </summary>
    Public Function OurLanguage() As String
        If String.IsNullOrEmpty(LangString) Then
            Dim langid As Integer = 0
            Dim userRootKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.CreateSubKey("Software\CYDAFEN\TasManager\Language")
            If userRootKey IsNot Nothing Then
                langid = userRootKey.GetValue("Language", 0)
                userRootKey.Close()
            End If

            ' Masking with &HFF keeps only the low byte, so values that differ only in their
            ' higher bits map to the same culture.
            Select Case langid And &HFF
                Case 4
                    LangString = "zh-CHS"
                Case 9
                    LangString = "en-GB"
                Case 7
                    LangString = "de-DE"
                Case 25
                    LangString = "ru-RU"
                Case 16
                    LangString = "it-IT"
                Case Else
                    LangString = "en-GB"
            End Select
        End If
        Return LangString
    End Function
End Module
