Imports System.IO

Public Class SCImport
    Public Sub New(f As MainForm)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        myMainForm = f

        ' Add any initialization after the InitializeComponent() call.
    End Sub

    Private Sub FolderButton_Click(sender As Object, e As EventArgs) _
        Handles FolderButton.Click
        'Choose destination folder for import
        dialogGetDestinationFolder.ShowDialog()
        If dialogGetDestinationFolder.SelectedPath = "" Then
            'No destination folder specified, do nothing.
        Else
            'A folder has been selected
            textboxDestFolder.Text = dialogGetDestinationFolder.SelectedPath
        End If
    End Sub

    Private Sub INPButton_Click(sender As Object, e As EventArgs) _
        Handles SourceButton.Click
        Dim initialFolder As String
        If textboxSourceIDF.Text = "" Then
            initialFolder = CurDir()
        Else
            initialFolder = Path.GetDirectoryName(textboxSourceIDF.Text)
        End If
        dialogGetIDFPath.Filter = FmtStr("FMT_IDFFiles", "(*.IDF)|*.IDF")
        dialogGetIDFPath.FileName = ""
        dialogGetIDFPath.InitialDirectory = initialFolder
        dialogGetIDFPath.ShowDialog()

        ' FileName was cleared before showing the dialog, so an empty value here means the dialog
        ' was cancelled.
        If dialogGetIDFPath.FileName = "" Then
            'No input document chosen.  Do nothing.
        Else
            'A file has been selected
            textboxSourceIDF.Text = dialogGetIDFPath.FileName
            ' The name and folder are only filled in when empty, so values the user typed are
            ' kept.
            If textboxTBDName.Text = "" Then
                'Add default target name
                textboxTBDName.Text = Path.GetFileNameWithoutExtension(textboxSourceIDF.Text)
            End If
            If textboxDestFolder.Text = "" Then
                'Add default target folder
                textboxDestFolder.Text = Path.GetDirectoryName(textboxSourceIDF.Text)
            End If
        End If

    End Sub

    Private Sub RadButtManual_CheckedChanged(sender As Object, e As EventArgs) _
        Handles RadButtManual.CheckedChanged
        If RadButtManual.Checked Then
            'Enable manual entry of data
            Label7.Enabled = True
            Label8.Enabled = True
            Label9.Enabled = True
            Label10.Enabled = True
            Label11.Enabled = True
            Label12.Enabled = True
            textboxLatitude.Enabled = True
            textboxLongitude.Enabled = True
            textboxTimeZone.Enabled = True
            ' The current box text becomes the fallback, so an invalid entry reverts to what was
            ' shown when manual entry began, including values copied from a GALDAVIA year.
            latString = textboxLatitude.Text
            lonString = textboxLongitude.Text
            tzoString = textboxTimeZone.Text
        Else
            'Disable manual entry of data
            Label7.Enabled = False
            Label8.Enabled = False
            Label9.Enabled = False
            Label10.Enabled = False
            Label11.Enabled = False
            Label12.Enabled = False
            textboxLatitude.Enabled = False
            textboxLongitude.Enabled = False
            textboxTimeZone.Enabled = False
        End If
    End Sub

    Private Sub RadButtGALDAVIA_CheckedChanged(sender As Object, e As EventArgs) _
        Handles RadButtGALDAVIA.CheckedChanged
        If RadButtGALDAVIA.Checked Then
            'Enable GALDAVIA selection and details
            Label5.Enabled = True
            Label6.Enabled = True
            textboxGALDAVIA.Enabled = True
            buttonGALDAVIA.Enabled = True
            ' The year list is only re-enabled when the box holds a GALDAVIA file, keeping the years
            ' loaded by an earlier open.
            If IsGALDAVIAFile(textboxGALDAVIA.Text) Then comboWeather.Enabled = True
            useGALDAVIAYear = True
        Else
            'Disable GALDAVIA selection and details
            Label5.Enabled = False
            Label6.Enabled = False
            textboxGALDAVIA.Enabled = False
            buttonGALDAVIA.Enabled = False
            comboWeather.Enabled = False
            useGALDAVIAYear = False
        End If
    End Sub

    Private Sub buttonGALDAVIA_Click(sender As Object, e As EventArgs) _
        Handles buttonGALDAVIA.Click
        Dim initialFolder As String
        Dim theGALDAVIAYears As Collection
        Dim theGALDAVIAYear As GALDAVIA.WeatherYear

        ' The previously opened GALDAVIA document is released before another one can be opened.
        Call EDSL.Controls.FileAccess.ClearCOMObject(myGALDAVIADoc)

        'Ensure combobox for year chosen Is clear
        comboWeather.Items.Clear()
        ' Text that is neither empty nor a GALDAVIA file is treated as a folder. At startup the box
        ' holds the folder saved by SaveSetting, not a file.
        If textboxGALDAVIA.Text = "" Then
            'No file path, so default to current directory
            initialFolder = CurDir()
        ElseIf IsGALDAVIAFile(textboxGALDAVIA.Text) Then
            'Use existing database
            initialFolder = Path.GetDirectoryName(textboxGALDAVIA.Text)
        Else
            'No file specified, default to folder only
            initialFolder = textboxGALDAVIA.Text
        End If
        'Configure custom dialog properties
        dialogGetGALDAVIAPath.Filter = FmtStr("FMT_GALDAVIAFiles", "(*.GALDAVIA)|*.GALDAVIA")
        dialogGetGALDAVIAPath.FileName = ""
        dialogGetGALDAVIAPath.InitialDirectory = initialFolder

        'Display dialog
        dialogGetGALDAVIAPath.ShowDialog()

        If dialogGetGALDAVIAPath.FileName = "" Then
            'No database chosen.  Do nothing.
            Label6.Text = FmtStr("LBL_NoDatabaseSelected")
            'Disable combo box until database is selected
            comboWeather.Enabled = False
        Else
            'A file has been selected
            'Save selected path to text box and update year combo
            textboxGALDAVIA.Text = dialogGetGALDAVIAPath.FileName
            useGALDAVIAYear = True
            comboWeather.Items.Clear()
            theGALDAVIAYears = New Collection
            wkey = 0

            'Update with information about database size
            'and let user know what's going on
            Label6.Text = FmtStr("LBL_PleaseWaitOpeningDatabase")
            ' The field is cleared first, so no earlier document remains referenced if creation
            ' fails.
            myGALDAVIADoc = Nothing
            EDSL.Controls.Retry.RetryAction(Sub() myGALDAVIADoc = New GALDAVIA.Document, 5, 100)
            ' The database is opened read-only, and only its weather years are read.
            myGALDAVIADoc.openReadOnly(textboxGALDAVIA.Text)
            Label6.Text = FmtStr("LBL_PleaseWaitAccessingWeatherData")
            'Attempt to access data
            Call GetAllWeatherYears(myGALDAVIADoc.weatherRoot, theGALDAVIAYears)
            For Each theGALDAVIAYear In theGALDAVIAYears
                'Add year to the ComboBox
                comboWeather.Items.Add(theGALDAVIAYear.name)
            Next theGALDAVIAYear
            'Weather data accessed correctly.  Move onto next stage.
            comboWeather.Enabled = True
            Label6.Text = FmtStr("LBL_SelectWeatherYear")
            'Remember the folder for next time
            initialFolder = Path.GetDirectoryName(textboxGALDAVIA.Text)
            ' This folder is read back into textboxGALDAVIA by GetSetting in MainForm_Load.
            Call SaveSetting("IDFImport", "FolderStrings", "TWDs", initialFolder)
        End If
    End Sub

    Private Sub comboWeather_SelectedIndexChanged(sender As Object, e As EventArgs) _
        Handles comboWeather.SelectedIndexChanged
        If comboWeather.Text = "" Then
            'Nothing has been selected
        Else
            ' Copying the year's coordinates into the manual boxes means a later switch to manual
            ' entry starts from this location.
            theWeatherYear = FindWeatherYearFromName(myGALDAVIADoc.weatherRoot, comboWeather.Text)
            If theWeatherYear Is Nothing Then
                Call ErrorAndExit(Nothing, FmtStr("STR_FailedLocateSpecifiedWeatherFile"), "0103")
            End If
            'Update latitude and longitude boxes
            textboxLatitude.Text = theWeatherYear.latitude
            textboxLongitude.Text = theWeatherYear.longitude
            textboxTimeZone.Text = theWeatherYear.timeZone
        End If
    End Sub

    Private Sub textboxLatitude_TextChanged(sender As Object, e As EventArgs) _
        Handles textboxLatitude.TextChanged
        With textboxLatitude
            If IsNumeric(.Text) Then
                ' Writing .Text back can re-enter this handler. The trimmed value is numeric, so a
                ' second pass stores the same string and stops. Non-numeric input is replaced by
                ' the last accepted value.
                latString = Trim(.Text)
                .Text = latString
            Else
                .Text = latString
            End If
        End With
    End Sub

    Private Sub textboxLongitude_TextChanged(sender As Object, e As EventArgs) _
        Handles textboxLongitude.TextChanged
        With textboxLongitude
            If IsNumeric(.Text) Then
                lonString = Trim(.Text)
                .Text = lonString
            Else
                .Text = lonString
            End If
        End With
    End Sub

    Private Sub textboxTimeZone_TextChanged(sender As Object, e As EventArgs) _
        Handles textboxTimeZone.TextChanged
        With textboxTimeZone
            If Not IsNumeric(.Text) Then
                .Text = tzoString
            Else
                ' The check is inverted relative to latitude and longitude, but the rule is the
                ' same: keep numeric text trimmed, otherwise restore tzoString.
                tzoString = Trim(.Text)
                .Text = tzoString
            End If
        End With
    End Sub

    Private myGALDAVIADoc As GALDAVIA.Document
    Private useGALDAVIAYear As Boolean
    Private useEPWYear As Boolean
    Dim latString As String
    Dim lonString As String
    Dim tzoString As String
    Dim addhtString As String
    Private theWeatherYear As GALDAVIA.WeatherYear
    ''' <summary>
    ''' Nothing means the panel runs standalone. Cancel and a finished import then end the process.
    ''' </summary>
    Public App As IDFApp = Nothing

    Private myMainForm As MainForm

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'Load some default values for later processing
        Me.textboxGALDAVIA.Text = GetSetting("IDFImport", "FolderStrings", "TWDs", "")

        'Disable additional heat transfer information on launch
        Me.textAddHtTrans.Enabled = False
        Me.labelAddHtPerc.Enabled = False
        Me.labelAddHtTrans.Enabled = False
        'Disable group ICs on launch
        Me.CheckBoxGroupICs.Enabled = False
        ' Grouping defaults to on but stays disabled until internal conditions are imported.
        Me.CheckBoxGroupICs.Checked = True
        'Disable EPSS details on launch
        Me.tbEPSS.Enabled = False
        Me.EPSSButton.Enabled = False

        'Set some default variables
        Me.addhtString = 10
        Me.textAddHtTrans.Text = Me.addhtString

        'Set labels on application load
        Me.Text = FmtStr("LBL_IDFConversionWizard")
        CancelButton.Text = FmtStr("LBL_Cancel")
        GoButton.Text = FmtStr("LBL_Import")
        CheckBoxBREDF.Text = FmtStr("LBL_CalcBREDF")
        CheckBoxBridging.Text = FmtStr("LBL_AccountForThermalBridging")
        CheckBoxGroupICs.Text = FmtStr("LBL_GroupIdenticalInternalConditions")
        CheckBoxICs.Text = FmtStr("LBL_ImportInternalConditions")
        CheckBoxInternalMass.Text = FmtStr("LBL_ImportInternalMass")
        CheckBoxUnusedConstr.Text = FmtStr("LBL_ImportUnusedConstructions")
        CheckBoxEPSS.Text = FmtStr("LBL_ImportShadingData")
        cbAutoOpen.Text = FmtStr("LBL_OpenTasFileAfterImport")
        cbTas3D.Text = FmtStr("LBL_CreateTas3D")
        cbTBD.Text = FmtStr("LBL_CreateTBD")
        lblSelectSourceFile.Text = FmtStr("LBL_SelectSourceFileIDF")
        lblSpecifyNew.Text = FmtStr("LBL_SpecifyNameForNewTasFile")
        lblDestinationFolder.Text = FmtStr("LBL_SelectDestinationFolder")
        labelAddHtTrans.Text = FmtStr("LBL_AdditionalHeatTransfer")
        Label5.Text = FmtStr("LBL_SourceWeatherDatabaseGALDAVIA")
        Label6.Text = FmtStr("LBL_NoDatabaseSelected")
        Label7.Text = FmtStr("LBL_Latitude")
        Label8.Text = FmtStr("LBL_DegN")
        Label9.Text = FmtStr("LBL_Longitude")
        Label10.Text = FmtStr("LBL_DegE")
        Label11.Text = FmtStr("LBL_TimeZone")
        Label12.Text = FmtStr("LBL_HoursAheadOfGMT")
        RadButtManual.Text = FmtStr("LBL_EnterBuildingLocationManually")
        RadButtGALDAVIA.Text = FmtStr("LBL_SelectTasWeatherFile")
        RadButtEPW.Text = FmtStr("LBL_SelectEPW")

        ' On cultures that use a comma as decimal separator, the defaults are rewritten in that
        ' form so they match what the user types there.
        If System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator = _
            "," Then
            'Comma separated decimals
            Me.textboxLatitude.Text = "51,48"
            Me.textboxLongitude.Text = "-0,45"
        End If
        'Add tooltips
        AddTooltips()

    End Sub

    Private Sub CheckBoxBridging_CheckedChanged(sender As Object, e As EventArgs) _
        Handles CheckBoxBridging.CheckedChanged
        If CheckBoxBridging.Checked Then
            'Enable additional heat transfer information
            labelAddHtPerc.Enabled = True
            labelAddHtTrans.Enabled = True
            textAddHtTrans.Enabled = True
        Else
            'Disable additional heat transfer information
            labelAddHtPerc.Enabled = False
            labelAddHtTrans.Enabled = False
            textAddHtTrans.Enabled = False
        End If
    End Sub

    Private Sub textAddHtTrans_TextChanged(sender As Object, e As EventArgs) _
        Handles textAddHtTrans.TextChanged
        With textAddHtTrans
            'Numeric testing to ensure that no characters are being input
            If IsNumeric(.Text) Then
                ' addhtString is the fallback for non-numeric input, so it must be set before the
                ' box is first edited. MainForm_Load does that.
                Me.addhtString = Trim(.Text)
                .Text = Me.addhtString
            Else
                .Text = Me.addhtString
            End If
        End With
    End Sub

    Private Sub CheckBoxICs_CheckedChanged(sender As Object, e As EventArgs) _
        Handles CheckBoxICs.CheckedChanged
        'Enable grouping of ICs if user wants to import ICs
        CheckBoxGroupICs.Enabled = CheckBoxICs.Checked

    End Sub

    Private Sub CancelButton_Click(sender As Object, e As EventArgs) _
        Handles CancelButton.Click
        'End and close the application
        If App Is Nothing Then
            End
        Else
            ' Same split as after import: End when standalone, close the main form when hosted.
            myMainForm.Close()
        End If
    End Sub

    Private Sub GoButton_Click(sender As Object, e As EventArgs) _
        Handles GoButton.Click
        'Initiate processing tasks
        Dim tasCreate, tbdCreate As Boolean
        tasCreate = cbTas3D.Checked
        tbdCreate = cbTBD.Checked
        'Create new title for destination Tas file
        Dim sourceString, tbdTitleString, t3dTitleString, destTBDString, destT3DString As String
        Dim galdaviaString As String
        Dim epwString As String
        sourceString = textboxSourceIDF.Text
        galdaviaString = textboxGALDAVIA.Text
        epwString = textboxEPW.Text
        ' The TBD and T3D outputs share one base name and differ only by extension.
        tbdTitleString = textboxTBDName.Text & ".tbd"
        ' The paths are built before any check runs. With an empty folder they become a bare
        ' backslash plus the name, so the empty-folder test must stay ahead of the Dir calls on
        ' them.
        destTBDString = Path.Combine(textboxDestFolder.Text, tbdTitleString)
        t3dTitleString = textboxTBDName.Text & ".t3d"
        destT3DString = Path.Combine(textboxDestFolder.Text, t3dTitleString)

        'Check that folder destination has been selected
        If textboxDestFolder.Text = "" Then
            'No destination folder has been specified
            MsgBox(FmtStr("STR_DestinationFolderNotSpecified"), vbInformation, FmtStr("LBL_CannotContinue"))
            Exit Sub
        End If

        'Check that we're not going to overwrite a t3d file by accident
        If tasCreate Then
            ' Dir returns an empty string when nothing matches, so a non-empty result means the
            ' target file already exists. Only the outputs actually being created are tested, so
            ' an existing .t3d does not block a TBD-only run.
            If Dir(destT3DString) <> "" Then
                MsgBox(FmtStr("FMT_FileCalledXAlreadyExistsDestFldr", t3dTitleString), vbInformation, FmtStr("LBL_CannotContinue"))
                Exit Sub
            End If
        End If

        'Check that we're not going to overwrite a tbd file by accident
        If tbdCreate Then
            If Dir(destTBDString) <> "" Then
                MsgBox(FmtStr("FMT_FileCalledXAlreadyExistsDestFldr", tbdTitleString), vbInformation, FmtStr("LBL_CannotContinue"))
                Exit Sub
            End If
        End If

        'Check that destination  folder exists
        If Not My.Computer.FileSystem.DirectoryExists(textboxDestFolder.Text) Then
            MsgBox(FmtStr("STR_DestinationFolderDoesNotExist"), vbInformation, FmtStr("LBL_CannotContinue"))
            Exit Sub
        End If

        'Check that destination file name has been entered
        If textboxTBDName.Text = "" Then
            MsgBox(FmtStr("STR_NameHasNotBeenSpecifiedTasFile"), vbInformation, FmtStr("LBL_CannotContinue"))
            Exit Sub
        End If

        'Check that a source file has been specified
        If textboxSourceIDF.Text = "" Then
            MsgBox(FmtStr("STR_NoSourceIDFFileSpecified"), vbInformation, FmtStr("LBL_CannotContinue"))
            Exit Sub
        End If

        'Check that a *.IDF file has been imported
        If Not IsIDFFile(sourceString) Then
            MsgBox(FmtStr("STR_IDFFileMustBeSpecifiedSource"), vbInformation, FmtStr("LBL_CannotContinue"))
            Exit Sub
        End If

        'Check that the specified *.IDF file exists
        If Dir(sourceString) = "" Then
            MsgBox(FmtStr("STR_SpecifiedIDFFileDoesNotExist"), vbInformation, FmtStr("LBL_CannotContinue"))
            Exit Sub
        End If

        ' Weather, location, bridging and shading checks apply only when a TBD is created. A
        ' Tas3D-only run skips them, as UpdateEnabled disables those groups in that case.
        If tbdCreate Then
            'Check that a *.GALDAVIA file has been imported.
            'Note that this is minimal checking (doesn't check if we can open it).
            If useGALDAVIAYear = True AndAlso Dir(galdaviaString) = "" Then
                MsgBox(FmtStr("STR_SpecifiedGALDAVIAFileDoesNotExist"), vbInformation, FmtStr("LBL_CannotContinue"))
                Exit Sub
            End If

            'Get a weather year, if selected, from the *.GALDAVIA file
            If useGALDAVIAYear = True AndAlso comboWeather.Text = "" Then
                MsgBox(FmtStr("STR_WeatherYearHasNotBeenSpecified"), vbInformation, FmtStr("LBL_CannotContinue"))
                Exit Sub
            End If


            'Get the latitude
            If useGALDAVIAYear = False AndAlso textboxLatitude.Text = "" Then
                MsgBox(FmtStr("STR_LatitudeHasNotBeenSpecified"), vbInformation, FmtStr("LBL_CannotContinue"))
                Exit Sub
            End If

            'Get the longitude
            If useGALDAVIAYear = False AndAlso textboxLongitude.Text = "" Then
                MsgBox(FmtStr("STR_LongitudeHasNotBeenSpecified"), vbInformation, FmtStr("LBL_CannotContinue"))
                Exit Sub
            End If

            'Get the time zone
            If useGALDAVIAYear = False AndAlso textboxTimeZone.Text = "" Then
                MsgBox(FmtStr("STR_TimeZoneHasNotBeenSpecified"), vbInformation, FmtStr("LBL_CannotContinue"))
                Exit Sub
            End If

            'Check that latitude is within limits
            If useGALDAVIAYear = False Then
                ' CType throws on text it cannot convert. The TextChanged handlers revert any
                ' non-numeric entry, so these boxes only hold text that IsNumeric accepted.
                If CType(textboxLatitude.Text, Double) > 90 OrElse _
                        CType(textboxLatitude.Text, Double) < -90 Then
                    MsgBox(FmtStr("STR_LatitudeMustBeWithinLimits"), vbInformation, FmtStr("LBL_CannotContinue"))
                    Exit Sub
                End If
            End If

            'Check that longitude is within limits
            If useGALDAVIAYear = False Then
                ' The accepted ranges are latitude -90 to 90, longitude -360 to 360 and time zone
                ' -12 to 14 hours, with both ends allowed.
                If CType(textboxLongitude.Text, Double) > 360 OrElse _
                        CType(textboxLongitude.Text, Double) < -360 Then
                    MsgBox(FmtStr("STR_LongitudeMustBeWithinLimits"), vbInformation, FmtStr("LBL_CannotContinue"))
                    Exit Sub
                End If
            End If

            'Check that time zone is within limits
            If useGALDAVIAYear = False Then
                If CType(textboxTimeZone.Text, Double) > 14 OrElse
                        CType(textboxTimeZone.Text, Double) < -12 Then
                    MsgBox(FmtStr("STR_TimeZoneMustBeWithinLimits"), vbInformation, FmtStr("LBL_CannotContinue"))
                    Exit Sub
                End If
            End If

            ' An additional heat transfer of -100% is the lowest value accepted. For example, -100
            ' passes and -100.5 is refused. No upper limit is checked.
            If CheckBoxBridging.Checked Then
                'Check that AHT value, if specified, is not <-100%
                If CType(Me.textAddHtTrans.Text, Double) < -100 Then
                    MsgBox(FmtStr("STR_IllegalValueSpecifiedAHT"), vbInformation, FmtStr("LBL_CannotContinue"))
                    Exit Sub
                End If
            End If

            'Check that a *.EPW file has been input
            If useEPWYear = True AndAlso Dir(epwString) = "" Then
                MsgBox(FmtStr("STR_SpecifiedEPWFileDoesNotExist"), vbInformation, FmtStr("LBL_CannotContinue"))
                Exit Sub
            End If

            'Check that a *.CSV file has been input for EP surface shading data, if enabled.
            If Not tasCreate Then
                ' The shading CSV is validated only when no Tas3D is created, which matches
                ' GroupBox3 being enabled only in that case.
                If CheckBoxEPSS.Checked AndAlso Not IsCSVFile(tbEPSS.Text) Then
                    MsgBox(FmtStr("STR_CSVMustBeUsed"), vbInformation, FmtStr("LBL_CannotContinue"))
                    Exit Sub
                End If
                If CheckBoxEPSS.Checked AndAlso Dir(tbEPSS.Text) = "" Then
                    MsgBox(FmtStr("STR_SpecifiedShadingCSVDoesNotExist"), vbInformation, FmtStr("LBL_CannotContinue"))
                    Exit Sub
                End If
            End If
        End If

        'Assemble selected options/switches from the checkboxes
        Dim options As clsOptions = New clsOptions
        options.ThermalBridging = CheckBoxBridging.Checked
        options.UnusedConstructions = CheckBoxUnusedConstr.Checked
        options.InternalMass = CheckBoxInternalMass.Checked
        options.InternalConditions = CheckBoxICs.Checked
        ' The box defaults to checked and is only disabled when ICs are not imported, so true can
        ' be sent here even with CheckBoxICs cleared.
        options.GroupICs = CheckBoxGroupICs.Checked
        options.WeatherGALDAVIA = useGALDAVIAYear
        options.Automation = False
        options.DaylightFactorsBRE = CheckBoxBREDF.Checked
        options.WeatherEPW = useEPWYear
        options.SurfaceShadingEP = Not tasCreate AndAlso CheckBoxEPSS.Checked
        options.OpenTasFile = cbAutoOpen.Checked
        If CheckBoxBridging.Checked Then
            options.AdditionalHeatTransfer = HandleDecimal(textAddHtTrans.Text)
        Else
            ' Without bridging, zero is sent whatever the text box still holds.
            options.AdditionalHeatTransfer = 0
        End If

        'Grab building latitude and longitude
        options.Latitude = HandleDecimal(textboxLatitude.Text)
        ' Location is sent for every weather source. When a GALDAVIA year is picked, these boxes hold
        ' the values copied from that year in comboWeather_SelectedIndexChanged.
        options.Longitude = HandleDecimal(textboxLongitude.Text)
        options.TimeZone = HandleDecimal(textboxTimeZone.Text)

        'Get the EnergyPlus weather and shading files, if present
        options.FilePathEPW = epwString
        options.FilePathSurfaceShadingCSV = tbEPSS.Text

        'Save program options and user selections
        options.RunningFromTas3D = myMainForm.LaunchFromTas3D

        'Disable controls here
        ProgFormShow(Nothing, True)
        'Clear status boxes
        ProgStatusText1(Nothing, "")
        ProgStatusText2(Nothing, "")
        ProgMainShow(Nothing, False)
        ProgStageShow(Nothing, False)
        ProgStepShow(Nothing, False)
        ProgRefresh(Nothing) 'Refresh the form, blank, to show we're starting.

        ' The whole panel is disabled for the duration of ImportIDFtoTas, so no control can start
        ' a second run or change inputs mid-import.
        Me.Enabled = False 'Disable form to prevent problems

        'Pass all required parameters to main program for processing of IDF
        Dim myProjectManager As clsProjectManager = New clsProjectManager(tasCreate, tbdCreate)
        myProjectManager.Options = options
        myProjectManager.IDFPath = sourceString
        myProjectManager.TBDPath = destTBDString
        myProjectManager.Tas3DPath = destT3DString

        ' When hosted by App, the 3D path is handed to App and RunningFromTas3D is forced true,
        ' overriding the value taken from myMainForm.
        If App Is Nothing = False Then
            App.Set3DPath(destT3DString)
            myProjectManager.Options.RunningFromTas3D = True
        End If

        ' The selected year is passed only for the GALDAVIA source. Otherwise Nothing is passed, so a
        ' year chosen earlier is not used after switching to EPW or manual entry.
        If useGALDAVIAYear Then
            'A GALDAVIA file is being used
            ImportIDFtoTas(myProjectManager, theWeatherYear)
        Else
            ImportIDFtoTas(myProjectManager, Nothing)
        End If
        'Closes program on successful completion
        If App Is Nothing Then
            End
        Else
            ' When hosted by App, only the form is closed so the host keeps running. Standalone,
            ' End stops the whole process at once.
            myMainForm.Close()
        End If
    End Sub

    Private Sub RadButtEPW_CheckedChanged(sender As Object, e As EventArgs) _
        Handles RadButtEPW.CheckedChanged
        If RadButtEPW.Checked Then
            buttonEPW.Enabled = True
            textboxEPW.Enabled = True
            useEPWYear = True
        Else
            buttonEPW.Enabled = False
            textboxEPW.Enabled = False
            useEPWYear = False
        End If
    End Sub

    Private Sub buttonEPW_Click(sender As Object, e As EventArgs) _
        Handles buttonEPW.Click
        Dim initialFolder As String
        If textboxEPW.Text = "" Then
            'No file path, so default to current directory
            initialFolder = CurDir()
        ElseIf IsEPWFile(textboxEPW.Text) Then
            'Use existing database
            initialFolder = Path.GetDirectoryName(textboxEPW.Text)
        Else
            'No file specified, default to folder only
            initialFolder = textboxEPW.Text
        End If
        'Configure custom dialog properties
        dialogGetEPWPath.Filter = FmtStr("FMT_EPWFiles", "(*.EPW)|*.EPW")
        dialogGetEPWPath.FileName = ""
        dialogGetEPWPath.InitialDirectory = initialFolder

        'Display dialog
        dialogGetEPWPath.ShowDialog()

        ' As with the other dialogs, an empty FileName after clearing means cancel, and the
        ' previous path stays unchanged.
        If dialogGetEPWPath.FileName = "" Then
            'No file chosen.  Do nothing.
        Else
            'A file has been selected
            'Save selected path to text box
            textboxEPW.Text = dialogGetEPWPath.FileName
            ' Choosing a file also sets the EPW source flag.
            useEPWYear = True
        End If
    End Sub

    Private Sub CheckBoxEPSS_CheckedChanged(sender As Object, e As EventArgs) _
        Handles CheckBoxEPSS.CheckedChanged
        EPSSButton.Enabled = CheckBoxEPSS.Checked
        tbEPSS.Enabled = CheckBoxEPSS.Checked
    End Sub

    Private Sub EPSSButton_Click(sender As Object, e As EventArgs) _
        Handles EPSSButton.Click
        Dim initialFolder As String
        If tbEPSS.Text = "" Then
            'No file path, so default to current directory
            initialFolder = CurDir()
        ElseIf IsEPWFile(tbEPSS.Text) Then
            'Use existing file
            initialFolder = Path.GetDirectoryName(tbEPSS.Text)
        Else
            'No file specified, default to folder only
            initialFolder = textboxEPW.Text
        End If
        'Configure custom dialog properties
        dialogGetCSVPath.Filter = FmtStr("FMT_CSVFiles", "(*.CSV)|*.CSV")
        dialogGetCSVPath.FileName = ""
        dialogGetCSVPath.InitialDirectory = initialFolder

        'Display dialog
        dialogGetCSVPath.ShowDialog()

        If dialogGetCSVPath.FileName = "" Then
            'No file chosen.  Do nothing.
        Else
            'A file has been selected
            'Save selected path to text box
            tbEPSS.Text = dialogGetCSVPath.FileName
        End If
    End Sub

    Private Sub AddTooltips()
        AddTooltip(SourceButton, FmtStr("STR_TOOLTIP_LocateSource"))
        AddTooltip(lblSelectSourceFile, FmtStr("STR_TOOLTIP_SourcePath"))
        AddTooltip(lblSpecifyNew, FmtStr("STR_TOOLTIP_NewFileName"))
        AddTooltip(lblDestinationFolder, FmtStr("STR_TOOLTIP_NewFileFolder"))
        AddTooltip(FolderButton, FmtStr("STR_TOOLTIP_LocateDestination"))
        AddTooltip(CheckBoxICs, FmtStr("STR_TOOLTIP_TransferICInfo"))
        AddTooltip(CheckBoxBREDF, FmtStr("STR_TOOLTIP_BREDF"))
        AddTooltip(CheckBoxBridging, FmtStr("STR_TOOLTIP_AddAHT"))
        AddTooltip(CheckBoxEPSS, FmtStr("STR_TOOLTIP_ImportEPShading1") & vbCrLf & FmtStr("STR_TOOLTIP_ImportEPShading2"))
        AddTooltip(CheckBoxGroupICs, FmtStr("STR_TOOLTIP_SimilarICs1") & vbCrLf & FmtStr("STR_TOOLTIP_SimilarICs2"))
        AddTooltip(CheckBoxInternalMass, FmtStr("STR_TOOLTIP_InternalThermalMass"))
        AddTooltip(CheckBoxUnusedConstr, FmtStr("STR_TOOLTIP_TransferUnusedConstructions1") & vbCrLf & FmtStr("STR_TOOLTIP_TransferUnusedConstructions2"))
        AddTooltip(labelAddHtTrans, FmtStr("STR_TOOLTIP_AHTValue"))
        AddTooltip(EPSSButton, FmtStr("STR_TOOLTIP_LocateShadingCSV"))
        AddTooltip(cbAutoOpen, FmtStr("STR_TOOLTIP_OpenTBDAfterImport"))
        AddTooltip(RadButtEPW, FmtStr("STR_TOOLTIP_UseEPW"))
        AddTooltip(RadButtManual, FmtStr("STR_TOOLTIP_SpecifyManually1") & vbCrLf & FmtStr("STR_TOOLTIP_SpecifyManually2"))
        AddTooltip(RadButtGALDAVIA, FmtStr("STR_TOOLTIP_UseGALDAVIA"))
        AddTooltip(GoButton, FmtStr("STR_TOOLTIP_RunProgram"))
        AddTooltip(CancelButton, FmtStr("STR_TOOLTIP_ExitProgram"))
        AddTooltip(buttonEPW, FmtStr("STR_TOOLTIP_LocateEPW"))
        AddTooltip(buttonGALDAVIA, FmtStr("STR_TOOLTIP_LocateGALDAVIA"))
    End Sub

    ''' <summary>
    ''' A new ToolTip is created for each control. ShowAlways lets it appear even when the form is
    ''' not active.
    ''' </summary>
    Private Sub AddTooltip(ctrl As Control, caption As String)
        Dim t As ToolTip = New ToolTip()
        t.ShowAlways = True
        t.SetToolTip(ctrl, caption)
    End Sub

    Private Sub cbTas3D_CheckedChanged(sender As Object, e As EventArgs) Handles cbTas3D.CheckedChanged
        ' At least one output must stay selected, so clearing the last one turns the other back
        ' on. Setting Checked raises the other handler, which also calls UpdateEnabled.
        If Not cbTas3D.Checked AndAlso Not cbTBD.Checked Then
            cbTBD.Checked = True
        End If
        UpdateEnabled()
    End Sub

    Private Sub cbTBD_CheckedChanged(sender As Object, e As EventArgs) Handles cbTBD.CheckedChanged
        ' This mirrors cbTas3D_CheckedChanged, so the two checkboxes are never both cleared.
        If Not cbTas3D.Checked AndAlso Not cbTBD.Checked Then
            cbTas3D.Checked = True
        End If
        UpdateEnabled()
    End Sub

    Private Sub UpdateEnabled()
        Dim tbdCreate As Boolean = cbTBD.Checked
        Dim tasCreate As Boolean = cbTas3D.Checked
        ' The weather and import option groups depend only on TBD creation. The shading group is
        ' enabled only for a TBD without a Tas3D.
        GroupBox1.Enabled = tbdCreate
        GroupBox2.Enabled = tbdCreate
        GroupBox3.Enabled = tbdCreate AndAlso Not tasCreate
    End Sub
End Class
