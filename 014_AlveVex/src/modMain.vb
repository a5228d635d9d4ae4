' Holds three module-wide lists. ImportAirsideStuff fills thisSystemList and thisExchList from
' every TPD system. ImportPlantStuff fills thisPlantEqList from boilers, water source chillers and
' air source heat pumps. Both imports restore saved choices from the energy centre's DataStore
' under a key prefix plus the component GUID. CheckInputsGood validates the grid's systems before
' anything is written; ApplyFanChangesToTPD runs CalcAshraeSFP and sets fan pressures,
' efficiencies and Lua modifiers, ApplyExchangerChangesToTPD runs CheckEnableBaselineHR and sets
' exchanger efficiencies, and ApplyPlantChangesToTPD adds plant Lua modifiers, while
' ApplyAirsideDataStore and ApplyPlantDataStore write back the keys the imports read.
Option Explicit On
Imports System.Collections.ObjectModel

Module modMain
    ''' <summary>
    ''' One entry per TPD system in every plant room, rebuilt from scratch on each
    ''' ImportAirsideStuff call. It is filled in the same loop as thisExchList, so the two lists
    ''' have the same length and order.
    ''' </summary>
    Public thisSystemList As List(Of clsBaselineSystem)
    ''' <summary>
    ''' One clsExchangerInfo per system, including systems with no baseline type.
    ''' ApplyExchangerChangesToTPD and ApplyAirsideDataStore walk it directly, and CheckInputsGood
    ''' reads its climate zones.
    ''' </summary>
    Public thisExchList As List(Of clsExchangerInfo)
    ''' <summary>
    ''' Filled by ImportPlantStuff with boilers, water source chillers and air source heat pumps
    ''' only, so any other plant component is never written by ApplyPlantDataStore or
    ''' ApplyPlantChangesToTPD.
    ''' </summary>
    Public thisPlantEqList As List(Of clsPlantEquipment)
    ''' <summary>
    ''' Returns True only when every system in the airside grid that has a baseline type passes the
    ''' fan, optimiser, damper and flow checks, and no exchanger entry pairs climate zone 0 with an
    ''' older regs version. Checking stops at the first failure, which is shown through
    ''' SecondChanceApply before False is returned, so one call reports one problem. Systems come
    ''' from the grid's data source, not from thisSystemList, so the checks see whatever objects the
    ''' grid is bound to.
    ''' </summary>
    Function CheckInputsGood() As Boolean       'need to check multiple fans have identical design flow and enables are correct
        Try
            Dim thisDesignFlow As Double = 0
            ' Both flow variables are reused across systems. A lastDesignFlow left from an earlier
            ' system is never compared, because the first fan of each system is excluded from the
            ' comparison below.
            Dim lastDesignFlow As Double = 0
            Dim fanMultipleFail As Boolean = False
            Dim hasAHU As Boolean = False
            Dim sysType As modEnums.BaselineSystemType = modEnums.BaselineSystemType.NoneSelected
            ' If the data source is not a sequence of clsBaselineSystem, the cast or the loop
            ' throws. The Catch at the end swallows the exception and the function returns its
            ' default False with no message.
            For Each thisSys As clsBaselineSystem In CType(theAirSideForm.PanelFans.datagridSys.DataSource, IEnumerable)
                ' GeneraliseType folds each specific baseline number into one of four families, so
                ' the branches below only test sys1or2, sys9or10, BL_CAV and BL_VAV. An
                ' unrecognised BLType throws inside it and also ends in the silent False.
                sysType = modMain.GeneraliseType(thisSys.BLType)
                ' Systems with no baseline type are skipped entirely, including the equal design
                ' flow check, and they do not count towards hasAHU.
                If sysType <> modEnums.BaselineSystemType.NoneSelected Then
                    hasAHU = True
                    ' CAV and VAV systems need a fan horsepower option, a fan efficiency method
                    ' and one to three fans. Because this is an ElseIf chain, a system that lacks
                    ' both an option and a method is reported only for the option.
                    If sysType = modEnums.BaselineSystemType.BL_CAV OrElse sysType = modEnums.BaselineSystemType.BL_VAV Then
                        If thisSys.Opt = modEnums.FanHPOption.NoneSelected Then
                            SecondChanceApply(modMisc.FmtStr("FMT_NoFanHPCalcMethod", thisSys.Name))
                            Return False
                        ElseIf thisSys.FanEffMethod = modEnums.FanEffMethod.NoneSelected Then
                            SecondChanceApply(modMisc.FmtStr("FMT_NoFanEffMethod", thisSys.Name))
                            Return False
                        ElseIf thisSys.TPDFans.Count = 0 Then
                            SecondChanceApply(modMisc.FmtStr("FMT_NoFansFoundForSystem", thisSys.Name))
                            Return False
                        ElseIf thisSys.TPDFans.Count > 3 Then
                            SecondChanceApply(modMisc.FmtStr("FMT_TooManyFansInSystem", thisSys.Name))
                            Return False
                        ElseIf thisSys.DAF = 0 AndAlso (thisSys.Opt = modEnums.FanHPOption.EnterValue OrElse modMisc.IsEnterValueMethod(thisSys.FanEffMethod)) Then
                            SecondChanceApply(modMisc.FmtStr("FMT_SystemHasADesignFlowRateOfZero", thisSys.Name))
                            Return False
                        End If
                    ElseIf sysType = modEnums.BaselineSystemType.sys1or2 Then
                        If thisSys.TPDFans.Count = 0 Then
                            SecondChanceApply(modMisc.FmtStr("FMT_NoFansFoundForSystem", thisSys.Name))
                            Return False
                        End If
                    ElseIf sysType = modEnums.BaselineSystemType.sys9or10 Then
                        If thisSys.TPDFans.Count = 0 Then
                            SecondChanceApply(modMisc.FmtStr("FMT_NoFansFoundForSystem", thisSys.Name))
                            Return False
                        ElseIf thisSys.TPDFans.Count > 2 Then
                            SecondChanceApply(modMisc.FmtStr("FMT_TooManyFansInSystem", thisSys.Name))
                            Return False
                        End If
                    Else
                        ' The exception thrown here lands in this function's own Catch. After
                        ' UnexpectedError reports 0015, the caller gets False without
                        ' SecondChanceApply being offered.
                        modMisc.UnexpectedError("0015")
                        Throw New Exception
                    End If

                    ' ApplyFanChangesToTPD splits VAV pressure between a supply fan at 1 -
                    ' ExtractFanIndex and an extract fan at ExtractFanIndex. Outside sys11 it also
                    ' writes to the first extract damper and the first optimiser. These checks
                    ' keep those indexes in range. With the three-fan limit above, a VAV system
                    ' passes with two or three fans.
                    If sysType = modEnums.BaselineSystemType.BL_VAV Then
                        If thisSys.TPDEconomisers.Count = 0 Then
                            SecondChanceApply(modMisc.FmtStr("FMT_NoOptimiserFoundForSystem", thisSys.Name))
                            Return False
                        ElseIf thisSys.TPDEconomisers.Count > 1 Then
                            SecondChanceApply(modMisc.FmtStr("FMT_TooManyOptimisersInSystem", thisSys.Name))
                            Return False
                        End If
                        ' BLsys11 is the only VAV type whose damper layout and extract fan are not
                        ' checked. This matches ApplyFanChangesToTPD, which skips the
                        ' supply/extract split for it.
                        If thisSys.BLType <> modEnums.BaselineSystemType.BLsys11 Then
                            ' Exactly one damper directly in the system and one supply damper per
                            ' zone are required. For example, three zones with three supply
                            ' dampers and one extract damper pass. Three zones with two supply
                            ' dampers, or any layout with two extract dampers, fail.
                            If thisSys.TPDExtractDampers.Count <> 1 OrElse thisSys.TPDSupplyDampers.Count < 1 OrElse thisSys.TPDSupplyDampers.Count <> thisSys.TPDZones.Count Then
                                SecondChanceApply(modMisc.FmtStr("FMT_UnrecognisedDamperSetupInVAVSystem", thisSys.Name))
                                Return False
                            End If
                        End If
                        ' A two-way split needs a supply fan and an extract fan, so a single-fan
                        ' VAV system is refused here even though it passed the CAV/VAV fan count
                        ' above. This test applies to BLsys11 as well.
                        If thisSys.TPDFans.Count < 2 Then
                            SecondChanceApply(modMisc.FmtStr("FMT_NotEnoughFansInVAVSystem", thisSys.Name))
                            Return False
                        End If
                        ' ExtractFanIndex stays -1 when ImportAirsideStuff found no duct from the
                        ' first extract damper straight into fan 0 or fan 1. In that case
                        ' ApplyFanChangesToTPD would address fans -1 and 2.
                        If thisSys.BLType <> modEnums.BaselineSystemType.BLsys11 AndAlso thisSys.ExtractFanIndex = -1 Then
                            SecondChanceApply(modMisc.FmtStr("FMT_CouldNotIdentifyExtractFanInVAVSystem", thisSys.Name))
                            Return False
                        End If
                    End If
                    ' All fans of a checked system must share one design flow, compared as exact
                    ' Doubles: 2.5 and 2.5 pass, while 2.5 and 2.51 fail. ImportAirsideStuff takes
                    ' the largest fan design flow as the system DAF, so this check keeps that DAF
                    ' equal to each fan's own flow.
                    For Each thisFan As TPD.Fan In thisSys.TPDFans
                        thisDesignFlow = CDbl(thisFan.DesignFlowRate.Value)
                        ' The first fan is matched by reference and only seeds lastDesignFlow, so
                        ' a value carried over from the previous system never causes a mismatch.
                        If thisFan IsNot thisSys.TPDFans.Item(0) Then
                            If thisDesignFlow <> lastDesignFlow Then
                                SecondChanceApply(modMisc.FmtStr("FMT_InconsistentDesignFlowRateForFansInSystem", thisSys.Name))
                                Return False
                            End If
                        End If
                        lastDesignFlow = thisDesignFlow
                    Next
                End If
            Next
            ' At least one system in the grid must have a baseline type. A grid of only unassigned
            ' systems gets its own message rather than passing with nothing to do.
            If hasAHU = False Then
                SecondChanceApply(modMisc.FmtStr("STR_NoBaselineSystemsSelected"))
                Return False
            End If
            ' Climate zone 0 (z0) is refused for the 2007, 2010 and 2013 regs versions, for every
            ' exchanger entry whether or not its system has a baseline type. CheckEnableBaselineHR
            ' only handles z0 in the 2016 and later branches.
            For Each thisExch As clsExchangerInfo In thisExchList
                ' This loop reads thisExchList rather than the grid, so it depends on
                ' ImportAirsideStuff having already filled the list.
                Select Case thisExch.ClimateZone
                    Case modEnums.NPOClimateZone.z0
                        Select Case thisExch.RegsVersion
                            Case modEnums.NPORegsVersion.v2007, modEnums.NPORegsVersion.v2010, modEnums.NPORegsVersion.v2013
                                SecondChanceApply(modMisc.FmtStr("STR_ClimateZeroNotPre2016"))
                                Return False
                        End Select
                End Select
            Next

            ' Reaching this point means every check passed. The empty Catch below makes the
            ' function return its default False with no message, whether the exception came from a
            ' cast, from GeneraliseType or from the deliberate Throw.
            Return True
        Catch ex As Exception 'just carry on

        End Try
    End Function
    ''' <summary>
    ''' Offers to save the settings even though a check failed. On Yes the data store is written
    ''' through ApplyAirsideDataStore and ExitAlveVex is called. On No nothing is saved, and the
    ''' caller goes on to return False.
    ''' </summary>
    Sub SecondChanceApply(ByVal failString As String)
        ' The failure text and the offer to save are joined by a blank line in one Yes/No box.
        ' Only Yes is acted on, so the other answer falls through, nothing is saved, and the
        ' caller returns False.
        If MsgBox(failString & vbCrLf & vbCrLf & modMisc.FmtStr("STR_EfficienciesNotAppliedApplySystemSettings"), MsgBoxStyle.YesNo, modMisc.FmtStr("LBL_NPOAirsideEfficiencyTool")) = MsgBoxResult.Yes Then
            ' Only airside systems and exchanger entries are written here. Plant settings go
            ' through ApplyPlantDataStore, which this path does not call.
            modMain.ApplyAirsideDataStore()
            MsgBox(modMisc.FmtStr("STR_SettingsAppliedEfficienciesNotApplied"), MsgBoxStyle.OkOnly, modMisc.FmtStr("LBL_NPOAirsideEfficiencyTool"))
            modMisc.ExitAlveVex()
        End If
    End Sub
    ''' <summary>
    ''' Sets EnableBaselineExchanger for one system from its method, regs version and climate zone.
    ''' No climate zone, method NoneSelected and regs version NoneSelected leave the flag as it was. So do the
    ''' zones reported as not allowed for 2010 and 2013. An unknown regs version reports 0062 and
    ''' ends with the flag False.
    ''' </summary>
    Sub CheckEnableBaselineHR(ByRef ExchInfo As clsExchangerInfo)       ' We need to calculate the conditions for Baseline HR to be enabled unless some climate zones force a reject

        ' Starts False, so any branch that never sets it True writes False. The table rows below
        ' only ever set it True, and the exclusion checks only ever set it False.
        Dim tempOK As Boolean = False
        ' This exit comes before the method is looked at, so without a climate zone even
        ' OverrideOff and OverrideOn leave EnableBaselineExchanger unchanged.
        If ExchInfo.ClimateZone = modEnums.NPOClimateZone.NoneSelected Then Exit Sub
        Select Case ExchInfo.Method
            Case modEnums.ExchangerMethod.NoneSelected
                '	reject all
                Exit Sub
            ' Once a climate zone is set, the two overrides ignore the regs version, the flows and
            ' every flag.
            Case modEnums.ExchangerMethod.OverrideOff
                '	no HR allowed regardless
                ExchInfo.EnableBaselineExchanger = False
                Exit Sub
            Case modEnums.ExchangerMethod.OverrideOn
                'Require Sys HR regardless
                ExchInfo.EnableBaselineExchanger = True
                Exit Sub
            ' Every other method value, CheckRegs included, goes through the regs version rules.
            Case Else
                '	must be min energy or increased energy

                Select Case ExchInfo.RegsVersion
                    Case modEnums.NPORegsVersion.NoneSelected
                        Exit Sub
                    Case modEnums.NPORegsVersion.v2007
                        'The criteria are as follows:
                        '	design flow >= 5000 cfm
                        '	min FAR / design DAF >= 0.7
                        If (ExchInfo.DAF * 2.11888 >= 5000) AndAlso (ExchInfo.FAR / ExchInfo.DAF >= 0.7) Then tempOK = True
                        ' Each test below is a separate If that can only clear tempOK, so their
                        ' order does not change the result. In 2007, toxic exhaust, greasy kitchen
                        ' exhaust and dehumidification in series disqualify only when the proposed
                        ' system has no heat recovery.
                        If tempOK Then
                            ' A system with neither cooling nor heating to 60F is not given
                            ' baseline recovery under these rules.
                            If ExchInfo.HasCooling = False AndAlso ExchInfo.HeatingTo60F = False Then
                                tempOK = False
                            End If
                            '	case "Toxic Exhaust":
                            If ExchInfo.ToxicExhaust AndAlso ExchInfo.ProposedHasHR = False Then
                                tempOK = False
                            End If
                            '	case "Greasy Kitchen Exhaust":
                            If ExchInfo.GreasyKitchen AndAlso ExchInfo.ProposedHasHR = False Then
                                tempOK = False
                            End If
                            '	case "Heating to 60F":
                            If ExchInfo.HeatingTo60F Then
                                Select Case ExchInfo.ClimateZone
                                    Case modEnums.NPOClimateZone.z1A, modEnums.NPOClimateZone.z1B, modEnums.NPOClimateZone.z2A, modEnums.NPOClimateZone.z2B, modEnums.NPOClimateZone.z3A, modEnums.NPOClimateZone.z3B, modEnums.NPOClimateZone.z3C
                                        tempOK = False
                                End Select
                            End If
                            '	case "Cooling":
                            If ExchInfo.HasCooling Then
                                Select Case ExchInfo.ClimateZone
                                    Case modEnums.NPOClimateZone.z3C, modEnums.NPOClimateZone.z4C, modEnums.NPOClimateZone.z5B, modEnums.NPOClimateZone.z5C, modEnums.NPOClimateZone.z6B, modEnums.NPOClimateZone.z7, modEnums.NPOClimateZone.z8
                                        tempOK = False
                                End Select
                            End If
                            '	case "Exhaust Air Dehumidification":
                            If ExchInfo.DehumInSeries AndAlso ExchInfo.ProposedHasHR = False Then
                                tempOK = False
                            End If
                            '	case "Lab systems":
                            If ExchInfo.IsLab AndAlso ExchInfo.FAR * 2.11888 >= 5000 Then
                                tempOK = False
                            End If
                        End If
                        ExchInfo.EnableBaselineExchanger = tempOK

                    Case modEnums.NPORegsVersion.v2010
                        ' tempFARDAF is held as a Single and stays 0 when DAF is 0. Every ratio
                        ' row then fails, so tempOK stays False and no division by zero happens.
                        Dim tempFARDAF As Single = 0
                        Dim tempDAF As Double = ExchInfo.DAF * 2.11888
                        If ExchInfo.DAF > 0 Then tempFARDAF = CSng(ExchInfo.FAR / ExchInfo.DAF)
                        ' Within a zone group, each row is an independent If that can only set
                        ' tempOK True, so the rows act as an OR: any row whose ratio and scaled
                        ' flow are both met qualifies. For example, in z1B a ratio of 0.65 with
                        ' scaled flow 13000 meets the 0.6/12000 row, while 0.65 with 6000 meets no
                        ' row.
                        Select Case ExchInfo.ClimateZone
                            'lookup table
                            Case modEnums.NPOClimateZone.z3B, modEnums.NPOClimateZone.z3C, modEnums.NPOClimateZone.z4B, modEnums.NPOClimateZone.z4C, modEnums.NPOClimateZone.z5B
                                If tempFARDAF >= 0.7 AndAlso tempDAF >= 5000 Then tempOK = True
                            Case modEnums.NPOClimateZone.z1B, modEnums.NPOClimateZone.z2B, modEnums.NPOClimateZone.z5C
                                If tempFARDAF >= 0.8 AndAlso tempDAF >= 4000 Then tempOK = True
                                If tempFARDAF >= 0.7 AndAlso tempDAF >= 5000 Then tempOK = True
                                If tempFARDAF >= 0.6 AndAlso tempDAF >= 12000 Then tempOK = True
                                If tempFARDAF >= 0.5 AndAlso tempDAF >= 26000 Then tempOK = True
                            Case modEnums.NPOClimateZone.z6B
                                If tempFARDAF >= 0.8 AndAlso tempDAF >= 1500 Then tempOK = True
                                If tempFARDAF >= 0.7 AndAlso tempDAF >= 2500 Then tempOK = True
                                If tempFARDAF >= 0.6 AndAlso tempDAF >= 3500 Then tempOK = True
                                If tempFARDAF >= 0.5 AndAlso tempDAF >= 4500 Then tempOK = True
                                If tempFARDAF >= 0.4 AndAlso tempDAF >= 5500 Then tempOK = True
                                If tempFARDAF >= 0.3 AndAlso tempDAF >= 11000 Then tempOK = True

                            ' In these zones a ratio of 0.8 qualifies at any positive flow, hence
                            ' the test tempDAF > 0 instead of a threshold. DAF 0 still fails,
                            ' because tempFARDAF is then 0.
                            Case modEnums.NPOClimateZone.z1A, modEnums.NPOClimateZone.z2A, modEnums.NPOClimateZone.z3A, modEnums.NPOClimateZone.z4A, modEnums.NPOClimateZone.z5A, modEnums.NPOClimateZone.z6A
                                If tempFARDAF >= 0.8 AndAlso tempDAF > 0 Then tempOK = True
                                If tempFARDAF >= 0.7 AndAlso tempDAF >= 1000 Then tempOK = True
                                If tempFARDAF >= 0.6 AndAlso tempDAF >= 2000 Then tempOK = True
                                If tempFARDAF >= 0.5 AndAlso tempDAF >= 3500 Then tempOK = True
                                If tempFARDAF >= 0.4 AndAlso tempDAF >= 4500 Then tempOK = True
                                If tempFARDAF >= 0.3 AndAlso tempDAF >= 5500 Then tempOK = True
                            Case modEnums.NPOClimateZone.z7, modEnums.NPOClimateZone.z8
                                If tempFARDAF >= 0.5 AndAlso tempDAF > 0 Then tempOK = True
                                If tempFARDAF >= 0.4 AndAlso tempDAF >= 1000 Then tempOK = True
                                If tempFARDAF >= 0.3 AndAlso tempDAF >= 2500 Then tempOK = True
                            ' A zone outside every group, zone 0 among them, shows a message and
                            ' exits without writing. This exit also skips the final assignment
                            ' after the regs version Select.
                            Case Else
                                MsgBox(modMisc.FmtStr("FMT_ClimateZoneCannotBeChosenForRegsVersion", modEnums.EnumToStringClimateZone(ExchInfo.ClimateZone), "2010"))
                                Exit Sub
                        End Select
                        ' In 2010, labs are refused outright whatever their flow, unlike 2007.
                        ' Site heating and short weekly hours are extra reasons to refuse. Every
                        ' branch of this ElseIf chain sets False, so which one matches first does
                        ' not change the result.
                        If tempOK Then
                            If ExchInfo.IsLab Then
                                tempOK = False      'labs follow a different rule
                            ElseIf ExchInfo.HasCooling = False AndAlso ExchInfo.HeatingTo60F = False Then
                                tempOK = False
                            ElseIf ExchInfo.ToxicExhaust = True Then
                                tempOK = False
                            ElseIf ExchInfo.GreasyKitchen = True Then
                                tempOK = False
                            ElseIf ExchInfo.SiteHeating60PC = True Then
                                tempOK = False
                            ElseIf ExchInfo.DehumInSeries = True Then
                                tempOK = False
                            ElseIf ExchInfo.WeeklyHrsUnder20 Then
                                tempOK = False
                            End If
                        End If
                        ExchInfo.EnableBaselineExchanger = tempOK
                    Case modEnums.NPORegsVersion.v2013
                        Dim tempFARDAF As Single = 0
                        Dim tempDAF As Double = ExchInfo.DAF * 2.11888
                        If ExchInfo.DAF > 0 Then tempFARDAF = CSng(ExchInfo.FAR / ExchInfo.DAF)
                        ' 2013 chooses between two tables on Over8000Hrs. With it set, zone 3C
                        ' never qualifies and the other zones qualify at much lower ratios. For
                        ' example, in z5A a ratio of 0.15 with DAF 100, scaled to 211.9,
                        ' qualifies.
                        If ExchInfo.Over8000Hrs Then
                            Select Case ExchInfo.ClimateZone
                                Case modEnums.NPOClimateZone.z3C
                                    tempOK = False
                                ' In this group, a ratio of 0.45 with scaled flow 4500 meets no
                                ' row. Raising the scaled flow to 5000 meets the 0.4 row.
                                Case modEnums.NPOClimateZone.z1B, modEnums.NPOClimateZone.z2B, modEnums.NPOClimateZone.z3B, modEnums.NPOClimateZone.z4C, modEnums.NPOClimateZone.z5C
                                    If tempFARDAF >= 0.8 AndAlso tempDAF > 0 Then tempOK = True
                                    If tempFARDAF >= 0.7 AndAlso tempDAF >= 1500 Then tempOK = True
                                    If tempFARDAF >= 0.6 AndAlso tempDAF >= 3000 Then tempOK = True
                                    If tempFARDAF >= 0.5 AndAlso tempDAF >= 4000 Then tempOK = True
                                    If tempFARDAF >= 0.4 AndAlso tempDAF >= 5000 Then tempOK = True
                                    If tempFARDAF >= 0.3 AndAlso tempDAF >= 9000 Then tempOK = True
                                    If tempFARDAF >= 0.2 AndAlso tempDAF >= 19500 Then tempOK = True

                                Case modEnums.NPOClimateZone.z1A, modEnums.NPOClimateZone.z2A, modEnums.NPOClimateZone.z3A, modEnums.NPOClimateZone.z4B, modEnums.NPOClimateZone.z5B
                                    If tempFARDAF >= 0.5 AndAlso tempDAF > 0 Then tempOK = True
                                    If tempFARDAF >= 0.4 AndAlso tempDAF >= 500 Then tempOK = True
                                    If tempFARDAF >= 0.3 AndAlso tempDAF >= 1000 Then tempOK = True
                                    If tempFARDAF >= 0.2 AndAlso tempDAF >= 2000 Then tempOK = True
                                    If tempFARDAF >= 0.1 AndAlso tempDAF >= 2500 Then tempOK = True
                                Case modEnums.NPOClimateZone.z4A, modEnums.NPOClimateZone.z5A, modEnums.NPOClimateZone.z6A, modEnums.NPOClimateZone.z7, modEnums.NPOClimateZone.z8
                                    If tempFARDAF >= 0.1 AndAlso tempDAF > 0 Then tempOK = True
                                ' The Over8000Hrs table has no row for zone 6B or zone 0, so those
                                ' zones report the zone message and leave the flag unchanged, even
                                ' though 6B is accepted without Over8000Hrs.
                                Case Else
                                    MsgBox(modMisc.FmtStr("FMT_ClimateZoneCannotBeChosenForRegsVersion", modEnums.EnumToStringClimateZone(ExchInfo.ClimateZone), "2013"))
                                    Exit Sub
                            End Select
                        Else
                            ' Without Over8000Hrs the table follows the 2010 one, with two
                            ' differences. The 3B to 5B group never qualifies, and the 6B, A-zone
                            ' and 7/8 groups gain rows at ratios 0.2 and 0.1. For example, in z6B
                            ' a ratio of 0.15 with scaled flow 30000 meets the 0.1/28000 row.
                            Select Case ExchInfo.ClimateZone
                                'lookup table
                                Case modEnums.NPOClimateZone.z3B, modEnums.NPOClimateZone.z3C, modEnums.NPOClimateZone.z4B, modEnums.NPOClimateZone.z4C, modEnums.NPOClimateZone.z5B
                                    tempOK = False
                                Case modEnums.NPOClimateZone.z1B, modEnums.NPOClimateZone.z2B, modEnums.NPOClimateZone.z5C
                                    If tempFARDAF >= 0.8 AndAlso tempDAF >= 4000 Then tempOK = True
                                    If tempFARDAF >= 0.7 AndAlso tempDAF >= 5000 Then tempOK = True
                                    If tempFARDAF >= 0.6 AndAlso tempDAF >= 12000 Then tempOK = True
                                    If tempFARDAF >= 0.5 AndAlso tempDAF >= 26000 Then tempOK = True
                                Case modEnums.NPOClimateZone.z6B
                                    If tempFARDAF >= 0.8 AndAlso tempDAF >= 1500 Then tempOK = True
                                    If tempFARDAF >= 0.7 AndAlso tempDAF >= 2500 Then tempOK = True
                                    If tempFARDAF >= 0.6 AndAlso tempDAF >= 3500 Then tempOK = True
                                    If tempFARDAF >= 0.5 AndAlso tempDAF >= 4500 Then tempOK = True
                                    If tempFARDAF >= 0.4 AndAlso tempDAF >= 5500 Then tempOK = True
                                    If tempFARDAF >= 0.3 AndAlso tempDAF >= 11000 Then tempOK = True
                                    If tempFARDAF >= 0.2 AndAlso tempDAF >= 26500 Then tempOK = True
                                    If tempFARDAF >= 0.1 AndAlso tempDAF >= 28000 Then tempOK = True

                                Case modEnums.NPOClimateZone.z1A, modEnums.NPOClimateZone.z2A, modEnums.NPOClimateZone.z3A, modEnums.NPOClimateZone.z4A, modEnums.NPOClimateZone.z5A, modEnums.NPOClimateZone.z6A
                                    If tempFARDAF >= 0.8 AndAlso tempDAF > 0 Then tempOK = True
                                    If tempFARDAF >= 0.7 AndAlso tempDAF >= 1000 Then tempOK = True
                                    If tempFARDAF >= 0.6 AndAlso tempDAF >= 2000 Then tempOK = True
                                    If tempFARDAF >= 0.5 AndAlso tempDAF >= 3500 Then tempOK = True
                                    If tempFARDAF >= 0.4 AndAlso tempDAF >= 4500 Then tempOK = True
                                    If tempFARDAF >= 0.3 AndAlso tempDAF >= 5500 Then tempOK = True
                                    If tempFARDAF >= 0.2 AndAlso tempDAF >= 16000 Then tempOK = True
                                    If tempFARDAF >= 0.1 AndAlso tempDAF >= 26000 Then tempOK = True
                                Case modEnums.NPOClimateZone.z7, modEnums.NPOClimateZone.z8
                                    If tempFARDAF >= 0.5 AndAlso tempDAF > 0 Then tempOK = True
                                    If tempFARDAF >= 0.4 AndAlso tempDAF >= 1000 Then tempOK = True
                                    If tempFARDAF >= 0.3 AndAlso tempDAF >= 2500 Then tempOK = True
                                    If tempFARDAF >= 0.2 AndAlso tempDAF >= 4000 Then tempOK = True
                                    If tempFARDAF >= 0.1 AndAlso tempDAF >= 4500 Then tempOK = True
                                Case Else
                                    MsgBox(modMisc.FmtStr("FMT_ClimateZoneCannotBeChosenForRegsVersion", modEnums.EnumToStringClimateZone(ExchInfo.ClimateZone), "2013"))
                                    Exit Sub
                            End Select
                        End If
                        ' The same exclusions as 2010 apply, after either table.
                        If tempOK Then
                            If ExchInfo.IsLab Then
                                tempOK = False
                            ElseIf ExchInfo.HasCooling = False AndAlso ExchInfo.HeatingTo60F = False Then
                                tempOK = False
                            ElseIf ExchInfo.ToxicExhaust = True Then
                                tempOK = False
                            ElseIf ExchInfo.GreasyKitchen = True Then
                                tempOK = False
                            ElseIf ExchInfo.SiteHeating60PC = True Then
                                tempOK = False
                            ElseIf ExchInfo.DehumInSeries = True Then
                                tempOK = False
                            ElseIf ExchInfo.WeeklyHrsUnder20 Then
                                tempOK = False
                            End If
                        End If
                        ExchInfo.EnableBaselineExchanger = tempOK
                    ' 2016 and 2019 have no flow table. Zones 0 to 3C never qualify, and the zones
                    ' in the next case qualify only without cooling. The exclusions then require
                    ' heating to 60F. The flag therefore ends True only for a system in one of
                    ' those zones with no cooling, heating to 60F, no toxic or greasy exhaust and
                    ' no dehumidification in series.
                    Case modEnums.NPORegsVersion.v2016, modEnums.NPORegsVersion.v2019
                        Select Case ExchInfo.ClimateZone
                            Case modEnums.NPOClimateZone.z0, modEnums.NPOClimateZone.z1A, modEnums.NPOClimateZone.z1B, modEnums.NPOClimateZone.z2A, modEnums.NPOClimateZone.z2B, modEnums.NPOClimateZone.z3A, modEnums.NPOClimateZone.z3B, modEnums.NPOClimateZone.z3C
                                tempOK = False
                            Case modEnums.NPOClimateZone.z4C, modEnums.NPOClimateZone.z5B, modEnums.NPOClimateZone.z5C, modEnums.NPOClimateZone.z6B, modEnums.NPOClimateZone.z7, modEnums.NPOClimateZone.z8
                                tempOK = Not ExchInfo.HasCooling
                            ' Zones 4A, 4B, 5A and 6A, and any zone not named, fall here and keep
                            ' tempOK False.
                            Case Else
                        End Select
                        If tempOK Then
                            If ExchInfo.HasCooling = False AndAlso ExchInfo.HeatingTo60F = False Then
                                tempOK = False
                            ElseIf ExchInfo.ToxicExhaust = True Then
                                tempOK = False
                            ElseIf ExchInfo.GreasyKitchen = True Then
                                tempOK = False
                            ElseIf ExchInfo.DehumInSeries = True Then
                                tempOK = False
                            End If
                        End If
                        ExchInfo.EnableBaselineExchanger = tempOK
                    Case modEnums.NPORegsVersion.v2022
                        ' 2022 repeats the 2016 rules and adds a lab exclusion on scaled DAF,
                        ' which is the only use of tempDAF here. A lab with DAF 8000 scales to
                        ' 16951 and is refused, while DAF 7000 scales to 14832 and is not.
                        Dim tempDAF As Double = ExchInfo.DAF * 2.11888
                        Select Case ExchInfo.ClimateZone
                            Case modEnums.NPOClimateZone.z0, modEnums.NPOClimateZone.z1A, modEnums.NPOClimateZone.z1B, modEnums.NPOClimateZone.z2A, modEnums.NPOClimateZone.z2B, modEnums.NPOClimateZone.z3A, modEnums.NPOClimateZone.z3B, modEnums.NPOClimateZone.z3C
                                tempOK = False
                            Case modEnums.NPOClimateZone.z4C, modEnums.NPOClimateZone.z5B, modEnums.NPOClimateZone.z5C, modEnums.NPOClimateZone.z6B, modEnums.NPOClimateZone.z7, modEnums.NPOClimateZone.z8
                                tempOK = Not ExchInfo.HasCooling
                            Case Else
                        End Select
                        If tempOK Then
                            If ExchInfo.HasCooling = False AndAlso ExchInfo.HeatingTo60F = False Then
                                tempOK = False
                            ElseIf ExchInfo.ToxicExhaust = True Then
                                tempOK = False
                            ElseIf ExchInfo.GreasyKitchen = True Then
                                tempOK = False
                            ElseIf ExchInfo.DehumInSeries = True Then
                                tempOK = False
                            ElseIf ExchInfo.IsLab AndAlso tempDAF > 15000 Then
                                tempOK = False
                            End If
                        End If
                        ExchInfo.EnableBaselineExchanger = tempOK
                    Case Else
                        modMisc.UnexpectedError("0062")
                End Select
                ' Writes tempOK once more after whichever regs version branch ran. For the handled
                ' versions this repeats the value just written; for an unknown version it is what
                ' leaves the flag False.
                ExchInfo.EnableBaselineExchanger = tempOK
        End Select
    End Sub
    ''' <summary>
    ''' Fills the four string outputs of one system, each either a number formatted with CStr or the
    ''' localised NA label. ApplyFanChangesToTPD calls this first for each system, then reads SFP
    ''' and Eff back with CDbl and compares Eff with the NA label, so these strings and that label
    ''' must stay consistent.
    ''' </summary>
    Sub CalcAshraeSFP(ByRef AshSys As clsBaselineSystem)
        ' An unrecognised BLType makes GeneraliseType throw, and nothing in this method catches
        ' it.
        Dim sysType As modEnums.BaselineSystemType = GeneraliseType(AshSys.BLType)
        If sysType = modEnums.BaselineSystemType.NoneSelected Then  'not a baseline tool system type
            AshSys.HP = modMisc.FmtStr("LBL_NA")
            AshSys.Eff = modMisc.FmtStr("LBL_NA")
            AshSys.SFP = modMisc.FmtStr("LBL_NA")
            AshSys.TotalFanPower = modMisc.FmtStr("LBL_NA")
            Exit Sub
        ElseIf AshSys.DAF = 0 Then
            AshSys.HP = modMisc.FmtStr("LBL_NA")
            AshSys.Eff = modMisc.FmtStr("LBL_NA")
            AshSys.SFP = modMisc.FmtStr("LBL_NA")
            AshSys.TotalFanPower = modMisc.FmtStr("LBL_NA")
            Exit Sub
        End If

        ' sys1or2 and sys9or10 have no horsepower or efficiency step. SFP is the fixed constant
        ' that ApplyFanChangesToTPD also uses as SfpW, and total fan power is that SFP times DAF.
        If sysType = modEnums.BaselineSystemType.sys1or2 Then
            AshSys.HP = modMisc.FmtStr("LBL_NA")
            AshSys.Eff = modMisc.FmtStr("LBL_NA")
            AshSys.SFP = CStr(0.6356639999999999)
            AshSys.TotalFanPower = CStr(CDbl(AshSys.SFP) * AshSys.DAF)
        ElseIf sysType = modEnums.BaselineSystemType.sys9or10 Then
            AshSys.HP = modMisc.FmtStr("LBL_NA")
            AshSys.Eff = modMisc.FmtStr("LBL_NA")
            AshSys.SFP = CStr(0.6356639999999999)
            AshSys.TotalFanPower = CStr(CDbl(AshSys.SFP) * AshSys.DAF)
        Else
            ' Options 1 and 2 derive brake horsepower from flow. For CAV Option1 with DAF 5000, HP
            ' is 5000 × 2.11888 × 0.0011 = 11.654. Option2 with PDA 0.5 adds 0.5/4131 to a 0.00094
            ' base, giving 11.241. VAV uses 0.0015 and 0.0013 in the same formulas.
            If AshSys.Opt <> modEnums.FanHPOption.NoneSelected Then     'if we want any of the calculated fan hp options
                If sysType = modEnums.BaselineSystemType.BL_CAV Then      'Cav
                    If AshSys.Opt = modEnums.FanHPOption.Option1 Then
                        AshSys.HP = CStr(AshSys.DAF * 2.11888 * 0.0011)
                    ElseIf AshSys.Opt = modEnums.FanHPOption.Option2 Then
                        AshSys.HP = CStr(AshSys.DAF * 2.11888 * (0.00094 + CDbl(AshSys.PDA) / 4131))
                    ElseIf AshSys.Opt = modEnums.FanHPOption.EnterValue Then
                    Else
                        ' EnterValue keeps whatever HP already holds. Any other option value
                        ' reports 0005 and also leaves HP unchanged.
                        UnexpectedError("0005")
                    End If
                ElseIf sysType = modEnums.BaselineSystemType.BL_VAV Then     'Vav
                    If AshSys.Opt = modEnums.FanHPOption.Option1 Then
                        AshSys.HP = CStr(AshSys.DAF * 2.11888 * 0.0015)
                    ElseIf AshSys.Opt = modEnums.FanHPOption.Option2 Then
                        AshSys.HP = CStr(AshSys.DAF * 2.11888 * (0.0013 + CDbl(AshSys.PDA) / 4131))
                    ElseIf AshSys.Opt = modEnums.FanHPOption.EnterValue Then
                    Else
                        UnexpectedError("0006")
                    End If
                Else
                    UnexpectedError("0007")
                End If
            Else
                ' With no option chosen there is no horsepower, and the efficiency block below
                ' takes its Else path.
                AshSys.HP = modMisc.FmtStr("LBL_NA")
            End If

            'Assign efficiency
            If AshSys.Opt <> FanHPOption.NoneSelected AndAlso AshSys.FanEffMethod <> 0 Then
                ' Enter-value methods keep the typed Eff, because GetFanEfficiency has no table
                ' for them.
                If Not IsEnterValueMethod(AshSys.FanEffMethod) Then AshSys.Eff = CStr(GetFanEfficiency(CDbl(AshSys.HP), AshSys.FanEffMethod))
                AshSys.SFP = CStr(CDbl(AshSys.HP) * 746 / (CDbl(AshSys.Eff) / 100 * AshSys.DAF))     'SFP W/m³/s
                AshSys.Eff = CStr(Math.Round(CDbl(AshSys.Eff) * 10) / 10)
                AshSys.TotalFanPower = CStr(CDbl(AshSys.SFP) * AshSys.DAF)
            Else
                ' With an enter-value method, the existing Eff, SFP and TotalFanPower are kept as
                ' they are; otherwise all three become NA.
                If IsEnterValueMethod(AshSys.FanEffMethod) = False Then
                    AshSys.Eff = modMisc.FmtStr("LBL_NA")
                    AshSys.SFP = modMisc.FmtStr("LBL_NA")
                    AshSys.TotalFanPower = modMisc.FmtStr("LBL_NA")
                End If
            End If

            'Fan efficiency is held as a percentage rounded to 1 d.p.

            If AshSys.Opt <> modEnums.FanHPOption.NoneSelected Then AshSys.HP = CStr(Math.Round(CDbl(AshSys.HP) * 100) / 100)
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds thisPlantEqList from every plant room. Capacities come from the component duties
    ''' and efficiencies are scaled by 100, while a capacity or efficiency that the type does not
    ''' have is set to -1. Saved settings are read from the energy centre's DataStore under prefix
    ''' plus GUID, the same keys ApplyPlantDataStore writes.
    ''' </summary>
    Sub ImportPlantStuff(ByRef myTPD As TPD.TPDDoc)
        Dim thisPlantEq As clsPlantEquipment
        Dim thisEnergyCentre As TPD.EnergyCentre = myTPD.EnergyCentre
        thisPlantEqList = New List(Of clsPlantEquipment)

        For thePlantRoomNo As Integer = 1 To thisEnergyCentre.GetPlantRoomCount
            Dim thisPlantRoom As TPD.PlantRoom = thisEnergyCentre.GetPlantRoom(thePlantRoomNo)

            Dim myBoiler As TPD.MultiBoiler = Nothing
            Dim myWSChiller As TPD.WaterSourceChiller = Nothing
            Dim myASHP As TPD.AirSourceHeatPump = Nothing

            ' Components are read by 1-based index. The scan stops at the first index that returns
            ' Nothing, or after index 100.
            For ComponentNo As Integer = 1 To 100
                If thisPlantRoom.GetComponent(ComponentNo) Is Nothing Then Exit For
                If TypeOf (thisPlantRoom.GetComponent(ComponentNo)) Is TPD.MultiBoiler Then
                    myBoiler = CType(thisPlantRoom.GetComponent(ComponentNo), TPD.MultiBoiler)
                    thisPlantEq = New clsPlantEquipment
                    thisPlantEq.CoolingCapacity = -1
                    thisPlantEq.CoolingEfficiency = -1
                    thisPlantEq.HeatingCapacity = CDbl(myBoiler.Duty.Value)
                    ' Only the first efficiency entry of the multi-boiler is read.
                    thisPlantEq.HeatingEfficiency = CDbl(myBoiler.GetBoilerEfficiency(1).Value) * 100
                    thisPlantEq.Name = myBoiler.Name
                    Dim tempInt As Integer = thisEnergyCentre.DataStore.GetInt("AshraeRegsVersion" & myBoiler.GUID)   'defaults to 1 if no entry in datastore
                    If tempInt = 0 Then tempInt = 1
                    thisPlantEq.RegsVersion = CType(tempInt, NPORegsVersion)
                    thisPlantEq.TPDBoiler = myBoiler
                    thisPlantEq.PlantType = PlantEquip.Boiler
                    thisPlantEq.Fuel = CType(thisEnergyCentre.DataStore.GetInt("AshraeHeatingType" & myBoiler.GUID), PlantHeatingType)     'defaults to 0
                    thisPlantEq.ASHPType = PlantASHPType.NoneSelected
                    thisPlantEq.Area = thisEnergyCentre.DataStore.GetDbl("ServedArea" & myBoiler.guid)    'defaults to 0
                    ' Only boilers carry LargeArea. Any nonzero stored integer reads as True,
                    ' which matches ApplyPlantDataStore writing the Boolean through SetInt.
                    thisPlantEq.LargeArea = thisEnergyCentre.DataStore.GetInt("AshraeBoilerLargeArea" & myBoiler.guid) <> 0   'defaults to 0 (false)
                    thisPlantEqList.Add(thisPlantEq)
                ElseIf TypeOf (thisPlantRoom.GetComponent(ComponentNo)) Is TPD.WaterSourceChiller Then
                    myWSChiller = CType(thisPlantRoom.GetComponent(ComponentNo), TPD.WaterSourceChiller)
                    thisPlantEq = New clsPlantEquipment
                    thisPlantEq.CoolingCapacity = CDbl(myWSChiller.Duty.Value)
                    thisPlantEq.CoolingEfficiency = CDbl(myWSChiller.Efficiency.Value) * 100
                    thisPlantEq.HeatingCapacity = -1
                    thisPlantEq.HeatingEfficiency = -1
                    thisPlantEq.Name = myWSChiller.Name
                    Dim tempInt As Integer = thisEnergyCentre.DataStore.GetInt("AshraeRegsVersion" & myWSChiller.GUID)   'defaults to 1 if no entry in datastore
                    If tempInt = 0 Then tempInt = 1
                    thisPlantEq.RegsVersion = CType(tempInt, NPORegsVersion)
                    thisPlantEq.TPDWSChiller = myWSChiller
                    thisPlantEq.PlantType = PlantEquip.WaterSourceChiller
                    thisPlantEq.Fuel = CType(thisEnergyCentre.DataStore.GetInt("AshraeHeatingType" & myWSChiller.GUID), PlantHeatingType)     'defaults to 0
                    thisPlantEq.ASHPType = PlantASHPType.NoneSelected
                    thisPlantEq.Area = thisEnergyCentre.DataStore.GetDbl("ServedArea" & myWSChiller.guid)    'defaults to 0
                    thisPlantEqList.Add(thisPlantEq)
                ElseIf TypeOf (thisPlantRoom.GetComponent(ComponentNo)) Is TPD.AirSourceHeatPump Then
                    myASHP = CType(thisPlantRoom.GetComponent(ComponentNo), TPD.AirSourceHeatPump)
                    thisPlantEq = New clsPlantEquipment
                    thisPlantEq.CoolingCapacity = CDbl(myASHP.CoolingCapacity.Value)
                    ' Heat pump efficiencies are capacity over power as a percentage: capacity 10
                    ' with power 3.5 gives 285.7. A zero capacity gives -1 instead of a ratio, the
                    ' same marker used for a boiler's missing cooling side.
                    If thisPlantEq.CoolingCapacity = 0 Then
                        thisPlantEq.CoolingEfficiency = -1
                    Else
                        thisPlantEq.CoolingEfficiency = 100 * thisPlantEq.CoolingCapacity / CDbl(myASHP.CoolingPower.Value)
                    End If
                    thisPlantEq.HeatingCapacity = CDbl(myASHP.HeatingCapacity.Value)
                    If thisPlantEq.HeatingCapacity = 0 Then
                        thisPlantEq.HeatingEfficiency = -1
                    Else
                        thisPlantEq.HeatingEfficiency = 100 * thisPlantEq.HeatingCapacity / CDbl(myASHP.HeatingPower.Value)
                    End If
                    thisPlantEq.Name = myASHP.Name
                    Dim tempInt As Integer = thisEnergyCentre.DataStore.GetInt("AshraeRegsVersion" & myASHP.GUID)   'defaults to 1 if no entry in datastore
                    If tempInt = 0 Then tempInt = 1
                    thisPlantEq.RegsVersion = CType(tempInt, NPORegsVersion)
                    thisPlantEq.TPDASHP = myASHP
                    thisPlantEq.PlantType = PlantEquip.ASHP
                    thisPlantEq.Fuel = CType(thisEnergyCentre.DataStore.GetInt("AshraeHeatingType" & myASHP.GUID), PlantHeatingType)     'defaults to 0
                    ' Only heat pumps read an ASHP type, which ApplyPlantChangesToTPD uses to
                    ' choose its Lua strings; the other types get NoneSelected.
                    thisPlantEq.ASHPType = CType(thisEnergyCentre.DataStore.GetInt("AshraeASHPType" & myASHP.GUID), PlantASHPType)     'defaults to 0
                    thisPlantEq.Area = thisEnergyCentre.DataStore.GetDbl("ServedArea" & myASHP.guid)     'defaults to 0
                    thisPlantEqList.Add(thisPlantEq)
                End If
            Next
        Next

    End Sub
    ''' <summary>
    ''' Rebuilds thisSystemList and thisExchList with one entry each per TPD system, in plant room
    ''' then system order. For each system it restores saved choices from the DataStore and sorts
    ''' the components into fans, optimisers, extract dampers, supply dampers and zones. It also
    ''' sums heating and cooling capacity, finds the extract fan, and derives the design and minimum
    ''' flows shared by both entries.
    ''' </summary>
    Sub ImportAirsideStuff(ByRef myTPD As TPD.TPDDoc)
        Dim thisNumFans As Integer
        Dim thisFan As TPD.Fan
        Dim thisDamper As TPD.Damper
        Dim thisComponentGroup As TPD.ComponentGroup
        Dim thisOptimiser As TPD.Optimiser
        Dim thisZone As TPD.SystemZone
        Dim thisDuct As TPD.Duct
        Dim thisExchanger As TPD.Exchanger
        Dim j As Integer
        Dim SystemName As String
        Dim ExistingSysType As Integer
        Dim ExistingOptType As Integer
        Dim ExistingPressureDrop As Double
        Dim ExistingEffMethod As Integer
        Dim CustomHP As Double
        Dim CustomEff As Double
        Dim tempSys As clsBaselineSystem
        Dim thisExch As clsExchangerInfo
        Dim SystemDesignFR As Double
        Dim SystemMinFR As Double
        Dim ExistingExchFlags As Integer
        Dim ExistingExchClimateZone As Integer
        Dim ExistingExchMethod As Integer
        Dim ExistingRegsVersion As Integer

        Dim myEnergyCentre As TPD.EnergyCentre = myTPD.EnergyCentre
        Dim thisPlantRoom As TPD.PlantRoom
        thisSystemList = New List(Of clsBaselineSystem)
        thisExchList = New List(Of clsExchangerInfo)
        Dim TotalNumberOfSystems As New Collection(Of TPD.System)      'we want to get a complete list of all systems independant of which plantroom they're in
        ' get a complete list of systems
        For thePlantRoomNo As Integer = 1 To myEnergyCentre.GetPlantRoomCount     'loop through all plantrooms by index
            thisPlantRoom = myEnergyCentre.GetPlantRoom(thePlantRoomNo)
            For theSystemNo As Integer = 1 To thisPlantRoom.GetSystemCount    'loop through all systems in our current plantroom
                TotalNumberOfSystems.Add(thisPlantRoom.GetSystem(theSystemNo))
            Next
        Next

        ' Process the data and load our System List
        For Each thisTPDSystem As TPD.System In TotalNumberOfSystems
            Dim thisFanObj As TPD.Fan = Nothing
            Dim thisDamperObj As TPD.Damper = Nothing
            Dim thisExchObj As TPD.Exchanger = Nothing
            Dim thisOptObj As TPD.Optimiser = Nothing
            Dim thisCompGroupObj As TPD.ComponentGroup = Nothing
            Dim thisDuctObj As TPD.Duct = Nothing
            Dim thisZoneObj As TPD.SystemZone = Nothing

            SystemName = thisTPDSystem.Name
            'system type - 0 means unknown
            ExistingSysType = myEnergyCentre.DataStore.GetInt("AshraeSystemType" & thisTPDSystem.GUID)
            ' fan sfp choice - 0 means the user hasn't selected which one to review via the form
            ExistingOptType = myEnergyCentre.DataStore.GetInt("AshraeFanHPOption" & thisTPDSystem.GUID)
            ' pressure drop - any valid option will be >0
            ExistingPressureDrop = myEnergyCentre.DataStore.GetDbl("AshraeFanPressureDrop" & thisTPDSystem.GUID)
            ' fan efficiency method - enum as int 0 means choice not made yet
            ExistingEffMethod = myEnergyCentre.DataStore.GetInt("AshraeFanEfficiencyMethod" & thisTPDSystem.GUID)
            'store custom horsepower if enter value has been chosen
            If ExistingOptType = 3 Then
                ' 3 is the only option value whose custom horsepower is read, and
                ' ApplyAirsideDataStore writes AshraeCustomHP under the same Opt = 3 test.
                CustomHP = myEnergyCentre.DataStore.GetDbl("AshraeCustomHP" & thisTPDSystem.GUID)    'defaults to 0
            Else
                CustomHP = 0
            End If
            'store custom efficiency if enter value has been chosen
            If IsEnterValueMethod(ExistingEffMethod) Then
                ' ApplyAirsideDataStore writes AshraeCustomEff under the same IsEnterValueMethod
                ' test. A value saved under an enter-value method is therefore ignored after
                ' switching to a calculated one.
                CustomEff = myEnergyCentre.DataStore.GetDbl("AshraeCustomEff" & thisTPDSystem.GUID)     'defaults to 0
            Else
                CustomEff = 0
            End If

            ' The system entry is added to the list before its components are read, so the
            ' collections and capacities below are filled in on the object thisSystemList already
            ' holds.
            tempSys = New clsBaselineSystem(SystemName, ExistingSysType, ExistingOptType, ExistingPressureDrop, ExistingEffMethod, CustomHP, CustomEff)
            tempSys.TPDSystem = thisTPDSystem
            thisSystemList.Add(tempSys)
            thisNumFans = 0
            SystemDesignFR = 0
            SystemMinFR = 0
            j = 1 'item counter
            tempSys.HeatCap = 0
            tempSys.CoolCap = 0
            Dim thisDXCoil As TPD.DXCoil = Nothing
            Dim thisHeatingCoilObj As TPD.HeatingCoil = Nothing
            Dim thisCoolingCoilObj As TPD.CoolingCoil = Nothing
            Dim thisRadiatorObj As TPD.Radiator = Nothing
            Dim thisFanCoilObj As TPD.FanCoilUnit = Nothing
            ' j walks the system's components from index 1 until GetComponent returns Nothing.
            ' Each TypeOf test calls GetComponent again for the same index.
            Do Until thisTPDSystem.GetComponent(j) Is Nothing
                If TypeOf (thisTPDSystem.GetComponent(j)) Is TPD.Fan Then
                    '****************copy fan items into appropriate collection
                    thisFanObj = CType(thisTPDSystem.GetComponent(j), TPD.Fan)
                    tempSys.TPDFans.Add(thisFanObj)
                    ' DAF becomes the largest fan design flow, and FAR the largest of the fans'
                    ' minimum flows and the optimisers' minimum fresh air. For example, fans at
                    ' 2000 and 1800 design with a fan minimum of 600 and an optimiser minimum of
                    ' 900 give DAF 2000 and FAR 900.
                    If thisFanObj.DesignFlowRate.Value > SystemDesignFR Then
                        SystemDesignFR = thisFanObj.DesignFlowRate.Value
                    End If
                    If thisFanObj.MinimumFlowRate.Value > SystemMinFR Then
                        SystemMinFR = thisFanObj.MinimumFlowRate.Value
                    End If
                ElseIf TypeOf thisTPDSystem.GetComponent(j) Is TPD.Optimiser Then
                    '****************copy optimiser into appropriate collection
                    thisOptObj = CType(thisTPDSystem.GetComponent(j), TPD.Optimiser)
                    tempSys.TPDEconomisers.Add(thisOptObj)
                    If thisOptObj.MinFreshAirRate.Value > SystemMinFR Then
                        SystemMinFR = thisOptObj.MinFreshAirRate.Value
                    End If
                ElseIf TypeOf thisTPDSystem.GetComponent(j) Is TPD.Damper Then
                    '****************dampers directly in the system are extract dampers
                    thisDamperObj = CType(thisTPDSystem.GetComponent(j), TPD.Damper)
                    tempSys.TPDExtractDampers.Add(thisDamperObj)
                ElseIf TypeOf thisTPDSystem.GetComponent(j) Is TPD.ComponentGroup Then
                    '****************cope with component group containing mixed dampers and zones
                    thisCompGroupObj = CType(thisTPDSystem.GetComponent(j), TPD.ComponentGroup)
                    ' Dampers inside component groups count as supply dampers. Zones found there
                    ' are collected and searched for radiators and fan coil units, whose duties
                    ' add to the system's heating and cooling capacity. CheckInputsGood later
                    ' compares the supply damper and zone counts.
                    For i As Integer = 1 To thisCompGroupObj.GetComponentCount
                        If TypeOf (thisCompGroupObj.GetComponent(i)) Is TPD.Damper Then
                            thisDamperObj = CType(thisCompGroupObj.GetComponent(i), TPD.Damper)
                            tempSys.TPDSupplyDampers.Add(thisDamperObj)
                        End If
                        If TypeOf (thisCompGroupObj.GetComponent(i)) Is TPD.SystemZone Then
                            thisZoneObj = CType(thisCompGroupObj.GetComponent(i), TPD.SystemZone)
                            tempSys.TPDZones.Add(thisZoneObj)
                            For zoneComponentIndex As Integer = 1 To thisZoneObj.GetZoneComponentCount      'need to find any heating or cooling power in the zone side equipment
                                If TypeOf (thisZoneObj.GetZoneComponent(zoneComponentIndex)) Is TPD.Radiator Then
                                    thisRadiatorObj = CType(thisZoneObj.GetZoneComponent(zoneComponentIndex), TPD.Radiator)
                                    tempSys.HeatCap += thisRadiatorObj.Duty.value
                                ElseIf TypeOf (thisZoneObj.GetZoneComponent(zoneComponentIndex)) Is TPD.FanCoilUnit Then
                                    thisFanCoilObj = CType(thisZoneObj.GetZoneComponent(zoneComponentIndex), TPD.FanCoilUnit)
                                    tempSys.HeatCap += thisFanCoilObj.HeatingDuty.Value
                                    tempSys.CoolCap += thisFanCoilObj.CoolingDuty.Value
                                End If
                            Next
                        End If
                    Next
                ElseIf TypeOf thisTPDSystem.GetComponent(j) Is TPD.Exchanger Then
                    ' If a system holds more than one exchanger, the last one found is kept for
                    ' the exchanger entry.
                    thisExchObj = CType(thisTPDSystem.GetComponent(j), TPD.Exchanger)
                ElseIf TypeOf thisTPDSystem.GetComponent(j) Is TPD.DXCoil Then
                    thisDXCoil = CType(thisTPDSystem.GetComponent(j), TPD.DXCoil)
                    tempSys.HeatCap += thisDXCoil.HeatingDuty.Value
                    tempSys.CoolCap += thisDXCoil.CoolingDuty.Value
                ElseIf TypeOf thisTPDSystem.GetComponent(j) Is TPD.HeatingCoil Then
                    thisHeatingCoilObj = CType(thisTPDSystem.GetComponent(j), TPD.HeatingCoil)
                    tempSys.HeatCap += thisHeatingCoilObj.Duty.Value
                ElseIf TypeOf thisTPDSystem.GetComponent(j) Is TPD.CoolingCoil Then
                    thisCoolingCoilObj = CType(thisTPDSystem.GetComponent(j), TPD.CoolingCoil)
                    tempSys.CoolCap += thisCoolingCoilObj.Duty.Value
                End If
                j += 1
            Loop

            'find the extract fan - we need this because of the split of the fans in 2 fan VAV system into supply and extract fan
            tempSys.ExtractFanIndex = -1
            ' The extract fan is searched for only when there are two or more fans and at least
            ' one extract damper. Ducts are walked by index until one runs from the first extract
            ' damper straight into fan 0 or fan 1, or until GetDuct returns Nothing. A third fan
            ' is never chosen, and -1 remains when nothing matches.
            If tempSys.TPDFans.Count > 1 AndAlso tempSys.TPDExtractDampers.Count > 0 Then
                j = 1
                Do While tempSys.ExtractFanIndex = -1 AndAlso Not thisTPDSystem.GetDuct(j) Is Nothing
                    thisDuct = thisTPDSystem.GetDuct(j)
                    If TypeOf (thisDuct.GetUpstreamComponent) Is TPD.Damper Then
                        If thisDuct.GetUpstreamComponent Is tempSys.TPDExtractDampers(0) Then
                            If TypeOf (thisDuct.GetDownstreamComponent) Is TPD.Fan Then
                                If thisDuct.GetDownstreamComponent Is tempSys.TPDFans(0) Then
                                    tempSys.ExtractFanIndex = 0
                                Else
                                    If thisDuct.GetDownstreamComponent Is tempSys.TPDFans(1) Then
                                        tempSys.ExtractFanIndex = 1
                                    End If
                                End If
                            End If
                        End If
                    End If
                    j += 1
                Loop
            End If

            '******** only 1 DAF per system and track min flow for BL system
            tempSys.DAF = SystemDesignFR
            ' An exchanger entry is made for every system, baseline or not, so thisExchList
            ' mirrors thisSystemList.
            thisExch = New clsExchangerInfo
            thisExch.SystemName = tempSys.Name
            thisExch.TPDSystem = thisTPDSystem
            thisExch.TPDExch = thisExchObj
            If tempSys.TPDEconomisers.Count > 0 Then
                ' Only the first optimiser is linked.
                thisExch.TPDOpti = tempSys.TPDEconomisers(0)
            End If
            ' The exchanger entry gets the same flows as the system, and CheckEnableBaselineHR
            ' compares them after scaling.
            thisExch.DAF = SystemDesignFR
            thisExch.FAR = SystemMinFR
            ExistingRegsVersion = myEnergyCentre.DataStore.GetInt("AshraeExchRegsVersion" & thisTPDSystem.GUID)    'defaults to 0
            ' No saved exchanger regs version means no saved exchanger data, so defaults come from
            ' the system. Any baseline type gets CheckRegs and heating to 60F. The regs version
            ' follows the fan efficiency method, and sys 9/10 get no cooling.
            If ExistingRegsVersion = 0 Then     'fill in some default data
                Select Case tempSys.BLType
                    Case modEnums.BaselineSystemType.NoneSelected
                        thisExch.Method = modEnums.ExchangerMethod.NoneSelected
                    Case Else
                        thisExch.Method = modEnums.ExchangerMethod.CheckRegs
                End Select
                ' A fan efficiency method not listed here leaves RegsVersion as it was on the new
                ' object.
                Select Case tempSys.FanEffMethod
                    Case modEnums.FanEffMethod.NoneSelected
                        thisExch.RegsVersion = modEnums.NPORegsVersion.NoneSelected
                    Case modEnums.FanEffMethod.NPO2007, modEnums.FanEffMethod.EnterValue2007
                        thisExch.RegsVersion = modEnums.NPORegsVersion.v2007
                    Case modEnums.FanEffMethod.NPO2010A, modEnums.FanEffMethod.NPO2010B, modEnums.FanEffMethod.NPO2010C, modEnums.FanEffMethod.EnterValue2010
                        thisExch.RegsVersion = modEnums.NPORegsVersion.v2010
                    Case modEnums.FanEffMethod.NPO2013, modEnums.FanEffMethod.EnterValue2013
                        thisExch.RegsVersion = modEnums.NPORegsVersion.v2013
                    Case modEnums.FanEffMethod.NPO2016, modEnums.FanEffMethod.EnterValue2016
                        thisExch.RegsVersion = modEnums.NPORegsVersion.v2016
                    Case modEnums.FanEffMethod.NPO2019, modEnums.FanEffMethod.EnterValue2019
                        thisExch.RegsVersion = modEnums.NPORegsVersion.v2019
                    Case modEnums.FanEffMethod.NPO2022, modEnums.FanEffMethod.EnterValue2022
                        thisExch.RegsVersion = modEnums.NPORegsVersion.v2022
                End Select
                Select Case tempSys.BLType
                    Case modEnums.BaselineSystemType.NoneSelected, modEnums.BaselineSystemType.BLsys9, modEnums.BaselineSystemType.BLsys10, modEnums.BaselineSystemType.sys9or10
                        thisExch.HasCooling = False
                    Case Else
                        thisExch.HasCooling = True
                End Select
                Select Case tempSys.BLType
                    Case modEnums.BaselineSystemType.NoneSelected
                        thisExch.HeatingTo60F = False
                    Case Else
                        thisExch.HeatingTo60F = True
                End Select
            Else
                'now we have the old project data we can finish the exchanger items
                ExistingExchFlags = myEnergyCentre.DataStore.GetInt("AshraeExchFlags" & thisTPDSystem.GUID)         'defaults to 0
                ExistingExchClimateZone = myEnergyCentre.DataStore.GetInt("AshraeExchClimateZone" & thisTPDSystem.GUID)         'defaults to 0 (none selected)
                ExistingExchMethod = myEnergyCentre.DataStore.GetInt("AshraeExchMethod" & thisTPDSystem.GUID)       'defaults to 0 (none selected)
                thisExch.RegsVersion = CType(ExistingRegsVersion, NPORegsVersion)
                thisExch.ClimateZone = CType(ExistingExchClimateZone, NPOClimateZone)
                thisExch.Method = CType(ExistingExchMethod, ExchangerMethod)
                thisExch.NPOFlags = ExistingExchFlags
            End If
            thisExchList.Add(thisExch)
        Next

    End Sub
    ''' <summary>
    ''' Writes each plant item's settings to its energy centre's DataStore under the keys
    ''' ImportPlantStuff reads. Every write has its own Try, so a failure is reported with its own
    ''' code and the remaining writes still run. Chillers save only their regs version, boilers add
    ''' fuel and large area, and heat pumps add fuel and ASHP type.
    ''' </summary>
    Sub ApplyPlantDataStore()       'we have made a change to the plant data so ensure it is saved in the data store
        For Each thisPlant As clsPlantEquipment In thisPlantEqList
            Select Case thisPlant.PlantType
                Case PlantEquip.ASHP
                    Try
                        ' The same LastRunLuaVersion key and value are written for each plant
                        ' item, whatever its type.
                        thisPlant.TPDASHP.GetPlantRoom.GetEnergyCentre.DataStore.SetString("LastRunLuaVersion", "9.5.7")        'to make sure all bets are off
                    Catch ex As Exception
                        SomeSortOfError(FmtStr("FMT_FailedToMakeChangesToPlantProperties", thisPlant.TPDASHP.GetPlantRoom.GetEnergyCentre.Name), "0067")
                    End Try
                    Try
                        ' Enum properties passed to SetInt are stored as their integer values,
                        ' which ImportPlantStuff casts back.
                        thisPlant.TPDASHP.GetPlantRoom.GetEnergyCentre.DataStore.SetInt("AshraeRegsVersion" & thisPlant.TPDASHP.GUID, thisPlant.RegsVersion)
                    Catch ex As Exception
                        SomeSortOfError(FmtStr("FMT_FailedToMakeChangesToPlantProperties", thisPlant.Name), "0056")
                    End Try
                    Try
                        thisPlant.TPDASHP.GetPlantRoom.GetEnergyCentre.DataStore.SetInt("AshraeHeatingType" & thisPlant.TPDASHP.GUID, thisPlant.Fuel)
                    Catch ex As Exception
                        SomeSortOfError(FmtStr("FMT_FailedToMakeChangesToPlantProperties", thisPlant.Name), "0057")
                    End Try
                    Try
                        thisPlant.TPDASHP.GetPlantRoom.GetEnergyCentre.DataStore.SetInt("AshraeASHPType" & thisPlant.TPDASHP.GUID, thisPlant.ASHPType)
                    Catch ex As Exception
                        SomeSortOfError(FmtStr("FMT_FailedToMakeChangesToPlantProperties", thisPlant.Name), "0064")
                    End Try
                Case PlantEquip.Boiler
                    Try
                        thisPlant.TPDBoiler.GetPlantRoom.GetEnergyCentre.DataStore.SetString("LastRunLuaVersion", "9.5.7")        'to make sure all bets are off
                    Catch ex As Exception
                        SomeSortOfError(FmtStr("FMT_FailedToMakeChangesToPlantProperties", thisPlant.TPDBoiler.GetPlantRoom.GetEnergyCentre.Name), "0067")
                    End Try
                    Try
                        thisPlant.TPDBoiler.GetPlantRoom.GetEnergyCentre.DataStore.SetInt("AshraeRegsVersion" & thisPlant.TPDBoiler.GUID, thisPlant.RegsVersion)
                    Catch ex As Exception
                        SomeSortOfError(FmtStr("FMT_FailedToMakeChangesToPlantProperties", thisPlant.Name), "0058")
                    End Try
                    Try
                        thisPlant.TPDBoiler.GetPlantRoom.GetEnergyCentre.DataStore.SetInt("AshraeHeatingType" & thisPlant.TPDBoiler.GUID, thisPlant.Fuel)
                    Catch ex As Exception
                        SomeSortOfError(FmtStr("FMT_FailedToMakeChangesToPlantProperties", thisPlant.Name), "0059")
                    End Try
                    Try
                        ' LargeArea is a Boolean converted implicitly to Integer, so True is
                        ' stored as -1. ImportPlantStuff treats any nonzero value as True, so the
                        ' round trip holds.
                        thisPlant.TPDBoiler.getplantroom.getenergycentre.datastore.setint("AshraeBoilerLargeArea" & thisPlant.TPDBoiler.guid, thisPlant.LargeArea)
                    Catch ex As Exception
                        SomeSortOfError(FmtStr("FMT_FailedToMakeChangesToPlantProperties", thisPlant.Name), "0061")
                    End Try
                Case PlantEquip.WaterSourceChiller
                    Try
                        thisPlant.TPDWSChiller.GetPlantRoom.GetEnergyCentre.DataStore.SetString("LastRunLuaVersion", "9.5.7")        'to make sure all bets are off
                    Catch ex As Exception
                        SomeSortOfError(FmtStr("FMT_FailedToMakeChangesToPlantProperties", thisPlant.TPDWSChiller.GetPlantRoom.GetEnergyCentre.Name), "0067")
                    End Try
                    Try
                        thisPlant.TPDWSChiller.GetPlantRoom.GetEnergyCentre.DataStore.SetInt("AshraeRegsVersion" & thisPlant.TPDWSChiller.GUID, thisPlant.RegsVersion)
                    Catch ex As Exception
                        SomeSortOfError(FmtStr("FMT_FailedToMakeChangesToPlantProperties", thisPlant.Name), "0060")
                    End Try
            End Select
        Next
    End Sub
    ''' <summary>
    ''' Writes each system's type, horsepower option, pressure drop and efficiency method, plus any
    ''' typed horsepower or efficiency. It also writes each exchanger entry's flags, climate zone,
    ''' method and regs version, all under the keys ImportAirsideStuff reads back. Every write has
    ''' its own Try with its own error code.
    ''' </summary>
    Sub ApplyAirsideDataStore()     'save the various values in the datastore so they are remembered

        For Each thisSystem As clsBaselineSystem In thisSystemList
            Try
                thisSystem.TPDSystem.GetPlantRoom.GetEnergyCentre.DataStore.SetString("LastRunLuaVersion", "9.5.7")        'to make sure all bets are off
            Catch ex As Exception
                SomeSortOfError(FmtStr("FMT_FailedToMakeChangesToPlantProperties", thisSystem.TPDSystem.GetPlantRoom.GetEnergyCentre.Name), "0067")
            End Try
            Try
                ' PDA is converted with CDbl inside the Try, so a pressure drop that does not
                ' convert is reported as 0009 and the loop continues.
                thisSystem.TPDSystem.GetPlantRoom.GetEnergyCentre.DataStore.SetDbl("AshraeFanPressureDrop" & thisSystem.TPDSystem.GUID, CDbl(thisSystem.PDA))
            Catch ex As Exception
                SomeSortOfError(FmtStr("FMT_FailedToMakeChangesToSystemProperties", thisSystem.Name), "0009")
            End Try
            Try
                thisSystem.TPDSystem.GetPlantRoom.GetEnergyCentre.DataStore.SetInt("AshraeFanHPOption" & thisSystem.TPDSystem.GUID, thisSystem.Opt)
            Catch ex As Exception
                SomeSortOfError(FmtStr("FMT_FailedToMakeChangesToSystemProperties", thisSystem.Name), "0011")
            End Try
            Try
                thisSystem.TPDSystem.GetPlantRoom.GetEnergyCentre.DataStore.SetInt("AshraeSystemType" & thisSystem.TPDSystem.GUID, thisSystem.BLType)
            Catch ex As Exception
                SomeSortOfError(FmtStr("FMT_FailedToMakeChangesToSystemProperties", thisSystem.Name), "0010")
            End Try
            Try
                thisSystem.TPDSystem.GetPlantRoom.GetEnergyCentre.DataStore.SetInt("AshraeFanEfficiencyMethod" & thisSystem.TPDSystem.GUID, thisSystem.FanEffMethod)
            Catch ex As Exception
                SomeSortOfError(FmtStr("FMT_FailedToMakeChangesToSystemProperties", thisSystem.Name), "0023")
            End Try
            'store custom efficiencies
            If thisSystem.Opt = 3 Then
                ' sys1or2 and sys9or10 store no custom value; CalcAshraeSFP gives them the NA
                ' label as HP and Eff. GeneraliseType is called outside any Try here, so an
                ' unrecognised type throws out of this method.
                Select Case GeneraliseType(thisSystem.BLType)
                    Case modEnums.BaselineSystemType.sys1or2
                    Case modEnums.BaselineSystemType.sys9or10
                    Case Else
                        Try
                            thisSystem.TPDSystem.GetPlantRoom.GetEnergyCentre.DataStore.SetDbl("AshraeCustomHP" & thisSystem.TPDSystem.GUID, CDbl(thisSystem.HP))
                        Catch ex As Exception
                            SomeSortOfError(FmtStr("FMT_FailedToMakeChangesToSystemProperties", thisSystem.Name), "0029")
                        End Try
                End Select
            End If
            If modMisc.IsEnterValueMethod(thisSystem.FanEffMethod) Then
                Select Case GeneraliseType(thisSystem.BLType)
                    Case modEnums.BaselineSystemType.sys1or2
                    Case modEnums.BaselineSystemType.sys9or10
                    Case Else
                        Try
                            thisSystem.TPDSystem.GetPlantRoom.GetEnergyCentre.DataStore.SetDbl("AshraeCustomEff" & thisSystem.TPDSystem.GUID, CDbl(thisSystem.Eff))
                        Catch ex As Exception
                            SomeSortOfError(FmtStr("FMT_FailedToMakeChangesToSystemProperties", thisSystem.Name), "0030")
                        End Try
                End Select
            End If
        Next
        'store the various exchanger options
        For Each thisExchSystem As clsExchangerInfo In thisExchList
            Try
                ' ImportAirsideStuff restores climate zone, method and flags only when the regs
                ' version key reads nonzero. The regs version written here therefore decides
                ' whether the next import uses these values or rebuilds defaults.
                thisExchSystem.TPDSystem.GetPlantRoom.GetEnergyCentre.DataStore.SetInt("AshraeExchFlags" & thisExchSystem.TPDSystem.GUID, thisExchSystem.NPOFlags)
            Catch ex As Exception
                SomeSortOfError(FmtStr("FMT_FailedToMakeChangesToSystemProperties", thisExchSystem.SystemName), "0043")
            End Try
            Try
                thisExchSystem.TPDSystem.GetPlantRoom.GetEnergyCentre.DataStore.SetInt("AshraeExchClimateZone" & thisExchSystem.TPDSystem.GUID, thisExchSystem.ClimateZone)
            Catch ex As Exception
                SomeSortOfError(FmtStr("FMT_FailedToMakeChangesToSystemProperties", thisExchSystem.SystemName), "0044")
            End Try
            Try
                thisExchSystem.TPDSystem.GetPlantRoom.GetEnergyCentre.DataStore.SetInt("AshraeExchMethod" & thisExchSystem.TPDSystem.GUID, thisExchSystem.Method)
            Catch ex As Exception
                SomeSortOfError(FmtStr("FMT_FailedToMakeChangesToSystemProperties", thisExchSystem.SystemName), "0045")
            End Try
            Try
                thisExchSystem.TPDSystem.GetPlantRoom.GetEnergyCentre.DataStore.SetInt("AshraeExchRegsVersion" & thisExchSystem.TPDSystem.GUID, thisExchSystem.RegsVersion)
            Catch ex As Exception
                SomeSortOfError(FmtStr("FMT_FailedToMakeChangesToSystemProperties", thisExchSystem.SystemName), "0046")
            End Try
        Next
    End Sub
    ''' <summary>
    ''' Refreshes EnableBaselineExchanger for each entry. Exchanger efficiencies are then written
    ''' only for systems that have an exchanger, an optimiser and a regs version. The branches are
    ''' tried in order: an explicit OverrideOff or OverrideOn wins over NonFlowException and
    ''' NonFlowCompulsion, and an exception wins over a compulsion.
    ''' </summary>
    Sub ApplyExchangerChangesToTPD()
        For Each thisExchInfo As clsExchangerInfo In thisExchList
            ' The enable flag is refreshed for every entry, including those skipped by the
            ' condition below.
            CheckEnableBaselineHR(thisExchInfo)
            If thisExchInfo.HasExchanger AndAlso thisExchInfo.HasOptimiser AndAlso Not thisExchInfo.RegsVersion = modEnums.NPORegsVersion.NoneSelected Then
                Dim thisExchanger As TPD.Exchanger = thisExchInfo.TPDExch
                Dim Code As String = ""
                ' Each branch clears existing modifiers before setting the value, so modifiers
                ' from an earlier run do not stack on the new efficiency. Sensible and latent
                ' efficiency always get the same value, 0.5 for on and 0 for off, and the latent
                ' type is set to the same value in every branch.
                If thisExchInfo.Method = modEnums.ExchangerMethod.OverrideOn Then
                    thisExchanger.SensibleEfficiency.ClearModifiers()
                    thisExchanger.SensibleEfficiency.Value = 0.5
                    thisExchanger.ExchLatType = CType(1, TPD.tpdExchangerLatentType)
                    thisExchanger.LatentEfficiency.ClearModifiers()
                    thisExchanger.LatentEfficiency.Value = 0.5
                ElseIf thisExchInfo.Method = modEnums.ExchangerMethod.OverrideOff Then
                    thisExchanger.SensibleEfficiency.ClearModifiers()
                    thisExchanger.SensibleEfficiency.Value = 0.0
                    thisExchanger.ExchLatType = CType(1, TPD.tpdExchangerLatentType)
                    thisExchanger.LatentEfficiency.ClearModifiers()
                    thisExchanger.LatentEfficiency.Value = 0.0
                ElseIf Not thisExchInfo.ClimateZone = modEnums.NPOClimateZone.NoneSelected AndAlso thisExchInfo.NonFlowException Then
                    thisExchanger.SensibleEfficiency.ClearModifiers()
                    thisExchanger.SensibleEfficiency.Value = 0.0
                    thisExchanger.ExchLatType = CType(1, TPD.tpdExchangerLatentType)
                    thisExchanger.LatentEfficiency.ClearModifiers()
                    thisExchanger.LatentEfficiency.Value = 0.0
                ElseIf Not thisExchInfo.ClimateZone = modEnums.NPOClimateZone.NoneSelected AndAlso thisExchInfo.NonFlowCompulsion Then
                    thisExchanger.SensibleEfficiency.ClearModifiers()
                    thisExchanger.SensibleEfficiency.Value = 0.5
                    thisExchanger.ExchLatType = CType(1, TPD.tpdExchangerLatentType)
                    thisExchanger.LatentEfficiency.ClearModifiers()
                    thisExchanger.LatentEfficiency.Value = 0.5
                ElseIf (thisExchInfo.Method = modEnums.ExchangerMethod.CheckRegs) AndAlso Not thisExchInfo.ClimateZone = modEnums.NPOClimateZone.NoneSelected Then
                    'get the multiline function string from the module
                    thisExchanger.SensibleEfficiency.ClearModifiers()
                    thisExchanger.SensibleEfficiency.Value = 0.5
                    thisExchanger.ExchLatType = CType(1, TPD.tpdExchangerLatentType)
                    thisExchanger.LatentEfficiency.ClearModifiers()
                    thisExchanger.LatentEfficiency.Value = 0.5
                    ' For CheckRegs, the 0.5 base is acted on by the Lua modifier from
                    ' ExchangerLuaString, and the same code goes onto both sensible and latent
                    ' efficiency. A CheckRegs entry without a climate zone, or any other method
                    ' value, matches no branch and leaves the exchanger as it was.
                    Code = ExchangerLuaString(thisExchInfo)
                    thisExchanger.SensibleEfficiency.AddModifierLua().Code = Code
                    thisExchanger.LatentEfficiency.AddModifierLua().Code = Code
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' For each system, recalculates outputs with CalcAshraeSFP, converts them into a total fan
    ''' pressure in Pa and an efficiency, and writes those to the TPD fans. For VAV systems other
    ''' than sys11 it also writes damper and optimiser pressure drops. Systems without a baseline
    ''' type are skipped before anything is written.
    ''' </summary>
    Sub ApplyFanChangesToTPD()      'converts from ASHRAE output to TPD input and programs TPD
        Dim BaselineSysType As modEnums.BaselineSystemType = modEnums.BaselineSystemType.NoneSelected
        For Each thisSystem As clsBaselineSystem In thisSystemList
            ' CalcAshraeSFP must run first, because the typed-value and shared-pressure paths
            ' below read SFP and Eff back from the strings it writes.
            CalcAshraeSFP(thisSystem)
            BaselineSysType = modMain.GeneraliseType(thisSystem.BLType)
            Dim Code As String = ""

            Dim SfpPa As Double
            Dim SfpW As Double
            Select Case BaselineSysType
                Case modEnums.BaselineSystemType.NoneSelected
                    Continue For
                ' sys1or2 and sys9or10 use the same fixed SFP as CalcAshraeSFP, multiplied by 1000
                ' to give the pressure.
                Case modEnums.BaselineSystemType.sys1or2, modEnums.BaselineSystemType.sys9or10
                    SfpW = 0.6356639999999999
                    SfpPa = 1000 * SfpW
                Case modEnums.BaselineSystemType.BL_CAV
                    If thisSystem.Opt = modEnums.FanHPOption.Option1 Then
                        ' For Option1 and Option2, SfpW is horsepower per unit of DAF and the
                        ' pressure is SfpW times 746000. CAV Option1 gives 2.11888 × 0.0011 =
                        ' 0.0023308 and 1738.75 Pa. The fan efficiency is then set to 1 with the
                        ' Lua code from FanLuaString; with an enter-value efficiency method no
                        ' code is built and the typed efficiency is used instead.
                        SfpW = 2.11888 * 0.0011
                        SfpPa = 746000 * SfpW             'Pa
                        If Not IsEnterValueMethod(thisSystem.FanEffMethod) Then Code = FanLuaString(SfpW, thisSystem.FanEffMethod)
                    ElseIf thisSystem.Opt = modEnums.FanHPOption.Option2 Then
                        SfpW = 2.11888 * (0.00094 + CDbl(thisSystem.PDA) / 4131)
                        SfpPa = 746000 * SfpW             'Pa
                        If Not IsEnterValueMethod(thisSystem.FanEffMethod) Then Code = FanLuaString(SfpW, thisSystem.FanEffMethod)
                    Else
                        ' With a typed horsepower, the pressure is SFP × Eff/100 × 1000, which
                        ' recovers the formula's figure: SFP 1.9107 at Eff 91 gives 1738.7 Pa. Eff
                        ' here is the value CalcAshraeSFP rounded to one decimal place.
                        SfpPa = 1000 * CDbl(thisSystem.SFP) * CDbl(thisSystem.Eff) * 0.01
                    End If
                Case modEnums.BaselineSystemType.BL_VAV
                    If thisSystem.Opt = modEnums.FanHPOption.Option1 Then
                        SfpW = 2.11888 * 0.0015
                        SfpPa = 746000 * SfpW             'Pa
                        If Not IsEnterValueMethod(thisSystem.FanEffMethod) Then Code = FanLuaString(SfpW, thisSystem.FanEffMethod)
                    ElseIf thisSystem.Opt = modEnums.FanHPOption.Option2 Then
                        SfpW = 2.11888 * (0.0013 + CDbl(thisSystem.PDA) / 4131)
                        SfpPa = 746000 * SfpW             'Pa
                        If Not IsEnterValueMethod(thisSystem.FanEffMethod) Then Code = FanLuaString(SfpW, thisSystem.FanEffMethod)
                    Else
                        SfpPa = 1000 * CDbl(thisSystem.SFP) * CDbl(thisSystem.Eff) * 0.01
                    End If
                Case Else
                    UnexpectedError("0033")
            End Select

            ' For SfpPa 1400, the supply fan gets 800 Pa and the extract fan 600 Pa. The supply
            ' dampers then get 800 × 2/3 - 5 = 528.3 and the extract damper 600 × 2/3 + 5 = 405.
            ' The optimiser gets (800 - 600)/3 = 66.7, which always equals SfpPa/21.
            If BaselineSysType = modEnums.BaselineSystemType.BL_VAV AndAlso thisSystem.BLType <> modEnums.BaselineSystemType.BLsys11 Then       'sys 11 has no extract damper
                'the supply fan gets 4/7 of the pressure and the extract fan the rest
                Dim SupplyFanPressure As Double = SfpPa * (4 / 7)
                Dim ExtractFanPressure As Double = SfpPa - SupplyFanPressure
                Dim SupplyDamperPressureDrop As Double = SupplyFanPressure * (2 / 3) - 5
                Dim ExtractDamperPressureDrop As Double = ExtractFanPressure * (2 / 3) + 5
                Dim OptimiserPressureDrop As Double = (SupplyFanPressure - ExtractFanPressure) / 3

                Try
                    ' The supply fan sits at 1 - ExtractFanIndex and the extract fan at
                    ' ExtractFanIndex, so each of the first two fans takes one part of the split.
                    ' A third fan in a VAV system receives no pressure or efficiency in this
                    ' branch. Both fans get the same efficiency value or the same Lua code.
                    If thisSystem.Opt = modEnums.FanHPOption.EnterValue OrElse IsEnterValueMethod(thisSystem.FanEffMethod) Then
                        thisSystem.TPDFans.Item(1 - thisSystem.ExtractFanIndex).OverallEfficiency.ClearModifiers()
                        thisSystem.TPDFans.Item(1 - thisSystem.ExtractFanIndex).OverallEfficiency.Value = CDbl(thisSystem.Eff) * 0.01
                    Else
                        thisSystem.TPDFans.Item(1 - thisSystem.ExtractFanIndex).OverallEfficiency.ClearModifiers()
                        thisSystem.TPDFans.Item(1 - thisSystem.ExtractFanIndex).OverallEfficiency.Value = 1
                        thisSystem.TPDFans.Item(1 - thisSystem.ExtractFanIndex).OverallEfficiency.AddModifierLua.Code = Code
                        'use the function string extracted earlier
                    End If
                    thisSystem.TPDFans.Item(1 - thisSystem.ExtractFanIndex).Pressure = SupplyFanPressure
                Catch ex As Exception
                    SomeSortOfError(FmtStr("FMT_CouldNotApplySFPToFanInSystem", thisSystem.Name), "0027")
                End Try

                Try
                    If thisSystem.Opt = modEnums.FanHPOption.EnterValue OrElse IsEnterValueMethod(thisSystem.FanEffMethod) Then
                        thisSystem.TPDFans.Item(thisSystem.ExtractFanIndex).OverallEfficiency.ClearModifiers()
                        thisSystem.TPDFans.Item(thisSystem.ExtractFanIndex).OverallEfficiency.Value = CDbl(thisSystem.Eff) * 0.01
                    Else
                        thisSystem.TPDFans.Item(thisSystem.ExtractFanIndex).OverallEfficiency.ClearModifiers()
                        thisSystem.TPDFans.Item(thisSystem.ExtractFanIndex).OverallEfficiency.Value = 1
                        thisSystem.TPDFans.Item(thisSystem.ExtractFanIndex).OverallEfficiency.AddModifierLua.Code = Code
                        'use the function string extracted earlier
                    End If
                    thisSystem.TPDFans.Item(thisSystem.ExtractFanIndex).Pressure = ExtractFanPressure
                Catch ex As Exception
                    SomeSortOfError(FmtStr("FMT_CouldNotApplySFPToFanInSystem", thisSystem.Name), "0028")
                End Try

                For Each thisDamper As TPD.Damper In thisSystem.TPDSupplyDampers
                    Try
                        thisDamper.DesignPressureDrop = SupplyDamperPressureDrop
                    Catch ex As Exception
                        SomeSortOfError(FmtStr("FMT_CouldNotApplyPressureDropToDamperInSystem", thisSystem.Name), "0024")
                    End Try
                Next

                Try
                    ' Only the first extract damper and the first optimiser are written;
                    ' CheckInputsGood requires exactly one of each for these systems.
                    thisSystem.TPDExtractDampers(0).DesignPressureDrop = ExtractDamperPressureDrop
                Catch ex As Exception
                    SomeSortOfError(FmtStr("FMT_CouldNotApplyPressureDropToDamperInSystem", thisSystem.Name), "0025")
                End Try

                Try
                    thisSystem.TPDEconomisers(0).DesignPressureDrop = OptimiserPressureDrop
                Catch ex As Exception
                    SomeSortOfError(FmtStr("FMT_CouldNotApplyPressureDropToOptimiserInSystem", thisSystem.Name), "0026")
                End Try

            Else 'all other systems - the pressure is shared equally between the fans
                ' Every other system divides SfpPa equally over its fans: 1738.75 Pa over three
                ' CAV fans gives 579.6 each.
                For Each thisFan As TPD.Fan In thisSystem.TPDFans
                    Try
                        ' An Eff equal to the NA label means CalcAshraeSFP produced no efficiency,
                        ' as for sys1or2 and sys9or10. The fan is then set to efficiency 1 with no
                        ' modifier, and only the pressure is applied.
                        If thisSystem.Eff = modMisc.FmtStr("LBL_NA") Then
                            thisFan.OverallEfficiency.Value = 1
                            thisFan.OverallEfficiency.ClearModifiers()
                            thisFan.Pressure = SfpPa / thisSystem.TPDFans.Count
                        ElseIf thisSystem.Opt = modEnums.FanHPOption.EnterValue OrElse IsEnterValueMethod(thisSystem.FanEffMethod) Then
                            thisFan.Pressure = SfpPa / thisSystem.TPDFans.Count
                            thisFan.OverallEfficiency.ClearModifiers()
                            thisFan.OverallEfficiency.Value = CDbl(thisSystem.Eff) * 0.01
                        Else
                            thisFan.Pressure = SfpPa / thisSystem.TPDFans.Count
                            thisFan.OverallEfficiency.ClearModifiers()
                            thisFan.OverallEfficiency.Value = 1
                            thisFan.OverallEfficiency.AddModifierLua.Code = Code
                        End If
                    Catch ex As Exception
                        SomeSortOfError(FmtStr("FMT_CouldNotApplySFPToFanInSystem", thisSystem.Name), "0008")
                    End Try
                Next
            End If
        Next
    End Sub
    ''' <summary>
    ''' Looks up a percentage efficiency from horsepower in a stepped table chosen by method. Every
    ''' band uses a strict greater-than, so a boundary value falls in the lower band: in the 2007
    ''' table, 10 hp gives 89.5 and 10.01 gives 91. Enter-value methods have no table and report
    ''' 0022 with a result of 0; CalcAshraeSFP calls this only for the other methods.
    ''' </summary>
    Public Function GetFanEfficiency(ByVal fanHP As Double, ByVal effMethod As FanEffMethod) As Double 'return is percentage
        Select Case effMethod
            Case modEnums.FanEffMethod.NPO2007, modEnums.FanEffMethod.NPO2010A
                'Efficiency Gain Rule 1 y = 13.456Ln(x) + 77.136 : y represents the fan full load rated bhp at design cfm per AMCA Std. 205.
                'This is our existing method for VAV and CAV systems
                If fanHP > 125 Then
                    GetFanEfficiency = CDbl(95)
                ElseIf fanHP > 75 Then
                    GetFanEfficiency = CDbl(94.5)
                ElseIf fanHP > 60 Then
                    GetFanEfficiency = CDbl(94.1)
                ElseIf fanHP > 50 Then
                    GetFanEfficiency = CDbl(93.6)
                ElseIf fanHP > 30 Then
                    GetFanEfficiency = CDbl(93)
                ElseIf fanHP > 20 Then
                    GetFanEfficiency = CDbl(92.4)
                ElseIf fanHP > 10 Then
                    GetFanEfficiency = CDbl(91)
                ElseIf fanHP > 5 Then
                    GetFanEfficiency = CDbl(89.5)
                ElseIf fanHP > 2 Then
                    GetFanEfficiency = CDbl(87.5)
                ElseIf fanHP > 1 Then
                    GetFanEfficiency = CDbl(84)
                Else
                    GetFanEfficiency = CDbl(82.5)
                End If
            ' The NPO2010B table sits higher at each size and has its own break points, such as
            ' 15, 40 and 150 hp.
            Case modEnums.FanEffMethod.NPO2010B
                'Efficiency Gain Rule 3 y = 13.926Ln(x) + 80.14 : y represents the basic fan rated nameplate efficiency.
                If fanHP > 150 Then
                    GetFanEfficiency = CDbl(96.2)
                ElseIf fanHP > 125 Then
                    GetFanEfficiency = CDbl(95.8)
                ElseIf fanHP > 60 Then
                    GetFanEfficiency = CDbl(95.4)
                ElseIf fanHP > 50 Then
                    GetFanEfficiency = CDbl(95)
                ElseIf fanHP > 40 Then
                    GetFanEfficiency = CDbl(94.5)
                ElseIf fanHP > 30 Then
                    GetFanEfficiency = CDbl(94.1)
                ElseIf fanHP > 20 Then
                    GetFanEfficiency = CDbl(93.6)
                ElseIf fanHP > 15 Then
                    GetFanEfficiency = CDbl(93)
                ElseIf fanHP > 10 Then
                    GetFanEfficiency = CDbl(92.4)
                ElseIf fanHP > 5 Then
                    GetFanEfficiency = CDbl(91.7)
                ElseIf fanHP > 2 Then
                    GetFanEfficiency = CDbl(89.5)
                ElseIf fanHP > 1 Then
                    GetFanEfficiency = CDbl(86.5)
                Else
                    GetFanEfficiency = CDbl(85.5)
                End If
            ' NPO2010C matches the 2007 table up to 125 hp and adds 95.4 above 250 hp and 95.8
            ' above 450 hp.
            Case modEnums.FanEffMethod.NPO2010C
                'Stricter version of the fan efficiency table
                If fanHP > 450 Then
                    GetFanEfficiency = CDbl(95.8)
                ElseIf fanHP > 250 Then
                    GetFanEfficiency = CDbl(95.4)
                ElseIf fanHP > 125 Then
                    GetFanEfficiency = CDbl(95)
                ElseIf fanHP > 75 Then
                    GetFanEfficiency = CDbl(94.5)
                ElseIf fanHP > 60 Then
                    GetFanEfficiency = CDbl(94.1)
                ElseIf fanHP > 50 Then
                    GetFanEfficiency = CDbl(93.6)
                ElseIf fanHP > 30 Then
                    GetFanEfficiency = CDbl(93)
                ElseIf fanHP > 20 Then
                    GetFanEfficiency = CDbl(92.4)
                ElseIf fanHP > 10 Then
                    GetFanEfficiency = CDbl(91)
                ElseIf fanHP > 5 Then
                    GetFanEfficiency = CDbl(89.5)
                ElseIf fanHP > 2 Then
                    GetFanEfficiency = CDbl(87.5)
                ElseIf fanHP > 1 Then
                    GetFanEfficiency = CDbl(84)
                Else
                    GetFanEfficiency = CDbl(82.5)
                End If
            ' 2013 to 2022 share the 2007 bands exactly.
            Case modEnums.FanEffMethod.NPO2013, modEnums.FanEffMethod.NPO2016, modEnums.FanEffMethod.NPO2019, modEnums.FanEffMethod.NPO2022
                If fanHP > 125 Then
                    GetFanEfficiency = CDbl(95)
                ElseIf fanHP > 75 Then
                    GetFanEfficiency = CDbl(94.5)
                ElseIf fanHP > 60 Then
                    GetFanEfficiency = CDbl(94.1)
                ElseIf fanHP > 50 Then
                    GetFanEfficiency = CDbl(93.6)
                ElseIf fanHP > 30 Then
                    GetFanEfficiency = CDbl(93)
                ElseIf fanHP > 20 Then
                    GetFanEfficiency = CDbl(92.4)
                ElseIf fanHP > 10 Then
                    GetFanEfficiency = CDbl(91)
                ElseIf fanHP > 5 Then
                    GetFanEfficiency = CDbl(89.5)
                ElseIf fanHP > 2 Then
                    GetFanEfficiency = CDbl(87.5)
                ElseIf fanHP > 1 Then
                    GetFanEfficiency = CDbl(84)
                Else
                    GetFanEfficiency = CDbl(82.5)
                End If
            Case Else
                modMisc.UnexpectedError("0022")
                GetFanEfficiency = 0
        End Select
    End Function
    ''' <summary>
    ''' Maps each specific baseline system number to its family: 1 and 2; 3, 4, 12 and 13 as CAV; 5
    ''' to 8 and 11 as VAV; 9 and 10. The family values map to themselves, so applying it twice
    ''' gives the same result. Anything else reports 0031 and throws; of the callers here, only
    ''' CheckInputsGood catches that.
    ''' </summary>
    Function GeneraliseType(ByVal mySysType As modEnums.BaselineSystemType) As modEnums.BaselineSystemType
        Select Case mySysType
            Case modEnums.BaselineSystemType.NoneSelected
                GeneraliseType = modEnums.BaselineSystemType.NoneSelected
            Case modEnums.BaselineSystemType.BLsys1, modEnums.BaselineSystemType.BLsys2, modEnums.BaselineSystemType.sys1or2
                GeneraliseType = modEnums.BaselineSystemType.sys1or2
            Case modEnums.BaselineSystemType.BLsys3, modEnums.BaselineSystemType.BLsys4, modEnums.BaselineSystemType.BLsys12, modEnums.BaselineSystemType.BLsys13, modEnums.BaselineSystemType.BL_CAV
                GeneraliseType = modEnums.BaselineSystemType.BL_CAV
            Case modEnums.BaselineSystemType.BLsys5, modEnums.BaselineSystemType.BLsys6, modEnums.BaselineSystemType.BLsys7, modEnums.BaselineSystemType.BLsys8, modEnums.BaselineSystemType.BLsys11, modEnums.BaselineSystemType.BL_VAV
                GeneraliseType = modEnums.BaselineSystemType.BL_VAV
            Case modEnums.BaselineSystemType.BLsys9, modEnums.BaselineSystemType.BLsys10, modEnums.BaselineSystemType.sys9or10
                GeneraliseType = modEnums.BaselineSystemType.sys9or10
            Case Else
                UnexpectedError("0031")
                Throw New Exception
        End Select
    End Function
    ''' <summary>
    ''' Writes Lua efficiency modifiers to each plant item that has a regs version. Returns True if
    ''' at least one item was changed and the default False otherwise. ASHPs with no fuel chosen,
    ''' and boilers with no fuel, AllOther or ElectricOrNone, are left untouched. Chillers are
    ''' written whatever their fuel.
    ''' </summary>
    Function ApplyPlantChangesToTPD() As Boolean
        Dim BoilerString As String
        Dim ChillerString As String
        Dim ASHPStringHeating As String
        Dim ASHPStringCooling As String

        For Each thisPlant As clsPlantEquipment In thisPlantEqList
            ' The strings are reset for each item, so nothing from the previous item is reused.
            BoilerString = ""
            ChillerString = ""
            ASHPStringHeating = ""
            ASHPStringCooling = ""
            If Not thisPlant.RegsVersion = NPORegsVersion.NoneSelected Then
                Select Case thisPlant.PlantType
                    Case PlantEquip.ASHP
                        If thisPlant.Fuel = PlantHeatingType.NoneSelected Then
                            'must have no fuel chosen so nothing to do
                        Else
                            Dim thisASHP As TPD.AirSourceHeatPump = thisPlant.TPDASHP
                            ' The ASHP type picks a pair of modLua builders. An unknown type skips
                            ' the item with Continue For before any modifier is cleared.
                            Select Case thisPlant.ASHPType
                                Case PlantASHPType.PTAC
                                    ASHPStringCooling = modLua.PTACLuaStringCooling(thisPlant)
                                    ASHPStringHeating = modLua.PTACLuaStringHeating(thisPlant)
                                Case PlantASHPType.PTHP
                                    ASHPStringCooling = modLua.PTHPLuaStringCooling(thisPlant)
                                    ASHPStringHeating = modLua.PTHPLuaStringHeating(thisPlant)
                                Case PlantASHPType.RooftopAC
                                    ASHPStringCooling = modLua.RoofTopACLuaStringCooling(thisPlant)
                                    ASHPStringHeating = modLua.RooftopACLuaStringHeating(thisPlant)
                                Case PlantASHPType.RooftopHP
                                    ASHPStringCooling = modLua.RoofTopHPLuaStringCooling(thisPlant)
                                    ASHPStringHeating = modLua.RooftopHPLuaStringHeating(thisPlant)
                                Case Else
                                    'should not be possible
                                    Continue For
                            End Select
                            ' Both power properties have their modifiers cleared before one Lua
                            ' modifier is added, so a rerun does not stack modifiers.
                            thisASHP.CoolingPower.ClearModifiers()
                            thisASHP.CoolingPower.AddModifierLua.Code = ASHPStringCooling
                            thisASHP.HeatingPower.ClearModifiers()
                            thisASHP.HeatingPower.AddModifierLua.Code = ASHPStringHeating
                            ApplyPlantChangesToTPD = True
                        End If
                    Case PlantEquip.Boiler
                        Select Case thisPlant.Fuel
                            Case PlantHeatingType.NoneSelected       'must have no fuel chosen so nothing to do
                            Case PlantHeatingType.AllOther
                            Case PlantHeatingType.ElectricOrNone
                            Case Else    'all fuel sources are the same in terms of efficiency
                                BoilerString = modLua.BoilerLuaString(thisPlant)
                                With thisPlant.TPDBoiler
                                    ' The boiler is reduced to a single unit taking 100 percent of
                                    ' the load, with a base efficiency of 100 on which the Lua
                                    ' modifier from BoilerLuaString then acts.
                                    .Multiplicity = 1                   'multiplicity is how many identical boilers there are in the system
                                    .SetBoilerPercentage(1, 100)        'our input is always 100%
                                    .GetBoilerEfficiency(1).ClearModifiers()
                                    .GetBoilerEfficiency(1).Value = 100
                                    .GetBoilerEfficiency(1).AddModifierLua.Code = BoilerString
                                End With
                                ApplyPlantChangesToTPD = True
                        End Select
                    Case PlantEquip.WaterSourceChiller
                        ' The chiller's base efficiency is set to 1, and ChillerLuaString supplies
                        ' the modifier that acts on it.
                        ChillerString = modLua.ChillerLuaString(thisPlant)
                        With thisPlant.TPDWSChiller
                            .Efficiency.ClearModifiers()            'not that there should be any anyway
                            .Efficiency.Value = 1                   'our input is always 100%
                            .Efficiency.AddModifierLua.Code = ChillerString
                        End With
                        ApplyPlantChangesToTPD = True
                End Select
            End If
        Next

    End Function

End Module
