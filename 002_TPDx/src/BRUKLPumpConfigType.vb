''' <summary>
''' Holds one enumPumpConfig value and turns a pump configuration plus PumpPowerData into a pump
''' power density; ToString and Serialise use the stored value, but PumpPowerDensity works only on
''' its arguments.
''' </summary>
Public Class BRUKLPumpConfigType
    Implements IXmlSerialise

    Sub New()

    End Sub

    Public Sub New(value As enumPumpConfig)
        _val = value
    End Sub

    Public Overrides Function ToString() As String
        Return BRUKLFuncs.enumPumpConfigToString(_val)
    End Function

    Private _val As enumPumpConfig
    Public Property Type As enumPumpConfig
        Set(value As enumPumpConfig)
            _val = value
        End Set
        Get
            Return _val
        End Get
    End Property

    ''' <summary>
    ''' pumpPowerData must not be Nothing, which BRUKLHVACType.PumpPowerDataLookup returns for
    ''' unknown types.
    ''' </summary>
    Function PumpPowerDensity(config As enumPumpConfig, pumpPowerData As PumpPowerData) As Double

        Dim dPumpPowerDensity As Double = 0

        ' A non-variable pump is treated as constant speed whatever config was passed, e.g.
        ' VSPSensorInSystem with LTHWOnly gives 0.4 when variable but 0.6 when not.
        If pumpPowerData.bVariablePump = False Then
            config = enumPumpConfig.CSP
        End If

        ' Each config has one value for LTHWOnly and a larger one for BothLTHWAndCHW; any other
        ' power kind or config leaves the result at 0.
        Select Case config
            Case enumPumpConfig.CSP
                Select Case pumpPowerData.ePumpPower
                    Case enumPumpPower.LTHWOnly
                        dPumpPowerDensity = 0.6
                    Case enumPumpPower.BothLTHWAndCHW
                        dPumpPowerDensity = 1.8
                End Select

            Case enumPumpConfig.VSPMultipleSensorsInSystem
                Select Case pumpPowerData.ePumpPower
                    Case enumPumpPower.LTHWOnly
                        dPumpPowerDensity = 0.3
                    Case enumPumpPower.BothLTHWAndCHW
                        dPumpPowerDensity = 0.9
                End Select

            Case enumPumpConfig.VSPSensorAcrossPump
                Select Case pumpPowerData.ePumpPower
                    Case enumPumpPower.LTHWOnly
                        dPumpPowerDensity = 0.5
                    Case enumPumpPower.BothLTHWAndCHW
                        dPumpPowerDensity = 1.5
                End Select

            Case enumPumpConfig.VSPSensorInSystem
                Select Case pumpPowerData.ePumpPower
                    Case enumPumpPower.LTHWOnly
                        dPumpPowerDensity = 0.4
                    Case enumPumpPower.BothLTHWAndCHW
                        dPumpPowerDensity = 1.1
                End Select
        End Select

        PumpPowerDensity = dPumpPowerDensity
    End Function

    Public Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.SerialiseEnum(Of enumPumpConfig)("value", _val)
    End Sub

End Class
