' Represents one demand result series: a DemandType tag plus hourly values, fuel source and
' component type that come from ResultItem. The copying constructor maps the fuel source through a
' lookup so the new item points at the matching source in another set. Serialise adds the type
' after the base fields.
Imports TPDx2021

Public Class DemandItem
    Inherits ResultItem
    Implements IDemandItem

    Property Type() As DemandType Implements IDemandItem.Type
    Public Sub New()

    End Sub

    Public Sub New(ByVal e As DemandType)
        Me.Type = e
    End Sub

    Public Sub New(ByVal e As DemandType, hourlyVals As Single(), obj As Object)
        Me.Type = e
        Me.HourlyValues = hourlyVals
        Me.SetObject(obj)
    End Sub
    Public Sub New(toCopy As DemandItem, fsrc As Dictionary(Of IFuelSource, IFuelSource))
        Me.HourlyValues = toCopy.HourlyValues

        ' If fsrc has no key for toCopy.FuelSource, the Dictionary indexer throws
        ' KeyNotFoundException. A Nothing source is left unset.
        If toCopy.FuelSource IsNot Nothing Then Me.FuelSource = fsrc(toCopy.FuelSource)

        Me.ComponentType = toCopy.ComponentType

        Me.Type = toCopy.Type
    End Sub

    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)

        node.SerialiseEnum("type", Me.Type)

    End Sub


End Class
