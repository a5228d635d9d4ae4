' Models a heating circuit in which a boiler and pump serve a heat group and also a numbered port
' on another component, with Priority setting the order of that loop on export. When Parent is
' set, Components and Clear are passed to the parent circuit, which lets this object act as the
' heating half of a combined circuit. Setting CircuitLength recomputes the pressure drops and the
' pump's peak pressure from the boiler, port and heat group, so all of those must exist first.
' Clone, and Serialise when writing, rebuild the component list from Boiler and Pump.
Imports System.ComponentModel
Public Class hcircBoilerPort : Inherits hcircOneBoiler

    Private PortField As compPort = Nothing
    Private PriorityField As Integer = 0
    Private rm As Resources.ResourceManager = My.Resources.ResourceManager
    Sub New()
        ' The default display name comes from the resource strings and can be replaced later, as
        ' Clone does.
        Name = rm.GetString("LBL_NewHeatingCircuit")
    End Sub
    Overrides ReadOnly Property Type As tpdxEnums.CircuitType
        Get
            Return tpdxEnums.CircuitType.H_BoilerPort
        End Get
    End Property
    ''' <summary>
    ''' Priority is kept as a plain Integer in PriorityField and converted to and from the enum, and
    ''' that Integer is what Serialise stores.
    ''' </summary>
    <OurCategory("LBL_Circuit")>
    <OurDisplayName("LBL_Priority")>
    Public Property Priority() As tpdxEnums.PriorityType
        Get
            Return PriorityField
        End Get
        Set(ByVal value As tpdxEnums.PriorityType)
            PriorityField = value
        End Set
    End Property
    Public Overrides ReadOnly Property Components As Collections.ObjectModel.Collection(Of compBase)
        Get
            ' With a parent, this returns the parent's own collection, so anything added through
            ' this property changes the parent's list.
            If Not Parent Is Nothing Then
                Return Parent.Components
            Else
                Return MyBase.Components


            End If
        End Get
    End Property
    Overrides Sub Clear()
        ' With a parent, clearing this half clears the whole parent circuit. Without one, the heat
        ' group is unlinked in both directions and taken out of the project's plantroom list.
        If Not Parent Is Nothing Then
            Parent.Clear()
        Else
            If Not HeatGroup Is Nothing Then
                HeatGroup.Circuit = Nothing
                If tpdxGlobals.TheProject.Plantroom.HeatGroups.Contains(HeatGroup) Then tpdxGlobals.TheProject.Plantroom.HeatGroups.Remove(HeatGroup)
            End If
            HeatGroup = Nothing
        End If

    End Sub
    <Browsable(False)> Public Overrides ReadOnly Property GroupTypes() As Integer
        Get
            Return 1
        End Get
    End Property


    <Browsable(False)>
    Public Overrides Property CircuitLength() As Double
        Get
            Return MyBase.CircuitLength

        End Get
        Set(ByVal value As Double)
            ' HeatGroup, Boiler, Port and Pump must all be set, or this throws a
            ' NullReferenceException. For example, a length of 100 gives a heat group drop of 17 +
            ' 100/4 = 42, boiler and port drops of 25 each, and a pump peak of (25 + 25 + 42) /
            ' 0.712 ≈ 129.2.
            MyBase.CircuitLength = value
            HeatGroup.DesignPressureDrop = 17 + CircuitLength / 4
            Boiler.DesignPressureDrop = 25
            Port.PressureDrop = 25
            Pump.PeakPressure = (Boiler.DesignPressureDrop + Port.PressureDrop + HeatGroup.DesignPressureDrop) * 1 / 0.712

        End Set
    End Property

    <OurCategory("LBL_Circuit")>
    <OurDisplayName("LBL_CircuitLength")>
    Public Property CircuitLengthConv As String
        Get
            Return tpdxGlobals.Converter.GetStringByValue(CircuitLength, 12, 0, -1)
        End Get
        Set(ByVal value As String)
            ' The parsed value is assigned through CircuitLength rather than the base property, so
            ' the pressure drops are recomputed as well.
            Dim newv As Double = tpdxGlobals.Converter.GetValueByString(value, 12, -1, 0)
            CircuitLength = newv
        End Set
    End Property

    <OurCategory("LBL_Components")> Public Property Port() As compPort
        Get
            Return PortField
        End Get
        Set(ByVal value As compPort)
            PortField = value
        End Set
    End Property

    Public Overrides Sub Export(ByVal plnt As TPD.PlantRoom, ByVal offset As Point)
        ' The heat group and the port's parent must already have TPD objects, because only the
        ' boiler and pump are exported here.
        Dim heatgrp As TPD.HeatingGroup = HeatGroup.TPDObject

        Dim tpdPump As TPD.Pump = Me.Pump.Export(plnt, True)
        Dim tpdBoiler As TPD.MultiBoiler = Me.Boiler.Export(plnt, True)
        Dim pparent As TPD.PlantComponent = Port.Parent.TPDObject

        ' The boiler, the pump and the heat group are placed relative to offset: the pump 100 to
        ' the right of the boiler and the heat group 120 above the pump.
        tpdBoiler.SetPosition(offset.X, offset.Y)
        tpdPump.SetPosition(offset.X + 100, offset.Y)

        heatgrp.SetPosition(offset.X + 100, offset.Y + 120)
        heatgrp.SetDirection(CType(2, TPD.tpdDirection))

        ' Priority decides which load sees the boiler's flow first. Heating pipes the heat group
        ' before the port, and DHW pipes the port before the heat group. Any other value adds no
        ' pipes.
        Select Case Priority
            Case tpdxEnums.PriorityType.Heating
                plnt.AddPipe(tpdBoiler, 1, tpdPump, 1)
                plnt.AddPipe(tpdPump, 1, heatgrp, 1)
                plnt.AddPipe(heatgrp, 1, pparent, Port.PortNumber)
                plnt.AddPipe(pparent, Port.PortNumber, tpdBoiler, 1)

            Case tpdxEnums.PriorityType.DHW
                plnt.AddPipe(tpdBoiler, 1, tpdPump, 1)
                plnt.AddPipe(tpdPump, 1, pparent, Port.PortNumber)
                plnt.AddPipe(pparent, Port.PortNumber, heatgrp, 1)
                plnt.AddPipe(heatgrp, 1, tpdBoiler, 1)
        End Select


    End Sub

    Public Overrides Function Clone(srcs As Dictionary(Of FuelSource, FuelSource), renews As Dictionary(Of Renewable, Renewable), grps As Dictionary(Of BaseGroup, BaseGroup)) As BaseCircuit
        Dim newCirc As New hcircBoilerPort
        newCirc.BRUKL_HVACMonitoring = BRUKL_HVACMonitoring
        newCirc.Name = Name
        newCirc.Priority = Priority
        ' grps must map this heat group to its copy, or the Dictionary indexer throws
        ' KeyNotFoundException.
        newCirc.HeatGroup = grps(Me.HeatGroup)
        newCirc.Boiler = Me.Boiler.Clone(Nothing, srcs, Nothing, Nothing)
        newCirc.Pump = Me.Pump.Clone(Nothing, srcs, Nothing, Nothing)
        newCirc.Port = Me.Port.Clone
        ' The new circuit has no parent yet, so this clears its own list, which is then refilled
        ' with the cloned boiler and pump.
        newCirc.Components.Clear()
        newCirc.Components.Add(newCirc.Boiler)
        newCirc.Components.Add(newCirc.Pump)
        ' This is assigned last because the setter reads HeatGroup, Boiler, Port and Pump, which
        ' are all set above.
        newCirc.CircuitLength = CircuitLength

        ' The copy's regs object is a new BRUKL_HeatCirc that keeps only the heat source type and
        ' the heating type. It is attached to the mapped heat group, which may be shared with
        ' other clones.
        Dim regs As BRUKL_HeatCirc = CType(HeatGroup.RegsObject, BRUKL_HeatCirc)
        Dim newregs As New BRUKL_HeatCirc
        newregs.HeatSource = New BRUKLHeatSource(regs.HeatSource.Type)
        newregs.HeatingType = New BRUKLHeatingType(regs.HeatingType.Type)
        newCirc.HeatGroup.RegsObject = newregs

        Return newCirc
    End Function
    Public Overrides Sub Serialise(ByVal node As XmlWrapper)
        If node.Type = XmlWrapper.WRType.Write Then
            ' This resets MyBase.Components and not the overridden Components, so the saved list
            ' is this circuit's own boiler and pump even when a parent is set.
            MyBase.Components.Clear()
            MyBase.Components.Add(Boiler)
            MyBase.Components.Add(Pump)
        End If
        MyBase.Serialise(node)
        ' Port and Priority are written after the base data, under these key names.
        node.Serialise("Port", PortField)
        node.Serialise("Priority", PriorityField)

    End Sub


End Class
