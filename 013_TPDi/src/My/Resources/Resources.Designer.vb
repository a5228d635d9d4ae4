Option Strict On
Option Explicit On

Imports System

Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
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
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("TPDi.Resources", GetType(Resources).Assembly)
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
        
        Friend ReadOnly Property FMT_AirSourceHeatPumpsImported() As String
            Get
                Return ResourceManager.GetString("FMT_AirSourceHeatPumpsImported", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property FMT_ChilledBeamsImported() As String
            Get
                Return ResourceManager.GetString("FMT_ChilledBeamsImported", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property FMT_DXCoilsCouldNotBeAssociatedWithFan() As String
            Get
                Return ResourceManager.GetString("FMT_DXCoilsCouldNotBeAssociatedWithFan", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property FMT_DXCoilsImported() As String
            Get
                Return ResourceManager.GetString("FMT_DXCoilsImported", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property FMT_DXCoilUnitsImported() As String
            Get
                Return ResourceManager.GetString("FMT_DXCoilUnitsImported", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property FMT_Importing() As String
            Get
                Return ResourceManager.GetString("FMT_Importing", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property FMT_MultiBoilersImported() As String
            Get
                Return ResourceManager.GetString("FMT_MultiBoilersImported", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property FMT_NoRecordsFoundForUnit() As String
            Get
                Return ResourceManager.GetString("FMT_NoRecordsFoundForUnit", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property FMT_NoRecordsFoundLinkingUnits() As String
            Get
                Return ResourceManager.GetString("FMT_NoRecordsFoundLinkingUnits", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property FMT_NoRecordsFoundNoOutdoorSettingDisregarded() As String
            Get
                Return ResourceManager.GetString("FMT_NoRecordsFoundNoOutdoorSettingDisregarded", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property FMT_NoRecordsFoundPairSettingDisregarded() As String
            Get
                Return ResourceManager.GetString("FMT_NoRecordsFoundPairSettingDisregarded", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property FMT_NoRecordsFoundUnitSettingDisregarded() As String
            Get
                Return ResourceManager.GetString("FMT_NoRecordsFoundUnitSettingDisregarded", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property FMT_RecoveryVentilatorNotAssociatedExtractFan() As String
            Get
                Return ResourceManager.GetString("FMT_RecoveryVentilatorNotAssociatedExtractFan", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property FMT_RecoveryVentilatorNotAssociatedSupplyFan() As String
            Get
                Return ResourceManager.GetString("FMT_RecoveryVentilatorNotAssociatedSupplyFan", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property FMT_RecoveryVentilatorsImported() As String
            Get
                Return ResourceManager.GetString("FMT_RecoveryVentilatorsImported", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property FMT_SingleBoilersImported() As String
            Get
                Return ResourceManager.GetString("FMT_SingleBoilersImported", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property FMT_TPDIDatabases() As String
            Get
                Return ResourceManager.GetString("FMT_TPDIDatabases", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property FMT_UnitAttachedToOutdoorWithNoAppliedData() As String
            Get
                Return ResourceManager.GetString("FMT_UnitAttachedToOutdoorWithNoAppliedData", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property FMT_UnitMoreAttachedUnitsContinueAnyway() As String
            Get
                Return ResourceManager.GetString("FMT_UnitMoreAttachedUnitsContinueAnyway", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property FMT_WaterSourceHeatPumpsImported() As String
            Get
                Return ResourceManager.GetString("FMT_WaterSourceHeatPumpsImported", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_0ComponentsImported() As String
            Get
                Return ResourceManager.GetString("LBL_0ComponentsImported", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_Abort() As String
            Get
                Return ResourceManager.GetString("LBL_Abort", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_Aborting() As String
            Get
                Return ResourceManager.GetString("LBL_Aborting", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_Active() As String
            Get
                Return ResourceManager.GetString("LBL_Active", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_AirSourceHeatPump() As String
            Get
                Return ResourceManager.GetString("LBL_AirSourceHeatPump", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_AllCatalogs() As String
            Get
                Return ResourceManager.GetString("LBL_AllCatalogs", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_AllManufacturers() As String
            Get
                Return ResourceManager.GetString("LBL_AllManufacturers", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_AppliedUnit() As String
            Get
                Return ResourceManager.GetString("LBL_AppliedUnit", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_Arrangement() As String
            Get
                Return ResourceManager.GetString("LBL_Arrangement", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_Boilers() As String
            Get
                Return ResourceManager.GetString("LBL_Boilers", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_BrowseToTPDIDatabase() As String
            Get
                Return ResourceManager.GetString("LBL_BrowseToTPDIDatabase", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_BypassCorrectionTemperature() As String
            Get
                Return ResourceManager.GetString("LBL_BypassCorrectionTemperature", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_Cancel() As String
            Get
                Return ResourceManager.GetString("LBL_Cancel", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_Catalog() As String
            Get
                Return ResourceManager.GetString("LBL_Catalog", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_ChilledBeamCapacityCooling() As String
            Get
                Return ResourceManager.GetString("LBL_ChilledBeamCapacityCooling", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_ChilledBeamCapacityCoolingTooltip() As String
            Get
                Return ResourceManager.GetString("LBL_ChilledBeamCapacityCoolingTooltip", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_ChilledBeamCapacityHeating() As String
            Get
                Return ResourceManager.GetString("LBL_ChilledBeamCapacityHeating", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_ChilledBeamCapacityHeatingTooltip() As String
            Get
                Return ResourceManager.GetString("LBL_ChilledBeamCapacityHeatingTooltip", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_ChilledBeamMassFlowCooling() As String
            Get
                Return ResourceManager.GetString("LBL_ChilledBeamMassFlowCooling", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_ChilledBeamMassFlowCoolingTooltip() As String
            Get
                Return ResourceManager.GetString("LBL_ChilledBeamMassFlowCoolingTooltip", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_ChilledBeamMassFlowHeating() As String
            Get
                Return ResourceManager.GetString("LBL_ChilledBeamMassFlowHeating", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_ChilledBeamMassFlowHeatingTooltip() As String
            Get
                Return ResourceManager.GetString("LBL_ChilledBeamMassFlowHeatingTooltip", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_ChilledBeamPressureDropCooling() As String
            Get
                Return ResourceManager.GetString("LBL_ChilledBeamPressureDropCooling", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_ChilledBeamPressureDropCoolingTooltip() As String
            Get
                Return ResourceManager.GetString("LBL_ChilledBeamPressureDropCoolingTooltip", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_ChilledBeamPressureDropHeating() As String
            Get
                Return ResourceManager.GetString("LBL_ChilledBeamPressureDropHeating", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_ChilledBeamPressureDropHeatingTooltip() As String
            Get
                Return ResourceManager.GetString("LBL_ChilledBeamPressureDropHeatingTooltip", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_ChilledBeams() As String
            Get
                Return ResourceManager.GetString("LBL_ChilledBeams", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_CoolingCapacity() As String
            Get
                Return ResourceManager.GetString("LBL_CoolingCapacity", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_CoolingCapacityCorrectionAirTemperature() As String
            Get
                Return ResourceManager.GetString("LBL_CoolingCapacityCorrectionAirTemperature", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_CoolingCapacityCorrectionAttachedCap() As String
            Get
                Return ResourceManager.GetString("LBL_CoolingCapacityCorrectionAttachedCap", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_CoolingCapacityCorrectionPipeLength() As String
            Get
                Return ResourceManager.GetString("LBL_CoolingCapacityCorrectionPipeLength", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_CoolingCapacityCorrectionTemperature() As String
            Get
                Return ResourceManager.GetString("LBL_CoolingCapacityCorrectionTemperature", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_CoolingCapacityCorrectionTotalIndex() As String
            Get
                Return ResourceManager.GetString("LBL_CoolingCapacityCorrectionTotalIndex", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_CoolingCapacityCorrectionWaterTemperature() As String
            Get
                Return ResourceManager.GetString("LBL_CoolingCapacityCorrectionWaterTemperature", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_CoolingCapacityCorrrectionWaterVolume() As String
            Get
                Return ResourceManager.GetString("LBL_CoolingCapacityCorrrectionWaterVolume", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_CoolingDutyCorrectionEnteringDryBulb() As String
            Get
                Return ResourceManager.GetString("LBL_CoolingDutyCorrectionEnteringDryBulb", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_CoolingDutyCorrectionTemperature() As String
            Get
                Return ResourceManager.GetString("LBL_CoolingDutyCorrectionTemperature", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_CoolingPowerCorrectionAirTemperature() As String
            Get
                Return ResourceManager.GetString("LBL_CoolingPowerCorrectionAirTemperature", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_CoolingPowerCorrectionInternalDemand() As String
            Get
                Return ResourceManager.GetString("LBL_CoolingPowerCorrectionInternalDemand", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_CoolingPowerCorrectionTemperature() As String
            Get
                Return ResourceManager.GetString("LBL_CoolingPowerCorrectionTemperature", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_CoolingPowerCorrectionTotalIndex() As String
            Get
                Return ResourceManager.GetString("LBL_CoolingPowerCorrectionTotalIndex", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_CoolingPowerCorrectionWaterTemperature() As String
            Get
                Return ResourceManager.GetString("LBL_CoolingPowerCorrectionWaterTemperature", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_CoolingPowerCorrectionWaterVolume() As String
            Get
                Return ResourceManager.GetString("LBL_CoolingPowerCorrectionWaterVolume", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_CoolingPowerInput() As String
            Get
                Return ResourceManager.GetString("LBL_CoolingPowerInput", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_Database() As String
            Get
                Return ResourceManager.GetString("LBL_Database", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_DatabaseNewerVersionCannotBeLoaded() As String
            Get
                Return ResourceManager.GetString("LBL_DatabaseNewerVersionCannotBeLoaded", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_DatabaseOlderVersionCannotBeLoaded() As String
            Get
                Return ResourceManager.GetString("LBL_DatabaseOlderVersionCannotBeLoaded", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_DataImportComplete() As String
            Get
                Return ResourceManager.GetString("LBL_DataImportComplete", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_DesignFlowRate() As String
            Get
                Return ResourceManager.GetString("LBL_DesignFlowRate", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_DragDatabaseEntriesBoilerComponents() As String
            Get
                Return ResourceManager.GetString("LBL_DragDatabaseEntriesBoilerComponents", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_DragDatabaseEntriesChilledBeamComponents() As String
            Get
                Return ResourceManager.GetString("LBL_DragDatabaseEntriesChilledBeamComponents", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_DragDatabaseEntriesDXCoilComponents() As String
            Get
                Return ResourceManager.GetString("LBL_DragDatabaseEntriesDXCoilComponents", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_DragDatabaseEntriesHPComponents() As String
            Get
                Return ResourceManager.GetString("LBL_DragDatabaseEntriesHPComponents", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_DragDatabaseEntriesRecoveryVentilatorComponents() As String
            Get
                Return ResourceManager.GetString("LBL_DragDatabaseEntriesRecoveryVentilatorComponents", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_DutyCorrectionWaterFlowRate() As String
            Get
                Return ResourceManager.GetString("LBL_DutyCorrectionWaterFlowRate", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_DutyCorrectionWaterTemperature() As String
            Get
                Return ResourceManager.GetString("LBL_DutyCorrectionWaterTemperature", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_DXCoilUnit() As String
            Get
                Return ResourceManager.GetString("LBL_DXCoilUnit", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_EfficiencyCorrectionPartLoad() As String
            Get
                Return ResourceManager.GetString("LBL_EfficiencyCorrectionPartLoad", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_EfficiencyCorrectionWaterFlowRate() As String
            Get
                Return ResourceManager.GetString("LBL_EfficiencyCorrectionWaterFlowRate", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_EnthalpyEfficiencyCorrectionFlowRate() As String
            Get
                Return ResourceManager.GetString("LBL_EnthalpyEfficiencyCorrectionFlowRate", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_FilterByCapacity() As String
            Get
                Return ResourceManager.GetString("LBL_FilterByCapacity", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_FilterByCatalog() As String
            Get
                Return ResourceManager.GetString("LBL_FilterByCatalog", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_FilterByCompatibility() As String
            Get
                Return ResourceManager.GetString("LBL_FilterByCompatibility", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_FilterByDesignFlowRate() As String
            Get
                Return ResourceManager.GetString("LBL_FilterByDesignFlowRate", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_FilterByManufacturer() As String
            Get
                Return ResourceManager.GetString("LBL_FilterByManufacturer", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_FilterByMaxAttachedUnits() As String
            Get
                Return ResourceManager.GetString("LBL_FilterByMaxAttachedUnits", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_FilterByModelName() As String
            Get
                Return ResourceManager.GetString("LBL_FilterByModelName", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_FilterByOperationMethod() As String
            Get
                Return ResourceManager.GetString("LBL_FilterByOperationMethod", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_FilterByUnitType() As String
            Get
                Return ResourceManager.GetString("LBL_FilterByUnitType", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_Finish() As String
            Get
                Return ResourceManager.GetString("LBL_Finish", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_FreshAirRate() As String
            Get
                Return ResourceManager.GetString("LBL_FreshAirRate", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_HeatingCapacity() As String
            Get
                Return ResourceManager.GetString("LBL_HeatingCapacity", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_HeatingCapacityCorrectionAirTemperature() As String
            Get
                Return ResourceManager.GetString("LBL_HeatingCapacityCorrectionAirTemperature", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_HeatingCapacityCorrectionAttachedCap() As String
            Get
                Return ResourceManager.GetString("LBL_HeatingCapacityCorrectionAttachedCap", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_HeatingCapacityCorrectionDefrost() As String
            Get
                Return ResourceManager.GetString("LBL_HeatingCapacityCorrectionDefrost", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_HeatingCapacityCorrectionPipeLength() As String
            Get
                Return ResourceManager.GetString("LBL_HeatingCapacityCorrectionPipeLength", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_HeatingCapacityCorrectionTemperature() As String
            Get
                Return ResourceManager.GetString("LBL_HeatingCapacityCorrectionTemperature", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_HeatingCapacityCorrectionTotalIndex() As String
            Get
                Return ResourceManager.GetString("LBL_HeatingCapacityCorrectionTotalIndex", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_HeatingCapacityCorrectionWaterTemperature() As String
            Get
                Return ResourceManager.GetString("LBL_HeatingCapacityCorrectionWaterTemperature", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_HeatingCapacityCorrectionWaterVolume() As String
            Get
                Return ResourceManager.GetString("LBL_HeatingCapacityCorrectionWaterVolume", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_HeatingDutyCorrectionEnteringDryBulb() As String
            Get
                Return ResourceManager.GetString("LBL_HeatingDutyCorrectionEnteringDryBulb", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_HeatingDutyCorrectionTemperature() As String
            Get
                Return ResourceManager.GetString("LBL_HeatingDutyCorrectionTemperature", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_HeatingPowerCorrectionAirTemperature() As String
            Get
                Return ResourceManager.GetString("LBL_HeatingPowerCorrectionAirTemperature", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_HeatingPowerCorrectionInternalDemand() As String
            Get
                Return ResourceManager.GetString("LBL_HeatingPowerCorrectionInternalDemand", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_HeatingPowerCorrectionTemperature() As String
            Get
                Return ResourceManager.GetString("LBL_HeatingPowerCorrectionTemperature", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_HeatingPowerCorrectionTotalIndex() As String
            Get
                Return ResourceManager.GetString("LBL_HeatingPowerCorrectionTotalIndex", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_HeatingPowerCorrectionWaterTemperature() As String
            Get
                Return ResourceManager.GetString("LBL_HeatingPowerCorrectionWaterTemperature", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_HeatingPowerCorrectionWaterVolume() As String
            Get
                Return ResourceManager.GetString("LBL_HeatingPowerCorrectionWaterVolume", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_HeatingPowerInput() As String
            Get
                Return ResourceManager.GetString("LBL_HeatingPowerInput", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_Image() As String
            Get
                Return ResourceManager.GetString("LBL_Image", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_ImportBoreholeValues() As String
            Get
                Return ResourceManager.GetString("LBL_ImportBoreholeValues", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_ImportComplete() As String
            Get
                Return ResourceManager.GetString("LBL_ImportComplete", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_Length() As String
            Get
                Return ResourceManager.GetString("LBL_Length", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_Manufacturer() As String
            Get
                Return ResourceManager.GetString("LBL_Manufacturer", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_MaxIndoorUnits() As String
            Get
                Return ResourceManager.GetString("LBL_MaxIndoorUnits", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_Model() As String
            Get
                Return ResourceManager.GetString("LBL_Model", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_ModelDescription() As String
            Get
                Return ResourceManager.GetString("LBL_ModelDescription", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_MultiSplit() As String
            Get
                Return ResourceManager.GetString("LBL_MultiSplit", resourceCulture)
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
        
        Friend ReadOnly Property LBL_NavigateToTheLocationOfTheTPDIDatabase() As String
            Get
                Return ResourceManager.GetString("LBL_NavigateToTheLocationOfTheTPDIDatabase", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_NoImportableComponentsFoundInModel() As String
            Get
                Return ResourceManager.GetString("LBL_NoImportableComponentsFoundInModel", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_NoOfAttachedUnits() As String
            Get
                Return ResourceManager.GetString("LBL_NoOfAttachedUnits", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_NoVersionInfoEnteredInDatabase() As String
            Get
                Return ResourceManager.GetString("LBL_NoVersionInfoEnteredInDatabase", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_NoVersionInfoPresentInDatabase() As String
            Get
                Return ResourceManager.GetString("LBL_NoVersionInfoPresentInDatabase", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_Number() As String
            Get
                Return ResourceManager.GetString("LBL_Number", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_NumberOfBoreholes() As String
            Get
                Return ResourceManager.GetString("LBL_NumberOfBoreholes", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_OK() As String
            Get
                Return ResourceManager.GetString("LBL_OK", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_OperationMethod() As String
            Get
                Return ResourceManager.GetString("LBL_OperationMethod", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_Passive() As String
            Get
                Return ResourceManager.GetString("LBL_Passive", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_PlantComponents() As String
            Get
                Return ResourceManager.GetString("LBL_PlantComponents", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_PreparingToAbort() As String
            Get
                Return ResourceManager.GetString("LBL_PreparingToAbort", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_PreparingToImport() As String
            Get
                Return ResourceManager.GetString("LBL_PreparingToImport", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_Progress() As String
            Get
                Return ResourceManager.GetString("LBL_Progress", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_RadiantProportion() As String
            Get
                Return ResourceManager.GetString("LBL_RadiantProportion", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_RadiantProportionCooling() As String
            Get
                Return ResourceManager.GetString("LBL_RadiantProportionCooling", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_RadiantProportionCoolingTooltip() As String
            Get
                Return ResourceManager.GetString("LBL_RadiantProportionCoolingTooltip", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_RadiantProportionHeating() As String
            Get
                Return ResourceManager.GetString("LBL_RadiantProportionHeating", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_RadiantProportionHeatingTooltip() As String
            Get
                Return ResourceManager.GetString("LBL_RadiantProportionHeatingTooltip", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_RadiantProportionTooltip() As String
            Get
                Return ResourceManager.GetString("LBL_RadiantProportionTooltip", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_RecoveryVentilators() As String
            Get
                Return ResourceManager.GetString("LBL_RecoveryVentilators", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_RemoveUnitDefinition() As String
            Get
                Return ResourceManager.GetString("LBL_RemoveUnitDefinition", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_SelectBoilers() As String
            Get
                Return ResourceManager.GetString("LBL_SelectBoilers", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_SelectChilledBeams() As String
            Get
                Return ResourceManager.GetString("LBL_SelectChilledBeams", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_SelectDatabasePath() As String
            Get
                Return ResourceManager.GetString("LBL_SelectDatabasePath", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_SelectDXCoils() As String
            Get
                Return ResourceManager.GetString("LBL_SelectDXCoils", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_SelectHeatPumps() As String
            Get
                Return ResourceManager.GetString("LBL_SelectHeatPumps", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_SelectRecoveryVentilators() As String
            Get
                Return ResourceManager.GetString("LBL_SelectRecoveryVentilators", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_SensibleEfficiencyCorrectionFlowRate() As String
            Get
                Return ResourceManager.GetString("LBL_SensibleEfficiencyCorrectionFlowRate", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_SeparationDepth() As String
            Get
                Return ResourceManager.GetString("LBL_SeparationDepth", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_SingleSplit() As String
            Get
                Return ResourceManager.GetString("LBL_SingleSplit", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_SizekW() As String
            Get
                Return ResourceManager.GetString("LBL_SizekW", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_Status() As String
            Get
                Return ResourceManager.GetString("LBL_Status", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_SystemComponents() As String
            Get
                Return ResourceManager.GetString("LBL_SystemComponents", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_TasSystemsManufacturerDataWizard() As String
            Get
                Return ResourceManager.GetString("LBL_TasSystemsManufacturerDataWizard", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_UnableToFindRecordForBoreholeType() As String
            Get
                Return ResourceManager.GetString("LBL_UnableToFindRecordForBoreholeType", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_UnitType() As String
            Get
                Return ResourceManager.GetString("LBL_UnitType", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_VRF() As String
            Get
                Return ResourceManager.GetString("LBL_VRF", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_WaterSourceHeatPump() As String
            Get
                Return ResourceManager.GetString("LBL_WaterSourceHeatPump", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_WelcomeToTheTasSystemsManufacturerDW() As String
            Get
                Return ResourceManager.GetString("LBL_WelcomeToTheTasSystemsManufacturerDW", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LBL_YouMustSelectBoreholeDataToImport() As String
            Get
                Return ResourceManager.GetString("LBL_YouMustSelectBoreholeDataToImport", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property STR_AreYouSureYouWantToAbortBefore() As String
            Get
                Return ResourceManager.GetString("STR_AreYouSureYouWantToAbortBefore", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property STR_BeamCoolingRadiantProportionMismatch() As String
            Get
                Return ResourceManager.GetString("STR_BeamCoolingRadiantProportionMismatch", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property STR_BeamHeatingRadiantProportionMismatch() As String
            Get
                Return ResourceManager.GetString("STR_BeamHeatingRadiantProportionMismatch", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property STR_BeamSchCoolingCap() As String
            Get
                Return ResourceManager.GetString("STR_BeamSchCoolingCap", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property STR_BeamSchCoolingMassFlow() As String
            Get
                Return ResourceManager.GetString("STR_BeamSchCoolingMassFlow", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property STR_BeamSchCoolingPressureDrop() As String
            Get
                Return ResourceManager.GetString("STR_BeamSchCoolingPressureDrop", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property STR_BeamSchDescription() As String
            Get
                Return ResourceManager.GetString("STR_BeamSchDescription", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property STR_BeamSchErrorStatus() As String
            Get
                Return ResourceManager.GetString("STR_BeamSchErrorStatus", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property STR_BeamSchHeatingCap() As String
            Get
                Return ResourceManager.GetString("STR_BeamSchHeatingCap", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property STR_BeamSchHeatingMassFlow() As String
            Get
                Return ResourceManager.GetString("STR_BeamSchHeatingMassFlow", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property STR_BeamSchHeatingPressureDrop() As String
            Get
                Return ResourceManager.GetString("STR_BeamSchHeatingPressureDrop", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property STR_BeamSchLength() As String
            Get
                Return ResourceManager.GetString("STR_BeamSchLength", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property STR_BeamSchModel() As String
            Get
                Return ResourceManager.GetString("STR_BeamSchModel", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property STR_BeamSchNumber() As String
            Get
                Return ResourceManager.GetString("STR_BeamSchNumber", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property STR_BeamSchType() As String
            Get
                Return ResourceManager.GetString("STR_BeamSchType", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property STR_BeamSchZone() As String
            Get
                Return ResourceManager.GetString("STR_BeamSchZone", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property STR_ChangeOperationModeMatchOutdoor() As String
            Get
                Return ResourceManager.GetString("STR_ChangeOperationModeMatchOutdoor", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property STR_ErrorOccurredDuringComponentImport() As String
            Get
                Return ResourceManager.GetString("STR_ErrorOccurredDuringComponentImport", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property STR_FanConsumptionAccountedFor() As String
            Get
                Return ResourceManager.GetString("STR_FanConsumptionAccountedFor", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property STR_ImportingUnitOntoMultiBoilerOverwriteContinue() As String
            Get
                Return ResourceManager.GetString("STR_ImportingUnitOntoMultiBoilerOverwriteContinue", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property STR_MassFlowRateBelowMin() As String
            Get
                Return ResourceManager.GetString("STR_MassFlowRateBelowMin", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property STR_NoAvailableBeamLengthCooling() As String
            Get
                Return ResourceManager.GetString("STR_NoAvailableBeamLengthCooling", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property STR_NoAvailableBeamLengthHeating() As String
            Get
                Return ResourceManager.GetString("STR_NoAvailableBeamLengthHeating", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property STR_NoSimulationDataFound() As String
            Get
                Return ResourceManager.GetString("STR_NoSimulationDataFound", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property STR_PassiveNoHeating() As String
            Get
                Return ResourceManager.GetString("STR_PassiveNoHeating", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property STR_ThisToolWillGuideYouThroughTheSteps() As String
            Get
                Return ResourceManager.GetString("STR_ThisToolWillGuideYouThroughTheSteps", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property STR_ToCompleteFinishToCompleteBack() As String
            Get
                Return ResourceManager.GetString("STR_ToCompleteFinishToCompleteBack", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
