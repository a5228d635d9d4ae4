' Wraps a single HvacType value so it can be shown as text, written to XML and mapped to
' pump-power settings. The three instance getters all go through the shared PumpPowerDataLookup,
' which reads one static table keyed by the enum's integer value. Every instance therefore shares
' the same mapping, and only the Type property differs between them.
Option Explicit On

Public Class BRUKLHVACType
    Implements IXmlSerialise

    Property Type As HvacType
    
    Public Overrides Function ToString() As String
        Return HvacTypeHelperMethods.ToFullString(Type)
    End Function

    ''' <summary>
    ''' Get the pump power data for the BRUKL HVAC Type. - can throw NullReferenceException if requested HVAC Type is not in the lookup.
    ''' </summary>
    Public Function GetPumpPowerType() As enumPumpPower
        Return PumpPowerDataLookup(Me.Type).ePumpPower
    End Function

    ''' <summary>
    ''' Get the variable pump flag for the BRUKL HVAC Type.
    ''' </summary>
    Public Function GetVariablePump() As Boolean
        Return PumpPowerDataLookup(Me.Type).bVariablePump
    End Function

    ''' <summary>
    ''' Lookup the pump power data for the BRUKL HVAC Type.
    ''' </summary>
    Public Function GetPumpPowerData() As PumpPowerData
        Return PumpPowerDataLookup(Me.Type)
    End Function

    ''' <summary>
    ''' Built once and shared by all instances. The 29 keys, 0 to 28, are HvacType integer values,
    ''' and each entry pairs a pump-power category with the variable-pump flag. For example, key 14
    ''' gives BothLTHWAndCHW with True, while key 12 gives BothLTHWAndCHW with False.
    ''' </summary>
    Private Shared ReadOnly _pumpDictionary As New Dictionary(Of Integer, PumpPowerData) From
    {
        {0, New PumpPowerData(enumPumpPower.None, False)},
        {1, New PumpPowerData(enumPumpPower.LTHWOnly, True)},
        {2, New PumpPowerData(enumPumpPower.LTHWOnly, True)},
        {3, New PumpPowerData(enumPumpPower.LTHWOnly, True)},
        {4, New PumpPowerData(enumPumpPower.None, False)},
        {5, New PumpPowerData(enumPumpPower.None, False)},
        {6, New PumpPowerData(enumPumpPower.None, False)},
        {7, New PumpPowerData(enumPumpPower.None, False)},
        {8, New PumpPowerData(enumPumpPower.None, False)},
        {9, New PumpPowerData(enumPumpPower.None, False)},
        {10, New PumpPowerData(enumPumpPower.None, False)},
        {11, New PumpPowerData(enumPumpPower.None, False)},
        {12, New PumpPowerData(enumPumpPower.BothLTHWAndCHW, False)},
        {13, New PumpPowerData(enumPumpPower.BothLTHWAndCHW, False)},
        {14, New PumpPowerData(enumPumpPower.BothLTHWAndCHW, True)},
        {15, New PumpPowerData(enumPumpPower.BothLTHWAndCHW, True)},
        {16, New PumpPowerData(enumPumpPower.BothLTHWAndCHW, True)},
        {17, New PumpPowerData(enumPumpPower.BothLTHWAndCHW, False)},
        {18, New PumpPowerData(enumPumpPower.BothLTHWAndCHW, False)},
        {19, New PumpPowerData(enumPumpPower.BothLTHWAndCHW, False)},
        {20, New PumpPowerData(enumPumpPower.BothLTHWAndCHW, False)},
        {21, New PumpPowerData(enumPumpPower.BothLTHWAndCHW, False)},
        {22, New PumpPowerData(enumPumpPower.BothLTHWAndCHW, True)},
        {23, New PumpPowerData(enumPumpPower.BothLTHWAndCHW, True)},
        {24, New PumpPowerData(enumPumpPower.BothLTHWAndCHW, False)},
        {25, New PumpPowerData(enumPumpPower.None, False)},
        {26, New PumpPowerData(enumPumpPower.None, False)},
        {27, New PumpPowerData(enumPumpPower.None, False)},
        {28, New PumpPowerData(enumPumpPower.BothLTHWAndCHW, True)}
    }

    ''' <summary>
    ''' Look up PumpPowerData for a given HvacType. Returns Nothing if not found.
    ''' </summary>
    Public Shared Function PumpPowerDataLookup(eType As HvacType) As PumpPowerData
        ' The HvacType argument is compared by its integer value against the Integer keys. Testing
        ' first means a missing key yields Nothing rather than the KeyNotFoundException that a
        ' direct indexer read would raise.
        If _pumpDictionary.ContainsKey(eType) Then
            Return _pumpDictionary(eType)
        Else
            Return Nothing
        End If
    End Function

    Public Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        With node
            ' Only the enum is written, under the name "value". Nothing from the pump table is
            ' stored, because the getters always derive it from Type.
            .SerialiseEnum("value", Type)
        End With
        
    End Sub

    Sub New(value As HvacType)
        Me.Type = value
    End Sub

    ''' <summary>
    ''' Leaves Type at the enum's zero value, which maps to key 0, so GetPumpPowerType returns None
    ''' and GetVariablePump returns False.
    ''' </summary>
    Sub New()

    End Sub
    
End Class
