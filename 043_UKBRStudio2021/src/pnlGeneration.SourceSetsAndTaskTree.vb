' Builds the generation task tree and its task list from the stage check boxes, and is compiled
' only when CONFIG is not "Starter". PopulateSourceSets fills the source-set filter whose selected
' value PopulateTree reads. PopulateTree disposes the previous tasks and report generator, then
' creates one folder node for each stage group that has a checked box. Under each folder it adds a
' child node and a generationObject for each checked building type. It then binds the model to
' tvwTasks, hooks every task and lowers each task's prerequisite value for stages whose check-box
' Tag state is Done. Tasks left at zero are marked Ready. The radNew handler sets the project's
' current run and rebuilds unless bUpdating is set.
#If CONFIG <> "Starter" Then
Imports UKBRStudio2021.HelperObjects
Imports System.Collections.ObjectModel
Imports System.Threading

Partial Public Class pnlGeneration
    Inherits System.Windows.Forms.UserControl


    ''' <summary>
    ''' The first item carries -1, meaning all source sets; each further item carries that source
    ''' set's position in SourceSets. With three source sets the values run -1, 0, 1, 2. With one or
    ''' no source set the combo is disabled and holds only the -1 item.
    ''' </summary>
    Public Sub PopulateSourceSets()
        Me.cmbSourceSets.Items.Clear()
        Me.cmbSourceSets.Items.Add(New ComboItem(-1, "Perform building steps for all sourcesets."))
        If frmMain.myProject.Building.SourceSets.Count > 1 Then
            Me.cmbSourceSets.Enabled = True

            For Each ss As UKBRData2021.SourceSet In frmMain.myProject.Building.SourceSets
                Me.cmbSourceSets.Items.Add(New ComboItem(frmMain.myProject.Building.SourceSets.IndexOf(ss), "Limit to building steps for """ & ss.SourceTBD.FileName & """ sourceset."))
            Next
        Else
            Me.cmbSourceSets.Enabled = False
        End If
        ' Every refill resets the selection to the all-source-sets item, so an earlier narrower
        ' choice is not kept.
        Me.cmbSourceSets.SelectedIndex = 0
    End Sub

    Public Sub PopulateTree()
        ' Clear the tree
        genModel.Nodes.Clear()

        ' Clear the list of tasks
        For Each child In tasks
            ' Old tasks are disposed before the list is emptied, so a rebuild never mixes tasks
            ' from two trees.
            child.Dispose()
        Next
        tasks.Clear()

        ' Make sure that only one report generator is out there.
        If rptGen IsNot Nothing Then
            ' The report generator is replaced on every rebuild, and each task created below
            ' receives the same new instance.
            rptGen.Dispose()
            rptGen = Nothing
        End If

        ' Get a new report generator
        rptGen = New pnlReports

        ' The value is -1 for all source sets or a source-set index; the per-source-set loops
        ' below compare it against IndexOf for each source set.
        Dim selSourceSet As Integer = DirectCast(Me.cmbSourceSets.SelectedItem, ComboItem).EnumValue
        Dim srcIndex As Integer
        If selSourceSet = -1 Then
            srcIndex = Me.cmbSourceSets.Items.Count - 1
        End If

        ' Generate all of the TBD nodes
        If chkActGenTbd.CheckState = 1 Or chkNotGenTbd.CheckState = 1 Or chkRefGenTbd.CheckState = 1 Then
            ' A stage folder is created only when at least one building type's box has CheckState
            ' 1, which is Checked; an Indeterminate box adds nothing.
            Dim tnTbd As HelperObjects.generationNode = New HelperObjects.generationNode("Generate Buildings", imgs.Images.Item("folder"), imgProgGreen, Me)
            tnTbd.SetState(HelperObjects.GenerationState.None)
            genModel.Nodes.Add(tnTbd)
            If chkActGenTbd.CheckState = 1 Then
                For Each ss In frmMain.myProject.Building.SourceSets
                    ' A negative selection lets every source set through; otherwise only the one
                    ' at the chosen index gets a node. With three source sets and index 1
                    ' selected, only the second produces a task.
                    If selSourceSet < 0 OrElse frmMain.myProject.Building.SourceSets.IndexOf(ss) = selSourceSet Then
                        Dim tn As HelperObjects.generationNode = New HelperObjects.generationNode("Actual: " & ss.SourceTBD.FileName, imgs.Images("line"), imgProgOrange, Me)
                        tnTbd.Nodes.Add(tn)
                        ' Each matching source set gets its own node and task. With three source
                        ' sets, all selected and all three boxes checked, this folder gets nine
                        ' children. The numeric second argument is the same for every source set
                        ' of one stage and building type.
                        Dim t As New generationObject(tn, 0, frmMain.myProject, HelperObjects.GenerationTask.TBDGenerate, GenBuildingType.Actual, ss, rptGen)
                        tasks.Add(t)
                    End If

                Next
            End If
            If chkNotGenTbd.CheckState = 1 Then
                For Each ss In frmMain.myProject.Building.SourceSets
                    If selSourceSet < 0 OrElse frmMain.myProject.Building.SourceSets.IndexOf(ss) = selSourceSet Then
                        ' Notional children are labelled with the NotionalTBD file name, while
                        ' Actual and Reference children use SourceTBD.
                        Dim tn As HelperObjects.generationNode = New HelperObjects.generationNode("Notional: " & ss.NotionalTBD.FileName, imgs.Images("line"), imgProgOrange, Me)
                        tnTbd.Nodes.Add(tn)
                        Dim t As New generationObject(tn, 0, frmMain.myProject, HelperObjects.GenerationTask.TBDGenerate, GenBuildingType.Notional, ss, rptGen)
                        tasks.Add(t)
                    End If
                Next
            End If
            If chkRefGenTbd.CheckState = 1 Then
                For Each ss In frmMain.myProject.Building.SourceSets
                    If selSourceSet < 0 OrElse frmMain.myProject.Building.SourceSets.IndexOf(ss) = selSourceSet Then
                        Dim tn As HelperObjects.generationNode = New HelperObjects.generationNode("Reference: " & ss.SourceTBD.FileName, imgs.Images("line"), imgProgOrange, Me)
                        tnTbd.Nodes.Add(tn)
                        ' Reference building generation is built with 2, whereas Actual and
                        ' Notional generation use 0.
                        Dim t As New generationObject(tn, 2, frmMain.myProject, HelperObjects.GenerationTask.TBDGenerate, GenBuildingType.Reference, ss, rptGen)
                        tasks.Add(t)
                    End If
                Next
            End If

        End If

        ' Generate all of the Simulate nodes
        If chkActSimTbd.CheckState = 1 Or chkNotSimTbd.CheckState = 1 Or chkRefSimTbd.CheckState = 1 Then
            ' Simulation follows the same filter and per-source-set layout as generation; the
            ' numbers used are 1, 2 and 4 for Actual, Notional and Reference.
            Dim tnTbd As HelperObjects.generationNode = New HelperObjects.generationNode("Simulate Buildings", imgs.Images.Item("folder"), imgProgGreen, Me)
            tnTbd.SetState(HelperObjects.GenerationState.None)
            genModel.Nodes.Add(tnTbd)
            If chkActSimTbd.CheckState = 1 Then
                For Each ss In frmMain.myProject.Building.SourceSets
                    If selSourceSet < 0 OrElse frmMain.myProject.Building.SourceSets.IndexOf(ss) = selSourceSet Then
                        Dim tn As HelperObjects.generationNode = New HelperObjects.generationNode("Actual: " & ss.SourceTBD.FileName, imgs.Images("line"), imgProgOrange, Me)
                        tnTbd.Nodes.Add(tn)
                        Dim t As New generationObject(tn, 1, frmMain.myProject, HelperObjects.GenerationTask.TBDSimulate, GenBuildingType.Actual, ss, rptGen)
                        tasks.Add(t)
                    End If
                Next
            End If
            If chkNotSimTbd.CheckState = 1 Then
                For Each ss In frmMain.myProject.Building.SourceSets
                    If selSourceSet < 0 OrElse frmMain.myProject.Building.SourceSets.IndexOf(ss) = selSourceSet Then
                        Dim tn As HelperObjects.generationNode = New HelperObjects.generationNode("Notional: " & ss.NotionalTBD.FileName, imgs.Images("line"), imgProgOrange, Me)
                        tnTbd.Nodes.Add(tn)
                        Dim t As New generationObject(tn, 2, frmMain.myProject, HelperObjects.GenerationTask.TBDSimulate, GenBuildingType.Notional, ss, rptGen)
                        tasks.Add(t)
                    End If
                Next
            End If
            If chkRefSimTbd.CheckState = 1 Then
                For Each ss In frmMain.myProject.Building.SourceSets
                    If selSourceSet < 0 OrElse frmMain.myProject.Building.SourceSets.IndexOf(ss) = selSourceSet Then
                        Dim tn As HelperObjects.generationNode = New HelperObjects.generationNode("Reference: " & ss.SourceTBD.FileName, imgs.Images("line"), imgProgOrange, Me)
                        tnTbd.Nodes.Add(tn)
                        Dim t As New generationObject(tn, 4, frmMain.myProject, HelperObjects.GenerationTask.TBDSimulate, GenBuildingType.Reference, ss, rptGen)
                        tasks.Add(t)
                    End If
                Next
            End If

        End If

        ' Do not create Retrieve results, generate systems, simulate systems, or other nodes if this is a source-set specific generation.
        If selSourceSet < 0 Then

            ' Generate all of the Results retrieval nodes
            If chkActRes.CheckState = 1 Or chkNotRes.CheckState = 1 Or chkRefRes.CheckState = 1 Then
                ' Results, system and documentation stages exist only for an all-source-sets run.
                ' Each checked building type gets a single node, not one per source set.
                Dim tnTbd As HelperObjects.generationNode = New HelperObjects.generationNode("Retrieve Results", imgs.Images.Item("folder"), imgProgGreen, Me)
                tnTbd.SetState(HelperObjects.GenerationState.None)
                genModel.Nodes.Add(tnTbd)
                If chkActRes.CheckState = 1 Then
                    Dim tn As HelperObjects.generationNode
                    tn = New HelperObjects.generationNode("Actual", imgs.Images("line"), imgProgOrange, Me)
                    tnTbd.Nodes.Add(tn)
                    ' A fresh collection of every source set is handed to each results task; no
                    ' filtering is needed, because this branch runs only when all source sets are
                    ' selected.
                    Dim sscoll As Collection(Of UKBRData2021.SourceSet) = New Collection(Of UKBRData2021.SourceSet)
                    For Each ss In frmMain.myProject.Building.SourceSets
                        sscoll.Add(ss)
                    Next
                    Dim t As New generationObject(tn, 8, frmMain.myProject, HelperObjects.GenerationTask.TBDResults, GenBuildingType.Actual, sscoll, rptGen)
                    tasks.Add(t)
                End If
                If chkNotRes.CheckState = 1 Then
                    Dim tn As HelperObjects.generationNode = New HelperObjects.generationNode("Notional", imgs.Images.Item("line"), imgProgOrange, Me)
                    tnTbd.Nodes.Add(tn)
                    Dim sscoll As Collection(Of UKBRData2021.SourceSet) = New Collection(Of UKBRData2021.SourceSet)
                    For Each ss In frmMain.myProject.Building.SourceSets
                        sscoll.Add(ss)
                    Next

                    Dim t As New generationObject(tn, 16, frmMain.myProject, HelperObjects.GenerationTask.TBDResults, GenBuildingType.Notional, sscoll, rptGen)
                    tasks.Add(t)
                End If
                If chkRefRes.CheckState = 1 Then
                    Dim tn As HelperObjects.generationNode = New HelperObjects.generationNode("Reference", imgs.Images.Item("line"), imgProgOrange, Me)
                    tnTbd.Nodes.Add(tn)
                    Dim sscoll As Collection(Of UKBRData2021.SourceSet) = New Collection(Of UKBRData2021.SourceSet)
                    For Each ss In frmMain.myProject.Building.SourceSets
                        sscoll.Add(ss)
                    Next

                    Dim t As New generationObject(tn, 32, frmMain.myProject, HelperObjects.GenerationTask.TBDResults, GenBuildingType.Reference, sscoll, rptGen)
                    tasks.Add(t)
                End If
            End If

            ' Generate all of the Generate system nodes
            If chkActGenSys.CheckState = 1 Or chkNotGenSys.CheckState = 1 Or chkRefGenSys.CheckState = 1 Then
                Dim tnTbd As HelperObjects.generationNode = New HelperObjects.generationNode("Generate Systems", imgs.Images.Item("folder"), imgProgGreen, Me)
                tnTbd.SetState(HelperObjects.GenerationState.None)
                genModel.Nodes.Add(tnTbd)
                If chkActGenSys.CheckState = 1 Then
                    ' System and documentation children use the blue progress image, are set to
                    ' the None state explicitly, and use the generationObject constructor that
                    ' takes no source set.
                    Dim tn As HelperObjects.generationNode = New HelperObjects.generationNode("Actual", imgs.Images.Item("line"), imgProgBlu, Me)
                    tn.SetState(HelperObjects.GenerationState.None)
                    tnTbd.Nodes.Add(tn)
                    Dim t As New generationObject(tn, 64, frmMain.myProject, HelperObjects.GenerationTask.TPDGenerate, GenBuildingType.Actual, rptGen)
                    tasks.Add(t)
                End If
                If chkNotGenSys.CheckState = 1 Then
                    Dim tn As HelperObjects.generationNode = New HelperObjects.generationNode("Notional", imgs.Images.Item("line"), imgProgBlu, Me)
                    tn.SetState(HelperObjects.GenerationState.None)
                    tnTbd.Nodes.Add(tn)
                    ' Notional system generation is built with 4224, which is 128 + 4096; these
                    ' are the two amounts the dependency pass below can subtract from its PreReq.
                    Dim t As New generationObject(tn, 4224, frmMain.myProject, HelperObjects.GenerationTask.TPDGenerate, GenBuildingType.Notional, rptGen)
                    tasks.Add(t)
                End If
                If chkRefGenSys.CheckState = 1 Then
                    Dim tn As HelperObjects.generationNode = New HelperObjects.generationNode("Reference", imgs.Images.Item("line"), imgProgBlu, Me)
                    tn.SetState(HelperObjects.GenerationState.None)
                    tnTbd.Nodes.Add(tn)
                    Dim t As New generationObject(tn, 256, frmMain.myProject, HelperObjects.GenerationTask.TPDGenerate, GenBuildingType.Reference, rptGen)
                    tasks.Add(t)
                End If
            End If

            ' Generate all of the Simulate TPD nodes
            If chkActSimSys.CheckState = 1 Or chkNotSimSys.CheckState = 1 Or chkRefSimSys.CheckState = 1 Then
                Dim tnTbd As HelperObjects.generationNode = New HelperObjects.generationNode("Simulate Systems", imgs.Images.Item("folder"), imgProgGreen, Me)
                tnTbd.SetState(HelperObjects.GenerationState.None)
                genModel.Nodes.Add(tnTbd)
                If chkActSimSys.CheckState = 1 Then
                    Dim tn As HelperObjects.generationNode = New HelperObjects.generationNode("Actual", imgs.Images.Item("line"), imgProgBlu, Me)
                    tn.SetState(HelperObjects.GenerationState.None)
                    tnTbd.Nodes.Add(tn)
                    Dim t As New generationObject(tn, 512, frmMain.myProject, HelperObjects.GenerationTask.TPDSimulate, GenBuildingType.Actual, rptGen)
                    tasks.Add(t)
                End If
                If chkNotSimSys.CheckState = 1 Then
                    Dim tn As HelperObjects.generationNode = New HelperObjects.generationNode("Notional", imgs.Images.Item("line"), imgProgBlu, Me)
                    tn.SetState(HelperObjects.GenerationState.None)
                    tnTbd.Nodes.Add(tn)
                    Dim t As New generationObject(tn, 1024, frmMain.myProject, HelperObjects.GenerationTask.TPDSimulate, GenBuildingType.Notional, rptGen)
                    tasks.Add(t)
                End If
                If chkRefSimSys.CheckState = 1 Then
                    Dim tn As HelperObjects.generationNode = New HelperObjects.generationNode("Reference", imgs.Images.Item("line"), imgProgBlu, Me)
                    tn.SetState(HelperObjects.GenerationState.None)
                    tnTbd.Nodes.Add(tn)
                    ' Reference system simulation is built with 2560, which is 512 + 2048; these
                    ' are the two amounts the dependency pass below can subtract from its PreReq.
                    Dim t As New generationObject(tn, 2560, frmMain.myProject, HelperObjects.GenerationTask.TPDSimulate, GenBuildingType.Reference, rptGen)
                    tasks.Add(t)
                End If
            End If

            ' Generate all of the documentation nodes
            If chkActGenDoc.CheckState = 1 Or chkNotGenDoc.CheckState = 1 Or chkRefGenDoc.CheckState = 1 Then
                Dim tnTbd As HelperObjects.generationNode = New HelperObjects.generationNode("Generate Documentation", imgs.Images.Item("folder"), imgProgGreen, Me)
                tnTbd.SetState(HelperObjects.GenerationState.None)
                genModel.Nodes.Add(tnTbd)
                If chkActGenDoc.CheckState = 1 Then
                    Dim tn As HelperObjects.generationNode = New HelperObjects.generationNode("Actual", imgs.Images.Item("line"), imgProgBlu, Me)
                    tn.SetState(HelperObjects.GenerationState.None)
                    tnTbd.Nodes.Add(tn)
                    Dim t As New generationObject(tn, 4096, frmMain.myProject, HelperObjects.GenerationTask.GenDoc, GenBuildingType.Actual, rptGen)
                    tasks.Add(t)
                End If
                If chkNotGenDoc.CheckState = 1 Then
                    Dim tn As HelperObjects.generationNode = New HelperObjects.generationNode("Notional", imgs.Images.Item("line"), imgProgBlu, Me)
                    tn.SetState(HelperObjects.GenerationState.None)
                    tnTbd.Nodes.Add(tn)
                    Dim t As New generationObject(tn, 8192, frmMain.myProject, HelperObjects.GenerationTask.GenDoc, GenBuildingType.Notional, rptGen)
                    tasks.Add(t)
                End If
                If chkRefGenDoc.CheckState = 1 Then
                    Dim tn As HelperObjects.generationNode = New HelperObjects.generationNode("Reference", imgs.Images.Item("line"), imgProgBlu, Me)
                    tn.SetState(HelperObjects.GenerationState.None)
                    tnTbd.Nodes.Add(tn)
                    Dim t As New generationObject(tn, 16384, frmMain.myProject, HelperObjects.GenerationTask.GenDoc, GenBuildingType.Reference, rptGen)
                    tasks.Add(t)
                End If
            End If

        End If

        ' The model is bound only after every node exists, and ExpandAll makes each child visible
        ' under its folder.
        Me.tvwTasks.Model = genModel
        Me.tvwTasks.ExpandAll()

        ' Add the building-continuing stage dependencies
        For Each t In tasks
            ' Every task starts Queued and is hooked, and the delegate Hook returns is kept in the
            ' delegates field.
            Dim disposableDel As generationObject.WindowProcDelegate
            t.State = GenerationState.Queued
            disposableDel = t.Hook()
            delegates.Add(disposableDel)
            ' Prerequisites are released from the state held in each check box's Tag, so a stage
            ' already marked Done lets the next stage start without running it again.
            Select Case t.BuildingType
                Case GenBuildingType.Actual
                    Select Case t.TaskType
                        Case HelperObjects.GenerationTask.TBDGenerate
                            ' This has no dependencies
                        Case HelperObjects.GenerationTask.TBDSimulate
                            ' The Actual chain runs generate, simulate, results, system
                            ' generation, system simulation, documentation; each step is released
                            ' entirely, by setting PreReq to 0, once the box for the step before
                            ' it is Done.
                            If chkActGenTbd.Tag.state = CheckBoxState.Done Then
                                t.PreReq = 0
                            End If
                        Case HelperObjects.GenerationTask.TBDResults
                            If chkActSimTbd.Tag.state = CheckBoxState.Done Then
                                t.PreReq = 0
                            End If
                        Case HelperObjects.GenerationTask.TPDGenerate
                            If chkActRes.Tag.state = CheckBoxState.Done Then
                                t.PreReq = 0
                            End If
                        Case HelperObjects.GenerationTask.TPDSimulate
                            If chkActGenSys.Tag.state = CheckBoxState.Done Then
                                t.PreReq = 0
                            End If
                        Case HelperObjects.GenerationTask.GenDoc
                            If chkActSimSys.Tag.state = CheckBoxState.Done Then
                                t.PreReq = 0
                            End If
                    End Select
                Case GenBuildingType.Notional
                    Select Case t.TaskType
                        Case HelperObjects.GenerationTask.TBDGenerate
                            ' This has no dependencies
                        Case HelperObjects.GenerationTask.TBDSimulate
                            If chkNotGenTbd.Tag.state = CheckBoxState.Done Then
                                t.PreReq = 0
                            End If
                        Case HelperObjects.GenerationTask.TBDResults
                            If chkNotSimTbd.Tag.state = CheckBoxState.Done Then
                                t.PreReq = 0
                            End If
                        Case HelperObjects.GenerationTask.TPDGenerate
                            If chkNotRes.Tag.state = CheckBoxState.Done Then
                                ' Notional system generation needs two things: 128 is removed when
                                ' Notional results are Done and 4096 when Actual system simulation
                                ' is Done. Starting from 4224 it reaches zero only when both
                                ' apply; with just one it stays Queued.
                                t.PreReq -= 128
                            End If
                            If chkActSimSys.Tag.state = CheckBoxState.Done Then
                                t.PreReq -= 4096
                            End If
                        Case HelperObjects.GenerationTask.TPDSimulate
                            If chkNotGenSys.Tag.state = CheckBoxState.Done Then
                                t.PreReq = 0
                            End If
                        Case HelperObjects.GenerationTask.GenDoc
                            If chkNotSimSys.Tag.state = CheckBoxState.Done Then
                                t.PreReq = 0
                            End If
                    End Select
                Case GenBuildingType.Reference
                    Select Case t.TaskType
                        Case HelperObjects.GenerationTask.TBDGenerate
                            ' Reference building generation waits on Notional building generation
                            ' rather than on any Reference stage.
                            If chkNotGenTbd.Tag.state = CheckBoxState.Done Then
                                t.PreReq = 0
                            End If
                        Case HelperObjects.GenerationTask.TBDSimulate
                            If chkRefGenTbd.Tag.state = CheckBoxState.Done Then
                                t.PreReq = 0
                            End If
                        Case HelperObjects.GenerationTask.TBDResults
                            If chkRefSimTbd.Tag.state = CheckBoxState.Done Then
                                t.PreReq = 0
                            End If
                        Case HelperObjects.GenerationTask.TPDGenerate
                            If chkRefRes.Tag.state = CheckBoxState.Done Then
                                t.PreReq = 0
                            End If
                        Case HelperObjects.GenerationTask.TPDSimulate
                            ' Reference system simulation loses 512 when Actual system generation
                            ' is Done and 2048 when Reference system generation is Done. From 2560
                            ' it reaches zero only when both are Done.
                            If chkActGenSys.Tag.state = CheckBoxState.Done Then
                                t.PreReq -= 512
                            End If
                            If chkRefGenSys.Tag.state = CheckBoxState.Done Then
                                t.PreReq -= 2048
                            End If
                        Case HelperObjects.GenerationTask.GenDoc
                            If chkRefSimSys.Tag.state = CheckBoxState.Done Then
                                t.PreReq = 0
                            End If
                    End Select
            End Select

            ' Only a PreReq of exactly zero moves a task from Queued to Ready. Actual and Notional
            ' building generation are not changed above, so they become Ready only if their PreReq
            ' is already zero.
            If t.PreReq = 0 Then
                t.State = GenerationState.Ready
            End If

        Next
    End Sub
    ''' <summary>
    ''' Runs whenever radNew is checked or unchecked. Unchecking it means overwrite was chosen, so
    ''' the run stored in the selected combo Node's Tag becomes the project's current run.
    ''' </summary>
    Private Sub chkActual_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radNew.CheckedChanged
        If Me.radNew.Checked Then
            ' They're just starting a new run
            frmMain.myProject.CurrentRun = Nothing
        Else
            ' They want to continue an existing run.
            frmMain.myProject.CurrentRun = Me.cmbExistingRun.SelectedItem.Tag
        End If

        ' Skipped while Init is running, because Init calls SetupStages and PopulateTree itself
        ' once the combos are filled.
        If bUpdating = False Then
            ' This has already been done by PopResults, but quick to re-do just in case
            SetupStages(Nothing)

            ' Set up the tree
            PopulateTree()
        End If

    End Sub
End Class
#End If
