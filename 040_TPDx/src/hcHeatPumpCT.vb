' Models a heat pump circuit whose water loop rejects heat through a cooling tower: a cooling
' tower, a pump and a water-source heat pump form the loop, and the heat pump also serves a
' refrigerant group. The circuit owns the three components and keeps a two-way link with the
' group. The constructor, InitComponents, the RefrigerantGroup getter and Serialise set the
' group's Circuit to this instance, and Clear removes it. Setting CircuitLength updates the
' group's design pressure drop. Export writes and pipes the parts in a TPD plant room.
Imports System.ComponentModel
Imports System.Drawing
Imports TasConv
Public Class hcHeatPumpCT
    Inherits BaseCircuit

    Dim rm As System.Resources.ResourceManager
    Public Sub New()
        MyBase.New()
        rm = My.Resources.Resources.ResourceManager
        Init()
    End Sub

    Public Sub New(refgrp As RefGroup)
        MyBase.New()
        rm = My.Resources.Resources.ResourceManager

        ' Assigned before Init so that InitComponents can link the group back. It is then added to
        ' the plantroom list only if missing, which avoids duplicates.
        RefrigerantGroup = refgrp

        Init()
        If Not TheProject.Plantroom.RefrigerantGroups.Contains(refgrp) Then
            TheProject.Plantroom.RefrigerantGroups.Add(refgrp)
        End If
    End Sub
    Private Sub Init()

        Name = rm.GetString("LBL_NewRefrigerantCircuit")
        ' Tags the heat pump as part of a refrigerant group. HeatPumpField already exists because
        ' field initializers run before this body.
        HeatPump.GroupType = tpdxEnums.GroupType.Refrigerant
        InitComponents()
    End Sub
    Public Overrides Sub InitComponents()
        ' Rebuilds the list in the order pump, heat pump, cooling tower from the current fields.
        ' Clone relies on this after swapping in copied parts.
        Components.Clear()
        Components.Add(PumpField)
        Components.Add(HeatPumpField)
        Components.Add(CoolingTowerField)
        If RefrigerantGroup IsNot Nothing Then
            RefrigerantGroup.Circuit = Me
        End If
    End Sub

    Public Overrides ReadOnly Property Type() As tpdxEnums.CircuitType
        Get
            Return (tpdxEnums.CircuitType.HC_HPCoolTower)
        End Get
    End Property

    Public Overrides Sub Clear()
        ' Detaches and unregisters the group; with no group attached, only the field is cleared.
        If Me.GroupField IsNot Nothing Then
            GroupField.Circuit = Nothing
            If TheProject.Plantroom.RefrigerantGroups.Contains(GroupField) Then
                TheProject.Plantroom.RefrigerantGroups.Remove(GroupField)
            End If
        End If
        GroupField = Nothing
    End Sub


    Private PumpField As New compPump
    Private HeatPumpField As New compWaterSourceHeatPump
    Private CoolingTowerField As New compCoolingTower
    Private GroupField As RefGroup = Nothing
    <Browsable(False)>
    Public Overrides ReadOnly Property GroupTypes() As Integer
        Get
            ' Heating and Refrigerant are summed into the Integer reported as this circuit's
            ' supported group types.
            Return 0 + tpdxEnums.GroupType.Heating + tpdxEnums.GroupType.Refrigerant
        End Get
    End Property

    <Browsable(False)>
    Public Overrides Property CircuitLength() As Double
        Get
            Return MyBase.CircuitLength
        End Get
        Set(value As Double)
            MyBase.CircuitLength = value
            ' The pressure drop follows the length as 17 + length / 4. For example, a length of 60
            ' gives 17 + 15 = 32. A group must be attached before this setter runs.
            RefrigerantGroup.DesignPressureDrop = 17 + CircuitLength / 4
        End Set
    End Property

    <OurCategory("LBL_Circuit"), OurDisplayName("LBL_CircuitLength")>
    Public Property CircuitLengthConv() As String
        Get
            ' Formats CircuitLength through Converter with index 12, the same index the setter
            ' parses with.
            Return Converter.GetStringByValue(CircuitLength, 12, 0, -1)
        End Get
        Set(value As String)
            Dim val As Double = Converter.GetValueByString(value, 12, -1, 0)
            CircuitLength = val
        End Set
    End Property
    <OurCategory("LBL_Components")>
    Public Property Pump() As compPump
        Get
            Return PumpField
        End Get
        Set(Value As compPump)
            PumpField = Value
        End Set
    End Property
    <OurDisplayName("LBL_WaterSourceHeatPumpNoDash"), OurCategory("LBL_Components")>
    Public Property HeatPump() As compWaterSourceHeatPump
        Get
            Return HeatPumpField
        End Get
        Set(Value As compWaterSourceHeatPump)
            HeatPumpField = Value
        End Set
    End Property
    <OurDisplayName("LBL_CoolingTower"), OurCategory("LBL_Components")>
    Public Property CoolingTower() As compCoolingTower
        Get
            Return CoolingTowerField
        End Get
        Set(Value As compCoolingTower)
            CoolingTowerField = Value
        End Set
    End Property
    <OurDisplayName("LBL_RefrigerantGroup"), OurCategory("LBL_Components")>
    Public Property RefrigerantGroup() As RefGroup
        Get
            ' Reading the group restores its back-link to this circuit if something else had
            ' changed it.
            If GroupField IsNot Nothing AndAlso GroupField.Circuit IsNot Me Then
                GroupField.Circuit = Me
            End If
            Return GroupField
        End Get
        Set(ByVal Value As RefGroup)
            GroupField = Value
        End Set
    End Property

    Public Overrides Sub Export(plnt As TPD.PlantRoom, offset As Point)
        ' The group and components are named after the circuit just before export.
        RefrigerantGroup.Name = String.Format(rm.GetString("FMT_NameRefrigerantCollection"), Name)
        HeatPump.Name = String.Format(rm.GetString("FMT_NameHeatPump"), Name)
        Pump.Name = String.Format(rm.GetString("FMT_NamePump"), Name)

        Dim ct As TPD.CoolingTower = Me.CoolingTower.Export(plnt, True)
        Dim pmp As TPD.Pump = Me.Pump.Export(plnt, True)
        ' The group is not exported here; its existing TPDObject is used directly.
        Dim refgrp As TPD.RefrigerantGroup = RefrigerantGroup.TPDObject
        Dim hp As TPD.HeatPump = Me.HeatPump.Export(plnt, True)
        ' Laid out 70 units apart from offset. With offset (0, 0), the cooling tower, pump, heat
        ' pump and group sit at x = 0, 70, 140 and 210.
        ct.SetPosition(offset.X, offset.Y)
        pmp.SetPosition(offset.X + 70, offset.Y)
        hp.SetPosition(offset.X + 140, offset.Y)
        refgrp.SetPosition(offset.X + 210, offset.Y)

        ' Port-1 pipes close the water loop: cooling tower to pump, pump to heat pump, heat pump
        ' back to cooling tower.
        plnt.AddPipe(ct, 1, pmp, 1)
        plnt.AddPipe(pmp, 1, hp, 1)
        plnt.AddPipe(hp, 1, ct, 1)

        ' Heat pump port 2 is piped to the group and back, giving flow and return on the
        ' refrigerant side.
        plnt.AddPipe(hp, 2, refgrp, 1)
        plnt.AddPipe(refgrp, 1, hp, 2)
    End Sub
    Public Overrides Function Clone(srcs As Dictionary(Of FuelSource, FuelSource), renews As Dictionary(Of Renewable, Renewable), grps As Dictionary(Of BaseGroup, BaseGroup)) As BaseCircuit
        ' grps must hold this circuit's group, since the Dictionary indexer throws on a missing
        ' key. The copied parts replace the ones made by the constructor.
        Dim ct As New hcHeatPumpCT With {
            .Name = Name,
            .RefrigerantGroup = grps(RefrigerantGroup),
            .PumpField = Pump.Clone(Nothing, srcs, Nothing, Nothing),
            .HeatPump = HeatPump.Clone(Nothing, srcs, Nothing, Nothing),
            .CoolingTower = CoolingTower.Clone(Nothing, srcs, Nothing, Nothing)}
        ' Needed because Components still lists the constructor's original parts; rebuilding swaps
        ' in the clones and links the cloned group.
        ct.InitComponents()
        ' Copied after the group is set so the cloned group gets its pressure drop from this
        ' length.
        ct.CircuitLength = CircuitLength
        Return ct
    End Function
    Public Sub SetGroup(y As RefGroup)

        ' Assigns the field directly; the group's Circuit link is set afterwards in Serialise.
        GroupField = y

    End Sub
    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise(Of compPump)("Pump", PumpField)
        node.Serialise(Of compWaterSourceHeatPump)("HeatPump", HeatPumpField)
        node.Serialise(Of compCoolingTower)("CoolingTower", CoolingTowerField)
        ' The group goes through the plantroom's RefrigerantGroups list with SetGroup as its
        ' setter, rather than being serialised as a nested object like the components.
        node.SerialiseIndex(Of RefGroup)("Group", TheProject.Plantroom.RefrigerantGroups, GroupField, AddressOf SetGroup)
        ' Restores the back-reference on load of a group that was resolved.
        If node.Type = XmlWrapper.WRType.Read AndAlso GroupField IsNot Nothing Then
            GroupField.Circuit = Me
        End If
    End Sub
End Class
