' Works out, for the actual, notional and reference variants, which of six pipeline stages are
' already complete, which must run and which existing results become invalid, then checks the
' boxes to match. Unless a new run is chosen, SetupStages first reads the current run's three file
' sets and turns their building sets, TSD files, result sets, TPD data and PDFs into per-stage
' flags. It then forces each downstream flag off when an upstream one is incomplete. Next it takes
' the first and last stage the user checked for each variant, writes Done, Part or Skip into each
' checkbox's Tag, and lays Perform and Invalid over that range, followed by cross-variant
' dependencies and NA overrides. Only after every Tag state is settled does it copy Perform into
' the Checked property, with bUpdating raised for that final pass; Option Strict Off is what
' allows the late-bound SetState and state calls on the Object-typed Tag.
Option Strict Off
Imports System.IO
Imports UKBRData2021
Partial Public Class pnlGeneration
    Inherits UserControl

    Private Sub SetupStages(sender As CheckBox)

        ' The Integer flags are tri-state, with 1 meaning complete, -1 partial and 0 absent, while
        ' the Boolean flags below are two-state. All start at their absent value, so a new run,
        ' which skips the scan, leaves every stage unstarted.
        Dim actsimtbdexist As Integer = 0 'actual simulated tbd/epc exists
        Dim notsimtbdexist As Integer = 0 'notional simulated tbd/epc exists
        Dim refsimtbdexist As Integer = 0 'reference simulated tbd/epc exists

        Dim actgentbdexist As Integer = 0 'actual generated tbd/epc exists
        Dim notgentbdexist As Integer = 0 'notional generated tbd/epc exists
        Dim refgentbdexist As Integer = 0 'reference generated tbd/epc exists

        Dim actreport As Boolean = False 'actual results checklist exists
        Dim notreport As Boolean = False 'notional results checklist exists
        Dim refreport As Boolean = False 'reference results checklist exists

        Dim actgensimexist As Boolean = False 'actual system data generated
        Dim notgensimexist As Boolean = False 'notional system data generated
        Dim refgensimexist As Boolean = False 'reference system data generated

        Dim actsimsimexist As Boolean = False 'actual system data simulated
        Dim notsimsimexist As Boolean = False 'notional system data simulated
        Dim refsimsimexist As Boolean = False 'reference system data simulated

        Dim actgendocexist As Boolean = False 'actual doumentation generated
        Dim notgendocexist As Boolean = False 'notional documentation generated
        Dim refgendocexist As Boolean = False 'reference documentation generated

        ' A non-negative EnumValue picks one source set of the building. A negative one leaves
        ' sset as Nothing and selects the whole-building scan further down. The non-negative case
        ' later also turns every results, system and documentation stage to NA.
        Dim indx As Integer = CType(cmbSourceSets.SelectedItem, ComboItem).EnumValue 'specific source set to simulate
        Dim sset As SourceSet = Nothing
        ' This SourceSets entry is compared by reference with each building set's SourceSet in the
        ' specific-source-set scan.
        If indx >= 0 Then sset = frmMain.myProject.Building.SourceSets.Item(indx)

        ' When the new-run option is checked nothing existing is read, so all flags keep their
        ' initial absent values and every stage below starts as Skip.
        If Not radNew.Checked Then
            Dim fsa As FileSet = frmMain.myProject.CurrentRun.ActualFileSet
            Dim fsn As FileSet = frmMain.myProject.CurrentRun.NotionalFileSet
            Dim fsr As FileSet = frmMain.myProject.CurrentRun.ReferenceFileSet

            If Not sset Is Nothing Then
                'specific source set
                For fsc = 1 To 3
                    ' Passes 1, 2 and 3 take the actual, notional and reference file sets in turn
                    ' and apply the same tests to each.
                    Dim fsx As FileSet = Nothing
                    Dim fsgenexist As Integer = 0
                    Dim fssimexist As Integer = 0
                    Select Case fsc
                        Case 1 : fsx = fsa
                        Case 2 : fsx = fsn
                        Case 3 : fsx = fsr
                    End Select
                    ' The building set is matched to the chosen source set by object reference,
                    ' and finding it marks generation complete. Neither flag can become -1 on this
                    ' path, so a single source set never reports partial work.
                    For Each bset As BuildingSet In fsx.BuildingSet
                        If bset.SourceSet Is sset Then
                            fsgenexist = 1
                            ' With zero output groups any TSD file counts as simulated. Otherwise
                            ' the count must match exactly, so 3 groups with 2 TSD files leaves
                            ' fssimexist at 0, and so would 4 files.
                            If sset.NumberOutputGroups = 0 Then
                                If bset.TSDFiles.Count > 0 Then
                                    fssimexist = 1
                                End If
                            Else
                                If bset.TSDFiles.Count = sset.NumberOutputGroups Then
                                    fssimexist = 1
                                End If
                            End If
                            ' Only the first matching building set is considered.
                            Exit For
                        End If
                    Next
                    Select Case fsc
                        Case 1
                            actgentbdexist = fsgenexist
                            actsimtbdexist = fssimexist
                        Case 2
                            notgentbdexist = fsgenexist
                            notsimtbdexist = fssimexist
                        Case 3
                            refgentbdexist = fsgenexist
                            refsimtbdexist = fssimexist
                    End Select
                Next
            Else
                For fsc = 1 To 3
                    Dim fsx As FileSet = Nothing
                    Dim fsgenexist As Integer = 0
                    Dim fssimexist As Integer = 0
                    ' These holders for the checklist, generated and simulated system data are
                    ' filled only on this whole-building path, so a specific source set leaves
                    ' those stages False.
                    Dim fsgdchecklist As Boolean = False
                    Dim fssimchecklist As Boolean = False
                    Dim fssimsysdata As Boolean = False
                    Select Case fsc
                        Case 1 : fsx = fsa
                        Case 2 : fsx = fsn
                        Case 3 : fsx = fsr
                    End Select
                    'gen tbd/epc exists
                    If fsx.BuildingSet.Count = 0 Then
                        'no building set
                        fsgenexist = 0
                    ElseIf fsx.BuildingSet.Count <> frmMain.myProject.Building.SourceSets.Count Then
                        'counts differ -- something missing so can't be complete
                        fsgenexist = -1
                    Else
                        ' Equal counts are taken as fully generated. For example, 3 source sets
                        ' with 2 building sets gives -1 in the branch above, 3 with 3 gives 1, and
                        ' no building sets gives 0.
                        fsgenexist = 1
                    End If
                    ' Simulation is tallied only when something was generated. Each building set
                    ' adds 1 when its TSD files are complete, by the same rule as the
                    ' single-source-set path, and subtracts 1 otherwise.
                    If fsgenexist <> 0 Then
                        For Each xbset As BuildingSet In fsx.BuildingSet
                            If xbset.SourceSet.NumberOutputGroups = 0 Then
                                If xbset.TSDFiles.Count > 0 Then
                                    fssimexist += 1
                                Else
                                    fssimexist -= 1
                                End If
                            Else
                                If xbset.TSDFiles.Count = xbset.SourceSet.NumberOutputGroups Then
                                    fssimexist += 1
                                Else
                                    fssimexist -= 1
                                End If
                            End If
                        Next
                        ' The tally equals the count only when every set is complete, and equals
                        ' minus the count only when none is. For example, 4 building sets with 3
                        ' complete and 1 not gives 3 - 1 = 2, which is neither 4 nor -4, so
                        ' simulation is partial (-1).
                        If fssimexist = fsx.BuildingSet.Count Then
                            fssimexist = 1
                        ElseIf -fssimexist = fsx.BuildingSet.Count Then
                            fssimexist = 0
                        Else
                            fssimexist = -1
                        End If
                    End If
                    ' A results checklist exists when the file set has a ResultSet. System data
                    ' counts as generated when the TPD file path is non-empty, and as simulated
                    ' when the TPDx2021 template reports HasSimulated.
                    If Not fsx.ResultSet Is Nothing Then fsgdchecklist = True
                    If Not fsx.TPDFile.FilePath = "" Then fssimchecklist = True
                    If Not fsx.TPDxTemplate Is Nothing Then
                        If fsx.TPDxTemplate.HasSimulated Then fssimsysdata = True
                    End If
                    ' Results are stored per variant in the same order in which the file sets were
                    ' chosen above.
                    Select Case fsc
                        Case 1
                            actgentbdexist = fsgenexist
                            actsimtbdexist = fssimexist
                            actreport = fsgdchecklist
                            actgensimexist = fssimchecklist
                            actsimsimexist = fssimsysdata
                        Case 2
                            notgentbdexist = fsgenexist
                            notsimtbdexist = fssimexist
                            notreport = fsgdchecklist
                            notgensimexist = fssimchecklist
                            notsimsimexist = fssimsysdata
                        Case 3
                            refgentbdexist = fsgenexist
                            refsimtbdexist = fssimexist
                            refreport = fsgdchecklist
                            refgensimexist = fssimchecklist
                            refsimsimexist = fssimsysdata
                    End Select
                Next
                '* gen documentation exists
                'BRUKL report
                Try
                    'pdf exists
                    If File.Exists(fsa.ResultSet.BRUKLPDF.FilePath) Then
                        ' All three documentation flags come from the actual file set's ResultSet,
                        ' and its BRUKL PDF stands for both the actual and the notional
                        ' documentation.
                        actgendocexist = True
                        notgendocexist = True
                    End If
                    ' The EPC PDF in that same ResultSet marks the reference documentation. If
                    ' ResultSet or a PDF object is Nothing, the member access throws and the empty
                    ' Catch leaves any flag not yet set at False.
                    If File.Exists(fsa.ResultSet.EPCPDF.FilePath) Then
                        refgendocexist = True
                    End If
                Catch ex As Exception
                End Try
            End If
        End If

        ' This is the consistency pass for the actual variant: a later stage cannot stay complete
        ' when an earlier one is not, so missing or partial work clears every flag downstream of
        ' it. Some branches also clear notional system generation and reference system simulation,
        ' which this code ties to the actual results.
        If actgentbdexist = 0 Then
            'act tbd/epc does not exist so the results cannot exist
            actsimtbdexist = 0
            actreport = False
            actgensimexist = False
            actsimsimexist = False
            actgendocexist = False
        ElseIf actgentbdexist = -1 Then
            'act tbd/epc partially generated
            If actsimtbdexist = 1 Then
                ' A fully simulated set of building sets over a partial model is shown as partial
                ' simulation, and anything else is shown as absent.
                actsimtbdexist = -1
            Else
                actsimtbdexist = 0
            End If
            actreport = False
            actgensimexist = False
            actsimsimexist = False
            actgendocexist = False
        ElseIf Not actsimtbdexist = 1 Then
            actreport = False
            actgensimexist = False
            actsimsimexist = False
            actgendocexist = False
            notgensimexist = False
            refsimsimexist = False
        Else
            'act tbd/epc complete
            If actreport Then
                ' Each stage needs the one before it. No checklist clears system generation
                ' onward, no generated system data clears simulation and documentation, and no
                ' simulated system data clears only documentation; for example, a checklist with
                ' generated but unsimulated data keeps the first two flags and drops
                ' documentation.
                If actgensimexist Then
                    If actsimsimexist Then
                        'nothing to do
                    Else
                        actgendocexist = False
                    End If
                Else
                    ' Without actual generated system data the notional system generation is
                    ' cleared too, while the reference simulation flag is left as it is.
                    actsimsimexist = False
                    actgendocexist = False
                    notgensimexist = False
                End If
            Else
                ' A missing actual checklist clears both cross-variant flags as well as its own
                ' later stages.
                actgensimexist = False
                actsimsimexist = False
                actgendocexist = False
                notgensimexist = False
                refsimsimexist = False
            End If
        End If

        ' The notional variant follows the same rules. The reference model depends on the notional
        ' one, so an absent notional model also resets the reference generation flag; this is why
        ' the notional pass must run before the reference pass.
        If notgentbdexist = 0 Then
            'not tbd/epc does not exist so the results cannot exist
            notsimtbdexist = 0
            notreport = False
            notgensimexist = False
            notsimsimexist = False
            notgendocexist = False
            refgentbdexist = 0
        ElseIf notgentbdexist = -1 Then
            'not tbd/epc partially generated
            If notsimtbdexist = 1 Then
                notsimtbdexist = -1
            Else
                notsimtbdexist = 0
            End If
            notreport = False
            notgensimexist = False
            notsimsimexist = False
            notgendocexist = False
            ' With a partial notional model, a complete reference model is demoted to absent,
            ' while a partial one stays partial.
            If refgentbdexist = 1 Then
                refgentbdexist = 0
            End If
        ElseIf Not notsimtbdexist = 1 Then
            ' When the notional model is complete but not fully simulated, only the notional
            ' results chain is cleared, and unlike the actual pass no other variant is affected.
            notreport = False
            notgensimexist = False
            notsimsimexist = False
            notgendocexist = False
        Else
            'not tbd/epc complete
            If notreport Then
                If notgensimexist Then
                    If notsimsimexist Then
                        'nothing to do
                    Else
                        notgendocexist = False
                    End If
                Else
                    notsimsimexist = False
                    notgendocexist = False
                End If
            Else
                notgensimexist = False
                notsimsimexist = False
                notgendocexist = False
            End If
        End If

        ' The reference variant follows the same rules with no effect on the other two;
        ' refgentbdexist may already have been lowered by the notional pass.
        If refgentbdexist = 0 Then
            'ref tbd/epc does not exist so the results cannot exist
            refsimtbdexist = 0
            refreport = False
            refgensimexist = False
            refsimsimexist = False
            refgendocexist = False
        ElseIf refgentbdexist = -1 Then
            'ref tbd/epc partially generated
            If refsimtbdexist = 1 Then
                refsimtbdexist = -1
            Else
                refsimtbdexist = 0
            End If
            refreport = False
            refgensimexist = False
            refsimsimexist = False
            refgendocexist = False
        ElseIf Not refsimtbdexist = 1 Then
            refreport = False
            refgensimexist = False
            refsimsimexist = False
            refgendocexist = False
        Else
            'ref tbd/epc complete
            If refreport Then
                If refgensimexist Then
                    If refsimsimexist Then
                        'nothing to do
                    Else
                        refgendocexist = False
                    End If
                Else
                    refsimsimexist = False
                    refgendocexist = False
                End If
            Else
                refgensimexist = False
                refsimsimexist = False
                refgendocexist = False
            End If
        End If

        'first and last stage selected by the user for each variant
        Dim actfirst As Integer = -1
        Dim actlast As Integer = -1
        Dim notfirst As Integer = -1
        Dim notlast As Integer = -1
        Dim reffirst As Integer = -1
        Dim reflast As Integer = -1

        ' Stages are numbered 1 to 6 in pipeline order: model generation, model simulation,
        ' results checklist, system generation, system simulation and documentation. The tests run
        ' in ascending order, so first keeps the lowest checked stage, last ends at the highest,
        ' and -1 means nothing is checked. For example, checking only simulation and system
        ' generation gives first 2 and last 4, and stage 3 between them is still performed.
        If chkActGenTbd.Checked Then
            If actfirst = -1 Then actfirst = 1
            actlast = 1
        End If
        If chkActSimTbd.Checked Then
            If actfirst = -1 Then actfirst = 2
            actlast = 2
        End If
        If chkActRes.Checked Then
            If actfirst = -1 Then actfirst = 3
            actlast = 3
        End If
        If chkActGenSys.Checked Then
            If actfirst = -1 Then actfirst = 4
            actlast = 4
        End If
        If chkActSimSys.Checked Then
            If actfirst = -1 Then actfirst = 5
            actlast = 5
        End If
        If chkActGenDoc.Checked Then
            If actfirst = -1 Then actfirst = 6
            actlast = 6
        End If

        ' This is the same scan for the notional boxes.
        If chkNotGenTbd.Checked Then
            If notfirst = -1 Then notfirst = 1
            notlast = 1
        End If
        If chkNotSimTbd.Checked Then
            If notfirst = -1 Then notfirst = 2
            notlast = 2
        End If
        If chkNotRes.Checked Then
            If notfirst = -1 Then notfirst = 3
            notlast = 3
        End If
        If chkNotGenSys.Checked Then
            If notfirst = -1 Then notfirst = 4
            notlast = 4
        End If
        If chkNotSimSys.Checked Then
            If notfirst = -1 Then notfirst = 5
            notlast = 5
        End If
        If chkNotGenDoc.Checked Then
            If notfirst = -1 Then notfirst = 6
            notlast = 6
        End If

        ' This is the same scan for the reference boxes.
        If chkRefGenTbd.Checked Then
            If reffirst = -1 Then reffirst = 1
            reflast = 1
        End If
        If chkRefSimTbd.Checked Then
            If reffirst = -1 Then reffirst = 2
            reflast = 2
        End If
        If chkRefRes.Checked Then
            If reffirst = -1 Then reffirst = 3
            reflast = 3
        End If
        If chkRefGenSys.Checked Then
            If reffirst = -1 Then reffirst = 4
            reflast = 4
        End If
        If chkRefSimSys.Checked Then
            If reffirst = -1 Then reffirst = 5
            reflast = 5
        End If
        If chkRefGenDoc.Checked Then
            If reffirst = -1 Then reffirst = 6
            reflast = 6
        End If

        ' The existence flags become the base Tag states, with 1 as Done, -1 as Part and 0 as
        ' Skip. The range rules that follow may overwrite these states.
        If actgentbdexist = 1 Then
            chkActGenTbd.Tag.SetState(CheckBoxState.Done)
        ElseIf actgentbdexist = -1 Then
            chkActGenTbd.Tag.SetState(CheckBoxState.Part)
        Else
            chkActGenTbd.Tag.SetState(CheckBoxState.Skip)
        End If
        If notgentbdexist = 1 Then
            chkNotGenTbd.Tag.SetState(CheckBoxState.Done)
        ElseIf notgentbdexist = -1 Then
            chkNotGenTbd.Tag.SetState(CheckBoxState.Part)
        Else
            chkNotGenTbd.Tag.SetState(CheckBoxState.Skip)
        End If
        If refgentbdexist = 1 Then
            chkRefGenTbd.Tag.SetState(CheckBoxState.Done)
        ElseIf refgentbdexist = -1 Then
            chkRefGenTbd.Tag.SetState(CheckBoxState.Part)
        Else
            chkRefGenTbd.Tag.SetState(CheckBoxState.Skip)
        End If

        ' Simulation shows Part in two cases: the model is complete and only some building sets
        ' are simulated, or the model is partial and every existing building set is simulated. A
        ' partial model with mixed simulation shows Skip.
        If actsimtbdexist = 1 Then
            chkActSimTbd.Tag.SetState(CheckBoxState.Done)
        ElseIf actsimtbdexist = -1 Then
            chkActSimTbd.Tag.SetState(CheckBoxState.Part)
        Else
            chkActSimTbd.Tag.SetState(CheckBoxState.Skip)
        End If
        If notsimtbdexist = 1 Then
            chkNotSimTbd.Tag.SetState(CheckBoxState.Done)
        ElseIf notsimtbdexist = -1 Then
            chkNotSimTbd.Tag.SetState(CheckBoxState.Part)
        Else
            chkNotSimTbd.Tag.SetState(CheckBoxState.Skip)
        End If
        If refsimtbdexist = 1 Then
            chkRefSimTbd.Tag.SetState(CheckBoxState.Done)
        ElseIf refsimtbdexist = -1 Then
            chkRefSimTbd.Tag.SetState(CheckBoxState.Part)
        Else
            chkRefSimTbd.Tag.SetState(CheckBoxState.Skip)
        End If

        ' The four later stages have no partial form, so they can only be Done or Skip.
        If actreport Then
            chkActRes.Tag.SetState(CheckBoxState.Done)
        Else
            chkActRes.Tag.SetState(CheckBoxState.Skip)
        End If
        If notreport Then
            chkNotRes.Tag.SetState(CheckBoxState.Done)
        Else
            chkNotRes.Tag.SetState(CheckBoxState.Skip)
        End If
        If refreport Then
            chkRefRes.Tag.SetState(CheckBoxState.Done)
        Else
            chkRefRes.Tag.SetState(CheckBoxState.Skip)
        End If

        If actgensimexist Then
            chkActGenSys.Tag.SetState(CheckBoxState.Done)
        Else
            chkActGenSys.Tag.SetState(CheckBoxState.Skip)
        End If
        If notgensimexist Then
            chkNotGenSys.Tag.SetState(CheckBoxState.Done)
        Else
            chkNotGenSys.Tag.SetState(CheckBoxState.Skip)
        End If
        If refgensimexist Then
            chkRefGenSys.Tag.SetState(CheckBoxState.Done)
        Else
            chkRefGenSys.Tag.SetState(CheckBoxState.Skip)
        End If

        If actsimsimexist Then
            chkActSimSys.Tag.SetState(CheckBoxState.Done)
        Else
            chkActSimSys.Tag.SetState(CheckBoxState.Skip)
        End If
        If notsimsimexist Then
            chkNotSimSys.Tag.SetState(CheckBoxState.Done)
        Else
            chkNotSimSys.Tag.SetState(CheckBoxState.Skip)
        End If
        If refsimsimexist Then
            chkRefSimSys.Tag.SetState(CheckBoxState.Done)
        Else
            chkRefSimSys.Tag.SetState(CheckBoxState.Skip)
        End If

        If actgendocexist Then
            chkActGenDoc.Tag.SetState(CheckBoxState.Done)
        Else
            chkActGenDoc.Tag.SetState(CheckBoxState.Skip)
        End If
        If notgendocexist Then
            chkNotGenDoc.Tag.SetState(CheckBoxState.Done)
        Else
            chkNotGenDoc.Tag.SetState(CheckBoxState.Skip)
        End If
        If refgendocexist Then
            chkRefGenDoc.Tag.SetState(CheckBoxState.Done)
        Else
            chkRefGenDoc.Tag.SetState(CheckBoxState.Skip)
        End If

        ' A new run has nothing to build on, so any selection is extended back to stage 1, and the
        ' last stage stays as chosen.
        If radNew.Checked And Not actlast = -1 Then actfirst = 1
        If radNew.Checked And Not notlast = -1 Then notfirst = 1
        If radNew.Checked And Not reflast = -1 Then reffirst = 1

        '* set all rules for user state control

        For [variant] = 1 To 3
            ' The six stage boxes of the current variant are aliased so that one set of range
            ' rules serves all three variants.
            Dim firststage As Integer = -1 'first selected stage
            Dim laststage As Integer = -1 'last selected stage
            Dim tb As CheckBox = Nothing
            Dim ts As CheckBox = Nothing
            Dim tr As CheckBox = Nothing
            Dim gs As CheckBox = Nothing
            Dim ss As CheckBox = Nothing
            Dim gd As CheckBox = Nothing
            Select Case [variant]
                Case 1
                    firststage = actfirst
                    laststage = actlast
                    tb = chkActGenTbd
                    ts = chkActSimTbd
                    tr = chkActRes
                    gs = chkActGenSys
                    ss = chkActSimSys
                    gd = chkActGenDoc
                Case 2
                    firststage = notfirst
                    laststage = notlast
                    tb = chkNotGenTbd
                    ts = chkNotSimTbd
                    tr = chkNotRes
                    gs = chkNotGenSys
                    ss = chkNotSimSys
                    gd = chkNotGenDoc
                Case 3
                    firststage = reffirst
                    laststage = reflast
                    tb = chkRefGenTbd
                    ts = chkRefSimTbd
                    tr = chkRefRes
                    gs = chkRefGenSys
                    ss = chkRefSimSys
                    gd = chkRefGenDoc
            End Select

            ' Stages from first to last become Perform, and a Done stage after last becomes
            ' Invalid because its inputs are being regenerated. An earlier stage that is still
            ' Skip is pulled into Perform because the run needs it. For example, first 3 and last
            ' 4, with the model Done, simulation Skip and system simulation Done, gives Done,
            ' Perform, Perform, Perform, Invalid, and documentation becomes Invalid if it was
            ' Done.
            Select Case firststage
                Case 1
                    tb.Tag.SetState(CheckBoxState.Perform)
                    ' laststage is never below firststage because both come from the same
                    ' ascending scan, so each inner Select lists only the reachable values.
                    Select Case laststage
                        Case 1
                            If ts.Tag.state = CheckBoxState.Done Then ts.Tag.SetState(CheckBoxState.Invalid)
                            If tr.Tag.state = CheckBoxState.Done Then tr.Tag.SetState(CheckBoxState.Invalid)
                            If gs.Tag.state = CheckBoxState.Done Then gs.Tag.SetState(CheckBoxState.Invalid)
                            If ss.Tag.state = CheckBoxState.Done Then ss.Tag.SetState(CheckBoxState.Invalid)
                            If gd.Tag.state = CheckBoxState.Done Then gd.Tag.SetState(CheckBoxState.Invalid)
                        Case 2
                            ts.Tag.SetState(CheckBoxState.Perform)
                            If tr.Tag.state = CheckBoxState.Done Then tr.Tag.SetState(CheckBoxState.Invalid)
                            If gs.Tag.state = CheckBoxState.Done Then gs.Tag.SetState(CheckBoxState.Invalid)
                            If ss.Tag.state = CheckBoxState.Done Then ss.Tag.SetState(CheckBoxState.Invalid)
                            If gd.Tag.state = CheckBoxState.Done Then gd.Tag.SetState(CheckBoxState.Invalid)
                        Case 3
                            ts.Tag.SetState(CheckBoxState.Perform)
                            tr.Tag.SetState(CheckBoxState.Perform)
                            If gs.Tag.state = CheckBoxState.Done Then gs.Tag.SetState(CheckBoxState.Invalid)
                            If ss.Tag.state = CheckBoxState.Done Then ss.Tag.SetState(CheckBoxState.Invalid)
                            If gd.Tag.state = CheckBoxState.Done Then gd.Tag.SetState(CheckBoxState.Invalid)
                        Case 4
                            ts.Tag.SetState(CheckBoxState.Perform)
                            tr.Tag.SetState(CheckBoxState.Perform)
                            gs.Tag.SetState(CheckBoxState.Perform)
                            If ss.Tag.state = CheckBoxState.Done Then ss.Tag.SetState(CheckBoxState.Invalid)
                            If gd.Tag.state = CheckBoxState.Done Then gd.Tag.SetState(CheckBoxState.Invalid)
                        Case 5
                            ts.Tag.SetState(CheckBoxState.Perform)
                            tr.Tag.SetState(CheckBoxState.Perform)
                            gs.Tag.SetState(CheckBoxState.Perform)
                            ss.Tag.SetState(CheckBoxState.Perform)
                            If gd.Tag.state = CheckBoxState.Done Then gd.Tag.SetState(CheckBoxState.Invalid)
                        Case 6
                            ts.Tag.SetState(CheckBoxState.Perform)
                            tr.Tag.SetState(CheckBoxState.Perform)
                            gs.Tag.SetState(CheckBoxState.Perform)
                            ss.Tag.SetState(CheckBoxState.Perform)
                            gd.Tag.SetState(CheckBoxState.Perform)
                    End Select
                Case 2
                    ' Starting at simulation also re-runs a model that is Skip or Part, since
                    ' simulation needs the whole model. From stage 3 onward only Skip is promoted,
                    ' so an earlier Part stage stays Part.
                    If tb.Tag.state = CheckBoxState.Skip Or tb.Tag.state = CheckBoxState.Part Then tb.Tag.SetState(CheckBoxState.Perform)
                    ts.Tag.SetState(CheckBoxState.Perform)
                    Select Case laststage
                        Case 2
                            If tr.Tag.state = CheckBoxState.Done Then tr.Tag.SetState(CheckBoxState.Invalid)
                            If gs.Tag.state = CheckBoxState.Done Then gs.Tag.SetState(CheckBoxState.Invalid)
                            If ss.Tag.state = CheckBoxState.Done Then ss.Tag.SetState(CheckBoxState.Invalid)
                            If gd.Tag.state = CheckBoxState.Done Then gd.Tag.SetState(CheckBoxState.Invalid)
                        Case 3
                            tr.Tag.SetState(CheckBoxState.Perform)
                            If gs.Tag.state = CheckBoxState.Done Then gs.Tag.SetState(CheckBoxState.Invalid)
                            If ss.Tag.state = CheckBoxState.Done Then ss.Tag.SetState(CheckBoxState.Invalid)
                            If gd.Tag.state = CheckBoxState.Done Then gd.Tag.SetState(CheckBoxState.Invalid)
                        Case 4
                            tr.Tag.SetState(CheckBoxState.Perform)
                            gs.Tag.SetState(CheckBoxState.Perform)
                            If ss.Tag.state = CheckBoxState.Done Then ss.Tag.SetState(CheckBoxState.Invalid)
                            If gd.Tag.state = CheckBoxState.Done Then gd.Tag.SetState(CheckBoxState.Invalid)
                        Case 5
                            tr.Tag.SetState(CheckBoxState.Perform)
                            gs.Tag.SetState(CheckBoxState.Perform)
                            ss.Tag.SetState(CheckBoxState.Perform)
                            If gd.Tag.state = CheckBoxState.Done Then gd.Tag.SetState(CheckBoxState.Invalid)
                        Case 6
                            tr.Tag.SetState(CheckBoxState.Perform)
                            gs.Tag.SetState(CheckBoxState.Perform)
                            ss.Tag.SetState(CheckBoxState.Perform)
                            gd.Tag.SetState(CheckBoxState.Perform)
                    End Select
                Case 3
                    If tb.Tag.state = CheckBoxState.Skip Then tb.Tag.SetState(CheckBoxState.Perform)
                    If ts.Tag.state = CheckBoxState.Skip Then ts.Tag.SetState(CheckBoxState.Perform)
                    tr.Tag.SetState(CheckBoxState.Perform)
                    Select Case laststage
                        Case 3
                            If gs.Tag.state = CheckBoxState.Done Then gs.Tag.SetState(CheckBoxState.Invalid)
                            If ss.Tag.state = CheckBoxState.Done Then ss.Tag.SetState(CheckBoxState.Invalid)
                            If gd.Tag.state = CheckBoxState.Done Then gd.Tag.SetState(CheckBoxState.Invalid)
                        Case 4
                            gs.Tag.SetState(CheckBoxState.Perform)
                            If ss.Tag.state = CheckBoxState.Done Then ss.Tag.SetState(CheckBoxState.Invalid)
                            If gd.Tag.state = CheckBoxState.Done Then gd.Tag.SetState(CheckBoxState.Invalid)
                        Case 5
                            gs.Tag.SetState(CheckBoxState.Perform)
                            ss.Tag.SetState(CheckBoxState.Perform)
                            If gd.Tag.state = CheckBoxState.Done Then gd.Tag.SetState(CheckBoxState.Invalid)
                        Case 6
                            gs.Tag.SetState(CheckBoxState.Perform)
                            ss.Tag.SetState(CheckBoxState.Perform)
                            gd.Tag.SetState(CheckBoxState.Perform)
                    End Select
                Case 4
                    If tb.Tag.state = CheckBoxState.Skip Then tb.Tag.SetState(CheckBoxState.Perform)
                    If ts.Tag.state = CheckBoxState.Skip Then ts.Tag.SetState(CheckBoxState.Perform)
                    If tr.Tag.state = CheckBoxState.Skip Then tr.Tag.SetState(CheckBoxState.Perform)
                    gs.Tag.SetState(CheckBoxState.Perform)
                    Select Case laststage
                        Case 4
                            If ss.Tag.state = CheckBoxState.Done Then ss.Tag.SetState(CheckBoxState.Invalid)
                            If gd.Tag.state = CheckBoxState.Done Then gd.Tag.SetState(CheckBoxState.Invalid)
                        Case 5
                            ss.Tag.SetState(CheckBoxState.Perform)
                            If gd.Tag.state = CheckBoxState.Done Then gd.Tag.SetState(CheckBoxState.Invalid)
                        Case 6
                            ss.Tag.SetState(CheckBoxState.Perform)
                            gd.Tag.SetState(CheckBoxState.Perform)
                    End Select
                Case 5
                    If tb.Tag.state = CheckBoxState.Skip Then tb.Tag.SetState(CheckBoxState.Perform)
                    If ts.Tag.state = CheckBoxState.Skip Then ts.Tag.SetState(CheckBoxState.Perform)
                    If tr.Tag.state = CheckBoxState.Skip Then tr.Tag.SetState(CheckBoxState.Perform)
                    If gs.Tag.state = CheckBoxState.Skip Then gs.Tag.SetState(CheckBoxState.Perform)
                    ss.Tag.SetState(CheckBoxState.Perform)
                    Select Case laststage
                        Case 5
                            If gd.Tag.state = CheckBoxState.Done Then gd.Tag.SetState(CheckBoxState.Invalid)
                        Case 6
                            gd.Tag.SetState(CheckBoxState.Perform)
                    End Select
                Case 6
                    ' Starting at documentation performs every earlier Skip stage, and nothing can
                    ' be invalidated because no stage follows.
                    If tb.Tag.state = CheckBoxState.Skip Then tb.Tag.SetState(CheckBoxState.Perform)
                    If ts.Tag.state = CheckBoxState.Skip Then ts.Tag.SetState(CheckBoxState.Perform)
                    If tr.Tag.state = CheckBoxState.Skip Then tr.Tag.SetState(CheckBoxState.Perform)
                    If gs.Tag.state = CheckBoxState.Skip Then gs.Tag.SetState(CheckBoxState.Perform)
                    If ss.Tag.state = CheckBoxState.Skip Then ss.Tag.SetState(CheckBoxState.Perform)
                    gd.Tag.SetState(CheckBoxState.Perform)
                ' -1 means no box is checked for this variant, so its Tags keep the existence
                ' states set above.
                Case -1, 0
            End Select
        Next

        'if actual system simulation is in progress then existing notional system data is invalid
        If chkActSimSys.Tag.state = CheckBoxState.Perform And chkNotGenSys.Tag.state = CheckBoxState.Done Then
            ' Because this rule runs after the per-variant loop, it can override a notional Done
            ' state that the loop left in place.
            chkNotGenSys.Tag.SetState(CheckBoxState.Invalid) 'set not generation system info to invalid
            If chkNotSimSys.Tag.state = CheckBoxState.Done Then
                chkNotSimSys.Tag.SetState(CheckBoxState.Invalid) 'set not simulation system info to invalid
            End If
            If chkNotGenDoc.Tag.state = CheckBoxState.Done Then chkNotGenDoc.Tag.SetState(CheckBoxState.Invalid) 'set not generation results to invalid
            'now if not simulation in progress then cascade
            If chkNotSimSys.Tag.state = CheckBoxState.Perform Then
                ' A notional system simulation being performed needs its system data regenerated
                ' from the new actual results, so the Invalid generation stage is turned back into
                ' Perform.
                chkNotGenSys.Tag.SetState(CheckBoxState.Perform) 'then cascade generation
            End If
            If chkNotGenDoc.Tag.state = CheckBoxState.Perform Then
                ' Documentation being performed pulls both notional system stages into Perform,
                ' overriding the Invalid states just set.
                chkNotSimSys.Tag.setstate(CheckBoxState.Perform) 'then cascade generation and simulation
                chkNotGenSys.Tag.setstate(CheckBoxState.Perform)
            End If
        End If

        'if actual system generation is in progress then existing reference system simulation is invalid
        If chkActGenSys.Tag.state = CheckBoxState.Perform And chkRefSimSys.Tag.state = CheckBoxState.Done Then
            ' This mirrors the notional rule: the reference system simulation is invalidated, and
            ' it is re-run if reference documentation is being performed.
            chkRefSimSys.Tag.SetState(CheckBoxState.Invalid) 'set ref simulation system info to invalid
            If chkRefGenDoc.Tag.state = CheckBoxState.Done Then
                chkRefGenDoc.Tag.SetState(CheckBoxState.Invalid) 'set ref generation results to invalid
            End If
            'now if ref results in progress then cascade
            If chkRefGenDoc.Tag.state = CheckBoxState.Perform Then
                chkRefSimSys.Tag.SetState(CheckBoxState.Perform) 'then cascade ref results
            End If
        End If

        'if not doing notional generation then existing reference work is invalid
        If chkNotGenTbd.Tag.state <> CheckBoxState.Done And
            chkNotGenTbd.Tag.state <> CheckBoxState.Perform Then
            ' Only Done states are downgraded here, so reference stages already marked Perform or
            ' Skip are untouched and will still run or stay skipped.
            If chkRefGenTbd.Tag.state = CheckBoxState.Done Then chkRefGenTbd.Tag.SetState(CheckBoxState.Invalid)
            If chkRefSimTbd.Tag.state = CheckBoxState.Done Then chkRefSimTbd.Tag.SetState(CheckBoxState.Invalid)
            If chkRefRes.Tag.state = CheckBoxState.Done Then chkRefRes.Tag.SetState(CheckBoxState.Invalid)
            If chkRefGenSys.Tag.state = CheckBoxState.Done Then chkRefGenSys.Tag.SetState(CheckBoxState.Invalid)
            If chkRefSimSys.Tag.state = CheckBoxState.Done Then chkRefSimSys.Tag.SetState(CheckBoxState.Invalid)
            If chkRefGenDoc.Tag.state = CheckBoxState.Done Then chkRefGenDoc.Tag.SetState(CheckBoxState.Invalid)
        End If

        'if not doing act simulation system then existing notional work is invalid
        If chkActSimSys.Tag.state <> CheckBoxState.Done And
            chkActSimSys.Tag.state <> CheckBoxState.Perform Then
            ' Notional stages already marked Perform still run; only finished notional results
            ' that no longer have a matching actual simulation are invalidated.
            If chkNotGenSys.Tag.state = CheckBoxState.Done Then chkNotGenSys.Tag.SetState(CheckBoxState.Invalid)
            If chkNotSimSys.Tag.state = CheckBoxState.Done Then chkNotSimSys.Tag.SetState(CheckBoxState.Invalid)
            If chkNotGenDoc.Tag.state = CheckBoxState.Done Then chkNotGenDoc.Tag.SetState(CheckBoxState.Invalid)
        End If

        'if not doing act generation system then existing reference work is invalid
        If chkActGenSys.Tag.state <> CheckBoxState.Done And
            chkActGenSys.Tag.state <> CheckBoxState.Perform Then
            ' Reference system simulation and documentation depend on actual system generation,
            ' while the reference model stages depend on the notional model.
            If chkRefSimSys.Tag.state = CheckBoxState.Done Then chkRefSimSys.Tag.SetState(CheckBoxState.Invalid)
            If chkRefGenDoc.Tag.state = CheckBoxState.Done Then chkRefGenDoc.Tag.SetState(CheckBoxState.Invalid)

        End If

        'no reports for a specific source set
        If indx >= 0 Then
            ' A specific source set only produces model files, so every later stage in all
            ' variants becomes NA, overriding any Perform or Invalid set above, and the two model
            ' stages keep their states.
            chkActRes.Tag.SetState(CheckBoxState.NA)
            chkActGenSys.Tag.SetState(CheckBoxState.NA)
            chkActSimSys.Tag.SetState(CheckBoxState.NA)
            chkActGenDoc.Tag.SetState(CheckBoxState.NA)
            chkNotRes.Tag.SetState(CheckBoxState.NA)
            chkNotGenSys.Tag.SetState(CheckBoxState.NA)
            chkNotSimSys.Tag.SetState(CheckBoxState.NA)
            chkNotGenDoc.Tag.SetState(CheckBoxState.NA)
            chkRefRes.Tag.SetState(CheckBoxState.NA)
            chkRefGenSys.Tag.SetState(CheckBoxState.NA)
            chkRefSimSys.Tag.SetState(CheckBoxState.NA)
            chkRefGenDoc.Tag.SetState(CheckBoxState.NA)
        End If
        'no EPC if not required
        If Not frmMain.myProject.Building.DoEPCCalcs Then
            ' This override runs last, so when EPC calculations are off the whole reference column
            ' is NA, whatever the earlier rules decided.
            chkRefGenTbd.Tag.SetState(CheckBoxState.NA)
            chkRefSimTbd.Tag.SetState(CheckBoxState.NA)
            chkRefRes.Tag.SetState(CheckBoxState.NA)
            chkRefGenSys.Tag.SetState(CheckBoxState.NA)
            chkRefSimSys.Tag.SetState(CheckBoxState.NA)
            chkRefGenDoc.Tag.SetState(CheckBoxState.NA)
        End If

        'set checkbox controls to mirror states of checkboxstate
        bUpdating = True

        ' bUpdating stays True for this whole loop, so any handler that reads it during the
        ' CheckedChanged events raised by these assignments sees it set. Only Perform leaves a box
        ' checked, and Done, Part, Skip, Invalid and NA all uncheck it, so a user check beyond the
        ' last stage is cleared here.
        For Each det As CheckBoxDetails In chkDetails
            If det.state = CheckBoxState.Perform Then
                det.parent.Checked = True
            Else
                det.parent.Checked = False
            End If
        Next

        ' The flag is lowered only after every box has been synchronised with its Tag state.
        bUpdating = False

    End Sub

End Class
