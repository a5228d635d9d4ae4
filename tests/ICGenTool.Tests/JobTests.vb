' Drives each plug-in job end to end. Every test builds a TBD with MakeTbd, opens it, and hands
' RunPlugin a callback that reacts to the form it is given: it answers the import and day-type
' dialogs, edits the frmMain grid, clicks buttons, and closes the main form once the expected text
' shows up in Messages. The callback is handed forms again and again, so flags such as clicked,
' finished and stage make each step happen once and in order. After RunPlugin returns, the tests
' read the document, often after saving and reopening it, or the files written, and check gains,
' thermostats, schedules and units. Two tests change the units registry values and remove them in
' Finally.
Imports ICGenTool

''' <summary>Each job once, from the plug-in's start on a TBD made with the stand-in's API.</summary>
Public Class JobTests

    <Fact>
    Public Sub Import_OneICPerZone_FillsRowsFromTheDayTypesIC_AndTurnsSchedulesIntoProfiles()
        Dim doc = Open(MakeTbd("import"))
        ' rows stays Nothing until the grid is first read, and that same check stops later calls
        ' from reading it again.
        Dim rows As List(Of ZoneIC) = Nothing
        Dim gain As frmHrlyProf = Nothing, thermo As frmHrlyProf = Nothing
        RunPlugin(doc, "",
            Sub(f)
                If TypeOf f Is frmImport Then AnswerImport(CType(f, frmImport), 0, False, False)
                Dim m = TryCast(f, frmMain)
                ' The main form is read only once it is enabled and its grid is bound, so the
                ' imported rows are there.
                If m IsNot Nothing AndAlso m.Enabled AndAlso m.dgvZones.DataSource IsNot Nothing AndAlso rows Is Nothing Then
                    rows = ZoneRows(m)
                    ' The gain and thermostat editors are taken before closing, so their profiles
                    ' can still be checked after RunPlugin returns.
                    gain = ProfForm(m, "myGainProfForm")
                    thermo = ProfForm(m, "myThermoProfForm")
                    m.Close()
                End If
            End Sub)

        Assert.Equal({"Office", "Store"}, rows.Select(Function(r) r.ZoneName))
        Dim office = rows(0)
        ' (7.5 + 5.5) / 130 per m² over 100 m², split 7.5 : 5.5 of 130 W
        Assert.Equal(10, CDbl(office.NumPeople), 3)
        Assert.Equal(75, CDbl(office.SensibleGainPerOccupant), 3)
        Assert.Equal(55, CDbl(office.LatentGainPerOccupant), 3)
        ' the schedule became a gain profile, and the scheduled occupancy found it
        Assert.Equal("Office hours", office.OccProfile)
        ' ProfFromGUID gives the profile's values by hour: on at 7 and 18, off at 6 and 19, so the
        ' imported schedule covers hours 7 through 18.
        Dim occ = gain.ProfFromGUID(office.OccGUID)
        Assert.Equal(1.0F, occ(7)) : Assert.Equal(1.0F, occ(18)) : Assert.Equal(0F, occ(6)) : Assert.Equal(0F, occ(19))
        ' heating 21 from 7 to 19, else off; cooling 150 = none
        Assert.Equal("21, 7 to 19", office.ThermLLProfile)
        Assert.True(thermo.IsUsedName("21, 7 to 19"))
        ' A cooling set point of 150 becomes the no-cooling label rather than a profile.
        Assert.Equal(FmtStr("LBL_NoCooling"), office.ThermULProfile)
        ' a zone without an IC on that day keeps the defaults
        Assert.Equal("0", rows(1).NumPeople)
    End Sub

    <Fact>
    Public Sub InIPUnits_TheGridIsHeadedInIP_AndTypedGainsAndPollutantsAreWrittenInSI()
        ' CreateSubKey opens the key if it already exists; System set to 1 selects IP units for
        ' both passes.
        Dim key = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\CYDAFEN\TasManager\Units")
        key.SetValue("System", 1)
        Dim shown As String = Nothing
        Dim written As New List(Of Double)
        ' factor × value is the figure written for a gain; rounding to two places keeps
        ' single-precision noise out of the comparison.
        Dim figure = Function(p As TBD.profile) Math.Round(CDbl(p.factor * p.value), 2)
        Try
            ' Each pollutant type runs the whole job on a fresh TBD and adds four figures to
            ' written, so the by-volume figures come first in the expected array.
            For Each pollutantType In {1, 0}                ' by volume, by mass
                key.SetValue("PollutantType", pollutantType)
                Dim doc = Open(MakeTbd("ip"))
                ' clicked makes the edits and the Generate click happen once; finished stops a
                ' second Close after the success message.
                Dim clicked As Boolean = False, finished As Boolean = False
                RunPlugin(doc, "",
                    Sub(f)
                        If TypeOf f Is frmImport Then AnswerImport(CType(f, frmImport), 0, False, False)
                        If TypeOf f Is frmDayTypes Then
                            CType(f, frmDayTypes).lstDays.SetItemChecked(0, True)
                            CType(f, frmDayTypes).btnOK.PerformClick()
                        End If
                        Dim m = TryCast(f, frmMain)
                        If m Is Nothing OrElse Not m.Enabled OrElse m.dgvZones.DataSource Is Nothing Then Return
                        If Not clicked Then
                            clicked = True
                            ' One joined string lets a single assertion cover the headers and the
                            ' first row's imported values; only the first pass writes it.
                            shown = String.Join("|", m.Area.HeaderText, m.dgvZones(m.Area.Index, 0).Value, m.dgvZones(m.ThermLLProfile.Index, 0).Value, m.EquipmentSensibleGainArea.HeaderText, m.EquipmentLatentGainArea.HeaderText)
                            ' 1 of equipment gain and pollutant per area in the office; 1 pollutant per person for 50 people on the store's 50 m²
                            For Each col In {m.EquipmentSensibleGainArea, m.EquipmentLatentGainArea, m.PollutantPerArea}
                                m.dgvZones(col.Index, 0).Value = "1"
                            Next
                            ' 50 people on 50 m² make the per-person and per-m² figures equal, so
                            ' the store's pollutant reads as one converted ft³/h, 28.32 l/h, when
                            ' measured by volume.
                            m.dgvZones(m.NumPeopleDataGridViewTextBoxColumn.Index, 1).Value = "50"
                            m.dgvZones(m.PollutantPerPerson.Index, 1).Value = "1"
                            m.checkBoxSimpleSchedules.Checked = True
                            ClickLater(m.btnGen)
                        ElseIf Messages.Contains(FmtStr("STR_NewICsCreated")) AndAlso Not finished Then
                            finished = True
                            m.Close()
                        End If
                    End Sub)
                ' The office's generated IC is at index 1 because index 0 holds the IC already in
                ' the TBD, while the store had none. The expected values show that profiles 12 and
                ' 13 carry the equipment gains and profile 18 the pollutant.
                Dim office = Zone(doc, "Office").GetIC(1).GetInternalGain()
                written.AddRange({figure(office.GetProfile(12)), figure(office.GetProfile(13)), figure(office.GetProfile(18)), figure(Zone(doc, "Store").GetIC(0).GetInternalGain().GetProfile(18))})
            Next
        Finally
            ' Removing the values returns later tests to the default units and pollutant type,
            ' even if a step above threw.
            key.DeleteValue("System")
            key.DeleteValue("PollutantType")
        End Try
        ' 100 m² and 21 °C from 7 to 19, in the user's IP units
        Assert.Equal("Area (ft²)|1076.39|69.8, 7 to 19|Equipment Sensible Gain (W/ft²)|Equipment Latent Gain (W/ft²)", shown)
        ' 1 W/ft² = 10.76 W/m²; 1 ft³/h/ft² = 28.3168 l/h / 0.092903 m² = 304.8 l/h/m², 1 ft³/h = 28.32 l/h;
        ' 1 lb/h/ft² = 453.592 g/h / 0.092903 m² = 4882.43 g/h/m², 1 lb/h = 453.59 g/h
        Assert.Equal({10.76, 10.76, 304.8, 28.32, 10.76, 10.76, 4882.43, 453.59}, written)
    End Sub

    <Fact>
    Public Sub Generate_WritesICGainsThermostatAndSchedules_AssignsThemAndReplacesTheOldIC()
        ' file is kept so the saved document can be reopened from disk.
        Dim file = MakeTbd("generate")
        Dim doc = Open(file)
        Dim clicked As Boolean = False, finished As Boolean = False
        RunPlugin(doc, "",
            Sub(f)
                If TypeOf f Is frmImport Then AnswerImport(CType(f, frmImport), -1, False, False)
                If TypeOf f Is frmDayTypes Then
                    Dim d = CType(f, frmDayTypes)
                    d.lstDays.SetItemChecked(0, True)
                    d.btnOK.PerformClick()
                End If
                Dim m = TryCast(f, frmMain)
                If m Is Nothing OrElse Not m.Enabled OrElse m.dgvZones.DataSource Is Nothing Then Return
                If Not clicked Then
                    clicked = True
                    ' edit the grid: 10 people in the office, skip the store
                    m.dgvZones(m.NumPeopleDataGridViewTextBoxColumn.Index, 0).Value = "10"
                    ' Ticking Ignore on row 1 leaves the store without an IC, as checked below.
                    m.dgvZones(m.Ignore.Index, 1).Value = True
                    ' With replace on, the office's old IC is removed, so the new one is at index
                    ' 0 and index 1 is empty.
                    m.checkReplaceExisting.Checked = True
                    m.checkBoxSimpleSchedules.Checked = True
                    ClickLater(m.btnGen)
                ElseIf Messages.Contains(FmtStr("STR_NewICsCreated")) AndAlso Not finished Then
                    finished = True
                    m.Close()
                End If
            End Sub)
        ' Saving and reopening checks what reached the file, not just the open document.
        Assert.True(doc.save())

        Dim back = Open(file)
        Dim office = Zone(back, "Office")
        Assert.Null(office.GetIC(1))
        Dim ic = office.GetIC(0)
        Assert.Equal("Office - Weekday", ic.name)
        Assert.Equal("Weekday", ic.GetDayType(0).name)
        Assert.Null(Zone(back, "Store").GetIC(0))
        ' occupant sensible: 10 × 75 / 100 m² on the "9 to 5" profile, as value, setback and schedule
        Dim occ = ic.GetInternalGain().GetProfile(10)
        Assert.Equal(7.5F, occ.factor)
        Assert.Equal(1.0F, occ.value)
        Assert.Equal(0F, occ.setbackValue)
        Assert.Equal("9 to 17", occ.schedule.name)
        Assert.Equal(1.0F, occ.schedule.values(10)) : Assert.Equal(0F, occ.schedule.values(18))
        ' personGain is the per-person total, 75 sensible + 55 latent = 130 W.
        Assert.Equal(130.0F, ic.GetInternalGain().personGain)
        ' thermostat: the flat example profiles become plain values
        Assert.Equal(20.0F, ic.GetThermostat().GetProfile(2).value)
        Assert.Equal(24.0F, ic.GetThermostat().GetProfile(1).value)
        ' the schedule is in the building once
        Dim names As New List(Of String)
        Dim i As Integer = 0
        ' GetSchedule returns Nothing past the last index, which ends the walk over the building's
        ' schedules.
        While back.Building.GetSchedule(i) IsNot Nothing
            names.Add(back.Building.GetSchedule(i).name) : i += 1
        End While
        ' Exactly one "9 to 17" means generating reused that schedule instead of adding another.
        Assert.Equal(1, names.Where(Function(n) n = "9 to 17").Count())
    End Sub

    <Fact>
    Public Sub MultiZoneICs_WriteEachTypedEquipmentLatentGainPerAreaWithItsProfile()
        Dim doc = Open(MakeTbd("mzic"))
        Dim clicked As Boolean = False, finished As Boolean = False
        RunPlugin(doc, "",
            Sub(f)
                If TypeOf f Is frmImport Then AnswerImport(CType(f, frmImport), -1, True, False)
                If TypeOf f Is frmDayTypes Then
                    CType(f, frmDayTypes).lstDays.SetItemChecked(0, True)
                    CType(f, frmDayTypes).btnOK.PerformClick()
                End If
                Dim m = TryCast(f, frmMain)
                If m Is Nothing OrElse Not m.Enabled OrElse m.dgvZones.DataSource Is Nothing Then Return
                If Not clicked Then
                    clicked = True
                    ' btnAddIC gives the grid a second new condition, so two new ICs are expected:
                    ' one named by LBL_NewCondition and one by FMT_NewConditionNum with 1.
                    m.btnAddIC.PerformClick()
                    m.dgvZones(m.EquipmentLatentGainArea.Index, 0).Value = "3"
                    m.dgvZones(m.EquipmentLatentGainArea.Index, 1).Value = "5"
                    ' Only row 1 gets the LBL_8to6 profile; row 0 keeps its default, which is
                    ' written as the "9 to 17" schedule.
                    m.dgvZones(m.EqLatProfile.Index, 1).Value = FmtStr("LBL_8to6")
                    m.checkBoxSimpleSchedules.Checked = True
                    ClickLater(m.btnGen)
                ElseIf Messages.Contains(FmtStr("STR_NewICsCreated")) AndAlso Not finished Then
                    finished = True
                    m.Close()
                End If
            End Sub)
        Dim latent As New List(Of String)
        Dim i As Integer = 1                              ' 0 is the TBD's own office IC
        While doc.Building.GetIC(i) IsNot Nothing
            ' Profile 13 carries the equipment latent gain per area, so factor × value gives back
            ' the typed 3 and 5.
            Dim p = doc.Building.GetIC(i).GetInternalGain().GetProfile(13)
            latent.Add(doc.Building.GetIC(i).name & "|" & p.factor * p.value & "|" & p.schedule.name)
            i += 1
        End While
        Assert.Equal({FmtStr("LBL_NewCondition") & "|3|9 to 17", FmtStr("FMT_NewConditionNum", "1") & "|5|8 to 18"}, latent)
    End Sub

    <Fact>
    Public Sub SectionJ_OffersSectionJProfiles_AndWritesDomesticHotWater()
        Dim key = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\CYDAFEN\TasManager\Units")
        Dim file As String = Nothing
        ' The flag starts True, so the assertion fails if the main form never came up.
        Dim humidButtonShown As Boolean = True
        Dim dhw As New List(Of Single), ipPerPerson As Object = Nothing
        Try
            For Each units In {1, 0}                        ' IP, then SI
                key.SetValue("System", units)
                ' Each pass makes a new TBD and overwrites file, so after the loop file names the
                ' SI run's document.
                file = MakeTbd("sectionj")
                Dim doc = Open(file)
                Dim clicked As Boolean = False, finished As Boolean = False
                RunPlugin(doc, "",
                    Sub(f)
                        If TypeOf f Is frmImport Then AnswerImport(CType(f, frmImport), -1, False, True)
                        If TypeOf f Is frmDayTypes Then
                            Dim d = CType(f, frmDayTypes)
                            d.lstDays.SetItemChecked(0, True)
                            d.btnOK.PerformClick()
                        End If
                        Dim m = TryCast(f, frmMain)
                        If m Is Nothing OrElse Not m.Enabled OrElse m.dgvZones.DataSource Is Nothing Then Return
                        If Not clicked Then
                            clicked = True
                            humidButtonShown = m.btn_HumidProf.Visible
                            ' 0.01 persons/ft² in IP is close to the 0.1 persons/m² used in SI:
                            ' 0.01 / 0.092903 ≈ 0.108.
                            m.dgvZones(m.PersonsPerArea.Index, 0).Value = If(units = 1, "0.01", "0.1")
                            m.dgvZones(m.OccProfile.Index, 0).Value = "Section J Occupancy"
                            m.dgvZones(m.DHWPerArea.Index, 0).Value = If(units = 1, "1", "2")
                            ' The per-person figure the grid derives is kept from the IP pass
                            ' only; the SI pass leaves ipPerPerson unchanged.
                            ipPerPerson = If(units = 1, m.dgvZones(m.DHWPerPerson.Index, 0).Value, ipPerPerson)
                            m.dgvZones(m.Ignore.Index, 1).Value = True
                            ClickLater(m.btnGen)
                        ElseIf Messages.Contains(FmtStr("STR_NewICsCreated")) AndAlso Not finished Then
                            finished = True
                            m.Close()
                        End If
                    End Sub)
                doc.save()
                ' Index 1 of the reopened office is the generated IC, since index 0 is the TBD's
                ' own.
                dhw.Add(Zone(Open(file), "Office").GetIC(1).GetInternalGain().domesticHotWater)
            Next
        Finally
            key.DeleteValue("System")
        End Try

        Assert.False(humidButtonShown)
        ' 1 gal/day/ft² = 3.78541 l / 0.092903 m² = 40.7458 l/day/m², at 0.01 persons/ft² 100 gal/day/person
        Assert.Equal({40.7458F, 2.0F}, dhw.Select(Function(v) CSng(Math.Round(v, 4))))
        Assert.Equal("100", ipPerPerson)
        ' This reads the SI run's file, so the occupant figures below are in SI.
        Dim ic = Zone(Open(file), "Office").GetIC(1)
        Dim occ = ic.GetInternalGain().GetProfile(10)
        Assert.Equal(7.5F, occ.factor, 3)               ' 0.1 persons/m² × 75 W
        Assert.Equal(2, CInt(occ.type))                 ' hourly values from the Section J profile
        Assert.Equal(0.7F, occ.hourlyValues(10))
        Assert.Equal(0.1F, occ.hourlyValues(8))
    End Sub

    <Fact>
    Public Sub ProfileDatabase_SavedFromTheEditor_IsReadBackOnTheNextRun()
        Dim file = MakeTbd("profiledb")
        Dim dbFile = Path.Combine(Dir, "profiles.txt")
        ' A file left by an earlier run is deleted, so the assertions read only what this save
        ' writes.
        If IO.File.Exists(dbFile) Then IO.File.Delete(dbFile)
        ' stage moves 0 open the editor, 1 add and save, 2 answer the save dialog and wait for
        ' success, 3 done; each step runs once.
        Dim stage As Integer = 0
        RunPlugin(Open(file), "",
            Sub(f)
                If TypeOf f Is frmImport Then AnswerImport(CType(f, frmImport), -1, False, False)
                Dim m = TryCast(f, frmMain)
                If m IsNot Nothing AndAlso stage = 0 AndAlso m.Enabled AndAlso m.dgvZones.DataSource IsNot Nothing Then
                    stage = 1
                    m.btnHrlyProf.PerformClick()
                End If
                Dim p = TryCast(f, frmHrlyProf)
                If p IsNot Nothing AndAlso stage = 1 Then
                    stage = 2
                    p.btnAdd.PerformClick()
                    ClickLater(p.btnSave)
                ElseIf p IsNot Nothing AndAlso stage = 2 AndAlso Messages.Contains(FmtStr("STR_DBSaveSuccess")) Then
                    stage = 3
                    p.btnClose.PerformClick()
                    modMisc.theMainForm.Close()
                End If
                ' While stage is 2, any form that is neither the editor nor the main form is
                ' treated as the save dialog and given dbFile.
                If stage = 2 AndAlso Not TypeOf f Is frmHrlyProf AndAlso Not TypeOf f Is frmMain Then
                    AnswerFileDialog(Application.OpenForms.OfType(Of frmHrlyProf).First().dlgSave, dbFile)
                End If
            End Sub)
        Dim text = IO.File.ReadAllText(dbFile)
        Assert.Contains("START_DATA", text)
        Assert.Contains("New Profile 1;" & vbCrLf & "Gain;", text)
        ' The saved file holds the new gain profile but no entry named by LBL_Constant.
        Assert.DoesNotContain(FmtStr("LBL_Constant") & ";", text)

        ' the next run is handed the database as the profiles path
        Dim gain As frmHrlyProf = Nothing
        RunPlugin(Open(file), dbFile,
            Sub(f)
                If TypeOf f Is frmImport Then AnswerImport(CType(f, frmImport), -1, False, False)
                Dim m = TryCast(f, frmMain)
                ' STR_DBImportSuccess in Messages shows the database was read before the gain
                ' editor is taken.
                If m IsNot Nothing AndAlso gain Is Nothing AndAlso Messages.Contains(FmtStr("STR_DBImportSuccess")) Then
                    gain = ProfForm(m, "myGainProfForm")
                    m.Close()
                End If
            End Sub)
        Assert.True(gain.IsUsedName("New Profile 1"))
        ' The added profile was saved with its hours at zero, hour 12 among them.
        Assert.Equal(0F, gain.ProfFromGUID(gain.GUIDFromName("New Profile 1"))(12))
    End Sub

    <Fact>
    Public Sub HourlyProfiles_TypedAndPastedInTheEditor_AreWrittenByGenerate()
        Dim file = MakeTbd("hourly")
        Dim doc = Open(file)
        ' typed starts True and stays False once BeginEdit refuses, so later hours skip writing to
        ' an editing control that isn't there.
        Dim stage As Integer = 0, typed As Boolean = True
        RunPlugin(doc, "",
            Sub(f)
                If TypeOf f Is frmImport Then AnswerImport(CType(f, frmImport), -1, False, False)
                If TypeOf f Is frmDayTypes Then
                    Dim d = CType(f, frmDayTypes)
                    d.lstDays.SetItemChecked(0, True)
                    d.btnOK.PerformClick()
                End If
                ' The main form comes from modMisc.theMainForm because at stage 1 f is the editor,
                ' yet the zone grid is still edited in that step.
                Dim m = modMisc.theMainForm
                Dim p = TryCast(f, frmHrlyProf)
                If stage = 0 AndAlso TypeOf f Is frmMain AndAlso m.Enabled AndAlso m.dgvZones.DataSource IsNot Nothing Then
                    stage = 1
                    m.btnHrlyProf.PerformClick()
                ElseIf stage = 1 AndAlso p IsNot Nothing Then
                    stage = 2
                    p.btnAdd.PerformClick()
                    p.btnAdd.PerformClick()
                    Dim grid = p.DataGridView1
                    ' row finds a profile's grid row by the name in its first cell.
                    Dim row = Function(name As String) grid.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells(0).Value) = name).Index
                    ' typed: 1 from 9 to 17 in "New Profile 1"
                    For h = 9 To 16
                        ' Hour columns are found by their names, ValHr0 to ValHr23.
                        grid.CurrentCell = grid(grid.Columns("ValHr" & h & "DataGridViewTextBoxColumn").Index, row("New Profile 1"))
                        typed = typed AndAlso grid.BeginEdit(True)
                        If typed Then grid.EditingControl.Text = "1"
                        grid.EndEdit()
                    Next
                    ' pasted: a row of 24 values over "New Profile 2", from its first hour
                    grid.CurrentCell = grid(grid.Columns("ValHr0DataGridViewTextBoxColumn").Index, row("New Profile 2"))
                    ' The values cycle 0, 0.25, 0.5, 0.75 by hour mod 4. They are formatted in the
                    ' current culture so the paste reads them back with the same decimal
                    ' separator, and the trailing line break ends the single row.
                    Clipboard.SetText(String.Join(vbTab, Enumerable.Range(0, 24).Select(Function(h) ((h Mod 4) * 0.25).ToString(Globalization.CultureInfo.CurrentCulture))) & vbCrLf)
                    p.PasteItem.PerformClick()
                    p.btnClose.PerformClick()
                    m.dgvZones(m.PersonsPerArea.Index, 0).Value = "0.1"
                    m.dgvZones(m.OccProfile.Index, 0).Value = "New Profile 1"
                    m.dgvZones(m.PersonsPerArea.Index, 1).Value = "0.1"
                    m.dgvZones(m.OccProfile.Index, 1).Value = "New Profile 2"
                    ClickLater(m.btnGen)
                ElseIf stage = 2 AndAlso Messages.Contains(FmtStr("STR_NewICsCreated")) Then
                    stage = 3
                    m.Close()
                End If
            End Sub)
        doc.save()

        Assert.True(typed, "the hour cells take no typing")
        Dim back = Open(file)
        Dim office = Zone(back, "Office").GetIC(1).GetInternalGain().GetProfile(10)
        Assert.Equal(2, CInt(office.type))
        ' hourlyValues is offset by one from the grid hours: typed hours 9 to 16 appear at 10 to
        ' 17, so 9 and 18 stay 0.
        Assert.Equal({0F, 1.0F, 1.0F, 0F}, {office.hourlyValues(9), office.hourlyValues(10), office.hourlyValues(17), office.hourlyValues(18)})
        Dim store = Zone(back, "Store").GetIC(0).GetInternalGain().GetProfile(10)
        Assert.Equal(2, CInt(store.type))
        ' The same offset holds for the pasted row, so grid hour h is compared with hourlyValues(h
        ' + 1).
        Assert.Equal(Enumerable.Range(0, 24).Select(Function(h) CSng((h Mod 4) * 0.25)), Enumerable.Range(1, 24).Select(Function(i) store.hourlyValues(i)))
    End Sub

    <Fact>
    Public Sub CsvExport_WritesTheVisibleColumnsOfEveryRow()
        Dim file = MakeTbd("csv")
        Dim csv = Path.Combine(Dir, "grid.csv")
        If IO.File.Exists(csv) Then IO.File.Delete(csv)
        ' stage moves from the export click, to answering the save dialog, to closing once the
        ' main form is seen again.
        Dim stage As Integer = 0
        RunPlugin(Open(file), "",
            Sub(f)
                If TypeOf f Is frmImport Then AnswerImport(CType(f, frmImport), 0, False, False)
                Dim m = TryCast(modMisc.theMainForm, frmMain)
                If TypeOf f Is frmMain AndAlso stage = 0 AndAlso m.Enabled AndAlso m.dgvZones.DataSource IsNot Nothing Then
                    stage = 1
                    ClickLater(m.btnExcelOutput)
                ElseIf stage = 1 AndAlso IsFileDialogOf(f, m.dlgCSVOutput) Then
                    stage = 2
                    AnswerFileDialog(m.dlgCSVOutput, csv)
                ElseIf stage = 2 AndAlso TypeOf f Is frmMain Then
                    stage = 3
                    m.Close()
                End If
            End Sub)
        Dim lines = IO.File.ReadAllLines(csv)
        Dim sep = Globalization.CultureInfo.CurrentCulture.TextInfo.ListSeparator
        ' One header line plus one line per zone, Office and Store.
        Assert.Equal(3, lines.Length)
        Assert.StartsWith(FmtStr("LBL_Zone") & sep & FmtStr("LBL_AreaM2") & sep, lines(0))
        ' The area is written with two decimals.
        Assert.StartsWith("Office" & sep & "100.00" & sep, lines(1))
        Assert.Contains(sep & "Office hours" & sep, lines(1))
        Assert.StartsWith("Store" & sep, lines(2))
    End Sub
End Class
