Option Strict On
Option Explicit On

Imports System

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
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("NPOData.Resources", GetType(Resources).Assembly)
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

        Friend ReadOnly Property FMT_BaselineBelowGradeWallSurfaceType() As String
            Get
                Return ResourceManager.GetString("FMT_BaselineBelowGradeWallSurfaceType", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_BaselineFloorSurfaceType() As String
            Get
                Return ResourceManager.GetString("FMT_BaselineFloorSurfaceType", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_BaselineGroundFloorSurfaceType() As String
            Get
                Return ResourceManager.GetString("FMT_BaselineGroundFloorSurfaceType", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_BaselineNonswingDoorSurfaceType() As String
            Get
                Return ResourceManager.GetString("FMT_BaselineNonswingDoorSurfaceType", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_BaselineRoofSurfaceType() As String
            Get
                Return ResourceManager.GetString("FMT_BaselineRoofSurfaceType", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_BaselineSkylightAllSurfaceType() As String
            Get
                Return ResourceManager.GetString("FMT_BaselineSkylightAllSurfaceType", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_BaselineSkylightAllSurfaceType0to2() As String
            Get
                Return ResourceManager.GetString("FMT_BaselineSkylightAllSurfaceType0to2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_BaselineSkylightAllSurfaceType2plus() As String
            Get
                Return ResourceManager.GetString("FMT_BaselineSkylightAllSurfaceType2plus", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_BaselineSkylightAllTypes() As String
            Get
                Return ResourceManager.GetString("FMT_BaselineSkylightAllTypes", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_BaselineSkylightWithCurbGlassSurfaceType() As String
            Get
                Return ResourceManager.GetString("FMT_BaselineSkylightWithCurbGlassSurfaceType", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_BaselineSkylightWithCurbPlasticSurfaceType() As String
            Get
                Return ResourceManager.GetString("FMT_BaselineSkylightWithCurbPlasticSurfaceType", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_BaselineSkylightWithoutCurbAllSurfaceType() As String
            Get
                Return ResourceManager.GetString("FMT_BaselineSkylightWithoutCurbAllSurfaceType", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_BaselineSwingDoorSurfaceType() As String
            Get
                Return ResourceManager.GetString("FMT_BaselineSwingDoorSurfaceType", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_BaselineVerticalGlazingMetalFramingAllOtherSurfaceType() As String
            Get
                Return ResourceManager.GetString("FMT_BaselineVerticalGlazingMetalFramingAllOtherSurfaceType", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_BaselineVerticalGlazingMetalFramingCurtainWallStorefront() As String
            Get
                Return ResourceManager.GetString("FMT_BaselineVerticalGlazingMetalFramingCurtainWallStorefront", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_BaselineVerticalGlazingMetalFramingEntranceDoor() As String
            Get
                Return ResourceManager.GetString("FMT_BaselineVerticalGlazingMetalFramingEntranceDoor", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_BaselineVerticalGlazingNonmetalFramingAllSurfaceType() As String
            Get
                Return ResourceManager.GetString("FMT_BaselineVerticalGlazingNonmetalFramingAllSurfaceType", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_BaselineWallSurfaceType() As String
            Get
                Return ResourceManager.GetString("FMT_BaselineWallSurfaceType", resourceCulture)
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

        Friend ReadOnly Property FMT_BEChangedGUIDandName() As String
            Get
                Return ResourceManager.GetString("FMT_BEChangedGUIDandName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_EnsureTheFollowingFileIsNotOpenOrLockedRetry() As String
            Get
                Return ResourceManager.GetString("FMT_EnsureTheFollowingFileIsNotOpenOrLockedRetry", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_ErrorBadSurfaceAssignment() As String
            Get
                Return ResourceManager.GetString("FMT_ErrorBadSurfaceAssignment", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_ErrorZoneNoSurfaceNoIncorrectBEAssignment() As String
            Get
                Return ResourceManager.GetString("FMT_ErrorZoneNoSurfaceNoIncorrectBEAssignment", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_ZoneNameSurfaceNumBEName() As String
            Get
                Return ResourceManager.GetString("FMT_ZoneNameSurfaceNumBEName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FMT_ZoneNumberZoneNameInZoneGroupNotFound() As String
            Get
                Return ResourceManager.GetString("FMT_ZoneNumberZoneNameInZoneGroupNotFound", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_AdjustingGeometryAndApplyingConstructions() As String
            Get
                Return ResourceManager.GetString("LBL_AdjustingGeometryAndApplyingConstructions", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_AshraeNPOStudio() As String
            Get
                Return ResourceManager.GetString("LBL_AshraeNPOStudio", resourceCulture)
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

        Friend ReadOnly Property LBL_Atrium_Above40ft() As String
            Get
                Return ResourceManager.GetString("LBL_Atrium_Above40ft", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Atrium_First20ft() As String
            Get
                Return ResourceManager.GetString("LBL_Atrium_First20ft", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Atrium_First40ft() As String
            Get
                Return ResourceManager.GetString("LBL_Atrium_First40ft", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Atrium_Second20ft() As String
            Get
                Return ResourceManager.GetString("LBL_Atrium_Second20ft", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_AtriumAdditionalFloors() As String
            Get
                Return ResourceManager.GetString("LBL_AtriumAdditionalFloors", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_AtriumFloors1To3() As String
            Get
                Return ResourceManager.GetString("LBL_AtriumFloors1To3", resourceCulture)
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

        Friend ReadOnly Property LBL_AudienceSeatingAreaConventionCenter() As String
            Get
                Return ResourceManager.GetString("LBL_AudienceSeatingAreaConventionCenter", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_AudienceSeatingAreaExerciseCenter() As String
            Get
                Return ResourceManager.GetString("LBL_AudienceSeatingAreaExerciseCenter", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_AudienceSeatingAreaGymnasium() As String
            Get
                Return ResourceManager.GetString("LBL_AudienceSeatingAreaGymnasium", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_AudienceSeatingAreaMotionPictureTheater() As String
            Get
                Return ResourceManager.GetString("LBL_AudienceSeatingAreaMotionPictureTheater", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_AudienceSeatingAreaPenitentiary() As String
            Get
                Return ResourceManager.GetString("LBL_AudienceSeatingAreaPenitentiary", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_AudienceSeatingAreaPerformingArtsTheater() As String
            Get
                Return ResourceManager.GetString("LBL_AudienceSeatingAreaPerformingArtsTheater", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_AudienceSeatingAreaPerm_Auditorium() As String
            Get
                Return ResourceManager.GetString("LBL_AudienceSeatingAreaPerm_Auditorium", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_AudienceSeatingAreaPerm_MotionPictureTheater() As String
            Get
                Return ResourceManager.GetString("LBL_AudienceSeatingAreaPerm_MotionPictureTheater", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_AudienceSeatingAreaPerm_PerformingArtsTheater() As String
            Get
                Return ResourceManager.GetString("LBL_AudienceSeatingAreaPerm_PerformingArtsTheater", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_AudienceSeatingAreaReligiousBuilding() As String
            Get
                Return ResourceManager.GetString("LBL_AudienceSeatingAreaReligiousBuilding", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_AudienceSeatingAreaSportsArena() As String
            Get
                Return ResourceManager.GetString("LBL_AudienceSeatingAreaSportsArena", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_AudienceSeatingAreaTransportation() As String
            Get
                Return ResourceManager.GetString("LBL_AudienceSeatingAreaTransportation", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Automotive_ServiceRepair() As String
            Get
                Return ResourceManager.GetString("LBL_Automotive_ServiceRepair", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_AutomotiveFacility() As String
            Get
                Return ResourceManager.GetString("LBL_AutomotiveFacility", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_AutomotiveServiceRepair() As String
            Get
                Return ResourceManager.GetString("LBL_AutomotiveServiceRepair", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_BankingActivityArea() As String
            Get
                Return ResourceManager.GetString("LBL_BankingActivityArea", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_BankOffice_BankingActivityArea() As String
            Get
                Return ResourceManager.GetString("LBL_BankOffice_BankingActivityArea", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_BankOfficeBankingActivityArea() As String
            Get
                Return ResourceManager.GetString("LBL_BankOfficeBankingActivityArea", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Baseline() As String
            Get
                Return ResourceManager.GetString("LBL_Baseline", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_BuildingAreaMethod() As String
            Get
                Return ResourceManager.GetString("LBL_BuildingAreaMethod", resourceCulture)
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

        Friend ReadOnly Property LBL_ClassroomLectureTrainingPenitentiary() As String
            Get
                Return ResourceManager.GetString("LBL_ClassroomLectureTrainingPenitentiary", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ClimateZone0A() As String
            Get
                Return ResourceManager.GetString("LBL_ClimateZone0A", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ClimateZone0B() As String
            Get
                Return ResourceManager.GetString("LBL_ClimateZone0B", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ClimateZone1A() As String
            Get
                Return ResourceManager.GetString("LBL_ClimateZone1A", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ClimateZone1B() As String
            Get
                Return ResourceManager.GetString("LBL_ClimateZone1B", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ClimateZone2A() As String
            Get
                Return ResourceManager.GetString("LBL_ClimateZone2A", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ClimateZone2B() As String
            Get
                Return ResourceManager.GetString("LBL_ClimateZone2B", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ClimateZone3A() As String
            Get
                Return ResourceManager.GetString("LBL_ClimateZone3A", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ClimateZone3B() As String
            Get
                Return ResourceManager.GetString("LBL_ClimateZone3B", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ClimateZone3C() As String
            Get
                Return ResourceManager.GetString("LBL_ClimateZone3C", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ClimateZone4A() As String
            Get
                Return ResourceManager.GetString("LBL_ClimateZone4A", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ClimateZone4B() As String
            Get
                Return ResourceManager.GetString("LBL_ClimateZone4B", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ClimateZone4C() As String
            Get
                Return ResourceManager.GetString("LBL_ClimateZone4C", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ClimateZone5A() As String
            Get
                Return ResourceManager.GetString("LBL_ClimateZone5A", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ClimateZone5B() As String
            Get
                Return ResourceManager.GetString("LBL_ClimateZone5B", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ClimateZone5C() As String
            Get
                Return ResourceManager.GetString("LBL_ClimateZone5C", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ClimateZone6A() As String
            Get
                Return ResourceManager.GetString("LBL_ClimateZone6A", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ClimateZone6B() As String
            Get
                Return ResourceManager.GetString("LBL_ClimateZone6B", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ClimateZone7A() As String
            Get
                Return ResourceManager.GetString("LBL_ClimateZone7A", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ClimateZone7B() As String
            Get
                Return ResourceManager.GetString("LBL_ClimateZone7B", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ClimateZone8() As String
            Get
                Return ResourceManager.GetString("LBL_ClimateZone8", resourceCulture)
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

        Friend ReadOnly Property LBL_Conditioned() As String
            Get
                Return ResourceManager.GetString("LBL_Conditioned", resourceCulture)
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

        Friend ReadOnly Property LBL_ConventionCenter() As String
            Get
                Return ResourceManager.GetString("LBL_ConventionCenter", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ConventionCenter_AudienceSeating() As String
            Get
                Return ResourceManager.GetString("LBL_ConventionCenter_AudienceSeating", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ConventionCenter_ExhibitSpace() As String
            Get
                Return ResourceManager.GetString("LBL_ConventionCenter_ExhibitSpace", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ConventionCenterExhibitSpace() As String
            Get
                Return ResourceManager.GetString("LBL_ConventionCenterExhibitSpace", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_CopyPrintRoom() As String
            Get
                Return ResourceManager.GetString("LBL_CopyPrintRoom", resourceCulture)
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

        Friend ReadOnly Property LBL_CorridorTransitionHospital() As String
            Get
                Return ResourceManager.GetString("LBL_CorridorTransitionHospital", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_CorridorTransitionManufacturing() As String
            Get
                Return ResourceManager.GetString("LBL_CorridorTransitionManufacturing", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_CouldNotAccessSourceTBDFile() As String
            Get
                Return ResourceManager.GetString("LBL_CouldNotAccessSourceTBDFile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Courthouse() As String
            Get
                Return ResourceManager.GetString("LBL_Courthouse", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_CourthousePoliceStationPenitentiary() As String
            Get
                Return ResourceManager.GetString("LBL_CourthousePoliceStationPenitentiary", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_CourthousePoliceStationPenitentiary_ConfinementCells() As String
            Get
                Return ResourceManager.GetString("LBL_CourthousePoliceStationPenitentiary_ConfinementCells", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_CourthousePoliceStationPenitentiary_Courtroom() As String
            Get
                Return ResourceManager.GetString("LBL_CourthousePoliceStationPenitentiary_Courtroom", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_CourthousePoliceStationPenitentiary_JudgesChambers() As String
            Get
                Return ResourceManager.GetString("LBL_CourthousePoliceStationPenitentiary_JudgesChambers", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_CourthousePoliceStationPenitentiary_PenitentiaryAudienceSeating() As String
            Get
                Return ResourceManager.GetString("LBL_CourthousePoliceStationPenitentiary_PenitentiaryAudienceSeating", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_CourthousePoliceStationPenitentiary_PenitentiaryClassroom() As String
            Get
                Return ResourceManager.GetString("LBL_CourthousePoliceStationPenitentiary_PenitentiaryClassroom", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_CourthousePoliceStationPenitentiary_PenitentiaryDining() As String
            Get
                Return ResourceManager.GetString("LBL_CourthousePoliceStationPenitentiary_PenitentiaryDining", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_CourthousePoliceStationPenitentiaryConfinementCells() As String
            Get
                Return ResourceManager.GetString("LBL_CourthousePoliceStationPenitentiaryConfinementCells", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_CourthousePoliceStationPenitentiaryCourtroom() As String
            Get
                Return ResourceManager.GetString("LBL_CourthousePoliceStationPenitentiaryCourtroom", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_CourthousePoliceStationPenitentiaryJudgesChambers() As String
            Get
                Return ResourceManager.GetString("LBL_CourthousePoliceStationPenitentiaryJudgesChambers", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Courtroom() As String
            Get
                Return ResourceManager.GetString("LBL_Courtroom", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Creating0degBuildingFile() As String
            Get
                Return ResourceManager.GetString("LBL_Creating0degBuildingFile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Creating180degBuildingFile() As String
            Get
                Return ResourceManager.GetString("LBL_Creating180degBuildingFile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Creating270degBuildingFile() As String
            Get
                Return ResourceManager.GetString("LBL_Creating270degBuildingFile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Creating90degBuildingFile() As String
            Get
                Return ResourceManager.GetString("LBL_Creating90degBuildingFile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_DashUnassignedDash() As String
            Get
                Return ResourceManager.GetString("LBL_DashUnassignedDash", resourceCulture)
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

        Friend ReadOnly Property LBL_DiningAreaBarLoungeLeisure() As String
            Get
                Return ResourceManager.GetString("LBL_DiningAreaBarLoungeLeisure", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_DiningAreaFamily() As String
            Get
                Return ResourceManager.GetString("LBL_DiningAreaFamily", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_DiningAreaHotel() As String
            Get
                Return ResourceManager.GetString("LBL_DiningAreaHotel", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_DiningAreaMotel() As String
            Get
                Return ResourceManager.GetString("LBL_DiningAreaMotel", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_DiningAreaPenitentiary() As String
            Get
                Return ResourceManager.GetString("LBL_DiningAreaPenitentiary", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_DiningBarLoungeLeisure() As String
            Get
                Return ResourceManager.GetString("LBL_DiningBarLoungeLeisure", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_DiningCafeteriaFastFood() As String
            Get
                Return ResourceManager.GetString("LBL_DiningCafeteriaFastFood", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_DiningFamily() As String
            Get
                Return ResourceManager.GetString("LBL_DiningFamily", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Dormitory() As String
            Get
                Return ResourceManager.GetString("LBL_Dormitory", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Dormitory_LivingQuarters() As String
            Get
                Return ResourceManager.GetString("LBL_Dormitory_LivingQuarters", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_DormitoryLivingQuarters() As String
            Get
                Return ResourceManager.GetString("LBL_DormitoryLivingQuarters", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_DressingFittingRoomPerformingArtsTheater() As String
            Get
                Return ResourceManager.GetString("LBL_DressingFittingRoomPerformingArtsTheater", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_DressingLockerFittingRoom() As String
            Get
                Return ResourceManager.GetString("LBL_DressingLockerFittingRoom", resourceCulture)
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

        Friend ReadOnly Property LBL_ExerciseCenter() As String
            Get
                Return ResourceManager.GetString("LBL_ExerciseCenter", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ExtNonRes() As String
            Get
                Return ResourceManager.GetString("LBL_ExtNonRes", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ExtRes() As String
            Get
                Return ResourceManager.GetString("LBL_ExtRes", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_FacilityVisuallyImpaired_Chapel() As String
            Get
                Return ResourceManager.GetString("LBL_FacilityVisuallyImpaired_Chapel", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_FacilityVisuallyImpaired_RecreationRoom() As String
            Get
                Return ResourceManager.GetString("LBL_FacilityVisuallyImpaired_RecreationRoom", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_FireStation() As String
            Get
                Return ResourceManager.GetString("LBL_FireStation", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_FireStation_EngineRoom() As String
            Get
                Return ResourceManager.GetString("LBL_FireStation_EngineRoom", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_FireStation_SleepingQuarters() As String
            Get
                Return ResourceManager.GetString("LBL_FireStation_SleepingQuarters", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_FireStationEngineRoom() As String
            Get
                Return ResourceManager.GetString("LBL_FireStationEngineRoom", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_FireStationSleepingQuarters() As String
            Get
                Return ResourceManager.GetString("LBL_FireStationSleepingQuarters", resourceCulture)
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

        Friend ReadOnly Property LBL_FoodPreparation() As String
            Get
                Return ResourceManager.GetString("LBL_FoodPreparation", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_FoodPreparationArea() As String
            Get
                Return ResourceManager.GetString("LBL_FoodPreparationArea", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_GeneralBuildingAreaType() As String
            Get
                Return ResourceManager.GetString("LBL_GeneralBuildingAreaType", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_GroceryStore() As String
            Get
                Return ResourceManager.GetString("LBL_GroceryStore", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_GuestRoom() As String
            Get
                Return ResourceManager.GetString("LBL_GuestRoom", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Gymnasium() As String
            Get
                Return ResourceManager.GetString("LBL_Gymnasium", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_GymnasiumExerciseCenterExerciseArea() As String
            Get
                Return ResourceManager.GetString("LBL_GymnasiumExerciseCenterExerciseArea", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_GymnasiumExerciseCenterPlayingArea() As String
            Get
                Return ResourceManager.GetString("LBL_GymnasiumExerciseCenterPlayingArea", resourceCulture)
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

        Friend ReadOnly Property LBL_GymnasiumFitnessCenter_FitnessArea() As String
            Get
                Return ResourceManager.GetString("LBL_GymnasiumFitnessCenter_FitnessArea", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_GymnasiumFitnessCenter_GymnasiumAudienceSeating() As String
            Get
                Return ResourceManager.GetString("LBL_GymnasiumFitnessCenter_GymnasiumAudienceSeating", resourceCulture)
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

        Friend ReadOnly Property LBL_HealthcareClinic() As String
            Get
                Return ResourceManager.GetString("LBL_HealthcareClinic", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_HealthcareOutpatient() As String
            Get
                Return ResourceManager.GetString("LBL_HealthcareOutpatient", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Hospital() As String
            Get
                Return ResourceManager.GetString("LBL_Hospital", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Hospital_CorridorTransition() As String
            Get
                Return ResourceManager.GetString("LBL_Hospital_CorridorTransition", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Hospital_Emergency() As String
            Get
                Return ResourceManager.GetString("LBL_Hospital_Emergency", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Hospital_ExamTreatment() As String
            Get
                Return ResourceManager.GetString("LBL_Hospital_ExamTreatment", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Hospital_LaundryWashing() As String
            Get
                Return ResourceManager.GetString("LBL_Hospital_LaundryWashing", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Hospital_LoungeRecreation() As String
            Get
                Return ResourceManager.GetString("LBL_Hospital_LoungeRecreation", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Hospital_MedicalSupply() As String
            Get
                Return ResourceManager.GetString("LBL_Hospital_MedicalSupply", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Hospital_Nursery() As String
            Get
                Return ResourceManager.GetString("LBL_Hospital_Nursery", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Hospital_NursesStation() As String
            Get
                Return ResourceManager.GetString("LBL_Hospital_NursesStation", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Hospital_OperatingRoom() As String
            Get
                Return ResourceManager.GetString("LBL_Hospital_OperatingRoom", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Hospital_PatientRoom() As String
            Get
                Return ResourceManager.GetString("LBL_Hospital_PatientRoom", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Hospital_Pharmacy() As String
            Get
                Return ResourceManager.GetString("LBL_Hospital_Pharmacy", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Hospital_PhysicalTherapy() As String
            Get
                Return ResourceManager.GetString("LBL_Hospital_PhysicalTherapy", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Hospital_RadiologyImaging() As String
            Get
                Return ResourceManager.GetString("LBL_Hospital_RadiologyImaging", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Hospital_Recovery() As String
            Get
                Return ResourceManager.GetString("LBL_Hospital_Recovery", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_HospitalEmergency() As String
            Get
                Return ResourceManager.GetString("LBL_HospitalEmergency", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_HospitalExamTreatment() As String
            Get
                Return ResourceManager.GetString("LBL_HospitalExamTreatment", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_HospitalLaundryWashing() As String
            Get
                Return ResourceManager.GetString("LBL_HospitalLaundryWashing", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_HospitalMedicalSupply() As String
            Get
                Return ResourceManager.GetString("LBL_HospitalMedicalSupply", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_HospitalNursery() As String
            Get
                Return ResourceManager.GetString("LBL_HospitalNursery", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_HospitalNursesStation() As String
            Get
                Return ResourceManager.GetString("LBL_HospitalNursesStation", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_HospitalOperatingRoom() As String
            Get
                Return ResourceManager.GetString("LBL_HospitalOperatingRoom", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_HospitalPatientRoom() As String
            Get
                Return ResourceManager.GetString("LBL_HospitalPatientRoom", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_HospitalPharmacy() As String
            Get
                Return ResourceManager.GetString("LBL_HospitalPharmacy", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_HospitalPhysicalTherapy() As String
            Get
                Return ResourceManager.GetString("LBL_HospitalPhysicalTherapy", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_HospitalRadiology() As String
            Get
                Return ResourceManager.GetString("LBL_HospitalRadiology", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_HospitalRecovery() As String
            Get
                Return ResourceManager.GetString("LBL_HospitalRecovery", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Hotel() As String
            Get
                Return ResourceManager.GetString("LBL_Hotel", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_HotelHighwayLodging() As String
            Get
                Return ResourceManager.GetString("LBL_HotelHighwayLodging", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_HotelHighwayLodging_HighwayLodgingDining() As String
            Get
                Return ResourceManager.GetString("LBL_HotelHighwayLodging_HighwayLodgingDining", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_HotelHighwayLodging_HighwayLodgingGuestRooms() As String
            Get
                Return ResourceManager.GetString("LBL_HotelHighwayLodging_HighwayLodgingGuestRooms", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_HotelHighwayLodging_HotelDining() As String
            Get
                Return ResourceManager.GetString("LBL_HotelHighwayLodging_HotelDining", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_HotelHighwayLodging_HotelGuestRooms() As String
            Get
                Return ResourceManager.GetString("LBL_HotelHighwayLodging_HotelGuestRooms", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_HotelHighwayLodging_HotelLobby() As String
            Get
                Return ResourceManager.GetString("LBL_HotelHighwayLodging_HotelLobby", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_HotelMotelGreaterThan75Rooms() As String
            Get
                Return ResourceManager.GetString("LBL_HotelMotelGreaterThan75Rooms", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_HotelMotelGuestRooms() As String
            Get
                Return ResourceManager.GetString("LBL_HotelMotelGuestRooms", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_HotelMotelLessThanOrEqualTo75Rooms() As String
            Get
                Return ResourceManager.GetString("LBL_HotelMotelLessThanOrEqualTo75Rooms", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ImportingBuildingElements() As String
            Get
                Return ResourceManager.GetString("LBL_ImportingBuildingElements", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ImportingZonegroups() As String
            Get
                Return ResourceManager.GetString("LBL_ImportingZonegroups", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ImportingZoneGroupsDotDotDot() As String
            Get
                Return ResourceManager.GetString("LBL_ImportingZoneGroupsDotDotDot", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ImportingZones() As String
            Get
                Return ResourceManager.GetString("LBL_ImportingZones", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ImportingZonesDotDotDot() As String
            Get
                Return ResourceManager.GetString("LBL_ImportingZonesDotDotDot", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Internal() As String
            Get
                Return ResourceManager.GetString("LBL_Internal", resourceCulture)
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

        Friend ReadOnly Property LBL_Laboratory_MedicalIndustrialResearch() As String
            Get
                Return ResourceManager.GetString("LBL_Laboratory_MedicalIndustrialResearch", resourceCulture)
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

        Friend ReadOnly Property LBL_Library_CardFileCataloging() As String
            Get
                Return ResourceManager.GetString("LBL_Library_CardFileCataloging", resourceCulture)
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

        Friend ReadOnly Property LBL_LibraryCardFileAndCataloging() As String
            Get
                Return ResourceManager.GetString("LBL_LibraryCardFileAndCataloging", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_LibraryReadingArea() As String
            Get
                Return ResourceManager.GetString("LBL_LibraryReadingArea", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_LibraryStacks() As String
            Get
                Return ResourceManager.GetString("LBL_LibraryStacks", resourceCulture)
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

        Friend ReadOnly Property LBL_LobbyHotel() As String
            Get
                Return ResourceManager.GetString("LBL_LobbyHotel", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_LobbyMotionPictureTheater() As String
            Get
                Return ResourceManager.GetString("LBL_LobbyMotionPictureTheater", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_LobbyPerformingArtsTheater() As String
            Get
                Return ResourceManager.GetString("LBL_LobbyPerformingArtsTheater", resourceCulture)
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

        Friend ReadOnly Property LBL_LoungeRecreationHospital() As String
            Get
                Return ResourceManager.GetString("LBL_LoungeRecreationHospital", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Manufacturing_CorridorTransition() As String
            Get
                Return ResourceManager.GetString("LBL_Manufacturing_CorridorTransition", resourceCulture)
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

        Friend ReadOnly Property LBL_ManufacturingControlRoom() As String
            Get
                Return ResourceManager.GetString("LBL_ManufacturingControlRoom", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ManufacturingDetailedManufacturing() As String
            Get
                Return ResourceManager.GetString("LBL_ManufacturingDetailedManufacturing", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ManufacturingEquipmentRoom() As String
            Get
                Return ResourceManager.GetString("LBL_ManufacturingEquipmentRoom", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ManufacturingFacility() As String
            Get
                Return ResourceManager.GetString("LBL_ManufacturingFacility", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ManufacturingHighBay() As String
            Get
                Return ResourceManager.GetString("LBL_ManufacturingHighBay", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ManufacturingLowBay() As String
            Get
                Return ResourceManager.GetString("LBL_ManufacturingLowBay", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Motel() As String
            Get
                Return ResourceManager.GetString("LBL_Motel", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_MotionPictureTheater() As String
            Get
                Return ResourceManager.GetString("LBL_MotionPictureTheater", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Multifamily() As String
            Get
                Return ResourceManager.GetString("LBL_Multifamily", resourceCulture)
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

        Friend ReadOnly Property LBL_MuseumGeneralExhibition() As String
            Get
                Return ResourceManager.GetString("LBL_MuseumGeneralExhibition", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_MuseumRestoration() As String
            Get
                Return ResourceManager.GetString("LBL_MuseumRestoration", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_NonResidential() As String
            Get
                Return ResourceManager.GetString("LBL_NonResidential", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Null() As String
            Get
                Return ResourceManager.GetString("LBL_Null", resourceCulture)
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

        Friend ReadOnly Property LBL_Office_EnclosedGreaterThan250ft2() As String
            Get
                Return ResourceManager.GetString("LBL_Office_EnclosedGreaterThan250ft2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Office_EnclosedLessThanEqual250ft2() As String
            Get
                Return ResourceManager.GetString("LBL_Office_EnclosedLessThanEqual250ft2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Office_OpenPlan() As String
            Get
                Return ResourceManager.GetString("LBL_Office_OpenPlan", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Office_OpenPlan_WorkstationOccupancySensor() As String
            Get
                Return ResourceManager.GetString("LBL_Office_OpenPlan_WorkstationOccupancySensor", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Office5000To50000Sqft() As String
            Get
                Return ResourceManager.GetString("LBL_Office5000To50000Sqft", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_OfficeEnclosed() As String
            Get
                Return ResourceManager.GetString("LBL_OfficeEnclosed", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_OfficeGreaterThan50000Sqft() As String
            Get
                Return ResourceManager.GetString("LBL_OfficeGreaterThan50000Sqft", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_OfficeLessThanOrEqualTo5000Sqft() As String
            Get
                Return ResourceManager.GetString("LBL_OfficeLessThanOrEqualTo5000Sqft", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_OfficeOpenPlan() As String
            Get
                Return ResourceManager.GetString("LBL_OfficeOpenPlan", resourceCulture)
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

        Friend ReadOnly Property LBL_OpeningBuildingDesignerFile() As String
            Get
                Return ResourceManager.GetString("LBL_OpeningBuildingDesignerFile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_OpeningSourceTBD() As String
            Get
                Return ResourceManager.GetString("LBL_OpeningSourceTBD", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ParkingAreaInterior() As String
            Get
                Return ResourceManager.GetString("LBL_ParkingAreaInterior", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ParkingGarage() As String
            Get
                Return ResourceManager.GetString("LBL_ParkingGarage", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ParkingGarage_GarageArea() As String
            Get
                Return ResourceManager.GetString("LBL_ParkingGarage_GarageArea", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ParkingGarageGarageArea() As String
            Get
                Return ResourceManager.GetString("LBL_ParkingGarageGarageArea", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Penitentiary() As String
            Get
                Return ResourceManager.GetString("LBL_Penitentiary", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_PerformingArtsTheater() As String
            Get
                Return ResourceManager.GetString("LBL_PerformingArtsTheater", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_PharmacyArea() As String
            Get
                Return ResourceManager.GetString("LBL_PharmacyArea", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_PoliceFireStation() As String
            Get
                Return ResourceManager.GetString("LBL_PoliceFireStation", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_PoliceStation() As String
            Get
                Return ResourceManager.GetString("LBL_PoliceStation", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_PostOffice() As String
            Get
                Return ResourceManager.GetString("LBL_PostOffice", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_PostOffice_SortingArea() As String
            Get
                Return ResourceManager.GetString("LBL_PostOffice_SortingArea", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_PostOfficeSortingArea() As String
            Get
                Return ResourceManager.GetString("LBL_PostOfficeSortingArea", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ReexportingGeometryFrom3DFile() As String
            Get
                Return ResourceManager.GetString("LBL_ReexportingGeometryFrom3DFile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_RegYear2007() As String
            Get
                Return ResourceManager.GetString("LBL_RegYear2007", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_RegYear2010() As String
            Get
                Return ResourceManager.GetString("LBL_RegYear2010", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_RegYear2013() As String
            Get
                Return ResourceManager.GetString("LBL_RegYear2013", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_RegYear2016() As String
            Get
                Return ResourceManager.GetString("LBL_RegYear2016", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ReligiousBuilding() As String
            Get
                Return ResourceManager.GetString("LBL_ReligiousBuilding", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ReligiousBuildingFellowshipHall() As String
            Get
                Return ResourceManager.GetString("LBL_ReligiousBuildingFellowshipHall", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ReligiousBuildings_AudienceSeating() As String
            Get
                Return ResourceManager.GetString("LBL_ReligiousBuildings_AudienceSeating", resourceCulture)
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

        Friend ReadOnly Property LBL_ReligiousBuildingWorshipPulpitChoir() As String
            Get
                Return ResourceManager.GetString("LBL_ReligiousBuildingWorshipPulpitChoir", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Residential() As String
            Get
                Return ResourceManager.GetString("LBL_Residential", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_RestaurantFullService() As String
            Get
                Return ResourceManager.GetString("LBL_RestaurantFullService", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_RestaurantQuickService() As String
            Get
                Return ResourceManager.GetString("LBL_RestaurantQuickService", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Restroom() As String
            Get
                Return ResourceManager.GetString("LBL_Restroom", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Restrooms() As String
            Get
                Return ResourceManager.GetString("LBL_Restrooms", resourceCulture)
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

        Friend ReadOnly Property LBL_Retail_SalesArea() As String
            Get
                Return ResourceManager.GetString("LBL_Retail_SalesArea", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_RetailMallConcourse() As String
            Get
                Return ResourceManager.GetString("LBL_RetailMallConcourse", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_RetailSalesArea() As String
            Get
                Return ResourceManager.GetString("LBL_RetailSalesArea", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_RetailStandAlone() As String
            Get
                Return ResourceManager.GetString("LBL_RetailStandAlone", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_RetailStripMall() As String
            Get
                Return ResourceManager.GetString("LBL_RetailStripMall", resourceCulture)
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

        Friend ReadOnly Property LBL_SalesArea() As String
            Get
                Return ResourceManager.GetString("LBL_SalesArea", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Saving() As String
            Get
                Return ResourceManager.GetString("LBL_Saving", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_SchoolPrimary() As String
            Get
                Return ResourceManager.GetString("LBL_SchoolPrimary", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_SchoolSecondaryUniversity() As String
            Get
                Return ResourceManager.GetString("LBL_SchoolSecondaryUniversity", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_SchoolUniversity() As String
            Get
                Return ResourceManager.GetString("LBL_SchoolUniversity", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_SeatingAreaGeneral() As String
            Get
                Return ResourceManager.GetString("LBL_SeatingAreaGeneral", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_SemiExt() As String
            Get
                Return ResourceManager.GetString("LBL_SemiExt", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_SemiHeated() As String
            Get
                Return ResourceManager.GetString("LBL_SemiHeated", resourceCulture)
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

        Friend ReadOnly Property LBL_SportsArena() As String
            Get
                Return ResourceManager.GetString("LBL_SportsArena", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_SportsArena_AudienceSeating() As String
            Get
                Return ResourceManager.GetString("LBL_SportsArena_AudienceSeating", resourceCulture)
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

        Friend ReadOnly Property LBL_SportsArena_RingSportsArena() As String
            Get
                Return ResourceManager.GetString("LBL_SportsArena_RingSportsArena", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_SportsArenaCourtSports() As String
            Get
                Return ResourceManager.GetString("LBL_SportsArenaCourtSports", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_SportsArenaIndoorPlayingField() As String
            Get
                Return ResourceManager.GetString("LBL_SportsArenaIndoorPlayingField", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_SportsArenaRingSports() As String
            Get
                Return ResourceManager.GetString("LBL_SportsArenaRingSports", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_StairsActive() As String
            Get
                Return ResourceManager.GetString("LBL_StairsActive", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Stairway() As String
            Get
                Return ResourceManager.GetString("LBL_Stairway", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Stairwell() As String
            Get
                Return ResourceManager.GetString("LBL_Stairwell", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Storage() As String
            Get
                Return ResourceManager.GetString("LBL_Storage", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_StorageActive() As String
            Get
                Return ResourceManager.GetString("LBL_StorageActive", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_StorageActiveHospital() As String
            Get
                Return ResourceManager.GetString("LBL_StorageActiveHospital", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_StorageInactive() As String
            Get
                Return ResourceManager.GetString("LBL_StorageInactive", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_StorageInactiveMuseum() As String
            Get
                Return ResourceManager.GetString("LBL_StorageInactiveMuseum", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_StorageRoom() As String
            Get
                Return ResourceManager.GetString("LBL_StorageRoom", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_StorageRoom_AllOther() As String
            Get
                Return ResourceManager.GetString("LBL_StorageRoom_AllOther", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_StorageRoom_GreaterThanEqual50ft2() As String
            Get
                Return ResourceManager.GetString("LBL_StorageRoom_GreaterThanEqual50ft2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_StorageRoom_GreaterThanEqual50ft2AndLessThanEqual1000ft2() As String
            Get
                Return ResourceManager.GetString("LBL_StorageRoom_GreaterThanEqual50ft2AndLessThanEqual1000ft2", resourceCulture)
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

        Friend ReadOnly Property LBL_TBDBE_CURTAINWALL() As String
            Get
                Return ResourceManager.GetString("LBL_TBDBE_CURTAINWALL", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_TBDBE_DOOR() As String
            Get
                Return ResourceManager.GetString("LBL_TBDBE_DOOR", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_TBDBE_EXPOSEDFLOOR() As String
            Get
                Return ResourceManager.GetString("LBL_TBDBE_EXPOSEDFLOOR", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_TBDBE_EXTERNALWALL() As String
            Get
                Return ResourceManager.GetString("LBL_TBDBE_EXTERNALWALL", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_TBDBE_FRAME() As String
            Get
                Return ResourceManager.GetString("LBL_TBDBE_FRAME", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_TBDBE_GLAZING() As String
            Get
                Return ResourceManager.GetString("LBL_TBDBE_GLAZING", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_TBDBE_INTERNALCEILING() As String
            Get
                Return ResourceManager.GetString("LBL_TBDBE_INTERNALCEILING", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_TBDBE_INTERNALFLOOR() As String
            Get
                Return ResourceManager.GetString("LBL_TBDBE_INTERNALFLOOR", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_TBDBE_INTERNALWALL() As String
            Get
                Return ResourceManager.GetString("LBL_TBDBE_INTERNALWALL", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_TBDBE_NOBETYPE() As String
            Get
                Return ResourceManager.GetString("LBL_TBDBE_NOBETYPE", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_TBDBE_NULL() As String
            Get
                Return ResourceManager.GetString("LBL_TBDBE_NULL", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_TBDBE_RAISEDFLOOR() As String
            Get
                Return ResourceManager.GetString("LBL_TBDBE_RAISEDFLOOR", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_TBDBE_ROOF() As String
            Get
                Return ResourceManager.GetString("LBL_TBDBE_ROOF", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_TBDBE_ROOFLIGHT() As String
            Get
                Return ResourceManager.GetString("LBL_TBDBE_ROOFLIGHT", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_TBDBE_SHADE() As String
            Get
                Return ResourceManager.GetString("LBL_TBDBE_SHADE", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_TBDBE_SLABONGRADE() As String
            Get
                Return ResourceManager.GetString("LBL_TBDBE_SLABONGRADE", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_TBDBE_SOLARPVPANEL() As String
            Get
                Return ResourceManager.GetString("LBL_TBDBE_SOLARPVPANEL", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_TBDBE_UNDERGROUNDCEILING() As String
            Get
                Return ResourceManager.GetString("LBL_TBDBE_UNDERGROUNDCEILING", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_TBDBE_UNDERGROUNDSLAB() As String
            Get
                Return ResourceManager.GetString("LBL_TBDBE_UNDERGROUNDSLAB", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_TBDBE_UNDERGROUNDWALL() As String
            Get
                Return ResourceManager.GetString("LBL_TBDBE_UNDERGROUNDWALL", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_TBDBE_VEHICLEDOOR() As String
            Get
                Return ResourceManager.GetString("LBL_TBDBE_VEHICLEDOOR", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_TownHall() As String
            Get
                Return ResourceManager.GetString("LBL_TownHall", resourceCulture)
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

        Friend ReadOnly Property LBL_Transportation_AirTrainBusBaggageArea() As String
            Get
                Return ResourceManager.GetString("LBL_Transportation_AirTrainBusBaggageArea", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Transportation_AudienceSeating() As String
            Get
                Return ResourceManager.GetString("LBL_Transportation_AudienceSeating", resourceCulture)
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

        Friend ReadOnly Property LBL_TransportationAirportConcourse() As String
            Get
                Return ResourceManager.GetString("LBL_TransportationAirportConcourse", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_TransportationAirTrainBusBaggageArea() As String
            Get
                Return ResourceManager.GetString("LBL_TransportationAirTrainBusBaggageArea", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_TransportationTerminalTicketCounter() As String
            Get
                Return ResourceManager.GetString("LBL_TransportationTerminalTicketCounter", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Unassigned() As String
            Get
                Return ResourceManager.GetString("LBL_Unassigned", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Unconditioned() As String
            Get
                Return ResourceManager.GetString("LBL_Unconditioned", resourceCulture)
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

        Friend ReadOnly Property LBL_Ventilated() As String
            Get
                Return ResourceManager.GetString("LBL_Ventilated", resourceCulture)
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

        Friend ReadOnly Property LBL_Warehouse_FineMaterialStorage() As String
            Get
                Return ResourceManager.GetString("LBL_Warehouse_FineMaterialStorage", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_Warehouse_MediumBulkyMaterialStorage() As String
            Get
                Return ResourceManager.GetString("LBL_Warehouse_MediumBulkyMaterialStorage", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_WarehouseFineMaterialStorage() As String
            Get
                Return ResourceManager.GetString("LBL_WarehouseFineMaterialStorage", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_WarehouseMediumBulkyMaterialStorage() As String
            Get
                Return ResourceManager.GetString("LBL_WarehouseMediumBulkyMaterialStorage", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_WarehouseNonRefrigerated() As String
            Get
                Return ResourceManager.GetString("LBL_WarehouseNonRefrigerated", resourceCulture)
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

        Friend ReadOnly Property LBL_Workshop() As String
            Get
                Return ResourceManager.GetString("LBL_Workshop", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LBL_ZoneInGroupNotFoundInBuilding() As String
            Get
                Return ResourceManager.GetString("LBL_ZoneInGroupNotFoundInBuilding", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_3DBENotInTBDError() As String
            Get
                Return ResourceManager.GetString("STR_3DBENotInTBDError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_3DZonesNotInTBDError() As String
            Get
                Return ResourceManager.GetString("STR_3DZonesNotInTBDError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_AttemptingRotationWithout3DModel() As String
            Get
                Return ResourceManager.GetString("STR_AttemptingRotationWithout3DModel", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_ConstructionsMissingFromSomeBEs() As String
            Get
                Return ResourceManager.GetString("STR_ConstructionsMissingFromSomeBEs", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_CouldNotAccessSourceTBDFile() As String
            Get
                Return ResourceManager.GetString("STR_CouldNotAccessSourceTBDFile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_ErrorExternalSurfaceBuildingElementTypeUnset() As String
            Get
                Return ResourceManager.GetString("STR_ErrorExternalSurfaceBuildingElementTypeUnset", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property STR_UnableToOpenTCDKeepWaiting() As String
            Get
                Return ResourceManager.GetString("STR_UnableToOpenTCDKeepWaiting", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
