' Builds a project file in the 2013 form by saving a current project and renaming the type prefix
' inside its serialized database, then checks that Evolution detects it and upgrades it into a
' .tplp2021 beside it. The upgraded file must open with its description and fuel source intact,
' and the old file must stay in place. An already current file comes back unchanged. A second test
' feeds a file that is not a zip and expects an exception with no .tplp2021 written. A timer
' closes any form the failure puts up, so the call cannot block.
Imports Ionic.Zip
Imports UKBRData2021

Public Class EvolutionTests
    ''' <summary>A project saved by this library, with its class names put back to the 2013 assembly's, as a .tplp2013 file.</summary>
    Private Shared Function Make2013File(dir As String) As String
        ' The project is first saved under the name the upgrade will later produce; it is deleted
        ' before returning, so that name is free again.
        Dim current = IO.Path.Combine(dir, "job.tplp2021")
        Dim p As New Project()
        p.SetFullProjectPath(current)
        p.Description = "Old school"
        ' A nested object whose serialized type name also gets rewritten, so the upgrade must
        ' restore more than the root type.
        p.Building.TPDxSource.Plantroom.FuelSources.Add(New TPDx2021.FuelSourceDefaults(TPDx2021.tpdxEnums.FuelType.NaturalGas))
        p.NewProject(current)
        Dim xml As String
        ' The saved project is a zip whose "database" entry holds the XML; it is decoded as UTF-8.
        Using zip = ZipFile.Read(current), ms As New MemoryStream()
            zip("database").Extract(ms)
            xml = Text.Encoding.UTF8.GetString(ms.ToArray())
        End Using
        ' Guards the rewrite: without this prefix the Replace below would change nothing and the
        ' test would pass on a current file.
        Assert.Contains("__TYPE__=""TPDx2021.", xml)
        Dim old = IO.Path.Combine(dir, "job.tplp2013")
        Using zip As New ZipFile()
            zip.AddEntry("database", xml.Replace("__TYPE__=""TPDx2021.", "__TYPE__=""TPDx."))
            zip.Save(old)
        End Using
        ' With the current file gone, the .tplp2021 found after the upgrade can only come from the
        ' upgrade.
        File.Delete(current)
        Return old
    End Function

    <Fact>
    Public Sub Tplp2013IsUpgradedToATplp2021ThatOpens()
        Dim dir = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Try
            Dim old = Make2013File(dir)
            Assert.True(Evolution.NeedsEvolving(old))
            Dim upgraded = Evolution.EvolveIfNecessary(old, IO.Path.Combine(dir, "studio.exe"))
            ' The target keeps the old file's name and folder, with the 2021 extension.
            Assert.Equal(IO.Path.Combine(dir, "job.tplp2021"), upgraded)
            Assert.True(File.Exists(old))

            Dim p As New Project()
            p.SetFullProjectPath(upgraded)
            Dim opened = p.OpenProject(upgraded)
            Assert.NotNull(opened)
            Assert.Equal("Old school", opened.Description)
            Assert.Equal(TPDx2021.tpdxEnums.FuelType.NaturalGas, opened.Building.TPDxSource.Plantroom.FuelSources.Single().Type)

            Assert.Equal(upgraded, Evolution.EvolveIfNecessary(upgraded, ""))
            ' Now that job.tplp2021 exists, evolving the old file again with an empty second
            ' argument must throw.
            Assert.ThrowsAny(Of Exception)(Function() Evolution.EvolveIfNecessary(old, ""))
        Finally
            Directory.Delete(dir, True)
        End Try
    End Sub

    ''' <summary>A .tplp2013 that cannot be converted (here: no zip) fails the upgrade: the error reaches the caller
    ''' (043 then abandons the open), and no unconverted .tplp2021 copy is left behind as if converted.</summary>
    <Fact>
    Public Sub Tplp2013ThatIsNoZip_FailsTheUpgradeAndLeavesNoCopy()
        Dim dir = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        ' closes the error's message box, as the user would
        Dim t As New System.Windows.Forms.Timer With {.Interval = 100}
        ' The open forms are copied to a list first, because closing a form changes
        ' Application.OpenForms while it is enumerated.
        AddHandler t.Tick, Sub() System.Windows.Forms.Application.OpenForms.Cast(Of System.Windows.Forms.Form)().ToList().ForEach(Sub(f) f.Close())
        Try
            Dim old = IO.Path.Combine(dir, "x.tplp2013")
            File.WriteAllText(old, "not a project")
            ' A WinForms timer ticks only while this thread pumps messages, such as inside a modal
            ' message box, so it starts just before the call.
            t.Start()
            Assert.ThrowsAny(Of Exception)(Function() Evolution.EvolveIfNecessary(old, ""))
            Assert.False(File.Exists(IO.Path.Combine(dir, "x.tplp2021")))
        Finally
            t.Stop()
            Directory.Delete(dir, True)
        End Try
    End Sub
End Class
