' Drives the tool's form through Harness on the TBD that MakeTbd builds, where Office is the first
' row and Corridor the second, and checks the import into the grid, what Apply writes back, the
' details message, copy and paste, and the CSV export. The grid indexer takes column first and row
' second, so f.dgvMain(4, 1) is column 4 of the Corridor row.
Imports LightingControlTool

Public Class PluginJobTests
    ''' <summary>
    ''' xUnit makes a new instance for each test, so each test gets its own temporary TBD path.
    ''' </summary>
    Private ReadOnly path As String = IO.Path.Combine(IO.Path.GetTempPath(), "lct_" & Guid.NewGuid().ToString("N") & ".tbd")

    <Fact>
    Public Sub ImportAllICs_FillsOneRowPerInternalCondition()
        Dim doc = MakeTbd(path)
        Dim rows As New List(Of String)
        ' For Office, columns 3, 4, 9 and 10 hold 100, 500, 12 and 3. These are the numbers in its
        ' mlclg string and in the Details text: illuminance at minimum gain, target illuminance,
        ' maximum gain and minimum gain.
        RunPlugin(doc, Sub(f) rows.AddRange(f.dgvMain.Rows.Cast(Of DataGridViewRow)().Select(
            Function(r) String.Join("|", r.Cells(0).Value, r.Cells(1).Value, r.Cells(2).Value, r.Cells(3).Value, r.Cells(4).Value, r.Cells(9).Value, r.Cells(10).Value))))
        Assert.Equal({"Office|Manual control|Gain method|100|500|12|3", "Corridor|No control|Gain method|0|200|8|8"}, rows.ToArray())
    End Sub

    <Fact>
    Public Sub NoInternalConditions_SaysSoAndReturnsToTheHost()
        Dim doc As New TBD.TBDDocument()
        doc.create(path)
        Dim msgs As New List(Of String)
        Dim ticksUp As Integer = 0
        ' the message is answered; a window still up a second later has stayed (enabled here, so that it can be closed)
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick,
            Sub()
                For Each m As Form In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.GetType().Name.Contains("MessageBox")).ToList()
                    msgs.Add(CStr(m.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(m)))
                    m.Close()
                Next
                Dim main As frmMain = Application.OpenForms.OfType(Of frmMain)().FirstOrDefault()
                If main Is Nothing OrElse Not main.Visible Then Return
                ticksUp += 1
                If ticksUp = 10 Then main.Enabled = True : main.Close()
            End Sub
        timer.Start()
        Dim app As New LCTApp()
        app.SetPointer(doc)
        app.RunLightingControlTool()
        timer.Stop()
        Assert.Equal({"The building has no internal conditions."}, msgs.ToArray())
        ' Fewer than ten ticks means the form closed by itself, or never showed, without the timer
        ' closing it.
        Assert.True(ticksUp < 10)
    End Sub

    <Fact>
    Public Sub Apply_WritesEditedSettingsAsFunctionStrings()
        Dim doc = MakeTbd(path)
        Dim msgs = RunPlugin(doc, Sub(f)
                                      f.dgvMain.Rows(1).Cells(1).Value = "Photocell control"
                                      f.dgvMain.Rows(1).Cells(3).Value = "50"
                                      f.btnApply.PerformClick()
                                  End Sub)
        ' Saving, closing and reopening makes the profiles come back from the file, not from the
        ' open document.
        doc.save()
        doc.close()
        doc.open(path)
        Dim corridor = doc.Building.GetICByName("Corridor").GetInternalGain().GetProfile(9)
        Assert.Equal(TBD.ProfileTypes.HourlyChangeToKeepValue, corridor.type)
        ' Compared with plclg,0,0,200,8,8,0 in the host test, only the third field changes, to the
        ' 50 typed into column 3.
        Assert.Equal("plclg,0,50,200,8,8,0", corridor.function)
        Assert.Equal("mlclg,0,100,500,12,3,25", doc.Building.GetICByName("Office").GetInternalGain().GetProfile(9).function)
        Assert.Contains(msgs, Function(m) m.Contains("The internal conditions were updated."))
    End Sub

    <Fact>
    Public Sub Details_DescribesTheRowsSettings()
        Dim doc = MakeTbd(path)
        ' OnCellContentClick is protected, so reflection raises a content click on column 18 of
        ' the Office row, and that click produces the details message.
        Dim msgs = RunPlugin(doc, Sub(f) GetType(DataGridView) _
            .GetMethod("OnCellContentClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance) _
            .Invoke(f.dgvMain, {New DataGridViewCellEventArgs(18, 0)}))
        Assert.Contains(msgs, Function(m) m.Contains("Manual control, gain method: target illuminance 500 lux, minimum gain 3 W/m² at 100 lux, maximum gain 12 W/m².") AndAlso m.Contains("Mnemonic: mlclg"))
    End Sub

    <Fact>
    Public Sub CopyPaste_CopiesCellsIntoOtherRows()
        Dim doc = MakeTbd(path)
        Dim target As String = Nothing
        RunPlugin(doc, Sub(f)
                           ' The current cell and the selection are both set before each command,
                           ' which moves Office's 500 onto the Corridor row's 200.
                           f.dgvMain.CurrentCell = f.dgvMain(4, 0)
                           f.dgvMain.ClearSelection()
                           f.dgvMain(4, 0).Selected = True
                           f.CopyItem.PerformClick()
                           f.dgvMain.ClearSelection()
                           f.dgvMain.CurrentCell = f.dgvMain(4, 1)
                           f.dgvMain(4, 1).Selected = True
                           f.PasteItem.PerformClick()
                           target = CStr(f.dgvMain(4, 1).Value)
                       End Sub)
        Assert.Equal("500", target)
    End Sub

    <Fact>
    Public Sub CsvExport_WritesHeaderAndOneLinePerRow()
        Dim doc = MakeTbd(path)
        Dim csv = IO.Path.ChangeExtension(path, ".csv")
        ' With the third argument, the harness puts the csv path into the save dialog when it
        ' closes it.
        RunPlugin(doc, Sub(f) f.btnExcelOutput.PerformClick(), csv)
        ' The split keeps blank parts, so exactly three parts means a header, two rows and no line
        ' break after the last row.
        Dim lines = IO.File.ReadAllText(csv).Split({vbCrLf}, StringSplitOptions.None)
        Dim sep = Globalization.CultureInfo.CurrentCulture.TextInfo.ListSeparator
        Assert.Equal(3, lines.Length)
        Assert.StartsWith("Internal condition" & sep & "Control type" & sep, lines(0))
        Assert.StartsWith("Corridor" & sep & "No control" & sep & "Gain method" & sep & "0" & sep & "200" & sep, lines(2))
    End Sub
End Class
