' Copies compliance and building settings from the wizard's checkboxes, combo boxes and text
' fields into frmMain.myProject as soon as each control changes, and rebuilds dependent controls
' such as the modular lists and the Part L/EPC labels. Source TBD imports run as a chain:
' btnSourceTBD_Click, UpdateSourceTBDs or importTBDObject_ImportComplete call ImportSourceTBD,
' which checks the file and its T3D path, starts an ImportTBDThread and pumps messages until
' ImportComplete fires. SubsetIndex and tmpProj carry the chain from one source set to the next,
' and ReleaseImportControls ends it. The infiltration tree groups each source set's zones by
' activity and passes the selection to pnlInfiltration.
Imports System.ComponentModel
Imports EDSL.Controls
Imports EDSL.Controls.Tree
Imports UKBRData2021


Partial Public Class frmTBDWizard
    Inherits System.Windows.Forms.Form

    Private Sub chkLENI_CheckedChanged(sender As Object, e As EventArgs) Handles chkLENI.CheckedChanged
        frmMain.myProject.BRUKLData.Check2.LENI_CALC_CRIT2 = chkLENI.Checked
    End Sub

    Private Sub txtAncillaryFan_Validating(sender As Object, e As EventArgs) Handles txtAncillaryFan.Validating
        ' The project value is written only when the helper accepts the text as a number of zero
        ' or more, so rejected text leaves the previous load in place.
        If ValidateTextEntryIsANumBiggerThanOrEqualToZero(txtAncillaryFan, e, ErrorProvider1) Then frmMain.myProject.Building.AncillaryFanLoad = CDbl(txtAncillaryFan.Text)
    End Sub

    Private Sub txtAncillaryPump_Validating(sender As Object, e As EventArgs) Handles txtAncillaryPump.Validating
        If ValidateTextEntryIsANumBiggerThanOrEqualToZero(txtAncillaryPump, e, ErrorProvider1) Then frmMain.myProject.Building.AncillaryPumpLoad = CDbl(txtAncillaryPump.Text)
    End Sub

    Private Sub cbEnglandEPCRating_CheckedChanged(sender As Object, e As EventArgs) Handles cbEnglandEPCRating.CheckedChanged
        txtEnglandEPCRating.Visible = cbEnglandEPCRating.Checked
    End Sub

    Private Sub cmbProjBuildCat_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbProjBuildCat.SelectedIndexChanged
        Dim temp As ComboItem = cmbProjBuildCat.SelectedItem

        frmMain.myProject.BRUKLData.Compliance.eBR_S6_BTYPE = temp.EnumValue
        ' Only the SCH_NCB category marks the project as shell and core ("YES"); choosing any
        ' other category resets the flag to "NO".
        If frmMain.myProject.BRUKLData.Compliance.eBR_S6_BTYPE = BuildingCategoryType.SCH_NCB Then frmMain.myProject.BRUKLData.Compliance.SHELL_AND_CORE = "YES" Else frmMain.myProject.BRUKLData.Compliance.SHELL_AND_CORE = "NO"
    End Sub

    Private Sub chkLightMetering_CheckedChanged(sender As Object, e As EventArgs) Handles chkLightMetering.CheckedChanged
        frmMain.myProject.BRUKLData.Check2.LIGHT_METERING = chkLightMetering.Checked
    End Sub

    Private Sub cmbElecPowerFactor_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbElecPowerFactor.SelectedIndexChanged
        Dim temp As ComboItem = cmbElecPowerFactor.SelectedItem

        frmMain.myProject.BRUKLData.Check2.ELEC_POWER_FACTOR = temp.EnumValue
    End Sub

    Private Sub chkAirPermCheck_CheckedChanged(sender As Object, e As EventArgs) Handles chkAirPermCheck.CheckedChanged
        frmMain.myProject.BRUKLData.Check2.Q50_INF_CHECK = chkAirPermCheck.Checked
    End Sub

    Private Sub chkModular_CheckedChanged(sender As Object, e As EventArgs) Handles chkModular.CheckedChanged
        Dim i As Integer
        Dim Comb As ComboItem

        frmMain.myProject.BRUKLData.Compliance.MODULAR_PORTABLE = chkModular.Checked
        ' Modular globals are refreshed before the lists below are rebuilt, and again whenever
        ' cmbModularADL2T3 changes, so they follow both the flag and the chosen category.
        Project.SetModularGlobals(frmMain.myProject)

        If frmMain.myProject.BRUKLData.Compliance.MODULAR_PORTABLE Then
            lblModularYears.Visible = True
            cmbModularYears.Visible = True
            cmbModularYears.Items.Clear()
            ' The year options are the enum values from BEFORE_MARCH_2022 through
            ' THIRTY_YEARS_OR_MORE, inclusive, in enum order; each item shows its
            ' MODULAR_YEARSToString text.
            For i = enumModularYears.BEFORE_MARCH_2022 To enumModularYears.THIRTY_YEARS_OR_MORE
                Comb = New ComboItem(i, frmMain.myProject.BRUKLData.Compliance.MODULAR_YEARSToString(i))
                cmbModularYears.Items.Add(Comb)
            Next i

            ' Setting SelectedIndex raises cmbModularYears_SelectedIndexChanged, which writes the
            ' same stored value back. If the stored value is not in the list, no item is selected.
            For i = 0 To cmbModularYears.Items.Count - 1
                If CType(cmbModularYears.Items(i), ComboItem).EnumValue = frmMain.myProject.BRUKLData.Compliance.MODULAR_YEARS Then cmbModularYears.SelectedIndex = i
            Next i

            lblModularADL2T3.Visible = True
            cmbModularADL2T3.Visible = True
            cmbModularADL2T3.Items.Clear()

            ' The ADL2 T3 options depend on the country: England and Wales get five categories and
            ' Scotland gets two. Any other country throws NotImplementedException, which leaves
            ' both modular controls visible with an empty category list.
            Select Case frmMain.myProject.Building.Country
                Case CountryType.ENGLAND, CountryType.WALES
                    cmbModularADL2T3.Items.Add(New ComboItem(ModularADL3_T3.ENG_WALES_NEW_EXTENSION_BUILDINGS, frmMain.myProject.BRUKLData.Compliance.MODULAR_ADL2_T3ToString(ModularADL3_T3.ENG_WALES_NEW_EXTENSION_BUILDINGS)))
                    cmbModularADL2T3.Items.Add(New ComboItem(ModularADL3_T3.ENG_WALES_CHANGES_OF_USE, frmMain.myProject.BRUKLData.Compliance.MODULAR_ADL2_T3ToString(ModularADL3_T3.ENG_WALES_CHANGES_OF_USE)))
                    cmbModularADL2T3.Items.Add(New ComboItem(ModularADL3_T3.NEW_RESIDENTIAL_BUILDINGS, frmMain.myProject.BRUKLData.Compliance.MODULAR_ADL2_T3ToString(ModularADL3_T3.NEW_RESIDENTIAL_BUILDINGS)))
                    cmbModularADL2T3.Items.Add(New ComboItem(ModularADL3_T3.RESIDENTIAL_CHANGES_OF_USE, frmMain.myProject.BRUKLData.Compliance.MODULAR_ADL2_T3ToString(ModularADL3_T3.RESIDENTIAL_CHANGES_OF_USE)))
                    cmbModularADL2T3.Items.Add(New ComboItem(ModularADL3_T3.NON_DWELLING_WITH_NO_FIXED_HEATING_SYSTEM, frmMain.myProject.BRUKLData.Compliance.MODULAR_ADL2_T3ToString(ModularADL3_T3.NON_DWELLING_WITH_NO_FIXED_HEATING_SYSTEM)))
                Case CountryType.SCOTLAND
                    cmbModularADL2T3.Items.Add(New ComboItem(ModularADL3_T3.SCT_NEW_RESIDENTIAL_BUILDINGS, frmMain.myProject.BRUKLData.Compliance.MODULAR_ADL2_T3ToString(ModularADL3_T3.SCT_NEW_RESIDENTIAL_BUILDINGS)))
                    cmbModularADL2T3.Items.Add(New ComboItem(ModularADL3_T3.SCT_ALL_OTHER_BUILDINGS, frmMain.myProject.BRUKLData.Compliance.MODULAR_ADL2_T3ToString(ModularADL3_T3.SCT_ALL_OTHER_BUILDINGS)))
                Case Else
                    Throw New System.NotImplementedException
            End Select

            ' Reselecting the stored category raises cmbModularADL2T3_SelectedIndexChanged, which
            ' stores the same value and recomputes the modular globals.
            For i = 0 To cmbModularADL2T3.Items.Count - 1
                If CType(cmbModularADL2T3.Items(i), ComboItem).EnumValue = frmMain.myProject.BRUKLData.Compliance.MODULAR_ADL2_T3 Then cmbModularADL2T3.SelectedIndex = i
            Next i
        Else
            lblModularYears.Visible = False
            cmbModularYears.Visible = False
            lblModularADL2T3.Visible = False
            cmbModularADL2T3.Visible = False
        End If
    End Sub

    Private Sub cmbModularYears_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbModularYears.SelectedIndexChanged
        Dim temp As ComboItem = cmbModularYears.SelectedItem

        frmMain.myProject.BRUKLData.Compliance.MODULAR_YEARS = temp.EnumValue
    End Sub

    Private Sub cmbModularADL2T3_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbModularADL2T3.SelectedIndexChanged
        Dim temp As ComboItem = cmbModularADL2T3.SelectedItem
        frmMain.myProject.BRUKLData.Compliance.MODULAR_ADL2_T3 = temp.EnumValue
        Project.SetModularGlobals(frmMain.myProject)
    End Sub

    ''' <summary>
    ''' Changing the country either refreshes the solar limits in place or, when no solar values are
    ''' held yet, reloads every source TBD after the user confirms. A failed refresh or a cancelled
    ''' reload restores the previous country.
    ''' </summary>
    Private Sub cmbCountry_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbCountry.SelectedIndexChanged
        Dim value As ComboItem = cmbCountry.SelectedItem
        Dim lastCountry, newCountry As CountryType
        Dim oldC As ComboItem

        newCountry = value.EnumValue
        lastCountry = frmMain.myProject.Building.Country

        If newCountry <> lastCountry Then
            ' When solar values exist, the new country is tried first and kept only if
            ' RefreshSolarLimits succeeds.
            If frmMain.myProject.Building.gotSolarValues Then
                frmMain.myProject.Building.Country = newCountry
                If Not frmMain.myProject.Building.RefreshSolarLimits Then
                    frmMain.myProject.Building.Country = lastCountry
                    'check below (if item with last enum not found, do nothing)
                    For Each oldC In cmbCountry.Items
                        If oldC.EnumValue = lastCountry Then
                            ' Reselecting the old item raises this handler again with newCountry
                            ' equal to the stored country. That nested call skips the block above
                            ' and only refreshes the labels and GroupBox1. Example: England to
                            ' Wales with a failed refresh restores England, and the nested call
                            ' sees England = England.
                            cmbCountry.SelectedItem = oldC
                            Exit Sub
                        End If
                    Next
                    ' Reached only if no combo item carries the previous country's enum value.
                    Throw New KeyNotFoundException
                End If
            Else
                If MsgBox($"To change country from {frmMain.myProject.Building.Country} to {newCountry} the studio must reload the source TBD file.", MsgBoxStyle.OkCancel) <> MsgBoxResult.Ok Then
                    For Each oldC In cmbCountry.Items
                        If oldC.EnumValue = lastCountry Then
                            cmbCountry.SelectedItem = oldC
                            Exit Sub
                        End If
                    Next
                    Throw New KeyNotFoundException

                Else
                    ' The country must be stored before UpdateSourceTBDs, because the reload reads
                    ' myProj.Building.Country.
                    frmMain.myProject.Building.Country = newCountry
                    UpdateSourceTBDs(frmMain.myProject)
                    MsgBox($"Source TBD file successfully reloaded.")
                End If
            End If
        End If
        ' Reassigning here is harmless on the changed paths. It also covers the case where the
        ' handler fires with an unchanged country, for example during the nested reselection
        ' above.
        frmMain.myProject.Building.Country = newCountry
        Project.SetModularGlobals(frmMain.myProject)

        chkDoPartL.Text = Functions.CountryToBuildingRegsString(frmMain.myProject.Building.Country)
        chkDoEPC.Text = Functions.CountryToEPCString(frmMain.myProject.Building.Country)

        ' England and Scotland show GroupBox1 and Wales hides it; any other country throws after
        ' the labels have already been updated.
        Select Case frmMain.myProject.Building.Country
            Case CountryType.ENGLAND, CountryType.SCOTLAND
                GroupBox1.Visible = True
            Case CountryType.WALES
                GroupBox1.Visible = False
            Case Else
                Throw New NotImplementedException
        End Select
    End Sub

    Private Sub chkDoPartL_CheckedChanged(sender As Object, e As EventArgs) Handles chkDoPartL.CheckedChanged
        frmMain.myProject.Building.DoBuildingRegsCalcs = chkDoPartL.Checked
    End Sub

    Private Sub chkDoEPC_CheckedChanged(sender As Object, e As EventArgs) Handles chkDoEPC.CheckedChanged
        frmMain.myProject.Building.DoEPCCalcs = chkDoEPC.Checked
    End Sub

    Private Sub chkAccreditedConstructions_CheckedChanged(sender As Object, e As EventArgs) Handles chkAccreditedConstructions.CheckedChanged
        frmMain.myProject.BRUKLData.Check2.ACCRED_CONST = chkAccreditedConstructions.Checked
    End Sub

    ''' <summary>
    ''' Builds the infiltration model. Each source set gets a root node with SS and FS building
    ''' nodes, plus a PS node except for Scotland. Zones are grouped by activity under both SS and
    ''' FS, and the PS node gets no zone children.
    ''' </summary>
    Private Sub InitInfTree()
        Dim sss As SourceSetBuildingNode
        Dim ibn_ss, ibn_fs, ibn_ps As InfiltrationBuildingNode
        Dim ibn_zn, scn As InfiltrationNode
        Dim found As Boolean

        infModelField.Nodes.Clear()
        For Each s As SourceSet In frmMain.myProject.Building.SourceSets
            sss = New SourceSetBuildingNode
            sss.SourceSet = s
            sss.Tag = s
            ' The "tbddoc" key must exist in imgList.
            sss.Image = imgList.Images("tbddoc")
            infModelField.Nodes.Add(sss)

            ibn_ss = New InfiltrationBuildingNode
            ibn_ss.SourceSet = s
            ibn_ss.Tag = s
            ibn_ss.BuildingType = BuildFileType.SS
            sss.Nodes.Add(ibn_ss)

            ibn_fs = New InfiltrationBuildingNode
            ibn_fs.SourceSet = s
            ibn_fs.Tag = s
            ibn_fs.BuildingType = BuildFileType.FS
            sss.Nodes.Add(ibn_fs)

            Select Case frmMain.myProject.Building.Country
                Case CountryType.SCOTLAND
                    'do not wish to model PS in Scotland
                Case Else
                    ibn_ps = New InfiltrationBuildingNode
                    ibn_ps.SourceSet = s
                    ibn_ps.Tag = s
                    ibn_ps.BuildingType = BuildFileType.PS
                    sss.Nodes.Add(ibn_ps)
            End Select

            ' These two lists track the groups already created for this source set, so each
            ' activity ID gets one group under SS and one under FS.
            Dim ss_itmes As New Collections.ObjectModel.Collection(Of InfiltrationNode)
            Dim fs_itmes As New Collections.ObjectModel.Collection(Of InfiltrationNode)

            ' Each zone joins the first existing group with the same ActivityID or starts a new
            ' one. Example: zones A (activity 5), B (7) and C (5) give two SS groups, {A, C} and
            ' {B}, and the same two FS groups. The linear search costs zones times groups per
            ' source set.
            For Each z As Zone In s.Zones
                found = False
                For Each scn In ss_itmes
                    If scn.activityID = z.ActivityID Then
                        scn.Zones.Add(z)
                        found = True
                        Exit For
                    End If
                Next

                If Not found Then
                    ibn_zn = New InfiltrationNode()
                    ibn_zn.activityID = z.ActivityID
                    ibn_zn.Zones.Add(z)
                    ' ActivityLookupv2021 must contain the zone's activity ID; the group label is
                    ' taken from the first zone only.
                    ibn_zn.ICName = Project.ActivityLookupv2021(z.ActivityID).Name
                    ibn_zn.BuildingType = BuildFileType.SS
                    ibn_zn.SourceSet = s
                    ' SS groups are tagged with the source set, while FS groups below are tagged
                    ' with the node itself.
                    ibn_zn.Tag = s
                    ss_itmes.Add(ibn_zn)
                    ibn_ss.Nodes.Add(ibn_zn)
                End If

                found = False
                For Each scn In fs_itmes
                    If scn.activityID = z.ActivityID Then
                        scn.Zones.Add(z)
                        found = True
                        Exit For
                    End If
                Next

                If Not found Then
                    ibn_zn = New InfiltrationNode()
                    ibn_zn.activityID = z.ActivityID
                    ibn_zn.Zones.Add(z)
                    ibn_zn.ICName = Project.ActivityLookupv2021(z.ActivityID).Name
                    ibn_zn.BuildingType = BuildFileType.FS
                    ibn_zn.SourceSet = s
                    ibn_zn.Tag = ibn_zn
                    fs_itmes.Add(ibn_zn)
                    ibn_fs.Nodes.Add(ibn_zn)
                End If
            Next
        Next

        tvaInfiltration.Model = infModelField
        tvaInfiltration.ExpandAll()
    End Sub

    ''' <summary>
    ''' Before the editor is repointed, unapplied edits are either applied (Yes) or discarded by
    ''' clearing the Changed flag (No). The flag is also cleared when nothing had changed.
    ''' </summary>
    Private Sub tvaInfiltration_SelectionChanged(sender As Object, e As EventArgs) Handles tvaInfiltration.SelectionChanged
        Dim theSS As SourceSet
        Dim scn_node As InfiltrationNode
        Dim zns As New Collections.ObjectModel.Collection(Of Zone)

        If pnlInfiltration.Changed AndAlso MsgBox("Unapplied changes have been made on the infiltration editor." & vbCrLf &
                  "Apply changes?", MsgBoxStyle.YesNo, "Warning") = MsgBoxResult.Yes Then
            pnlInfiltration.ApplyChanges()
        Else
            pnlInfiltration.Changed = False
        End If

        theSS = Nothing

        zns.Clear()
        ' t.Tag holds the model node, so the exact runtime type chooses the branch. A derived type
        ' matches neither branch, and such a node leaves theSS and zns as they were.
        For Each t As TreeNodeAdv In tvaInfiltration.SelectedNodes
            If t.Tag.GetType Is GetType(SourceSetBuildingNode) Then
                ' The late-bound .tag of a SourceSetBuildingNode is its source set. A source-set
                ' node alone passes an empty zone list to the editor.
                theSS = t.Tag.tag
            ElseIf t.Tag.GetType Is GetType(InfiltrationNode) Then
                scn_node = t.Tag
                ' Only SS groups contribute zones. Any other InfiltrationNode, such as an FS
                ' group, clears everything collected so far, so the editor collapses unless a
                ' later node in the selection sets a source set again.
                If scn_node.BuildingType = BuildFileType.SS Then
                    For Each z As Zone In scn_node.Zones
                        zns.Add(z)
                    Next
                    theSS = scn_node.SourceSet
                Else
                    zns.Clear()
                    theSS = Nothing
                End If
            End If
        Next
        ' The editor panel is shown only when the selection resolves to a source set.
        If theSS Is Nothing Then
            SplitContainer2.Panel2Collapsed = True
        Else
            SplitContainer2.Panel2Collapsed = False
            With pnlInfiltration
                .SetSelection(theSS, zns)
            End With
        End If
    End Sub

    Private Sub chkNatVentNoAperture_CheckedChanged(sender As Object, e As EventArgs) Handles chkNatVentNoAperture.CheckedChanged
        frmMain.myProject.Building.ModelNatVentVia5ACH = chkNatVentNoAperture.Checked
    End Sub

    Private Sub btnSourceTBD_Click(sender As Object, e As EventArgs) Handles btnSourceTBD.Click
        Dim newSource As String = ""

        With frmMain.OpenFileDialog1
            .InitialDirectory = GetSetting("TasManager", "CurrentProject", "Path", "")
            .Filter = "tbd files (*.tbd)|*.tbd"
            .FilterIndex = 1
            .RestoreDirectory = True
            .FileName = newSource

            If .ShowDialog = System.Windows.Forms.DialogResult.OK Then
                newSource = .FileName

                ' If the chosen file is already the source of a set, it is re-imported only when
                ' its last write time differs from the stored LastModified and the user confirms.
                ' An unchanged file stops here. A path that matches no set always continues.
                For Each ss In frmMain.myProject.Building.SourceSets
                    If newSource = ss.SourceTBD.FilePath Then
                        'source TBD path match
                        If IO.File.GetLastWriteTime(newSource) <> ss.SourceTBD.LastModified Then
                            If MsgBox("Update source TBD file?", MsgBoxStyle.OkCancel Or MsgBoxStyle.Question) <> MsgBoxResult.Ok Then Exit Sub
                        Else
                            MsgBox("Source TBD file unchanged.", MsgBoxStyle.Information)
                            Exit Sub
                        End If
                        Exit For
                    End If
                Next

                ProgressBar1.Value = 0
                lblProg.Text = ""
                tvwRpt.Visible = True
                lblRpt.Visible = True
                tvwRpt.Nodes.Clear()

                Dim bResult As Boolean = False

                For Each r As Run In frmMain.myProject.Runs

                    ' Or evaluates all three result sets. Any run holding a result on any file set
                    ' triggers the invalidation warning below.
                    If r.ActualFileSet.ResultSet IsNot Nothing Or
                   r.NotionalFileSet.ResultSet IsNot Nothing Or
                   r.ReferenceFileSet.ResultSet IsNot Nothing Then
                        bResult = True
                        Exit For
                    End If
                Next

                ' The import goes ahead when no results exist or when the user answers anything
                ' other than No. It runs as a single, non-repeating import, so
                ' importTBDObject_ImportComplete releases the controls straight after it.
                If Not bResult OrElse System.Windows.Forms.MessageBox.Show("Result data for runs will be invalidated - ok to import?",
                     "Warning",
                     MessageBoxButtons.YesNo,
                     MessageBoxIcon.Exclamation) <> System.Windows.Forms.DialogResult.No Then
                    ImportSourceTBD(newSource, frmMain.myProject, False)
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Imports one source TBD and blocks until the background import reports completion. bUpdate
    ''' keeps existing run results, and bRepeat makes the completion handler continue with the next
    ''' source set in tmpProj.
    ''' </summary>
    Public Sub ImportSourceTBD(ByVal mySource As String, ByVal myProj As Project, ByVal checkedT3Dpath As Boolean, Optional ByVal bUpdate As Boolean = False, Optional ByVal bRepeat As Boolean = False)
        Dim updatedTBD As Boolean

        tvwRpt.Visible = True
        lblRpt.Visible = True
        ' A missing file can be replaced by browsing. The default file name and the stored path
        ' both come from the source set at SubsetIndex, so this assumes the set being imported is
        ' the one at that index.
        If Not System.IO.File.Exists(mySource) Then
            If MsgBox($"Source TBD file path invalid for following file: {vbCrLf}{mySource}{vbCrLf}Specify new path for Source TBD file?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                With New OpenFileDialog()
                    .Filter = "tbd files (*.tbd)|*.tbd"
                    .FilterIndex = 1
                    .RestoreDirectory = True
                    .InitialDirectory = GetSetting("TasManager", "CurrentProject", "Path", "")
                    .FileName = myProj.Building.SourceSets(SubsetIndex).SourceTBD.FileName
                    If .ShowDialog = System.Windows.Forms.DialogResult.OK Then
                        mySource = .FileName
                        myProj.Building.SourceSets(SubsetIndex).SourceTBD.FilePath = mySource
                    Else
                        EndStoppedImportChain()
                        Exit Sub
                    End If
                End With
            Else
                EndStoppedImportChain()
                Exit Sub
            End If
        End If

        ' CheckSourceT3DPathOK also returns True when the user chooses to continue without the
        ' external zones check.
        If Not CheckSourceT3DPathOK(mySource, checkedT3Dpath) Then
            MsgBox("T3D file invalid. Please re-export source T3D into source TBD.")
            EndStoppedImportChain()
            Exit Sub
        End If

        ' Controls are locked only for the first set of a chain, and only after both checks pass.
        ' Later sets reuse the lock, and ReleaseImportControls removes it at the end.
        If SubsetIndex = 0 Then
            frmMain.LockControls()
            TheWizard.LockControls()
            btnSourceTBD.Enabled = False
            btnUpdateTBD.Enabled = False
        End If

        ' A fresh import discards every run's actual, notional and reference results; updates keep
        ' them.
        If Not bUpdate Then
            For Each r As Run In myProj.Runs
                r.ActualFileSet.ResultSet = Nothing
                r.NotionalFileSet.ResultSet = Nothing
                r.ReferenceFileSet.ResultSet = Nothing
            Next
        End If

        lblProg.Text = ""
        ProgressBar1.Value = 0
        ProgressBar1.Maximum = 8
        updatedTBD = True
        importTBDObject = New ImportTBDThread(mySource, myProj, lblProg, ProgressBar1, tvwRpt, bUpdate, bRepeat)
        ' The completion event also reaches importTBDObject_ImportComplete through Handles. The
        ' lambda only ends the wait loop below.
        AddHandler importTBDObject.ImportComplete, Sub() updatedTBD = False
        importTBDObject.Run()
        ' Polling every 250 ms with DoEvents keeps the UI responsive while the method waits for
        ' ImportComplete.
        While updatedTBD
            Threading.Thread.Sleep(250)
            Application.DoEvents()
        End While
        System.Console.WriteLine("Finished updating source TBD")
    End Sub

    ' Ends an update chain that stops before a later set is imported, releasing the controls
    ' locked by the first set.
    Private Sub EndStoppedImportChain()
        ' At SubsetIndex 0 nothing has been locked yet, because locking happens after the checks
        ' that can stop the import.
        If SubsetIndex = 0 Then Return
        tmpProj = Nothing
        ReleaseImportControls()
    End Sub

    ' Resets the import progress and gives the source TBD page, the wizard and the main window
    ' back, at the end of an import or of an update chain.
    Private Sub ReleaseImportControls()
        ' Resetting SubsetIndex to 0 makes the next import lock the controls again.
        SubsetIndex = 0
        ProgressBar1.Value = 0
        lblProg.Text = ""
        InitSourceTBDTree()
        btnSourceTBD.Enabled = True
        btnUpdateTBD.Enabled = True
        TheWizard.UnlockControls()
        frmMain.UnlockControls()
        frmMain.PopulateFileList()
        frmMain.CheckUpdated()
    End Sub

    ''' <summary>
    ''' Starts a chained update of every source set from the first, keeping run results. tmpProj
    ''' lets the completion handler find the next set. With no source sets, nothing is imported and
    ''' tmpProj is left set.
    ''' </summary>
    Public Sub UpdateSourceTBDs(ByVal myProj As Project)
        tvwRpt.Nodes.Clear()
        tmpProj = myProj
        SubsetIndex = 0

        ' Count is used as a condition: any non-zero count starts the chain.
        If myProj.Building.SourceSets.Count Then ImportSourceTBD(myProj.Building.SourceSets(SubsetIndex).SourceTBD.FilePath, myProj, False, True, True)
    End Sub

    ''' <summary>
    ''' Starts the evolve thread on the first source set after the dialog is accepted. Unlike
    ''' ImportSourceTBD, this method does not wait for the thread to finish.
    ''' </summary>
    Public Sub EvolveSourceTBD(ByVal myProj As Project, ByVal weatherName As String)
        Dim myDlg As New frmEvolveTBDDlg(weatherName)

        If myDlg.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            frmMain.LockControls()
            TheWizard.LockControls()
            btnSourceTBD.Enabled = False
            btnUpdateTBD.Enabled = False
            lblProg.Text = ""
            ProgressBar1.Value = 0
            ProgressBar1.Maximum = 8
            tvwRpt.Nodes.Clear()
            tmpProj = myProj
            SubsetIndex = 0
            evolveTBDObject = New EvolveTBDThread(myProj.Building.SourceSets(SubsetIndex).SourceTBD.FilePath, myProj, lblProg, ProgressBar1, tvwRpt)
            evolveTBDObject.Run()
        End If
    End Sub

    ''' <summary>
    ''' Opens the TBD through COM and checks that its recorded T3D file exists. It returns True when
    ''' the file exists, when a new T3D is chosen and saved into the TBD, or when the user continues
    ''' without the external zones check (No). It returns False on Cancel, a cancelled file picker
    ''' or any exception. The document is closed and released on every path.
    ''' </summary>
    Public Function CheckSourceT3DPathOK(ByVal strPath As String, ByVal checkedT3Dpath As Boolean) As Boolean
        Dim obj_tbd As TBD.TBDDocument = Nothing
        Try

            CheckSourceT3DPathOK = False

            obj_tbd = Nothing

            ' Creating the COM document is wrapped in Retry.RetryAction with the arguments 5 and
            ' 100.
            Retry.RetryAction(Sub() obj_tbd = New TBD.TBDDocument, 5, 100)

            obj_tbd.open(strPath)

            Dim myBuilding As TBD.Building = obj_tbd.Building

            Dim strMsg As String
            Dim strDir As String
            Dim myDlg As OpenFileDialog
            Dim msgResult As MsgBoxResult

            If Not System.IO.File.Exists(myBuilding.path3DFile) Then
                If Not checkedT3Dpath Then
                    strMsg = "The T3D file path is either blank or invalid. Click Yes to select the t3d file, No to continue without the external zones check and Cancel to return."
                Else
                    strMsg = "Select t3d file. Click Yes to select the t3d file, No to continue without the external zones check and Cancel to return."
                End If

                ' Automated tests skip the prompt and behave as if No was chosen.
                If frmMain.AutomatedTest Then
                    msgResult = MsgBoxResult.No
                    Console.WriteLine("The T3D file path is either blank or invalid. Continuing without external zones check.")
                Else
                    msgResult = MsgBox(strMsg, MsgBoxStyle.YesNoCancel)
                End If

                Select Case msgResult
                    Case MsgBoxResult.Yes
                        strDir = System.IO.Path.GetDirectoryName(strPath)

                        myDlg = New OpenFileDialog()
                        myDlg.Filter = "Tas 3D Modeller (*.t3d)|*.t3d"
                        myDlg.FilterIndex = 1
                        myDlg.RestoreDirectory = True
                        myDlg.InitialDirectory = strDir
                        myDlg.FileName = ""

                        If myDlg.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                            ' The chosen T3D path is saved into the TBD itself, so later checks of
                            ' this file pass without prompting.
                            myBuilding.path3DFile = myDlg.FileName
                            obj_tbd.save()
                            obj_tbd.close()
                            CheckSourceT3DPathOK = True
                            myBuilding = Nothing
                            FileAccess.ClearCOMObject(obj_tbd)
                            obj_tbd = Nothing
                        Else
                            myBuilding = Nothing
                            obj_tbd.close()
                            FileAccess.ClearCOMObject(obj_tbd)
                            obj_tbd = Nothing
                            Exit Function
                        End If
                    Case MsgBoxResult.No
                        CheckSourceT3DPathOK = True
                        myBuilding = Nothing
                        obj_tbd.close()
                        FileAccess.ClearCOMObject(obj_tbd)
                        obj_tbd = Nothing
                    Case Else
                        myBuilding = Nothing
                        obj_tbd.close()
                        FileAccess.ClearCOMObject(obj_tbd)
                        obj_tbd = Nothing
                        GC.Collect()
                        Exit Function
                End Select
            End If

            ' The branches above may already have released the document, hence the Nothing checks.
            myBuilding = Nothing
            If obj_tbd IsNot Nothing Then obj_tbd.close()

            If obj_tbd IsNot Nothing Then FileAccess.ClearCOMObject(obj_tbd)

            obj_tbd = Nothing
            CheckSourceT3DPathOK = True

        Catch ex As Exception
            MsgBox(ex.Message)
            If obj_tbd IsNot Nothing Then
                Try
                    obj_tbd.close()
                Catch
                End Try
                FileAccess.ClearCOMObject(obj_tbd)
                obj_tbd = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Rebuilds the source TBD tree with one node per source set, tagged with that set.
    ''' </summary>
    Private Sub InitSourceTBDTree()
        Dim ss As SourceSetNode

        sourceTBDModelField.Nodes.Clear()
        For Each s As SourceSet In frmMain.myProject.Building.SourceSets
            ss = New SourceSetNode
            ss.SourceSet = s
            ss.Tag = s
            ss.Image = imgList.Images("tbddoc")
            sourceTBDModelField.Nodes.Add(ss)
        Next

        tvaSourceTBD.Model = sourceTBDModelField
    End Sub

    ''' <summary>
    ''' In a repeating chain, each completion moves to the next source set and imports it, returning
    ''' without releasing the controls. Example: with three sets, completions at indices 0 and 1
    ''' start sets 1 and 2; after set 2, SubsetIndex becomes 3, which is not less than 3, so the
    ''' chain ends. Non-repeating imports release at once.
    ''' </summary>
    Private Sub importTBDObject_ImportComplete() Handles importTBDObject.ImportComplete
        If importTBDObject.bRepeatField Then
            SubsetIndex += 1
            ' tmpProj must be set by UpdateSourceTBDs before a repeating import starts.
            If SubsetIndex < tmpProj.Building.SourceSets.Count Then
                ImportSourceTBD(tmpProj.Building.SourceSets(SubsetIndex).SourceTBD.FilePath, tmpProj, False, True, True)
                Exit Sub
            Else
                tmpProj = Nothing
            End If
        End If
        ReleaseImportControls()
    End Sub


End Class
