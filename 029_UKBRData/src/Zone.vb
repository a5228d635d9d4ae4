' Holds one zone's calculated results and settings: geometry, activity, solar gain checks, fan
' power, daylight ratios, air permeability and lighting. It writes them to XML through
' IXmlSerialise. Lighting values are kept in a ZoneLightingDetails object, and the display-string
' properties hand off to it. EffStr works out a lamp efficacy, using the project-level modular
' flag and country for non-user lamps. Serialise writes every field in a fixed order. It stores
' the lighting as flat elements when Project.iVersion is below 7, and as one nested CurrentLights
' element otherwise.
Option Strict On
Option Explicit On

Imports TPDx

''' <summary>
''' ComClass exposes the public members of this class to COM clients as well as to .NET callers.
''' </summary>
<ComClass()> _
Public Class Zone
    Implements IXmlSerialise

    Private dhwField As Double = 0

#Region "Public Lighting Info (mostly from CurrentLights)"
    Public ReadOnly Property APDStr() As String
        Get
            Return CurrentLights.APDStr
        End Get
    End Property
    Public ReadOnly Property DLCStr() As String
        Get
            Return CurrentLights.DLCStr
        End Get
    End Property
    ''' <summary>
    ''' Numeric text is converted to Single and rounded to two places, so "3.14159" is shown as
    ''' "3.14". Both IsNumeric and CSng read the text using the current culture.
    ''' </summary>
    Public ReadOnly Property Eff100LuxStr() As String
        Get
            If (IsNumeric(CurrentLights.Eff100LuxStr)) Then
                Return Math.Round(CSng(CurrentLights.Eff100LuxStr), 2).ToString()
            Else
                Return CurrentLights.Eff100LuxStr 'Probably not applicable
            End If
        End Get
    End Property
    Public ReadOnly Property MinPercStr() As String
        Get
            Return CurrentLights.MinPercStr
        End Get
    End Property
    Public ReadOnly Property DLFStr() As String
        Get
            Return CurrentLights.DLFStr
        End Get
    End Property
    Public ReadOnly Property TargetIlluminance() As String
        Get
            ' Unlike the neighbouring properties, this value is numeric in CurrentLights and is
            ' converted here with the default ToString.
            Return CurrentLights.TargetIlluminance.ToString()
        End Get
    End Property
    Public ReadOnly Property ParaPwrStr() As String
        Get
            Return CurrentLights.ParaPwrStr
        End Get
    End Property
    Public ReadOnly Property SensorTimerStr() As String
        Get
            Return CurrentLights.SensorTimerStr
        End Get
    End Property
    Public ReadOnly Property AreaCutStr() As String
        Get
            Return CurrentLights.AreaCutStr
        End Get
    End Property
    Public ReadOnly Property DispEffStr() As String
        Get
            Return CurrentLights.DispEffStr
        End Get
    End Property
    Public ReadOnly Property DispATSStr() As String
        Get
            Return CurrentLights.DispATSStr
        End Get
    End Property
    ''' <summary>
    ''' Returns the raw number, not a formatted string as the other properties in this region do.
    ''' </summary>
    Public ReadOnly Property DesignIll() As Double
        Get
            Return CurrentLights.DesignIlluminance
        End Get
    End Property

#End Region


    Private WallFloorAreaRatioField As Double = 0
    ''' <summary>
    ''' Created at construction so the lighting properties work on a new zone. The setter can
    ''' replace the whole object, and every lighting property reads whichever object is current at
    ''' the time of the call.
    ''' </summary>
    Private CurrentLightingDetailsField As New ZoneLightingDetails()

    Public Property WallFloorAreaRatio() As Double
        Get
            Return WallFloorAreaRatioField
        End Get
        Set(ByVal value As Double)
            WallFloorAreaRatioField = value
        End Set
    End Property


    'Lighting
    Public Property CurrentLights() As ZoneLightingDetails
        Get
            Return CurrentLightingDetailsField
        End Get
        Set(ByVal value As ZoneLightingDetails)
            CurrentLightingDetailsField = value
        End Set
    End Property

    Public Property dhw() As Double
        Get
            Return dhwField
        End Get
        Set(ByVal value As Double)
            dhwField = value
        End Set
    End Property

    Private InternalBlindsField As Boolean = False
    Public Property InternalBlinds() As Boolean
        Get
            Return InternalBlindsField
        End Get
        Set(ByVal value As Boolean)
            InternalBlindsField = value
        End Set
    End Property

    Private ActualSolarGainField As Double = 0

    Public Property ActualSolarGain() As Double
        Get
            Return ActualSolarGainField
        End Get
        Set(ByVal value As Double)
            ActualSolarGainField = value
        End Set
    End Property

    Private SolarLimitField As Double = 0


    Public Property SolarLimit() As Double
        Get
            Return SolarLimitField
        End Get
        Set(ByVal value As Double)
            SolarLimitField = value
        End Set
    End Property


    ''' <summary>
    ''' Area, Volume and ExposedRoofArea have no initialiser, so they start at 0, the language
    ''' default for Double.
    ''' </summary>
    Private AreaField As Double
    Public Property Area() As Double
        Get
            Return AreaField
        End Get
        Set(ByVal value As Double)
            AreaField = value
        End Set
    End Property

    Private VolumeField As Double
    Public Property Volume() As Double
        Get
            Return VolumeField
        End Get
        Set(ByVal value As Double)
            VolumeField = value
        End Set
    End Property

    Private ExposedRoofAreaField As Double
    Public Property ExposedRoofArea() As Double
        Get
            Return ExposedRoofAreaField
        End Get
        Set(ByVal value As Double)
            ExposedRoofAreaField = value
        End Set
    End Property


    Private ActivityIDField As Integer
    Public Property ActivityID() As Integer
        Get
            Return ActivityIDField
        End Get
        Set(ByVal value As Integer)
            ActivityIDField = value
        End Set
    End Property


    Private ActualFPSField As Double = 0
    Public Property ActualFPS() As Double
        Get
            Return ActualFPSField
        End Get
        Set(ByVal value As Double)
            ActualFPSField = value
        End Set
    End Property


    Private NotionalFPSField As Double = 0
    Private ReferenceFPSField As Double = 0
    Private ActualSCRField As Double = 0
    ''' <summary>
    ''' Also has no initialiser, so it starts at 0 like the fan power and SCR fields above it.
    ''' </summary>
    Private ActualGroupSCRField As Double
    Public Property NotionalFPS() As Double
        Get
            Return NotionalFPSField
        End Get
        Set(ByVal value As Double)
            NotionalFPSField = value
        End Set
    End Property
    Public Property ReferenceFPS() As Double
        Get
            Return ReferenceFPSField
        End Get
        Set(ByVal value As Double)
            ReferenceFPSField = value
        End Set
    End Property
    Public Property ActualSCR() As Double
        Get
            Return ActualSCRField
        End Get
        Set(ByVal value As Double)
            ActualSCRField = value
        End Set
    End Property
    Public Property ActualGroupSCR() As Double
        Get
            Return ActualGroupSCRField
        End Get
        Set(ByVal value As Double)
            ActualGroupSCRField = value
        End Set
    End Property

    Private FARmaxField As Double = 0
    Private FARminField As Double = 0
    Private FARlowerField As Double = 0

    Public Property FARmax() As Double
        Get
            Return FARmaxField
        End Get
        Set(ByVal value As Double)
            FARmaxField = value
        End Set
    End Property
    Public Property FARmin() As Double
        Get
            Return FARminField
        End Get
        Set(ByVal value As Double)
            FARminField = value
        End Set
    End Property
    Public Property FARlower() As Double
        Get
            Return FARlowerField
        End Get
        Set(ByVal value As Double)
            FARlowerField = value
        End Set
    End Property


    ''' <summary>
    ''' Starts as No_Lit. EffStr passes this value into the default lamp efficacy lookup.
    ''' </summary>
    Private TopLitSideLitField As LitType = LitType.No_Lit
    Public Property TopLitSideLit() As LitType
        Get
            Return TopLitSideLitField
        End Get
        Set(ByVal value As LitType)
            TopLitSideLitField = value
        End Set
    End Property


    ''' <summary>
    ''' Placeholder text is used until real values are assigned. These defaults are what Serialise
    ''' writes for a zone that was never named or given a GUID.
    ''' </summary>
    Private NameField As String = "Zone Name"
    Private GUIDField As String = "Unset"
    Private bRemoveField As Boolean = False
    Private IsExternalField As Boolean = False
    Private IsOfficeStorageSpaceField As Boolean = False
    Private IsCorridorCirculationAreaField As Boolean = False

    Public Property Name() As String
        Get
            Return NameField
        End Get
        Set(ByVal value As String)
            NameField = value
        End Set
    End Property

    Public Property GUID() As String
        Get
            Return GUIDField
        End Get
        Set(ByVal value As String)
            GUIDField = value
        End Set
    End Property


    Public Property bRemove() As Boolean
        Get
            Return bRemoveField
        End Get
        Set(ByVal value As Boolean)
            bRemoveField = value
        End Set
    End Property

    Public Property IsOfficeStorageSpace() As Boolean
        Get
            Return IsOfficeStorageSpaceField
        End Get
        Set(ByVal value As Boolean)
            IsOfficeStorageSpaceField = value
        End Set
    End Property
    Public Property IsCorridorCirculationArea() As Boolean
        Get
            Return IsCorridorCirculationAreaField
        End Get
        Set(ByVal value As Boolean)
            IsCorridorCirculationAreaField = value
        End Set
    End Property

    Public Property IsExternal() As Boolean
        Get
            Return IsExternalField
        End Get
        Set(ByVal value As Boolean)
            IsExternalField = value
        End Set
    End Property

    Private bSolarGainCheckField As Boolean = False
    Public Property bSolarGainCheck() As Boolean
        Get
            Return bSolarGainCheckField
        End Get
        Set(ByVal value As Boolean)
            bSolarGainCheckField = value
        End Set
    End Property

    Private bCoolingRequiredField As Boolean = False
    Public Property bCoolingRequired() As Boolean
        Get
            Return bCoolingRequiredField
        End Get
        Set(ByVal value As Boolean)
            bCoolingRequiredField = value
        End Set
    End Property

    ''' <summary>
    ''' Stored as Double with a default of 5, but exposed as Single. The getter narrows the value
    ''' and the setter widens it, so a value set through the property reads back unchanged.
    ''' Serialise writes the Double field.
    ''' </summary>
    Private AirPermeabilityField As Double = 5
    Public Property AirPermeability() As Single
        Get
            Return CSng(AirPermeabilityField)
        End Get
        Set(ByVal value As Single)
            AirPermeabilityField = value
        End Set
    End Property

    Private HeatingEmitterRadiantProportionField As Single = 0
    Public Property HeatingEmitterRadiantProportion() As Single
        Get
            Return HeatingEmitterRadiantProportionField
        End Get
        Set(ByVal value As Single)
            HeatingEmitterRadiantProportionField = value
        End Set
    End Property

    ''' <summary>
    ''' Shows "-" when bEfficacyLightingFunc is off. When it is on, a User lamp type shows the
    ''' entered LampEfficacy. Every other lamp type is looked up from the lamp type, this zone's
    ''' TopLitSideLit, and the project's bModular and Country values.
    ''' </summary>
    Public ReadOnly Property EffStr() As String
        Get
            Dim temp As String
            ' Every branch below assigns temp, so this empty string is never returned.
            temp = ""
            If CurrentLights.bEfficacyLightingFunc Then
                Select Case CurrentLights.LampType
                    Case ZoneLampType.User
                        temp = CStr(CurrentLights.LampEfficacy)
                    Case Else
                        temp = CStr(Functions.LampTypeEfficacyLookup( _
                        CurrentLights.LampType, TopLitSideLit, Project.bModular, Project.Country))
                        'Default
                End Select
            Else
                temp = "-"
            End If
            Return temp
        End Get
    End Property


    ''' <summary>
    ''' Writes each field under a fixed key, in a fixed order. Most keys match the property names.
    ''' Changing a key string changes the XML written for that value.
    ''' </summary>
    Public Sub Serialise(node As XmlWrapper) Implements TPDx.IXmlSerialise.Serialise


        node.Serialise("Name", NameField)
        node.Serialise("GUID", GUIDField)
        node.Serialise("bRemove", bRemoveField)
        node.Serialise("IsExternal", IsExternalField)
        node.Serialise("IsOfficeStorageSpace", IsOfficeStorageSpaceField)
        node.Serialise("IsCorridorCirculationArea", IsCorridorCirculationAreaField)
        ' Enum fields go through the generic SerialiseEnum so that the element is handled as that
        ' enum type.
        node.SerialiseEnum(Of LitType)("TopLitSideLit", TopLitSideLitField)
        node.Serialise("dhw", dhwField)
        node.Serialise("WallFloorAreaRatio", WallFloorAreaRatioField)
        node.Serialise("ActivityID", ActivityIDField)

        node.Serialise("FARmax", FARmaxField)
        node.Serialise("FARmin", FARminField)
        node.Serialise("FARlower", FARlowerField)

        node.Serialise("ActualFPS", ActualFPSField)
        node.Serialise("NotionalFPS", NotionalFPSField)
        node.Serialise("ReferenceFPS", ReferenceFPSField)

        node.Serialise("ActualSCR", ActualSCRField)
        node.Serialise("ActualGroupSCR", ActualGroupSCRField)

        node.Serialise("Area", AreaField)
        node.Serialise("Volume", VolumeField)
        node.Serialise("ExposedRoofArea", ExposedRoofAreaField)

        'Solar gain criteria
        node.Serialise("SolarLimit", SolarLimitField)
        node.Serialise("ActualSolarGain", ActualSolarGainField)
        node.Serialise("InternalBlinds", InternalBlindsField)
        node.Serialise("bSolarGainCheck", bSolarGainCheckField)

        node.Serialise("bCoolingRequired", bCoolingRequiredField)

        ' This is the Double backing field, not the Single AirPermeability property, so the full
        ' stored precision is written.
        node.Serialise("AirPermeability", AirPermeabilityField)
        node.Serialise("HeatingEmitterRadiantProportion", HeatingEmitterRadiantProportionField)

        ' For iVersion below 7, 25 lighting values are written as separate elements directly in
        ' the zone node. For 7 and above, the same details are written as the single CurrentLights
        ' element at the else branch.
        If Project.iVersion < 7 Then
            node.Serialise("bBackSpaceSensor", CurrentLights.bBackSpaceSensor)
            node.Serialise("bEfficacyLightingFunc", CurrentLights.bEfficacyLightingFunc)
            node.Serialise("LampEfficiencyPer100Lux", CurrentLights.LampEfficiencyPer100Lux)
            node.Serialise("LampGeneralPowerDensity", CurrentLights.LampGeneralPowerDensity)
            node.Serialise("LampEfficacy", CurrentLights.LampEfficacy)

            node.SerialiseEnum(Of ZoneLampType)("LampType", CurrentLights.LampType)
            node.SerialiseEnum(Of APDType)("APD", CurrentLights.APD)
            node.SerialiseEnum(Of DaylightControlType)("DaylightControl", CurrentLights.DaylightControl)

            node.Serialise("MinimumPercentage", CurrentLights.MinimumPercentage)
            node.Serialise("DesignIlluminance", CurrentLights.DesignIlluminance)
            node.Serialise("TargetIlluminance", CurrentLights.TargetIlluminance)

            node.Serialise("MinIlluminance", CurrentLights.MinIlluminance)
            node.Serialise("ParasiticPower", CurrentLights.ParasiticPower)
            ' The key "PhotocellClock" differs from the property name PhotocellOnTimerClock.
            ' Renaming the property leaves this key unchanged.
            node.Serialise("PhotocellClock", CurrentLights.PhotocellOnTimerClock)


            ' The key "AreaCutoff" is spelled differently from the property AreaCutOff, so the key
            ' string must be kept as it is.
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

            node.Serialise("NotionalParasiticPower", CurrentLights.NotionalParasiticPower)
        Else
            ' For iVersion 7 and above, the whole ZoneLightingDetails object is handed to the
            ' wrapper under one "CurrentLights" key, replacing the flat elements written above.
            node.Serialise("CurrentLights", CurrentLights)
        End If

    End Sub

End Class
