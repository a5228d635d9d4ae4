' Drives a wizard panel where the user picks custom heating and cooling design weather. For
' cooling, it reads a weather year from one of three sources: the building's TBD weather, a
' GALDAVIA weather file matched to the TBD's latitude and longitude, or a day saved in XML. It
' ranks the year's days with StorePeakValue, lists the top five in cbxPeakDay and graphs whichever
' day is chosen. Changes to the source, weather year or peak method only set
' InvalidateCurrentCoolingWeatherData, and the peak list is rebuilt when the cooling design tab is
' next selected. A temperature adjustment stores a shifted copy of the chosen day under key -1 in
' WeatherDaysDict, and ValidatePage writes the heating day and the chosen cooling day into the
' DesignDayGlobals dictionaries.
Imports System.Math
Imports System.Drawing.Color
Imports EDSL.Controls
Imports Gigasoft.ProEssentials.Enums
Imports Gigasoft.ProEssentials.Props
Imports System.Configuration
Imports System.Xml
Imports Misc
Imports System.IO
Imports EDSL.Controls.FileAccess
Imports DesignDayWizard.BaseClasses
Imports Gigasoft.ProEssentials
Imports TasConv
Imports DesignDayWizard.Data
Imports Data = DesignDayWizard.Data
Imports Gigasoft.ProEssentials.Methods
Imports GALDAVIA
Imports System.ComponentModel
Imports Xmls
Imports Microsoft.Win32
''' <summary>
''' Panel state lives in the fields below and in DesignDayGlobals. Initialise must run before the
''' tabs are used, because it sets _m_panelArgs, the TBD coordinates and the unit converters that
''' later handlers read.
''' </summary>
Public Class pnlCustomWeatherSetup
    Inherits pnlBase

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

#Region "Declarations"
    ''' <summary>
    ''' Coordinates of the building's TBD weather year, filled by getTBDLatitudeAndLongitude and
    ''' used as the centre of the GALDAVIA location match.
    ''' </summary>
    Private TBDLatitude, TBDLongitude As Double

    ''' <summary>
    ''' Shared unit converters. Several handlers reuse TuTemp, each setting a value before reading
    ''' it, so its contents only hold between a Set and the next Get in the same method.
    ''' </summary>
    Private TuTemp As New TasUnit, TuRad As New TasUnit

    'Used In ValidatePage
    Private _m_panelArgs As frmMainPanelArgs

    'State Information
    Dim isPeakCalculatedUsingDB As Boolean = True
    'EnumDectarations
    Private weatherSourceType As Misc.CustomWeatherSource = Misc.CustomWeatherSource.TBD
    ''' <summary>
    ''' Name of the chosen GALDAVIA weather year, used as the key into _m_panelArgs.weatherFileDict.
    ''' </summary>
    Dim cbxAvailableWeatherSelectedItem As String = Nothing
    'boolean helpers
    Dim InvalidateCurrentCoolingWeatherData As Boolean = True
    ''' <summary>
    ''' Days offered in cbxPeakDay, keyed by day of the year. Key -1 is reserved for the
    ''' temperature-adjusted copy made by BtnTempAdjust_Click.
    ''' </summary>
    Private WeatherDaysDict As New Dictionary(Of Integer, WeatherDayForGraphs)
#End Region

#Region "Override Base Methods"
    ''' <summary>
    ''' Shows or hides tabs to match whether heating and cooling design days are required, and
    ''' restores the cooling source and peak method from saved XML when present. It then loads the
    ''' TBD coordinates and sets the localised captions, returning False only when the TBD has no
    ''' weather year.
    ''' </summary>
    Public Overrides Function Initialise(ByRef panelArgs As frmMainPanelArgs) As Boolean
        _m_panelArgs = panelArgs
        '
        ''' Show the heating tab only if HDD are mandated
        If createHDD = False Then
            TabControl1.TabPages.Remove(tpgHeatingDesignCondition)
        Else
            ' Each Remove or Add is guarded by the tab's presence, so the panel can be initialised
            ' again without duplicating a tab page.
            If Not TabControl1.TabPages.Contains(tpgHeatingDesignCondition) Then
                TabControl1.TabPages.Add(tpgHeatingDesignCondition)
            End If
            ' Builds the cooling peak-day list from the current weather source, which stays TBD
            ' until a source radio changes it.
            SetupCoolingWeatherDataTab()
        End If
        '
        ''' Show the cooling tabs only if CDD are mandated
        If DesignDayGlobals.createCDD = False Then
            TabControl1.TabPages.Remove(tpgCoolingDesignCondition)
            TabControl1.TabPages.Remove(tpgCoolingWeatherSource)
        Else
            If Not TabControl1.TabPages.Contains(tpgCoolingWeatherSource) Then
                TabControl1.TabPages.Add(tpgCoolingWeatherSource)
            End If
            If Not TabControl1.TabPages.Contains(tpgCoolingDesignCondition) Then
                TabControl1.TabPages.Add(tpgCoolingDesignCondition)
            End If
            ' Setting a source radio's Checked raises radGALDAVIAAsSource_CheckedChanged, which
            ' records the source and enables or disables the peak-method radios. The saved day's
            ' own peak method is restored to match.
            If savedDataFromXML?.CDDData IsNot Nothing Then
                If savedDataFromXML.CreateCDD Then
                    radXMLAsSource.Checked = True
                    If savedDataFromXML.CDDData.weatherData.PeakCalculatedFromDB Then
                        radDB.Checked = True
                    Else
                        radRadiation.Checked = True
                    End If
                Else
                    ' Saved data without a cooling day leaves the XML source unusable, and the
                    ' current radio choices are kept.
                    radXMLAsSource.Enabled = False
                End If
            Else
                radXMLAsSource.Enabled = False
                radTBDAsSource.Checked = True
                ' Makes sure one peak method is selected, with dry bulb as the default for a fresh
                ' start.
                If Not radDB.Checked And Not radRadiation.Checked Then
                    radDB.Checked = True
                End If
            End If
        End If
        '
        ''' Setting up latitude and longitude from TBD locations
        TuTemp.Init(0, CInt(unitType.temperature))
        TuRad.Init(0, CInt(unitType.irradiation))
        ' Latitude and longitude are needed by the GALDAVIA search. A missing weather year stops
        ' initialisation before the captions are set.
        If getTBDLatitudeAndLongitude() = False Then Return False 'Will plague the user with an error
        '
        ''' Setup Heating Weather data tab if HDD are mandated
        If createHDD = True Then
            ' The default external drybulb is -4 in SI units, shown in the user's display unit.
            ' SetupHeatingWeatherDataTab later overwrites it with any saved value.
            TuTemp.SetSIVal(-4)
            ntxtExtDB.Text = TuTemp.GetDisplayVal
            ntxtExtDB.AllowDecimalSeperator = True
            ntxtExtDB.AllowNegativeSign = True
            ntxtExtDB.Enabled = True

            SetupHeatingWeatherDataTab()

        End If

        radTBDAsSource.Text = RM.GetString("WzdPgCDDWeatherMethod_radTBDAsSource")
        radGALDAVIAAsSource.Text = RM.GetString("WzdPgCDDWeatherMethod_radGALDAVIAAsSource")
        radXMLAsSource.Text = RM.GetString("WzdPgCDDWeatherMethod_radXMLAsSource")
        lblGALDAVIAFilepath.Text = RM.GetString("WzdPgCDDWeatherMethod_lblGALDAVIAFilepath")
        lblAvailableWeatherFiles.Text = RM.GetString("WzdPgCDDWeatherMethod_lblAvailbleWeatherFiles")
        radDB.Text = RM.GetString("Wzd_PgCDDWeatherMethod_radDB")
        radRadiation.Text = RM.GetString("Wzd_PgCDDWeatherMethod_radRadiation")
        grpPeakMethod.Text = RM.GetString("Wzd_PgCDDWeatherMethod_grpPeakMethod")
        grpSelectWeatherMethod.Text = RM.GetString("Wzd_PgCDDWeatherMethod_grpSelectWeatherMethod")
        tpgCoolingWeatherSource.Text = RM.GetString("pnlCustomWeatherSetup_tpgCoolingWeatherSource")
        ' FmtStr inserts the temperature unit string into the caption.
        lblExternalDrybulbTemp.Text = FmtStr("pnlHDDZoneSetup_lblExternalDrybulbTemp", TuTemp.GetUnitString)
        tpgHeatingDesignCondition.Text = RM.GetString("pnlCustomWeatherSetup_tpgHeatingDesignCondition")
        lblDay.Text = RM.GetString("pnlCDDWeather_lblDay")
        ntxtTempAdjust.AllowDecimalSeperator = True
        lblTempAdjust.Text = FmtStr("pnlCDDWeather_lblTempAdjust", TuTemp.GetUnitString)
        BtnTempAdjust.Text = RM.GetString("pnlCDDWeather_btnTempAdjust")
        btnReset.Text = RM.GetString("pnlCDDWeather_btnReset")
        tpgCoolingDesignCondition.Text = RM.GetString("pnlCustomWeatherSetup_tpgCoolingDesignCondition")

        Return True
    End Function

    ''' <summary>
    ''' Both global dictionaries are cleared first because entries are added with Add, and a
    ''' repeated call would otherwise throw on a duplicate key.
    ''' </summary>
    Public Overrides Function ValidatePage() As Boolean
        DesignDayWizard.DesignDayGlobals.SelectedHeatingDesignWeatherDict.Clear()
        DesignDayWizard.DesignDayGlobals.SelectedCoolingDesignWeatherDict.Clear()
        ' Both cooling checks run before anything is added, so a False return leaves the
        ' dictionaries empty.
        If ValidateCoolingWeatherSourceTab() = False OrElse ValidateCoolingDesignConditionTab() = False Then Return False
        If createHDD = True Then
            ' The text is converted implicitly to Double in display units, stored in TuTemp and
            ' read back in SI for the generated day.
            Dim RawTemp As Double = ntxtExtDB.Text
            TuTemp.SetDisplayVal(RawTemp)
            DesignDayGlobals.SelectedHeatingDesignWeatherDict.Add(Data.ASHRAE.ASHRAEEnums.DesignConditionType.CustomHeatingDesignDay, GenerateHeatingDesignCondition(TuTemp.GetSIVal))
        End If
        If createCDD = True Then
            Try
                ' Combo items are strings while WeatherDaysDict is keyed by Integer, so the string
                ' is converted on lookup and "-1" fetches the adjusted day. A missing selection or
                ' key lands in the Catch.
                Dim st = TryCast(cbxPeakDay.SelectedItem, String)
                DesignDayGlobals.SelectedCoolingDesignWeatherDict.Add(Data.ASHRAE.ASHRAEEnums.DesignConditionType.CustomCoolingDesignDay, WeatherDaysDict(st))
            Catch ex As Exception
                MessageBox.Show(RM.GetString("pnlCustomWeatherSetup_ErrorNoCoolingWeatherSelected"), RM.GetString("Error1"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End Try

        End If

        Return True
    End Function

    ''' <summary>
    ''' Rebuilds the cooling list only when it has been invalidated, because rebuilding clears
    ''' WeatherDaysDict and would drop an adjusted day.
    ''' </summary>
    Private Sub TabControl1_Selecting(sender As Object, e As TabControlCancelEventArgs) Handles TabControl1.Selecting
        If e.TabPage Is tpgCoolingDesignCondition AndAlso InvalidateCurrentCoolingWeatherData Then
            SetupCoolingWeatherDataTab()
        ElseIf e.TabPage Is tpgHeatingDesignCondition AndAlso Not ntxtExtDB.Modified Then
            ' Runs on every visit until the user types a temperature, so saved heating data, when
            ' present, reloads into the text box without replacing what the user entered.
            SetupHeatingWeatherDataTab()
        End If

    End Sub

    Private Sub TabControl1_Deselecting(sender As Object, e As TabControlCancelEventArgs) Handles TabControl1.Deselecting
        Select Case True
            Case e.TabPage Is tpgCoolingWeatherSource
                ' Keeps the user on the tab until a GALDAVIA weather year is chosen.
                If ValidateCoolingWeatherSourceTab() = False Then
                    e.Cancel = True
                    Return
                End If
            ' Leaving the cooling design tab applies the same weather-year check.
            Case e.TabPage Is tpgCoolingDesignCondition
                If ValidateCoolingWeatherSourceTab() = False Then
                    e.Cancel = True
                    Return
                End If
            ' The heating tab can always be left.
            Case e.TabPage Is tpgHeatingDesignCondition

        End Select
    End Sub
#End Region

#Region "Using the TBD"

    ''' <summary>
    ''' Reads the building's weather year and copies its latitude and longitude into the fields.
    ''' When there is no weather year, it shows an error and returns False.
    ''' </summary>
    Private Function getTBDLatitudeAndLongitude() As Boolean
        Dim TBDWeatherYear As TBD.WeatherYear = theTBD.Building.GetWeatherYear
        If theTBD.Building.GetWeatherYear Is Nothing Then
            MessageBox.Show(RM.GetString("WzdPgCDDWeatherMethod_NoTBDWeatherError"), RM.GetString("Error1"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If
        TBDLatitude = TBDWeatherYear.latitude
        TBDLongitude = TBDWeatherYear.longitude
        Return True
    End Function

#End Region

#Region "Cooling Weather Data"
#Region "Weather Data Source"

    ''' <summary>
    ''' Shared by the three source radios. Unchecking a radio raises the event too, but that call
    ''' exits early, so the body runs once per switch for the radio just checked.
    ''' </summary>
    Private Sub radGALDAVIAAsSource_CheckedChanged(sender As Object, e As EventArgs) Handles radGALDAVIAAsSource.CheckedChanged, radXMLAsSource.CheckedChanged, radTBDAsSource.CheckedChanged
        If sender.checked = False Then Exit Sub
        If radGALDAVIAAsSource.Checked = True Then
            lblGALDAVIAFilepath.Enabled = True
            txtGALDAVIAFilepath.Enabled = True
            btnGALDAVIA.Enabled = True

            ' With no path yet, falls back to a weather file path stored under the current user's
            ' registry key. CreateSubKey opens the key, creating it if absent, and GetValue
            ' returns an empty string when the value is missing.
            If txtGALDAVIAFilepath.Text = "" Then
                Dim filepath As String = Registry.CurrentUser.CreateSubKey("Software\CYDAFEN\TBD\Paths").GetValue("WeatherFile", "")
                If filepath <> "" Then
                    txtGALDAVIAFilepath.Text = filepath
                    If getWeatherFilesFromGALDAVIA(filepath) = False Then
                        txtGALDAVIAFilepath.Text = ""
                        ' A failed open leaves a fresh, empty document in theGALDAVIA.
                        ClearCOMObject(DesignDayGlobals.theGALDAVIA)
                        DesignDayGlobals.theGALDAVIA = New GALDAVIA.DocumentClass
                        Return
                    Else
                        lblAvailableWeatherFiles.Enabled = True
                        cbxAvailableWeather.Enabled = True
                    End If
                End If
            Else
                ' A path already loaded keeps its matched list, so the combo only needs
                ' re-enabling.
                cbxAvailableWeather.Enabled = True
                lblAvailableWeatherFiles.Enabled = True
            End If
        Else
            lblGALDAVIAFilepath.Enabled = False
            txtGALDAVIAFilepath.Enabled = False
            btnGALDAVIA.Enabled = False
            lblAvailableWeatherFiles.Enabled = False
            cbxAvailableWeather.Enabled = False
        End If
        ' A saved XML day already fixes its peak method, so the method radios are locked for that
        ' source.
        If radXMLAsSource.Checked = True Then
            radDB.Enabled = False
            radRadiation.Enabled = False
        Else
            radDB.Enabled = True
            radRadiation.Enabled = True
        End If
        '
        '''Set Custom Weather Source
        If radGALDAVIAAsSource.Checked = True Then
            weatherSourceType = Misc.CustomWeatherSource.GALDAVIA
        ElseIf radTBDAsSource.Checked = True Then
            weatherSourceType = Misc.CustomWeatherSource.TBD
        Else
            weatherSourceType = Misc.CustomWeatherSource.XML
        End If
        'set boolean validation helper
        InvalidateCurrentCoolingWeatherData = True
    End Sub


    ''' <summary>
    ''' Lets the user browse for a GALDAVIA file, starting in a directory read from the registry (a
    ''' single space when that value is absent). It then repopulates the weather-year list.
    ''' </summary>
    Private Sub btnGALDAVIA_Click(sender As Object, e As EventArgs) Handles btnGALDAVIA.Click
        Dim filepath As String = CStr(Registry.CurrentUser.CreateSubKey("Software\CYDAFEN\TASManager\Directories").GetValue("Databases", " "))

        With OpenFileDialogGALDAVIA
            .FileName = Nothing
            .InitialDirectory = filepath
            .Filter = "GALDAVIA files (*.GALDAVIA)|*.galdavia"
            .Multiselect = False
            .Title = RM.GetString("WzdPgCDDWeatherMethod_GALDAVIAOpenFileDialog_Title")
        End With

        ' Cancelling leaves the current path and list untouched.
        If OpenFileDialogGALDAVIA.ShowDialog() <> DialogResult.Cancel Then 'trap the user cancelling
            txtGALDAVIAFilepath.Text = OpenFileDialogGALDAVIA.FileName
            ' The combo is cleared here because getWeatherFilesFromGALDAVIA only appends to it.
            cbxAvailableWeather.Items.Clear()
            If getWeatherFilesFromGALDAVIA(OpenFileDialogGALDAVIA.FileName) = False Then
                lblAvailableWeatherFiles.Enabled = False
                cbxAvailableWeather.Enabled = False
                ' On failure the COM document is released and replaced by an empty one, so
                ' theGALDAVIA does not keep a half-loaded file.
                ClearCOMObject(DesignDayGlobals.theGALDAVIA)
                DesignDayGlobals.theGALDAVIA = New GALDAVIA.DocumentClass
                txtGALDAVIAFilepath.Text = ""
                Return
            Else
                lblAvailableWeatherFiles.Enabled = True
                cbxAvailableWeather.Enabled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the file read-only into theGALDAVIA, then walks the root folder and every nested
    ''' folder. It adds each weather year whose latitude and longitude are both within 0.15 of the
    ''' TBD's. After a message, it returns False when the file will not open, two matches share a
    ''' name, or nothing matches.
    ''' </summary>
    Private Function getWeatherFilesFromGALDAVIA(filepath As String) As Boolean

        ' The name map is rebuilt from scratch for each file.
        _m_panelArgs.weatherFileDict.Clear()

        'Open the GALDAVIA in readonly mode
        Try
            ' A False result and a thrown COM error are reported the same way.
            If theGALDAVIA.openReadOnly(filepath) = False Then
                MessageBox.Show(FmtStr("WzdPgCDDWeatherMethod_GALDAVIACannotBeOpened", filepath), RM.GetString("Error1"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                txtGALDAVIAFilepath.Text = ""
                Return False
            End If
        Catch
            MessageBox.Show(FmtStr("WzdPgCDDWeatherMethod_GALDAVIACannotBeOpened", filepath), RM.GetString("Error1"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            txtGALDAVIAFilepath.Text = ""
            Return False
        End Try
        Dim GALDAVIAWeatherYear As GALDAVIA.WeatherYear = Nothing
        Dim GALDAVIALatitude, GALDAVIALongitude As Double
        'look at the weather files in the root directory
        Dim iRootYear As Integer = 1
        ' weatherYears is 1-based and is read until it returns Nothing.
        Do Until theGALDAVIA.weatherRoot.weatherYears(iRootYear) Is Nothing
            GALDAVIAWeatherYear = theGALDAVIA.weatherRoot.weatherYears(iRootYear)
            GALDAVIALatitude = GALDAVIAWeatherYear.latitude
            GALDAVIALongitude = GALDAVIAWeatherYear.longitude
            ' Example: a TBD latitude of 51.50 and a year at 51.60 differ by 0.10 and pass, while
            ' 51.70 differs by 0.20 and is skipped. Both coordinates must pass.
            If Abs(GALDAVIALatitude - TBDLatitude) < 0.15 And Abs(GALDAVIALongitude - TBDLongitude) < 0.15 Then
                cbxAvailableWeather.Items.Add(GALDAVIAWeatherYear.name)
                Try
                    ' Dictionary.Add throws on a repeated name, which is reported as two files
                    ' sharing one name.
                    _m_panelArgs.weatherFileDict.Add(GALDAVIAWeatherYear.name, GALDAVIAWeatherYear) 'copy the dictionaries over (from Wizard to Panel)
                Catch ex As Exception
                    MessageBox.Show(FmtStr("WzdPgCDDWeatherMethod_TwoFilesOneName", filepath), RM.GetString("Error1"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    txtGALDAVIAFilepath.Text = ""
                    Return False
                End Try
            End If
            iRootYear += 1
        Loop
        'Now look at the weather files in the root subdirectories
        Dim iChildFolder As Integer = 1
        ' childFolders is also 1-based and is read until it returns Nothing.
        Do Until theGALDAVIA.weatherRoot.childFolders(iChildFolder) Is Nothing
            Try
                ' SearchChildFolder does not catch its own duplicate-name ArgumentException, so it
                ' surfaces here for the whole subtree.
                SearchChildFolder(theGALDAVIA.weatherRoot.childFolders(iChildFolder))
            Catch ex As ArgumentException
                MessageBox.Show(FmtStr("WzdPgCDDWeatherMethod_TwoFilesOneName", filepath), RM.GetString("Error1"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                txtGALDAVIAFilepath.Text = ""
                Return False
            End Try
            iChildFolder += 1
        Loop
        If cbxAvailableWeather.Items.Count > 0 Then
            ' Selecting the first match raises cbxAvailableWeather_SelectedIndexChanged, which
            ' records the name and invalidates the cooling list.
            cbxAvailableWeather.SelectedIndex = 0
        Else
            MessageBox.Show(RM.GetString("WzgPgCDDWeatherMethod_NoSimiliarWeatherDataWarning"), RM.GetString("Warning"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Searches depth-first: nested folders come before this folder's own years, so deeper matches
    ''' are added to the combo first. It uses the same 0.15 tolerance as the root search.
    ''' </summary>
    Private Sub SearchChildFolder(childFolder As WeatherFolder)
        'this is a recursive function
        'Look through child childfolders first
        Dim iChildFolder As Integer = 1
        Dim iRootYear As Integer = 1
        Do Until childFolder.childFolders(iChildFolder) Is Nothing
            SearchChildFolder(childFolder.childFolders(iChildFolder))
            iChildFolder += 1
        Loop

        'Look at the Weather files in the child folders
        Dim GALDAVIAWeatherYear As GALDAVIA.WeatherYear = Nothing
        Dim GALDAVIALatitude, GALDAVIALongitude As Double
        Do Until childFolder.weatherYears(iRootYear) Is Nothing
            GALDAVIAWeatherYear = childFolder.weatherYears(iRootYear)
            GALDAVIALatitude = GALDAVIAWeatherYear.latitude
            GALDAVIALongitude = GALDAVIAWeatherYear.longitude
            If Abs(GALDAVIALatitude - TBDLatitude) < 0.15 And Abs(GALDAVIALongitude - TBDLongitude) < 0.15 Then
                cbxAvailableWeather.Items.Add(GALDAVIAWeatherYear.name)
                _m_panelArgs.weatherFileDict.Add(GALDAVIAWeatherYear.name, GALDAVIAWeatherYear) 'copy the dictionaries over
            End If
            iRootYear += 1
        Loop
    End Sub

    ''' <summary>
    ''' Stores the chosen name for SetupCoolingWeatherDataTab and forces the peak list to be
    ''' rebuilt.
    ''' </summary>
    Private Sub cbxAvailableWeather_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbxAvailableWeather.SelectedIndexChanged
        cbxAvailableWeatherSelectedItem = cbxAvailableWeather.SelectedItem
        InvalidateCurrentCoolingWeatherData = True
    End Sub
#End Region

#Region "Select days based on peak"
    ''' <summary>
    ''' Only radDB is wired here. Checking radRadiation unchecks radDB and raises this handler with
    ''' Checked False, which switches ranking to radiation.
    ''' </summary>
    Private Sub radDB_CheckedChanged(sender As Object, e As EventArgs) Handles radDB.CheckedChanged
        If radDB.Checked = True Then
            isPeakCalculatedUsingDB = True
        Else
            isPeakCalculatedUsingDB = False
        End If
        '
        InvalidateCurrentCoolingWeatherData = True
    End Sub

    ''' <summary>
    ''' Called when leaving either cooling tab and again by ValidatePage.
    ''' </summary>
    Private Function ValidateCoolingWeatherSourceTab() As Boolean
        ' Only the GALDAVIA source needs a weather year selected.
        If cbxAvailableWeather.SelectedItem Is Nothing And radGALDAVIAAsSource.Checked Then
            MessageBox.Show(RM.GetString("WzgPgCDDWeatherMethod_NoWeatherDataSelected"), RM.GetString("Error1"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If
        Return True
    End Function

#End Region

#End Region

#Region "Heating Weather Data"

    ''' <summary>
    ''' Loads a saved heating design temperature into ntxtExtDB. Without saved heating data, the
    ''' text box keeps its current value.
    ''' </summary>
    Private Sub SetupHeatingWeatherDataTab()

        If Not savedDataFromXML?.HDDData Is Nothing Then
            ' Files below version 1.2 carry only extDB, so the 24-hour day is regenerated from it
            ' before being read.
            If savedDataFromXML.VersionNumber < 1.2 Then
                'fix the changing data model for upgraded files
                savedDataFromXML.HDDData.weatherData = GenerateHeatingDesignCondition(savedDataFromXML.HDDData.extDB)
            End If
            ' All 24 hours hold the same drybulb, so hour 1 is the design temperature (SI, shown in the user's unit).
            TuTemp.SetSIVal(savedDataFromXML.HDDData.weatherData.DryBulb(1))
            ntxtExtDB.Text = TuTemp.GetDisplayVal
        End If


    End Sub


    ''' <summary>
    ''' Refills an emptied box with -4 in SI units, converted to the display unit, which is the same
    ''' default Initialise uses.
    ''' </summary>
    Private Sub ntxtExtDB_Leave(sender As Object, e As EventArgs) Handles ntxtExtDB.Leave

        Dim myTempUnit As New TasConv.TasUnit
        myTempUnit.Init(-4, CInt(unitType.temperature)) 'Set the temperature to -4
        Dim myMinHeatTemp As Double = myTempUnit.GetDisplayVal
        If ntxtExtDB.Text = "" Then ntxtExtDB.Text = myMinHeatTemp
    End Sub

    ''' <summary>
    ''' Builds a single 24-hour design day with no radiation or cloud, a constant drybulb, and fixed
    ''' humidity and wind defaults. Every hour's DryBulb equals extDryBulb, which
    ''' SetupHeatingWeatherDataTab relies on when it reads hour 1 back.
    ''' </summary>
    Private Function GenerateHeatingDesignCondition(extDryBulb As Double, Optional windSpeed As Double = 3, Optional windDirection As Double = 0, Optional relHum As Double = 60) As WeatherDayForGraphs
        Dim HDD As Integer = 1 'we only need one day, day 1.
        Dim currentHeatingDesignCondition As New WeatherDayForGraphs
        currentHeatingDesignCondition.Day = HDD
        currentHeatingDesignCondition.PeakTemp = extDryBulb
        ' Assigning Nothing gives the Boolean default, False.
        currentHeatingDesignCondition.Amended = Nothing
        currentHeatingDesignCondition.PeakCalculatedFromDB = True
        '
        For i = 1 To 24
            currentHeatingDesignCondition(i) = 0 'global radiation
            currentHeatingDesignCondition.DiffuseRadiation(i) = 0
            currentHeatingDesignCondition.CloudCover(i) = 0
            currentHeatingDesignCondition.DryBulb(i) = extDryBulb
            currentHeatingDesignCondition.Humidity(i) = relHum
            currentHeatingDesignCondition.WindSpeed(i) = windSpeed
            currentHeatingDesignCondition.WindDirection(i) = windDirection
        Next

        Return currentHeatingDesignCondition

    End Function
#End Region

#Region "cooling Design Condition"
    ''' <summary>
    ''' Runs the Init method for the current source. On success, each Init fills WeatherDaysDict and
    ''' cbxPeakDay and clears the invalidation flag; on failure, this shows an error and returns
    ''' False.
    ''' </summary>
    Private Function SetupCoolingWeatherDataTab() As Boolean
        Select Case weatherSourceType
            Case Misc.CustomWeatherSource.GALDAVIA
                ' Looks up the year chosen in cbxAvailableWeather by the name saved in
                ' cbxAvailableWeatherSelectedItem.
                Dim GALDAVIAWeatherDay = _m_panelArgs.weatherFileDict(cbxAvailableWeatherSelectedItem)
                If Not InitGALDAVIA(GALDAVIAWeatherDay) Then
                    MessageBox.Show(RM.GetString("pnlCDDWeather_IssueCalculatingPeaksError"), RM.GetString("Error1"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return False
                End If
            Case Misc.CustomWeatherSource.XML
                If Not InitXML() Then
                    MessageBox.Show(RM.GetString("pnlCDDWeather_XMLWeatherReadError"), RM.GetString("Error1"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return False
                End If
            ' TBD is the fallback for any other source value.
            Case Else
                If Not InitTBD(theTBD.Building.GetWeatherYear) Then
                    MessageBox.Show(RM.GetString("pnlCDDWeather_IssueCalculatingPeaksError"), RM.GetString("Error1"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return False
                End If
        End Select
        Return True
    End Function
    '
    Public Function InitGALDAVIA(GALDAVIAWeatherYear As GALDAVIA.WeatherYear) As Boolean
        ' Scans days 1 to 365 of the GALDAVIA year, taking each day's highest hourly dry bulb and
        ' global radiation, and lets StorePeakValue keep the five highest days by the chosen
        ' metric. Those five days are copied into WeatherDaysDict and listed in rank order, so
        ' index 0 is the most extreme.
        cbxPeakDay.Enabled = True
        ntxtTempAdjust.Enabled = True
        BtnTempAdjust.Enabled = True
        Try
            Dim weatherDay As GALDAVIA.WeatherDay = Nothing
            ' Rows are ranks 0 to 4, and the columns hold peak dry bulb, peak radiation and day
            ' number. All cells start at zero, so a day must beat zero on the ranking metric to
            ' enter.
            Dim peakDays(4, 2) As Double '5 most extreme days, including temp/rad and day
            Dim hourMaxDB, hourMaxRD As Double
            cbxPeakDay.Items.Clear()
            For day = 1 To 365
                weatherDay = GALDAVIAWeatherYear.weatherDays(day)
                ' The running maxima start at -50 for dry bulb and 0 for radiation.
                hourMaxDB = -50
                hourMaxRD = 0
                For hour As Integer = 1 To 24
                    If weatherDay.dryBulb(hour) > hourMaxDB Then
                        hourMaxDB = weatherDay.dryBulb(hour)
                    End If
                    If weatherDay.globalRadiation(hour) > hourMaxRD Then
                        hourMaxRD = weatherDay.globalRadiation(hour)
                    End If
                Next
                StorePeakValue(hourMaxDB, hourMaxRD, peakDays, day, Me.isPeakCalculatedUsingDB)
            Next
            '
            WeatherDaysDict.Clear()
            For i = 0 To 4
                ' The day number is stored as a Double and converted to the Integer index and key.
                weatherDay = GALDAVIAWeatherYear.weatherDays(peakDays(i, 2))
                Dim graphDay As New WeatherDayForGraphs()
                graphDay.Day = peakDays(i, 2)
                ' PeakTemp is the day's peak dry bulb even when ranking by radiation, and the
                ' temperature box and adjustment work from it.
                graphDay.PeakTemp = peakDays(i, 0)
                graphDay.Amended = False
                graphDay.PeakCalculatedFromDB = Me.isPeakCalculatedUsingDB
                For hour As Integer = 1 To 24
                    ' The default indexer holds hourly global radiation.
                    graphDay(hour) = weatherDay.globalRadiation(hour)
                    graphDay.DiffuseRadiation(hour) = weatherDay.diffuseRadiation(hour)
                    graphDay.CloudCover(hour) = weatherDay.cloudCover(hour)
                    graphDay.DryBulb(hour) = weatherDay.dryBulb(hour)
                    graphDay.Humidity(hour) = weatherDay.humidity(hour)
                    graphDay.WindSpeed(hour) = weatherDay.windSpeed(hour)
                    graphDay.WindDirection(hour) = weatherDay.windDirection(hour)
                Next

                WeatherDaysDict.Add(peakDays(i, 2), graphDay)
            Next
            For i = 0 To 4
                cbxPeakDay.Items.Add(peakDays(i, 2).ToString)
            Next

            ' Selecting the top day raises cbxPeakDay_SelectedIndexChanged, which fills the
            ' temperature box and draws the graph.
            cbxPeakDay.SelectedIndex = 0
            InvalidateCurrentCoolingWeatherData = False
            Return True
        Catch
            ' Any failure while reading days returns False, and SetupCoolingWeatherDataTab shows
            ' the error.
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Uses the same ranking and copying as InitGALDAVIA, but reads from the TBD weather year.
    ''' </summary>
    Public Function InitTBD(TBDWeatherYear As TBD.WeatherYear) As Boolean
        cbxPeakDay.Enabled = True
        ntxtTempAdjust.Enabled = True
        BtnTempAdjust.Enabled = True
        Try
            Dim weatherDay As TBD.WeatherDay = Nothing
            Dim peakDays(4, 2) As Double '5 most extreme days, including temp/rad and day
            Dim hourMaxDB, hourMaxRD As Double
            cbxPeakDay.Items.Clear()
            For day = 1 To 365
                weatherDay = TBDWeatherYear.weatherDays(day)
                hourMaxDB = -50
                hourMaxRD = 0
                For hour As Integer = 1 To 24
                    If weatherDay.dryBulb(hour) > hourMaxDB Then
                        hourMaxDB = weatherDay.dryBulb(hour)
                    End If
                    If weatherDay.globalRadiation(hour) > hourMaxRD Then
                        hourMaxRD = weatherDay.globalRadiation(hour)
                    End If
                Next
                StorePeakValue(hourMaxDB, hourMaxRD, peakDays, day, Me.isPeakCalculatedUsingDB)
            Next
            '
            WeatherDaysDict.Clear()
            For i = 0 To 4
                weatherDay = TBDWeatherYear.weatherDays(peakDays(i, 2))
                Dim graphDay As New WeatherDayForGraphs()
                graphDay.Day = peakDays(i, 2)
                graphDay.PeakTemp = peakDays(i, 0)
                graphDay.Amended = False
                graphDay.PeakCalculatedFromDB = Me.isPeakCalculatedUsingDB
                For hour As Integer = 1 To 24
                    graphDay(hour) = weatherDay.globalRadiation(hour)
                    graphDay.DiffuseRadiation(hour) = weatherDay.diffuseRadiation(hour)
                    graphDay.CloudCover(hour) = weatherDay.cloudCover(hour)
                    graphDay.DryBulb(hour) = weatherDay.dryBulb(hour)
                    graphDay.Humidity(hour) = weatherDay.humidity(hour)
                    graphDay.WindSpeed(hour) = weatherDay.windSpeed(hour)
                    graphDay.WindDirection(hour) = weatherDay.windDirection(hour)
                Next

                WeatherDaysDict.Add(peakDays(i, 2), graphDay)
            Next
            For i = 0 To 4
                cbxPeakDay.Items.Add(peakDays(i, 2).ToString)
            Next
            cbxPeakDay.SelectedIndex = 0
            InvalidateCurrentCoolingWeatherData = False
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    '

    Public Function InitXML() As Boolean
        ' Offers only the saved cooling day, keyed by its own day number, and locks the selection
        ' and adjustment controls.
        Try
            cbxPeakDay.Items.Clear()
            WeatherDaysDict.Clear()
            ' Any missing piece of the saved data throws and returns False.
            Dim xmlWeatherDay = savedDataFromXML.CDDData.weatherData
            WeatherDaysDict.Add(xmlWeatherDay.Day, xmlWeatherDay)
            cbxPeakDay.Items.Add(xmlWeatherDay.Day.ToString)
            cbxPeakDay.SelectedIndex = 0
            'Set in disabled mode. The user cannot edit these values
            cbxPeakDay.Enabled = False
            ntxtTempAdjust.Enabled = False
            BtnTempAdjust.Enabled = False
            InvalidateCurrentCoolingWeatherData = False
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function


    ' moveDownArray moves down the array from one number to the other one going
    ' down (not up).
    Private Sub moveDownArray(ByVal x As Integer, ByVal y As Integer, ByRef array As Double(,))
        Dim j As Integer = y

        ' Shifts rows y-1 through x-1 down one place into rows y through x. Row x's old content is
        ' lost, and row y-1 keeps its values for the caller to overwrite, so y must be at least 1.
        ' Example: (4, 2) copies row 3 to row 4, then row 2 to row 3.
        For i As Integer = x To j Step -1
            array(i, 0) = array(i - 1, 0)
            array(i, 1) = array(i - 1, 1)
            array(i, 2) = array(i - 1, 2)
        Next
    End Sub
    '
    Private Sub cbxPeakDay_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbxPeakDay.SelectedIndexChanged
        ' The combo text is the day number, or -1 for the adjusted copy, and is converted back to
        ' the dictionary key. The peak is shown in display units, rounded to two places.
        Dim st = TryCast(cbxPeakDay.SelectedItem, String)
        Dim selectedWeatherDay As WeatherDayForGraphs = WeatherDaysDict(CInt(st))
        TuTemp.SetSIVal(selectedWeatherDay.PeakTemp)
        ntxtTempAdjust.Text = Math.Round(TuTemp.GetDisplayVal(), 2)

        ' Display converted data
        If Not selectedWeatherDay.Amended Then
            GraphMethods.createGraph(PegoWeather, selectedWeatherDay, RM.GetString("pnlCDDWeather_GraphTitleDay") + " " + selectedWeatherDay.Day.ToString())
        Else
            GraphMethods.createGraph(PegoWeather, selectedWeatherDay, RM.GetString("pnlCDDWeather_GraphTitleDay") + " " + selectedWeatherDay.Day.ToString() + "*")
        End If
    End Sub
    '
    Private Sub BtnTempAdjust_Click(sender As Object, e As EventArgs) Handles BtnTempAdjust.Click
        ' The entered value is rounded to two places in display units and then checked in SI.
        TuTemp.SetDisplayVal(Math.Round(CDbl(ntxtTempAdjust.Text), 2))

        If sanityCheck(TuTemp.GetSIVal()) = False Then Return

        ' When "-1" is already shown, SelectedDay keeps the original day. A new adjustment is
        ' therefore applied to the original day rather than stacked on the previous one.
        If CInt(cbxPeakDay.SelectedItem) <> -1 Then
            DesignDayGlobals.SelectedDay = CInt(cbxPeakDay.SelectedItem)
        End If

        Dim selectedDayRaw As WeatherDayForGraphs = WeatherDaysDict(DesignDayGlobals.SelectedDay)
        ' An unchanged peak, compared after rounding to two places, makes no copy.
        If Math.Round(selectedDayRaw.PeakTemp, 2) = TuTemp.GetSIVal() Then Return

        ' Any earlier adjusted copy is removed first, so the Add below cannot hit a duplicate key.
        WeatherDaysDict.Remove(-1)
        cbxPeakDay.Items.Remove(CStr(-1))

        ' Example: an original peak of 28.0 SI and a new value of 30.0 give an SIDiff of 2.0, so
        ' every hourly dry bulb and the peak rise by 2.0.
        Dim SIDiff As Double = TuTemp.GetSIVal - selectedDayRaw.PeakTemp
        Dim amendedDayRaw = AdjustTemps(selectedDayRaw, SIDiff)
        WeatherDaysDict.Add(-1, amendedDayRaw)
        cbxPeakDay.Items.Add(CStr(-1))

        btnReset.Enabled = True
        cbxPeakDay.SelectedItem = CStr(-1)
        ' The day list is locked while the adjusted copy is shown, and btnReset unlocks it.
        cbxPeakDay.Enabled = False
    End Sub

    ''' <summary>
    ''' Copies all hourly values, shifting only dry bulb by diff. It keeps the source day's number,
    ''' so the copy still names the day it came from.
    ''' </summary>
    Private Function AdjustTemps(currentWeatherDay As WeatherDayForGraphs, diff As Double) As WeatherDayForGraphs
        Dim amendedWeatherDay As New WeatherDayForGraphs()
        For i = 1 To 24
            amendedWeatherDay(i) = currentWeatherDay(i)
            amendedWeatherDay.DiffuseRadiation(i) = currentWeatherDay.DiffuseRadiation(i)
            amendedWeatherDay.CloudCover(i) = currentWeatherDay.CloudCover(i)
            amendedWeatherDay.DryBulb(i) = currentWeatherDay.DryBulb(i) + diff
            amendedWeatherDay.Humidity(i) = currentWeatherDay.Humidity(i)
            amendedWeatherDay.WindSpeed(i) = currentWeatherDay.WindSpeed(i)
            amendedWeatherDay.WindDirection(i) = currentWeatherDay.WindDirection(i)
        Next
        amendedWeatherDay.PeakTemp = currentWeatherDay.PeakTemp + diff
        amendedWeatherDay.Day = currentWeatherDay.Day
        amendedWeatherDay.Amended = True

        Return amendedWeatherDay
    End Function

    ''' <summary>
    ''' Drops the adjusted copy and returns to the top-ranked day, which redraws the graph.
    ''' </summary>
    Private Sub btnReset_Click(sender As Object, e As EventArgs) Handles btnReset.Click
        WeatherDaysDict.Remove(-1)
        cbxPeakDay.Items.Remove(CStr(-1))
        btnReset.Enabled = False
        cbxPeakDay.Enabled = True
        cbxPeakDay.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Accepts new peaks from 5 to 70 inclusive in SI units. The error message shows the rejected
    ''' value converted to the display unit.
    ''' </summary>
    Private Function sanityCheck(ByVal newMax As Double) As Boolean
        Dim alteredVar As New TasConv.TasUnit
        alteredVar.Init(newMax, CInt(unitType.temperature))

        If newMax > 70 Or newMax < 5 Then
            MessageBox.Show(FmtStr("PnlCDDWeather_ntxtAdjustTempOutOfRangeError", Math.Round(alteredVar.GetDisplayVal, 2), TuTemp.GetUnitString), RM.GetString("Error1"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If
        Return True
    End Function

    'validate method invoked by the change panel

    Public Function ValidateCoolingDesignConditionTab() As Boolean
        ' Comparing a string with Nothing also treats an empty string as no selection.
        If TryCast(cbxPeakDay.SelectedItem, String) = Nothing Then
            MessageBox.Show(RM.GetString("pnlCDDWeather_ValidationError"), RM.GetString("Error1"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If
        ' SelectedDay is set here only from a real day number, while selectedKey is the dictionary
        ' key, which is -1 when the adjusted copy is chosen.
        If CInt(cbxPeakDay.SelectedItem) <> -1 Then
            DesignDayGlobals.SelectedDay = CInt(cbxPeakDay.SelectedItem)
        End If

        DesignDayGlobals.selectedKey = CInt(cbxPeakDay.SelectedItem)
        Return True
    End Function

    Public Sub StorePeakValue(ByVal peakHourDB As Double, ByVal peakHourRad As Double, ByRef peakArray As Double(,), ByVal day As Integer, ByVal peakOnDB As Boolean)
        ' peakArray is an Array of double values, the first containing the Dry bulb
        ' temperature, the second the global radiation and the third the day of the
        ' year.
        ' peakHourDB and peakHourRad contain the maximum Dry bulb temp and global
        ' radiation (respectively) for the given day.

        ' The check the global radiation value against the peakArray and place it in
        ' the correct order within the array.

        'If peakOnDB is true Then peak dry bulb is found using Dry bulb temps, false
        'when global radiation is used.

        If peakOnDB = True Then
            ' Example, ranking by dry bulb with peaks 30, 28, 25, 20, 18 and a new day at 26: it
            ' fails the first two tests and passes the third. moveDownArray(4, 3) then pushes 25
            ' and 20 down a row and drops 18, and row 2 becomes 26. The tests are strict, so ties
            ' go to the earlier day.
            If peakHourDB > peakArray(0, 0) Then
                Me.moveDownArray(4, 1, peakArray)
                peakArray(0, 0) = peakHourDB
                peakArray(0, 1) = peakHourRad
                peakArray(0, 2) = day
            ElseIf peakHourDB > peakArray(1, 0) Then
                Me.moveDownArray(4, 2, peakArray)
                peakArray(1, 0) = peakHourDB
                peakArray(1, 1) = peakHourRad
                peakArray(1, 2) = day
            ElseIf peakHourDB > peakArray(2, 0) Then
                Me.moveDownArray(4, 3, peakArray)
                peakArray(2, 0) = peakHourDB
                peakArray(2, 1) = peakHourRad
                peakArray(2, 2) = day
            ElseIf peakHourDB > peakArray(3, 0) Then
                Me.moveDownArray(4, 4, peakArray)
                peakArray(3, 0) = peakHourDB
                peakArray(3, 1) = peakHourRad
                peakArray(3, 2) = day
            ElseIf peakHourDB > peakArray(4, 0) Then
                ' The lowest rank is overwritten without shifting.
                peakArray(4, 0) = peakHourDB
                peakArray(4, 1) = peakHourRad
                peakArray(4, 2) = day
            End If
        Else
            ' Same insertion as above, but ranked on global radiation in column 1.
            If peakHourRad > peakArray(0, 1) Then
                Me.moveDownArray(4, 1, peakArray)
                peakArray(0, 0) = peakHourDB
                peakArray(0, 1) = peakHourRad
                peakArray(0, 2) = day
            ElseIf peakHourRad > peakArray(1, 1) Then
                Me.moveDownArray(4, 2, peakArray)
                peakArray(1, 0) = peakHourDB
                peakArray(1, 1) = peakHourRad
                peakArray(1, 2) = day
            ElseIf peakHourRad > peakArray(2, 1) Then
                Me.moveDownArray(4, 3, peakArray)
                peakArray(2, 0) = peakHourDB
                peakArray(2, 1) = peakHourRad
                peakArray(2, 2) = day
            ElseIf peakHourRad > peakArray(3, 1) Then
                Me.moveDownArray(4, 4, peakArray)
                peakArray(3, 0) = peakHourDB
                peakArray(3, 1) = peakHourRad
                peakArray(3, 2) = day
            ElseIf peakHourRad > peakArray(4, 1) Then
                peakArray(4, 0) = peakHourDB
                peakArray(4, 1) = peakHourRad
                peakArray(4, 2) = day
            End If
        End If
    End Sub
    '

#End Region

End Class
