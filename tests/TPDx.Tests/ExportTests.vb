Imports TPDx

''' <summary>Export of a project to the later lineage's .tpdx2013: a zip holding the project as XML ("database").</summary>
Public Class ExportTests

    <Fact>
    Public Sub Export_Project_WritesItsXmlIntoAZipBesideIt()
        Dim dir = NewFolder()
        Dim tpdxPath = Path.Combine(dir, "p.tpdx")
        NewProject(tpdxPath)
        Dim office As New Zone("Office", 300, 100) With {.GUID = ZoneGuid1}
        TheProject.Zones.Add(office)
        Dim sys As New sysNatVent() With {.Name = "Natural"}
        TheProject.Systems.Add(sys)
        sys.AddZone(office)
        office.System = sys
        TheProject.TSDs.Add(Path.Combine(dir, "results.tsd"))
        ' a plant group as generation leaves it: no regulations object
        TheProject.Plantroom.ElectricGroups.Add(New ElecGroup() With {.Name = "Lighting"})
        SaveProject()
        CloseProject()
        Dim before = File.ReadAllBytes(tpdxPath)

        Call New frmHost().Export(tpdxPath)

        Assert.Equal(before, File.ReadAllBytes(tpdxPath))
        Using zip = Ionic.Zip.ZipFile.Read(tpdxPath & "2013")
            Dim xml = XDocument.Load(zip("database").OpenReader())
            Assert.Equal("1", xml.Root.Element("Version").Value)
            Dim project = xml.Root.Element("Project")
            Dim zone = project.Element("Zones").Element("Zone")
            Assert.Equal({"Office", "0", "100"}, {zone.Attribute("Name").Value, zone.Attribute("System").Value, zone.Attribute("Area").Value})
            Dim system = project.Element("Systems").Element("System")
            Assert.Equal({"TPDx.sysNatVent", "Natural"}, {system.Attribute("__TYPE__").Value, system.Attribute("Name").Value})
            Assert.Null(system.Element("RegulationObject"))
            Assert.Equal(Path.Combine(dir, "results.tsd"), project.Element("TSDses").Element("TSDse").Value)
            Assert.Null(project.Element("Plantroom").Element("ElecGroups").Element("ElecGroup").Element("RegulationsObject"))
        End Using
        ' the 2021 wizard upgrades it and opens it (an error would show in a message box: closed and kept)
        Dim upgraded As TPDx2021.Model = Nothing
        Dim messages As New List(Of String)
        Using t As New Timer With {.Interval = 100}
            AddHandler t.Tick, Sub()
                                   For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                       If f.Visible Then messages.Add(CStr(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)?.GetValue(f))) : f.Close()
                                   Next
                               End Sub
            t.Start()
            TPDx2021.OpenProject(upgraded, TPDx2021.Evolution.EvolveFile(tpdxPath & "2013"))
        End Using
        Assert.True(messages.Count = 0, String.Join(" | ", messages))
        Assert.Equal({"Office"}, upgraded.Zones.Select(Function(z) z.Name))
        Assert.Equal({"Natural"}, upgraded.Systems.Select(Function(x) x.Name))
        ' numbers and indexes come through as the reader reads them (attributes): the zone's area, its system
        Assert.Equal(100.0, upgraded.Zones(0).Area)
        Assert.Same(upgraded.Systems(0), upgraded.Zones(0).System)
        Assert.Equal({"Lighting"}, upgraded.Plantroom.ElectricGroups.Select(Function(g) g.Name))
    End Sub

    ''' <summary>An absorption chiller circuit as added, its backup chiller's profiles never opened: the export writes
    ''' the backup chiller with its one default profile.</summary>
    <Fact>
    Public Sub Export_AbsorptionCircuit_WritesTheBackupChillersDefaultProfile()
        Dim dir = NewFolder()
        Dim tpdxPath = Path.Combine(dir, "p.tpdx")
        NewProject(tpdxPath)
        TheProject.Plantroom.Circuits.Add(New ccircAbs())
        SaveProject()
        CloseProject()
        Dim messages As New List(Of String)

        Using closer As New Threading.Timer(Sub(state) CloseMessageBoxes(messages), Nothing, 200, 200)
            Call New frmHost().Export(tpdxPath)
        End Using

        Assert.Equal("", String.Join(" | ", messages))
        Using zip = Ionic.Zip.ZipFile.Read(tpdxPath & "2013")
            Dim xml = XDocument.Load(zip("database").OpenReader())
            Assert.Single(xml.Descendants("ChillerProfile"))
        End Using
    End Sub

    ''' <summary>A trigeneration circuit removed on the heating page after it was exported stays in the project without
    ''' its groups: written as the export writes it and read back, it loads with no groups.</summary>
    <Fact>
    Public Sub Serialise_TrigenCircuitWithoutGroups_ReadsBack()
        NewProject(Path.Combine(NewFolder(), "p.tpdx"))
        Try
            Dim circ As New trigenCHPAbs(New HeatGroup(), New DHWGroup(), New CoolGroup())
            circ.Clear()
            Dim doc As New Xml.XmlDocument()
            Dim writer As New XmlWrapperWriter(doc, doc.CreateElement("Circuit"))
            circ.Serialise(writer)

            Dim back As New trigenCHPAbs()
            back.Serialise(New XmlWrapperReader(doc, writer._node, New List(Of XmlWrapperDelayLoadBase)))

            Assert.Null(back.CoolingCircuit.CoolGroup)
            Assert.Null(back.DHWCircuit.DHWGroup)
        Finally
            CloseProject()
        End Try
    End Sub

    ''' <summary>A heating and DHW circuit already in the TPD, removed on the heating page (cleared of its groups and
    ''' panel, kept in the plantroom): the export writes it.</summary>
    <Fact>
    Public Sub Export_ExportedTwoTankCircuitRemovedFromItsGroups_IsWritten()
        Dim dir = NewFolder()
        Dim tpdxPath = Path.Combine(dir, "p.tpdx")
        NewProject(tpdxPath)
        Dim circ As New hdcircBoiler2TankSHW(New HeatGroup(), New DHWGroup(), New SHWPanel()) With {.AlreadyExported = True}
        TheProject.Plantroom.Circuits.Add(circ)
        circ.Clear()
        SaveProject()
        CloseProject()
        Dim messages As New List(Of String)

        Using closer As New Threading.Timer(Sub(state) CloseMessageBoxes(messages), Nothing, 200, 200)
            Call New frmHost().Export(tpdxPath)
        End Using

        Assert.Equal("", String.Join(" | ", messages))
        Using zip = Ionic.Zip.ZipFile.Read(tpdxPath & "2013")
            Assert.Single(XDocument.Load(zip("database").OpenReader()).Descendants("dcirc"))
        End Using
    End Sub
End Class
