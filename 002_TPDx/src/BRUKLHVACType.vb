''' <summary>
''' Holds one hvacType value and derives pump data from it: GetPumpPowerType and GetVariablePump
''' both pass the stored value to PumpPowerDataLookup, which maps the type's numeric value to a
''' PumpPowerData pair of pump power kind and variable-pump flag. ToString and Serialise work on the
''' same stored field.
''' </summary>
Public Class BRUKLHVACType
    Implements IXmlSerialise

    Sub New()

    End Sub

    Sub New(value As hvacType)
        _val = value
    End Sub

    Public Overrides Function ToString() As String
        Return BRUKLFuncs.hvacTypeToString(_val)
    End Function

    Private _val As hvacType
    Public Property Type As hvacType
        Set(value As hvacType)
            _val = value
        End Set
        Get
            Return _val
        End Get
    End Property

    ''' <summary>
    ''' Needs _val to be in the lookup table; otherwise the lookup gives Nothing and reading
    ''' ePumpPower from it fails.
    ''' </summary>
    Function GetPumpPowerType() As enumPumpPower
        Return PumpPowerDataLookup(_val).ePumpPower
    End Function

    Function GetVariablePump() As Boolean
        Return PumpPowerDataLookup(_val).bVariablePump
    End Function

    ''' <summary>
    ''' A new dictionary is filled with 27 entries on each call; its keys are the numeric values 0
    ''' to 26 of hvacType.
    ''' </summary>
    Public Function PumpPowerDataLookup(eType As hvacType) As PumpPowerData
        Dim retData As PumpPowerData

        Dim d As New Dictionary(Of Integer, PumpPowerData)

        d.Add(0, New PumpPowerData(enumPumpPower.None, False))
        ' Keys 1 to 3 are LTHW-only with a variable pump; 0, 4 to 11, 25 and 26 have no pump power
        ' at all.
        d.Add(1, New PumpPowerData(enumPumpPower.LTHWOnly, True))
        d.Add(2, New PumpPowerData(enumPumpPower.LTHWOnly, True))
        d.Add(3, New PumpPowerData(enumPumpPower.LTHWOnly, True))
        d.Add(4, New PumpPowerData(enumPumpPower.None, False))
        d.Add(5, New PumpPowerData(enumPumpPower.None, False))
        d.Add(6, New PumpPowerData(enumPumpPower.None, False))
        d.Add(7, New PumpPowerData(enumPumpPower.None, False))
        d.Add(8, New PumpPowerData(enumPumpPower.None, False))
        d.Add(9, New PumpPowerData(enumPumpPower.None, False))
        d.Add(10, New PumpPowerData(enumPumpPower.None, False))
        d.Add(11, New PumpPowerData(enumPumpPower.None, False))
        ' Keys 12 to 24 all need both LTHW and CHW pumping, but only 14, 15, 16, 22 and 23 are
        ' marked variable.
        d.Add(12, New PumpPowerData(enumPumpPower.BothLTHWAndCHW, False))
        d.Add(13, New PumpPowerData(enumPumpPower.BothLTHWAndCHW, False))
        d.Add(14, New PumpPowerData(enumPumpPower.BothLTHWAndCHW, True))
        d.Add(15, New PumpPowerData(enumPumpPower.BothLTHWAndCHW, True))
        d.Add(16, New PumpPowerData(enumPumpPower.BothLTHWAndCHW, True))
        d.Add(17, New PumpPowerData(enumPumpPower.BothLTHWAndCHW, False))
        d.Add(18, New PumpPowerData(enumPumpPower.BothLTHWAndCHW, False))
        d.Add(19, New PumpPowerData(enumPumpPower.BothLTHWAndCHW, False))
        d.Add(20, New PumpPowerData(enumPumpPower.BothLTHWAndCHW, False))
        d.Add(21, New PumpPowerData(enumPumpPower.BothLTHWAndCHW, False))
        d.Add(22, New PumpPowerData(enumPumpPower.BothLTHWAndCHW, True))
        d.Add(23, New PumpPowerData(enumPumpPower.BothLTHWAndCHW, True))
        d.Add(24, New PumpPowerData(enumPumpPower.BothLTHWAndCHW, False))
        d.Add(25, New PumpPowerData(enumPumpPower.None, False))
        d.Add(26, New PumpPowerData(enumPumpPower.None, False))

        ' eType is matched by its integer value; a type outside 0 to 26 yields Nothing rather than
        ' an exception.
        If d.ContainsKey(eType) Then
            retData = d(eType)
        Else
            retData = Nothing
        End If

        PumpPowerDataLookup = retData
    End Function

    Public Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.SerialiseEnum(Of hvacType)("value", _val)
    End Sub
End Class

''' <summary>
''' Pairs a pump power kind with whether the pump is variable; BRUKLPumpConfigType.PumpPowerDensity
''' reads both fields.
''' </summary>
Public Class PumpPowerData
    Public ePumpPower As enumPumpPower
    Public bVariablePump As Boolean

    Public Sub New(power As enumPumpPower, bVar As Boolean)
        ePumpPower = power
        bVariablePump = bVar
    End Sub
End Class
