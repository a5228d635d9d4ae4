''' <summary>
''' Result item tagged with a DemandType, written after the base fields. The copy constructor reads
''' hourly values through the HourlyValues getter, so any 0.95 monitoring factor is baked in, while
''' HVACMonitoring stays False.
''' </summary>
Public Class DemandItem
    Inherits ResultItem
    Public type As DemandType
    Public Sub New()

    End Sub
    Public Sub New(e As DemandType)
        type = e
    End Sub

    Public Sub New(toCopy As DemandItem, fsrc As Dictionary(Of TPDx.FuelSource, TPDx.FuelSource))
        MyBase.New()
        HourlyValues = toCopy.HourlyValues
        If toCopy.FuelSource IsNot Nothing Then
            FuelSource = fsrc(toCopy.FuelSource)
        End If
        ComponentType = toCopy.ComponentType
        type = toCopy.type
    End Sub
    Public Overrides Sub Serialise(node As TPDx.XmlWrapper)
        MyBase.Serialise(node)
        node.SerialiseEnum(Of DemandType)("type", type)
    End Sub
End Class
