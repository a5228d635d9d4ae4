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
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("DesignDayWizard.Resources", GetType(Resources).Assembly)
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
            Set(value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property arrow_nsew() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("arrow_nsew", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ASHRAEDesignCondition_AnnualCoolingDrybulb() As String
            Get
                Return ResourceManager.GetString("ASHRAEDesignCondition_AnnualCoolingDrybulb", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ASHRAEDesignCondition_AnnualCoolingWetbulb() As String
            Get
                Return ResourceManager.GetString("ASHRAEDesignCondition_AnnualCoolingWetbulb", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ASHRAEDesignCondition_AnnualHeatingDrybulb() As String
            Get
                Return ResourceManager.GetString("ASHRAEDesignCondition_AnnualHeatingDrybulb", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ASHRAEDesignCondition_Apr() As String
            Get
                Return ResourceManager.GetString("ASHRAEDesignCondition_Apr", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ASHRAEDesignCondition_Aug() As String
            Get
                Return ResourceManager.GetString("ASHRAEDesignCondition_Aug", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ASHRAEDesignCondition_CustomCoolingDesignDay() As String
            Get
                Return ResourceManager.GetString("ASHRAEDesignCondition_CustomCoolingDesignDay", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ASHRAEDesignCondition_CustomHeatingDesignDay() As String
            Get
                Return ResourceManager.GetString("ASHRAEDesignCondition_CustomHeatingDesignDay", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ASHRAEDesignCondition_Dec() As String
            Get
                Return ResourceManager.GetString("ASHRAEDesignCondition_Dec", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ASHRAEDesignCondition_Feb() As String
            Get
                Return ResourceManager.GetString("ASHRAEDesignCondition_Feb", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ASHRAEDesignCondition_Jan() As String
            Get
                Return ResourceManager.GetString("ASHRAEDesignCondition_Jan", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ASHRAEDesignCondition_Jul() As String
            Get
                Return ResourceManager.GetString("ASHRAEDesignCondition_Jul", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ASHRAEDesignCondition_Jun() As String
            Get
                Return ResourceManager.GetString("ASHRAEDesignCondition_Jun", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ASHRAEDesignCondition_Mar() As String
            Get
                Return ResourceManager.GetString("ASHRAEDesignCondition_Mar", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ASHRAEDesignCondition_May() As String
            Get
                Return ResourceManager.GetString("ASHRAEDesignCondition_May", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ASHRAEDesignCondition_MonthlyCoolingDrybulb() As String
            Get
                Return ResourceManager.GetString("ASHRAEDesignCondition_MonthlyCoolingDrybulb", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ASHRAEDesignCondition_MonthlyCoolingWetbulb() As String
            Get
                Return ResourceManager.GetString("ASHRAEDesignCondition_MonthlyCoolingWetbulb", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ASHRAEDesignCondition_Nov() As String
            Get
                Return ResourceManager.GetString("ASHRAEDesignCondition_Nov", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ASHRAEDesignCondition_Oct() As String
            Get
                Return ResourceManager.GetString("ASHRAEDesignCondition_Oct", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ASHRAEDesignCondition_Sep() As String
            Get
                Return ResourceManager.GetString("ASHRAEDesignCondition_Sep", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property BaseReport_CannotFindDesignCondition() As String
            Get
                Return ResourceManager.GetString("BaseReport_CannotFindDesignCondition", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property bwDDSetup_ErrorDuringSetup() As String
            Get
                Return ResourceManager.GetString("bwDDSetup_ErrorDuringSetup", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property bwReports_ErrorDuringReportCreation() As String
            Get
                Return ResourceManager.GetString("bwReports_ErrorDuringReportCreation", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CoolingReportRDLC_AirMoveGain() As String
            Get
                Return ResourceManager.GetString("CoolingReportRDLC_AirMoveGain", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CoolingReportRDLC_Area() As String
            Get
                Return ResourceManager.GetString("CoolingReportRDLC_Area", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CoolingReportRDLC_BHTGain() As String
            Get
                Return ResourceManager.GetString("CoolingReportRDLC_BHTGain", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CoolingReportRDLC_BuildingSummary() As String
            Get
                Return ResourceManager.GetString("CoolingReportRDLC_BuildingSummary", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CoolingReportRDLC_CloudCover() As String
            Get
                Return ResourceManager.GetString("CoolingReportRDLC_CloudCover", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CoolingReportRDLC_CoolingLoadPerAreaWithSF() As String
            Get
                Return ResourceManager.GetString("CoolingReportRDLC_CoolingLoadPerAreaWithSF", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CoolingReportRDLC_CoolingLoadPerVolumeWithSF() As String
            Get
                Return ResourceManager.GetString("CoolingReportRDLC_CoolingLoadPerVolumeWithSF", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CoolingReportRDLC_CoolingLoadWithSF() As String
            Get
                Return ResourceManager.GetString("CoolingReportRDLC_CoolingLoadWithSF", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CoolingReportRDLC_CoolingSetpoint() As String
            Get
                Return ResourceManager.GetString("CoolingReportRDLC_CoolingSetpoint", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CoolingReportRDLC_ExtCondOp() As String
            Get
                Return ResourceManager.GetString("CoolingReportRDLC_ExtCondOp", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CoolingReportRDLC_Function() As String
            Get
                Return ResourceManager.GetString("CoolingReportRDLC_Function", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CoolingReportRDLC_HourlyCooling() As String
            Get
                Return ResourceManager.GetString("CoolingReportRDLC_HourlyCooling", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CoolingReportRDLC_ICSummary() As String
            Get
                Return ResourceManager.GetString("CoolingReportRDLC_ICSummary", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CoolingReportRDLC_Inf() As String
            Get
                Return ResourceManager.GetString("CoolingReportRDLC_Inf", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CoolingReportRDLC_InfVentGain() As String
            Get
                Return ResourceManager.GetString("CoolingReportRDLC_InfVentGain", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CoolingReportRDLC_LatentEquip() As String
            Get
                Return ResourceManager.GetString("CoolingReportRDLC_LatentEquip", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CoolingReportRDLC_LatentOccupancy() As String
            Get
                Return ResourceManager.GetString("CoolingReportRDLC_LatentOccupancy", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CoolingReportRDLC_LightingFunction() As String
            Get
                Return ResourceManager.GetString("CoolingReportRDLC_LightingFunction", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CoolingReportRDLC_LightingGain() As String
            Get
                Return ResourceManager.GetString("CoolingReportRDLC_LightingGain", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CoolingReportRDLC_NA() As String
            Get
                Return ResourceManager.GetString("CoolingReportRDLC_NA", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CoolingReportRDLC_NoCooling() As String
            Get
                Return ResourceManager.GetString("CoolingReportRDLC_NoCooling", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CoolingReportRDLC_PeakHourlySensCoolingLoad() As String
            Get
                Return ResourceManager.GetString("CoolingReportRDLC_PeakHourlySensCoolingLoad", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CoolingReportRDLC_Peaks() As String
            Get
                Return ResourceManager.GetString("CoolingReportRDLC_Peaks", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CoolingReportRDLC_ReportedBuildingArea() As String
            Get
                Return ResourceManager.GetString("CoolingReportRDLC_ReportedBuildingArea", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CoolingReportRDLC_ReportedBuildingVolume() As String
            Get
                Return ResourceManager.GetString("CoolingReportRDLC_ReportedBuildingVolume", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CoolingReportRDLC_RH() As String
            Get
                Return ResourceManager.GetString("CoolingReportRDLC_RH", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CoolingReportRDLC_SensEnergyBreakdown() As String
            Get
                Return ResourceManager.GetString("CoolingReportRDLC_SensEnergyBreakdown", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CoolingReportRDLC_SensEquip() As String
            Get
                Return ResourceManager.GetString("CoolingReportRDLC_SensEquip", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CoolingReportRDLC_SensibleOccAndEquip() As String
            Get
                Return ResourceManager.GetString("CoolingReportRDLC_SensibleOccAndEquip", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CoolingReportRDLC_SensOccupancy() As String
            Get
                Return ResourceManager.GetString("CoolingReportRDLC_SensOccupancy", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CoolingReportRDLC_SizeFactor() As String
            Get
                Return ResourceManager.GetString("CoolingReportRDLC_SizeFactor", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CoolingReportRDLC_SolarGain() As String
            Get
                Return ResourceManager.GetString("CoolingReportRDLC_SolarGain", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CoolingReportRDLC_SoPZCoolingLoads() As String
            Get
                Return ResourceManager.GetString("CoolingReportRDLC_SoPZCoolingLoads", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CoolingReportRDLC_SoPZCoolingLoadsArea() As String
            Get
                Return ResourceManager.GetString("CoolingReportRDLC_SoPZCoolingLoadsArea", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CoolingReportRDLC_SoPZCoolingLoadsVolume() As String
            Get
                Return ResourceManager.GetString("CoolingReportRDLC_SoPZCoolingLoadsVolume", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CoolingReportRDLC_Title() As String
            Get
                Return ResourceManager.GetString("CoolingReportRDLC_Title", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CoolingReportRDLC_Vent() As String
            Get
                Return ResourceManager.GetString("CoolingReportRDLC_Vent", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CoolingReportRDLC_VentilationFunction() As String
            Get
                Return ResourceManager.GetString("CoolingReportRDLC_VentilationFunction", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CoolingReportRDLC_Volume() As String
            Get
                Return ResourceManager.GetString("CoolingReportRDLC_Volume", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CoolingReportRDLC_WeatherData() As String
            Get
                Return ResourceManager.GetString("CoolingReportRDLC_WeatherData", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CoolingReportRDLC_WindDirection() As String
            Get
                Return ResourceManager.GetString("CoolingReportRDLC_WindDirection", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CoolingReportRDLC_WindSpeed() As String
            Get
                Return ResourceManager.GetString("CoolingReportRDLC_WindSpeed", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CoolingReportRDLC_ZoneBreakdown() As String
            Get
                Return ResourceManager.GetString("CoolingReportRDLC_ZoneBreakdown", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CoolingReportRDLC_ZoneByZoneBreakdown() As String
            Get
                Return ResourceManager.GetString("CoolingReportRDLC_ZoneByZoneBreakdown", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CoolingReportRDLC_ZoneName() As String
            Get
                Return ResourceManager.GetString("CoolingReportRDLC_ZoneName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CoolingSummaryReport_BuildingSummaryPeakSensibleCoolingLoadLabel() As String
            Get
                Return ResourceManager.GetString("CoolingSummaryReport_BuildingSummaryPeakSensibleCoolingLoadLabel", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CoolingSummaryReport_BuildingSummaryPeakSolarGainLabel() As String
            Get
                Return ResourceManager.GetString("CoolingSummaryReport_BuildingSummaryPeakSolarGainLabel", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CoolingSummaryReport_DesignCondition() As String
            Get
                Return ResourceManager.GetString("CoolingSummaryReport_DesignCondition", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CoolingSummaryReport_PeakExternalTempLabel() As String
            Get
                Return ResourceManager.GetString("CoolingSummaryReport_PeakExternalTempLabel", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CoolingSummaryReport_PeakSensibleCoolingLoadLabel() As String
            Get
                Return ResourceManager.GetString("CoolingSummaryReport_PeakSensibleCoolingLoadLabel", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CoolingSummaryReport_PeakSolarGainLabel() As String
            Get
                Return ResourceManager.GetString("CoolingSummaryReport_PeakSolarGainLabel", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CoolingSummaryReport_Title() As String
            Get
                Return ResourceManager.GetString("CoolingSummaryReport_Title", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CoolingSummaryReport_WeatherStationNameCustom() As String
            Get
                Return ResourceManager.GetString("CoolingSummaryReport_WeatherStationNameCustom", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CoolingSummaryReport_WeatherStationNameLabel() As String
            Get
                Return ResourceManager.GetString("CoolingSummaryReport_WeatherStationNameLabel", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property cursor() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("cursor", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Error1() As String
            Get
                Return ResourceManager.GetString("Error1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property frmMain_ClosingError() As String
            Get
                Return ResourceManager.GetString("frmMain_ClosingError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property HeatSizingReportRDLC_AirMovementLoss() As String
            Get
                Return ResourceManager.GetString("HeatSizingReportRDLC_AirMovementLoss", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property HeatSizingReportRDLC_BEName() As String
            Get
                Return ResourceManager.GetString("HeatSizingReportRDLC_BEName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property HeatSizingReportRDLC_BuildingBETableHeader() As String
            Get
                Return ResourceManager.GetString("HeatSizingReportRDLC_BuildingBETableHeader", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property HeatSizingReportRDLC_BuildingHeatLossFabric() As String
            Get
                Return ResourceManager.GetString("HeatSizingReportRDLC_BuildingHeatLossFabric", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property HeatSizingReportRDLC_BuildingNameLabel() As String
            Get
                Return ResourceManager.GetString("HeatSizingReportRDLC_BuildingNameLabel", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property HeatSizingReportRDLC_BuildingSummary() As String
            Get
                Return ResourceManager.GetString("HeatSizingReportRDLC_BuildingSummary", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property HeatSizingReportRDLC_BuildingSummHeader() As String
            Get
                Return ResourceManager.GetString("HeatSizingReportRDLC_BuildingSummHeader", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property HeatSizingReportRDLC_DesignConditionLabel() As String
            Get
                Return ResourceManager.GetString("HeatSizingReportRDLC_DesignConditionLabel", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property HeatSizingReportRDLC_EmitterType() As String
            Get
                Return ResourceManager.GetString("HeatSizingReportRDLC_EmitterType", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property HeatSizingReportRDLC_ExtDB() As String
            Get
                Return ResourceManager.GetString("HeatSizingReportRDLC_ExtDB", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property HeatSizingReportRDLC_FabricHLTable() As String
            Get
                Return ResourceManager.GetString("HeatSizingReportRDLC_FabricHLTable", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property HeatSizingReportRDLC_FloorArea() As String
            Get
                Return ResourceManager.GetString("HeatSizingReportRDLC_FloorArea", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property HeatSizingReportRDLC_HeatedBuildingArea() As String
            Get
                Return ResourceManager.GetString("HeatSizingReportRDLC_HeatedBuildingArea", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property HeatSizingReportRDLC_HeatedBuildingVolume() As String
            Get
                Return ResourceManager.GetString("HeatSizingReportRDLC_HeatedBuildingVolume", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property HeatSizingReportRDLC_HeatLossConv() As String
            Get
                Return ResourceManager.GetString("HeatSizingReportRDLC_HeatLossConv", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property HeatSizingReportRDLC_Inf() As String
            Get
                Return ResourceManager.GetString("HeatSizingReportRDLC_Inf", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property HeatSizingReportRDLC_InfLoss() As String
            Get
                Return ResourceManager.GetString("HeatSizingReportRDLC_InfLoss", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property HeatSizingReportRDLC_NoHeating() As String
            Get
                Return ResourceManager.GetString("HeatSizingReportRDLC_NoHeating", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property HeatSizingReportRDLC_ProjectDetails() As String
            Get
                Return ResourceManager.GetString("HeatSizingReportRDLC_ProjectDetails", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property HeatSizingReportRDLC_RadiantProportion() As String
            Get
                Return ResourceManager.GetString("HeatSizingReportRDLC_RadiantProportion", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property HeatSizingReportRDLC_ReportTitle() As String
            Get
                Return ResourceManager.GetString("HeatSizingReportRDLC_ReportTitle", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property HeatSizingReportRDLC_SizeFraction() As String
            Get
                Return ResourceManager.GetString("HeatSizingReportRDLC_SizeFraction", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property HeatSizingReportRDLC_TandD() As String
            Get
                Return ResourceManager.GetString("HeatSizingReportRDLC_TandD", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property HeatSizingReportRDLC_TBDLabel() As String
            Get
                Return ResourceManager.GetString("HeatSizingReportRDLC_TBDLabel", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property HeatSizingReportRDLC_TotalBuildingHeatLoss() As String
            Get
                Return ResourceManager.GetString("HeatSizingReportRDLC_TotalBuildingHeatLoss", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property HeatSizingReportRDLC_TotalBuildingHeatLossPerArea() As String
            Get
                Return ResourceManager.GetString("HeatSizingReportRDLC_TotalBuildingHeatLossPerArea", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property HeatSizingReportRDLC_TotalBuildingHeatLossPerVolume() As String
            Get
                Return ResourceManager.GetString("HeatSizingReportRDLC_TotalBuildingHeatLossPerVolume", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property HeatSizingReportRDLC_TotalHLforZone() As String
            Get
                Return ResourceManager.GetString("HeatSizingReportRDLC_TotalHLforZone", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property HeatSizingReportRDLC_TotalHLforZoneperArea() As String
            Get
                Return ResourceManager.GetString("HeatSizingReportRDLC_TotalHLforZoneperArea", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property HeatSizingReportRDLC_TotalHLforZoneperVolume() As String
            Get
                Return ResourceManager.GetString("HeatSizingReportRDLC_TotalHLforZoneperVolume", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property HeatSizingReportRDLC_TotalSurfaceArea() As String
            Get
                Return ResourceManager.GetString("HeatSizingReportRDLC_TotalSurfaceArea", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property HeatSizingReportRDLC_TotalZoneHLTable() As String
            Get
                Return ResourceManager.GetString("HeatSizingReportRDLC_TotalZoneHLTable", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property HeatSizingReportRDLC_Vent() As String
            Get
                Return ResourceManager.GetString("HeatSizingReportRDLC_Vent", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property HeatSizingReportRDLC_VentLoss() As String
            Get
                Return ResourceManager.GetString("HeatSizingReportRDLC_VentLoss", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property HeatSizingReportRDLC_Volume() As String
            Get
                Return ResourceManager.GetString("HeatSizingReportRDLC_Volume", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property HeatSizingReportRDLC_Zone() As String
            Get
                Return ResourceManager.GetString("HeatSizingReportRDLC_Zone", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property HeatSizingReportRDLC_ZoneBETableHeader() As String
            Get
                Return ResourceManager.GetString("HeatSizingReportRDLC_ZoneBETableHeader", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property HeatSizingReportRDLC_ZoneByZoneTable() As String
            Get
                Return ResourceManager.GetString("HeatSizingReportRDLC_ZoneByZoneTable", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property HeatSizingReportRDLC_ZoneDB() As String
            Get
                Return ResourceManager.GetString("HeatSizingReportRDLC_ZoneDB", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property HeatSizingReportRDLC_ZoneHeatLossHeader() As String
            Get
                Return ResourceManager.GetString("HeatSizingReportRDLC_ZoneHeatLossHeader", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Me_Title() As String
            Get
                Return ResourceManager.GetString("Me_Title", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pgGenerate_Description() As String
            Get
                Return ResourceManager.GetString("pgGenerate_Description", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pgGenerate_Title() As String
            Get
                Return ResourceManager.GetString("pgGenerate_Title", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlASHRAEWeatherSetup_CannotObtainWeatherStation() As String
            Get
                Return ResourceManager.GetString("pnlASHRAEWeatherSetup_CannotObtainWeatherStation", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlASHRAEWeatherSetup_clnDesingCondition() As String
            Get
                Return ResourceManager.GetString("pnlASHRAEWeatherSetup_clnDesingCondition", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlASHRAEWeatherSetup_clnDrybulb() As String
            Get
                Return ResourceManager.GetString("pnlASHRAEWeatherSetup_clnDrybulb", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlASHRAEWeatherSetup_clnDrybulbRange() As String
            Get
                Return ResourceManager.GetString("pnlASHRAEWeatherSetup_clnDrybulbRange", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlASHRAEWeatherSetup_clnTauB() As String
            Get
                Return ResourceManager.GetString("pnlASHRAEWeatherSetup_clnTauB", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlASHRAEWeatherSetup_clnTauD() As String
            Get
                Return ResourceManager.GetString("pnlASHRAEWeatherSetup_clnTauD", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlASHRAEWeatherSetup_clnWetbulb() As String
            Get
                Return ResourceManager.GetString("pnlASHRAEWeatherSetup_clnWetbulb", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlASHRAEWeatherSetup_clnWetbulbRange() As String
            Get
                Return ResourceManager.GetString("pnlASHRAEWeatherSetup_clnWetbulbRange", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlASHRAEWeatherSetup_clnWindDirection() As String
            Get
                Return ResourceManager.GetString("pnlASHRAEWeatherSetup_clnWindDirection", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlASHRAEWeatherSetup_clnWindSpeed() As String
            Get
                Return ResourceManager.GetString("pnlASHRAEWeatherSetup_clnWindSpeed", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlASHRAEWeatherSetup_DesignConditionError() As String
            Get
                Return ResourceManager.GetString("pnlASHRAEWeatherSetup_DesignConditionError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlASHRAEWeatherSetup_ErrorNoCoolingDesignCondition() As String
            Get
                Return ResourceManager.GetString("pnlASHRAEWeatherSetup_ErrorNoCoolingDesignCondition", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlASHRAEWeatherSetup_ErrorNoHeatingDesignCondition() As String
            Get
                Return ResourceManager.GetString("pnlASHRAEWeatherSetup_ErrorNoHeatingDesignCondition", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlASHRAEWeatherSetup_ErrorNoLatOrLongInTBD() As String
            Get
                Return ResourceManager.GetString("pnlASHRAEWeatherSetup_ErrorNoLatOrLongInTBD", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlASHRAEWeatherSetup_grpCoolingData() As String
            Get
                Return ResourceManager.GetString("pnlASHRAEWeatherSetup_grpCoolingData", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlASHRAEWeatherSetup_grpHeatingData() As String
            Get
                Return ResourceManager.GetString("pnlASHRAEWeatherSetup_grpHeatingData", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlASHRAEWeatherSetup_IncorrectDatabaseError() As String
            Get
                Return ResourceManager.GetString("pnlASHRAEWeatherSetup_IncorrectDatabaseError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlASHRAEWeatherSetup_lblDatabaseFilepath() As String
            Get
                Return ResourceManager.GetString("pnlASHRAEWeatherSetup_lblDatabaseFilepath", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlASHRAEWeatherSetup_lblLatitude() As String
            Get
                Return ResourceManager.GetString("pnlASHRAEWeatherSetup_lblLatitude", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlASHRAEWeatherSetup_lblLongitude() As String
            Get
                Return ResourceManager.GetString("pnlASHRAEWeatherSetup_lblLongitude", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlASHRAEWeatherSetup_lblWeatherStation() As String
            Get
                Return ResourceManager.GetString("pnlASHRAEWeatherSetup_lblWeatherStation", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlASHRAEWeatherSetup_ObtainingDesignConditionsError() As String
            Get
                Return ResourceManager.GetString("pnlASHRAEWeatherSetup_ObtainingDesignConditionsError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlASHRAEWeatherSetup_ObtainingWeatherStationsError() As String
            Get
                Return ResourceManager.GetString("pnlASHRAEWeatherSetup_ObtainingWeatherStationsError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlASHRAEWeatherSetup_SharpmapCouldnotLoadMap() As String
            Get
                Return ResourceManager.GetString("pnlASHRAEWeatherSetup_SharpmapCouldnotLoadMap", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlASHRAEWeatherSetup_SharpmapQueryError() As String
            Get
                Return ResourceManager.GetString("pnlASHRAEWeatherSetup_SharpmapQueryError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlASHRAEWeatherSetup_tpgCoolingConditions() As String
            Get
                Return ResourceManager.GetString("pnlASHRAEWeatherSetup_tpgCoolingConditions", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlASHRAEWeatherSetup_tpgHeatingConditions() As String
            Get
                Return ResourceManager.GetString("pnlASHRAEWeatherSetup_tpgHeatingConditions", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlASHRAEWeatherSetup_tpgWeatherSelection() As String
            Get
                Return ResourceManager.GetString("pnlASHRAEWeatherSetup_tpgWeatherSelection", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlCDDWeahter_Graph_Temp() As String
            Get
                Return ResourceManager.GetString("pnlCDDWeahter_Graph_Temp", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlCDDWeather_btnReset() As String
            Get
                Return ResourceManager.GetString("pnlCDDWeather_btnReset", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlCDDWeather_btnTempAdjust() As String
            Get
                Return ResourceManager.GetString("pnlCDDWeather_btnTempAdjust", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlCDDWeather_Graph_DBT() As String
            Get
                Return ResourceManager.GetString("pnlCDDWeather_Graph_DBT", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlCDDWeather_Graph_DiffuseRad() As String
            Get
                Return ResourceManager.GetString("pnlCDDWeather_Graph_DiffuseRad", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlCDDWeather_Graph_GlobalRad() As String
            Get
                Return ResourceManager.GetString("pnlCDDWeather_Graph_GlobalRad", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlCDDWeather_Graph_Hour() As String
            Get
                Return ResourceManager.GetString("pnlCDDWeather_Graph_Hour", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlCDDWeather_Graph_Radiation() As String
            Get
                Return ResourceManager.GetString("pnlCDDWeather_Graph_Radiation", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlCDDWeather_GraphTitle() As String
            Get
                Return ResourceManager.GetString("pnlCDDWeather_GraphTitle", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlCDDWeather_GraphTitleDay() As String
            Get
                Return ResourceManager.GetString("pnlCDDWeather_GraphTitleDay", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlCDDWeather_IssueCalculatingPeaksError() As String
            Get
                Return ResourceManager.GetString("pnlCDDWeather_IssueCalculatingPeaksError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlCDDWeather_lblDay() As String
            Get
                Return ResourceManager.GetString("pnlCDDWeather_lblDay", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlCDDWeather_lblTempAdjust() As String
            Get
                Return ResourceManager.GetString("pnlCDDWeather_lblTempAdjust", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PnlCDDWeather_ntxtAdjustTempOutOfRangeError() As String
            Get
                Return ResourceManager.GetString("PnlCDDWeather_ntxtAdjustTempOutOfRangeError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlCDDWeather_ValidationError() As String
            Get
                Return ResourceManager.GetString("pnlCDDWeather_ValidationError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlCDDWeather_XMLWeatherReadError() As String
            Get
                Return ResourceManager.GetString("pnlCDDWeather_XMLWeatherReadError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlCDDZoneSetup_2ICs1Name() As String
            Get
                Return ResourceManager.GetString("pnlCDDZoneSetup_2ICs1Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlCDDZoneSetup_btnSet() As String
            Get
                Return ResourceManager.GetString("pnlCDDZoneSetup_btnSet", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlCDDZoneSetup_Description() As String
            Get
                Return ResourceManager.GetString("pnlCDDZoneSetup_Description", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlCDDZoneSetup_grpAvailableZones() As String
            Get
                Return ResourceManager.GetString("pnlCDDZoneSetup_grpAvailableZones", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlCDDZoneSetup_grpIcAssignment() As String
            Get
                Return ResourceManager.GetString("pnlCDDZoneSetup_grpIcAssignment", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlCDDZoneSetup_grpReportZones() As String
            Get
                Return ResourceManager.GetString("pnlCDDZoneSetup_grpReportZones", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlCDDZoneSetup_lblDaylight() As String
            Get
                Return ResourceManager.GetString("pnlCDDZoneSetup_lblDaylight", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlCDDZoneSetup_lblICs() As String
            Get
                Return ResourceManager.GetString("pnlCDDZoneSetup_lblICs", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlCDDZoneSetup_lblSizeFactor() As String
            Get
                Return ResourceManager.GetString("pnlCDDZoneSetup_lblSizeFactor", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlCDDZoneSetup_lblZoneFilter() As String
            Get
                Return ResourceManager.GetString("pnlCDDZoneSetup_lblZoneFilter", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlCDDZoneSetup_NoICError() As String
            Get
                Return ResourceManager.GetString("pnlCDDZoneSetup_NoICError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlCDDZoneSetup_NoICs() As String
            Get
                Return ResourceManager.GetString("pnlCDDZoneSetup_NoICs", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlCDDZoneSetup_NoZones() As String
            Get
                Return ResourceManager.GetString("pnlCDDZoneSetup_NoZones", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlCDDZoneSetup_radIcByDaytype() As String
            Get
                Return ResourceManager.GetString("pnlCDDZoneSetup_radIcByDaytype", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlCDDZoneSetup_radIcUserAssigned() As String
            Get
                Return ResourceManager.GetString("pnlCDDZoneSetup_radIcUserAssigned", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlCDDZoneSetup_SizeFractionEmpty() As String
            Get
                Return ResourceManager.GetString("pnlCDDZoneSetup_SizeFractionEmpty", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlCDDZoneSetup_SizeFractionZero() As String
            Get
                Return ResourceManager.GetString("pnlCDDZoneSetup_SizeFractionZero", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlCDDZoneSetup_Title() As String
            Get
                Return ResourceManager.GetString("pnlCDDZoneSetup_Title", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlCDDZoneSetup_tvwAvailableZones_ColumnAssignedIc() As String
            Get
                Return ResourceManager.GetString("pnlCDDZoneSetup_tvwAvailableZones_ColumnAssignedIc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlCDDZoneSetup_tvwAvailableZones_ColumnZones() As String
            Get
                Return ResourceManager.GetString("pnlCDDZoneSetup_tvwAvailableZones_ColumnZones", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlCDDZoneSetup_tvwAvailableZones_SizeFactor() As String
            Get
                Return ResourceManager.GetString("pnlCDDZoneSetup_tvwAvailableZones_SizeFactor", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlCDDZoneSetup_TwoICsOnTheSameDaytypeError() As String
            Get
                Return ResourceManager.GetString("pnlCDDZoneSetup_TwoICsOnTheSameDaytypeError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlCDDZoneSetup_XMLICMissing() As String
            Get
                Return ResourceManager.GetString("pnlCDDZoneSetup_XMLICMissing", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlCDDZoneSetup_ZoneImportError() As String
            Get
                Return ResourceManager.GetString("pnlCDDZoneSetup_ZoneImportError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlCustomWeatherSetup_ErrorNoCoolingWeatherSelected() As String
            Get
                Return ResourceManager.GetString("pnlCustomWeatherSetup_ErrorNoCoolingWeatherSelected", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlCustomWeatherSetup_tpgCoolingDesignCondition() As String
            Get
                Return ResourceManager.GetString("pnlCustomWeatherSetup_tpgCoolingDesignCondition", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlCustomWeatherSetup_tpgCoolingWeatherSource() As String
            Get
                Return ResourceManager.GetString("pnlCustomWeatherSetup_tpgCoolingWeatherSource", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlCustomWeatherSetup_tpgHeatingDesignCondition() As String
            Get
                Return ResourceManager.GetString("pnlCustomWeatherSetup_tpgHeatingDesignCondition", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlCustomWeatherSetup_XMLHasNoHeatingDataError() As String
            Get
                Return ResourceManager.GetString("pnlCustomWeatherSetup_XMLHasNoHeatingDataError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlHDDZoneSetup_btnSet() As String
            Get
                Return ResourceManager.GetString("pnlHDDZoneSetup_btnSet", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlHDDZoneSetup_EmitterTypeRad0() As String
            Get
                Return ResourceManager.GetString("pnlHDDZoneSetup_EmitterTypeRad0", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlHDDZoneSetup_EmitterTypeRad0p1() As String
            Get
                Return ResourceManager.GetString("pnlHDDZoneSetup_EmitterTypeRad0p1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlHDDZoneSetup_EmitterTypeRad0p2() As String
            Get
                Return ResourceManager.GetString("pnlHDDZoneSetup_EmitterTypeRad0p2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlHDDZoneSetup_EmitterTypeRad0p3() As String
            Get
                Return ResourceManager.GetString("pnlHDDZoneSetup_EmitterTypeRad0p3", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlHDDZoneSetup_EmitterTypeRad0p5() As String
            Get
                Return ResourceManager.GetString("pnlHDDZoneSetup_EmitterTypeRad0p5", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlHDDZoneSetup_EmitterTypeRad0p6() As String
            Get
                Return ResourceManager.GetString("pnlHDDZoneSetup_EmitterTypeRad0p6", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlHDDZoneSetup_EmitterTypeRad0p67() As String
            Get
                Return ResourceManager.GetString("pnlHDDZoneSetup_EmitterTypeRad0p67", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlHDDZoneSetup_EmitterTypeRad0p9() As String
            Get
                Return ResourceManager.GetString("pnlHDDZoneSetup_EmitterTypeRad0p9", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlHDDZoneSetup_EmitterTypRadUser() As String
            Get
                Return ResourceManager.GetString("pnlHDDZoneSetup_EmitterTypRadUser", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlHDDZoneSetup_ErrorAnd() As String
            Get
                Return ResourceManager.GetString("pnlHDDZoneSetup_ErrorAnd", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlHDDZoneSetup_ErrorEmitterType() As String
            Get
                Return ResourceManager.GetString("pnlHDDZoneSetup_ErrorEmitterType", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlHDDZoneSetup_ErrorTxtRadPropBounds() As String
            Get
                Return ResourceManager.GetString("pnlHDDZoneSetup_ErrorTxtRadPropBounds", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlHDDZoneSetup_ErrorZoneTempLimits() As String
            Get
                Return ResourceManager.GetString("pnlHDDZoneSetup_ErrorZoneTempLimits", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlHDDZoneSetup_gbxAvailableZones() As String
            Get
                Return ResourceManager.GetString("pnlHDDZoneSetup_gbxAvailableZones", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlHDDZoneSetup_gbxZones() As String
            Get
                Return ResourceManager.GetString("pnlHDDZoneSetup_gbxZones", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlHDDZoneSetup_gbxZoneSelection() As String
            Get
                Return ResourceManager.GetString("pnlHDDZoneSetup_gbxZoneSelection", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlHDDZoneSetup_lblEmitterType() As String
            Get
                Return ResourceManager.GetString("pnlHDDZoneSetup_lblEmitterType", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlHDDZoneSetup_lblExternalDrybulbTemp() As String
            Get
                Return ResourceManager.GetString("pnlHDDZoneSetup_lblExternalDrybulbTemp", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlHDDZoneSetup_lblFilter() As String
            Get
                Return ResourceManager.GetString("pnlHDDZoneSetup_lblFilter", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlHDDZoneSetup_lblInfiltration() As String
            Get
                Return ResourceManager.GetString("pnlHDDZoneSetup_lblInfiltration", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlHDDZoneSetup_lblRadiantProportion() As String
            Get
                Return ResourceManager.GetString("pnlHDDZoneSetup_lblRadiantProportion", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlHDDZoneSetup_lblSizeMargin() As String
            Get
                Return ResourceManager.GetString("pnlHDDZoneSetup_lblSizeMargin", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlHDDZoneSetup_lblVent() As String
            Get
                Return ResourceManager.GetString("pnlHDDZoneSetup_lblVent", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlHDDZoneSetup_lblZoneTemp() As String
            Get
                Return ResourceManager.GetString("pnlHDDZoneSetup_lblZoneTemp", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlHDDZoneSetup_NoZones() As String
            Get
                Return ResourceManager.GetString("pnlHDDZoneSetup_NoZones", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlHDDZoneSetup_PopulateZoneSelectionToolStripMenuItem() As String
            Get
                Return ResourceManager.GetString("pnlHDDZoneSetup_PopulateZoneSelectionToolStripMenuItem", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlHDDZoneSetup_SelectAZoneNode() As String
            Get
                Return ResourceManager.GetString("pnlHDDZoneSetup_SelectAZoneNode", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlHDDZoneSetup_tvwAvailableZonesCol0() As String
            Get
                Return ResourceManager.GetString("pnlHDDZoneSetup_tvwAvailableZonesCol0", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlHDDZoneSetup_tvwSizedZonesCol0() As String
            Get
                Return ResourceManager.GetString("pnlHDDZoneSetup_tvwSizedZonesCol0", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlHDDZoneSetup_tvwSizedZonesCol1() As String
            Get
                Return ResourceManager.GetString("pnlHDDZoneSetup_tvwSizedZonesCol1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlHDDZoneSetup_tvwSizedZonesCol2() As String
            Get
                Return ResourceManager.GetString("pnlHDDZoneSetup_tvwSizedZonesCol2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlHDDZoneSetup_tvwSizedZonesCol3() As String
            Get
                Return ResourceManager.GetString("pnlHDDZoneSetup_tvwSizedZonesCol3", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlHDDZoneSetup_tvwSizedZonesCol4() As String
            Get
                Return ResourceManager.GetString("pnlHDDZoneSetup_tvwSizedZonesCol4", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlHDDZoneSetup_tvwSizedZonesCol5() As String
            Get
                Return ResourceManager.GetString("pnlHDDZoneSetup_tvwSizedZonesCol5", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlHDDZoneSetup_XMLReadError() As String
            Get
                Return ResourceManager.GetString("pnlHDDZoneSetup_XMLReadError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlHDDZoneSetup_ZoneImportError() As String
            Get
                Return ResourceManager.GetString("pnlHDDZoneSetup_ZoneImportError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlOptions_grpCreateDesignDays() As String
            Get
                Return ResourceManager.GetString("pnlOptions_grpCreateDesignDays", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlOptions_grpWeatherOptions() As String
            Get
                Return ResourceManager.GetString("pnlOptions_grpWeatherOptions", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlOptions_radASHRAEWeather() As String
            Get
                Return ResourceManager.GetString("pnlOptions_radASHRAEWeather", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlOptions_radCustomWeather() As String
            Get
                Return ResourceManager.GetString("pnlOptions_radCustomWeather", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlOptions_WeatherSelectionError() As String
            Get
                Return ResourceManager.GetString("pnlOptions_WeatherSelectionError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlReports_btnExportReports() As String
            Get
                Return ResourceManager.GetString("pnlReports_btnExportReports", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlReports_CancelReportGeneration() As String
            Get
                Return ResourceManager.GetString("pnlReports_CancelReportGeneration", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlReports_CannotCloseWhileReportBeingProducedWarning() As String
            Get
                Return ResourceManager.GetString("pnlReports_CannotCloseWhileReportBeingProducedWarning", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlReports_CoolingReports() As String
            Get
                Return ResourceManager.GetString("pnlReports_CoolingReports", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlReports_ErrorReportGen() As String
            Get
                Return ResourceManager.GetString("pnlReports_ErrorReportGen", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlReports_ErrorReportGenMulti() As String
            Get
                Return ResourceManager.GetString("pnlReports_ErrorReportGenMulti", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlReports_FolderContainsFilesWarning() As String
            Get
                Return ResourceManager.GetString("pnlReports_FolderContainsFilesWarning", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlReports_FolderDoesNotExistError() As String
            Get
                Return ResourceManager.GetString("pnlReports_FolderDoesNotExistError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlReports_GroupBox1() As String
            Get
                Return ResourceManager.GetString("pnlReports_GroupBox1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlReports_HeatingReports() As String
            Get
                Return ResourceManager.GetString("pnlReports_HeatingReports", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlReports_lblReportFormat() As String
            Get
                Return ResourceManager.GetString("pnlReports_lblReportFormat", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlReports_lblTasks() As String
            Get
                Return ResourceManager.GetString("pnlReports_lblTasks", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlReports_NoReportsSelectedWarning() As String
            Get
                Return ResourceManager.GetString("pnlReports_NoReportsSelectedWarning", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlReports_radExcel() As String
            Get
                Return ResourceManager.GetString("pnlReports_radExcel", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlReports_radPDF() As String
            Get
                Return ResourceManager.GetString("pnlReports_radPDF", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pnlReports_tvwReports_Column0() As String
            Get
                Return ResourceManager.GetString("pnlReports_tvwReports_Column0", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Reports_ZoneSetupButNotReported() As String
            Get
                Return ResourceManager.GetString("Reports_ZoneSetupButNotReported", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property Sharpmap_Maps() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Sharpmap_Maps", resourceCulture)
                Return CType(obj, Byte())
            End Get
        End Property

        Friend ReadOnly Property TBD_CDD() As String
            Get
                Return ResourceManager.GetString("TBD_CDD", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TBD_CoolingDD() As String
            Get
                Return ResourceManager.GetString("TBD_CoolingDD", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TBD_HeatDesignDayName() As String
            Get
                Return ResourceManager.GetString("TBD_HeatDesignDayName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TBD_HeatingDDName() As String
            Get
                Return ResourceManager.GetString("TBD_HeatingDDName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TBD_HeatingICName() As String
            Get
                Return ResourceManager.GetString("TBD_HeatingICName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TBD_HVACName() As String
            Get
                Return ResourceManager.GetString("TBD_HVACName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TBD_HVACNameP2() As String
            Get
                Return ResourceManager.GetString("TBD_HVACNameP2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Warning() As String
            Get
                Return ResourceManager.GetString("Warning", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Warning_ZoneOutputUnchecked() As String
            Get
                Return ResourceManager.GetString("Warning_ZoneOutputUnchecked", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Wzd_PgCDDWeatherMethod_Description() As String
            Get
                Return ResourceManager.GetString("Wzd_PgCDDWeatherMethod_Description", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Wzd_PgCDDWeatherMethod_grpPeakMethod() As String
            Get
                Return ResourceManager.GetString("Wzd_PgCDDWeatherMethod_grpPeakMethod", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Wzd_PgCDDWeatherMethod_grpSelectWeatherMethod() As String
            Get
                Return ResourceManager.GetString("Wzd_PgCDDWeatherMethod_grpSelectWeatherMethod", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Wzd_PgCDDWeatherMethod_radDB() As String
            Get
                Return ResourceManager.GetString("Wzd_PgCDDWeatherMethod_radDB", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Wzd_PgCDDWeatherMethod_radRadiation() As String
            Get
                Return ResourceManager.GetString("Wzd_PgCDDWeatherMethod_radRadiation", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Wzd_PgCDDWeatherMethod_Title() As String
            Get
                Return ResourceManager.GetString("Wzd_PgCDDWeatherMethod_Title", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Wzd_PgChooseDD_chkCoolingDD() As String
            Get
                Return ResourceManager.GetString("Wzd_PgChooseDD_chkCoolingDD", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Wzd_PgChooseDD_chkHeatingDD() As String
            Get
                Return ResourceManager.GetString("Wzd_PgChooseDD_chkHeatingDD", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Wzd_PgChooseDD_Description() As String
            Get
                Return ResourceManager.GetString("Wzd_PgChooseDD_Description", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Wzd_PgChooseDD_ErrorNoSelection() As String
            Get
                Return ResourceManager.GetString("Wzd_PgChooseDD_ErrorNoSelection", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Wzd_PgChooseDD_Title() As String
            Get
                Return ResourceManager.GetString("Wzd_PgChooseDD_Title", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Wzd_PgWelcome_Description2() As String
            Get
                Return ResourceManager.GetString("Wzd_PgWelcome_Description2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property WzdPgCDDWeatherMethod_lblAvailbleWeatherFiles() As String
            Get
                Return ResourceManager.GetString("WzdPgCDDWeatherMethod_lblAvailbleWeatherFiles", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property WzdPgCDDWeatherMethod_lblGALDAVIAFilepath() As String
            Get
                Return ResourceManager.GetString("WzdPgCDDWeatherMethod_lblGALDAVIAFilepath", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property WzdPgCDDWeatherMethod_NoTBDWeatherError() As String
            Get
                Return ResourceManager.GetString("WzdPgCDDWeatherMethod_NoTBDWeatherError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property WzdPgCDDWeatherMethod_radTBDAsSource() As String
            Get
                Return ResourceManager.GetString("WzdPgCDDWeatherMethod_radTBDAsSource", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property WzdPgCDDWeatherMethod_radGALDAVIAAsSource() As String
            Get
                Return ResourceManager.GetString("WzdPgCDDWeatherMethod_radGALDAVIAAsSource", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property WzdPgCDDWeatherMethod_radXMLAsSource() As String
            Get
                Return ResourceManager.GetString("WzdPgCDDWeatherMethod_radXMLAsSource", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property WzdPgCDDWeatherMethod_GALDAVIACannotBeOpened() As String
            Get
                Return ResourceManager.GetString("WzdPgCDDWeatherMethod_GALDAVIACannotBeOpened", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property WzdPgCDDWeatherMethod_GALDAVIAOpenFileDialog_Title() As String
            Get
                Return ResourceManager.GetString("WzdPgCDDWeatherMethod_GALDAVIAOpenFileDialog_Title", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property WzdPgCDDWeatherMethod_TwoFilesOneName() As String
            Get
                Return ResourceManager.GetString("WzdPgCDDWeatherMethod_TwoFilesOneName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property WzdPgWelcome_Title() As String
            Get
                Return ResourceManager.GetString("WzdPgWelcome_Title", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Wzg_PgGenerate_lblProgress_CoolingReportCreated() As String
            Get
                Return ResourceManager.GetString("Wzg_PgGenerate_lblProgress_CoolingReportCreated", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Wzg_PgGenerate_lblProgress_HeatingReportCreated() As String
            Get
                Return ResourceManager.GetString("Wzg_PgGenerate_lblProgress_HeatingReportCreated", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Wzg_PgGenerate_lblProgress_ReportsCreated() As String
            Get
                Return ResourceManager.GetString("Wzg_PgGenerate_lblProgress_ReportsCreated", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Wzg_PgGenerate_lblProgress_ReportsGen() As String
            Get
                Return ResourceManager.GetString("Wzg_PgGenerate_lblProgress_ReportsGen", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Wzg_PgGenerate_lblProgress_SimTBDProgress() As String
            Get
                Return ResourceManager.GetString("Wzg_PgGenerate_lblProgress_SimTBDProgress", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Wzg_PgGenerate_lblProgress_StartProgress() As String
            Get
                Return ResourceManager.GetString("Wzg_PgGenerate_lblProgress_StartProgress", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Wzg_PgHDDZoneSetup_Description() As String
            Get
                Return ResourceManager.GetString("Wzg_PgHDDZoneSetup_Description", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Wzg_PgHDDZoneSetup_Title() As String
            Get
                Return ResourceManager.GetString("Wzg_PgHDDZoneSetup_Title", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property WzgPgCDDWeatherMethod_NoSimiliarWeatherDataWarning() As String
            Get
                Return ResourceManager.GetString("WzgPgCDDWeatherMethod_NoSimiliarWeatherDataWarning", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property WzgPgCDDWeatherMethod_NoWeatherDataSelected() As String
            Get
                Return ResourceManager.GetString("WzgPgCDDWeatherMethod_NoWeatherDataSelected", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property WzgPgCustomWeatherSelection_Desc() As String
            Get
                Return ResourceManager.GetString("WzgPgCustomWeatherSelection_Desc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property WzgPgCustomWeatherSelection_Title() As String
            Get
                Return ResourceManager.GetString("WzgPgCustomWeatherSelection_Title", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property WzgPgFinish_Description() As String
            Get
                Return ResourceManager.GetString("WzgPgFinish_Description", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property WzgPgReports_cbxReports_SelectedItem0() As String
            Get
                Return ResourceManager.GetString("WzgPgReports_cbxReports_SelectedItem0", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property WzgPgReports_cbxReports_SelectedItem1() As String
            Get
                Return ResourceManager.GetString("WzgPgReports_cbxReports_SelectedItem1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property WzgPgReports_Description() As String
            Get
                Return ResourceManager.GetString("WzgPgReports_Description", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property WzgPgReports_lblSelectedReport() As String
            Get
                Return ResourceManager.GetString("WzgPgReports_lblSelectedReport", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property WzgPgReports_Title() As String
            Get
                Return ResourceManager.GetString("WzgPgReports_Title", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property WzgPgWelcome_2Schedules1Name() As String
            Get
                Return ResourceManager.GetString("WzgPgWelcome_2Schedules1Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property WzgPgWelcome_NoTBDFile() As String
            Get
                Return ResourceManager.GetString("WzgPgWelcome_NoTBDFile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property WzgPgWelcome_NoZones() As String
            Get
                Return ResourceManager.GetString("WzgPgWelcome_NoZones", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property WzgPgWelcome_XmlReadError() As String
            Get
                Return ResourceManager.GetString("WzgPgWelcome_XmlReadError", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property zoom_in() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("zoom_in", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property zoom_out() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("zoom_out", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
