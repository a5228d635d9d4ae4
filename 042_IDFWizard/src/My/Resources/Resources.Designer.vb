Option Strict On
Option Explicit On


Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "15.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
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
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("IDF_Wizard.Resources", GetType(Resources).Assembly)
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

        Friend ReadOnly Property FMT_BadMissingMultiplierZone() As String
            Get
                Return ResourceManager.GetString("FMT_BadMissingMultiplierZone", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_BadScheduleSetupDetected() As String
            Get
                Return ResourceManager.GetString("FMT_BadScheduleSetupDetected", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_BadVolumeSpecifiedAutocalculate() As String
            Get
                Return ResourceManager.GetString("FMT_BadVolumeSpecifiedAutocalculate", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_BlindNotSupportedRemovedFromGlazing() As String
            Get
                Return ResourceManager.GetString("FMT_BlindNotSupportedRemovedFromGlazing", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_CannotLocateFileUsedBySchedule() As String
            Get
                Return ResourceManager.GetString("FMT_CannotLocateFileUsedBySchedule", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_Condition() As String
            Get
                Return ResourceManager.GetString("FMT_Condition", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_ConstructionCFFactorPlaceholder() As String
            Get
                Return ResourceManager.GetString("FMT_ConstructionCFFactorPlaceholder", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_CSVFiles() As String
            Get
                Return ResourceManager.GetString("FMT_CSVFiles", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_DataMissingFromColumnSpecifiedSched() As String
            Get
                Return ResourceManager.GetString("FMT_DataMissingFromColumnSpecifiedSched", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_DataNotAvailableForAllHoursSched() As String
            Get
                Return ResourceManager.GetString("FMT_DataNotAvailableForAllHoursSched", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_Duplicate() As String
            Get
                Return ResourceManager.GetString("FMT_Duplicate", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_EPWFiles() As String
            Get
                Return ResourceManager.GetString("FMT_EPWFiles", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_Ext() As String
            Get
                Return ResourceManager.GetString("FMT_Ext", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_ExternalZoneOmitted() As String
            Get
                Return ResourceManager.GetString("FMT_ExternalZoneOmitted", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_FailedSimpleGlazingSetup() As String
            Get
                Return ResourceManager.GetString("FMT_FailedSimpleGlazingSetup", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_FailedToAnalyseFacadeLengthZone() As String
            Get
                Return ResourceManager.GetString("FMT_FailedToAnalyseFacadeLengthZone", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_FailedToFindConstrFromName() As String
            Get
                Return ResourceManager.GetString("FMT_FailedToFindConstrFromName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_FailedToFindFenSurfFromName() As String
            Get
                Return ResourceManager.GetString("FMT_FailedToFindFenSurfFromName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_FailedToFindFrameDataFromName() As String
            Get
                Return ResourceManager.GetString("FMT_FailedToFindFrameDataFromName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_FailedToFindSchedFromName() As String
            Get
                Return ResourceManager.GetString("FMT_FailedToFindSchedFromName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_FailedToFindSpaceFromName() As String
            Get
                Return ResourceManager.GetString("FMT_FailedToFindSpaceFromName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_FailedToFindSurfaceFromName() As String
            Get
                Return ResourceManager.GetString("FMT_FailedToFindSurfaceFromName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_FailedToFindThermDataFromName() As String
            Get
                Return ResourceManager.GetString("FMT_FailedToFindThermDataFromName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_FailedToFindWindowGasFromName() As String
            Get
                Return ResourceManager.GetString("FMT_FailedToFindWindowGasFromName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_FailedToFindZoneFromName() As String
            Get
                Return ResourceManager.GetString("FMT_FailedToFindZoneFromName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_FailedToFindZoneListFromName() As String
            Get
                Return ResourceManager.GetString("FMT_FailedToFindZoneListFromName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_FailedToLinkNullReplaced() As String
            Get
                Return ResourceManager.GetString("FMT_FailedToLinkNullReplaced", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_FenSurfExtendsOutsideParentSurf() As String
            Get
                Return ResourceManager.GetString("FMT_FenSurfExtendsOutsideParentSurf", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_FileCalledXAlreadyExistsDestFldr() As String
            Get
                Return ResourceManager.GetString("FMT_FileCalledXAlreadyExistsDestFldr", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_FrameAreaVerySmallOrZero() As String
            Get
                Return ResourceManager.GetString("FMT_FrameAreaVerySmallOrZero", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_FSNotFourVertices() As String
            Get
                Return ResourceManager.GetString("FMT_FSNotFourVertices", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_GasLayerForName() As String
            Get
                Return ResourceManager.GetString("FMT_GasLayerForName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_GeometryFormatIsNotSupported() As String
            Get
                Return ResourceManager.GetString("FMT_GeometryFormatIsNotSupported", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_IDFFiles() As String
            Get
                Return ResourceManager.GetString("FMT_IDFFiles", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_IDFImportLogTxt() As String
            Get
                Return ResourceManager.GetString("FMT_IDFImportLogTxt", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_IllegalDayNumberFound() As String
            Get
                Return ResourceManager.GetString("FMT_IllegalDayNumberFound", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_IllegalMonthNumberFound() As String
            Get
                Return ResourceManager.GetString("FMT_IllegalMonthNumberFound", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_ImportedFromX() As String
            Get
                Return ResourceManager.GetString("FMT_ImportedFromX", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_InconsistentSurfaceBoundaryConditionDataForConstruction() As String
            Get
                Return ResourceManager.GetString("FMT_InconsistentSurfaceBoundaryConditionDataForConstruction", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_InnerPane() As String
            Get
                Return ResourceManager.GetString("FMT_InnerPane", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_InputTypeIsNotSupported() As String
            Get
                Return ResourceManager.GetString("FMT_InputTypeIsNotSupported", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_Int() As String
            Get
                Return ResourceManager.GetString("FMT_Int", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_InternalFenestrationSurfaceNoOBCON() As String
            Get
                Return ResourceManager.GetString("FMT_InternalFenestrationSurfaceNoOBCON", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_MaterialSplit() As String
            Get
                Return ResourceManager.GetString("FMT_MaterialSplit", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_MissingCoordinateForSurface() As String
            Get
                Return ResourceManager.GetString("FMT_MissingCoordinateForSurface", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_Multiplicity() As String
            Get
                Return ResourceManager.GetString("FMT_Multiplicity", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_NewGasLayerWasAddedOmittedBlind() As String
            Get
                Return ResourceManager.GetString("FMT_NewGasLayerWasAddedOmittedBlind", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_NonMatchingGasesBlindShadeGlazing() As String
            Get
                Return ResourceManager.GetString("FMT_NonMatchingGasesBlindShadeGlazing", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_NoPathSpecifiedFileSched() As String
            Get
                Return ResourceManager.GetString("FMT_NoPathSpecifiedFileSched", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_OtherSideCoeffNotSupportedNullLinks() As String
            Get
                Return ResourceManager.GetString("FMT_OtherSideCoeffNotSupportedNullLinks", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_OuterPane() As String
            Get
                Return ResourceManager.GetString("FMT_OuterPane", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_PaneCouldNotBeFoundPlaceholder() As String
            Get
                Return ResourceManager.GetString("FMT_PaneCouldNotBeFoundPlaceholder", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_PaneHasZeroSolarTrans() As String
            Get
                Return ResourceManager.GetString("FMT_PaneHasZeroSolarTrans", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_PaneNoBackIREmissivityAssumed() As String
            Get
                Return ResourceManager.GetString("FMT_PaneNoBackIREmissivityAssumed", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_PaneNoConductivityAssumed() As String
            Get
                Return ResourceManager.GetString("FMT_PaneNoConductivityAssumed", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_PaneNoFrontIREmissivityAssumed() As String
            Get
                Return ResourceManager.GetString("FMT_PaneNoFrontIREmissivityAssumed", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_ParametricThicknessNotSupported() As String
            Get
                Return ResourceManager.GetString("FMT_ParametricThicknessNotSupported", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_PlaceholderMaterialForName() As String
            Get
                Return ResourceManager.GetString("FMT_PlaceholderMaterialForName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_RadPropEstimated() As String
            Get
                Return ResourceManager.GetString("FMT_RadPropEstimated", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_ReadingICData() As String
            Get
                Return ResourceManager.GetString("FMT_ReadingICData", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_ReverseOrder() As String
            Get
                Return ResourceManager.GetString("FMT_ReverseOrder", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_Room() As String
            Get
                Return ResourceManager.GetString("FMT_Room", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_SensHeatFractEstimated() As String
            Get
                Return ResourceManager.GetString("FMT_SensHeatFractEstimated", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_SmallConvCoeffPlaceholder() As String
            Get
                Return ResourceManager.GetString("FMT_SmallConvCoeffPlaceholder", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_SolarPropertiesMissingNotImported() As String
            Get
                Return ResourceManager.GetString("FMT_SolarPropertiesMissingNotImported", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_SurfaceCoordinatesNotCoPlanar() As String
            Get
                Return ResourceManager.GetString("FMT_SurfaceCoordinatesNotCoPlanar", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_SurfaceLinkError() As String
            Get
                Return ResourceManager.GetString("FMT_SurfaceLinkError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_SurfaceWithConstructionWasSplit() As String
            Get
                Return ResourceManager.GetString("FMT_SurfaceWithConstructionWasSplit", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_TargetUValueCouldNotBeAchieved() As String
            Get
                Return ResourceManager.GetString("FMT_TargetUValueCouldNotBeAchieved", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_GALDAVIAFiles() As String
            Get
                Return ResourceManager.GetString("FMT_GALDAVIAFiles", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_UnexpectedCoordSystem() As String
            Get
                Return ResourceManager.GetString("FMT_UnexpectedCoordSystem", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_UnexpectedEntryInFileAt() As String
            Get
                Return ResourceManager.GetString("FMT_UnexpectedEntryInFileAt", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_UnexpectedIDFVersionDetected() As String
            Get
                Return ResourceManager.GetString("FMT_UnexpectedIDFVersionDetected", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_UnexpectedNoPropsEquipData() As String
            Get
                Return ResourceManager.GetString("FMT_UnexpectedNoPropsEquipData", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_UnexpectedNoPropsGlazMat() As String
            Get
                Return ResourceManager.GetString("FMT_UnexpectedNoPropsGlazMat", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_UnexpectedNoPropsHumsData() As String
            Get
                Return ResourceManager.GetString("FMT_UnexpectedNoPropsHumsData", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_UnexpectedNoPropsInfData() As String
            Get
                Return ResourceManager.GetString("FMT_UnexpectedNoPropsInfData", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_UnexpectedNoPropsIntMass() As String
            Get
                Return ResourceManager.GetString("FMT_UnexpectedNoPropsIntMass", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_UnexpectedNoPropsLightsData() As String
            Get
                Return ResourceManager.GetString("FMT_UnexpectedNoPropsLightsData", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_UnexpectedNoPropsMaterial() As String
            Get
                Return ResourceManager.GetString("FMT_UnexpectedNoPropsMaterial", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_UnexpectedNoPropsPeopleData() As String
            Get
                Return ResourceManager.GetString("FMT_UnexpectedNoPropsPeopleData", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_UnexpectedNoPropsSchedule() As String
            Get
                Return ResourceManager.GetString("FMT_UnexpectedNoPropsSchedule", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_UnexpectedNoPropsSimpleGlazingSystem() As String
            Get
                Return ResourceManager.GetString("FMT_UnexpectedNoPropsSimpleGlazingSystem", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_UnexpectedNoPropsSpace() As String
            Get
                Return ResourceManager.GetString("FMT_UnexpectedNoPropsSpace", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_UnexpectedNoPropsSpecialDay() As String
            Get
                Return ResourceManager.GetString("FMT_UnexpectedNoPropsSpecialDay", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_UnexpectedNoPropsThermData() As String
            Get
                Return ResourceManager.GetString("FMT_UnexpectedNoPropsThermData", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_UnexpectedNoPropsWindowGas() As String
            Get
                Return ResourceManager.GetString("FMT_UnexpectedNoPropsWindowGas", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_UnexpectedNoPropsWindowOrDoor() As String
            Get
                Return ResourceManager.GetString("FMT_UnexpectedNoPropsWindowOrDoor", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_UnexpectedNoPropsZone() As String
            Get
                Return ResourceManager.GetString("FMT_UnexpectedNoPropsZone", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_UnexpectedNoPropsZoneGroup() As String
            Get
                Return ResourceManager.GetString("FMT_UnexpectedNoPropsZoneGroup", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_UnrecognisedBoundaryCondition() As String
            Get
                Return ResourceManager.GetString("FMT_UnrecognisedBoundaryCondition", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_UnrecognisedCalcMethod() As String
            Get
                Return ResourceManager.GetString("FMT_UnrecognisedCalcMethod", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_UnrecognisedDirectionVertexEntry() As String
            Get
                Return ResourceManager.GetString("FMT_UnrecognisedDirectionVertexEntry", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_UnrecognisedGasRecalculate() As String
            Get
                Return ResourceManager.GetString("FMT_UnrecognisedGasRecalculate", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_UnrecognisedInput() As String
            Get
                Return ResourceManager.GetString("FMT_UnrecognisedInput", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_UnrecognisedMonthSpecialDay() As String
            Get
                Return ResourceManager.GetString("FMT_UnrecognisedMonthSpecialDay", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_UnrecognisedOBC() As String
            Get
                Return ResourceManager.GetString("FMT_UnrecognisedOBC", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_UnrecognisedOrdinalSpecialDay() As String
            Get
                Return ResourceManager.GetString("FMT_UnrecognisedOrdinalSpecialDay", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_UnrecognisedST() As String
            Get
                Return ResourceManager.GetString("FMT_UnrecognisedST", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_UnrecognisedValueInSurface() As String
            Get
                Return ResourceManager.GetString("FMT_UnrecognisedValueInSurface", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_UnrecognisedWeekdaySpecialDay() As String
            Get
                Return ResourceManager.GetString("FMT_UnrecognisedWeekdaySpecialDay", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_UnsupportedGlassConstrPlaceholder() As String
            Get
                Return ResourceManager.GetString("FMT_UnsupportedGlassConstrPlaceholder", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_UnsupportedMaterialPlaceholder() As String
            Get
                Return ResourceManager.GetString("FMT_UnsupportedMaterialPlaceholder", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_UnsupportedSpecialDayType() As String
            Get
                Return ResourceManager.GetString("FMT_UnsupportedSpecialDayType", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_VisiblePropertiesMissingNotImported() As String
            Get
                Return ResourceManager.GetString("FMT_VisiblePropertiesMissingNotImported", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_WindowAreasTooLargeForSurface() As String
            Get
                Return ResourceManager.GetString("FMT_WindowAreasTooLargeForSurface", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_ZeroConductivityNotAllowedForNAME() As String
            Get
                Return ResourceManager.GetString("FMT_ZeroConductivityNotAllowedForNAME", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_AccountForThermalBridging() As String
            Get
                Return ResourceManager.GetString("LBL_AccountForThermalBridging", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_AdditionalHeatTransfer() As String
            Get
                Return ResourceManager.GetString("LBL_AdditionalHeatTransfer", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Air12p7mm() As String
            Get
                Return ResourceManager.GetString("LBL_Air12p7mm", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Bad3DPath() As String
            Get
                Return ResourceManager.GetString("LBL_Bad3DPath", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_CalcBREDF() As String
            Get
                Return ResourceManager.GetString("LBL_CalcBREDF", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Cancel() As String
            Get
                Return ResourceManager.GetString("LBL_Cancel", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_CannotContinue() As String
            Get
                Return ResourceManager.GetString("LBL_CannotContinue", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ChangeMode() As String
            Get
                Return ResourceManager.GetString("LBL_ChangeMode", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ConvCoeffBSEN673() As String
            Get
                Return ResourceManager.GetString("LBL_ConvCoeffBSEN673", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_CreateTas3D() As String
            Get
                Return ResourceManager.GetString("LBL_CreateTas3D", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_CreateTBD() As String
            Get
                Return ResourceManager.GetString("LBL_CreateTBD", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_DegE() As String
            Get
                Return ResourceManager.GetString("LBL_DegE", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_DegN() As String
            Get
                Return ResourceManager.GetString("LBL_DegN", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_DummyConstruction() As String
            Get
                Return ResourceManager.GetString("LBL_DummyConstruction", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_DummyMaterial() As String
            Get
                Return ResourceManager.GetString("LBL_DummyMaterial", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_EnterBuildingLocationManually() As String
            Get
                Return ResourceManager.GetString("LBL_EnterBuildingLocationManually", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Equipment() As String
            Get
                Return ResourceManager.GetString("LBL_Equipment", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Export() As String
            Get
                Return ResourceManager.GetString("LBL_Export", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ExportInternalConditions() As String
            Get
                Return ResourceManager.GetString("LBL_ExportInternalConditions", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ExportInternalMass() As String
            Get
                Return ResourceManager.GetString("LBL_ExportInternalMass", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ExportUnusedConstructions() As String
            Get
                Return ResourceManager.GetString("LBL_ExportUnusedConstructions", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Friday() As String
            Get
                Return ResourceManager.GetString("LBL_Friday", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_GroupIdenticalInternalConditions() As String
            Get
                Return ResourceManager.GetString("LBL_GroupIdenticalInternalConditions", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Holiday() As String
            Get
                Return ResourceManager.GetString("LBL_Holiday", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_HoursAheadOfGMT() As String
            Get
                Return ResourceManager.GetString("LBL_HoursAheadOfGMT", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Humidistats() As String
            Get
                Return ResourceManager.GetString("LBL_Humidistats", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_IDFConversionWizard() As String
            Get
                Return ResourceManager.GetString("LBL_IDFConversionWizard", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_IDFExportInProgress() As String
            Get
                Return ResourceManager.GetString("LBL_IDFExportInProgress", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_IDFImportInProgress() As String
            Get
                Return ResourceManager.GetString("LBL_IDFImportInProgress", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Import() As String
            Get
                Return ResourceManager.GetString("LBL_Import", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ImportInternalConditions() As String
            Get
                Return ResourceManager.GetString("LBL_ImportInternalConditions", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ImportInternalMass() As String
            Get
                Return ResourceManager.GetString("LBL_ImportInternalMass", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ImportShadingData() As String
            Get
                Return ResourceManager.GetString("LBL_ImportShadingData", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ImportUnusedConstructions() As String
            Get
                Return ResourceManager.GetString("LBL_ImportUnusedConstructions", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Infiltration() As String
            Get
                Return ResourceManager.GetString("LBL_Infiltration", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Latitude() As String
            Get
                Return ResourceManager.GetString("LBL_Latitude", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Lighting() As String
            Get
                Return ResourceManager.GetString("LBL_Lighting", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Longitude() As String
            Get
                Return ResourceManager.GetString("LBL_Longitude", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Monday() As String
            Get
                Return ResourceManager.GetString("LBL_Monday", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_NoDatabaseSelected() As String
            Get
                Return ResourceManager.GetString("LBL_NoDatabaseSelected", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Null() As String
            Get
                Return ResourceManager.GetString("LBL_Null", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Occupancy() As String
            Get
                Return ResourceManager.GetString("LBL_Occupancy", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_OpenTasFileAfterImport() As String
            Get
                Return ResourceManager.GetString("LBL_OpenTasFileAfterImport", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_PlaceholderMaterial() As String
            Get
                Return ResourceManager.GetString("LBL_PlaceholderMaterial", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_PlaceholderPane() As String
            Get
                Return ResourceManager.GetString("LBL_PlaceholderPane", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_PleaseWaitAccessingWeatherData() As String
            Get
                Return ResourceManager.GetString("LBL_PleaseWaitAccessingWeatherData", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_PleaseWaitOpeningDatabase() As String
            Get
                Return ResourceManager.GetString("LBL_PleaseWaitOpeningDatabase", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ReadingConstructionData() As String
            Get
                Return ResourceManager.GetString("LBL_ReadingConstructionData", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ReadingGeometryData() As String
            Get
                Return ResourceManager.GetString("LBL_ReadingGeometryData", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Saturday() As String
            Get
                Return ResourceManager.GetString("LBL_Saturday", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_SelectDestinationFolder() As String
            Get
                Return ResourceManager.GetString("LBL_SelectDestinationFolder", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_SelectEPW() As String
            Get
                Return ResourceManager.GetString("LBL_SelectEPW", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_SelectSourceFileIDF() As String
            Get
                Return ResourceManager.GetString("LBL_SelectSourceFileIDF", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_SelectSourceFileTBD() As String
            Get
                Return ResourceManager.GetString("LBL_SelectSourceFileTBD", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_SelectTasWeatherFile() As String
            Get
                Return ResourceManager.GetString("LBL_SelectTasWeatherFile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_SelectWeatherYear() As String
            Get
                Return ResourceManager.GetString("LBL_SelectWeatherYear", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_SetBEThicknessZero() As String
            Get
                Return ResourceManager.GetString("LBL_SetBEThicknessZero", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_SimpleGlazing() As String
            Get
                Return ResourceManager.GetString("LBL_SimpleGlazing", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_SourceWeatherDatabaseGALDAVIA() As String
            Get
                Return ResourceManager.GetString("LBL_SourceWeatherDatabaseGALDAVIA", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_SpecifyNameForNewIDF() As String
            Get
                Return ResourceManager.GetString("LBL_SpecifyNameForNewIDF", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_SpecifyNameForNewTasFile() As String
            Get
                Return ResourceManager.GetString("LBL_SpecifyNameForNewTasFile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Sunday() As String
            Get
                Return ResourceManager.GetString("LBL_Sunday", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Thermostats() As String
            Get
                Return ResourceManager.GetString("LBL_Thermostats", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Thursday() As String
            Get
                Return ResourceManager.GetString("LBL_Thursday", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_TimeZone() As String
            Get
                Return ResourceManager.GetString("LBL_TimeZone", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_TitleIDFToTBD() As String
            Get
                Return ResourceManager.GetString("LBL_TitleIDFToTBD", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_TitleTBDToIDF() As String
            Get
                Return ResourceManager.GetString("LBL_TitleTBDToIDF", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Tuesday() As String
            Get
                Return ResourceManager.GetString("LBL_Tuesday", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_UniqueZones() As String
            Get
                Return ResourceManager.GetString("LBL_UniqueZones", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Wednesday() As String
            Get
                Return ResourceManager.GetString("LBL_Wednesday", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Weekday() As String
            Get
                Return ResourceManager.GetString("LBL_Weekday", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Zones() As String
            Get
                Return ResourceManager.GetString("LBL_Zones", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_AdviseAttemptReexport() As String
            Get
                Return ResourceManager.GetString("STR_AdviseAttemptReexport", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_AnUnexpectedErrorOccured() As String
            Get
                Return ResourceManager.GetString("STR_AnUnexpectedErrorOccured", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_Assumed0MissingVisReflData() As String
            Get
                Return ResourceManager.GetString("STR_Assumed0MissingVisReflData", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_Assumed0p3MissingSolarRefData() As String
            Get
                Return ResourceManager.GetString("STR_Assumed0p3MissingSolarRefData", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_Assumed0p9MissingEmissData() As String
            Get
                Return ResourceManager.GetString("STR_Assumed0p9MissingEmissData", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_BadlyFormattedShadingData() As String
            Get
                Return ResourceManager.GetString("STR_BadlyFormattedShadingData", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_ConfirmCancelConvertPressNo() As String
            Get
                Return ResourceManager.GetString("STR_ConfirmCancelConvertPressNo", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_ConvCoeffMixedGasManually() As String
            Get
                Return ResourceManager.GetString("STR_ConvCoeffMixedGasManually", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_ConversionCancelledByUser() As String
            Get
                Return ResourceManager.GetString("STR_ConversionCancelledByUser", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_CouldNotAnalyseFrameNonRect() As String
            Get
                Return ResourceManager.GetString("STR_CouldNotAnalyseFrameNonRect", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_CouldNotAnalyseWindowFewer4() As String
            Get
                Return ResourceManager.GetString("STR_CouldNotAnalyseWindowFewer4", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_CouldNotAnalyseWindowMore4() As String
            Get
                Return ResourceManager.GetString("STR_CouldNotAnalyseWindowMore4", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_CouldNotFindVersionNumber() As String
            Get
                Return ResourceManager.GetString("STR_CouldNotFindVersionNumber", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_CSVMustBeUsed() As String
            Get
                Return ResourceManager.GetString("STR_CSVMustBeUsed", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_DestinationFolderDoesNotExist() As String
            Get
                Return ResourceManager.GetString("STR_DestinationFolderDoesNotExist", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_DestinationFolderNotSpecified() As String
            Get
                Return ResourceManager.GetString("STR_DestinationFolderNotSpecified", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_DummyGlassWallsInfo() As String
            Get
                Return ResourceManager.GetString("STR_DummyGlassWallsInfo", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_EditingByHandMayBeResolved() As String
            Get
                Return ResourceManager.GetString("STR_EditingByHandMayBeResolved", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_ErrorCalcAreaComplexPolyNeg() As String
            Get
                Return ResourceManager.GetString("STR_ErrorCalcAreaComplexPolyNeg", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_ErrorReadingFileProbablyFormat() As String
            Get
                Return ResourceManager.GetString("STR_ErrorReadingFileProbablyFormat", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_ExportStage1of4() As String
            Get
                Return ResourceManager.GetString("STR_ExportStage1of4", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_ExportStage2of4() As String
            Get
                Return ResourceManager.GetString("STR_ExportStage2of4", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_ExportStage3of4() As String
            Get
                Return ResourceManager.GetString("STR_ExportStage3of4", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_ExportStage4of4() As String
            Get
                Return ResourceManager.GetString("STR_ExportStage4of4", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_FailedLocateSpecifiedWeatherFile() As String
            Get
                Return ResourceManager.GetString("STR_FailedLocateSpecifiedWeatherFile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_FailedToAnalyseStringEndDay() As String
            Get
                Return ResourceManager.GetString("STR_FailedToAnalyseStringEndDay", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_FailedToFindThermSetpointsZone() As String
            Get
                Return ResourceManager.GetString("STR_FailedToFindThermSetpointsZone", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_FailedToSaveTBDFile() As String
            Get
                Return ResourceManager.GetString("STR_FailedToSaveTBDFile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_FailedWindowReexport() As String
            Get
                Return ResourceManager.GetString("STR_FailedWindowReexport", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_FileConversionCannotContinue() As String
            Get
                Return ResourceManager.GetString("STR_FileConversionCannotContinue", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_FileConversionStopped() As String
            Get
                Return ResourceManager.GetString("STR_FileConversionStopped", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_FileExportCompletedSuccessfully() As String
            Get
                Return ResourceManager.GetString("STR_FileExportCompletedSuccessfully", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_FileImportCompletedSuccessfully() As String
            Get
                Return ResourceManager.GetString("STR_FileImportCompletedSuccessfully", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_FoundAdiabaticGlassWall() As String
            Get
                Return ResourceManager.GetString("STR_FoundAdiabaticGlassWall", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_IDFFileMustBeSpecifiedSource() As String
            Get
                Return ResourceManager.GetString("STR_IDFFileMustBeSpecifiedSource", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_IDFVns10AndAboveNotSpprtd() As String
            Get
                Return ResourceManager.GetString("STR_IDFVns10AndAboveNotSpprtd", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_IfProblemPersistsContactSupport() As String
            Get
                Return ResourceManager.GetString("STR_IfProblemPersistsContactSupport", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_IllegalValueSpecifiedAHT() As String
            Get
                Return ResourceManager.GetString("STR_IllegalValueSpecifiedAHT", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_ImportCancelled() As String
            Get
                Return ResourceManager.GetString("STR_ImportCancelled", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_ImportComplete() As String
            Get
                Return ResourceManager.GetString("STR_ImportComplete", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_IssuesEncounteredSeeLogFile() As String
            Get
                Return ResourceManager.GetString("STR_IssuesEncounteredSeeLogFile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_LatitudeHasNotBeenSpecified() As String
            Get
                Return ResourceManager.GetString("STR_LatitudeHasNotBeenSpecified", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_LatitudeMustBeWithinLimits() As String
            Get
                Return ResourceManager.GetString("STR_LatitudeMustBeWithinLimits", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_LongitudeHasNotBeenSpecified() As String
            Get
                Return ResourceManager.GetString("STR_LongitudeHasNotBeenSpecified", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_LongitudeMustBeWithinLimits() As String
            Get
                Return ResourceManager.GetString("STR_LongitudeMustBeWithinLimits", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_LtFuncsNotIncluded() As String
            Get
                Return ResourceManager.GetString("STR_LtFuncsNotIncluded", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_NameHasNotBeenSpecifiedIDF() As String
            Get
                Return ResourceManager.GetString("STR_NameHasNotBeenSpecifiedIDF", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_NameHasNotBeenSpecifiedTasFile() As String
            Get
                Return ResourceManager.GetString("STR_NameHasNotBeenSpecifiedTasFile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_NoNullInIDF() As String
            Get
                Return ResourceManager.GetString("STR_NoNullInIDF", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_NoSourceIDFFileSpecified() As String
            Get
                Return ResourceManager.GetString("STR_NoSourceIDFFileSpecified", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_NoSourceTBDFileSpecified() As String
            Get
                Return ResourceManager.GetString("STR_NoSourceTBDFileSpecified", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_NoSurfacesFoundInFile() As String
            Get
                Return ResourceManager.GetString("STR_NoSurfacesFoundInFile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_OlderFilesMayBeEvolved() As String
            Get
                Return ResourceManager.GetString("STR_OlderFilesMayBeEvolved", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_OnlyIDFVns6AndAboveAreSpprtd() As String
            Get
                Return ResourceManager.GetString("STR_OnlyIDFVns6AndAboveAreSpprtd", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_PolygonHas2VerticesSameLoc() As String
            Get
                Return ResourceManager.GetString("STR_PolygonHas2VerticesSameLoc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_SeeLogFile() As String
            Get
                Return ResourceManager.GetString("STR_SeeLogFile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_SpecifiedEPWFileDoesNotExist() As String
            Get
                Return ResourceManager.GetString("STR_SpecifiedEPWFileDoesNotExist", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_SpecifiedIDFFileDoesNotExist() As String
            Get
                Return ResourceManager.GetString("STR_SpecifiedIDFFileDoesNotExist", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_SpecifiedShadingCSVDoesNotExist() As String
            Get
                Return ResourceManager.GetString("STR_SpecifiedShadingCSVDoesNotExist", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_SpecifiedTBDFileDoesNotExist() As String
            Get
                Return ResourceManager.GetString("STR_SpecifiedTBDFileDoesNotExist", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_SpecifiedGALDAVIAFileDoesNotExist() As String
            Get
                Return ResourceManager.GetString("STR_SpecifiedGALDAVIAFileDoesNotExist", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_StageExtractingDataFromIDF() As String
            Get
                Return ResourceManager.GetString("STR_StageExtractingDataFromIDF", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_StageMergingData() As String
            Get
                Return ResourceManager.GetString("STR_StageMergingData", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_StageProcessingInputData() As String
            Get
                Return ResourceManager.GetString("STR_StageProcessingInputData", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_StageWritingDataToTas3D() As String
            Get
                Return ResourceManager.GetString("STR_StageWritingDataToTas3D", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_StageWritingDataToTBD() As String
            Get
                Return ResourceManager.GetString("STR_StageWritingDataToTBD", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_Tas3DWillNowOpen() As String
            Get
                Return ResourceManager.GetString("STR_Tas3DWillNowOpen", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_TBDFileMustBeSpecifiedSource() As String
            Get
                Return ResourceManager.GetString("STR_TBDFileMustBeSpecifiedSource", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_TBDStep1of7() As String
            Get
                Return ResourceManager.GetString("STR_TBDStep1of7", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_TBDStep2of7() As String
            Get
                Return ResourceManager.GetString("STR_TBDStep2of7", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_TBDStep3of7() As String
            Get
                Return ResourceManager.GetString("STR_TBDStep3of7", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_TBDStep4of7() As String
            Get
                Return ResourceManager.GetString("STR_TBDStep4of7", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_TBDStep5of7() As String
            Get
                Return ResourceManager.GetString("STR_TBDStep5of7", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_TBDStep6of7() As String
            Get
                Return ResourceManager.GetString("STR_TBDStep6of7", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_TBDStep7of7() As String
            Get
                Return ResourceManager.GetString("STR_TBDStep7of7", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_ThisMayBeFormatMayBeResolved() As String
            Get
                Return ResourceManager.GetString("STR_ThisMayBeFormatMayBeResolved", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_TimeZoneHasNotBeenSpecified() As String
            Get
                Return ResourceManager.GetString("STR_TimeZoneHasNotBeenSpecified", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_TimeZoneMustBeWithinLimits() As String
            Get
                Return ResourceManager.GetString("STR_TimeZoneMustBeWithinLimits", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_TOOLTIP_AddAHT() As String
            Get
                Return ResourceManager.GetString("STR_TOOLTIP_AddAHT", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_TOOLTIP_AHTValue() As String
            Get
                Return ResourceManager.GetString("STR_TOOLTIP_AHTValue", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_TOOLTIP_BREDF() As String
            Get
                Return ResourceManager.GetString("STR_TOOLTIP_BREDF", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_TOOLTIP_ExitProgram() As String
            Get
                Return ResourceManager.GetString("STR_TOOLTIP_ExitProgram", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_TOOLTIP_ImportEPShading1() As String
            Get
                Return ResourceManager.GetString("STR_TOOLTIP_ImportEPShading1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_TOOLTIP_ImportEPShading2() As String
            Get
                Return ResourceManager.GetString("STR_TOOLTIP_ImportEPShading2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_TOOLTIP_InternalThermalMass() As String
            Get
                Return ResourceManager.GetString("STR_TOOLTIP_InternalThermalMass", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_TOOLTIP_LocateDestination() As String
            Get
                Return ResourceManager.GetString("STR_TOOLTIP_LocateDestination", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_TOOLTIP_LocateEPW() As String
            Get
                Return ResourceManager.GetString("STR_TOOLTIP_LocateEPW", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_TOOLTIP_LocateShadingCSV() As String
            Get
                Return ResourceManager.GetString("STR_TOOLTIP_LocateShadingCSV", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_TOOLTIP_LocateSource() As String
            Get
                Return ResourceManager.GetString("STR_TOOLTIP_LocateSource", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_TOOLTIP_LocateGALDAVIA() As String
            Get
                Return ResourceManager.GetString("STR_TOOLTIP_LocateGALDAVIA", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_TOOLTIP_NewFileFolder() As String
            Get
                Return ResourceManager.GetString("STR_TOOLTIP_NewFileFolder", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_TOOLTIP_NewFileName() As String
            Get
                Return ResourceManager.GetString("STR_TOOLTIP_NewFileName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_TOOLTIP_OpenTBDAfterImport() As String
            Get
                Return ResourceManager.GetString("STR_TOOLTIP_OpenTBDAfterImport", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_TOOLTIP_RunProgram() As String
            Get
                Return ResourceManager.GetString("STR_TOOLTIP_RunProgram", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_TOOLTIP_SimilarICs1() As String
            Get
                Return ResourceManager.GetString("STR_TOOLTIP_SimilarICs1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_TOOLTIP_SimilarICs2() As String
            Get
                Return ResourceManager.GetString("STR_TOOLTIP_SimilarICs2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_TOOLTIP_SourcePath() As String
            Get
                Return ResourceManager.GetString("STR_TOOLTIP_SourcePath", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_TOOLTIP_SpecifyManually1() As String
            Get
                Return ResourceManager.GetString("STR_TOOLTIP_SpecifyManually1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_TOOLTIP_SpecifyManually2() As String
            Get
                Return ResourceManager.GetString("STR_TOOLTIP_SpecifyManually2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_TOOLTIP_SwitchMode() As String
            Get
                Return ResourceManager.GetString("STR_TOOLTIP_SwitchMode", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_TOOLTIP_TransferICInfo() As String
            Get
                Return ResourceManager.GetString("STR_TOOLTIP_TransferICInfo", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_TOOLTIP_TransferUnusedConstructions1() As String
            Get
                Return ResourceManager.GetString("STR_TOOLTIP_TransferUnusedConstructions1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_TOOLTIP_TransferUnusedConstructions2() As String
            Get
                Return ResourceManager.GetString("STR_TOOLTIP_TransferUnusedConstructions2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_TOOLTIP_UseEPW() As String
            Get
                Return ResourceManager.GetString("STR_TOOLTIP_UseEPW", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_TOOLTIP_UseGALDAVIA() As String
            Get
                Return ResourceManager.GetString("STR_TOOLTIP_UseGALDAVIA", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_TOOLTIP_ZeroBEThickness() As String
            Get
                Return ResourceManager.GetString("STR_TOOLTIP_ZeroBEThickness", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_UnableToAnalysePolygon() As String
            Get
                Return ResourceManager.GetString("STR_UnableToAnalysePolygon", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_UnableToAnalyseSpecialDays() As String
            Get
                Return ResourceManager.GetString("STR_UnableToAnalyseSpecialDays", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_VolCalcFloorAreaAltRange() As String
            Get
                Return ResourceManager.GetString("STR_VolCalcFloorAreaAltRange", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_VolCalcFloorAreaCeilingHeight() As String
            Get
                Return ResourceManager.GetString("STR_VolCalcFloorAreaCeilingHeight", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_WeatherYearHasNotBeenSpecified() As String
            Get
                Return ResourceManager.GetString("STR_WeatherYearHasNotBeenSpecified", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_WindowGasAssumedAir() As String
            Get
                Return ResourceManager.GetString("STR_WindowGasAssumedAir", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_ZeroThermalMassLayer() As String
            Get
                Return ResourceManager.GetString("STR_ZeroThermalMassLayer", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
