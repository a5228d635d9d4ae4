' Checks the rules the jobs depend on, one at a time. ImportFromDB reads a hand-written profile
' database into frmHrlyProf editors of different kinds. clsHourlyProfile is checked for clamping,
' sameness under unit conversion and simple-schedule naming. Two frmMain grid behaviours are
' driven through RunPlugin. Editors are built inside OnUi, and the units registry value and
' noConvert are restored in Finally.
Imports ICGenTool

''' <summary>The rules the jobs rest on: the profile database reader, hourly profile limits and shapes, grid greying.</summary>
Public Class RuleTests

    <Fact>
    Public Sub ProfileDatabase_ReadsOnlyTheFormsKind_AndOverwritesAProfileOfTheSameName()
        IO.Directory.CreateDirectory(Dir)
        Dim db = Path.Combine(Dir, "rules.txt")
        ' Records sit between START_DATA and END_DATA, separated by **, each being a name, a kind
        ' and 24 semicolon-ended values; Shop is written with decimal commas.
        IO.File.WriteAllText(db, "// comment" & vbCrLf & "START_DATA" & vbCrLf &
            "**" & vbCrLf & "Shop;" & vbCrLf & "Gain;" & vbCrLf & String.Concat(Enumerable.Repeat("0,5;", 24)) & vbCrLf &
            "**" & vbCrLf & FmtStr("LBL_9to5") & ";" & vbCrLf & "Gain;" & vbCrLf & String.Concat(Enumerable.Repeat("0.25;", 24)) & vbCrLf &
            "**" & vbCrLf & "Hot;" & vbCrLf & "Thermostat;" & vbCrLf & String.Concat(Enumerable.Repeat("30;", 24)) & vbCrLf &
            "**" & vbCrLf & "END_DATA")
        OnUi(Sub()
                 Dim gain As New frmHrlyProf(HrlyProfType.GainProf, Nothing)
                 Dim humid As New frmHrlyProf(HrlyProfType.HumidPrf, Nothing)
                 ' Three records add one profile: Shop is new, the LBL_9to5 record replaces the
                 ' profile already of that name, and a gain editor skips the Thermostat record.
                 Dim countBefore = gain.profileList.Count
                 Assert.True(ImportFromDB(db, gain))
                 Assert.Equal(countBefore + 1, gain.profileList.Count)
                 Assert.False(gain.IsUsedName("Hot"))
                 Assert.Equal(0.5F, gain.ProfFromGUID(gain.GUIDFromName("Shop"))(3))          ' decimal comma read as a point
                 Assert.Equal(0.25F, gain.ProfFromGUID(gain.GUIDFromName(FmtStr("LBL_9to5")))(3))
                 Assert.False(ImportFromDB(db, humid))                                       ' no humidistat profiles in it
                 Assert.False(ImportFromDB(Path.Combine(Dir, "missing.txt"), gain))
             End Sub)
    End Sub

    <Fact>
    Public Sub HourlyProfile_ClampsByKind_AndNamesItsOnPeriod()
        ' HPType 2 keeps values within -50 to 150 and HPType 3 within 0 to 100, as the
        ' out-of-range assignments below show.
        Dim therm As New clsHourlyProfile With {.HPType = 2}
        therm(0) = 200 : therm(1) = -80
        Assert.Equal(150.0F, therm(0)) : Assert.Equal(-50.0F, therm(1))
        Dim frac As New clsHourlyProfile With {.HPType = 3}
        frac(0) = 120 : frac(1) = -1
        Assert.Equal(100.0F, frac(0)) : Assert.Equal(0F, frac(1))

        ' shown in °F: a thermostat profile typed as another one shows is the same as it
        Dim units = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\CYDAFEN\TasManager\Units")
        ' noConvert is saved and restored, so the conversion switched on here stays inside this
        ' block.
        Dim keepConvert = noConvert
        units.SetValue("System", 1) : noConvert = False
        Try
            Dim copy As New clsHourlyProfile With {.HPType = 2}
            ' Copying each hour through the indexer with conversion on must leave a profile that
            ' is the same as the original.
            For h As Short = 0 To 23 : copy(h) = therm(h) : Next
            Assert.True(copy.IsTheSameAs(therm))
        Finally
            units.DeleteValue("System") : noConvert = keepConvert
        End Try

        Dim gain As New clsHourlyProfile With {.HPType = 1}
        For h As Short = 8 To 17 : gain(h) = 1 : Next
        Assert.True(gain.IsSimple())
        ' Hours 8 to 17 set to 1 name the on period 8 to 18, the end being the first off hour.
        Assert.Equal(FmtStr("FMT_ScheduleStartToEnd", "8", "18"), gain.GenerateScheduleName(False))
        gain(12) = 0.5F
        Assert.False(gain.IsSimple())                 ' a third level
    End Sub

    <Fact>
    Public Sub Grid_TickingSkipGreysTheRow()
        Dim doc = Open(MakeTbd("greying"))
        Dim grey As Color = Color.Empty
        RunPlugin(doc, "",
            Sub(f)
                If TypeOf f Is frmImport Then AnswerImport(CType(f, frmImport), -1, False, False)
                Dim m = TryCast(f, frmMain)
                If m IsNot Nothing AndAlso m.Enabled AndAlso m.dgvZones.DataSource IsNot Nothing AndAlso grey.IsEmpty Then
                    ' Ticking Ignore on row 0 should grey that row, checked on its occupancy
                    ' profile cell; grey.IsEmpty makes this run once.
                    m.dgvZones(m.Ignore.Index, 0).Value = True
                    grey = m.dgvZones(m.OccProfile.Index, 0).Style.BackColor
                    m.Close()
                End If
            End Sub)
        Assert.Equal(Color.LightGray, grey)
    End Sub

    <Fact>
    Public Sub Paste_OneRowRunningPastTheLastColumn_FillsWhatFits()
        Dim doc = Open(MakeTbd("pastepast"))
        Dim pasted As Object = Nothing
        RunPlugin(doc, "",
            Sub(f)
                If TypeOf f Is frmImport Then AnswerImport(CType(f, frmImport), -1, False, False)
                Dim m = TryCast(f, frmMain)
                If m IsNot Nothing AndAlso m.Enabled AndAlso m.dgvZones.DataSource IsNot Nothing AndAlso pasted Is Nothing Then
                    m.dgvZones.CurrentCell = m.dgvZones(m.Ignore.Index, 0)
                    ' Two tab-separated values are pasted starting at the Ignore cell; the first
                    ' must land there.
                    Clipboard.SetText("True" & vbTab & "True")
                    m.PasteToolStripMenuItem.PerformClick()
                    pasted = m.dgvZones(m.Ignore.Index, 0).Value
                    m.Close()
                End If
            End Sub)
        Assert.Equal(True, pasted)
    End Sub
End Class
