' Models two heating/cooling circuits. Each owns a water-source heat pump and a pump, plus either
' a dry cooler or a cooling tower, and links to a refrigerant group kept in the plant room's group
' list. The circuit and its group point at each other: setting RefrigerantGroup, or calling
' InitComponents, points the group back at the circuit, and Clear breaks the link and drops the
' group from the plant room. Export names and places the components in a row and pipes them into a
' water loop, plus a pair of pipes between the heat pump and the group. Both property-transfer
' methods copy heat pump settings to or from a shared store, handing over to Parent when there is
' one.
Option Explicit On

Imports TPD
Imports TasConv

Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Drawing

Public Class hcHeatPumpDC
  Inherits BaseCircuit

  ''' <summary>
  ''' The component fields are built with this circuit as owner before any constructor body runs.
  ''' The Components list holds whatever these fields hold when InitComponents runs, so after
  ''' replacing one through its setter InitComponents must run again, as Clone does.
  ''' </summary>
  Private _drycooler As New compDryCooler(Me)
  Private _pump As New compPump(Me)
  Private _hpdrycooler As New compWaterSourceHeatPump(Me)
  ''' <summary>
  ''' This field is kept in step with group.circuit by the RefrigerantGroup setter. SetGroup writes
  ''' it without that step.
  ''' </summary>
  Private group As RefGroup = Nothing

  Sub New(pl As Plantroom)
    MyBase.new(pl)
    Init()
  End Sub
  ''' <summary>
  ''' The group is set before Init so that InitComponents points it back at this circuit. The
  ''' Contains check means a group already in the plant room's list is not added twice.
  ''' </summary>
  Sub New(pl As Plantroom, refgrp As RefGroup)
    MyBase.new(pl)
    Me.RefrigerantGroup = refgrp
    Init()
    If Not PlantRoom.RefrigerantGroups.Contains(refgrp) Then PlantRoom.RefrigerantGroups.Add(refgrp)
  End Sub

  Private Sub Init()
    Name = RM.GetString("LBL_NewRefrigerantCircuit")
    HeatPump.GroupType = tpdxEnums.GroupType.Refrigerant
    InitComponents()
  End Sub
  ''' <summary>
  ''' Rebuilds the list from scratch, so repeated calls never duplicate entries. The order stored
  ''' here is heat pump, pump, dry cooler.
  ''' </summary>
  Public Overrides Sub InitComponents()
    Components.Clear()
    Components.Add(HeatPump)
    Components.Add(Pump)
    Components.Add(DryCooler)
    If RefrigerantGroup IsNot Nothing Then RefrigerantGroup.Circuit = Me
  End Sub
  Public Overrides ReadOnly Property Type() As tpdxEnums.CircuitType
    Get
      Return tpdxEnums.CircuitType.HC_HPDryCooler
    End Get
  End Property
  ''' <summary>
  ''' Detaches and unregisters only the group; the components are left as they are. Afterwards
  ''' RefrigerantGroup returns Nothing.
  ''' </summary>
  Public Overrides Sub Clear()
    If group IsNot Nothing Then
      group.Circuit = Nothing
      If PlantRoom.refrigerantGroups.Contains(group) Then
        PlantRoom.refrigerantGroups.Remove(group)
      End If
    End If
    group = Nothing
  End Sub

  <Browsable(False)> Overloads Overrides ReadOnly Property GroupTypes() As Integer
    Get
      Return 0 + 2 + 1
    End Get
  End Property
  ''' <summary>
  ''' Setting the length also resets the group's design pressure drop, so a group must be set first.
  ''' Example: a length of 40 gives 17 + 40 / 4 = 27.
  ''' </summary>
  <Browsable(False)> Overloads Overrides Property CircuitLength() As Double
    Get
      Return MyBase.CircuitLength
    End Get
    Set(ByVal value As Double)
      MyBase.CircuitLength = value
      Me.RefrigerantGroup.DesignPressureDrop = 17.0 + CircuitLength / 4.0
    End Set
  End Property
  ''' <summary>
  ''' Circuit length converted
  ''' </summary>
  ''' <value>String containing the length.</value>
  ''' <returns>String containing the length.</returns>
  <OurCategory("LBL_Circuit"), _
           OurDisplayName("LBL_CircuitLength")> Public Property CircuitLengthConv() As String
    Get
      Return Converter.GetStringByValue(CircuitLength, TasConv.ConvType.conPipeLength, 0, -1)
    End Get
    Set(ByVal value As String)
      ' Parsing goes through CircuitLength rather than the base property, so the group's pressure
      ' drop follows the new length.
      Dim v As Double = Converter.GetValueByString(value, TasConv.ConvType.conPipeLength, -1, 0)
      CircuitLength = v
    End Set
  End Property
  <OurCategory("LBL_Components")> Public Property Pump() As compPump
    Get
      Return _pump
    End Get
    Set(ByVal value As compPump)
      _pump = value
    End Set
  End Property
  <OurCategory("LBL_Components"), _
      OurDisplayName("LBL_DryCooler")> Public Property DryCooler() As compDryCooler
    Get
      Return _drycooler
    End Get
    Set(ByVal value As compDryCooler)
      _drycooler = value
    End Set
  End Property
  <OurDisplayName("LBL_WaterSourceHeatPumpNoDash"), OurCategory("LBL_Components")> Public Property HeatPump() As compWaterSourceHeatPump
    Get
      Return _hpdrycooler
    End Get
    Set(ByVal value As compWaterSourceHeatPump)
      _hpdrycooler = value
    End Set
  End Property
  ''' <summary>
  ''' The getter asserts the back-reference is intact. Setting Nothing clears only this side and
  ''' leaves the old group's circuit as it was.
  ''' </summary>
  <OurDisplayName("LBL_RefrigerantGroup"), OurCategory("LBL_Components")> Public Property RefrigerantGroup() As RefGroup
    Get
      TasAssert(Me.group Is Nothing OrElse Me.group.circuit Is Me)
      Return group
    End Get
    Set(ByVal value As RefGroup)
      group = value
      If group IsNot Nothing AndAlso group.circuit IsNot Me Then
        group.circuit = Me
      End If
    End Set
  End Property
  ''' <summary>
  ''' Components are renamed from the circuit name on every export. The refrigerant group is not
  ''' exported here; its existing TPD object is reused, so RefrigerantGroup must be set. Items sit
  ''' 70 apart on one row: with an offset of (100, 50), the dry cooler is at X 100, the pump at 170,
  ''' the heat pump at 240 and the group at 310. Port 1 pipes form the loop dry cooler → pump → heat
  ''' pump → dry cooler, and port 2 of the heat pump is piped to the group and back.
  ''' </summary>
  Public Overrides Sub Export(plnt As TPD.PlantRoom, offset As System.Drawing.Point)
    DryCooler.Name = FmtStr("FMT_NameDryCooler", Name)
    HeatPump.Name = FmtStr("FMT_NameHeatPump", Name)
    Pump.Name = FmtStr("FMT_NamePump", Name)
    Dim dc As TPD.DryCooler = DryCooler.Export(plnt, True)
    Dim p As TPD.Pump = Pump.Export(plnt, True)
    Dim rg As TPD.RefrigerantGroup = RefrigerantGroup.TPDObject
    Dim hp As TPD.HeatPump = HeatPump.Export(plnt, True)

    rg.Name = FmtStr("FMT_NameRefrigerantCollection", Name)

    dc.SetPosition(offset.X, offset.Y)
    p.SetPosition(offset.X + 70, offset.Y)
    hp.SetPosition(offset.X + 140, offset.Y)
    rg.SetPosition(offset.X + 210, offset.Y)

    plnt.AddPipe(dc, 1, p, 1)
    plnt.AddPipe(p, 1, hp, 1)
    plnt.AddPipe(hp, 1, dc, 1)
    plnt.AddPipe(hp, 2, rg, 1)
    plnt.AddPipe(rg, 1, hp, 2)
  End Sub
  ''' <summary>
  ''' The copy is built with the one-argument constructor, so it starts with fresh components. The
  ''' source group must be a key in grps; the mapped group becomes the copy's group. Each component
  ''' is cloned with the new circuit as owner, then InitComponents rebuilds the list from the cloned
  ''' fields. CircuitLength is copied last because its setter writes into the mapped group.
  ''' </summary>
  Public Overrides Function Clone(pl As Plantroom, ByVal srcs As Dictionary(Of IFuelSource, IFuelSource), renews As Dictionary(Of Renewable, Renewable), grps As Dictionary(Of BaseGroup, BaseGroup)) As BaseCircuit
    Dim newc As New hcHeatPumpDC(pl)
    newc.Name = Name
    newc.DryCooler = DryCooler.Clone(newc, srcs, Nothing)
    newc.RefrigerantGroup = grps(RefrigerantGroup)
    newc._pump = Pump.Clone(newc, srcs, Nothing)
    newc.HeatPump = HeatPump.Clone(newc, srcs, Nothing)
    newc.InitComponents()
    newc.CircuitLength = CircuitLength
    Return newc
  End Function
  ''' <summary>
  ''' Used as the callback for index-based group loading. It sets only the field, so Serialise
  ''' restores group.circuit itself.
  ''' </summary>
  Sub SetGroup(y As RefGroup)
    group = y
  End Sub
  Public Overrides Sub Serialise(node As TPDx2021.XmlWrapper)
    ' Base data is handled first, then each component under its own tag, and the group last.
    MyBase.Serialise(node)
    node.Serialise("DryCooler", _drycooler, Me)
    node.Serialise("Pump", _pump, Me)
    node.Serialise("HeatPump", _hpdrycooler, Me)
    ' The group is stored as its index in PlantRoom.refrigerantgroups. SetGroup writes the field
    ' without touching group.circuit, so the branch below restores the back-reference to a group
    ' that was read.
    node.SerialiseIndex("Group", PlantRoom.refrigerantgroups, group, AddressOf SetGroup)
    If node.Type = 0 AndAlso group IsNot Nothing Then
      group.circuit = Me
    End If
  End Sub
  ''' <summary>
  ''' A circuit with a Parent lets the parent handle the whole store. Otherwise heat pump values are
  ''' applied only when HPSet is true. If a step throws, the values set before it stay, and the base
  ''' implementation is then run with the same store.
  ''' </summary>
  Public Overrides Sub ApplyPropertyTransferStorePlant(ptsp As PropertyTransferStorePlant)
    If Not Parent Is Nothing Then
      Parent.ApplyPropertyTransferStorePlant(ptsp)
      Return
    End If
    Try
      If ptsp.HPSet Then
        HeatPump.SetCoolingDuty(ptsp.HPCoolingDuty)
        HeatPump.CoolInputRatio = ptsp.HPCoolingEIR
        HeatPump.SetCoolingPower(ptsp.HPCoolingPower)
        HeatPump.CoolingSizeFraction = ptsp.HPCoolingSizeFraction

        HeatPump.SetHeatingDuty(ptsp.HPHeatingDuty)
        HeatPump.HeatInputRatio = ptsp.HPHeatingEIR
        HeatPump.SetHeatingPower(ptsp.HPHeatingPower)
        HeatPump.HeatingSizeFraction = ptsp.HPHeatingSizeFraction
        HeatPump.SetHeatCoolDutyRatio(ptsp.HPHCDutyRatio)

        HeatPump.StandbyPower = ptsp.HPStandbyPower
        HeatPump.ASHPType = ptsp.HPType
      End If
    Catch ex As Exception
      DBGMSG("Something went wrong")
      MyBase.ApplyPropertyTransferStorePlant(ptsp)
    End Try

  End Sub
  ''' <summary>
  ''' Delegates to Parent when present. Otherwise it fills a new store from the heat pump and marks
  ''' HPSet true, so ApplyPropertyTransferStorePlant will use it. If reading any value throws, the
  ''' base implementation's store is returned instead.
  ''' </summary>
  Public Overrides Function CreatePropertyTransferStorePlant() As PropertyTransferStorePlant
    If Not Parent Is Nothing Then
      Return Parent.CreatePropertyTransferStorePlant()
    End If
    Try
      Dim ptsp As New PropertyTransferStorePlant
      ptsp.HPSet = True
      ptsp.HPCoolingDuty = HeatPump.GetCoolingDuty()
      ptsp.HPCoolingEIR = HeatPump.CoolInputRatio
      ptsp.HPCoolingPower = HeatPump.GetCoolingPower()
      ptsp.HPCoolingSizeFraction = HeatPump.CoolingSizeFraction

      ptsp.HPHeatingDuty = HeatPump.GetHeatingDuty()
      ptsp.HPHeatingEIR = HeatPump.HeatInputRatio
      ptsp.HPHeatingPower = HeatPump.GetHeatingPower()
      ptsp.HPHeatingSizeFraction = HeatPump.HeatingSizeFraction
      ptsp.HPHCDutyRatio = HeatPump.GetHeatCoolDutyRatio()

      ptsp.HPStandbyPower = HeatPump.StandbyPower
      ptsp.HPType = HeatPump.ASHPType
      Return ptsp
    Catch ex As Exception
      DBGMSG("Something went wrong")
      Return MyBase.CreatePropertyTransferStorePlant()
    End Try
  End Function

End Class

''' <summary>
''' Mirrors hcHeatPumpDC, with a cooling tower as the heat-rejection component in place of the dry
''' cooler.
''' </summary>
Public Class hcHeatPumpCT
  Inherits BaseCircuit

  Private _pump As New compPump(Me)
  Private _hpdrycooler As New compWaterSourceHeatPump(Me)
  Private _coolTower As New compCoolingTower(Me)
  Private group As RefGroup = Nothing

  Sub New(pl As Plantroom)
    MyBase.New(pl)
    Init()
  End Sub
  ''' <summary>
  ''' RefrigerantGroup is assigned before Init, so InitComponents can point the group at this
  ''' circuit. The group is added to the plant room only if it is not already listed.
  ''' </summary>
  Sub New(pl As Plantroom, refgrp As RefGroup)
    MyBase.New(pl)
    Me.RefrigerantGroup = refgrp
    Init()
    If Not PlantRoom.RefrigerantGroups.Contains(refgrp) Then PlantRoom.RefrigerantGroups.Add(refgrp)
  End Sub
  Private Sub Init()
    Me.Name = RM.GetString("LBL_NewRefrigerantCircuit")
    HeatPump.GroupType = tpdxEnums.GroupType.Refrigerant
    InitComponents()
  End Sub

  ''' <summary>
  ''' Here the list order is pump, heat pump, cooling tower, which differs from the dry-cooler
  ''' circuit.
  ''' </summary>
  Public Overrides Sub InitComponents()
    Components.Clear()
    Components.Add(Pump)
    Components.Add(HeatPump)
    Components.Add(CoolingTower)
    If RefrigerantGroup IsNot Nothing Then RefrigerantGroup.Circuit = Me
  End Sub
  Public Overrides ReadOnly Property Type() As tpdxEnums.CircuitType
    Get
      Return tpdxEnums.CircuitType.HC_HPCoolTower
    End Get
  End Property
  ''' <summary>
  ''' Only the group link and its plant-room entry are removed; the components stay in place.
  ''' </summary>
  Public Overrides Sub Clear()
    If group IsNot Nothing Then
      group.Circuit = Nothing
      If PlantRoom.refrigerantGroups.Contains(group) Then
        PlantRoom.refrigerantGroups.Remove(group)
      End If
    End If
    group = Nothing
  End Sub

  <Browsable(False)> Overloads Overrides ReadOnly Property GroupTypes() As Integer
    Get
      Return 0 + 2 + 1
    End Get
  End Property
  ''' <summary>
  ''' The setter needs RefrigerantGroup set, because it writes 17 + length / 4 into the group. For
  ''' example, 100 gives 42.
  ''' </summary>
  <Browsable(False)> Overloads Overrides Property CircuitLength() As Double
    Get
      Return MyBase.CircuitLength
    End Get
    Set(ByVal value As Double)
      MyBase.CircuitLength = value
      Me.RefrigerantGroup.DesignPressureDrop = 17.0 + CircuitLength / 4.0
    End Set
  End Property
  ''' <summary>
  ''' Circuit length converted
  ''' </summary>
  ''' <value>String containing the length.</value>
  ''' <returns>String containing the length.</returns>
  <OurCategory("LBL_Circuit"), _
           OurDisplayName("LBL_CircuitLength")> Public Property CircuitLengthConv() As String
    Get
      Return Converter.GetStringByValue(CircuitLength, TasConv.ConvType.conPipeLength, 0, -1)
    End Get
    Set(ByVal value As String)
      ' Assigning through CircuitLength keeps the group's pressure drop in step with a length
      ' typed as text.
      Dim v As Double = Converter.GetValueByString(value, TasConv.ConvType.conPipeLength, -1, 0)
      CircuitLength = v
    End Set
  End Property
  <OurCategory("LBL_Components")> Public Property Pump() As compPump
    Get
      Return _pump
    End Get
    Set(ByVal value As compPump)
      _pump = value
    End Set
  End Property
  <OurDisplayName("LBL_WaterSourceHeatPumpNoDash"), OurCategory("LBL_Components")> Public Property HeatPump() As compWaterSourceHeatPump
    Get
      Return _hpdrycooler
    End Get
    Set(ByVal value As compWaterSourceHeatPump)
      _hpdrycooler = value
    End Set
  End Property
  <OurDisplayName("LBL_CoolingTower"), OurCategory("LBL_Components")> Public Property CoolingTower() As compCoolingTower
    Get
      Return _coolTower
    End Get
    Set(ByVal value As compCoolingTower)
      _coolTower = value
    End Set
  End Property
  ''' <summary>
  ''' The setter links the group back to this circuit only when it is not already linked. Setting
  ''' Nothing does not unlink the previous group.
  ''' </summary>
  <OurDisplayName("LBL_RefrigerantGroup"), OurCategory("LBL_Components")> Public Property RefrigerantGroup() As RefGroup
    Get
      TasAssert(Me.group Is Nothing OrElse Me.group.circuit Is Me)
      Return group
    End Get
    Set(ByVal value As RefGroup)
      group = value
      If group IsNot Nothing AndAlso group.circuit IsNot Me Then
        group.circuit = Me
      End If
    End Set
  End Property

  ''' <summary>
  ''' Only the heat pump and pump are renamed; the cooling tower keeps its current name. Layout and
  ''' piping follow the dry-cooler circuit, with the cooling tower at the row start and closing the
  ''' port 1 loop.
  ''' </summary>
  Public Overrides Sub Export(plnt As TPD.PlantRoom, offset As System.Drawing.Point)
    HeatPump.Name = FmtStr("FMT_NameHeatPump", Name)
    Pump.Name = FmtStr("FMT_NamePump", Name)
    Dim cl As TPD.CoolingTower = CoolingTower.Export(plnt, True)
    Dim p As TPD.Pump = Pump.Export(plnt, True)
    Dim rg As TPD.RefrigerantGroup = RefrigerantGroup.TPDObject
    Dim hp As TPD.HeatPump = HeatPump.Export(plnt, True)

    rg.Name = FmtStr("FMT_NameRefrigerantCollection", Name)

    cl.SetPosition(offset.X, offset.Y)
    p.SetPosition(offset.X + 70, offset.Y)
    hp.SetPosition(offset.X + 140, offset.Y)
    rg.SetPosition(offset.X + 210, offset.Y)

    plnt.AddPipe(cl, 1, p, 1)
    plnt.AddPipe(p, 1, hp, 1)
    plnt.AddPipe(hp, 1, cl, 1)
    plnt.AddPipe(hp, 2, rg, 1)
    plnt.AddPipe(rg, 1, hp, 2)
  End Sub
  ''' <summary>
  ''' The group is mapped through grps before the components are cloned, and the source group must
  ''' be a key there. InitComponents runs after all three clones so the list holds the new objects.
  ''' CircuitLength is set last because it updates the mapped group.
  ''' </summary>
  Public Overrides Function Clone(pl As Plantroom, ByVal srcs As Dictionary(Of IFuelSource, IFuelSource), renews As Dictionary(Of Renewable, Renewable), grps As Dictionary(Of BaseGroup, BaseGroup)) As BaseCircuit
    Dim newc As New hcHeatPumpCT(pl)
    newc.Name = Name
    newc.RefrigerantGroup = grps(RefrigerantGroup)
    newc._pump = Pump.Clone(newc, srcs, Nothing)

    newc.HeatPump = HeatPump.Clone(newc, srcs, Nothing)
    newc.CoolingTower = CoolingTower.Clone(newc, srcs, Nothing)
    newc.InitComponents()
    newc.CircuitLength = CircuitLength
    Return newc
  End Function
  ''' <summary>
  ''' Callback for index-based loading. It writes only the field, without the back-reference.
  ''' </summary>
  Sub SetGroup(y As RefGroup)
    group = y
  End Sub
  Public Overrides Sub Serialise(node As TPDx2021.XmlWrapper)
    MyBase.Serialise(node)
    node.Serialise("Pump", _pump, Me)
    node.Serialise("HeatPump", _hpdrycooler, Me)
    node.Serialise("CoolingTower", _coolTower, Me)

    ' The group is stored by index. SetGroup leaves group.circuit alone, so it is set below when
    ' node.Type is 0 and a group was read.
    node.SerialiseIndex("Group", PlantRoom.refrigerantgroups, group, AddressOf SetGroup)
    If node.Type = 0 AndAlso group IsNot Nothing Then
      group.circuit = Me
    End If
  End Sub
  ''' <summary>
  ''' With a Parent, the parent applies the whole store. Without one, settings are copied only when
  ''' HPSet is true. If a step throws, the earlier settings are kept and the base implementation is
  ''' then called.
  ''' </summary>
  Public Overrides Sub ApplyPropertyTransferStorePlant(ptsp As PropertyTransferStorePlant)
    If Not Parent Is Nothing Then
      Parent.ApplyPropertyTransferStorePlant(ptsp)
      Return
    End If
    Try
      If ptsp.HPSet Then
        HeatPump.SetCoolingDuty(ptsp.HPCoolingDuty)
        HeatPump.CoolInputRatio = ptsp.HPCoolingEIR
        HeatPump.SetCoolingPower(ptsp.HPCoolingPower)
        HeatPump.CoolingSizeFraction = ptsp.HPCoolingSizeFraction

        HeatPump.SetHeatingDuty(ptsp.HPHeatingDuty)
        HeatPump.HeatInputRatio = ptsp.HPHeatingEIR
        HeatPump.SetHeatingPower(ptsp.HPHeatingPower)
        HeatPump.HeatingSizeFraction = ptsp.HPHeatingSizeFraction
        HeatPump.SetHeatCoolDutyRatio(ptsp.HPHCDutyRatio)

        HeatPump.StandbyPower = ptsp.HPStandbyPower
        HeatPump.ASHPType = ptsp.HPType
      End If
    Catch ex As Exception
      DBGMSG("Something went wrong")
      MyBase.ApplyPropertyTransferStorePlant(ptsp)
    End Try
  End Sub

  ''' <summary>
  ''' The store is read entirely from the heat pump. If reading any value throws, the base
  ''' implementation's store is returned instead.
  ''' </summary>
  Public Overrides Function CreatePropertyTransferStorePlant() As PropertyTransferStorePlant
    If Not Parent Is Nothing Then
      Return Parent.CreatePropertyTransferStorePlant()
    End If
    Try
      Dim ptsp As New PropertyTransferStorePlant
      ptsp.HPSet = True
      ptsp.HPCoolingDuty = HeatPump.GetCoolingDuty()
      ptsp.HPCoolingEIR = HeatPump.CoolInputRatio
      ptsp.HPCoolingPower = HeatPump.GetCoolingPower()
      ptsp.HPCoolingSizeFraction = HeatPump.CoolingSizeFraction

      ptsp.HPHeatingDuty = HeatPump.GetHeatingDuty()
      ptsp.HPHeatingEIR = HeatPump.HeatInputRatio
      ptsp.HPHeatingPower = HeatPump.GetHeatingPower()
      ptsp.HPHeatingSizeFraction = HeatPump.HeatingSizeFraction
      ptsp.HPHCDutyRatio = HeatPump.GetHeatCoolDutyRatio()

      ptsp.HPStandbyPower = HeatPump.StandbyPower
      ptsp.HPType = HeatPump.ASHPType
      Return ptsp
    Catch ex As Exception
      DBGMSG("Something went wrong")
      Return MyBase.CreatePropertyTransferStorePlant()
    End Try
  End Function

End Class
