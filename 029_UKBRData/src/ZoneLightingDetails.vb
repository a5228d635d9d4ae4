' Holds one zone's lighting inputs: lamp power density and efficacy, presence and daylight
' controls, illuminances, daylight factors, parasitic power and display lighting. It turns them
' into display strings whose content depends mainly on DaylightControl and bEfficacyLightingFunc.
' GetLightingGain and GetZoneIlluminance compare design and target illuminance, and both read the
' global Project.bOldModular flag. Serialise hands every field to an XmlWrapper under a fixed key,
' and Clone copies every field into a new instance. Option Strict Off lets the string getters
' assign Double values to String variables through implicit conversion.
Option Strict Off
Imports TPDx

''' <summary>
''' ComClass exposes the public members to COM clients. IXmlSerialise requires the Serialise method
''' further down.
''' </summary>
<ComClass()> Public Class ZoneLightingDetails
    Implements IXmlSerialise

    Private bBackSpaceSensorField As Boolean
    ''' <summary>
    ''' Starts True, so a new instance is in efficacy mode. In that mode GeneralLightingGainStr and
    ''' Eff100LuxStr show "-" and MaintenanceFactorStr shows the factor.
    ''' </summary>
    Private bEfficacyLightingFuncField As Boolean = True
    Private LampEfficiencyPer100LuxField As Double
    Private LampGeneralPowerDensityField As Double
    ''' <summary>
    ''' Non-zero defaults on this and the following fields are what a new zone and Clone's starting
    ''' instance hold before any value is assigned.
    ''' </summary>
    Private LampEfficacyField As Double = 55
    Private LampTypeField As ZoneLampType = ZoneLampType.UserDefined
    ''' <summary>
    ''' Both controls default to None. With DaylightControl None, every daylight-related string
    ''' getter returns "-".
    ''' </summary>
    Private APDField As APDType = APDType.None
    Private DaylightControlField As DaylightControlType = DaylightControlType.None
    Private MinimumPercentageField As Double = 100
    Private DesignIlluminanceField As Double
    Private TargetIlluminanceField As Double = 100
    Private MinIlluminanceField As Double
    Private ParasiticPowerField As Double = 0.3
    Private PhotocellClockField As Boolean = False
    Private AreaCutoffField As Double = 30
    Private bUserDaylightFactorField As Boolean = False
    Private UserDaylightFactorField As Double
    Private DesignDaylightFactorField As Double
    Private NotionalDaylightFactorField As Double
    Private ReferenceDaylightFactorField As Double
    Private DisplayLightingLampEfficacyField As Double
    Private DisplayLightingATSField As Boolean = False

    ''' <summary>
    ''' When True, DLFStr shows UserDaylightFactor. When False, it shows DesignDaylightFactor.
    ''' </summary>
    Property bUserDaylightFactor() As Boolean
        Get
            Return bUserDaylightFactorField
        End Get

        Set(value As Boolean)
            bUserDaylightFactorField = value
        End Set
    End Property

    Property LampType() As ZoneLampType
        Get
            Return LampTypeField
        End Get

        Set(value As ZoneLampType)
            LampTypeField = value
        End Set
    End Property

    Property APD() As APDType
        Get
            Return APDField
        End Get

        Set(value As APDType)
            APDField = value
        End Set
    End Property

    Property DaylightControl() As DaylightControlType
        Get
            Return DaylightControlField
        End Get

        Set(value As DaylightControlType)
            DaylightControlField = value
        End Set
    End Property

    ''' <summary>
    ''' Specifies space with back space sensor
    ''' </summary>
    ''' <remarks>This says that this space has a back space sensor.  If a space has a back space it is common practise to not assign
    ''' a daylight sensor and to let it inherit the back space hence no daylight sensor options is give if selected here and all daylight 
    ''' control properties are "blanked" from the user.  It is advised that care is taken by the designer to make sure they select this it really
    ''' is a back space.</remarks>
    Public Property bBackSpaceSensor() As Boolean
        Get
            Return bBackSpaceSensorField
        End Get

        Set(value As Boolean)
            bBackSpaceSensorField = value
        End Set
    End Property

    ''' <summary>
    ''' Chooses between efficacy mode and power-density mode. The two modes switch which of
    ''' MaintenanceFactorStr, GeneralLightingGainStr, Eff100LuxStr and ParaPwrStr (for manual
    ''' control) show a value and which show "-".
    ''' </summary>
    Public Property bEfficacyLightingFunc() As Boolean
        Get
            Return bEfficacyLightingFuncField
        End Get

        Set(value As Boolean)
            bEfficacyLightingFuncField = value
        End Set
    End Property

    Public Property LampEfficiencyPer100Lux() As Double
        Get
            Return LampEfficiencyPer100LuxField
        End Get

        Set(value As Double)
            LampEfficiencyPer100LuxField = value
        End Set
    End Property

    ''' <summary>
    ''' Watts per square metre before scaling. GetLightingGain multiplies it by the illuminance
    ''' ratio and the constant-illuminance factor.
    ''' </summary>
    Public Property LampGeneralPowerDensity() As Double
        Get
            Return LampGeneralPowerDensityField
        End Get

        Set(value As Double)
            LampGeneralPowerDensityField = value
        End Set
    End Property

    Public Property LampEfficacy() As Double
        Get
            Return LampEfficacyField
        End Get

        Set(value As Double)
            LampEfficacyField = value
        End Set
    End Property

    Public Property DesignDaylightFactor() As Double
        Get
            Return DesignDaylightFactorField
        End Get

        Set(value As Double)
            DesignDaylightFactorField = value
        End Set
    End Property

    Public Property ReferenceDaylightFactor() As Double
        Get
            Return ReferenceDaylightFactorField
        End Get

        Set(value As Double)
            ReferenceDaylightFactorField = value
        End Set
    End Property

    Public Property MinimumPercentage() As Double
        Get
            Return MinimumPercentageField
        End Get

        Set(value As Double)
            MinimumPercentageField = value
        End Set
    End Property

    Public Property UserDaylightFactor() As Double
        Get
            Return UserDaylightFactorField
        End Get

        Set(value As Double)
            UserDaylightFactorField = value
        End Set
    End Property

    ''' <summary>
    ''' IsNotionalDaylightAvailable treats any value above zero as available.
    ''' </summary>
    Public Property NotionalDaylightFactor() As Double
        Get
            Return NotionalDaylightFactorField
        End Get

        Set(value As Double)
            NotionalDaylightFactorField = value
        End Set
    End Property

    ''' <summary>
    ''' Used in this class only by Serialise and Clone, which store and copy it.
    ''' </summary>
    Public Property MinIlluminance() As Double
        Get
            Return MinIlluminanceField
        End Get

        Set(value As Double)
            MinIlluminanceField = value
        End Set
    End Property

    ''' <summary>
    ''' Compared against TargetIlluminance in GetLightingGain and GetZoneIlluminance. It is also the
    ''' divisor in Eff100LuxStr.
    ''' </summary>
    Public Property DesignIlluminance() As Double
        Get
            Return DesignIlluminanceField
        End Get

        Set(value As Double)
            DesignIlluminanceField = value
        End Set
    End Property

    Public Property TargetIlluminance() As Double
        Get
            Return TargetIlluminanceField
        End Get

        Set(value As Double)
            TargetIlluminanceField = value
        End Set
    End Property

    Public Property ParasiticPower() As Double
        Get
            Return ParasiticPowerField
        End Get

        Set(value As Double)
            ParasiticPowerField = value
        End Set
    End Property

    ''' <summary>
    ''' Its backing field is declared further down the class, which VB allows because member order
    ''' does not matter.
    ''' </summary>
    Public Property NotionalParasiticPower() As Double
        Get
            Return NotionalParasiticPowerField
        End Get

        Set(value As Double)
            NotionalParasiticPowerField = value
        End Set
    End Property

    ''' <summary>
    ''' The backing field is named PhotocellClockField, and Serialise stores it under the key
    ''' "PhotocellClock", not the property name.
    ''' </summary>
    Public Property PhotocellOnTimerClock() As Boolean
        Get
            Return PhotocellClockField
        End Get

        Set(value As Boolean)
            PhotocellClockField = value
        End Set
    End Property

    Public Property AreaCutOff() As Double
        Get
            Return AreaCutoffField
        End Get

        Set(value As Double)
            AreaCutoffField = value
        End Set
    End Property

    ''' <summary>
    ''' A value of 0 makes DispEffStr, DispATSStr and DispATSFullStr all return "-".
    ''' </summary>
    Public Property DisplayLightingLampEfficacy() As Double
        Get
            Return DisplayLightingLampEfficacyField
        End Get

        Set(value As Double)
            DisplayLightingLampEfficacyField = value
        End Set
    End Property

    Public Property DisplayLightingATS() As Boolean
        Get
            Return DisplayLightingATSField
        End Get

        Set(value As Boolean)
            DisplayLightingATSField = value
        End Set
    End Property
    Private MaintenanceFactorField As Double = 0.8

    Public Property MaintenanceFactor() As Double
        Get
            Return MaintenanceFactorField
        End Get

        Set(value As Double)
            MaintenanceFactorField = value
        End Set
    End Property
    Private bConstantIlluminanceControlField As Boolean = False

    ''' <summary>
    ''' When True, GetLightingGain multiplies the gain by 0.9.
    ''' </summary>
    Public Property bConstantIlluminanceControl() As Boolean
        Get
            Return bConstantIlluminanceControlField
        End Get

        Set(value As Boolean)
            bConstantIlluminanceControlField = value
        End Set
    End Property
    Private NotionalParasiticPowerField As Double = 0

    ''' <summary>
    ''' Short codes for the presence control. An APD value outside the five listed cases returns an
    ''' empty string.
    ''' </summary>
    Public ReadOnly Property APDStr() As String
        Get
            Dim sRet As String = ""

            Select Case APD
                Case APDType.AutoOn_AutoOff
                    sRet = "AOn/AOff"
                Case APDType.AutoOn_Dimmed
                    sRet = "AOn/Dim"
                Case APDType.ManualOn_AutoOff
                    sRet = "MOn/AOff"
                Case APDType.ManualOn_Dimmed
                    sRet = "MOn/Dim"
                Case APDType.None
                    sRet = "None"
            End Select

            Return sRet
        End Get
    End Property

    ''' <summary>
    ''' Full wording comes from the APDToString helper. The exporter uses this form rather than the
    ''' short codes.
    ''' </summary>
    Public ReadOnly Property APDFullStr As String
        Get
            Return APDToString(APD)
        End Get
    End Property

    ''' <summary>
    ''' Short codes for the daylight control type. An unlisted value returns an empty string.
    ''' </summary>
    Public ReadOnly Property DLCStr() As String
        Get
            Dim sRet As String = ""
            Select Case DaylightControl
                Case DaylightControlType.Manual
                    sRet = "Man"
                Case DaylightControlType.None
                    sRet = "None"
                Case DaylightControlType.PhotocellDimming
                    sRet = "PCDim"
                Case DaylightControlType.PhotocellOnOff
                    sRet = "PCOn/Off"
            End Select

            Return sRet
        End Get
    End Property

    Public ReadOnly Property DLCFullStr() As String
        Get
            Return DaylightControlToString(DaylightControl)
        End Get
    End Property

    ''' <summary>
    ''' Lamp power per 100 lux, shown only in power-density mode. For example, 10 W/m2 at a design
    ''' illuminance of 500 lux gives 10 / (500 / 100) = 2. The Double result becomes text through
    ''' implicit conversion.
    ''' </summary>
    Public ReadOnly Property Eff100LuxStr() As String
        Get
            Dim sRet As String

            If bEfficacyLightingFunc Then
                sRet = "-"
            Else
                sRet = LampGeneralPowerDensity / (DesignIlluminance / 100)
            End If

            Return sRet
        End Get
    End Property

    ''' <summary>
    ''' With any active daylight control it shows MinimumPercentage as text. Other enum values fall
    ''' through to an empty string.
    ''' </summary>
    Public ReadOnly Property MinPercStr() As String
        Get
            Dim sRet As String = ""

            Select Case DaylightControl
                Case DaylightControlType.None
                    sRet = "-"
                Case DaylightControlType.Manual, DaylightControlType.PhotocellDimming, DaylightControlType.PhotocellOnOff
                    sRet = MinimumPercentage
            End Select

            Return sRet
        End Get
    End Property

    ''' <summary>
    ''' Formats to two decimals, so 2.5 becomes "2.50". The user value wins over the design value
    ''' only when bUserDaylightFactor is set.
    ''' </summary>
    Public ReadOnly Property DLFStr() As String
        Get
            Dim sRet As String = ""

            If DaylightControl = DaylightControlType.None Then
                sRet = "-"
            ElseIf bUserDaylightFactor Then
                sRet = Format(UserDaylightFactor, "0.00")
            Else
                sRet = Format(DesignDaylightFactor, "0.00")
            End If

            Return sRet
        End Get
    End Property

    ''' <summary>
    ''' Manual control shows ParasiticPower only in efficacy mode. Photocell control always shows
    ''' it, for example "0.3" with the default. A DaylightControl value outside these cases leaves
    ''' para empty, so the result is an empty string.
    ''' </summary>
    Public ReadOnly Property ParaPwrStr() As String
        Get
            Dim sRet As String = ""
            Dim para As String = ""

            Select Case DaylightControl
                Case DaylightControlType.None
                    sRet = "-"
                    Return sRet
                Case DaylightControlType.Manual
                    If bEfficacyLightingFunc Then
                        sRet = ParasiticPower
                        Return sRet
                    Else
                        sRet = "-"
                        Return sRet
                    End If
                Case DaylightControlType.PhotocellOnOff, DaylightControlType.PhotocellDimming
                    para = ParasiticPower
            End Select

            sRet = para

            Return sRet
        End Get
    End Property

    ''' <summary>
    ''' Short Y/N form. The timer flag only matters for photocell control; None and Manual show "-".
    ''' An unlisted enum value leaves the initial "Err".
    ''' </summary>
    Public ReadOnly Property SensorTimerStr() As String
        Get
            Dim sRet As String = "Err"

            Select Case DaylightControl
                Case DaylightControlType.None, DaylightControlType.Manual
                    sRet = "-"
                Case DaylightControlType.PhotocellOnOff, DaylightControlType.PhotocellDimming
                    If PhotocellOnTimerClock Then
                        sRet = "Y"
                    Else
                        sRet = "N"
                    End If
            End Select

            Return sRet
        End Get
    End Property

    ''' <summary>
    ''' Long Yes/No form of SensorTimerStr, used by the exporter. An unlisted value returns "Error".
    ''' </summary>
    Public ReadOnly Property SensorTimerFullStr() As String
        Get
            Dim sRet As String = "Error"

            Select Case DaylightControl
                Case DaylightControlType.None, DaylightControlType.Manual
                    sRet = "-"
                Case DaylightControlType.PhotocellOnOff, DaylightControlType.PhotocellDimming
                    If PhotocellOnTimerClock Then
                        sRet = "Yes"
                    Else
                        sRet = "No"
                    End If
            End Select

            Return sRet
        End Get
    End Property

    ''' <summary>
    ''' The area cut-off only applies to manual daylight control. For example, the default 30 shows
    ''' as "30" under Manual and as "-" under every other listed type.
    ''' </summary>
    Public ReadOnly Property AreaCutStr() As String
        Get
            Dim sRet As String = "Err"

            Select Case DaylightControl
                Case DaylightControlType.Manual
                    sRet = AreaCutOff
                Case DaylightControlType.None, DaylightControlType.PhotocellOnOff, DaylightControlType.PhotocellDimming
                    sRet = "-"
            End Select

            Return sRet
        End Get
    End Property

    ''' <summary>
    ''' A display lighting efficacy of zero means no display lighting, so a placeholder is shown
    ''' instead of "0".
    ''' </summary>
    Public ReadOnly Property DispEffStr() As String
        Get
            Dim sRet As String = ""

            If DisplayLightingLampEfficacy = 0 Then
                sRet = "-"
            Else
                sRet = DisplayLightingLampEfficacy
            End If

            Return sRet
        End Get
    End Property

    ''' <summary>
    ''' The switching flag is shown only when display lighting exists, meaning a non-zero efficacy.
    ''' Otherwise DisplayLightingATS is ignored.
    ''' </summary>
    Public ReadOnly Property DispATSStr() As String
        Get
            Dim sRet As String

            If DisplayLightingLampEfficacy = 0 Then
                sRet = "-"
            Else
                If DisplayLightingATS Then
                    sRet = "Y"
                Else
                    sRet = "N"
                End If
            End If

            Return sRet
        End Get
    End Property

    ''' <summary>
    ''' Long Yes/No form of DispATSStr, used by the exporter.
    ''' </summary>
    Public ReadOnly Property DispATSFullStr() As String
        Get
            Dim sRet As String

            If DisplayLightingLampEfficacy = 0 Then
                sRet = "-"
            Else
                If DisplayLightingATS Then
                    sRet = "Yes"
                Else
                    sRet = "No"
                End If
            End If

            Return sRet
        End Get
    End Property

    Public ReadOnly Property ConstantIlluminanceControlStr() As String
        Get
            Dim sRet As String

            If bConstantIlluminanceControl Then
                sRet = "Yes"
            Else
                sRet = "No"
            End If

            Return sRet
        End Get
    End Property

    ''' <summary>
    ''' Shown only in efficacy mode. GeneralLightingGainStr below is its mirror image, so exactly
    ''' one of the two shows a value.
    ''' </summary>
    Public ReadOnly Property MaintenanceFactorStr() As String
        Get
            Dim sRet As String

            If bEfficacyLightingFunc Then
                sRet = MaintenanceFactor
            Else
                sRet = "-"
            End If

            Return sRet
        End Get
    End Property

    Public ReadOnly Property GeneralLightingGainStr() As String
        Get
            Dim sRet As String

            If bEfficacyLightingFunc Then
                sRet = "-"
            Else
                sRet = LampGeneralPowerDensity
            End If

            Return sRet
        End Get
    End Property

    ''' <summary>
    ''' The result scales with target over design illuminance, except in the newer method when the
    ''' design already meets the target. Example: a density of 10, target 500, design 400 and
    ''' constant illuminance control on gives 10 × 1.25 × 0.9 = 11.25. With Project.bOldModular set,
    ''' the ratio always applies, so a design of 600, target 500 and density 12 gives 12 × 500 / 600
    ''' = 10.
    ''' </summary>
    Public ReadOnly Property GetLightingGain As Double
        Get
            Dim dRet As Double
            Dim dConstantFac As Double = 1

            If bConstantIlluminanceControl Then
                dConstantFac = 0.9
            End If

            ' The And operator evaluates both conditions every time, so Project.bOldModular is
            ' read even when the illuminance test already fails.
            If DesignIlluminance >= TargetIlluminance And Not Project.bOldModular Then
                dRet = LampGeneralPowerDensity * dConstantFac
            Else
                dRet = LampGeneralPowerDensity * (TargetIlluminance / DesignIlluminance) * dConstantFac
            End If
            Return dRet
        End Get
    End Property

    ''' <summary>
    ''' Matches the branches of GetLightingGain. Without bOldModular it returns the larger of design
    ''' and target, so 600 design against 500 target gives 600. With bOldModular it always returns
    ''' the target.
    ''' </summary>
    Public ReadOnly Property GetZoneIlluminance As Double
        Get
            Dim dRet As Double

            If Project.bOldModular Then
                dRet = TargetIlluminance
            Else
                If DesignIlluminance >= TargetIlluminance Then
                    dRet = DesignIlluminance
                Else
                    dRet = TargetIlluminance
                End If
            End If

            Return dRet
        End Get
    End Property

    ''' <summary>
    ''' True only for a strictly positive notional daylight factor. A value of zero or a negative
    ''' value returns False.
    ''' </summary>
    Public Function IsNotionalDaylightAvailable() As Boolean
        Dim bRet As Boolean

        bRet = False
        If NotionalDaylightFactor > 0 Then
            bRet = True
        Else
            bRet = False
        End If

        Return bRet
    End Function

    ''' <summary>
    ''' Each of the 25 fields goes to the wrapper under a fixed key, with the three enums through
    ''' SerialiseEnum. These keys, not the property names, identify values in the XML, so renaming a
    ''' key changes the stored format.
    ''' </summary>
    Public Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.Serialise("bBackSpaceSensor", bBackSpaceSensorField)
        node.Serialise("bEfficacyLightingFunc", bEfficacyLightingFuncField)
        node.Serialise("LampEfficiencyPer100Lux", LampEfficiencyPer100LuxField)
        node.Serialise("LampGeneralPowerDensity", LampGeneralPowerDensityField)
        node.Serialise("LampEfficacy", LampEfficacyField)
        node.SerialiseEnum(Of ZoneLampType)("LampType", LampTypeField)
        node.SerialiseEnum(Of APDType)("APD", APDField)
        node.SerialiseEnum(Of DaylightControlType)("DaylightControl", DaylightControlField)
        node.Serialise("MinimumPercentage", MinimumPercentageField)
        node.Serialise("DesignIlluminance", DesignIlluminanceField)
        node.Serialise("TargetIlluminance", TargetIlluminanceField)
        node.Serialise("MinIlluminance", MinIlluminanceField)
        node.Serialise("ParasiticPower", ParasiticPowerField)
        node.Serialise("PhotocellClock", PhotocellClockField)
        node.Serialise("AreaCutoff", AreaCutoffField)
        node.Serialise("bUserDaylightFactor", bUserDaylightFactorField)
        node.Serialise("UserDaylightFactor", UserDaylightFactorField)
        node.Serialise("DesignDaylightFactor", DesignDaylightFactorField)
        node.Serialise("NotionalDaylightFactor", NotionalDaylightFactorField)
        node.Serialise("ReferenceDaylightFactor", ReferenceDaylightFactorField)
        node.Serialise("DisplayLightingLampEfficacy", DisplayLightingLampEfficacyField)
        node.Serialise("DisplayLightingATS", DisplayLightingATSField)
        node.Serialise("MaintenanceFactor", MaintenanceFactorField)
        node.Serialise("bConstantIlluminanceControl", bConstantIlluminanceControlField)
        node.Serialise("NotionalParasiticPower", NotionalParasiticPowerField)
    End Sub

    ''' <summary>
    ''' Builds a new instance and sets all 25 backing fields, which private access allows inside the
    ''' class. Every field is a Boolean, Double or enum, so the copy shares no state with the
    ''' original. The NotionalDaylightFactor entry reads the property, which returns the same field.
    ''' </summary>
    Public Function Clone() As ZoneLightingDetails
        Return New ZoneLightingDetails() With {
            .bBackSpaceSensorField = bBackSpaceSensorField,
            .bEfficacyLightingFuncField = bEfficacyLightingFuncField,
            .LampEfficiencyPer100LuxField = LampEfficiencyPer100LuxField,
            .LampGeneralPowerDensityField = LampGeneralPowerDensityField,
            .LampEfficacyField = LampEfficacyField,
            .LampTypeField = LampTypeField,
            .APDField = APDField,
            .DaylightControlField = DaylightControlField,
            .MinimumPercentageField = MinimumPercentageField,
            .DesignIlluminanceField = DesignIlluminanceField,
            .TargetIlluminanceField = TargetIlluminanceField,
            .MinIlluminanceField = MinIlluminanceField,
            .ParasiticPowerField = ParasiticPowerField,
            .PhotocellClockField = PhotocellClockField,
            .AreaCutoffField = AreaCutoffField,
            .bUserDaylightFactorField = bUserDaylightFactorField,
            .UserDaylightFactorField = UserDaylightFactorField,
            .DesignDaylightFactorField = DesignDaylightFactorField,
            .NotionalDaylightFactorField = NotionalDaylightFactor,
            .ReferenceDaylightFactorField = ReferenceDaylightFactorField,
            .DisplayLightingLampEfficacyField = DisplayLightingLampEfficacyField,
            .DisplayLightingATSField = DisplayLightingATSField,
            .MaintenanceFactorField = MaintenanceFactorField,
            .bConstantIlluminanceControlField = bConstantIlluminanceControlField,
            .NotionalParasiticPowerField = NotionalParasiticPowerField
        }
    End Function
End Class
