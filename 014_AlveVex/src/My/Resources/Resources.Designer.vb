Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "15.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("AlveVex.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property FMT_ClimateZoneCannotBeChosenForRegsVersion() As String
            Get
                Return ResourceManager.GetString("FMT_ClimateZoneCannotBeChosenForRegsVersion", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_CouldNotApplyPressureDropToDamperInSystem() As String
            Get
                Return ResourceManager.GetString("FMT_CouldNotApplyPressureDropToDamperInSystem", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_CouldNotApplyPressureDropToOptimiserInSystem() As String
            Get
                Return ResourceManager.GetString("FMT_CouldNotApplyPressureDropToOptimiserInSystem", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_CouldNotApplySFPToFanInSystem() As String
            Get
                Return ResourceManager.GetString("FMT_CouldNotApplySFPToFanInSystem", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_CouldNotIdentifyExtractFanInVAVSystem() As String
            Get
                Return ResourceManager.GetString("FMT_CouldNotIdentifyExtractFanInVAVSystem", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_FailedToMakeChangesToPlantProperties() As String
            Get
                Return ResourceManager.GetString("FMT_FailedToMakeChangesToPlantProperties", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_FailedToMakeChangesToSystemProperties() As String
            Get
                Return ResourceManager.GetString("FMT_FailedToMakeChangesToSystemProperties", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_InconsistentDesignFlowRateForFansInSystem() As String
            Get
                Return ResourceManager.GetString("FMT_InconsistentDesignFlowRateForFansInSystem", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_NoFanEffMethod() As String
            Get
                Return ResourceManager.GetString("FMT_NoFanEffMethod", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_NoFanHPCalcMethod() As String
            Get
                Return ResourceManager.GetString("FMT_NoFanHPCalcMethod", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_NoFansFoundForSystem() As String
            Get
                Return ResourceManager.GetString("FMT_NoFansFoundForSystem", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_NoOptimiserFoundForSystem() As String
            Get
                Return ResourceManager.GetString("FMT_NoOptimiserFoundForSystem", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_NotEnoughFansInVAVSystem() As String
            Get
                Return ResourceManager.GetString("FMT_NotEnoughFansInVAVSystem", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_SystemHasADesignFlowRateOfZero() As String
            Get
                Return ResourceManager.GetString("FMT_SystemHasADesignFlowRateOfZero", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_TooManyFansInSystem() As String
            Get
                Return ResourceManager.GetString("FMT_TooManyFansInSystem", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_TooManyOptimisersInSystem() As String
            Get
                Return ResourceManager.GetString("FMT_TooManyOptimisersInSystem", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_UnrecognisedDamperSetupInVAVSystem() As String
            Get
                Return ResourceManager.GetString("FMT_UnrecognisedDamperSetupInVAVSystem", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_12Fans() As String
            Get
                Return ResourceManager.GetString("LBL_12Fans", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_22Exchangers() As String
            Get
                Return ResourceManager.GetString("LBL_22Exchangers", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_8000Hours() As String
            Get
                Return ResourceManager.GetString("LBL_8000Hours", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_AllOther() As String
            Get
                Return ResourceManager.GetString("LBL_AllOther", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Apply() As String
            Get
                Return ResourceManager.GetString("LBL_Apply", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ApplySettingsToAllSystems() As String
            Get
                Return ResourceManager.GetString("LBL_ApplySettingsToAllSystems", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ApplyToAll() As String
            Get
                Return ResourceManager.GetString("LBL_ApplyToAll", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ASHP() As String
            Get
                Return ResourceManager.GetString("LBL_ASHP", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ASHPType() As String
            Get
                Return ResourceManager.GetString("LBL_ASHPType", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_AshraeFanPowerTool() As String
            Get
                Return ResourceManager.GetString("LBL_AshraeFanPowerTool", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_BaselineHVACSystemTypeRef() As String
            Get
                Return ResourceManager.GetString("LBL_BaselineHVACSystemTypeRef", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_BaselineHVACSystemTypeRef0710() As String
            Get
                Return ResourceManager.GetString("LBL_BaselineHVACSystemTypeRef0710", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_BaselineHVACSystemTypeRef13() As String
            Get
                Return ResourceManager.GetString("LBL_BaselineHVACSystemTypeRef13", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_BaselineSystemType() As String
            Get
                Return ResourceManager.GetString("LBL_BaselineSystemType", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_BLsys1() As String
            Get
                Return ResourceManager.GetString("LBL_BLsys1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_BLsys10() As String
            Get
                Return ResourceManager.GetString("LBL_BLsys10", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_BLsys11() As String
            Get
                Return ResourceManager.GetString("LBL_BLsys11", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_BLsys12() As String
            Get
                Return ResourceManager.GetString("LBL_BLsys12", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_BLsys13() As String
            Get
                Return ResourceManager.GetString("LBL_BLsys13", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_BLsys2() As String
            Get
                Return ResourceManager.GetString("LBL_BLsys2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_BLsys3() As String
            Get
                Return ResourceManager.GetString("LBL_BLsys3", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_BLsys4() As String
            Get
                Return ResourceManager.GetString("LBL_BLsys4", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_BLsys5() As String
            Get
                Return ResourceManager.GetString("LBL_BLsys5", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_BLsys6() As String
            Get
                Return ResourceManager.GetString("LBL_BLsys6", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_BLsys7() As String
            Get
                Return ResourceManager.GetString("LBL_BLsys7", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_BLsys8() As String
            Get
                Return ResourceManager.GetString("LBL_BLsys8", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_BLsys9() As String
            Get
                Return ResourceManager.GetString("LBL_BLsys9", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Boiler() As String
            Get
                Return ResourceManager.GetString("LBL_Boiler", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_CalcMethodFanEfficiencyRef() As String
            Get
                Return ResourceManager.GetString("LBL_CalcMethodFanEfficiencyRef", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_CalcMethodFanEfficiencyRef071013() As String
            Get
                Return ResourceManager.GetString("LBL_CalcMethodFanEfficiencyRef071013", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_CalcMethodFanEfficiencyRef1619() As String
            Get
                Return ResourceManager.GetString("LBL_CalcMethodFanEfficiencyRef1619", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_CalcMethodFanHPRef() As String
            Get
                Return ResourceManager.GetString("LBL_CalcMethodFanHPRef", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_CalcMethodFanHPRef0710() As String
            Get
                Return ResourceManager.GetString("LBL_CalcMethodFanHPRef0710", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_CalcMethodFanHPRef13() As String
            Get
                Return ResourceManager.GetString("LBL_CalcMethodFanHPRef13", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_CalculationMethod() As String
            Get
                Return ResourceManager.GetString("LBL_CalculationMethod", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_CheckAgainstRegulations() As String
            Get
                Return ResourceManager.GetString("LBL_CheckAgainstRegulations", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ClimateZone() As String
            Get
                Return ResourceManager.GetString("LBL_ClimateZone", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Cooling() As String
            Get
                Return ResourceManager.GetString("LBL_Cooling", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_CoolingCapacityBtuHr() As String
            Get
                Return ResourceManager.GetString("LBL_CoolingCapacityBtuHr", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_CoolingCapacityW() As String
            Get
                Return ResourceManager.GetString("LBL_CoolingCapacityW", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_CoolingEfficiencyPC() As String
            Get
                Return ResourceManager.GetString("LBL_CoolingEfficiencyPC", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_CoolingOnly() As String
            Get
                Return ResourceManager.GetString("LBL_CoolingOnly", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_DehumSeries() As String
            Get
                Return ResourceManager.GetString("LBL_DehumSeries", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_DesignAirFlowRateCFM() As String
            Get
                Return ResourceManager.GetString("LBL_DesignAirFlowRateCFM", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_DesignAirFlowRateLS() As String
            Get
                Return ResourceManager.GetString("LBL_DesignAirFlowRateLS", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Disable() As String
            Get
                Return ResourceManager.GetString("LBL_Disable", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_DisableExchanger() As String
            Get
                Return ResourceManager.GetString("LBL_DisableExchanger", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_EfficiencyPC() As String
            Get
                Return ResourceManager.GetString("LBL_EfficiencyPC", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ElectricOrNone() As String
            Get
                Return ResourceManager.GetString("LBL_ElectricOrNone", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Enable() As String
            Get
                Return ResourceManager.GetString("LBL_Enable", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_EnableBLExch() As String
            Get
                Return ResourceManager.GetString("LBL_EnableBLExch", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_EnableExchanger() As String
            Get
                Return ResourceManager.GetString("LBL_EnableExchanger", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_EnterValue() As String
            Get
                Return ResourceManager.GetString("LBL_EnterValue", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_EnterValue2007() As String
            Get
                Return ResourceManager.GetString("LBL_EnterValue2007", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_EnterValue2010() As String
            Get
                Return ResourceManager.GetString("LBL_EnterValue2010", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_EnterValue2013() As String
            Get
                Return ResourceManager.GetString("LBL_EnterValue2013", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_EnterValue2016() As String
            Get
                Return ResourceManager.GetString("LBL_EnterValue2016", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_EnterValue2019() As String
            Get
                Return ResourceManager.GetString("LBL_EnterValue2019", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_EnterValue2022() As String
            Get
                Return ResourceManager.GetString("LBL_EnterValue2022", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Exchangers() As String
            Get
                Return ResourceManager.GetString("LBL_Exchangers", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ExitAndDiscardChanges() As String
            Get
                Return ResourceManager.GetString("LBL_ExitAndDiscardChanges", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_FanEfficiencyMethod() As String
            Get
                Return ResourceManager.GetString("LBL_FanEfficiencyMethod", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_FanHorsepower() As String
            Get
                Return ResourceManager.GetString("LBL_FanHorsepower", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_FanHorsePowerMethod() As String
            Get
                Return ResourceManager.GetString("LBL_FanHorsePowerMethod", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_FanPowerLPDARef() As String
            Get
                Return ResourceManager.GetString("LBL_FanPowerLPDARef", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_FanPowerLPDARef0710() As String
            Get
                Return ResourceManager.GetString("LBL_FanPowerLPDARef0710", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_FanPowerLPDARef13() As String
            Get
                Return ResourceManager.GetString("LBL_FanPowerLPDARef13", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Fans() As String
            Get
                Return ResourceManager.GetString("LBL_Fans", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ForSystems3to8only() As String
            Get
                Return ResourceManager.GetString("LBL_ForSystems3to8only", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ForSystems3to8UsingOption2Only() As String
            Get
                Return ResourceManager.GetString("LBL_ForSystems3to8UsingOption2Only", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_FreshAir20() As String
            Get
                Return ResourceManager.GetString("LBL_FreshAir20", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_FreshAirRateCFM() As String
            Get
                Return ResourceManager.GetString("LBL_FreshAirRateCFM", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_FreshAirRateLS() As String
            Get
                Return ResourceManager.GetString("LBL_FreshAirRateLS", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Gas() As String
            Get
                Return ResourceManager.GetString("LBL_Gas", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_GreasyKitchen() As String
            Get
                Return ResourceManager.GetString("LBL_GreasyKitchen", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_HeatingCapacityBtuHr() As String
            Get
                Return ResourceManager.GetString("LBL_HeatingCapacityBtuHr", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_HeatingCapacityW() As String
            Get
                Return ResourceManager.GetString("LBL_HeatingCapacityW", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_HeatingEfficiencyPC() As String
            Get
                Return ResourceManager.GetString("LBL_HeatingEfficiencyPC", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_HeatingOnly() As String
            Get
                Return ResourceManager.GetString("LBL_HeatingOnly", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_HeatingToAtLeastC() As String
            Get
                Return ResourceManager.GetString("LBL_HeatingToAtLeastC", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_HeatingToAtLeastF() As String
            Get
                Return ResourceManager.GetString("LBL_HeatingToAtLeastF", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_HeatingType() As String
            Get
                Return ResourceManager.GetString("LBL_HeatingType", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Horsepower() As String
            Get
                Return ResourceManager.GetString("LBL_Horsepower", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_HRRef2007() As String
            Get
                Return ResourceManager.GetString("LBL_HRRef2007", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_HRRef201013() As String
            Get
                Return ResourceManager.GetString("LBL_HRRef201013", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_InvalidHeatingType() As String
            Get
                Return ResourceManager.GetString("LBL_InvalidHeatingType", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Laboratory() As String
            Get
                Return ResourceManager.GetString("LBL_Laboratory", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_LargeAreaFt2() As String
            Get
                Return ResourceManager.GetString("LBL_LargeAreaFt2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_LargeAreaM2() As String
            Get
                Return ResourceManager.GetString("LBL_LargeAreaM2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_MaxFlowRateAfterSizingRun() As String
            Get
                Return ResourceManager.GetString("LBL_MaxFlowRateAfterSizingRun", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_MotorEfficiencyRef() As String
            Get
                Return ResourceManager.GetString("LBL_MotorEfficiencyRef", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_NA() As String
            Get
                Return ResourceManager.GetString("LBL_NA", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Name() As String
            Get
                Return ResourceManager.GetString("LBL_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_NoChange() As String
            Get
                Return ResourceManager.GetString("LBL_NoChange", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_NoExchanger() As String
            Get
                Return ResourceManager.GetString("LBL_NoExchanger", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_NoneSelected() As String
            Get
                Return ResourceManager.GetString("LBL_NoneSelected", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_NoOptimiser() As String
            Get
                Return ResourceManager.GetString("LBL_NoOptimiser", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_NPO2007Table10p8() As String
            Get
                Return ResourceManager.GetString("LBL_NPO2007Table10p8", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_NPO2010Table10p8A() As String
            Get
                Return ResourceManager.GetString("LBL_NPO2010Table10p8A", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_NPO2010Table10p8B() As String
            Get
                Return ResourceManager.GetString("LBL_NPO2010Table10p8B", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_NPO2010Table10p8C() As String
            Get
                Return ResourceManager.GetString("LBL_NPO2010Table10p8C", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_NPO2013Table10p82() As String
            Get
                Return ResourceManager.GetString("LBL_NPO2013Table10p82", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_NPO2016TableG391() As String
            Get
                Return ResourceManager.GetString("LBL_NPO2016TableG391", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_NPO2019TableG391() As String
            Get
                Return ResourceManager.GetString("LBL_NPO2019TableG391", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_NPO2022TableG391() As String
            Get
                Return ResourceManager.GetString("LBL_NPO2022TableG391", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_NPOAirsideEfficiencyTool() As String
            Get
                Return ResourceManager.GetString("LBL_NPOAirsideEfficiencyTool", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_NPOPlantEfficiencyTool() As String
            Get
                Return ResourceManager.GetString("LBL_NPOPlantEfficiencyTool", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_NPOVersion() As String
            Get
                Return ResourceManager.GetString("LBL_NPOVersion", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_NumberOfFans() As String
            Get
                Return ResourceManager.GetString("LBL_NumberOfFans", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_NumberOfIdenticalUnits() As String
            Get
                Return ResourceManager.GetString("LBL_NumberOfIdenticalUnits", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Oil() As String
            Get
                Return ResourceManager.GetString("LBL_Oil", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Option1() As String
            Get
                Return ResourceManager.GetString("LBL_Option1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Option2() As String
            Get
                Return ResourceManager.GetString("LBL_Option2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_PressureDropAdjustment() As String
            Get
                Return ResourceManager.GetString("LBL_PressureDropAdjustment", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ProposedExchangers() As String
            Get
                Return ResourceManager.GetString("LBL_ProposedExchangers", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_PTAC() As String
            Get
                Return ResourceManager.GetString("LBL_PTAC", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_PTHP() As String
            Get
                Return ResourceManager.GetString("LBL_PTHP", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_RooftopAC() As String
            Get
                Return ResourceManager.GetString("LBL_RooftopAC", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_RooftopHP() As String
            Get
                Return ResourceManager.GetString("LBL_RooftopHP", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ServedAreaFt2() As String
            Get
                Return ResourceManager.GetString("LBL_ServedAreaFt2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ServedAreaM2() As String
            Get
                Return ResourceManager.GetString("LBL_ServedAreaM2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_SiteHeating60() As String
            Get
                Return ResourceManager.GetString("LBL_SiteHeating60", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_SystemFanPowerW() As String
            Get
                Return ResourceManager.GetString("LBL_SystemFanPowerW", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_SystemName() As String
            Get
                Return ResourceManager.GetString("LBL_SystemName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_SystemSFPRef() As String
            Get
                Return ResourceManager.GetString("LBL_SystemSFPRef", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_SystemSFPRef07() As String
            Get
                Return ResourceManager.GetString("LBL_SystemSFPRef07", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_SystemSFPRef1013() As String
            Get
                Return ResourceManager.GetString("LBL_SystemSFPRef1013", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_SystemSFPRef22() As String
            Get
                Return ResourceManager.GetString("LBL_SystemSFPRef22", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_SystemSFPWcfm() As String
            Get
                Return ResourceManager.GetString("LBL_SystemSFPWcfm", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_SystemSFPWls() As String
            Get
                Return ResourceManager.GetString("LBL_SystemSFPWls", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ToxicExhaust() As String
            Get
                Return ResourceManager.GetString("LBL_ToxicExhaust", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Type() As String
            Get
                Return ResourceManager.GetString("LBL_Type", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_UnknownClimateZone() As String
            Get
                Return ResourceManager.GetString("LBL_UnknownClimateZone", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_WaterCooledChiller() As String
            Get
                Return ResourceManager.GetString("LBL_WaterCooledChiller", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_8000() As String
            Get
                Return ResourceManager.GetString("STR_8000", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_AirsideSuccessfullyApplied() As String
            Get
                Return ResourceManager.GetString("STR_AirsideSuccessfullyApplied", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_AnErrorOccured() As String
            Get
                Return ResourceManager.GetString("STR_AnErrorOccured", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_AnUnexpectedErrorOccured() As String
            Get
                Return ResourceManager.GetString("STR_AnUnexpectedErrorOccured", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_ApplySelectedNPOExchangers() As String
            Get
                Return ResourceManager.GetString("STR_ApplySelectedNPOExchangers", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_BLHR() As String
            Get
                Return ResourceManager.GetString("STR_BLHR", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_ClimateZeroNotPre2016() As String
            Get
                Return ResourceManager.GetString("STR_ClimateZeroNotPre2016", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_EfficienciesNotAppliedApplySystemSettings() As String
            Get
                Return ResourceManager.GetString("STR_EfficienciesNotAppliedApplySystemSettings", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_EffWillOnlyBe() As String
            Get
                Return ResourceManager.GetString("STR_EffWillOnlyBe", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_EnterEff() As String
            Get
                Return ResourceManager.GetString("STR_EnterEff", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_EnterHP() As String
            Get
                Return ResourceManager.GetString("STR_EnterHP", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_FreshAir20() As String
            Get
                Return ResourceManager.GetString("STR_FreshAir20", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_Greasy() As String
            Get
                Return ResourceManager.GetString("STR_Greasy", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_NoBaselineSystemsSelected() As String
            Get
                Return ResourceManager.GetString("STR_NoBaselineSystemsSelected", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_NoEfficienciesToApply() As String
            Get
                Return ResourceManager.GetString("STR_NoEfficienciesToApply", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_OnlyAppToBoilers() As String
            Get
                Return ResourceManager.GetString("STR_OnlyAppToBoilers", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_OnlyAppToBoilersAndChillers() As String
            Get
                Return ResourceManager.GetString("STR_OnlyAppToBoilersAndChillers", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_PlantSuccessfullyApplied() As String
            Get
                Return ResourceManager.GetString("STR_PlantSuccessfullyApplied", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_ProposedHR() As String
            Get
                Return ResourceManager.GetString("STR_ProposedHR", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_SeriesDehum() As String
            Get
                Return ResourceManager.GetString("STR_SeriesDehum", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_SettingsAppliedEfficienciesNotApplied() As String
            Get
                Return ResourceManager.GetString("STR_SettingsAppliedEfficienciesNotApplied", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_SiteHeating() As String
            Get
                Return ResourceManager.GetString("STR_SiteHeating", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_TheToolWillNowClose() As String
            Get
                Return ResourceManager.GetString("STR_TheToolWillNowClose", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_Toxic() As String
            Get
                Return ResourceManager.GetString("STR_Toxic", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
