Imports UKBRData
Imports UKBRStudio

''' <summary>The jobs of UKBRStudio run through its own main form, as a user drives it.</summary>
Public Class JobTests
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        If frmMain.myProject IsNot Nothing Then frmMain.myProject.CloseProject()
        frmMain.myProject = Nothing
    End Sub

    ''' <summary>File/New writes the project where the dialog names it and opens the wizard on its pages;
    ''' File/Save keeps what was set; opening it again (the start with a project path) reads it back.</summary>
    <Fact>
    Public Sub NewSaveOpen_KeepsTheProject()
        Dim dir = TempDir()
        Dim f = NewProject(dir)
        Dim file = Path.Combine(dir, "job.tplp")
        Assert.Equal(file, frmMain.myProject.ProjectFile.FilePath)
        Dim pages = Field(Of ListView)(f, "_lstPages")
        Assert.Equal("Select Source TBD File(s)", pages.Items(0).Text)
        Assert.True(Field(Of ToolStripMenuItem)(f, "_SaveToolStripMenuItem").Enabled)
        frmMain.myProject.Description = "Office block"
        Drive(f, "SaveToolStripMenuItem_Click", {Nothing, EventArgs.Empty})
        Assert.True(IO.File.Exists(file))

        Dim msgs As New List(Of String)
        Drive(f, "OpenProject", {file}, messages:=msgs)
        Assert.Equal("Office block", frmMain.myProject.Description)
        Assert.Empty(msgs)
    End Sub

    ''' <summary>File/New cancelled leaves no project.</summary>
    <Fact>
    Public Sub New_Cancelled_OpensNothing()
        Drive(MainForm(), "NewToolStripMenuItem_Click", {Nothing, EventArgs.Empty})
        Assert.Null(frmMain.myProject)
    End Sub

    ''' <summary>The EPC form loaded for a project whose NOS level is Level 4 shows that level and keeps it.</summary>
    <Fact>
    Public Sub EpcForm_KeepsTheStoredNosLevel()
        Dim f = NewProject(TempDir())
        frmMain.myProject.EPCData.EPC.NOS_LEVEL = epcNOSLevel.Level4
        Field(Of frmTBDWizard)(f, "UKBRWizField").InitializeEPCForm()
        Assert.Equal(epcNOSLevel.Level4, frmMain.myProject.EPCData.EPC.NOS_LEVEL)
    End Sub

    ''' <summary>The wizard's first page holds the user on it until a source TBD is imported, then lets them on.</summary>
    <Fact>
    Public Sub Wizard_FirstPage_NeedsASourceTbd()
        Dim dir = TempDir()
        Dim f = NewProject(dir)
        Dim pages = Field(Of ListView)(f, "_lstPages")
        Dim msgs As New List(Of String)
        Dim shown = pages.Handle ' the list raises its selection events once it is on screen
        Drive(Sub() pages.Items(1).Selected = True, messages:=msgs)
        Assert.Contains(msgs, Function(m) m.Contains("Import a source .tbd file before proceeding"))
        Assert.Equal(0, f.UKBRWizard.PageIndex)

        Dim w As New System.ComponentModel.BackgroundWorker With {.WorkerReportsProgress = True}
        Assert.True(frmMain.myProject.Building.LoadSourceSet(NewSourceTbd(dir), False, w))
        msgs.Clear()
        Drive(Sub()
                  pages.SelectedItems.Clear()
                  pages.Items(1).Selected = True
              End Sub, messages:=msgs)
        Assert.Empty(msgs)
        Assert.Equal(1, f.UKBRWizard.PageIndex)
    End Sub

    ''' <summary>File/Open of a file that is no project says it failed and puts the window back as at the start: File/Save
    ''' off and no wizard (their handlers read the project left closed and the program died); Help/About then shows (the EPC
    ''' generator box's handler, which Mono raises as the dialog disables the form, read it too), and File/New works.</summary>
    <Fact>
    Public Sub Open_AFileThatIsNoProject_SaysSoAndLeavesTheWindowAsAtTheStart()
        Dim dir = TempDir()
        Drive(MainForm(), "SetVisibleCore", {True}) ' on screen, as in the program (its Load fails on the test host's arguments)
        Dim f = NewProject(dir)
        Dim bad = Path.Combine(dir, "notes.tplp")
        IO.File.WriteAllText(bad, "not a project")
        Dim msgs As New List(Of String)
        Drive(f, "OpenToolStripMenuItem_Click", {Nothing, EventArgs.Empty}, bad, msgs)
        Assert.Contains(msgs, Function(m) m.Contains("Failed to open specified project file."))
        Assert.Null(frmMain.myProject)
        Assert.False(Field(Of ToolStripMenuItem)(f, "_SaveToolStripMenuItem").Enabled)
        Assert.False(f.Contains(f.UKBRWizard))
        msgs.Clear()
        Drive(f, "AboutToolStripMenuItem_Click", {Nothing, EventArgs.Empty}, messages:=msgs)
        Assert.Contains(msgs, Function(m) m.Contains("UKBRStudio"))
        NewProject(dir, "again.tplp")
        f.Hide()
        Assert.Equal(Path.Combine(dir, "again.tplp"), frmMain.myProject.ProjectFile.FilePath)
        Assert.True(f.Contains(f.UKBRWizard))
    End Sub
End Class

Public Class AirPermeabilityTests
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        If frmMain.myProject IsNot Nothing Then frmMain.myProject.CloseProject()
        frmMain.myProject = Nothing
    End Sub

    ''' <summary>The air permeability page on a newly imported source set: the user picks a building type, the
    ''' sizes of that type are listed, and the size picked and applied is stored on the source set.</summary>
    <Fact>
    Public Sub AirPermeability_PickedTypeAndSizeAreStored()
        Dim dir = TempDir()
        Dim f = NewProject(dir)
        Dim w As New System.ComponentModel.BackgroundWorker With {.WorkerReportsProgress = True}
        Assert.True(frmMain.myProject.Building.LoadSourceSet(NewSourceTbd(dir), False, w))
        Dim ss = frmMain.myProject.Building.SourceSets(0)
        Dim pages = Field(Of ListView)(f, "_lstPages")
        Dim shown = pages.Handle
        Dim msgs As New List(Of String)
        Drive(Sub()
                  pages.SelectedItems.Clear()
                  pages.Items(2).Selected = True
              End Sub, messages:=msgs)
        Assert.Empty(msgs)
        Assert.Equal(2, f.UKBRWizard.PageIndex)
        Dim wiz = Field(Of Object)(f, "UKBRWizField")
        Dim tree = Field(Of EDSL.Controls.Tree.TreeViewAdv)(wiz, "_tvaInfiltration")
        Drive(Sub() tree.SelectedNode = tree.AllNodes.First(Function(n) n.Tag.GetType().Name = "SourceSetBuildingNode"), messages:=msgs)
        Assert.Empty(msgs)
        Dim pnl = Field(Of UKBRStudio.pnlInfEdit)(wiz, "pnlInfiltration")
        Dim types = Field(Of ComboBox)(pnl, "_cmbBuildType")
        Dim sizes = Field(Of ComboBox)(pnl, "_cmbBuildSize")
        Assert.Equal(-1, types.SelectedIndex)
        Assert.Equal(0, sizes.Items.Count)

        types.SelectedIndex = types.Items.Cast(Of Object)().ToList().FindIndex(Function(x) x.EnumValue = CIBSEBuildingUseType.Office)
        Assert.Equal(4, sizes.Items.Count)
        Assert.Equal(CInt(CIBSEBuildingSizeType.CIBSEBS_Office_NatVent), sizes.SelectedItem.EnumValue)
        sizes.SelectedIndex = 3
        pnl.ApplyChanges()
        Assert.Equal(CIBSEBuildingUseType.Office, ss.CIBSEBuildingType)
        Assert.Equal(CIBSEBuildingSizeType.CIBSEBS_Office_OpenPlan, ss.CIBSEBuildingSize)
    End Sub
End Class

Public Class ReImportCheckTests
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        If frmMain.myProject IsNot Nothing Then frmMain.myProject.CloseProject()
        frmMain.myProject = Nothing
    End Sub

    ''' <summary>Opening a project whose source TBD was changed since the import asks to update it; one whose
    ''' source TBD is gone says so.</summary>
    <Fact>
    Public Sub Open_ChecksTheSourceTbd()
        Dim dir = TempDir()
        Dim f = NewProject(dir)
        Dim src = NewSourceTbd(dir)
        Dim w As New System.ComponentModel.BackgroundWorker With {.WorkerReportsProgress = True}
        Assert.True(frmMain.myProject.Building.LoadSourceSet(src, False, w))
        Dim file = frmMain.myProject.ProjectFile.FilePath
        Drive(f, "SaveToolStripMenuItem_Click", {Nothing, EventArgs.Empty})

        IO.File.SetLastWriteTime(src, IO.File.GetLastWriteTime(src).AddHours(1))
        Dim msgs As New List(Of String)
        Drive(f, "OpenProject", {file}, messages:=msgs)
        Assert.Contains(msgs, Function(m) m.Contains("Source TBD ""source.tbd"" has changed"))

        IO.File.Delete(src)
        msgs.Clear()
        Drive(f, "OpenProject", {file}, messages:=msgs)
        Assert.Contains(msgs, Function(m) m.Contains("The source TBD file path is invalid"))
        Assert.DoesNotContain(msgs, Function(m) m.Contains("has changed"))
    End Sub
End Class

Public Class LightingTests
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        If frmMain.myProject IsNot Nothing Then frmMain.myProject.CloseProject()
        frmMain.myProject = Nothing
    End Sub

    ''' <summary>The lighting page on an imported zone: the editor shows the zone's presence detection as the import
    ''' set it, Apply stores the lamp type picked, and the page's Undo and Redo buttons take the change back and again.</summary>
    <Fact>
    Public Sub Lighting_ApplyUndoRedo()
        Dim dir = TempDir()
        Dim f = NewProject(dir)
        Dim w As New System.ComponentModel.BackgroundWorker With {.WorkerReportsProgress = True}
        Assert.True(frmMain.myProject.Building.LoadSourceSet(NewSourceTbd(dir), False, w))
        Dim zone = frmMain.myProject.Building.SourceSets(0).Zones(0)
        IO.File.WriteAllText(Path.Combine(dir, "ncm.tcd"), "")
        frmMain.myProject.Building.TCDPath = Path.Combine(dir, "ncm.tcd") ' located, so the pages before lighting pass
        Dim pages = Field(Of ListView)(f, "_lstPages")
        Dim shown = pages.Handle
        Dim msgs As New List(Of String)
        Drive(Sub()
                  pages.SelectedItems.Clear()
                  pages.Items.Cast(Of ListViewItem)().First(Function(i) i.Text = "Lighting Control").Selected = True
              End Sub, messages:=msgs)
        Dim wiz = Field(Of Object)(f, "UKBRWizField")
        Dim filter = Field(Of ComboBox)(wiz, "_cmbZGTFilter")
        filter.SelectedIndex = filter.Items.Cast(Of Object)().ToList().FindIndex(Function(x) x.EnumValue = -1) ' all zones
        Dim tree = Field(Of EDSL.Controls.Tree.TreeViewAdv)(wiz, "_tvaLighting")
        Drive(Sub() tree.SelectedNode = tree.AllNodes.First(Function(n) n.Tag.GetType().Name = "LightingZoneNode"), messages:=msgs)
        Assert.Empty(msgs)
        Dim pnl = Field(Of UKBRStudio.pnlLightEdit)(wiz, "pnlLighting")
        Assert.Equal(CInt(APDType.None), Field(Of ComboBox)(pnl, "_cmbAPD").SelectedItem.EnumValue)
        Dim lamps = Field(Of ComboBox)(pnl, "_cmbLampType")
        Dim before = zone.LampType
        lamps.SelectedIndex = lamps.Items.Cast(Of Object)().ToList().FindIndex(Function(x) TypeOf x IsNot String AndAlso x.EnumValue <> CInt(before))
        Dim picked As ZoneLampType = lamps.SelectedItem.EnumValue
        Drive(pnl, "cmdChanges_Click", {Nothing, EventArgs.Empty}, messages:=msgs)
        Assert.Empty(msgs)
        Assert.Equal(picked, zone.LampType)

        Dim undo = Field(Of Button)(wiz, "_btnUndo"), redo = Field(Of Button)(wiz, "_btnRedo")
        Assert.True(undo.Enabled)
        undo.GetType().GetMethod("OnClick", Flags).Invoke(undo, {EventArgs.Empty}) ' clicked (PerformClick needs the form shown)
        Assert.Equal(before, zone.LampType)
        Assert.True(redo.Enabled)
        redo.GetType().GetMethod("OnClick", Flags).Invoke(redo, {EventArgs.Empty})
        Assert.Equal(picked, zone.LampType)
    End Sub

    ''' <summary>The lighting dialog's Apply on two zones in efficacy mode, the first LED and the second User: both are
    ''' written with no message, and the User zone keeps its lamp type and efficacy.</summary>
    <Fact>
    Public Sub LightEditDialog_ApplyOnAnLedThenAUserZone_WritesBoth()
        Dim dir = TempDir()
        Dim f = NewProject(dir)
        Dim src = NewSourceTbd(dir)
        Dim doc As New TBD.TBDDocument
        doc.open(src)
        Dim z2 = doc.Building.AddZone()
        z2.name = "Office 2" : z2.output = -1 : z2.floorArea = 50 : z2.volume = 150
        z2.AssignIC(doc.Building.GetIC(0), True)
        doc.save() : doc.close()
        Dim w As New System.ComponentModel.BackgroundWorker With {.WorkerReportsProgress = True}
        Assert.True(frmMain.myProject.Building.LoadSourceSet(src, False, w))
        Dim zones = frmMain.myProject.Building.SourceSets(0).Zones
        zones(0).LampType = ZoneLampType.LED
        For Each z In zones ' values the dialog's presence-detection and daylight-control combos list
            z.APD = APDType.Basic : z.DaylightControl = DaylightControlType.None
        Next
        IO.File.WriteAllText(Path.Combine(dir, "ncm.tcd"), "")
        frmMain.myProject.Building.TCDPath = Path.Combine(dir, "ncm.tcd")
        Dim pages = Field(Of ListView)(f, "_lstPages")
        Dim shown = pages.Handle
        Dim msgs As New List(Of String)
        Drive(Sub()
                  pages.SelectedItems.Clear()
                  pages.Items.Cast(Of ListViewItem)().First(Function(i) i.Text = "Lighting Control").Selected = True
              End Sub, messages:=msgs)
        Dim wiz = Field(Of frmTBDWizard)(f, "UKBRWizField")
        Dim filter = Field(Of ComboBox)(wiz, "_cmbZGTFilter")
        filter.SelectedIndex = filter.Items.Cast(Of Object)().ToList().FindIndex(Function(x) x.EnumValue = -1) ' all zones
        Dim tree = Field(Of EDSL.Controls.Tree.TreeViewAdv)(wiz, "_tvaLighting")
        For Each z In zones ' the LED zone first
            Dim zone = z
            Drive(Sub() tree.AllNodes.First(Function(n) n.Tag.GetType().Name = "LightingZoneNode" AndAlso n.Tag.Zone Is zone).IsSelected = True, messages:=msgs)
        Next
        Dim dlg As New frmLightEdit With {.myParent = wiz}
        dlg.InitializeForm()
        Drive(dlg, "cmdChanges_Click", {Nothing, EventArgs.Empty}, messages:=msgs)
        Assert.Empty(msgs)
        Assert.Equal(ZoneLampType.UserDefined, zones(1).LampType)
        Assert.Equal(55.0, zones(1).LampEfficacy)
    End Sub
End Class
