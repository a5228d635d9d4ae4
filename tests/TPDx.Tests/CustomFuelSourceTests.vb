''' <summary>A library fuel source the project names only by its GUID (as a project file gives it back) is generated from
''' the host's library source.</summary>
Public Class CustomFuelSourceTests

    <Fact>
    Public Sub Export_SourceKnownByGuid_CopiesTheLibrarySourceIntoTheDocument()
        Dim doc As New TPD.TPDDocClass()
        doc.Create(Path.Combine(NewFolder(), "plant.tpd"))
        Dim wood = doc.EnergyCentre.AddFuelSource()
        wood.Name = "Wood chips"
        wood.CO2Factor = 0.05
        Dim host As New TPDx.frmHost()
        host.ClearCustomSources()
        host.AddCustomSource(wood)
        Dim src As New TPDx.CustomFuelSource() With {.GUID = wood.GUID}

        src.Export(doc.EnergyCentre)

        Dim copy = doc.EnergyCentre.GetFuelSource(doc.EnergyCentre.GetFuelSourceCount())
        Assert.Equal("Wood chips", copy.Name)
        Assert.Equal(0.05, copy.CO2Factor, 6)
        host.ClearCustomSources()
        host.Dispose()
    End Sub
End Class
