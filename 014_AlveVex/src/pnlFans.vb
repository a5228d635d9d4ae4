''' <summary>
''' Shows each baseline system in a grid with columns for system type, fan horsepower method, fan
''' efficiency method, pressure drop, design flow, horsepower, efficiency, specific fan power and
''' total fan power, with every header and tooltip text fetched through FmtStr. Loading binds the
''' grid to thisSystemList, runs CalcAshraeSFP on each bound system and fills two global combo
''' boxes, and PanelLoaded reports when that has finished. The apply button copies the combo
''' selections onto every system in the grid, can set RegsVersion on every exchanger in
''' thisExchList, then refreshes the exchanger panel, recalculates each system and redraws the grid.
''' </summary>
Public Class pnlFans
    ''' <summary>
    ''' Set only as the last step of the Load handler, so it stays False if anything before that
    ''' step throws.
    ''' </summary>
    Private myPanelLoaded As Boolean = False

    ReadOnly Property PanelLoaded As Boolean
        Get
            Return myPanelLoaded
        End Get
    End Property

    Private Sub pnlFans_Load(sender As Object, e As EventArgs) Handles Me.Load

        Dim j As Integer

        Try
            ' A failure here is swallowed and myUnitsSystem keeps its earlier value. Only the
            ' value 1 selects the CFM and W/cfm headers below, and any other value selects the L/s
            ' ones.
            myUnitsSystem = New TasConv.TasConverter().GetGeneralSystem
        Catch ex As Exception

        End Try

        Me.Text = FmtStr("LBL_NPOAirsideEfficiencyTool") & " - " & FmtStr("LBL_Fans")
        btnApplyAll.Text = FmtStr("LBL_ApplySettingsToAllSystems")

        headerName.HeaderText = FmtStr("LBL_SystemName")
        headerNoFans.HeaderText = FmtStr("LBL_NumberOfFans")
        headerAshraeType.HeaderText = FmtStr("LBL_BaselineSystemType")
        headerAshraeType.ToolTipText = FmtStr("LBL_BaselineHVACSystemTypeRef") & vbCrLf &
                                       FmtStr("LBL_BaselineHVACSystemTypeRef0710") & vbCrLf &
                                       FmtStr("LBL_BaselineHVACSystemTypeRef13")

        headerOption.HeaderText = FmtStr("LBL_FanHorsePowerMethod")
        headerOption.ToolTipText = FmtStr("LBL_CalcMethodFanHPRef") & vbCrLf &
                                   FmtStr("LBL_ForSystems3to8only") & vbCrLf &
                                   FmtStr("LBL_CalcMethodFanHPRef0710") & vbCrLf &
                                   FmtStr("LBL_CalcMethodFanHPRef13")

        headerEffMethod.HeaderText = FmtStr("LBL_FanEfficiencyMethod")
        headerEffMethod.ToolTipText = FmtStr("LBL_CalcMethodFanEfficiencyRef") & vbCrLf &
                                      FmtStr("LBL_ForSystems3to8only") & vbCrLf &
                                      FmtStr("LBL_CalcMethodFanEfficiencyRef071013") & vbCrLf &
                                      FmtStr("LBL_CalcMethodFanEfficiencyRef1619")

        headerPressureDrop.HeaderText = FmtStr("LBL_PressureDropAdjustment")
        headerPressureDrop.ToolTipText = FmtStr("LBL_FanPowerLPDARef") & vbCrLf &
                                         FmtStr("LBL_ForSystems3to8UsingOption2Only") & vbCrLf &
                                         FmtStr("LBL_FanPowerLPDARef0710") & vbCrLf &
                                         FmtStr("LBL_FanPowerLPDARef13")

        If (myUnitsSystem = 1) Then
            headerDesignFlow.HeaderText = FmtStr("LBL_DesignAirFlowRateCFM")
        Else
            headerDesignFlow.HeaderText = FmtStr("LBL_DesignAirFlowRateLS")
        End If
        headerDesignFlow.ToolTipText = FmtStr("LBL_MaxFlowRateAfterSizingRun")

        headerHP.HeaderText = FmtStr("LBL_Horsepower")
        headerHP.ToolTipText = FmtStr("LBL_FanHorsepower")

        headerEfficiency.HeaderText = FmtStr("LBL_EfficiencyPC")
        headerEfficiency.ToolTipText = FmtStr("LBL_MotorEfficiencyRef") & vbCrLf &
                                       FmtStr("LBL_CalcMethodFanEfficiencyRef071013") & vbCrLf &
                                       FmtStr("LBL_CalcMethodFanEfficiencyRef1619")

        If (myUnitsSystem = 1) Then
            headerSFP.HeaderText = FmtStr("LBL_SystemSFPWcfm")
        Else
            headerSFP.HeaderText = FmtStr("LBL_SystemSFPWls")
        End If
        headerSFP.ToolTipText = FmtStr("LBL_SystemSFPRef") & vbCrLf &
                                FmtStr("LBL_SystemSFPRef07") & vbCrLf &
                                FmtStr("LBL_SystemSFPRef1013") & vbCrLf &
                                FmtStr("LBL_SystemSFPRef22")

        headerTotFanPower.HeaderText = FmtStr("LBL_SystemFanPowerW")

        ' The columns are defined ahead of time, so automatic generation is turned off to keep the
        ' grid from adding a column for each public property of the bound objects.
        datagridSys.AutoGenerateColumns = False


        ' -------------------------------------------------------------------------------
        ' fill FanHP options
        ' -------------------------------------------------------------------------------
        For j = 0 To 3
            ' The combo columns are filled before the grid is bound below, so that the values of
            ' the bound rows can be matched against their item lists when the rows are first
            ' shown.
            headerOption.Items.Add(EnumToStringFanHP(j))
        Next j

        ' -------------------------------------------------------------------------------
        ' fill FanEfficiency options
        ' -------------------------------------------------------------------------------
        For j = 0 To 8
            headerEffMethod.Items.Add(EnumToStringFanEffMethod(j))
        Next j

        ' Efficiency codes 0 to 8 and 51 to 56 give 15 items, and codes 9 to 50 are not offered.
        ' The global efficiency combo further down lists only 0 to 8.
        For j = 51 To 56
            headerEffMethod.Items.Add(EnumToStringFanEffMethod(j))
        Next j

        For j = 0 To 13
            headerAshraeType.Items.Add(EnumToStringBLSys(j))
        Next j


        datagridSys.DataSource = thisSystemList

        Dim sys As clsBaselineSystem
        If datagridSys.DataSource IsNot Nothing Then
            ' DataSource is typed Object, so this loop is late bound and casts each item to
            ' clsBaselineSystem.
            For Each sys In datagridSys.DataSource
                CalcAshraeSFP(sys)
            Next
        End If

        ' fan HP combo
        For j = 0 To 2
            ' The global horsepower combo offers codes 0 to 2, while the grid column offers 0 to
            ' 3.
            comboGlobalHP.Items.Add(EnumToStringFanHP(j))
        Next j
        comboGlobalHP.SelectedIndex = 0

        For j = 0 To 8
            comboGlobalFanEff.Items.Add(EnumToStringFanEffMethod(j))
        Next j
        comboGlobalFanEff.SelectedIndex = 0

        myPanelLoaded = True

    End Sub


    Private Sub btnApplyAll_Click(sender As Object, e As EventArgs) Handles btnApplyAll.Click
        Dim sys As clsBaselineSystem
        Dim exch As clsExchangerInfo
        ' SelectedItem has a value here because Load sets both combos to index 0. The displayed
        ' text is converted back into enum values.
        Dim FanOpt As FanHPOption = StringToEnumFanHP(comboGlobalHP.SelectedItem.ToString)
        Dim FanEffMeth As FanEffMethod = StringToEnumFanEffMethod(comboGlobalFanEff.SelectedItem.ToString)

        ' -------------------------------------------------------------------------------
        ' set Fan Hp method for all
        ' -------------------------------------------------------------------------------
        If (FanOpt <> 0) Then
            For Each sys In datagridSys.DataSource
                sys.Opt = FanOpt
            Next
        End If

        ' -------------------------------------------------------------------------------
        ' set fan efficiency method for all
        ' -------------------------------------------------------------------------------
        If (FanEffMeth <> 0) Then

            For Each sys In datagridSys.DataSource
                sys.FanEffMethod = FanEffMeth
            Next

            ' The prompt appears only when an efficiency method other than 0 was applied. For
            ' example, NPO2010B sets RegsVersion to 2010 on every exchanger. A method outside the
            ' listed cases leaves each exchanger's RegsVersion unchanged, and so does answering
            ' No.
            If MsgBox(FmtStr("STR_ApplySelectedNPOExchangers"), vbYesNo, FmtStr("LBL_AshraeFanPowerTool")) = vbYes Then
                For Each exch In thisExchList

                    If FanEffMeth = FanEffMethod.NPO2007 Then

                        exch.RegsVersion = 2007

                    ElseIf FanEffMeth = FanEffMethod.NPO2010A Or FanEffMeth = FanEffMethod.NPO2010B Or FanEffMeth = FanEffMethod.NPO2010C Then

                        exch.RegsVersion = 2010

                    ElseIf FanEffMeth = FanEffMethod.NPO2013 Then

                        exch.RegsVersion = 2013

                    ElseIf FanEffMeth = FanEffMethod.NPO2016 Then

                        exch.RegsVersion = 2016

                    ElseIf FanEffMeth = FanEffMethod.NPO2019 Then

                        exch.RegsVersion = 2019

                    ElseIf FanEffMeth = FanEffMethod.NPO2022 Then

                        exch.RegsVersion = 2022

                    End If
                Next
            End If

        End If

        ' The following steps run even when both selections were 0, so the exchanger rows and
        ' every system's SFP are recalculated on each click before the grid is redrawn.
        theAirSideForm.PanelExchangers.RefreshAllRows()

        For Each sys In datagridSys.DataSource
            CalcAshraeSFP(sys)
        Next

        datagridSys.Refresh()

    End Sub

End Class
