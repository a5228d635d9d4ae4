' Runs the plug-in's manufacturer-data import wizard end to end against a fresh SQLite database,
' registry values, building and plant document, then checks what reached the plant. Each test
' builds its fixtures with the TestData helpers, points a TPDiApp at the plant with SetPointer,
' and runs LaunchImportWizard under Drive. On each timer tick, the step callback looks at the
' wizard's current page, acts on it and moves on. Message boxes are closed as they appear and
' their text is kept, so the import summary is checked from the messages list.
Imports System.Globalization
Imports EDSL.Controls.Tree
Imports TPDi

''' <summary>The manufacturer-data wizard, from the plug-in's start: database page, units dragged onto the
''' plant's boiler, recovery ventilator and chilled beam, Finish.</summary>
Public Class WizardTests

    <Fact>
    Public Sub Wizard_ImportsDraggedUnitsIntoThePlant()
        Dim dir = NewFolder()
        Dim db = MakeDatabase(Path.Combine(dir, "plant.tpdi"), "tpdi.sql")
        ' The plug-in finds the database through the registry values the installer writes; the
        ' g-function path is left empty.
        WriteInstallerKeys(db, "")
        Dim tbd = MakeBuilding(Path.Combine(dir, "building.tbd"))
        Dim doc = MakePlant(Path.Combine(dir, "plant.tpd"), tbd)
        ' Set one second back because the schedule search below compares write times with >=, so a
        ' file written in the same second as the test start still counts.
        Dim startedAt = DateTime.Now.AddSeconds(-1)

        Dim messages As New List(Of String)
        Dim app As New TPDiApp()
        ' The wizard is given the in-memory doc, so the import writes into that object, which is
        ' saved and reopened below.
        app.SetPointer(doc)
        Dim finished = False
        Drive(AddressOf app.LaunchImportWizard,
              Function(msgs)
                  Dim frm = OpenForm(Of frmMain)()
                  ' The first ticks come before the form and its wizard control exist; returning
                  ' False waits for the next tick.
                  If frm Is Nothing OrElse Not frm.wzdImport.Created Then Return False
                  ' After Finish, one more tick closes the main form, which ends the modal start;
                  ' returning True stops Drive's timer.
                  If finished Then
                      frm.Close()
                      Return True
                  End If
                  ' One page is handled per tick: after a drag the code falls through to
                  ' PerformNext.
                  Dim page = frm.wzdImport.Pages(frm.wzdImport.PageIndex)
                  If page Is frm.wzdPageBoilers Then
                      ' Selects the database row named HB-25 and drops it on the plant's boiler
                      ' component row.
                      DragOnto(frm.PnlBoilers.tvaDatabase, Function(n) TypeOf n Is BoilerUnitNode AndAlso DirectCast(n, BoilerUnitNode).BoilerName = "HB-25",
                               frm.PnlBoilers.tvaBoilers, Function(n) TypeOf n Is BoilerCompNode)
                  ElseIf page Is frm.wzdPageExchangers Then
                      DragOnto(frm.PnlExchangers1.tvaDatabase, Function(n) TypeOf n Is ExchangerUnitNode AndAlso DirectCast(n, ExchangerUnitNode).ExchangerName = "RV-500",
                               frm.PnlExchangers1.tvaExchangers, Function(n) TypeOf n Is ExchangerCompNode)
                  ElseIf page Is frm.wzdPageChilledBeams Then
                      DragOnto(frm.PnlChilledBeams1.tvaDatabase, Function(n) TypeOf n Is ChilledBeamNode AndAlso DirectCast(n, ChilledBeamNode).Name = "CB-600",
                               frm.PnlChilledBeams1.tvaChilledBeams, Function(n) TypeOf n Is ChilledBeamCompNode)
                  ElseIf page Is frm.wzdFinish Then
                      ' The Finish page returns before PerformNext; the finished flag lets the
                      ' next tick close the form.
                      frm.wzdImport.PerformFinish()
                      finished = True
                      Return False
                  End If
                  frm.wzdImport.PerformNext()
                  Return False
              End Function, messages)

        ' The summary comes from a closed message box; if it is missing, every collected message
        ' is joined into the failure text.
        Dim summary = messages.FirstOrDefault(Function(m) m.StartsWith("Data import complete"))
        Assert.True(summary IsNot Nothing, String.Join(" | ", messages))
        Assert.Contains("1 single boilers imported", summary)
        Assert.Contains("1 recovery ventilators imported", summary)
        Assert.Contains("1 chilled beams imported", summary)

        ' Read back from the saved document.
        doc.Save()
        ' A separate TPDDoc opened from the file shows the values were saved, not just held in
        ' memory.
        Dim back As New TPD.TPDDoc()
        Assert.True(back.Open(Path.Combine(dir, "plant.tpd")))
        Dim room = back.EnergyCentre.GetPlantRoom(1)
        ' Indexes follow MakePlant's add order: boiler 1 in the room; exchanger 1, fans 2 and 3,
        ' zone 4 in the system.
        Dim boiler = CType(room.GetComponent(1), TPD.BoilerPlant)
        Assert.Equal("HB-25", boiler.ProductName)
        Assert.Equal("Acme", boiler.ManufacturerName)
        Assert.Equal(25000.0, boiler.Duty.Value)
        Assert.Equal(12.5, boiler.DesignPressureDrop)
        Assert.Equal(420.0, boiler.Efficiency.Value, 6)
        Assert.True(boiler.Duty.GetModifierCount() >= 1)

        Dim sys = room.GetSystem(1)
        Dim exchanger = CType(sys.GetComponent(1), TPD.Exchanger)
        Assert.Equal("RV-500", exchanger.ProductName)
        Assert.Equal(0.8, exchanger.SensibleEfficiency.Value, 6)
        Assert.Equal(0.65, exchanger.LatentEfficiency.Value, 6)
        Assert.True(exchanger.SensibleEfficiency.GetModifierCount() >= 1)
        ' Both fans run at the largest flow, 140 l/s; the largest power, 90 W, over it is 642.86 Pa, half on each fan.
        For Each fan In {CType(sys.GetComponent(2), TPD.Fan), CType(sys.GetComponent(3), TPD.Fan)}
            Assert.Equal(140.0, fan.DesignFlowRate.Value, 6)
            Assert.Equal(321.43, fan.Pressure, 2)
        Next

        Dim beam = CType(CType(sys.GetComponent(4), TPD.SystemZone).GetZoneComponent(1), TPD.ChilledBeam)
        Assert.Equal("CB-600", beam.ProductName)
        Assert.StartsWith("2No.  2.4m  Cooling: ", beam.Description)
        Assert.Contains("Heating: ", beam.Description)
        Assert.NotEqual(0, beam.Flags And TPD.tpdChilledBeamFlag.tpdChilledBeamHeatingEnabled)

        ' The chilled-beam schedule written beside the temporary files.
        Dim schedule = Directory.GetFiles(Path.GetTempPath(), "*.csv").
            Where(Function(f) File.GetLastWriteTime(f) >= startedAt AndAlso File.ReadAllText(f).Contains("Cooling Group Name")).
            OrderByDescending(Function(f) File.GetLastWriteTime(f)).FirstOrDefault()
        ' The test does not set the schedule's file name, so it is found among the temp CSV files
        ' by content and write time, newest first.
        Assert.NotNull(schedule)
        Dim rows = File.ReadAllLines(schedule)
        ' A header plus one row for the single beam, ending with its cooling and heating groups,
        ' CHW and LTHW from MakePlant.
        Assert.Equal(2, rows.Length)
        Assert.Contains("CB-600", rows(1))
        Assert.EndsWith(", CHW, LTHW", rows(1))
    End Sub

    ''' <summary>An exchanger that already names a recovery ventilator with no parameter rows in the database: the import
    ''' goes on without its efficiencies, and the empty flow-rate and part-load tables are taken off again.</summary>
    <Fact>
    Public Sub Wizard_ImportsAVentilatorWithoutParameterRows()
        Dim dir = NewFolder()
        Dim db = MakeDatabase(Path.Combine(dir, "plant.tpdi"), "tpdi.sql")
        ' With RV_Parameters emptied, RV-500 still exists but has no parameter rows.
        Execute(db, "DELETE FROM RV_Parameters")
        WriteInstallerKeys(db, "")
        Dim doc = MakePlant(Path.Combine(dir, "plant.tpd"), MakeBuilding(Path.Combine(dir, "building.tbd")))
        Dim sys = doc.EnergyCentre.GetPlantRoom(1).GetSystem(1)
        ' The exchanger already names RV-500, so no drag is needed; the step only clicks through
        ' the pages.
        CType(sys.GetComponent(1), TPD.Exchanger).ProductName = "RV-500"

        Dim messages As New List(Of String)
        Dim app As New TPDiApp()
        app.SetPointer(doc)
        Dim finished = False
        Drive(AddressOf app.LaunchImportWizard,
              Function(msgs)
                  Dim frm = OpenForm(Of frmMain)()
                  If frm Is Nothing OrElse Not frm.wzdImport.Created Then Return False
                  If finished Then
                      frm.Close()
                      Return True
                  End If
                  ' Every page other than Finish is passed with PerformNext.
                  If frm.wzdImport.Pages(frm.wzdImport.PageIndex) Is frm.wzdFinish Then
                      frm.wzdImport.PerformFinish()
                      finished = True
                  Else
                      frm.wzdImport.PerformNext()
                  End If
                  Return False
              End Function, messages)

        Dim summary = messages.FirstOrDefault(Function(m) m.StartsWith("Data import complete"))
        Assert.True(summary IsNot Nothing, String.Join(" | ", messages))
        Assert.Contains("1 recovery ventilators imported", summary)
        ' Read from the in-memory doc the wizard worked on, without reopening the file.
        Dim exchanger = CType(sys.GetComponent(1), TPD.Exchanger)
        ' Zero modifiers on both efficiencies and on both fans' part load show the empty tables
        ' were taken off.
        Assert.Equal(0, exchanger.SensibleEfficiency.GetModifierCount())
        Assert.Equal(0, exchanger.LatentEfficiency.GetModifierCount())
        Assert.Equal(0, CType(sys.GetComponent(2), TPD.Fan).PartLoad.GetModifierCount())
        Assert.Equal(0, CType(sys.GetComponent(3), TPD.Fan).PartLoad.GetModifierCount())
    End Sub
End Class
