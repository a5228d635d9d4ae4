' Checks the branches around the jobs: the prompts on closing and on opening another TBD, the
' refusals of unusable input, an airscoop rejected for its size, the geometry and light figures of
' single scoops, and what a second run does after a build. Each test makes its own TBD and setup
' file at a fresh temp path. Setup values are changed through a TasScoopData object opened on the
' .pas file, which is saved and closed before the plug-in runs and reads it again. Daylight
' factors and zone counts are then read straight from the document the plug-in was given.
Imports DrameTec

''' <summary>The rules, branches and refusals the jobs rest on.</summary>
Public Class RuleTests

    ''' <summary>Closing the explorer with a change not saved asks first; Yes saves it into the setup file.</summary>
    <Fact>
    Public Sub Close_WithAnUnsavedChange_AsksAndYesSavesIt()
        Dim path As String = TempPath(".tbd")
        Dim doc = MakeTbd(path)
        Dim messages = RunPlugin(doc, path, Sub(f)
                                                f.ToolStripButtonAddAir.PerformClick()
                                                f.AirControl.txtName.Text = "A1"
                                            End Sub,
                                 Function(m) If(m = "Do you want to save the current file before closing?", MsgBoxResult.Yes, 0))
        Assert.Contains("Do you want to save the current file before closing?", messages)
        ' Nothing in the script clicks Save, so A1 reaches the setup only through the Yes answer
        ' on close.
        Assert.Equal("A1", OpenSetup(IO.Path.ChangeExtension(path, ".pas")).AirscoopCollection.Single().AirscoopName)
    End Sub

    ''' <summary>Opening another TBD over an open setup closes the first and opens the second from its path.</summary>
    <Fact>
    Public Sub OpeningAnotherTbd_OverAnOpenSetup_LoadsItAndMakesItsSetupFile()
        Dim path As String = TempPath(".tbd"), other As String = TempPath(".tbd")
        Dim doc = MakeTbd(path)
        MakeTbd(other).close()
        ' OpenTBD is called from inside the run while the first setup is open, so the switch
        ' happens in the same explorer.
        Dim messages = RunPlugin(doc, path, Sub(f) modFileHandling.OpenTBD(other))
        Assert.Contains("Do you want to save the current file before opening another?", messages)
        ' The second TBD has a weather file, so no weather message may appear.
        Assert.DoesNotContain(messages, Function(m) m.Contains("weather file"))
        Assert.Equal(2, OpenSetup(IO.Path.ChangeExtension(other, ".pas")).ZoneCollection.Count)
    End Sub

    <Fact>
    Public Sub ATbdWithoutZonesOrWeather_IsRefusedWithoutASetupFile()
        Dim path As String = TempPath(".tbd")
        Dim doc = MakeTbd(path, withZones:=False)
        Dim messages = RunPlugin(doc, path, Sub(f)
                                            End Sub)
        ' Without zones the run ends after exactly this one message.
        Assert.Equal({"TBD contains no zones, cannot create Airscoops."}, messages)

        ' The same path is reused, so the .pas check below covers both refused runs.
        doc = MakeTbd(path, withWeather:=False)
        messages = RunPlugin(doc, path, Sub(f)
                                        End Sub)
        Assert.Contains(messages, Function(m) m.StartsWith("The selected TBD file does not have a weather file assigned."))
        Assert.False(IO.File.Exists(IO.Path.ChangeExtension(path, ".pas")))
    End Sub

    <Fact>
    Public Sub Build_WithNothingAssigned_IsRefusedButMarksTheSetupBuilt()
        Dim path As String = TempPath(".tbd")
        Dim doc = MakeTbd(path)
        Dim pas = MakeSetup(path)
        Dim messages = RunPlugin(doc, path, Sub(f) f.ToolStripButtonBuild.PerformClick())
        Assert.Contains("No Airscoops/Sunscoops have been assigned.", messages)
        ' The build is refused before any change: there are still two zones and Store keeps its
        ' existing 2, yet ScoopsBuilt is set.
        Assert.Equal(2, Zones(doc.Building).Count)
        Assert.Equal(2.0F, Zones(doc.Building)(1).daylightFactor)
        Assert.True(OpenSetup(pas).ScoopsBuilt)
    End Sub

    <Fact>
    Public Sub Build_AnAirscoopTooShortForItsFreeArea_IsLeftOutAndReported()
        Dim path As String = TempPath(".tbd")
        Dim doc = MakeTbd(path)
        ' The terrain type is set on the document the plug-in will be given.
        doc.Building.GetGeneralDetails().TerrainType = 3
        Dim pas = MakeSetup(path, {Office, "A1"})
        Dim data As New TasScoopLib.TasScoopData()
        data.Open(pas)
        ' 1250 x 1250 with a direct funnel on the most turbulent terrain needs an opening taller than 1 m
        data.Document.AirscoopCollection(0).Model = 3
        data.Document.AirscoopCollection(0).Porting = 1
        ' The changes are saved and the file closed before the run, which reads the .pas file
        ' again.
        data.Save()
        data.Close()
        Dim report As New List(Of String)
        RunPlugin(doc, path, Sub(f)
                                 f.ToolStripButtonBuild.PerformClick()
                                 Dim r = Application.OpenForms.OfType(Of errForm)().Single()
                                 report.Add(r.lbsumErrWrn.Text)
                                 ' Only the tree's second-level texts are kept, after the summary
                                 ' line.
                                 report.AddRange(r.TreeView1.Nodes.Cast(Of TreeNode)().SelectMany(Function(n) n.Nodes.Cast(Of TreeNode)()).Select(Function(n) n.Text))
                                 r.buttonOK.PerformClick()
                             End Sub)
        Assert.Equal({"Summary: 1 error(s) and 1 warning(s)", "No Airscoops/Sunscoops added.", "1x Turret dimensions insufficient for free area."}, report)
        ' With its only scoop left out, the build adds no zones.
        Assert.Equal(2, Zones(doc.Building).Count)
    End Sub

    <Fact>
    Public Sub Build_AnAirscoopTooShortForItsFreeArea_LeavesTheZonesSurfacesAsTheyWere()
        Dim path As String = TempPath(".tbd")
        Dim doc = MakeTbd(path)
        doc.Building.GetGeneralDetails().TerrainType = 3
        Dim pas = MakeSetup(path, {Office, "A1"})
        Dim data As New TasScoopLib.TasScoopData()
        data.Open(pas)
        data.Document.AirscoopCollection(0).Model = 3
        data.Document.AirscoopCollection(0).Porting = 1
        data.Save()
        data.Close()
        RunPlugin(doc, path, Sub(f)
                                 f.ToolStripButtonBuild.PerformClick()
                                 Application.OpenForms.OfType(Of errForm)().Single().buttonOK.PerformClick()
                             End Sub)
        ' no base surface is left on the office roof for the scoop that was not added
        Assert.Null(Zones(doc.Building)(0).GetSurface(7))
    End Sub

    ''' <summary>A quadrant of the square base is a right triangle with the base width as hypotenuse; its
    ''' crosswalls run from the centre to a corner, half a diagonal long.</summary>
    <Fact>
    Public Sub Build_AirscoopQuadrants_TakeTheirSizesFromTheBaseWidth()
        Dim path As String = TempPath(".tbd")
        Dim doc = MakeTbd(path)
        MakeSetup(path, {Office, "A1"})
        RunPlugin(doc, path, Sub(f)
                                 f.ToolStripButtonBuild.PerformClick()
                                 Application.OpenForms.OfType(Of errForm)().Single().buttonOK.PerformClick()
                             End Sub)
        Dim zs = Zones(doc.Building)
        ' model 0 is 0.435 m wide and A1 1 m high: hydraulic diameter 4 × (w²/4) / (w + w√2), crosswall w/√2 × 1
        Assert.Equal(0.435 / (1 + Math.Sqrt(2)), zs(0).GetSurface(7).planHydraulicDiameter, 4)
        ' 0.435 / 1.4142 ≈ 0.3076 m², checked on surface 3 of the first quadrant zone.
        Assert.Equal(0.435 / Math.Sqrt(2), zs(2).GetSurface(3).area, 4)
    End Sub

    <Fact>
    Public Sub Build_SunscoopTransmittance_FollowsSizeLengthReflectanceBendsCleanlinessAndDome()
        Dim path As String = TempPath(".tbd")
        Dim doc = MakeTbd(path)
        Dim pas = MakeSetup(path, {Store, "S1"})
        Dim data As New TasScoopLib.TasScoopData()
        data.Open(pas)
        ' Every setting that enters the formula below is moved off its default at once.
        With data.Document.SunscoopCollection(0)
            .Diameter = 1
            .Length = 2
            .HighReflectance = True
            .Bends = 1
            .BendAngle = 30
            .CleanlinessFactor = 0.9
            .TwinDome = 1
        End With
        data.Save()
        data.Close()
        RunPlugin(doc, path, Sub(f)
                                 f.ToolStripButtonBuild.PerformClick()
                                 Application.OpenForms.OfType(Of errForm)().Single().buttonOK.PerformClick()
                             End Sub)
        ' The form is the same as in DefaultSunscoopLight, value × c / (c + length) / 100, here
        ' with length 2 and a further factor.
        Dim direct = 91.9 * 1.06 / (1.06 + 2) / 100 * (1 + 0.108 * 2)
        Dim diffuse = 90.89 * 1.51 / (1.51 + 2) / 100 * (1 + 0.078 * 2)
        ' 30 × 0.08 / 30 = 0.08, so the single 30° bend keeps 0.92 of the light; 0.9 is the
        ' cleanliness factor and 0.87 goes with the twin dome.
        Dim t = (direct * 0.75 + diffuse * 0.25) * (1 - 30 * 0.08 / 30) * 0.9 * 0.87
        ' Diameter index 1 is checked against a 0.175 m radius.
        Dim light = t * Math.PI * 0.175 * 0.175 * 100
        ' the store keeps its daylight factor of 2 on top of the sunscoop's share
        Assert.Equal(light / (OpaqueArea * 0.76) + 2, Zones(doc.Building)(1).daylightFactor, 4)
    End Sub

    <Fact>
    Public Sub Reopening_AfterABuild_WithoutRestoringOrWithAirscoops_ClosesTheExplorer()
        Dim path As String = TempPath(".tbd")
        Dim doc = MakeTbd(path)
        MakeSetup(path, {Store, "S1"})
        RunPlugin(doc, path, Sub(f)
                                 f.ToolStripButtonBuild.PerformClick()
                                 Application.OpenForms.OfType(Of errForm)().Single().buttonOK.PerformClick()
                             End Sub)
        ' The built factor is kept so it can be compared after the reopen.
        Dim built = Zones(doc.Building)(1).daylightFactor
        RunPlugin(doc, path, Sub(f)
                             End Sub, Function(m) If(m.StartsWith("Sunscoops have already been created"), MsgBoxResult.No, 0))
        ' No leaves the built factors and ScoopsBuilt as they are.
        Assert.Equal(built, Zones(doc.Building)(1).daylightFactor)
        Assert.True(OpenSetup(IO.Path.ChangeExtension(path, ".pas")).ScoopsBuilt)

        Dim path2 As String = TempPath(".tbd")
        Dim doc2 = MakeTbd(path2)
        MakeSetup(path2, {Office, "A1"})
        RunPlugin(doc2, path2, Sub(f)
                                   f.ToolStripButtonBuild.PerformClick()
                                   Application.OpenForms.OfType(Of errForm)().Single().buttonOK.PerformClick()
                               End Sub)
        ' With an airscoop built, reopening shows the airscoop message instead of the sunscoop
        ' question.
        Dim messages = RunPlugin(doc2, path2, Sub(f)
                                              End Sub)
        Assert.Contains(messages, Function(m) m.StartsWith("Airscoops have already been created in this TBD file."))
    End Sub

    <Fact>
    Public Sub Loading_DropsZonesGoneFromTheTbdAndRenamesAssociations()
        Dim path As String = TempPath(".tbd")
        Dim doc = MakeTbd(path)
        ' The TBD zone is renamed first, so the setup's stored name no longer matches while its
        ' GUID still does.
        Zones(doc.Building)(0).name = "Office 2"
        Dim pas = MakeSetup(path, {Office, "A1"}, {"{GONE}", "S1"})
        Dim data As New TasScoopLib.TasScoopData()
        data.Open(pas)
        data.Document.ZoneCollection.Add(New TasScoopLib.Zone With {.ZoneGUID = Office, .ZoneName = "Office"})
        ' {GONE} matches no zone of the TBD.
        data.Document.ZoneCollection.Add(New TasScoopLib.Zone With {.ZoneGUID = "{GONE}", .ZoneName = "Gone"})
        data.Save()
        data.Close()
        RunPlugin(doc, path, Sub(f)
                             End Sub)
        Dim d = OpenSetup(pas)
        ' Zones are matched by GUID: Office takes the TBD's new name and the unmatched record is
        ' dropped.
        Assert.Equal({"Office 2", "Store"}, d.ZoneCollection.Select(Function(z) z.ZoneName))
        Assert.Equal("Office 2", d.ZoneAirCol.Single().ZoneName)
        ' The sunscoop association on the dropped zone goes with it, while the airscoop one is
        ' renamed.
        Assert.Empty(d.ZoneSunCol)
    End Sub
End Class
