Imports DesignDayWizard

''' <summary>Each job once through the plug-in's own start, on a TBD made here; the results read back.</summary>
Public Class JobTests

    <Fact>
    Public Sub CustomWeatherFromTbd_GeneratesDesignDaysSimulatesAndExportsReports()
        Dim dir = NewDir()
        Dim tbd = MakeTbd(dir)
        Dim reports = Directory.CreateDirectory(Path.Combine(dir, "reports")).FullName
        Dim messages As New List(Of String)
        RunWizard(tbd, New List(Of Func(Of frmMain, Boolean)) From {
            NextPage,
            Choose(True, True, False),
            Act(Sub(form)
                    Panel(Of pnlCustomWeatherSetup)(form, 2).ntxtExtDB.Text = "-5"
                    form.wzdDesignDay.PerformNext()
                End Sub),
            SetHeatingZones("21", "0.25", "1", "1.2"),
            SetCoolingZones("Office", "1.1"),
            AddressOf ReportsShown,
            ExportAll(True),
            WaitFor(Function() Directory.GetFiles(reports).Length = 2),
            Finish}, messages, reports)

        Assert.Empty(messages)
        ' design days, ICs and HVAC zone groups in the TBD
        Dim doc As New TBD.TBDDocument : doc.open(tbd)
        Dim b = doc.Building
        Assert.Equal("Custom heating design day", b.GetHeatingDesignDay(0).name)
        Assert.Equal(-5, b.GetHeatingDesignDay(0).GetDesignDay(0).GetWeatherDay().dryBulb(1), 3)
        Assert.Equal("Custom cooling design day", b.GetCoolingDesignDay(0).name)
        Assert.Equal(172, b.GetCoolingDesignDay(0).GetDesignDay(0).yearDay)
        Assert.Equal(25, b.GetCoolingDesignDay(0).GetDesignDay(0).repetitions)
        Assert.NotNull(b.GetICByName("CDD - Office"))
        Assert.NotNull(b.GetICByName("HDD - 21, 0.25, 1, 0"))
        Dim grp = b.GetZoneGroup(0)
        Assert.Equal(1, grp.type)
        Assert.Equal(1.2, grp.heatingDesignFactor, 3) : Assert.Equal(1.1, grp.coolingDesignFactor, 3)
        Assert.Equal(2, {grp.GetZone(0), grp.GetZone(1)}.Count(Function(z) z IsNot Nothing))
        Assert.Equal(10, b.GetGeneralDetails().numPreconDays)
        ' the design-day XML and the results document
        Assert.True(File.Exists(Path.Combine(dir, "Report XMLs", "officeDD.xml")))
        Dim tsd As New TSD.TSDDocument
        Assert.True(tsd.openReadOnly(Path.Combine(dir, "officeDD.tsd")))
        Assert.Equal("Custom cooling design day", tsd.SimulationData.GetCoolingDesignData(0).name)
        Assert.Equal(2, tsd.SimulationData.GetBuildingData().zoneCount)
        ' the two reports, as PDF
        Assert.Equal({"Custom cooling design day.pdf", "Custom heating design day.pdf"}, Directory.GetFiles(reports).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f).ToArray())
    End Sub
End Class
