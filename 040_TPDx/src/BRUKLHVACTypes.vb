' Each wrapper class holds one enum value, writes it under the key "value" through XmlWrapper when
' serialised, and gets its display text from BRUKLFuncs. The demand-control wrapper also reads its
' coefficient from BRUKLFuncs. The pump-configuration wrapper additionally holds a fixed table
' that maps a configuration and a power category to a density figure. PumpPowerData pairs a power
' category with a boolean flag. RegulationObject is an overridable base: as shown, its Clone
' returns Nothing and its Serialise writes nothing.
Imports ZenroTo

Public Class BRUKLPumpConfigType
    Implements IXmlSerialise

    ''' <summary>
    ''' The parameterless constructor leaves valueField at the enum's default value until Type is
    ''' set.
    ''' </summary>
    Sub New()

    End Sub

    Sub New(ByVal value As enumPumpConfig)
        valueField = value
    End Sub


    Public Overrides Function ToString() As String
        Return BRUKLFuncs.enumPumpConfigToString(valueField)
    End Function

    Public Property Type() As enumPumpConfig
        Get
            Return valueField
        End Get
        Set(ByVal value As enumPumpConfig)
            valueField = value
        End Set
    End Property

    Private valueField As enumPumpConfig
    ''' <summary>
    ''' The table is keyed by the config argument, not by this instance's Type, so callers must pass
    ''' the configuration themselves. For example, VSPSensorInSystem with BothLTHWAndCHW returns
    ''' 1.1, and CSP with LTHWOnly returns 0.6.
    ''' </summary>
    Public Function PumpPowerDensity(config As enumPumpConfig, power As enumPumpPower) As Double
        ' Any configuration or power value not matched below falls through both Select blocks and
        ' returns this 0.0.
        Dim PdPow = 0.0
        Select Case config
            Case enumPumpConfig.CSP
                Select Case power
                    Case enumPumpPower.LTHWOnly
                        PdPow = 0.6
                    Case enumPumpPower.BothLTHWAndCHW
                        PdPow = 1.8
                End Select
            Case enumPumpConfig.VSPMultipleSensorsInSystem
                Select Case power
                    Case enumPumpPower.LTHWOnly
                        PdPow = 0.3
                    Case enumPumpPower.BothLTHWAndCHW
                        PdPow = 0.9
                End Select
            Case enumPumpConfig.VSPSensorAcrossPump
                Select Case power
                    Case enumPumpPower.LTHWOnly
                        PdPow = 0.5
                    Case enumPumpPower.BothLTHWAndCHW
                        PdPow = 1.5
                End Select
            Case enumPumpConfig.VSPSensorInSystem
                Select Case power
                    Case enumPumpPower.LTHWOnly
                        PdPow = 0.4
                    Case enumPumpPower.BothLTHWAndCHW
                        PdPow = 1.1
                End Select
        End Select
        Return PdPow
    End Function

    ''' <summary>
    ''' Only the enum itself is written, so a reader needs nothing else to rebuild the wrapper.
    ''' </summary>
    Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.SerialiseEnum("value", valueField)
    End Sub
End Class

Public Class BRUKLDemandControlType
    Implements IXmlSerialise

    Sub New()

    End Sub

    Sub New(ByVal value As DemandControlType)
        valueField = value
    End Sub


    Public Overrides Function ToString() As String
        Return BRUKLFuncs.DemandControlTypeToString(valueField)
    End Function

    Public Property Type() As DemandControlType
        Get
            Return valueField
        End Get
        Set(ByVal value As DemandControlType)
            valueField = value
        End Set
    End Property

    Private valueField As DemandControlType

    ''' <summary>
    ''' The coefficient is looked up again on every read, so it always follows the current Type.
    ''' </summary>
    Public ReadOnly Property Coefficient As Double
        Get
            Return BRUKLFuncs.DemandControlCoeffLookup(Me.Type)
        End Get
    End Property

    Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.SerialiseEnum("value", valueField)
    End Sub
End Class

Public Class BRUKLAirFlowRegulationType
    Implements IXmlSerialise

    Sub New()

    End Sub

    Sub New(ByVal value As AirFlowRegulationType)
        valueField = value
    End Sub


    Public Overrides Function ToString() As String
        Return BRUKLFuncs.AirFlowRegulationTypeToString(valueField)
    End Function

    Public Property Type() As AirFlowRegulationType
        Get
            Return valueField
        End Get
        Set(ByVal value As AirFlowRegulationType)
            valueField = value
        End Set
    End Property

    Private valueField As AirFlowRegulationType

    Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.SerialiseEnum("value", valueField)
    End Sub
End Class

Public Class PumpPowerData
    Public ePumpPower As enumPumpPower
    Public bVariablePump As Boolean

    Public Sub New(ByVal power As enumPumpPower, ByVal bVar As Boolean)
        ePumpPower = power : bVariablePump = bVar
    End Sub
End Class

Public Class RegulationObject
    Implements IXmlSerialise

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Callers of the base implementation get Nothing unless a derived class overrides this.
    ''' </summary>
    Public Overridable Function Clone() As RegulationObject
        Return Nothing
    End Function

    ''' <summary>
    ''' The base implementation adds nothing to node.
    ''' </summary>
    Public Overridable Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise

    End Sub
End Class
