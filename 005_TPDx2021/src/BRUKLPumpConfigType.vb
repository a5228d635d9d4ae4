''' <summary>
''' Wraps a pump configuration enum for serialisation and display, and looks up a pump power density
''' from a configuration and the pump power data. Serialise writes only Type, under the name
''' "value".
''' </summary>
Public Class BRUKLPumpConfigType
    Implements IXmlSerialise
#Region "Properties"
    Public Property Type As EnumPumpConfig
#End Region
#Region "Methods"
    Public Overrides Function ToString() As String
        Return Type.ToFullString()
    End Function

    ''' <summary>
    ''' Uses the config argument, not this object's Type. Results run from 0.3 to 1.8; "both LTHW
    ''' and CHW" is three times the LTHW-only figure for every config except VSPSensorInSystem (0.4
    ''' and 1.1). A pump power of None, or a config with no Case, returns 0.
    ''' </summary>
    Public Function PumpPowerDensity(ByVal config As EnumPumpConfig, ByVal pumpPowerData As PumpPowerData) As Double
        If (pumpPowerData Is Nothing) Then Throw New ArgumentNullException("pumpPowerData")

        PumpPowerDensity = 0

        ' A pump that is not variable is always treated as CSP, so VSPSensorInSystem with both
        ' circuits gives 1.8 instead of 1.1.
        If pumpPowerData.bVariablePump = False Then config = EnumPumpConfig.CSP

        Select Case config
            Case EnumPumpConfig.CSP : Select Case pumpPowerData.ePumpPower
                    Case enumPumpPower.LTHWOnly : PumpPowerDensity = 0.6
                    Case enumPumpPower.BothLTHWAndCHW : PumpPowerDensity = 1.8
                End Select
            Case EnumPumpConfig.VSPMultipleSensorsInSystem : Select Case pumpPowerData.ePumpPower
                    Case enumPumpPower.LTHWOnly : PumpPowerDensity = 0.3
                    Case enumPumpPower.BothLTHWAndCHW : PumpPowerDensity = 0.9
                End Select
            Case EnumPumpConfig.VSPSensorAcrossPump : Select Case pumpPowerData.ePumpPower
                    Case enumPumpPower.LTHWOnly : PumpPowerDensity = 0.5
                    Case enumPumpPower.BothLTHWAndCHW : PumpPowerDensity = 1.5
                End Select
            Case EnumPumpConfig.VSPSensorInSystem : Select Case pumpPowerData.ePumpPower
                    Case enumPumpPower.LTHWOnly : PumpPowerDensity = 0.4
                    Case enumPumpPower.BothLTHWAndCHW : PumpPowerDensity = 1.1
                End Select
        End Select
    End Function

    'Default constructor
    Sub New()

    End Sub

    Sub New(ByVal value As EnumPumpConfig)
        Type = value
    End Sub

    Public Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        With node
            .SerialiseEnum("value", Type)
        End With
    End Sub
#End Region
End Class
