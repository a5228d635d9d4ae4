' Holds one zone's lighting and daylighting inputs and turns them into display strings and
' lighting figures for that zone. The settable properties are the stored state. The read-only
' properties recompute from that state on every read, and most of them choose between a value and
' "-" according to DaylightControl, bEfficacyLightingFunc or a zero DisplayLightingLampEfficacy.
' GetLightingGain and the two illuminance getters compare DesignIlluminance against
' NCMMinIlluminance and NCMMaxIlluminance. Serialise writes the stored properties through the
' XmlWrapper, and Clone copies them into a new instance that starts from the constructor defaults.
Imports TPDx2021

''' <summary>
''' ComClass exposes the public members to COM clients, so renaming, removing or reordering a public
''' member changes the interface those clients see.
''' </summary>
<ComClass()>
Public Class ZoneLightingDetails
    Implements TPDx2021.IXmlSerialise
    'Room properties taken from TPL
    'Data from Daylighting Dialog NCM 6.1
    'See UBDBData.ZoneLightingDetails.* or Xml
    Public Property bUserDaylightFactor As Boolean
    Public Property LampType As ZoneLampType
    Public Property APD As APDType
    Public Property DaylightControl As DaylightControlType
    Public Property bBackSpaceSensor As Boolean
    Public Property bEfficacyLightingFunc As Boolean
    Public Property LampEfficiencyPer100Lux As Double
    Public Property LampGeneralPowerDensity As Double
    ''' <summary>
    ''' The constructor sets this to 95, and Clone and Serialise carry it over, but no getter in
    ''' this class reads it.
    ''' </summary>
    Public Property LampEfficacy As Double 'not user set
    Public Property DesignDaylightFactor As Double
    Public Property ReferenceDaylightFactor As Double
    Public Property MinimumPercentage As Double
    Public Property UserDaylightFactor As Double
    Public Property NotionalDaylightFactor As Double
    Public Property DesignIlluminance As Double
    Public Property NCMTargetIlluminance As Double
    '
    'Standard Notional and Reference Building user specified values
    Public Property NCMMinIlluminance As Double 'Notional Building min illuminance
    Public Property NCMMaxIlluminance As Double 'Notional Building max illuminance
    '
    Public Property ParasiticPower As Double
    Public Property PhotocellOnTimerClock As Boolean


    Public Property AreaCutOff As Double
    Public Property MaintenanceFactor As Double

    Public Property bConstantIlluminanceControl As Boolean
    'Note: Constant Illuminance Control Factor now in EcoInputs
    '
    'Below fields are used to change Lighting Method in Energy Window table part
    Public Property DisplayLightingLampEfficacy As Double
    Public Property DisplayLightingATS As Boolean
    '
    'Calculation constants
    Public ReadOnly Property APDStr As String
        Get
            ' APDStr, APDFullStr and APDCoefficient delegate to helpers keyed on APD, so each read
            ' reflects the current APD value.
            Return APDTypeHelperMethods.ToShortString(Me.APD)
        End Get
    End Property
    Public ReadOnly Property APDFullStr As String 'reserve
        Get
            Return APDTypeHelperMethods.ToFullString(Me.APD)
        End Get
    End Property
    Public ReadOnly Property APDCoefficient As Double
        Get
            Return APDTypeHelperMethods.GetAPDCoefficient(Me.APD)
        End Get
    End Property
    Public ReadOnly Property DLCStr As String
        Get
            Return DaylightControlTypeHelperMethods.ToShortString(Me.DaylightControl)
        End Get
    End Property
    Public ReadOnly Property DLCFullStr As String
        Get
            Return DaylightControlTypeHelperMethods.ToFullString(Me.DaylightControl)
        End Get
    End Property
    '
    Public ReadOnly Property ConstantIlluminanceControlFactor As Double
        Get
            ' The factor is 0.9 with constant illuminance control and 1.0 without. GetLightingGain
            ' repeats the same 0.9 inline, so a change to one needs the same change in the other.
            If bConstantIlluminanceControl = True Then
                Return 0.9
            Else
                Return 1.0
            End If
        End Get
    End Property
    Public ReadOnly Property MinIlluminance As Double
        Get
            ' Returns 0 whatever the zone's state is.
            Return 0
        End Get
    End Property
    '
    Public ReadOnly Property Eff100LuxStr As String
        Get
            ' With the efficacy lighting method selected, no per-100-lux figure applies, so the
            ' column shows "-".
            If bEfficacyLightingFunc = True Then
                Return "-"
            End If
            ' This gives the power density per 100 lux of design illuminance; for example 10 /
            ' (500 / 100) = 2, shown as "2". The Double result becomes the returned String by
            ' implicit conversion.
            Return LampGeneralPowerDensity / (DesignIlluminance / 100.0)
        End Get
    End Property
    Public ReadOnly Property MinPercStr As String
        Get
            Dim s As String = ""
            ' Returns "-" with no daylight control and MinimumPercentage for the three control
            ' types listed. Only a DaylightControl value outside these four falls through to the
            ' empty string.
            Select Case DaylightControl
                Case DaylightControlType.None
                    Return "-"
                Case DaylightControlType.Manual, DaylightControlType.PhotocellOnOff, DaylightControlType.PhotocellDimming
                    Return MinimumPercentage
            End Select
            Return s
        End Get
    End Property
    Public ReadOnly Property DLFStr As String
        Get
            Dim s As String = ""
            ' Priority order: no daylight control gives "-", then the user factor if
            ' bUserDaylightFactor is set, otherwise the design factor. Both factors are formatted
            ' to two decimals, so 2.5 shows as "2.50".
            If DaylightControl = DaylightControlType.None Then
                s = "-"
            ElseIf bUserDaylightFactor = True Then
                s = Format(UserDaylightFactor, "0.00")
            Else
                s = Format(DesignDaylightFactor, "0.00")
            End If
            Return s
        End Get
    End Property
    '
    Public ReadOnly Property ParaPwrStr As String
        Get
            Dim s As String = ""
            Select Case DaylightControl
                Case DaylightControlType.None
                    Return "-"
                ' With manual control, parasitic power is shown only under the efficacy lighting
                ' method. Both photocell types always show it.
                Case DaylightControlType.Manual 'Manual on/off or dimming
                    If bEfficacyLightingFunc = True Then
                        Return ParasiticPower
                    Else
                        Return "-"
                    End If
                Case DaylightControlType.PhotocellOnOff, DaylightControlType.PhotocellDimming 'Photocell on/off or dimming
                    s = ParasiticPower
            End Select
            Return s
        End Get
    End Property


    Public ReadOnly Property SensorTimerStr As String 'Sensor Timer On/Off
        Get
            ' "Err" comes back only when DaylightControl holds a value outside the four listed
            ' cases. The timer flag is shown just for Manual and PhotocellDimming.
            Dim s As String = "Err"
            Select Case DaylightControl
                Case DaylightControlType.None, DaylightControlType.PhotocellOnOff
                    Return "-"
                Case DaylightControlType.Manual, DaylightControlType.PhotocellDimming
                    If PhotocellOnTimerClock = True Then
                        s = "Y"
                    Else
                        s = "N"
                    End If
            End Select
            Return s
        End Get
    End Property


    Public ReadOnly Property SensorTimerFullStr As String 'Sensor Timer On/Off
        Get
            ' Mirrors SensorTimerStr with full words; the fallback here is "Error" rather than
            ' "Err".
            Dim s As String = "Error"
            Select Case DaylightControl
                Case DaylightControlType.None, DaylightControlType.PhotocellOnOff
                    Return "-"
                Case DaylightControlType.Manual, DaylightControlType.PhotocellDimming
                    If PhotocellOnTimerClock = True Then
                        s = "Yes"
                    Else
                        s = "No"
                    End If
            End Select
            Return s
        End Get
    End Property
    Public ReadOnly Property AreaCutStr As String
        Get
            ' Only manual control shows the area cut-off, such as the default 30 as "30". Every
            ' other listed type shows "-".
            Dim s As String = "Err"
            Select Case DaylightControl
                Case DaylightControlType.Manual
                    s = CStr(AreaCutOff)
                Case DaylightControlType.None, DaylightControlType.PhotocellOnOff, DaylightControlType.PhotocellDimming
                    s = "-"
            End Select
            Return s
        End Get
    End Property
    '
    'Default value 0 is used for -
    'LampEfficacy in Display Lighting
    Public ReadOnly Property DispEffStr As String
        Get
            Dim s As String = ""
            ' A zero efficacy is the marker for "no display lighting", so it is shown as "-"
            ' rather than "0".
            If DisplayLightingLampEfficacy = 0 Then
                s = "-"
            Else
                s = CStr(DisplayLightingLampEfficacy)
            End If
            Return s
        End Get
    End Property
    '
    'Select - for 0 (Default for -)
    Public ReadOnly Property DispATSStr As String
        Get
            Dim s As String = ""
            ' The ATS flag is hidden whenever the display efficacy is 0, so setting
            ' DisplayLightingATS alone does not change this column.
            If DisplayLightingLampEfficacy = 0 Then
                Return "-"
            ElseIf DisplayLightingATS = True Then
                s = "Y"
            Else
                s = "N"
            End If
            Return s
        End Get
    End Property
    Public ReadOnly Property DispATSFullStr As String 'Long 
        Get
            Dim s As String = ""
            If DisplayLightingLampEfficacy = 0 Then
                Return "-"
            ElseIf DisplayLightingATS = True Then
                s = "Yes"
            Else
                s = "No"
            End If
            Return s
        End Get
    End Property
    '
    Public ReadOnly Property ConstantIlluminanceControlStr As String
        Get
            If bConstantIlluminanceControl = True Then
                Return "Yes"
            End If
            Return "No"
        End Get
    End Property
    Public ReadOnly Property MaintenanceFactorStr As String
        Get
            If bEfficacyLightingFunc = True Then
                ' The maintenance factor is shown only under the efficacy lighting method, as
                ' "0.8" with the default; otherwise "-".
                Return MaintenanceFactor
            End If
            Return "-"
        End Get
    End Property
    '
    Public ReadOnly Property GeneralLightingGainStr As String '0.9 not dependent on Control Type
        Get
            ' This is the opposite choice to MaintenanceFactorStr: power density is shown only
            ' when the efficacy method is off.
            If bEfficacyLightingFunc = True Then
                Return "-"
            End If
            Return LampGeneralPowerDensity
            'Control type yes/no i.e. 'Constant Illuminance Control (BR 6.2.4.1c)?
        End Get
    End Property
    '
    Public ReadOnly Property GetLightingGain As Double
        Get
            Dim lgain = 0.0
            Dim ConIllCtrlFac As Double = 1.0
            If bConstantIlluminanceControl = True Then
                ConIllCtrlFac = 0.9
            End If
            ' When the design level is below the NCM minimum, the power density is scaled up in
            ' proportion to the shortfall. Example: density 10, design 300, minimum 400, control
            ' on gives 10 * (400 / 300) * 0.9 = 12. At or above the minimum it is just 10 * 0.9 =
            ' 9.
            If DesignIlluminance >= NCMMinIlluminance Then
                lgain = LampGeneralPowerDensity * ConIllCtrlFac
            Else
                lgain = LampGeneralPowerDensity * (NCMMinIlluminance / DesignIlluminance) * ConIllCtrlFac
            End If
            Return lgain
        End Get
    End Property
    '
    Public ReadOnly Property GetActualBuildingZoneIlluminance As Double
        Get
            Dim IllRef As Double
            ' The result is the larger of DesignIlluminance and NCMMinIlluminance; for example
            ' design 250 with minimum 300 gives 300.
            If DesignIlluminance >= NCMMinIlluminance Then
                IllRef = DesignIlluminance
            Else
                IllRef = NCMMinIlluminance
            End If
            Return IllRef
        End Get
    End Property
    '
    Public ReadOnly Property GetNotionalAndReferenceZoneIlluminance
        Get
            Dim tmp As Double
            ' Although the property is read-only, this step rewrites the stored min and max when
            ' they are out of order. Later reads, Serialise and Clone therefore see the swapped
            ' values.
            If NCMMinIlluminance > NCMMaxIlluminance Then
                tmp = NCMMinIlluminance
                NCMMinIlluminance = NCMMaxIlluminance
                NCMMaxIlluminance = tmp
            End If
            ' Clamps DesignIlluminance into the range [min, max]. With min 300 and max 500, a
            ' design level of 200 gives 300, 600 gives 500, and 400 stays 400. The property has no
            ' declared type, so it returns Object boxing a Double.
            If DesignIlluminance < NCMMinIlluminance Then
                Return NCMMinIlluminance
            End If
            If DesignIlluminance > NCMMaxIlluminance Then
                Return NCMMaxIlluminance
            End If
            Return DesignIlluminance
        End Get
    End Property
    '
    Public ReadOnly Property BackSpaceSensorString As String
        Get
            Dim s As String = ""
            Select Case DaylightControl
                ' Sensor state is shown only for Manual and PhotocellDimming. The empty string is
                ' reached only for an unlisted DaylightControl value.
                Case DaylightControlType.None, DaylightControlType.PhotocellOnOff
                    Return "-"
                Case DaylightControlType.Manual, DaylightControlType.PhotocellDimming
                    If bBackSpaceSensor = True Then
                        Return "Yes"
                    Else
                        Return "No"
                    End If
            End Select
            Return s
        End Get
    End Property
    '
    Public Function IsNotionalDaylightAvailable() As Boolean
        Dim bDLFcalculated As Boolean = False
        ' A notional daylight factor of zero, the constructor default, or a negative value counts
        ' as not available.
        If Me.NotionalDaylightFactor > 0 Then
            Return True
        End If
        Return bDLFcalculated
    End Function
    '
    Public Sub New()
        ' The defaults select the efficacy lighting method and no daylight control. Under those
        ' defaults most display strings read "-".
        LampEfficacy = 95 'assume lumens per w
        'As for Reference and Notional buildings
        'Hardcoded in ZoneLightingDetails Class
        '
        bEfficacyLightingFunc = True 'Controls Lighting Method
        LampEfficiencyPer100Lux = 0
        'General lighting power requirement for 100 lux @ the design illuminance
        LampGeneralPowerDensity = 0
        LampType = ZoneLampType.UserDefined
        APD = APDType.ManualOnOff
        DaylightControl = DaylightControlType.None
        MinimumPercentage = 0
        ' Target 100 and design 0 are the starting values. Because the NCM min and max are also 0,
        ' both illuminance getters return 0 until these are set.
        NCMTargetIlluminance = 100
        DesignIlluminance = 0
        ParasiticPower = 0.1
        PhotocellOnTimerClock = False
        AreaCutOff = 30
        bUserDaylightFactor = False
        UserDaylightFactor = 0
        DesignDaylightFactor = 0
        NotionalDaylightFactor = 0
        ReferenceDaylightFactor = 0
        DisplayLightingLampEfficacy = 0
        DisplayLightingATS = False
        bBackSpaceSensor = False
        MaintenanceFactor = 0.8 '0.85-0.74
        bConstantIlluminanceControl = False
    End Sub
    '
    Public Sub Serialise(node As TPDx2021.XmlWrapper) Implements IXmlSerialise.Serialise
        ' The element names are the keys written to the XML. Several differ from the property
        ' names ("TargetIlluminance", "PhotocellClock", "AreaCutoff"), so renaming a property does
        ' not change its key, and changing a key changes the written XML.
        node.Serialise("bBackSpaceSensor", bBackSpaceSensor)
        node.Serialise("bEfficacyLightingFunc", bEfficacyLightingFunc)
        node.Serialise("LampEfficiencyPer100Lux", LampEfficiencyPer100Lux)
        node.Serialise("LampGeneralPowerDensity", LampGeneralPowerDensity)
        node.Serialise("LampEfficacy", LampEfficacy)
        node.SerialiseEnum("LampType", LampType)
        node.SerialiseEnum("APD", APD)
        node.SerialiseEnum("DaylightControl", DaylightControl)
        node.Serialise("MinimumPercentage", MinimumPercentage)
        node.Serialise("DesignIlluminance", DesignIlluminance)
        node.Serialise("TargetIlluminance", NCMTargetIlluminance)
        node.Serialise("NCMMinIlluminance", NCMMinIlluminance)
        node.Serialise("NCMMaxIlluminance", NCMMaxIlluminance)
        node.Serialise("ParasiticPower", ParasiticPower)
        node.Serialise("PhotocellClock", PhotocellOnTimerClock)
        node.Serialise("AreaCutoff", AreaCutOff)
        node.Serialise("bUserDaylightFactor", bUserDaylightFactor)
        node.Serialise("UserDaylightFactor", UserDaylightFactor)
        node.Serialise("DesignDaylightFactor", DesignDaylightFactor)
        node.Serialise("NotionalDaylightFactor", NotionalDaylightFactor)
        node.Serialise("ReferenceDaylightFactor", ReferenceDaylightFactor)
        node.Serialise("DisplayLightingLampEfficacy", DisplayLightingLampEfficacy)
        node.Serialise("DisplayLightingATS", DisplayLightingATS)
        node.Serialise("MaintenanceFactor", MaintenanceFactor)
        node.Serialise("bConstantIlluminanceControl", bConstantIlluminanceControl)
    End Sub

    Public Function Clone() As ZoneLightingDetails
        ' Copies every settable property onto a new instance, overriding the constructor defaults,
        ' including LampEfficacy. Derived read-only properties need no copying because they
        ' recompute from these values.
        Return New ZoneLightingDetails() With {
            .bBackSpaceSensor = Me.bBackSpaceSensor,
            .bEfficacyLightingFunc = Me.bEfficacyLightingFunc,
            .LampEfficiencyPer100Lux = Me.LampEfficiencyPer100Lux,
            .LampGeneralPowerDensity = Me.LampGeneralPowerDensity,
            .LampEfficacy = Me.LampEfficacy,
            .LampType = Me.LampType,
            .APD = Me.APD,
            .DaylightControl = Me.DaylightControl,
            .MinimumPercentage = Me.MinimumPercentage,
            .DesignIlluminance = Me.DesignIlluminance,
            .NCMTargetIlluminance = Me.NCMTargetIlluminance,
            .ParasiticPower = Me.ParasiticPower,
            .PhotocellOnTimerClock = Me.PhotocellOnTimerClock,
            .AreaCutOff = Me.AreaCutOff,
            .bUserDaylightFactor = Me.bUserDaylightFactor,
            .UserDaylightFactor = Me.UserDaylightFactor,
            .DesignDaylightFactor = Me.DesignDaylightFactor,
            .NotionalDaylightFactor = Me.NotionalDaylightFactor,
            .ReferenceDaylightFactor = Me.ReferenceDaylightFactor,
            .DisplayLightingLampEfficacy = Me.DisplayLightingLampEfficacy,
            .DisplayLightingATS = Me.DisplayLightingATS,
            .MaintenanceFactor = Me.MaintenanceFactor,
            .bConstantIlluminanceControl = Me.bConstantIlluminanceControl,
            .NCMMaxIlluminance = Me.NCMMaxIlluminance,
            .NCMMinIlluminance = Me.NCMMinIlluminance
        }
    End Function
End Class
'
