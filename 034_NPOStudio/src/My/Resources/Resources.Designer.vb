Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "15.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("NPOStudio.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property FMT_About() As String
            Get
                Return ResourceManager.GetString("FMT_About", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_BaselineWin0to10() As String
            Get
                Return ResourceManager.GetString("FMT_BaselineWin0to10", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_BaselineWin10to20() As String
            Get
                Return ResourceManager.GetString("FMT_BaselineWin10to20", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_BaselineWin20to30() As String
            Get
                Return ResourceManager.GetString("FMT_BaselineWin20to30", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_BaselineWin30to40() As String
            Get
                Return ResourceManager.GetString("FMT_BaselineWin30to40", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_FileMovedOrDeleted() As String
            Get
                Return ResourceManager.GetString("FMT_FileMovedOrDeleted", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_NPOFileFilterAllFilesFilter() As String
            Get
                Return ResourceManager.GetString("FMT_NPOFileFilterAllFilesFilter", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_NPOFilesFilter() As String
            Get
                Return ResourceManager.GetString("FMT_NPOFilesFilter", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_SourceFileNameHasChangedUpdateSourceFile() As String
            Get
                Return ResourceManager.GetString("FMT_SourceFileNameHasChangedUpdateSourceFile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_TasFilesFilter() As String
            Get
                Return ResourceManager.GetString("FMT_TasFilesFilter", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_TCDFileFilter() As String
            Get
                Return ResourceManager.GetString("FMT_TCDFileFilter", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_The3DModelIsNewerThanTheBuildingSimulatorFile() As String
            Get
                Return ResourceManager.GetString("FMT_The3DModelIsNewerThanTheBuildingSimulatorFile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_TheBuildingSimulatorFileIsNewerThanTheResultsFile() As String
            Get
                Return ResourceManager.GetString("FMT_TheBuildingSimulatorFileIsNewerThanTheResultsFile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_TheResultsFileIsNewerThanTheSystemsFile() As String
            Get
                Return ResourceManager.GetString("FMT_TheResultsFileIsNewerThanTheSystemsFile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_TheSourceFilePathIsInvalidPath() As String
            Get
                Return ResourceManager.GetString("FMT_TheSourceFilePathIsInvalidPath", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_ToolFARNeedsOneTPD() As String
            Get
                Return ResourceManager.GetString("FMT_ToolFARNeedsOneTPD", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_TPDFileIsOpen() As String
            Get
                Return ResourceManager.GetString("FMT_TPDFileIsOpen", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_UpdatingBaselineNumDegTBDFile() As String
            Get
                Return ResourceManager.GetString("FMT_UpdatingBaselineNumDegTBDFile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_65311BPressureDropAdjustments9() As String
            Get
                Return ResourceManager.GetString("LBL_65311BPressureDropAdjustments9", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_901ConstructionDatabaseTCD() As String
            Get
                Return ResourceManager.GetString("LBL_901ConstructionDatabaseTCD", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_901Project() As String
            Get
                Return ResourceManager.GetString("LBL_901Project", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_AbortSimulations() As String
            Get
                Return ResourceManager.GetString("LBL_AbortSimulations", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_About() As String
            Get
                Return ResourceManager.GetString("LBL_About", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_AddDotDotDot() As String
            Get
                Return ResourceManager.GetString("LBL_AddDotDotDot", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_AddFilesDotDotDot() As String
            Get
                Return ResourceManager.GetString("LBL_AddFilesDotDotDot", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_AdditionalLightingPowerAllowance3() As String
            Get
                Return ResourceManager.GetString("LBL_AdditionalLightingPowerAllowance3", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_AdjustBaselineLightingDotDotDot() As String
            Get
                Return ResourceManager.GetString("LBL_AdjustBaselineLightingDotDotDot", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_AdjustBaselineLightingGain() As String
            Get
                Return ResourceManager.GetString("LBL_AdjustBaselineLightingGain", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_AllZonesSetToUnassignedNoAdjustmentsCanBeMade() As String
            Get
                Return ResourceManager.GetString("LBL_AllZonesSetToUnassignedNoAdjustmentsCanBeMade", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_AltSave() As String
            Get
                Return ResourceManager.GetString("LBL_AltSave", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Apply() As String
            Get
                Return ResourceManager.GetString("LBL_Apply", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_AssignBuildingElements() As String
            Get
                Return ResourceManager.GetString("LBL_AssignBuildingElements", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_AssistedLivingFacility() As String
            Get
                Return ResourceManager.GetString("LBL_AssistedLivingFacility", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_AssistedLivingFacility_Chapel() As String
            Get
                Return ResourceManager.GetString("LBL_AssistedLivingFacility_Chapel", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_AssistedLivingFacility_Recreation() As String
            Get
                Return ResourceManager.GetString("LBL_AssistedLivingFacility_Recreation", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Atrium() As String
            Get
                Return ResourceManager.GetString("LBL_Atrium", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Atrium_Above40ft() As String
            Get
                Return ResourceManager.GetString("LBL_Atrium_Above40ft", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Atrium_First40ft() As String
            Get
                Return ResourceManager.GetString("LBL_Atrium_First40ft", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_AttemptingAbortDotDotDot() As String
            Get
                Return ResourceManager.GetString("LBL_AttemptingAbortDotDotDot", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_AudienceSeatingArea() As String
            Get
                Return ResourceManager.GetString("LBL_AudienceSeatingArea", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_AudienceSeatingArea_AllOther() As String
            Get
                Return ResourceManager.GetString("LBL_AudienceSeatingArea_AllOther", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_AudienceSeatingArea_Auditorium() As String
            Get
                Return ResourceManager.GetString("LBL_AudienceSeatingArea_Auditorium", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_AudienceSeatingArea_ConventionCenter() As String
            Get
                Return ResourceManager.GetString("LBL_AudienceSeatingArea_ConventionCenter", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_AudienceSeatingArea_ExerciseCenter() As String
            Get
                Return ResourceManager.GetString("LBL_AudienceSeatingArea_ExerciseCenter", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_AudienceSeatingArea_Gymnasium() As String
            Get
                Return ResourceManager.GetString("LBL_AudienceSeatingArea_Gymnasium", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_AudienceSeatingArea_MotionPictureTheater() As String
            Get
                Return ResourceManager.GetString("LBL_AudienceSeatingArea_MotionPictureTheater", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_AudienceSeatingArea_Penitentiary() As String
            Get
                Return ResourceManager.GetString("LBL_AudienceSeatingArea_Penitentiary", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_AudienceSeatingArea_PerformingArtsTheater() As String
            Get
                Return ResourceManager.GetString("LBL_AudienceSeatingArea_PerformingArtsTheater", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_AudienceSeatingArea_ReligousFacility() As String
            Get
                Return ResourceManager.GetString("LBL_AudienceSeatingArea_ReligousFacility", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_AudienceSeatingArea_SportsArena() As String
            Get
                Return ResourceManager.GetString("LBL_AudienceSeatingArea_SportsArena", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_AudienceSeatingArea_TransportationFacility() As String
            Get
                Return ResourceManager.GetString("LBL_AudienceSeatingArea_TransportationFacility", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_AutomaticExteriorLightingControl() As String
            Get
                Return ResourceManager.GetString("LBL_AutomaticExteriorLightingControl", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_AutomaticInteriorSpaceShutoffControlEtc() As String
            Get
                Return ResourceManager.GetString("LBL_AutomaticInteriorSpaceShutoffControlEtc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_AutomaticLightingShutoffMethod() As String
            Get
                Return ResourceManager.GetString("LBL_AutomaticLightingShutoffMethod", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_BankingActivityArea() As String
            Get
                Return ResourceManager.GetString("LBL_BankingActivityArea", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Baseline() As String
            Get
                Return ResourceManager.GetString("LBL_Baseline", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Baseline0() As String
            Get
                Return ResourceManager.GetString("LBL_Baseline0", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Baseline180() As String
            Get
                Return ResourceManager.GetString("LBL_Baseline180", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Baseline270() As String
            Get
                Return ResourceManager.GetString("LBL_Baseline270", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Baseline90() As String
            Get
                Return ResourceManager.GetString("LBL_Baseline90", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_BaselineGenerationWizard() As String
            Get
                Return ResourceManager.GetString("LBL_BaselineGenerationWizard", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_BaselineLightingWizard() As String
            Get
                Return ResourceManager.GetString("LBL_BaselineLightingWizard", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_BaselineToProposed() As String
            Get
                Return ResourceManager.GetString("LBL_BaselineToProposed", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_BatchSimulateBuildingsDotDotDot() As String
            Get
                Return ResourceManager.GetString("LBL_BatchSimulateBuildingsDotDotDot", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_BatchSimulateSystemsDotDotDot() As String
            Get
                Return ResourceManager.GetString("LBL_BatchSimulateSystemsDotDotDot", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_BatchSimulator() As String
            Get
                Return ResourceManager.GetString("LBL_BatchSimulator", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_BoilerCapacityPerBoiler() As String
            Get
                Return ResourceManager.GetString("LBL_BoilerCapacityPerBoiler", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_BoilerEfficiency() As String
            Get
                Return ResourceManager.GetString("LBL_BoilerEfficiency", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_BoilerPartLoadControls() As String
            Get
                Return ResourceManager.GetString("LBL_BoilerPartLoadControls", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_BoilerWaterLoopSupplyTemperature() As String
            Get
                Return ResourceManager.GetString("LBL_BoilerWaterLoopSupplyTemperature", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Building() As String
            Get
                Return ResourceManager.GetString("LBL_Building", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_BuildingAreaMethod() As String
            Get
                Return ResourceManager.GetString("LBL_BuildingAreaMethod", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_BuildingElement() As String
            Get
                Return ResourceManager.GetString("LBL_BuildingElement", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_BuildingGenerationFailed() As String
            Get
                Return ResourceManager.GetString("LBL_BuildingGenerationFailed", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_BuildingGeneratorWizard() As String
            Get
                Return ResourceManager.GetString("LBL_BuildingGeneratorWizard", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_BuildingOrientationAndShape1() As String
            Get
                Return ResourceManager.GetString("LBL_BuildingOrientationAndShape1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_BuildingSelfShadingDescription() As String
            Get
                Return ResourceManager.GetString("LBL_BuildingSelfShadingDescription", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_BuildingsGenerated() As String
            Get
                Return ResourceManager.GetString("LBL_BuildingsGenerated", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_BuildingTypeSetToUnassignedNoAdjustmentsCanBeMade() As String
            Get
                Return ResourceManager.GetString("LBL_BuildingTypeSetToUnassignedNoAdjustmentsCanBeMade", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Cancel() As String
            Get
                Return ResourceManager.GetString("LBL_Cancel", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Cancelled() As String
            Get
                Return ResourceManager.GetString("LBL_Cancelled", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_CancellingDotDotDot() As String
            Get
                Return ResourceManager.GetString("LBL_CancellingDotDotDot", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_CarbonComparison() As String
            Get
                Return ResourceManager.GetString("LBL_CarbonComparison", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_CarbonComparisonArea() As String
            Get
                Return ResourceManager.GetString("LBL_CarbonComparisonArea", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Category() As String
            Get
                Return ResourceManager.GetString("LBL_Category", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ChilledWaterCHWLoopDeltaT() As String
            Get
                Return ResourceManager.GetString("LBL_ChilledWaterCHWLoopDeltaT", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ChilledWaterLoopSupplyTemperature() As String
            Get
                Return ResourceManager.GetString("LBL_ChilledWaterLoopSupplyTemperature", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ChillerCapacityPerChiller() As String
            Get
                Return ResourceManager.GetString("LBL_ChillerCapacityPerChiller", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ChillerEfficiency2() As String
            Get
                Return ResourceManager.GetString("LBL_ChillerEfficiency2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ChillerPartLoadControls1() As String
            Get
                Return ResourceManager.GetString("LBL_ChillerPartLoadControls1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_CHWLoopConfiguration3() As String
            Get
                Return ResourceManager.GetString("LBL_CHWLoopConfiguration3", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_CHWLoopTempResetParameters() As String
            Get
                Return ResourceManager.GetString("LBL_CHWLoopTempResetParameters", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ClassroomLectureTraining() As String
            Get
                Return ResourceManager.GetString("LBL_ClassroomLectureTraining", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ClassroomLectureTraining_AllOther() As String
            Get
                Return ResourceManager.GetString("LBL_ClassroomLectureTraining_AllOther", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ClassroomLectureTraining_Penitentiary() As String
            Get
                Return ResourceManager.GetString("LBL_ClassroomLectureTraining_Penitentiary", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ClassroomLectureTraining_Preschool12thGradeLabShop() As String
            Get
                Return ResourceManager.GetString("LBL_ClassroomLectureTraining_Preschool12thGradeLabShop", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ClickRunToAdjustTheBaselineLightingGain() As String
            Get
                Return ResourceManager.GetString("LBL_ClickRunToAdjustTheBaselineLightingGain", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Client() As String
            Get
                Return ResourceManager.GetString("LBL_Client", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ClimateZone() As String
            Get
                Return ResourceManager.GetString("LBL_ClimateZone", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_CollapseAll() As String
            Get
                Return ResourceManager.GetString("LBL_CollapseAll", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Common() As String
            Get
                Return ResourceManager.GetString("LBL_Common", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Company() As String
            Get
                Return ResourceManager.GetString("LBL_Company", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_CompanyLogo() As String
            Get
                Return ResourceManager.GetString("LBL_CompanyLogo", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Complete() As String
            Get
                Return ResourceManager.GetString("LBL_Complete", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ComputerRoom() As String
            Get
                Return ResourceManager.GetString("LBL_ComputerRoom", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_CondenserWaterCWLoopDeltaT() As String
            Get
                Return ResourceManager.GetString("LBL_CondenserWaterCWLoopDeltaT", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_CondenserWaterLeavingTemperature() As String
            Get
                Return ResourceManager.GetString("LBL_CondenserWaterLeavingTemperature", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ConferenceMeetingMultipurpose() As String
            Get
                Return ResourceManager.GetString("LBL_ConferenceMeetingMultipurpose", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ConfinementCells() As String
            Get
                Return ResourceManager.GetString("LBL_ConfinementCells", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ConsumptionComparison() As String
            Get
                Return ResourceManager.GetString("LBL_ConsumptionComparison", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ConsumptionComparisonArea() As String
            Get
                Return ResourceManager.GetString("LBL_ConsumptionComparisonArea", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ConventionCenter() As String
            Get
                Return ResourceManager.GetString("LBL_ConventionCenter", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ConventionCenter_ExhibitSpace() As String
            Get
                Return ResourceManager.GetString("LBL_ConventionCenter_ExhibitSpace", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Cooking() As String
            Get
                Return ResourceManager.GetString("LBL_Cooking", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_CoolingTowerFanControl() As String
            Get
                Return ResourceManager.GetString("LBL_CoolingTowerFanControl", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_CoolingTowerFanPower() As String
            Get
                Return ResourceManager.GetString("LBL_CoolingTowerFanPower", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_CopyFreshAirRates() As String
            Get
                Return ResourceManager.GetString("LBL_CopyFreshAirRates", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_CopyPrintRoom() As String
            Get
                Return ResourceManager.GetString("LBL_CopyPrintRoom", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_CopyrightCYDAFEN2012() As String
            Get
                Return ResourceManager.GetString("LBL_CopyrightCYDAFEN2012", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Corridor() As String
            Get
                Return ResourceManager.GetString("LBL_Corridor", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_CorridorTransition() As String
            Get
                Return ResourceManager.GetString("LBL_CorridorTransition", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_CorridorTransition_AllOther() As String
            Get
                Return ResourceManager.GetString("LBL_CorridorTransition_AllOther", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_CorridorTransition_Hospital() As String
            Get
                Return ResourceManager.GetString("LBL_CorridorTransition_Hospital", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_CorridorTransition_Manufacturing() As String
            Get
                Return ResourceManager.GetString("LBL_CorridorTransition_Manufacturing", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_CorridorTransition_VisuallyImpaired() As String
            Get
                Return ResourceManager.GetString("LBL_CorridorTransition_VisuallyImpaired", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_CostComparison() As String
            Get
                Return ResourceManager.GetString("LBL_CostComparison", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_CostComparisonArea() As String
            Get
                Return ResourceManager.GetString("LBL_CostComparisonArea", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_CouldNotFindAllTSDsForAllBaselineBuildings() As String
            Get
                Return ResourceManager.GetString("LBL_CouldNotFindAllTSDsForAllBaselineBuildings", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_CourthousePoliceStationPenintentiary() As String
            Get
                Return ResourceManager.GetString("LBL_CourthousePoliceStationPenintentiary", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_CourthousePoliceStationPenitentiary() As String
            Get
                Return ResourceManager.GetString("LBL_CourthousePoliceStationPenitentiary", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Courtroom() As String
            Get
                Return ResourceManager.GetString("LBL_Courtroom", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_CreateBaselineBuildingsDotDotDot() As String
            Get
                Return ResourceManager.GetString("LBL_CreateBaselineBuildingsDotDotDot", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_CreatingBuildingPerformanceRatingMethodBuildings() As String
            Get
                Return ResourceManager.GetString("LBL_CreatingBuildingPerformanceRatingMethodBuildings", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_CWLoopConfiguration3() As String
            Get
                Return ResourceManager.GetString("LBL_CWLoopConfiguration3", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_CWLoopTempResetParameters() As String
            Get
                Return ResourceManager.GetString("LBL_CWLoopTempResetParameters", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_CWPumpFlow() As String
            Get
                Return ResourceManager.GetString("LBL_CWPumpFlow", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_CWPumpPower() As String
            Get
                Return ResourceManager.GetString("LBL_CWPumpPower", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_CWPumpSpeedControl() As String
            Get
                Return ResourceManager.GetString("LBL_CWPumpSpeedControl", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_DashUnassignedDash() As String
            Get
                Return ResourceManager.GetString("LBL_DashUnassignedDash", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_DataCenterAndServerRoomLoads() As String
            Get
                Return ResourceManager.GetString("LBL_DataCenterAndServerRoomLoads", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Day() As String
            Get
                Return ResourceManager.GetString("LBL_Day", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_DaylightDimmingControls6() As String
            Get
                Return ResourceManager.GetString("LBL_DaylightDimmingControls6", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_DemandControlVentilation12() As String
            Get
                Return ResourceManager.GetString("LBL_DemandControlVentilation12", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_DesignAirflowRatesConditionedSpace() As String
            Get
                Return ResourceManager.GetString("LBL_DesignAirflowRatesConditionedSpace", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_DiningArea() As String
            Get
                Return ResourceManager.GetString("LBL_DiningArea", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_DiningArea_AllOther() As String
            Get
                Return ResourceManager.GetString("LBL_DiningArea_AllOther", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_DiningArea_BarLoungeLeisureDining() As String
            Get
                Return ResourceManager.GetString("LBL_DiningArea_BarLoungeLeisureDining", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_DiningArea_CafeteriaFastFood() As String
            Get
                Return ResourceManager.GetString("LBL_DiningArea_CafeteriaFastFood", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_DiningArea_FamilyDining() As String
            Get
                Return ResourceManager.GetString("LBL_DiningArea_FamilyDining", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_DiningArea_Penitentiary() As String
            Get
                Return ResourceManager.GetString("LBL_DiningArea_Penitentiary", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_DiningArea_VisuallyImpaired() As String
            Get
                Return ResourceManager.GetString("LBL_DiningArea_VisuallyImpaired", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_DiscardChanges() As String
            Get
                Return ResourceManager.GetString("LBL_DiscardChanges", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Documentation() As String
            Get
                Return ResourceManager.GetString("LBL_Documentation", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Dormitory_LivingQuarters() As String
            Get
                Return ResourceManager.GetString("LBL_Dormitory_LivingQuarters", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_EconomizerHighLimitShutoff() As String
            Get
                Return ResourceManager.GetString("LBL_EconomizerHighLimitShutoff", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ElectricalMechanical() As String
            Get
                Return ResourceManager.GetString("LBL_ElectricalMechanical", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_EmergencyVehicleGarage() As String
            Get
                Return ResourceManager.GetString("LBL_EmergencyVehicleGarage", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Engineer() As String
            Get
                Return ResourceManager.GetString("LBL_Engineer", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_EnterThePathToThe901ConstructionsDatabase() As String
            Get
                Return ResourceManager.GetString("LBL_EnterThePathToThe901ConstructionsDatabase", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_EquipmentEfficiency1() As String
            Get
                Return ResourceManager.GetString("LBL_EquipmentEfficiency1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Error() As String
            Get
                Return ResourceManager.GetString("LBL_Error", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_EscalatorsAndElevators() As String
            Get
                Return ResourceManager.GetString("LBL_EscalatorsAndElevators", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ExhaustAirEnergyRecovery11() As String
            Get
                Return ResourceManager.GetString("LBL_ExhaustAirEnergyRecovery11", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Exit() As String
            Get
                Return ResourceManager.GetString("LBL_Exit", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ExpandAll() As String
            Get
                Return ResourceManager.GetString("LBL_ExpandAll", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_FanSystemOperation() As String
            Get
                Return ResourceManager.GetString("LBL_FanSystemOperation", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_FenestrationVisualLightTransmission() As String
            Get
                Return ResourceManager.GetString("LBL_FenestrationVisualLightTransmission", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_File() As String
            Get
                Return ResourceManager.GetString("LBL_File", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_FileNotFound() As String
            Get
                Return ResourceManager.GetString("LBL_FileNotFound", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_FireStation() As String
            Get
                Return ResourceManager.GetString("LBL_FireStation", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_FireStation_SleepingQuarters() As String
            Get
                Return ResourceManager.GetString("LBL_FireStation_SleepingQuarters", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_FireStations() As String
            Get
                Return ResourceManager.GetString("LBL_FireStations", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Floors() As String
            Get
                Return ResourceManager.GetString("LBL_Floors", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_FloorsMass() As String
            Get
                Return ResourceManager.GetString("LBL_FloorsMass", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_FloorsSteelJoist() As String
            Get
                Return ResourceManager.GetString("LBL_FloorsSteelJoist", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_FloorsWoodFramedAndOther() As String
            Get
                Return ResourceManager.GetString("LBL_FloorsWoodFramedAndOther", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_FoodPreparationArea() As String
            Get
                Return ResourceManager.GetString("LBL_FoodPreparationArea", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Frame() As String
            Get
                Return ResourceManager.GetString("LBL_Frame", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_GenerateDocumentationDotDotDot() As String
            Get
                Return ResourceManager.GetString("LBL_GenerateDocumentationDotDotDot", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_GenerateTheBaselineBuildings() As String
            Get
                Return ResourceManager.GetString("LBL_GenerateTheBaselineBuildings", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Generating0degSystemFile() As String
            Get
                Return ResourceManager.GetString("LBL_Generating0degSystemFile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Generating180degSystemFile() As String
            Get
                Return ResourceManager.GetString("LBL_Generating180degSystemFile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Generating270degSystemFile() As String
            Get
                Return ResourceManager.GetString("LBL_Generating270degSystemFile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Generating901CarbonComparisonDocument() As String
            Get
                Return ResourceManager.GetString("LBL_Generating901CarbonComparisonDocument", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Generating901CarbonPerUnitAreaComparisonDocument() As String
            Get
                Return ResourceManager.GetString("LBL_Generating901CarbonPerUnitAreaComparisonDocument", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Generating901ConsumptionComparisonDocument() As String
            Get
                Return ResourceManager.GetString("LBL_Generating901ConsumptionComparisonDocument", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Generating901ConsumptionPerUnitAreaComparisonDocument() As String
            Get
                Return ResourceManager.GetString("LBL_Generating901ConsumptionPerUnitAreaComparisonDocument", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Generating901CostComparisonDocument() As String
            Get
                Return ResourceManager.GetString("LBL_Generating901CostComparisonDocument", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Generating901CostComparisonRegulatedOnlyDocument() As String
            Get
                Return ResourceManager.GetString("LBL_Generating901CostComparisonRegulatedOnlyDocument", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Generating901CostPerUnitAreaComparisonRegulatedOnlyDocument() As String
            Get
                Return ResourceManager.GetString("LBL_Generating901CostPerUnitAreaComparisonRegulatedOnlyDocument", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Generating901XLSOutputDocument() As String
            Get
                Return ResourceManager.GetString("LBL_Generating901XLSOutputDocument", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Generating90degSystemFile() As String
            Get
                Return ResourceManager.GetString("LBL_Generating90degSystemFile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_GeneratingUnmetHoursReport() As String
            Get
                Return ResourceManager.GetString("LBL_GeneratingUnmetHoursReport", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_GenerationComplete() As String
            Get
                Return ResourceManager.GetString("LBL_GenerationComplete", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_GrossLightedFloorArea() As String
            Get
                Return ResourceManager.GetString("LBL_GrossLightedFloorArea", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_GuestRoom() As String
            Get
                Return ResourceManager.GetString("LBL_GuestRoom", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_GymnasiumExerciseCenter() As String
            Get
                Return ResourceManager.GetString("LBL_GymnasiumExerciseCenter", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_GymnasiumFitnessCenter() As String
            Get
                Return ResourceManager.GetString("LBL_GymnasiumFitnessCenter", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_GymnasiumFitnessCenter_ExerciseArea() As String
            Get
                Return ResourceManager.GetString("LBL_GymnasiumFitnessCenter_ExerciseArea", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_GymnasiumFitnessCenter_PlayingArea() As String
            Get
                Return ResourceManager.GetString("LBL_GymnasiumFitnessCenter_PlayingArea", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Healthcare() As String
            Get
                Return ResourceManager.GetString("LBL_Healthcare", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Healthcare_Emergency() As String
            Get
                Return ResourceManager.GetString("LBL_Healthcare_Emergency", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Healthcare_ExamTreatment() As String
            Get
                Return ResourceManager.GetString("LBL_Healthcare_ExamTreatment", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Healthcare_ImagingRoom() As String
            Get
                Return ResourceManager.GetString("LBL_Healthcare_ImagingRoom", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Healthcare_MedicalSupplyRoom() As String
            Get
                Return ResourceManager.GetString("LBL_Healthcare_MedicalSupplyRoom", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Healthcare_Nursery() As String
            Get
                Return ResourceManager.GetString("LBL_Healthcare_Nursery", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Healthcare_NursesStation() As String
            Get
                Return ResourceManager.GetString("LBL_Healthcare_NursesStation", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Healthcare_OperatingRoom() As String
            Get
                Return ResourceManager.GetString("LBL_Healthcare_OperatingRoom", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Healthcare_PatientRoom() As String
            Get
                Return ResourceManager.GetString("LBL_Healthcare_PatientRoom", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Healthcare_PhysicalTherapy() As String
            Get
                Return ResourceManager.GetString("LBL_Healthcare_PhysicalTherapy", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Healthcare_Recovery() As String
            Get
                Return ResourceManager.GetString("LBL_Healthcare_Recovery", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Help() As String
            Get
                Return ResourceManager.GetString("LBL_Help", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_HHWLoopConfiguration3() As String
            Get
                Return ResourceManager.GetString("LBL_HHWLoopConfiguration3", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_HHWLoopTempResetParameters() As String
            Get
                Return ResourceManager.GetString("LBL_HHWLoopTempResetParameters", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Hospital() As String
            Get
                Return ResourceManager.GetString("LBL_Hospital", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_HotelHighwayLodging() As String
            Get
                Return ResourceManager.GetString("LBL_HotelHighwayLodging", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_HotWaterOrSteamHHWLoopDeltaT() As String
            Get
                Return ResourceManager.GetString("LBL_HotWaterOrSteamHHWLoopDeltaT", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_HVACAirSideEconomizerCycle() As String
            Get
                Return ResourceManager.GetString("LBL_HVACAirSideEconomizerCycle", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_HVACGroups() As String
            Get
                Return ResourceManager.GetString("LBL_HVACGroups", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Idle() As String
            Get
                Return ResourceManager.GetString("LBL_Idle", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ImportComplete() As String
            Get
                Return ResourceManager.GetString("LBL_ImportComplete", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ImportingTBDFile() As String
            Get
                Return ResourceManager.GetString("LBL_ImportingTBDFile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_InteriorLightingPowerAdjustmentsTableG325() As String
            Get
                Return ResourceManager.GetString("LBL_InteriorLightingPowerAdjustmentsTableG325", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_InteriorLightingPowerCalcMethod1() As String
            Get
                Return ResourceManager.GetString("LBL_InteriorLightingPowerCalcMethod1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_InteriorLightingPowerDensityAverage() As String
            Get
                Return ResourceManager.GetString("LBL_InteriorLightingPowerDensityAverage", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_InteriorLPDPerSpaceSpaceBySpace2() As String
            Get
                Return ResourceManager.GetString("LBL_InteriorLPDPerSpaceSpaceBySpace2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_JudgesChambers() As String
            Get
                Return ResourceManager.GetString("LBL_JudgesChambers", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Laboratory() As String
            Get
                Return ResourceManager.GetString("LBL_Laboratory", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Laboratory_AllOther() As String
            Get
                Return ResourceManager.GetString("LBL_Laboratory_AllOther", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Laboratory_Classrooms() As String
            Get
                Return ResourceManager.GetString("LBL_Laboratory_Classrooms", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_LaunchTas3DModeller() As String
            Get
                Return ResourceManager.GetString("LBL_LaunchTas3DModeller", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_LaunchTasBuildingSimulator() As String
            Get
                Return ResourceManager.GetString("LBL_LaunchTasBuildingSimulator", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_LaunchTasCalendarDatabase() As String
            Get
                Return ResourceManager.GetString("LBL_LaunchTasCalendarDatabase", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_LaunchTasConstructionDatabase() As String
            Get
                Return ResourceManager.GetString("LBL_LaunchTasConstructionDatabase", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_LaunchTasInternalConditionDatabase() As String
            Get
                Return ResourceManager.GetString("LBL_LaunchTasInternalConditionDatabase", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_LaunchTasResultsViewer() As String
            Get
                Return ResourceManager.GetString("LBL_LaunchTasResultsViewer", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_LaunchTasSystems() As String
            Get
                Return ResourceManager.GetString("LBL_LaunchTasSystems", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_LaunchTasWeatherDatabase() As String
            Get
                Return ResourceManager.GetString("LBL_LaunchTasWeatherDatabase", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_LaundryWashingArea() As String
            Get
                Return ResourceManager.GetString("LBL_LaundryWashingArea", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Library() As String
            Get
                Return ResourceManager.GetString("LBL_Library", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Library_ReadingArea() As String
            Get
                Return ResourceManager.GetString("LBL_Library_ReadingArea", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Library_Stacks() As String
            Get
                Return ResourceManager.GetString("LBL_Library_Stacks", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_LightingWizard() As String
            Get
                Return ResourceManager.GetString("LBL_LightingWizard", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_LightingZones() As String
            Get
                Return ResourceManager.GetString("LBL_LightingZones", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_LoadingDockInterior() As String
            Get
                Return ResourceManager.GetString("LBL_LoadingDockInterior", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Lobby() As String
            Get
                Return ResourceManager.GetString("LBL_Lobby", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Lobby_AllOther() As String
            Get
                Return ResourceManager.GetString("LBL_Lobby_AllOther", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Lobby_Elevator() As String
            Get
                Return ResourceManager.GetString("LBL_Lobby_Elevator", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Lobby_Hotel() As String
            Get
                Return ResourceManager.GetString("LBL_Lobby_Hotel", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Lobby_MotionPictureTheater() As String
            Get
                Return ResourceManager.GetString("LBL_Lobby_MotionPictureTheater", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Lobby_PerformingArtsTheater() As String
            Get
                Return ResourceManager.GetString("LBL_Lobby_PerformingArtsTheater", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Lobby_VisuallyImpaired() As String
            Get
                Return ResourceManager.GetString("LBL_Lobby_VisuallyImpaired", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_LockerRoom() As String
            Get
                Return ResourceManager.GetString("LBL_LockerRoom", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_LoungeBreakroom() As String
            Get
                Return ResourceManager.GetString("LBL_LoungeBreakroom", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_LoungeBreakroom_AllOther() As String
            Get
                Return ResourceManager.GetString("LBL_LoungeBreakroom_AllOther", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_LoungeBreakroom_Healthcare() As String
            Get
                Return ResourceManager.GetString("LBL_LoungeBreakroom_Healthcare", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_LoungeRecreation() As String
            Get
                Return ResourceManager.GetString("LBL_LoungeRecreation", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Manufacturing() As String
            Get
                Return ResourceManager.GetString("LBL_Manufacturing", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Manufacturing_DetailedManufacturing() As String
            Get
                Return ResourceManager.GetString("LBL_Manufacturing_DetailedManufacturing", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Manufacturing_EquipmentRoom() As String
            Get
                Return ResourceManager.GetString("LBL_Manufacturing_EquipmentRoom", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Manufacturing_ExtraHighBay() As String
            Get
                Return ResourceManager.GetString("LBL_Manufacturing_ExtraHighBay", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Manufacturing_HighBay() As String
            Get
                Return ResourceManager.GetString("LBL_Manufacturing_HighBay", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Manufacturing_LowBay() As String
            Get
                Return ResourceManager.GetString("LBL_Manufacturing_LowBay", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Messages() As String
            Get
                Return ResourceManager.GetString("LBL_Messages", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Multi() As String
            Get
                Return ResourceManager.GetString("LBL_Multi", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Museum() As String
            Get
                Return ResourceManager.GetString("LBL_Museum", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Museum_GeneralExhibition() As String
            Get
                Return ResourceManager.GetString("LBL_Museum_GeneralExhibition", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Museum_Restoration() As String
            Get
                Return ResourceManager.GetString("LBL_Museum_Restoration", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Name() As String
            Get
                Return ResourceManager.GetString("LBL_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_New() As String
            Get
                Return ResourceManager.GetString("LBL_New", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_NewDotDotDot() As String
            Get
                Return ResourceManager.GetString("LBL_NewDotDotDot", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_NewProjectDotDotDot() As String
            Get
                Return ResourceManager.GetString("LBL_NewProjectDotDotDot", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_No() As String
            Get
                Return ResourceManager.GetString("LBL_No", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_NoBaselineSystemFileTPDSelectedDotDotDot() As String
            Get
                Return ResourceManager.GetString("LBL_NoBaselineSystemFileTPDSelectedDotDotDot", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_NoFilter() As String
            Get
                Return ResourceManager.GetString("LBL_NoFilter", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_NonTradableSurfaceExteriorLightingPower7() As String
            Get
                Return ResourceManager.GetString("LBL_NonTradableSurfaceExteriorLightingPower7", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_NoteFreshAirSizing() As String
            Get
                Return ResourceManager.GetString("LBL_NoteFreshAirSizing", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_NoTPDFilesFound() As String
            Get
                Return ResourceManager.GetString("LBL_NoTPDFilesFound", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Null() As String
            Get
                Return ResourceManager.GetString("LBL_Null", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_NumberOfBoilers() As String
            Get
                Return ResourceManager.GetString("LBL_NumberOfBoilers", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_NumberOfChillers() As String
            Get
                Return ResourceManager.GetString("LBL_NumberOfChillers", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_NumberOfCoolingTowersFluidCoolers() As String
            Get
                Return ResourceManager.GetString("LBL_NumberOfCoolingTowersFluidCoolers", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_NumberOfCWPumps() As String
            Get
                Return ResourceManager.GetString("LBL_NumberOfCWPumps", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_NumberOfPrimaryCHWPumps() As String
            Get
                Return ResourceManager.GetString("LBL_NumberOfPrimaryCHWPumps", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_NumberOfPrimaryHHWPumps() As String
            Get
                Return ResourceManager.GetString("LBL_NumberOfPrimaryHHWPumps", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Office() As String
            Get
                Return ResourceManager.GetString("LBL_Office", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Office_Enclosed() As String
            Get
                Return ResourceManager.GetString("LBL_Office_Enclosed", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Office_OpenPlan() As String
            Get
                Return ResourceManager.GetString("LBL_Office_OpenPlan", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_OK() As String
            Get
                Return ResourceManager.GetString("LBL_OK", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Omitted() As String
            Get
                Return ResourceManager.GetString("LBL_Omitted", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_OpaqueDoors() As String
            Get
                Return ResourceManager.GetString("LBL_OpaqueDoors", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_OpaqueDoorsNonswinging() As String
            Get
                Return ResourceManager.GetString("LBL_OpaqueDoorsNonswinging", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_OpaqueDoorsSwinging() As String
            Get
                Return ResourceManager.GetString("LBL_OpaqueDoorsSwinging", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Open() As String
            Get
                Return ResourceManager.GetString("LBL_Open", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_OpenDotDotDot() As String
            Get
                Return ResourceManager.GetString("LBL_OpenDotDotDot", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_OpenProjectDotDotDot() As String
            Get
                Return ResourceManager.GetString("LBL_OpenProjectDotDotDot", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_OtherHVACType2() As String
            Get
                Return ResourceManager.GetString("LBL_OtherHVACType2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_OutdoorAirDesignMinVentilation7() As String
            Get
                Return ResourceManager.GetString("LBL_OutdoorAirDesignMinVentilation7", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_OutputGroups() As String
            Get
                Return ResourceManager.GetString("LBL_OutputGroups", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Pane() As String
            Get
                Return ResourceManager.GetString("LBL_Pane", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ParkingAreaInterior() As String
            Get
                Return ResourceManager.GetString("LBL_ParkingAreaInterior", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Parsing() As String
            Get
                Return ResourceManager.GetString("LBL_Parsing", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Pending() As String
            Get
                Return ResourceManager.GetString("LBL_Pending", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_PerformingTasDotDotDot() As String
            Get
                Return ResourceManager.GetString("LBL_PerformingTasDotDotDot", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_PharmacyArea() As String
            Get
                Return ResourceManager.GetString("LBL_PharmacyArea", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_PostOffice_SortingArea() As String
            Get
                Return ResourceManager.GetString("LBL_PostOffice_SortingArea", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Pre() As String
            Get
                Return ResourceManager.GetString("LBL_Pre", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_PreparingToUseFileForBaselineSystemsDotDotDot() As String
            Get
                Return ResourceManager.GetString("LBL_PreparingToUseFileForBaselineSystemsDotDotDot", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_PrimaryCHWPumpFlow() As String
            Get
                Return ResourceManager.GetString("LBL_PrimaryCHWPumpFlow", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_PrimaryCHWPumpPower() As String
            Get
                Return ResourceManager.GetString("LBL_PrimaryCHWPumpPower", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_PrimaryCHWPumpSpeedControl() As String
            Get
                Return ResourceManager.GetString("LBL_PrimaryCHWPumpSpeedControl", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_PrimaryHHWPumpFlow() As String
            Get
                Return ResourceManager.GetString("LBL_PrimaryHHWPumpFlow", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_PrimaryHHWPumpPower() As String
            Get
                Return ResourceManager.GetString("LBL_PrimaryHHWPumpPower", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_PrimaryHHWPumpSpeedControl() As String
            Get
                Return ResourceManager.GetString("LBL_PrimaryHHWPumpSpeedControl", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_PrimaryHVACType1() As String
            Get
                Return ResourceManager.GetString("LBL_PrimaryHVACType1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ProcessLoads() As String
            Get
                Return ResourceManager.GetString("LBL_ProcessLoads", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Progress() As String
            Get
                Return ResourceManager.GetString("LBL_Progress", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ProjectDetails() As String
            Get
                Return ResourceManager.GetString("LBL_ProjectDetails", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Proposed() As String
            Get
                Return ResourceManager.GetString("LBL_Proposed", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ProposedToBaseline() As String
            Get
                Return ResourceManager.GetString("LBL_ProposedToBaseline", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ReceptacleEquipment() As String
            Get
                Return ResourceManager.GetString("LBL_ReceptacleEquipment", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_RefrigerationEquipment() As String
            Get
                Return ResourceManager.GetString("LBL_RefrigerationEquipment", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_RegCostComparison() As String
            Get
                Return ResourceManager.GetString("LBL_RegCostComparison", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_RegCostComparisonArea() As String
            Get
                Return ResourceManager.GetString("LBL_RegCostComparisonArea", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ReligiousBuildings() As String
            Get
                Return ResourceManager.GetString("LBL_ReligiousBuildings", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ReligiousBuildings_FellowshipHall() As String
            Get
                Return ResourceManager.GetString("LBL_ReligiousBuildings_FellowshipHall", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ReligiousBuildings_WorshipPulpitChoir() As String
            Get
                Return ResourceManager.GetString("LBL_ReligiousBuildings_WorshipPulpitChoir", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Remove() As String
            Get
                Return ResourceManager.GetString("LBL_Remove", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_RemoveFilesDotDotDot() As String
            Get
                Return ResourceManager.GetString("LBL_RemoveFilesDotDotDot", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Reports() As String
            Get
                Return ResourceManager.GetString("LBL_Reports", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Restroom() As String
            Get
                Return ResourceManager.GetString("LBL_Restroom", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Restrooms_AllOther() As String
            Get
                Return ResourceManager.GetString("LBL_Restrooms_AllOther", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Restrooms_VisuallyImpaired() As String
            Get
                Return ResourceManager.GetString("LBL_Restrooms_VisuallyImpaired", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Retail() As String
            Get
                Return ResourceManager.GetString("LBL_Retail", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Retail_DressingFittingRoom() As String
            Get
                Return ResourceManager.GetString("LBL_Retail_DressingFittingRoom", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Retail_MallConcourse() As String
            Get
                Return ResourceManager.GetString("LBL_Retail_MallConcourse", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_RoofReflectivity() As String
            Get
                Return ResourceManager.GetString("LBL_RoofReflectivity", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Roofs() As String
            Get
                Return ResourceManager.GetString("LBL_Roofs", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_RoofsAtticAndOther() As String
            Get
                Return ResourceManager.GetString("LBL_RoofsAtticAndOther", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_RoofsInsulationEntirelyAboveDeck() As String
            Get
                Return ResourceManager.GetString("LBL_RoofsInsulationEntirelyAboveDeck", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_RoofsMetalBuilding() As String
            Get
                Return ResourceManager.GetString("LBL_RoofsMetalBuilding", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_RoofSRI() As String
            Get
                Return ResourceManager.GetString("LBL_RoofSRI", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Run() As String
            Get
                Return ResourceManager.GetString("LBL_Run", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_SalesArea() As String
            Get
                Return ResourceManager.GetString("LBL_SalesArea", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Save() As String
            Get
                Return ResourceManager.GetString("LBL_Save", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Saving() As String
            Get
                Return ResourceManager.GetString("LBL_Saving", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_SavingDotDotDot() As String
            Get
                Return ResourceManager.GetString("LBL_SavingDotDotDot", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_SeatingAreaGeneral() As String
            Get
                Return ResourceManager.GetString("LBL_SeatingAreaGeneral", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_SecondaryCHWPumpFlow() As String
            Get
                Return ResourceManager.GetString("LBL_SecondaryCHWPumpFlow", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_SecondaryCHWPumpPower() As String
            Get
                Return ResourceManager.GetString("LBL_SecondaryCHWPumpPower", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_SecondaryCHWPumpSpeedControl() As String
            Get
                Return ResourceManager.GetString("LBL_SecondaryCHWPumpSpeedControl", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_SecondaryHHWPumpFlow() As String
            Get
                Return ResourceManager.GetString("LBL_SecondaryHHWPumpFlow", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_SecondaryHHWPumpPower() As String
            Get
                Return ResourceManager.GetString("LBL_SecondaryHHWPumpPower", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_SecondaryHHWPumpSpeedControl() As String
            Get
                Return ResourceManager.GetString("LBL_SecondaryHHWPumpSpeedControl", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Select901ConstructionsDatabase() As String
            Get
                Return ResourceManager.GetString("LBL_Select901ConstructionsDatabase", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_SelectClimateZone() As String
            Get
                Return ResourceManager.GetString("LBL_SelectClimateZone", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_SelectCompanyLogoImage() As String
            Get
                Return ResourceManager.GetString("LBL_SelectCompanyLogoImage", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_SelectLightingMethod() As String
            Get
                Return ResourceManager.GetString("LBL_SelectLightingMethod", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_SelectLightingZonesSpaceTypesOrBuildingType() As String
            Get
                Return ResourceManager.GetString("LBL_SelectLightingZonesSpaceTypesOrBuildingType", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_SelectTBDPath() As String
            Get
                Return ResourceManager.GetString("LBL_SelectTBDPath", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_SelectTheSourceTBD() As String
            Get
                Return ResourceManager.GetString("LBL_SelectTheSourceTBD", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_SelectTheSourceTBDFile() As String
            Get
                Return ResourceManager.GetString("LBL_SelectTheSourceTBDFile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_SemiConditionedAreaGrossSF() As String
            Get
                Return ResourceManager.GetString("LBL_SemiConditionedAreaGrossSF", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_SemiConditionedHeatingCapacityBTUH() As String
            Get
                Return ResourceManager.GetString("LBL_SemiConditionedHeatingCapacityBTUH", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_SemiConditionedSpaceHVACType() As String
            Get
                Return ResourceManager.GetString("LBL_SemiConditionedSpaceHVACType", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_SemiConditionedTotalFanFlow10() As String
            Get
                Return ResourceManager.GetString("LBL_SemiConditionedTotalFanFlow10", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_SemiConditionedTotalFanPower10() As String
            Get
                Return ResourceManager.GetString("LBL_SemiConditionedTotalFanPower10", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_SemiheatedExteriorEnvelope() As String
            Get
                Return ResourceManager.GetString("LBL_SemiheatedExteriorEnvelope", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_SetAsLightedArea() As String
            Get
                Return ResourceManager.GetString("LBL_SetAsLightedArea", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_SetAsUnlightedArea() As String
            Get
                Return ResourceManager.GetString("LBL_SetAsUnlightedArea", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_SetProjectDetailsDotDotDot() As String
            Get
                Return ResourceManager.GetString("LBL_SetProjectDetailsDotDotDot", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ShadingDevices() As String
            Get
                Return ResourceManager.GetString("LBL_ShadingDevices", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_SHWEnergyRecovery() As String
            Get
                Return ResourceManager.GetString("LBL_SHWEnergyRecovery", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_SHWEquipmentType() As String
            Get
                Return ResourceManager.GetString("LBL_SHWEquipmentType", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_SHWHeatingInputCapacity1() As String
            Get
                Return ResourceManager.GetString("LBL_SHWHeatingInputCapacity1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_SHWStorageTankCapacity() As String
            Get
                Return ResourceManager.GetString("LBL_SHWStorageTankCapacity", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Simulate() As String
            Get
                Return ResourceManager.GetString("LBL_Simulate", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Sizing() As String
            Get
                Return ResourceManager.GetString("LBL_Sizing", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_SizingBaselineDesignAirflowRates() As String
            Get
                Return ResourceManager.GetString("LBL_SizingBaselineDesignAirflowRates", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_SkylightDescription() As String
            Get
                Return ResourceManager.GetString("LBL_SkylightDescription", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_SkylightFenestrationAreaPCOfRoofArea() As String
            Get
                Return ResourceManager.GetString("LBL_SkylightFenestrationAreaPCOfRoofArea", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_SkylightSHGC() As String
            Get
                Return ResourceManager.GetString("LBL_SkylightSHGC", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_SkylightUFactor() As String
            Get
                Return ResourceManager.GetString("LBL_SkylightUFactor", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_SkylightWithCurbGlass() As String
            Get
                Return ResourceManager.GetString("LBL_SkylightWithCurbGlass", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_SkylightWithCurbPlastic() As String
            Get
                Return ResourceManager.GetString("LBL_SkylightWithCurbPlastic", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_SkylightWithoutCurbAll() As String
            Get
                Return ResourceManager.GetString("LBL_SkylightWithoutCurbAll", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_SlabOnGradeFloors() As String
            Get
                Return ResourceManager.GetString("LBL_SlabOnGradeFloors", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_SlabOnGradeFloorsHeated() As String
            Get
                Return ResourceManager.GetString("LBL_SlabOnGradeFloorsHeated", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_SlabOnGradeFloorsUnheated() As String
            Get
                Return ResourceManager.GetString("LBL_SlabOnGradeFloorsUnheated", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_SpaceBySpaceMethod() As String
            Get
                Return ResourceManager.GetString("LBL_SpaceBySpaceMethod", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_SpaceType() As String
            Get
                Return ResourceManager.GetString("LBL_SpaceType", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Specific() As String
            Get
                Return ResourceManager.GetString("LBL_Specific", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_SpecifySpaceTypeAndZoneCategory() As String
            Get
                Return ResourceManager.GetString("LBL_SpecifySpaceTypeAndZoneCategory", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_SpecifyTheBuildingElementsCategory() As String
            Get
                Return ResourceManager.GetString("LBL_SpecifyTheBuildingElementsCategory", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_SportsArena() As String
            Get
                Return ResourceManager.GetString("LBL_SportsArena", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_SportsArena_CourtSportsArenaClass1() As String
            Get
                Return ResourceManager.GetString("LBL_SportsArena_CourtSportsArenaClass1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_SportsArena_CourtSportsArenaClass2() As String
            Get
                Return ResourceManager.GetString("LBL_SportsArena_CourtSportsArenaClass2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_SportsArena_CourtSportsArenaClass3() As String
            Get
                Return ResourceManager.GetString("LBL_SportsArena_CourtSportsArenaClass3", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_SportsArena_CourtSportsArenaClass4() As String
            Get
                Return ResourceManager.GetString("LBL_SportsArena_CourtSportsArenaClass4", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Spreadsheet() As String
            Get
                Return ResourceManager.GetString("LBL_Spreadsheet", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Stairwell() As String
            Get
                Return ResourceManager.GetString("LBL_Stairwell", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Starting() As String
            Get
                Return ResourceManager.GetString("LBL_Starting", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_StartingProcess() As String
            Get
                Return ResourceManager.GetString("LBL_StartingProcess", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Status() As String
            Get
                Return ResourceManager.GetString("LBL_Status", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Storage() As String
            Get
                Return ResourceManager.GetString("LBL_Storage", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_StorageRoom() As String
            Get
                Return ResourceManager.GetString("LBL_StorageRoom", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_StorageRoom_GreaterThanEqual50ft2() As String
            Get
                Return ResourceManager.GetString("LBL_StorageRoom_GreaterThanEqual50ft2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_StorageRoom_Hospital() As String
            Get
                Return ResourceManager.GetString("LBL_StorageRoom_Hospital", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_StorageRoom_LessThan50ft2() As String
            Get
                Return ResourceManager.GetString("LBL_StorageRoom_LessThan50ft2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_SupplyAirTemperatureResetParameters() As String
            Get
                Return ResourceManager.GetString("LBL_SupplyAirTemperatureResetParameters", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_SurfaceType() As String
            Get
                Return ResourceManager.GetString("LBL_SurfaceType", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Tas901Studio() As String
            Get
                Return ResourceManager.GetString("LBL_Tas901Studio", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_TasBEType() As String
            Get
                Return ResourceManager.GetString("LBL_TasBEType", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Task() As String
            Get
                Return ResourceManager.GetString("LBL_Task", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_TemperatureControls() As String
            Get
                Return ResourceManager.GetString("LBL_TemperatureControls", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_TheProjectHasDistrictCoolingYN() As String
            Get
                Return ResourceManager.GetString("LBL_TheProjectHasDistrictCoolingYN", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_TheProjectHasDistrictHeatingYN() As String
            Get
                Return ResourceManager.GetString("LBL_TheProjectHasDistrictHeatingYN", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ThermalEnergyStorage() As String
            Get
                Return ResourceManager.GetString("LBL_ThermalEnergyStorage", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ThermalEnergyStorageCapacity() As String
            Get
                Return ResourceManager.GetString("LBL_ThermalEnergyStorageCapacity", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ThermalEnergyStorageChargeTemp() As String
            Get
                Return ResourceManager.GetString("LBL_ThermalEnergyStorageChargeTemp", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ThermalEnergyStorageChillerEfficiency4() As String
            Get
                Return ResourceManager.GetString("LBL_ThermalEnergyStorageChillerEfficiency4", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ThermalEnergyStorageControlSequence() As String
            Get
                Return ResourceManager.GetString("LBL_ThermalEnergyStorageControlSequence", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Tools() As String
            Get
                Return ResourceManager.GetString("LBL_Tools", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_TotalCoolingCapacity() As String
            Get
                Return ResourceManager.GetString("LBL_TotalCoolingCapacity", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_TotalExhaustFanPowerTiedToAHUs() As String
            Get
                Return ResourceManager.GetString("LBL_TotalExhaustFanPowerTiedToAHUs", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_TotalExteriorLightingPower() As String
            Get
                Return ResourceManager.GetString("LBL_TotalExteriorLightingPower", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_TotalHeatingCapacity() As String
            Get
                Return ResourceManager.GetString("LBL_TotalHeatingCapacity", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_TotalReturnReliefFanPower() As String
            Get
                Return ResourceManager.GetString("LBL_TotalReturnReliefFanPower", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_TotalSupplyFanPower() As String
            Get
                Return ResourceManager.GetString("LBL_TotalSupplyFanPower", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_TotalSystemFanPowerConditioned8() As String
            Get
                Return ResourceManager.GetString("LBL_TotalSystemFanPowerConditioned8", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_TradableSurfaceExteriorLightingPower() As String
            Get
                Return ResourceManager.GetString("LBL_TradableSurfaceExteriorLightingPower", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Transportation() As String
            Get
                Return ResourceManager.GetString("LBL_Transportation", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Transportation_AirportConcourse() As String
            Get
                Return ResourceManager.GetString("LBL_Transportation_AirportConcourse", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Transportation_BaggageArea() As String
            Get
                Return ResourceManager.GetString("LBL_Transportation_BaggageArea", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Transportation_TerminalTicketCounter() As String
            Get
                Return ResourceManager.GetString("LBL_Transportation_TerminalTicketCounter", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Type() As String
            Get
                Return ResourceManager.GetString("LBL_Type", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_UnconditionedTotalFanFlow10() As String
            Get
                Return ResourceManager.GetString("LBL_UnconditionedTotalFanFlow10", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_UnconditionedTotalFanPower10() As String
            Get
                Return ResourceManager.GetString("LBL_UnconditionedTotalFanPower10", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_UnitaryCoolingCapacityRanges3() As String
            Get
                Return ResourceManager.GetString("LBL_UnitaryCoolingCapacityRanges3", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_UnitaryCoolingEfficiency4() As String
            Get
                Return ResourceManager.GetString("LBL_UnitaryCoolingEfficiency4", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_UnitaryHeatingCapacityRanges5() As String
            Get
                Return ResourceManager.GetString("LBL_UnitaryHeatingCapacityRanges5", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_UnitaryHeatingEfficiency6() As String
            Get
                Return ResourceManager.GetString("LBL_UnitaryHeatingEfficiency6", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_UnmetHours() As String
            Get
                Return ResourceManager.GetString("LBL_UnmetHours", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_UnsavedFile() As String
            Get
                Return ResourceManager.GetString("LBL_UnsavedFile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_UpdateTPDBaselineEfficiencies() As String
            Get
                Return ResourceManager.GetString("LBL_UpdateTPDBaselineEfficiencies", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_UseForBaselineSystems() As String
            Get
                Return ResourceManager.GetString("LBL_UseForBaselineSystems", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_UseForBaselineSystemsDotDotDot() As String
            Get
                Return ResourceManager.GetString("LBL_UseForBaselineSystemsDotDotDot", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Various() As String
            Get
                Return ResourceManager.GetString("LBL_Various", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_VehicularMaintenanceArea() As String
            Get
                Return ResourceManager.GetString("LBL_VehicularMaintenanceArea", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_VerticalFenestrationAreaPCOfWallArea() As String
            Get
                Return ResourceManager.GetString("LBL_VerticalFenestrationAreaPCOfWallArea", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_VerticalGlazingDescription() As String
            Get
                Return ResourceManager.GetString("LBL_VerticalGlazingDescription", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_VerticalGlazingMetalFramingAllOther() As String
            Get
                Return ResourceManager.GetString("LBL_VerticalGlazingMetalFramingAllOther", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_VerticalGlazingMetalFramingCurtainWallStoreFront() As String
            Get
                Return ResourceManager.GetString("LBL_VerticalGlazingMetalFramingCurtainWallStoreFront", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_VerticalGlazingMetalFramingEntranceDoor() As String
            Get
                Return ResourceManager.GetString("LBL_VerticalGlazingMetalFramingEntranceDoor", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_VerticalGlazingNonmetalFramingAll() As String
            Get
                Return ResourceManager.GetString("LBL_VerticalGlazingNonmetalFramingAll", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_VerticalGlazingSHGCNonNorth() As String
            Get
                Return ResourceManager.GetString("LBL_VerticalGlazingSHGCNonNorth", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_VerticalGlazingSHGCNorth() As String
            Get
                Return ResourceManager.GetString("LBL_VerticalGlazingSHGCNorth", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_VerticalGlazingUFactor() As String
            Get
                Return ResourceManager.GetString("LBL_VerticalGlazingUFactor", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_WallsAboveGrade() As String
            Get
                Return ResourceManager.GetString("LBL_WallsAboveGrade", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_WallsAboveGradeMass() As String
            Get
                Return ResourceManager.GetString("LBL_WallsAboveGradeMass", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_WallsAboveGradeMetalBuilding() As String
            Get
                Return ResourceManager.GetString("LBL_WallsAboveGradeMetalBuilding", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_WallsAboveGradeSteelFramed() As String
            Get
                Return ResourceManager.GetString("LBL_WallsAboveGradeSteelFramed", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_WallsAboveGradeWoodFramedAndOther() As String
            Get
                Return ResourceManager.GetString("LBL_WallsAboveGradeWoodFramedAndOther", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_WallsBelowGrade() As String
            Get
                Return ResourceManager.GetString("LBL_WallsBelowGrade", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_WallsBelowGradeBelowGradeWall() As String
            Get
                Return ResourceManager.GetString("LBL_WallsBelowGradeBelowGradeWall", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Warehouse() As String
            Get
                Return ResourceManager.GetString("LBL_Warehouse", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_WarehouseStorage_MediumBulkyPalletized() As String
            Get
                Return ResourceManager.GetString("LBL_WarehouseStorage_MediumBulkyPalletized", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_WarehouseStorage_SmallerHandCarried() As String
            Get
                Return ResourceManager.GetString("LBL_WarehouseStorage_SmallerHandCarried", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_WarningTSDFileAlreadyExists() As String
            Get
                Return ResourceManager.GetString("LBL_WarningTSDFileAlreadyExists", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_WaterSideEconomizer() As String
            Get
                Return ResourceManager.GetString("LBL_WaterSideEconomizer", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_WaterSideEnergyRecovery() As String
            Get
                Return ResourceManager.GetString("LBL_WaterSideEnergyRecovery", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_WorkingDotDotDot() As String
            Get
                Return ResourceManager.GetString("LBL_WorkingDotDotDot", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Workshop() As String
            Get
                Return ResourceManager.GetString("LBL_Workshop", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Yes() As String
            Get
                Return ResourceManager.GetString("LBL_Yes", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Zone() As String
            Get
                Return ResourceManager.GetString("LBL_Zone", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ZoneCategory() As String
            Get
                Return ResourceManager.GetString("LBL_ZoneCategory", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ZoneChanges() As String
            Get
                Return ResourceManager.GetString("LBL_ZoneChanges", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ZoneGroups() As String
            Get
                Return ResourceManager.GetString("LBL_ZoneGroups", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ZoneGroupTypeFilter() As String
            Get
                Return ResourceManager.GetString("LBL_ZoneGroupTypeFilter", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Zones() As String
            Get
                Return ResourceManager.GetString("LBL_Zones", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ZoneSets() As String
            Get
                Return ResourceManager.GetString("LBL_ZoneSets", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ZoneTerminalBoxesFanPower() As String
            Get
                Return ResourceManager.GetString("LBL_ZoneTerminalBoxesFanPower", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_3DFilePathNotMatch() As String
            Get
                Return ResourceManager.GetString("STR_3DFilePathNotMatch", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_ABaselineSystemsFileTPDHasNotBeenAddedEtc() As String
            Get
                Return ResourceManager.GetString("STR_ABaselineSystemsFileTPDHasNotBeenAddedEtc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_ACompanyLogoHasNotBeenDefinedInTheProjectDetailsDialog() As String
            Get
                Return ResourceManager.GetString("STR_ACompanyLogoHasNotBeenDefinedInTheProjectDetailsDialog", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_AFileOfThatTypeIsAlreadyPresentEtc() As String
            Get
                Return ResourceManager.GetString("STR_AFileOfThatTypeIsAlreadyPresentEtc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_AlreadyHooked() As String
            Get
                Return ResourceManager.GetString("STR_AlreadyHooked", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_AProposed3DModelT3DHasNotBeenAddedEtc() As String
            Get
                Return ResourceManager.GetString("STR_AProposed3DModelT3DHasNotBeenAddedEtc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_AProposedBuildingSimulatorFileTBDHasNotBeenAddedEtc() As String
            Get
                Return ResourceManager.GetString("STR_AProposedBuildingSimulatorFileTBDHasNotBeenAddedEtc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_AProposedResultsFileTSDHasNotBeenAddedEtc() As String
            Get
                Return ResourceManager.GetString("STR_AProposedResultsFileTSDHasNotBeenAddedEtc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_AProposedSystemsFileTPDHasNotBeenAddedToTheProject() As String
            Get
                Return ResourceManager.GetString("STR_AProposedSystemsFileTPDHasNotBeenAddedToTheProject", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_ASHRAEExcelDocumentAlreadyExistsEtc() As String
            Get
                Return ResourceManager.GetString("STR_ASHRAEExcelDocumentAlreadyExistsEtc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_ASingleBaselineSystemsFileTPDHasBeenDefinedEtc() As String
            Get
                Return ResourceManager.GetString("STR_ASingleBaselineSystemsFileTPDHasBeenDefinedEtc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_BaselineBuildingsWereRecentlyGeneratedEtc() As String
            Get
                Return ResourceManager.GetString("STR_BaselineBuildingsWereRecentlyGeneratedEtc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_BaselineSystemsFilesWereRecentlyGeneratedEtc() As String
            Get
                Return ResourceManager.GetString("STR_BaselineSystemsFilesWereRecentlyGeneratedEtc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_CannotLocateAllRequiredBuildingSimulatorFilesEtc() As String
            Get
                Return ResourceManager.GetString("STR_CannotLocateAllRequiredBuildingSimulatorFilesEtc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_CannotLocateTCD() As String
            Get
                Return ResourceManager.GetString("STR_CannotLocateTCD", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_ChooseBetweenTheBuildingAreaMethodEtc() As String
            Get
                Return ResourceManager.GetString("STR_ChooseBetweenTheBuildingAreaMethodEtc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_ClientNameHadNotBeenSetInTheProjectDetailsDialog() As String
            Get
                Return ResourceManager.GetString("STR_ClientNameHadNotBeenSetInTheProjectDetailsDialog", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_CompanyNameHasNotBeenSetInTheProjectDetailsDialog() As String
            Get
                Return ResourceManager.GetString("STR_CompanyNameHasNotBeenSetInTheProjectDetailsDialog", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_CouldNotFindTas3DModeller() As String
            Get
                Return ResourceManager.GetString("STR_CouldNotFindTas3DModeller", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_CouldNotFindTasBuildingDesigner() As String
            Get
                Return ResourceManager.GetString("STR_CouldNotFindTasBuildingDesigner", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_CouldNotFindTasCalendarDatabase() As String
            Get
                Return ResourceManager.GetString("STR_CouldNotFindTasCalendarDatabase", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_CouldNotFindTasConstructionDatabase() As String
            Get
                Return ResourceManager.GetString("STR_CouldNotFindTasConstructionDatabase", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_CouldNotFindTasInternalConditionsDatabase() As String
            Get
                Return ResourceManager.GetString("STR_CouldNotFindTasInternalConditionsDatabase", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_CouldNotFindTasResultsViewer() As String
            Get
                Return ResourceManager.GetString("STR_CouldNotFindTasResultsViewer", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_CouldNotFindTasSystems() As String
            Get
                Return ResourceManager.GetString("STR_CouldNotFindTasSystems", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_CouldNotFindTasWeatherDatabase() As String
            Get
                Return ResourceManager.GetString("STR_CouldNotFindTasWeatherDatabase", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_CouldNotLocateAllRequiredTasSystemsTPDFiles() As String
            Get
                Return ResourceManager.GetString("STR_CouldNotLocateAllRequiredTasSystemsTPDFiles", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_CouldNotLocateSpecifiedFile() As String
            Get
                Return ResourceManager.GetString("STR_CouldNotLocateSpecifiedFile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_CouldNotOpenFile() As String
            Get
                Return ResourceManager.GetString("STR_CouldNotOpenFile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_CouldNotOpenSpecifiedFile() As String
            Get
                Return ResourceManager.GetString("STR_CouldNotOpenSpecifiedFile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_CreateBaselineBuildings() As String
            Get
                Return ResourceManager.GetString("STR_CreateBaselineBuildings", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_DesignedForPerformingASHRAE901Etc() As String
            Get
                Return ResourceManager.GetString("STR_DesignedForPerformingASHRAE901Etc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_DocumentsSuccessfullyGenerated() As String
            Get
                Return ResourceManager.GetString("STR_DocumentsSuccessfullyGenerated", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_EngineerNameHasNotBeenSetInTheProjectDetailsDialog() As String
            Get
                Return ResourceManager.GetString("STR_EngineerNameHasNotBeenSetInTheProjectDetailsDialog", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_ErrorOpenTPDAndAttemptSimulate() As String
            Get
                Return ResourceManager.GetString("STR_ErrorOpenTPDAndAttemptSimulate", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_ErrorSeeLogFile() As String
            Get
                Return ResourceManager.GetString("STR_ErrorSeeLogFile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_ErrorTBDFileAlreadyOpen() As String
            Get
                Return ResourceManager.GetString("STR_ErrorTBDFileAlreadyOpen", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_FARCopySuccess() As String
            Get
                Return ResourceManager.GetString("STR_FARCopySuccess", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_FAROptionBLWarn() As String
            Get
                Return ResourceManager.GetString("STR_FAROptionBLWarn", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_HelpDocCouldNotBeFound() As String
            Get
                Return ResourceManager.GetString("STR_HelpDocCouldNotBeFound", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_IncorrectFiletypeSelectedCouldNotUseForBaselineSystems() As String
            Get
                Return ResourceManager.GetString("STR_IncorrectFiletypeSelectedCouldNotUseForBaselineSystems", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_Lighted() As String
            Get
                Return ResourceManager.GetString("STR_Lighted", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_LightingAdjustmentsComplete() As String
            Get
                Return ResourceManager.GetString("STR_LightingAdjustmentsComplete", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_MustUseABaselineSystemsFileTPDToPerformThisOperation() As String
            Get
                Return ResourceManager.GetString("STR_MustUseABaselineSystemsFileTPDToPerformThisOperation", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_NoProposedBuildingSimulatorFileTBDFoundInProject() As String
            Get
                Return ResourceManager.GetString("STR_NoProposedBuildingSimulatorFileTBDFoundInProject", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_NoReportsHaveBeenGeneratedEtc() As String
            Get
                Return ResourceManager.GetString("STR_NoReportsHaveBeenGeneratedEtc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_NoSimultaneousSimulations() As String
            Get
                Return ResourceManager.GetString("STR_NoSimultaneousSimulations", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_PleaseReplaceTheFile() As String
            Get
                Return ResourceManager.GetString("STR_PleaseReplaceTheFile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_ProjectDetailsHaveNotBeenSetProceed() As String
            Get
                Return ResourceManager.GetString("STR_ProjectDetailsHaveNotBeenSetProceed", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_ProjectNameHasNotBeenSetInTheProjectDetailsDialog() As String
            Get
                Return ResourceManager.GetString("STR_ProjectNameHasNotBeenSetInTheProjectDetailsDialog", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_ProRataTheLPDBasedOnLightingProfileInTheProposedBuilding() As String
            Get
                Return ResourceManager.GetString("STR_ProRataTheLPDBasedOnLightingProfileInTheProposedBuilding", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_SaveChangesToProjectBeforeClosing() As String
            Get
                Return ResourceManager.GetString("STR_SaveChangesToProjectBeforeClosing", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_SelectTheTBDFileToCreateTheBaselineFilesFrom() As String
            Get
                Return ResourceManager.GetString("STR_SelectTheTBDFileToCreateTheBaselineFilesFrom", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_SetProjectDetailsBeforeProceeding() As String
            Get
                Return ResourceManager.GetString("STR_SetProjectDetailsBeforeProceeding", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_SetTheClimateZoneForYourBuilding() As String
            Get
                Return ResourceManager.GetString("STR_SetTheClimateZoneForYourBuilding", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_SpecifyTheSpaceTypeForAZoneEtcSetTheZoneCategoryEtc() As String
            Get
                Return ResourceManager.GetString("STR_SpecifyTheSpaceTypeForAZoneEtcSetTheZoneCategoryEtc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_TasksAborted() As String
            Get
                Return ResourceManager.GetString("STR_TasksAborted", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_TasksCompleted() As String
            Get
                Return ResourceManager.GetString("STR_TasksCompleted", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_TBDFilePath() As String
            Get
                Return ResourceManager.GetString("STR_TBDFilePath", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_TCDMayBeWrongVersion() As String
            Get
                Return ResourceManager.GetString("STR_TCDMayBeWrongVersion", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_TheDefinedCompanyLogoCouldNotBeLocated() As String
            Get
                Return ResourceManager.GetString("STR_TheDefinedCompanyLogoCouldNotBeLocated", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_TheFileHasBeenMovedOrDeleted() As String
            Get
                Return ResourceManager.GetString("STR_TheFileHasBeenMovedOrDeleted", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_TheProjectAppearsToBeCompleted() As String
            Get
                Return ResourceManager.GetString("STR_TheProjectAppearsToBeCompleted", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_ThereAreMissingBaselineResultsFilesEtc() As String
            Get
                Return ResourceManager.GetString("STR_ThereAreMissingBaselineResultsFilesEtc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_ThereAreMissingBaselineSimulatorFilesEtc() As String
            Get
                Return ResourceManager.GetString("STR_ThereAreMissingBaselineSimulatorFilesEtc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_ThereAreMissingBaselineTPDFilesEtc() As String
            Get
                Return ResourceManager.GetString("STR_ThereAreMissingBaselineTPDFilesEtc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_ThereAreSystemsFilesInProjectModifiedSinceReports() As String
            Get
                Return ResourceManager.GetString("STR_ThereAreSystemsFilesInProjectModifiedSinceReports", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_ThisWizardWillGuideYouThroughEtcBaselineEtc() As String
            Get
                Return ResourceManager.GetString("STR_ThisWizardWillGuideYouThroughEtcBaselineEtc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_ThisWizardWillGuideYouThroughEtcLightingEtc() As String
            Get
                Return ResourceManager.GetString("STR_ThisWizardWillGuideYouThroughEtcLightingEtc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_UpdateComplete() As String
            Get
                Return ResourceManager.GetString("STR_UpdateComplete", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_UpdatesToTheSourceTBDAreBeingImportedToTheProject() As String
            Get
                Return ResourceManager.GetString("STR_UpdatesToTheSourceTBDAreBeingImportedToTheProject", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
