' Extends the single-boiler heating circuit with a port on another plant component and a priority
' that picks the loop order on export. When a parent circuit is set, Components and Clear use the
' parent's. Setting CircuitLength derives pressures that include the port's drop. Export connects
' boiler, pump, heating group and the component that owns the port in a closed loop.
Imports System.ComponentModel
Imports TasConv
Imports TPD

Public Class hcircBoilerPort : Inherits hcircOneBoiler

    Public Overrides ReadOnly Property Type As tpdxEnums.CircuitType
        Get
            Return tpdxEnums.CircuitType.H_BoilerPort
        End Get
    End Property

    Public Sub New(parent As BaseCircuit)
        MyBase.New(parent)
        Name = tpdxGlobals.RM.GetString("LBL_NewHeatingCircuit")
    End Sub

    ''' <summary>
    ''' Stored as an Integer starting at 0 and exposed as a PriorityType.
    ''' </summary>
    Private PriorityField As Integer = 0
    <OurCategory("LBL_Circuit")>
    <OurDisplayName("LBL_Priority")>
    Public Property Priority As tpdxEnums.PriorityType
        Get
            Return PriorityField
        End Get
        Set(value As tpdxEnums.PriorityType)
            PriorityField = value
        End Set
    End Property

    Public Overrides ReadOnly Property Components As System.Collections.ObjectModel.Collection(Of compBase)
        Get
            ' With a parent, this circuit uses the parent's component list.
            If Parent IsNot Nothing Then Return Parent.Components
            Return MyBase.Components
        End Get
    End Property

    ''' <summary>
    ''' Without a parent, only the heating group is detached and removed from the plant room.
    ''' </summary>
    Public Overrides Sub Clear()
        If Parent IsNot Nothing Then
            Parent.Clear()
        Else
            If HeatGroup IsNot Nothing Then
                HeatGroup.Circuit = Nothing
                If PlantRoom.HeatGroups.Contains(HeatGroup) Then PlantRoom.HeatGroups.Remove(HeatGroup)
            End If
            HeatGroup = Nothing
        End If
    End Sub

    <Browsable(False)>
    Public Overrides ReadOnly Property GroupTypes As Integer
        Get
            Return tpdxEnums.GroupType.Heating
        End Get
    End Property

    <Browsable(False)>
    Public Overrides Property CircuitLength As Double
        Get
            Return MyBase.CircuitLength
        End Get
        Set(value As Double)
            MyBase.CircuitLength = value
            ' HeatGroup, Boiler, Port and Pump must be set first. Example: length 40 gives group
            ' drop 17 + 40/4 = 27, boiler and port 25 each, pump peak (25 + 25 + 27) / 0.712 ≈
            ' 108.1.
            HeatGroup.DesignPressureDrop = 17 + CircuitLength / 4
            Boiler.DesignPressureDrop = 25
            Port.PressureDrop = 25
            Pump.PeakPressure= (Boiler.DesignPressureDrop + Port.PressureDrop + HeatGroup.DesignPressureDrop) / 0.712
        End Set
    End Property
    <OurCategory("LBL_Circuit")>
    <OurDisplayName("LBL_CircuitLength")>
    Public Property CircuitLengthConv As String
        Get
            Return Converter.GetStringByValue(CircuitLength, 12, 0, -1)
        End Get
        Set(value As String)
            Dim d As Double = Converter.GetValueByString(value, 12, -1, 0)
            CircuitLength = d
        End Set
    End Property

    ''' <summary>
    ''' Starts as Nothing until a port is assigned.
    ''' </summary>
    Private PortField As compPort = Nothing
    <OurCategory("LBL_Components")>
    Public Property Port As compPort
        Get
            Return PortField
        End Get
        Set(value As compPort)
            PortField = value
        End Set
    End Property
    Public Overrides Sub Export(plnt As TPD.PlantRoom, offset As Point)
        ' Get all the eframe Objects
        Dim heatgrp As HeatingGroup = HeatGroup.TPDObject
        Dim tpdPump As Pump = Pump.Export(plnt, True)
        Dim tpdBoiler As MultiBoiler = Boiler.Export(plnt, True)
        Dim baseComp As PlantComponent ' Port
        ' Pipes join at the exported object of the port's parent component, on Port.PortNumber.
        baseComp = Port.Parent.TPDObject

        ' Place all items in the correct place.
        tpdBoiler.SetPosition(offset.X, offset.Y)
        tpdPump.SetPosition(offset.X + 100, offset.Y)
        heatgrp.SetPosition(offset.X + 100, offset.Y + 120)
        heatgrp.SetDirection(CType(2, TPD.tpdDirection))

        ' Set, export relevant stuff.
        Select Case Priority
            ' DHW runs boiler, pump, port, group, back to boiler; Heating runs boiler, pump,
            ' group, port, back to boiler; any other priority adds no pipes.
            Case tpdxEnums.PriorityType.DHW
                plnt.AddPipe(tpdBoiler, 1, tpdPump, 1)
                plnt.AddPipe(tpdPump, 1, baseComp, Port.PortNumber)
                plnt.AddPipe(baseComp, Port.PortNumber, heatgrp, 1)
                plnt.AddPipe(heatgrp, 1, tpdBoiler, 1)
            Case tpdxEnums.PriorityType.Heating
                plnt.AddPipe(tpdBoiler, 1, tpdPump, 1)
                plnt.AddPipe(tpdPump, 1, heatgrp, 1)
                plnt.AddPipe(heatgrp, 1, baseComp, Port.PortNumber)
                plnt.AddPipe(baseComp, Port.PortNumber, tpdBoiler, 1)
        End Select
    End Sub
    Public Overrides Function Clone(parent As BaseCircuit, srcs As Dictionary(Of IFuelSource, IFuelSource), renews As Dictionary(Of Renewable, Renewable), grps As Dictionary(Of BaseGroup, BaseGroup)) As BaseCircuit
        Dim cc As hcircBoilerPort = New hcircBoilerPort(parent)
        cc.BRUKL_HVACMonitoring = BRUKL_HVACMonitoring
        cc.Name = Name
        cc.Priority = Priority
        ' The source group must be a key in grps.
        cc.HeatGroup = grps(HeatGroup)
        cc.Boiler = Boiler.Clone(cc, srcs, Nothing)
        cc.Pump = Pump.Clone(cc, srcs, Nothing)
        cc.Port = Port.Clone()
        ' The list gets the cloned boiler and pump only; the port is held in the Port property.
        cc.Components.Clear()
        cc.Components.Add(cc.Boiler)
        cc.Components.Add(cc.Pump)
        ' Set after the boiler, pump and port are cloned, so the setter writes to the copies.
        cc.CircuitLength = CircuitLength
        Dim bc As BRUKL_HeatCirc = HeatGroup.RegsObject
        ' The mapped group receives a new regulation object with the heat source and heating type
        ' read from the source group's object.
        Dim cbc As New BRUKL_HeatCirc
        cbc.HeatSource = New BRUKLHeatSource(bc.HeatSource.Type)
        cbc.HeatingType = New BRUKLHeatingType(bc.HeatingType.Type)
        cc.HeatGroup.RegsObject = cbc
        Return cc
    End Function

    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        ' Port and priority follow the base circuit's data in the node.
        node.Serialise(Of compPort)("Port", PortField)
        node.Serialise("Priority", PriorityField)
    End Sub
End Class
