' Runs the transfer job end to end against real documents. MakeInput saves a TBD with zones Office
' and Meeting and a TPD whose simulated system serves both; each test then runs frmMain on that
' TPD through RunJob and reads the zones back from the TBD. A successful run writes each zone's
' heating and cooling maxima and its fresh-air data. Refused runs must leave a message or an error
' status, and must leave Office's maximum heating load at 0. The optional configure hook alters
' the plant room or document just before MakeInput saves it.
Imports Xunit

Public Class TransferTests

    ''' <summary>TBD zones Office and Meeting; a simulated system: Office (radiator 1500 W, fan coil 2000/3000 W,
    ''' fresh air 250, flow 400, its extract duct above 250 in one hour) and, in a group, Meeting (radiator
    ''' 1000 W, fan coil 500/800 W, fresh air 150, duct at 100 all year). Returns the TPD path.</summary>
    Private Shared Function MakeInput(dir As String, ByRef tbdFile As String, Optional configure As Action(Of TPD.PlantRoom, TPD.TPDDoc) = Nothing) As String
        tbdFile = Path.Combine(dir, "model.tbd")
        Dim guids = MakeTbd(tbdFile, "Office", "Meeting")
        Dim doc As TPD.TPDDoc = Nothing
        Dim tpdFile = Path.Combine(dir, "model.tpd")
        Dim pr = NewTpd(tpdFile, doc)
        ' Registers the results against model.tbd, so the job writes into that TBD. A second
        ' registration makes the job ask which set to use.
        doc.EnergyCentre.AddTSDData(Path.Combine(dir, "model.tsd"), tbdFile)
        Dim sys = pr.AddSystem("AHU")
        Dim fan = sys.AddComponent(New TPD.Fan With {.Name = "Extract fan"})
        Dim office = AddZone(sys, "Office", guids("Office"), 1500, 2000, 3000)
        office.FreshAir.Value = 250 : office.FlowRate.Value = 400
        ' Flow is 200 all year except index 99 at 300, the one hour above Office's fresh air of
        ' 250.
        Dim flow = Hours(200) : flow(99) = 300
        sys.AddDuct(office, 1, fan, 1).SetResultsData(1, flow)
        ' Meeting sits inside a component group, so the job must find zones below the system's top
        ' level.
        Dim grp = sys.AddComponent(New TPD.ComponentGroup With {.Name = "Group"})
        Dim meeting = AddZone(grp, "Meeting", guids("Meeting"), 1000, 500, 800)
        meeting.FreshAir.Value = 150 : meeting.FlowRate.Value = 300
        sys.AddDuct(meeting, 1, fan, 1).SetResultsData(1, Hours(100))
        If configure IsNot Nothing Then configure(pr, doc)
        doc.Save() : doc.Close()
        Return tpdFile
    End Function

    <Fact>
    Public Sub Job_WritesEachZonesSystemLoadsAndFreshAirIntoTheTbd()
        Dim tbdFile As String = Nothing
        Dim tpdFile = MakeInput(NewDir(), tbdFile)

        Dim messages = RunJob(tpdFile)

        Assert.Empty(messages)
        Dim office = ReadZone(tbdFile, "Office")
        ' Heating is radiator 1500 plus fan coil 2000, which gives 3500; cooling is the fan coil's
        ' 3000 alone.
        Assert.Equal(3500.0F, office.maxHeatingLoad)
        Assert.Equal(3000.0F, office.maxCoolingLoad)
        ' the duct exceeds the fresh air in one hour: the zone's flow rate, in m³/s
        Assert.Equal({0.4F, 0.4F}, office.GetDSCData())
        Dim meeting = ReadZone(tbdFile, "Meeting")
        ' Heating is 1000 + 500 = 1500, and cooling is the fan coil's 800.
        Assert.Equal(1500.0F, meeting.maxHeatingLoad)
        Assert.Equal(800.0F, meeting.maxCoolingLoad)
        ' Meeting's duct stays at 100, never above its fresh air of 150, so fresh air is written
        ' instead: 0.15.
        Assert.Equal({0.15F, 0.15F}, meeting.GetDSCData())
    End Sub

    <Fact>
    Public Sub UnsimulatedSystem_IsRefusedAndTheTbdLeftUnchanged()
        Dim tbdFile As String = Nothing
        ' The extra system has a fan but no duct results.
        Dim tpdFile = MakeInput(NewDir(), tbdFile, Sub(pr, doc) pr.AddSystem("Unsimulated").AddComponent(New TPD.Fan With {.Name = "Fan"}))

        Dim messages = RunJob(tpdFile)

        Assert.Contains(messages, Function(m) m.Contains("System: ""Unsimulated"" has not been simulated!"))
        ' The refusal comes before any zone is written.
        Assert.Equal(0.0F, ReadZone(tbdFile, "Office").maxHeatingLoad)
    End Sub

    <Fact>
    Public Sub PcmZone_IsRefusedAndNoZoneIsSaved()
        Dim tbdFile As String = Nothing
        Dim tpdFile = MakeInput(NewDir(), tbdFile)
        Dim tbd As New TBD.TBDDocumentClass
        tbd.open(tbdFile)
        tbd.Building.GetZone(1).fixedConvectionCoefficient = -4   ' Meeting, written after Office
        tbd.save() : tbd.close()

        Dim messages = RunJob(tpdFile)

        Assert.Contains(messages, Function(m) m.Contains("Phase Change Material zone found"))
        ' Office, valid on its own, stays unwritten: every zone is checked before any is saved.
        Assert.Equal(0.0F, ReadZone(tbdFile, "Office").maxHeatingLoad)
    End Sub

    <Fact>
    Public Sub ZoneWithoutZoneLoad_ReportsTheErrorAndReleasesTheDocuments()
        Dim tbdFile As String = Nothing
        ' Store is a system zone with no zone load.
        Dim tpdFile = MakeInput(NewDir(), tbdFile, Sub(pr, doc) pr.GetSystem(1).AddComponent(New TPD.SystemZone With {.Name = "Store"}))
        Dim status As String = Nothing
        Dim tpdLeftOpen As Boolean = True

        ' atEnd reads the form before RunJob closes it.
        RunJob(tpdFile, atEnd:=Sub(f)
                                   status = Ctl(Of Label)(f, "lblStatus").Text
                                   tpdLeftOpen = f.tpdDocument IsNot Nothing
                               End Sub)

        Assert.StartsWith("Error: ", status)
        ' Even after the error, the TPD document has been released.
        Assert.False(tpdLeftOpen)
        Assert.Equal(0.0F, ReadZone(tbdFile, "Office").maxHeatingLoad)
    End Sub

    <Fact>
    Public Sub SeveralResultSets_TheChosenTbdReceivesTheLoads()
        Dim dir = NewDir()
        Dim tbdFile As String = Nothing
        Dim otherTbd = Path.Combine(dir, "other.tbd")
        Dim tpdFile = MakeInput(dir, tbdFile, Sub(pr, doc) doc.EnergyCentre.AddTSDData(Path.Combine(dir, "other.tsd"), otherTbd))
        ' The copy has the same zones and GUIDs, so either TBD can take the loads.
        File.Copy(tbdFile, otherTbd)

        Dim messages = RunJob(tpdFile, chooseTbd:=otherTbd)

        ' the choice, and no "Main window disabled": the window takes input once the dialog has ended
        Assert.Equal({"Select: " & tbdFile & "|" & otherTbd}, messages)
        Assert.Equal(3500.0F, ReadZone(otherTbd, "Office").maxHeatingLoad)
        ' The TBD that was not chosen is left untouched.
        Assert.Equal(0.0F, ReadZone(tbdFile, "Office").maxHeatingLoad)
    End Sub
End Class
