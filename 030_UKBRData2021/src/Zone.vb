''' <summary>
''' Holds one building zone's geometry, solar, ventilation and fan-power figures for actual,
''' notional and reference cases, and delegates lighting data to a ZoneLightingDetails object in
''' CurrentLights. The read-only string properties pass that object's values through for display,
''' rounding or choosing a placeholder where needed. Serialise hands each stored figure to a
''' TPDx2021.XmlWrapper node under a fixed key. When Project.iVersion is below 7 the lighting values
''' go into the zone node one by one; otherwise CurrentLights goes as one nested entry.
''' </summary>
<ComClass()> Public Class Zone : Implements IZone, TPDx2021.IXmlSerialise

    ''' <summary>
    ''' Fixes starting values so a new zone is usable before any data is loaded: AirPermeability
    ''' starts at 5, Name and GUID get placeholder text, and TopLitSideLit starts as No_Lit. Area,
    ''' Volume, ExposedRoofArea, ActivityID and the SFP, flow-rate and FARAux figures are not
    ''' assigned, so they keep the language default of zero.
    ''' </summary>
    Public Sub New()
        dhw = 0
        InternalBlinds = False
        ActualSolarGain = 0
        SolarLimit = 0
        bSolarGainCheck = False
        bCoolingRequired = False
        AirPermeability = 5
        HeatingEmitterRadiantProportion = 0.0F
        FacadeLength = 0
        maxAltRange = 0
        Name = "Zone Name"
        GUID = "Unset"
        bRemove = False
        IsExternal = False
        IsOfficeStorageSpace = False
        IsCorridorCirculationArea = False
        TopLitSideLit = LitType.No_Lit
        HeatingEmitterRadiantProportion = 0.0F
        FARmax = 0
        FARmin = 0
        ActualFPS = 0
        ActualSCR = 0
        NotionalFPS = 0
        ReferenceFPS = 0
        WallFloorAreaRatio = 0
        ' Creating CurrentLights here matters because every lighting display property and the
        ' version 7+ serialise branch read through it without a null check.
        CurrentLights = New ZoneLightingDetails
    End Sub

    ''' <summary>
    ''' WallFloorAreaRatio is stored and serialised here but not used in any calculation in this
    ''' class.
    ''' </summary>
    Public Property WallFloorAreaRatio As Double

    Public Property CurrentLights As ZoneLightingDetails Implements IZone.CurrentLights

    Public Property dhw As Double

    Public Property InternalBlinds As Boolean
    Public Property ActualSolarGain As Double
    Public Property SolarLimit As Double
    Public Property Area As Double
    Public Property Volume As Double
    Public Property ExposedRoofArea As Double

    Public Property ActivityID As Integer

    ''' <summary>
    ''' The lighting display properties from here down read CurrentLights at call time, so they
    ''' always reflect whatever lighting object is currently assigned.
    ''' </summary>
    Public ReadOnly Property APDStr As String
        Get
            Return CurrentLights.APDStr
        End Get
    End Property
    Public ReadOnly Property DLCStr As String
        Get
            Return CurrentLights.DLCStr
        End Get
    End Property
    Public ReadOnly Property Eff100LuxStr As String
        Get
            ' A numeric value is converted to Single and rounded to two decimals, so "12.3456" is
            ' shown as "12.35". Non-numeric text such as a placeholder is returned unchanged.
            If IsNumeric(CurrentLights.Eff100LuxStr) Then
                Return Math.Round(CSng(CurrentLights.Eff100LuxStr), 2).ToString
            Else
                Return CurrentLights.Eff100LuxStr
            End If
        End Get
    End Property
    Public ReadOnly Property MinPercStr As String
        Get
            Return CurrentLights.MinPercStr
        End Get
    End Property
    Public ReadOnly Property DLFStr As String
        Get
            Return CurrentLights.DLFStr
        End Get
    End Property
    ''' <summary>
    ''' Unlike the other pass-throughs, this converts the numeric NCMTargetIlluminance to text here.
    ''' </summary>
    Public ReadOnly Property TargetIlluminance As String
        Get
            Return CurrentLights.NCMTargetIlluminance.ToString
        End Get
    End Property
    Public ReadOnly Property ParaPwrStr As String
        Get
            Return CurrentLights.ParaPwrStr
        End Get
    End Property
    Public ReadOnly Property SensorTimerStr As String
        Get
            Return CurrentLights.SensorTimerStr
        End Get
    End Property
    Public ReadOnly Property AreaCutStr As String
        Get
            Return CurrentLights.AreaCutStr
        End Get
    End Property
    ''' <summary>
    ''' Efficacy is shown only when the efficacy lighting function is on; otherwise the result is
    ''' "-".
    ''' </summary>
    Public ReadOnly Property EffStr As String
        Get
            Dim r As String = ""
            If CurrentLights.bEfficacyLightingFunc Then
                ' A user-defined lamp uses the zone's own LampEfficacy value. Any other lamp type
                ' is looked up from the lamp type, this zone's TopLitSideLit setting and the
                ' project's modular flag and country, so changing any of those can change the text
                ' shown.
                If CurrentLights.LampType = ZoneLampType.UserDefined Then
                    r = CurrentLights.LampEfficacy
                Else
                    r = LampTypeEfficacyLookup(CurrentLights.LampType, TopLitSideLit, Project.bModular, Project.Country)
                End If
            Else
                r = "-"
            End If
            Return r
        End Get
    End Property
    Public ReadOnly Property DispEffStr As String
        Get
            Return CurrentLights.DispEffStr
        End Get
    End Property
    Public ReadOnly Property DispATSStr As String
        Get
            Return CurrentLights.DispATSStr
        End Get
    End Property
    ''' <summary>
    ''' Returns the raw numeric design illuminance rather than a string, unlike the neighbouring
    ''' display properties.
    ''' </summary>
    Public ReadOnly Property DesignIll As Double
        Get
            Return CurrentLights.DesignIlluminance
        End Get
    End Property

    ''' <summary>
    ''' The Actual, Notional and Reference triples hold the same quantity for the three cases and
    ''' are serialised as separate keys.
    ''' </summary>
    Public Property ActualFPS As Double
    Public Property NotionalFPS As Double
    Public Property ReferenceFPS As Double

    Public Property ActualSystemSFP As Double
    Public Property NotionalSystemSFP As Double
    Public Property ReferenceSystemSFP As Double

    Public Property ActualAdditionalExtractFPS As Double
    Public Property NotionalAdditionalExtractFPS As Double
    Public Property ReferenceAdditionalExtractFPS As Double


    Public Property ActualAdditionalExtractSFP As Double
    Public Property NotionalAdditionalExtractSFP As Double
    Public Property ReferenceAdditionalExtractSFP As Double


    Public Property ActualAdditionalExtractFlowRate As Double
    Public Property NotionalAdditionalExtractFlowRate As Double
    Public Property ReferenceAdditionalExtractFlowRate As Double


    Public Property ActualSCR As Double
    Public Property ActualGroupSCR As Double

    Public Property NotionalSCR As Double
    Public Property ActualFARAux As Double
    Public Property NotionalFARAux As Double
    Public Property ReferenceFARAux As Double

    Public Property FARmax As Double
    Public Property FARmin As Double

    ''' <summary>
    ''' Feeds the efficacy lookup in EffStr as well as being serialised through SerialiseEnum.
    ''' </summary>
    Public Property TopLitSideLit As LitType Implements IZone.TopLitSideLit

    Public Property Name As String
    Public Property GUID As String
    ''' <summary>
    ''' Only stored and serialised here; nothing in this class acts on the flag.
    ''' </summary>
    Public Property bRemove As Boolean
    Public Property IsOfficeStorageSpace As Boolean Implements IZone.IsOfficeStorageSpace
    Public Property IsCorridorCirculationArea As Boolean
    Public Property IsExternal As Boolean
    Public Property bSolarGainCheck As Boolean
    Public Property bCoolingRequired As Boolean
    Public Property AirPermeability As Double

    Public Property HeatingEmitterRadiantProportion As Single

    Public Property FacadeLength As Double
    ''' <summary>
    ''' FacadeLength and maxAltRange are not passed to the node in Serialise.
    ''' </summary>
    Public Property maxAltRange As Double

#Region "IXmlSerialise"
    ''' <summary>
    ''' Each value is handed to the node under a literal key, so renaming a key changes the XML name
    ''' independently of the property name. Enums go through SerialiseEnum rather than Serialise.
    ''' </summary>
    Public Sub Serialise(node As TPDx2021.XmlWrapper) Implements TPDx2021.IXmlSerialise.Serialise, IZone.Serialise
        node.Serialise("Name", Name)
        node.Serialise("GUID", GUID)
        node.Serialise("bRemove", bRemove)
        node.Serialise("IsExternal", IsExternal)
        node.Serialise("IsOfficeStorageSpace", IsOfficeStorageSpace)
        node.Serialise("IsCorridorCirculationArea", IsCorridorCirculationArea)
        node.SerialiseEnum("TopLitSideLit", TopLitSideLit)
        node.Serialise("dhw", dhw)
        node.Serialise("WallFloorAreaRatio", WallFloorAreaRatio)

        node.Serialise("ActivityID", ActivityID)

        node.Serialise("FARmax", FARmax)
        node.Serialise("FARmin", FARmin)


        node.Serialise("ActualFPS", ActualFPS)
        node.Serialise("NotionalFPS", NotionalFPS)
        node.Serialise("ReferenceFPS", ReferenceFPS)

        node.Serialise("ActualSCR", ActualSCR)
        node.Serialise("ActualGroupSCR", ActualGroupSCR)

        node.Serialise("Area", Area)
        node.Serialise("Volume", Volume)
        node.Serialise("ExposedRoofArea", ExposedRoofArea)

        node.Serialise("SolarLimit", SolarLimit)
        node.Serialise("ActualSolarGain", ActualSolarGain)

        node.Serialise("InternalBlinds", InternalBlinds)

        node.Serialise("bSolarGainCheck", bSolarGainCheck)
        node.Serialise("bCoolingRequired", bCoolingRequired)

        node.Serialise("AirPermeability", AirPermeability)
        node.Serialise("HeatingEmitterRadiantProportion", HeatingEmitterRadiantProportion)


        node.Serialise("ActualAdditionalExtractFPS", ActualAdditionalExtractFPS)
        node.Serialise("NotionalAdditionalExtractFPS", NotionalAdditionalExtractFPS)
        node.Serialise("ReferenceAdditionalExtractFPS", ReferenceAdditionalExtractFPS)


        node.Serialise("ActualSystemSFP", ActualSystemSFP)
        node.Serialise("NotionalSystemSFP", NotionalSystemSFP)
        node.Serialise("ReferenceSystemSFP", ReferenceSystemSFP)


        node.Serialise("ActualAdditionalExtractSFP", ActualAdditionalExtractSFP)
        node.Serialise("NotionalAdditionalExtractSFP", NotionalAdditionalExtractSFP)
        node.Serialise("ReferenceAdditionalExtractSFP", ReferenceAdditionalExtractSFP)


        node.Serialise("NotionalSCR", NotionalSCR)
        node.Serialise("ActualFARAux", ActualFARAux)
        node.Serialise("NotionalFARAux", NotionalFARAux)
        node.Serialise("ReferenceFARAux", ReferenceFARAux)


        node.Serialise("ActualAdditionalExtractFlowRate", ActualAdditionalExtractFlowRate)
        node.Serialise("NotionalAdditionalExtractFlowRate", NotionalAdditionalExtractFlowRate)
        node.Serialise("ReferenceAdditionalExtractFlowRate", ReferenceAdditionalExtractFlowRate)

        ' For project versions below 7, each lighting value is written flat under its own key in
        ' the zone node. Some keys differ from the property names: TargetIlluminance holds
        ' NCMTargetIlluminance, PhotocellClock holds PhotocellOnTimerClock, and AreaCutoff holds
        ' AreaCutOff.
        If Project.iVersion < 7 Then
            node.Serialise("bBackSpaceSensor", CurrentLights.bBackSpaceSensor)
            node.Serialise("bEfficacyLightingFunc", CurrentLights.bEfficacyLightingFunc)
            node.Serialise("LampEfficiencyPer100Lux", CurrentLights.LampEfficiencyPer100Lux)
            node.Serialise("LampGeneralPowerDensity", CurrentLights.LampGeneralPowerDensity)
            node.Serialise("LampEfficacy", CurrentLights.LampEfficacy)
            node.SerialiseEnum("LampType", CurrentLights.LampType)
            node.SerialiseEnum("APD", CurrentLights.APD)
            node.SerialiseEnum("DaylightControl", CurrentLights.DaylightControl)
            node.Serialise("MinimumPercentage", CurrentLights.MinimumPercentage)
            node.Serialise("DesignIlluminance", CurrentLights.DesignIlluminance)
            node.Serialise("TargetIlluminance", CurrentLights.NCMTargetIlluminance)
            node.Serialise("ParasiticPower", CurrentLights.ParasiticPower)
            node.Serialise("PhotocellClock", CurrentLights.PhotocellOnTimerClock)
            node.Serialise("AreaCutoff", CurrentLights.AreaCutOff)
            node.Serialise("bUserDaylightFactor", CurrentLights.bUserDaylightFactor)
            node.Serialise("UserDaylightFactor", CurrentLights.UserDaylightFactor)
            node.Serialise("DesignDaylightFactor", CurrentLights.DesignDaylightFactor)
            node.Serialise("NotionalDaylightFactor", CurrentLights.NotionalDaylightFactor)
            node.Serialise("ReferenceDaylightFactor", CurrentLights.ReferenceDaylightFactor)
            node.Serialise("DisplayLightingLampEfficacy", CurrentLights.DisplayLightingLampEfficacy)
            node.Serialise("DisplayLightingATS", CurrentLights.DisplayLightingATS)
            node.Serialise("MaintenanceFactor", CurrentLights.MaintenanceFactor)
            node.Serialise("bConstantIlluminanceControl", CurrentLights.bConstantIlluminanceControl)
        Else
            node.Serialise("CurrentLights", CurrentLights)
        End If
    End Sub

#End Region

End Class
