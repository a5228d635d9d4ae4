Imports System.Runtime.InteropServices
Imports TPDx

''' <summary>Represents a DesignSpace Zone Object</summary>
Public Class Zone
    Implements IXmlSerialise, _Zone

#Region "General Serialised Fields"

    ''' <summary>Zone Name</summary>
    ''' <value>String</value>
    <ComVisible(True)> Public Property Name As String = "Zone Name"
    ''' <summary>Unique Identifier</summary>
    ''' <value>String</value>
    <ComVisible(True)> Public Property GUID As String = "Unset"
    ''' <summary>Tagged for removal</summary>
    ''' <value>Boolean</value>
    <ComVisible(True)> Public Property bRemove As Boolean = False

    ''' <summary>Indicates External</summary>
    ''' <value>Boolean</value>
    <ComVisible(True)> Public Property IsExternal As Boolean = False
    ''' <summary>Indicates if Office or Storage Space</summary>
    ''' <value>Boolean</value>
    <ComVisible(True)> Public Property IsOfficeStorageSpace As Boolean = False
    ''' <summary>Indicates if Corridor/Circulation</summary>
    ''' <value>Boolean</value>
    <ComVisible(True)> Public Property IsCorridorCirculationArea As Boolean = False

    ''' <summary>Lit indicator</summary>
    ''' <value>Enum Lit Type</value>
    <ComVisible(False)> Public Property TopLitSideLit As LitType = LitType.No_Lit


    ''' <summary>Domestic hot water</summary>
    ''' <value>Double</value>
    <ComVisible(False)> Public Property dhw As Double = 0.0

    ''' <summary>Floor area divided by wall height</summary>
    ''' <value>Double</value>
    <ComVisible(False)> Public Property WallFloorAreaRatio As Double = 0

#End Region

#Region "Lighting Serialised Fields"
    ''' <summary>Backspace Sensor</summary>
    ''' <value>Boolean</value>
    <ComVisible(True)> Public Property bBackSpaceSensor As Boolean = False

    ''' <summary>Indicates if Lumination is used</summary>
    ''' <value>Boolean</value>
    <ComVisible(True)> Public Property bEfficacyLightingFunc As Boolean = True

    ''' <summary>Lamp Efficiency per 100 lux</summary>
    ''' <value>Double</value>
    <ComVisible(True)> Public Property LampEfficiencyPer100Lux As Double = 0

    ''' <summary>Lamp Efficacy lumens/circuit watt</summary>
    ''' <value>Double</value>
    <ComVisible(True)> Public Property LampEfficacy As Double = 55

    ''' <summary>Lamp Type</summary>
    ''' <value>Enum</value>
    <ComVisible(False)> Public Property LampType As ZoneLampType = ZoneLampType.UserDefined

    ''' <summary>Auto Presence Detection</summary>
    ''' <value>Enum APD Type</value>
    <ComVisible(False)> Public Property APD As APDType = APDType.None

    ''' <summary>Daylight Control</summary>
    ''' <value>Enum DayLight Control</value>
    <ComVisible(False)> Public Property DaylightControl As DaylightControlType = DaylightControlType.None

    ''' <summary>Minimum Percentage</summary>
    ''' <value>Double</value>
    <ComVisible(True)> Public Property MinimumPercentage As Double = 100

    ''' <summary>Target Illuminance lux</summary>
    ''' <value>Double</value>
    <ComVisible(True)> Public Property TargetIlluminance As Double = 100

    ''' <summary>Minimum Illuminance</summary>
    ''' <value>Double</value>
    <ComVisible(True)> Public Property MinIlluminance As Double = 0

    ''' <summary>Detection of Parasitic Power lumens</summary>
    ''' <value>Double</value>
    <ComVisible(True)> Public Property ParasiticPower As Double = 0.3

    ''' <summary>Indicates in Photocell on/off timer clock</summary>
    ''' <value>Boolean</value>
    <ComVisible(False)> Public Property PhotocellOnTimerClock As Boolean = False

    ''' <summary>Area Cut off</summary>
    ''' <value>Double</value>
    <ComVisible(True)> Public Property AreaCutOff As Double = 30

    ''' <summary>Indicates if User defined or design</summary>
    ''' <value>Boolean</value>
    <ComVisible(True)> Public Property bUserDaylightFactor As Boolean = False

    ''' <summary>User Defined Day Light factor</summary>
    ''' <value>Double</value>
    <ComVisible(True)> Public Property UserDaylightFactor As Double = 0


    ''' <summary>Design Daylight factor</summary>
    ''' <value>Double</value>
    <ComVisible(False)> Public Property DesignDaylightFactor As Double = 0

    ''' <summary>Notional Daylight factor</summary>
    ''' <value>Double</value>
    <ComVisible(False)> Public Property NotionalDaylightFactor As Double = 0

    ''' <summary>Daylight Factor</summary>
    ''' <value>Double</value>
    <ComVisible(False)> Public Property ReferenceDaylightFactor As Double = 0

    ''' <summary>Display Lighting Lamp Efficacy</summary>
    ''' <value>Double</value>
    <ComVisible(True)> Public Property DisplayLightingLampEfficacy As Double = 0

    ''' <summary>Indicates in Display Lighting Areas Treatment as Single Area</summary>
    ''' <value>Boolean</value>
    <ComVisible(True)> Public Property DisplayLightingATS As Boolean = False

    ''' <summary>ID for Activity from looked up value from Exposed Surface Area calculation</summary>
    ''' <value>Integer</value>
    <ComVisible(True)> Public Property ActivityID As Integer
#End Region

#Region "HVAC Serialised Fields"
    ''' <summary>Notional Parasitic Power</summary>
    ''' <value>Double</value>
    <ComVisible(True)> Public Property NotionalParasiticPower As Double = 0

    ''' <summary>FAR maximum</summary>
    ''' <value>Double</value>
    <ComVisible(True)> Public Property FARmax As Double = 0
    ''' <summary>FAR minimum</summary>
    ''' <value>Double</value>
    <ComVisible(True)> Public Property FARmin As Double = 0
    ''' <summary>FAR lower</summary>
    ''' <value>Double</value>
    <ComVisible(True)> Public Property FARlower As Double = 0

    ''' <summary>Actual Floor power density W/m2</summary>
    ''' <value>Double</value>
    <ComVisible(True)> Public Property ActualFPS As Double = 0
    ''' <summary>Actual Solar Control</summary>
    ''' <value>Double</value>
    <ComVisible(True)> Public Property ActualSCR As Double = 0


    ''' <summary>Notional Floor power density W/m2</summary>
    ''' <value>Double</value>
    <ComVisible(True)> Public Property NotionalFPS As Double = 0
    ''' <summary>Benchmark FPS W/m2</summary>
    ''' <value>Double</value>
    <ComVisible(True)> Public Property ReferenceFPS As Double = 0
#End Region

#Region "HVAC TADs Serialised Fields"

    ''' <summary>Actual Group Solar Control Ratio</summary>
    ''' <value>Double</value>
    <ComVisible(True)> Public Property ActualGroupSCR As Double
#End Region

#Region "Serialised Fields used from TADs for Ex Surface Area Calc"

    ''' <summary>Area</summary>
    ''' <value>Double</value>
    <ComVisible(True)> Public Property Area As Double

    ''' <summary>Volume</summary>
    ''' <value>Double</value>
    <ComVisible(True)> Public Property Volume As Double

    ''' <summary>Exposed Roof Area</summary>
    ''' <value>Double</value>
    <ComVisible(True)> Public Property ExposedRoofArea As Double

#End Region

#Region "SolarGain stuff"
    ''' <summary>Solar Limit External Peak</summary>
    ''' <value>Double</value>
    <ComVisible(False)> Public Property SolarLimit As Double = 0
    ''' <summary>Actual Solar Gain calced in PRC</summary>
    ''' <value>Double</value>
    <ComVisible(False)> Public Property ActualSolarGain As Double = 0
    ''' <summary>Internal Blinds used</summary>
    ''' <value>Boolean</value>
    <ComVisible(False)> Public Property InternalBlinds As Boolean = False
    ''' <summary>Indicates at least one Lighting or HVAC item has
    ''' been set to calculate Solar Insolation based on Peak</summary>
    ''' <value>Boolean</value>
    <ComVisible(True)> Public Property bSolarGainCheck As Boolean = False

    ''' <summary>
    ''' Indicates through Solar Gain calculation that cooling in the Zone is required</summary>
    ''' <value>Boolean</value>
    <ComVisible(False)> Public Property bCoolingRequired As Boolean = False
#End Region

#Region "Display strings for results pages"

    ''' <summary>
    ''' Return APD enum as a string
    ''' </summary>
    <ComVisible(False)> Public ReadOnly Property APDStr As String
        Get
            ' Any APD value not listed below leaves the result empty rather than "-". A new
            ' APDType member needs a case here to be shown.
            Dim rtn As String = ""
            Select Case APD
                Case APDType.AutoOn_AutoOff
                    rtn = "AOn/AOff"
                Case APDType.AutoOn_Dimmed
                    rtn = "AOn/Dim"
                Case APDType.ManualOn_AutoOff
                    rtn = "MOn/AOff"
                Case APDType.ManualOn_Dimmed
                    rtn = "MOn/Dim"
                Case APDType.None
                    rtn = "None"
            End Select
            Return rtn
        End Get
    End Property

    ''' <summary>
    ''' Return Daylight Control enum as a string
    ''' </summary>
    <ComVisible(False)> Public ReadOnly Property DLCStr As String
        Get
            ' Any DaylightControl value not listed below yields an empty string. A new
            ' DaylightControlType member needs a case here.
            Dim rtn As String = ""

            Select Case DaylightControl
                Case DaylightControlType.Manual
                    rtn = "Man"
                Case DaylightControlType.None
                    rtn = "None"
                Case DaylightControlType.PhotocellDimming
                    rtn = "PCDim"
                Case DaylightControlType.PhotocellOnOff
                    rtn = "PCOn/Off"
            End Select
            Return rtn
        End Get
    End Property

    ''' <summary>
    ''' Return efficacy or lamp type based efficacy as a string
    ''' </summary>
    <ComVisible(False)> Public ReadOnly Property EffStr As String
        Get
            ' When bEfficacyLightingFunc is True, this column shows a number and Eff100LuxStr
            ' shows "-". When it is False, the two swap, so exactly one of the pair ever carries a
            ' value.
            Dim rtn As String = ""
            If bEfficacyLightingFunc = True Then
                If LampType = ZoneLampType.UserDefined Then
                    ' The Double is converted to a String implicitly using the current culture.
                    ' For example, the default 55 gives "55".
                    rtn = LampEfficacy
                Else
                    ' For a non-user lamp type, the efficacy comes from the lookup and not from
                    ' LampEfficacy. The lookup also depends on TopLitSideLit, so changing the lit
                    ' type can change this text.
                    rtn = Functions.LampTypeEfficacyLookup(LampType, TopLitSideLit)
                End If
            Else
                rtn = "-"
            End If

            Return rtn
        End Get
    End Property

    ''' <summary>
    ''' Return lamp efficacy per 100 if set as a string
    ''' </summary>
    <ComVisible(False)> Public ReadOnly Property Eff100LuxStr As String
        Get
            ' This is the mirror of EffStr. The per-100-lux figure is shown only when the efficacy
            ' function is off.
            If bEfficacyLightingFunc = True Then
                Return "-"
            Else
                ' The Double is returned through an implicit, culture-dependent conversion to
                ' String.
                Return LampEfficiencyPer100Lux
            End If
        End Get
    End Property

    ''' <summary>
    ''' Return minimum % if set as a string
    ''' </summary>
    <ComVisible(False)> Public ReadOnly Property MinPercStr As String
        Get
            Dim rtn As String = ""


            ' All four daylight-control values are covered, so the empty string comes back only
            ' for a value outside that set. For example, Manual with the default of 100 gives
            ' "100".
            Select Case DaylightControl
                Case DaylightControlType.None
                    rtn = "-"
                Case DaylightControlType.Manual, DaylightControlType.PhotocellOnOff, DaylightControlType.PhotocellDimming
                    rtn = MinimumPercentage
            End Select

            Return rtn
        End Get
    End Property

    ''' <summary>
    ''' Return daylight factor as a string
    ''' </summary>
    <ComVisible(False)> Public ReadOnly Property DLFStr As String
        Get
            Dim rtn As String = ""
            ' No daylight control takes priority over the user flag, so UserDaylightFactor is
            ' never shown when control is None.
            If DaylightControl = DaylightControlType.None Then
                rtn = "-"
            ElseIf bUserDaylightFactor = True Then
                ' This uses two fixed decimals. For example, 2.5 gives "2.50" and 0 gives "0.00".
                rtn = Format(UserDaylightFactor, "0.00")
            Else
                rtn = Format(DesignDaylightFactor, "0.00")
            End If
            Return rtn
        End Get
    End Property

    ''' <summary>
    ''' Return parasitic power as a string
    ''' </summary>
    <ComVisible(False)> Public ReadOnly Property ParaPwrStr As String
        Get
            Dim rtn As String = ""

            ' Parasitic power is shown only for the photocell controls. For example, the default
            ' 0.3 gives "0.3" in a culture that uses a decimal point. None and Manual give "-".
            Select Case DaylightControl
                Case DaylightControlType.None, DaylightControlType.Manual
                    rtn = "-"
                Case DaylightControlType.PhotocellOnOff, DaylightControlType.PhotocellDimming
                    rtn = ParasiticPower
            End Select
            Return rtn
        End Get
    End Property

    ''' <summary>
    ''' Return Sensor/Timer True/False as a string
    ''' </summary>
    <ComVisible(False)> Public ReadOnly Property SensorTimerStr As String
        Get
            Dim rtn As String = ""

            ' The timer-clock flag is shown as Y or N only for photocell controls. Any other
            ' listed control gives "-".
            Select Case DaylightControl
                Case DaylightControlType.None, DaylightControlType.Manual
                    rtn = "-"
                Case DaylightControlType.PhotocellOnOff, DaylightControlType.PhotocellDimming
                    If PhotocellOnTimerClock = True Then
                        rtn = "Y"
                    Else
                        rtn = "N"
                    End If
            End Select
            Return rtn
        End Get
    End Property

    ''' <summary>
    ''' Return area cutoff as a string
    ''' </summary>
    <ComVisible(False)> Public ReadOnly Property AreaCutStr As String
        Get
            Dim rtn As String = ""

            ' The area cut-off is shown only for Manual control, and the default of 30 gives "30".
            ' Every other listed control gives "-".
            Select Case DaylightControl
                Case DaylightControlType.Manual
                    rtn = AreaCutOff
                Case DaylightControlType.None, DaylightControlType.PhotocellOnOff, DaylightControlType.PhotocellDimming
                    rtn = "-"
            End Select

            Return rtn
        End Get
    End Property

    ''' <summary>
    ''' Return display efficacy as a string
    ''' </summary>
    <ComVisible(False)> Public ReadOnly Property DispEffStr As String
        Get
            Dim rtn As String = ""

            ' An efficacy of exactly zero is treated as "no display lighting" and shown as "-". A
            ' nonzero value is shown through an implicit conversion to String.
            If DisplayLightingLampEfficacy = 0 Then
                rtn = "-"
            Else
                rtn = DisplayLightingLampEfficacy
            End If

            Return rtn
        End Get
    End Property

    ''' <summary>
    ''' Return Display Lighting ATS as a string
    ''' </summary>
    <ComVisible(False)> Public ReadOnly Property DispATSStr As String
        Get
            Dim rtn As String = ""

            ' This uses the same zero-efficacy gate as DispEffStr, so the ATS flag is hidden
            ' whenever the efficacy column is hidden.
            If DisplayLightingLampEfficacy = 0 Then
                rtn = "-"
            Else
                If DisplayLightingATS = True Then
                    rtn = "Y"
                Else
                    rtn = "N"
                End If
            End If

            Return rtn
        End Get
    End Property

    ''' <summary>
    ''' Return Calculated Design Illuminance as a string
    ''' </summary>
    Public ReadOnly Property DesignIll As String
        Get
            ' This property returns "-" unconditionally, whatever the zone's state.
            Return "-"
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Each element name is the key stored in the file and must stay fixed even if a property is
    ''' renamed. Some keys already differ from their property names. Enum-typed properties go
    ''' through SerialiseEnum with their enum type rather than Serialise.
    ''' </summary>
    Public Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise, _Zone.Serialise
        node.Serialise("Name", Name)
        node.Serialise("GUID", GUID)
        node.Serialise("bRemove", bRemove)

        node.Serialise("IsExternal", IsExternal)
        node.Serialise("IsOfficeStorageSpace", IsOfficeStorageSpace)
        node.Serialise("IsCorridorCirculationArea", IsCorridorCirculationArea)
        node.SerialiseEnum(Of LitType)("TopLitSideLit", TopLitSideLit)
        node.Serialise("dhw", dhw)
        node.Serialise("WallFloorAreaRatio", WallFloorAreaRatio)

        node.Serialise("bBackSpaceSensor", bBackSpaceSensor)
        node.Serialise("bEfficacyLightingFunc", bEfficacyLightingFunc)

        node.Serialise("LampEfficiencyPer100Lux", LampEfficiencyPer100Lux)
        node.Serialise("LampEfficacy", LampEfficacy)
        node.SerialiseEnum(Of ZoneLampType)("LampType", LampType)
        node.SerialiseEnum(Of APDType)("APD", APD)
        node.SerialiseEnum(Of DaylightControlType)("DaylightControl", DaylightControl)

        node.Serialise("MinimumPercentage", MinimumPercentage)
        node.Serialise("TargetIlluminance", TargetIlluminance)
        node.Serialise("MinIlluminance", MinIlluminance)
        node.Serialise("ParasiticPower", ParasiticPower)
        ' The key is "PhotocellClock", not the property name PhotocellOnTimerClock. Keep it as it
        ' is so existing files still map to this property.
        node.Serialise("PhotocellClock", PhotocellOnTimerClock)

        ' The key is "AreaCutoff" with a lower-case o, unlike the property AreaCutOff. Keep the
        ' key spelling unchanged.
        node.Serialise("AreaCutoff", AreaCutOff)
        node.Serialise("bUserDaylightFactor", bUserDaylightFactor)
        node.Serialise("UserDaylightFactor", UserDaylightFactor)
        node.Serialise("DesignDaylightFactor", DesignDaylightFactor)
        node.Serialise("NotionalDaylightFactor", NotionalDaylightFactor)
        node.Serialise("ReferenceDaylightFactor", ReferenceDaylightFactor)
        node.Serialise("DisplayLightingLampEfficacy", DisplayLightingLampEfficacy)
        node.Serialise("DisplayLightingATS", DisplayLightingATS)
        node.Serialise("ActivityID", ActivityID)
        node.Serialise("NotionalParasiticPower", NotionalParasiticPower)

        node.Serialise("FARmax", FARmax)
        node.Serialise("FARmin", FARmin)
        node.Serialise("FARlower", FARlower)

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
    End Sub

    ''' <summary>
    ''' This is the COM dispatch interface for Zone. DispId 60 is what late-bound callers bind to,
    ''' so it must not change.
    ''' </summary>
    <ComVisible(True)> Public Interface _Zone
        <DispId(60)> Sub Serialise(node As XmlWrapper)

    End Interface
End Class
