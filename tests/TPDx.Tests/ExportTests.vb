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
            Assert.Equal({"Office", "0"}, {zone.Attribute("Name").Value, zone.Element("System").Value})
            Dim system = project.Element("Systems").Element("System")
            Assert.Equal({"TPDx.sysNatVent", "Natural"}, {system.Attribute("__TYPE__").Value, system.Attribute("Name").Value})
            Assert.Null(system.Element("RegulationObject"))
            Assert.Equal(Path.Combine(dir, "results.tsd"), project.Element("TSDses").Element("TSDse").Value)
            Assert.Null(project.Element("Plantroom").Element("ElecGroups").Element("ElecGroup").Element("RegulationsObject"))
        End Using
    End Sub
End Class
