' Models a circuit in which a water-source heat pump, a pump and a dry cooler serve a refrigerant
' group, and writes them into a TPD plant room as a piped row. The group constructor links the
' group, builds the component list and registers the group with the plant room. InitComponents and
' the RefrigerantGroup getter keep the group's Circuit pointing back here. Setting CircuitLength
' recomputes the group's design pressure drop. Export reads the group's existing TPD object rather
' than exporting it.
Imports System.ComponentModel
Imports TPDx.tpdxEnums

Public Class hcHeatPumpDC

     Inherits BaseCircuit

     Dim DryCoolerField As New compDryCooler
     Dim PumpField As New compPump
     Dim HeatPumpField As New compWaterSourceHeatPump
     Dim GroupField As RefGroup = Nothing

     Dim rm As System.Resources.ResourceManager = My.Resources.ResourceManager

     Sub New()
          Init()
     End Sub
     Sub New(ByVal refgrp As RefGroup)
          ' The group is assigned before Init so that InitComponents can point the group's Circuit
          ' back at this circuit.
          RefrigerantGroup = refgrp
          Init()
          ' Adding only when absent keeps the plant room's list free of duplicates.
          If Not TheProject.Plantroom.RefrigerantGroups.Contains(refgrp) Then TheProject.Plantroom.RefrigerantGroups.Add(refgrp)
     End Sub

     Private Sub Init()
          Name = rm.GetString("LBL_NewRefrigerantCircuit")
          HeatPumpField.GroupType = GroupType.Refrigerant
          InitComponents()
     End Sub

     ''' <summary>
     ''' Rebuilds the list from the current component fields in the order heat pump, pump, dry
     ''' cooler; it must be rerun whenever those fields are replaced, or Components keeps the old
     ''' objects.
     ''' </summary>
     Public Overrides Sub InitComponents()
          Components.Clear()
          Components.Add(HeatPumpField)
          Components.Add(PumpField)
          Components.Add(DryCoolerField)
          If RefrigerantGroup IsNot Nothing Then
               RefrigerantGroup.Circuit = Me
          End If
     End Sub
     Public Overrides ReadOnly Property Type As CircuitType
          Get
               Type = CircuitType.HC_HPDryCooler
          End Get
     End Property

     ''' <summary>
     ''' Undoes the link both ways: the group loses its circuit and leaves the plant room's list,
     ''' and this circuit forgets it.
     ''' </summary>
     Public Overrides Sub Clear()
          If GroupField IsNot Nothing Then
               GroupField.Circuit = Nothing
               If TheProject.Plantroom.RefrigerantGroups.Contains(GroupField) Then TheProject.Plantroom.RefrigerantGroups.Remove(GroupField)
          End If
          GroupField = Nothing
     End Sub
     <Browsable(False)>
     Public Overrides ReadOnly Property GroupTypes() As Integer
          Get
               GroupTypes = 3
          End Get
     End Property
     <Browsable(False)>
     Public Overrides Property CircuitLength As Double
          Get
               CircuitLength = MyBase.CircuitLength
          End Get
          Set(Value As Double)
               MyBase.CircuitLength = Value
               ' Needs a refrigerant group assigned. A length of 100 gives a design pressure drop
               ' of 17 + 100 / 4 = 42.
               RefrigerantGroup.DesignPressureDrop = 17.0 + (CircuitLength / 4)
          End Set
     End Property
     <OurCategory("LBL_Circuit"), OurDisplayName("LBL_CircuitLength")>
     Public Property CircuitLengthConv() As String
          Get
               CircuitLengthConv = Converter.GetStringByValue(CircuitLength, 12, 0, -1)
          End Get
          Set(Value As String)
               Dim val As Double

               val = Converter.GetValueByString(Value, 12, -1, 0)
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
     <OurCategory("LBL_Components"), OurDisplayName("LBL_DryCooler")>
     Public Property DryCooler() As compDryCooler
          Get
               Return DryCoolerField
          End Get
          Set(Value As compDryCooler)
               DryCoolerField = Value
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
     <OurCategory("LBL_Components"), OurDisplayName("LBL_RefrigerantGroup")>
     Public Property RefrigerantGroup() As RefGroup
          Get
               If GroupField IsNot Nothing Then
                    ' Every read re-points the group's Circuit at this circuit, so the back-link
                    ' is repaired whenever it has drifted.
                    If GroupField.Circuit IsNot Me Then GroupField.Circuit = Me
               End If
               Return GroupField
          End Get
          Set(Value As RefGroup)
               GroupField = Value
          End Set
     End Property

     Public Overrides Sub Export(ByVal plnt As TPD.PlantRoom, ByVal offset As Point)
          Dim hp As TPD.HeatPump, pmp As TPD.Pump, rg As TPD.RefrigerantGroup, plntrm As TPD.IPlantRoom
          Dim dm As TPD.DryCooler

          DryCooler.Name = String.Format(rm.GetString("FMT_NameDryCooler"), Name)
          RefrigerantGroup.Name = String.Format(rm.GetString("FMT_NameRefrigerantCollection"), Name)
          HeatPump.Name = String.Format(rm.GetString("FMT_NameHeatPump"), Name)
          Pump.Name = String.Format(rm.GetString("FMT_NamePump"), Name)

          dm = DryCooler.Export(plnt, True)
          pmp = Pump.Export(plnt, True)
          ' The refrigerant group is not exported here; its TPDObject must already exist.
          rg = RefrigerantGroup.TPDObject
          hp = HeatPump.Export(plnt, True)
          ' Components sit in a row 70 units apart: with offset (100, 50) the dry cooler is at X
          ' 100, the pump at 170, the heat pump at 240 and the group at 310.
          dm.SetPosition(offset.X, offset.Y)
          pmp.SetPosition(offset.X + 70, offset.Y)
          hp.SetPosition(offset.X + 140, offset.Y)
          rg.SetPosition(offset.X + 210, offset.Y)

          plntrm = plnt
          ' Port 1 pipes run dry cooler to pump to heat pump and back to the dry cooler; heat pump
          ' port 2 is piped to the group and back.
          plntrm.AddPipe(dm, 1, pmp, 1)
          plntrm.AddPipe(pmp, 1, hp, 1)
          plntrm.AddPipe(hp, 1, dm, 1)
          plntrm.AddPipe(hp, 2, rg, 1)
          plntrm.AddPipe(rg, 1, hp, 2)
     End Sub

     Public Overrides Function Clone(ByVal srcs As Dictionary(Of FuelSource, FuelSource), ByVal renews As Dictionary(Of Renewable, Renewable), ByVal grps As Dictionary(Of BaseGroup, BaseGroup)) As BaseCircuit
          Dim nc As BaseCircuit

          ' The new group comes from grps, so the source group must be a key there or the
          ' Dictionary lookup throws; components are cloned with the fuel source map.
          nc = New hcHeatPumpDC With {
               .Name = Me.Name,
               .DryCooler = Me.DryCooler.Clone(Nothing, srcs, Nothing, Nothing),
               .RefrigerantGroup = grps(Me.RefrigerantGroup),
               .Pump = Me.Pump.Clone(Nothing, srcs, Nothing, Nothing),
               .HeatPump = Me.HeatPump.Clone(Nothing, srcs, Nothing, Nothing)
          }
          ' Rerun because the initializer replaced the component fields after the constructor had
          ' listed the defaults; it also sets the new group's back-link.
          nc.InitComponents()
          ' Set after the group is in place, since the setter recomputes that group's design
          ' pressure drop.
          nc.CircuitLength = CircuitLength
          Clone = nc
     End Function

     ''' <summary>
     ''' Callback for SerialiseIndex; it writes the field directly, bypassing the getter's
     ''' back-link.
     ''' </summary>
     Sub SetGroup(ByVal y As RefGroup)
          GroupField = y
     End Sub   ' hcHeatPumpDC.SetGroup

     Public Overrides Sub Serialise(ByVal node As XmlWrapper)
          MyBase.Serialise(node)
          node.Serialise(Of compDryCooler)("DryCooler", DryCoolerField)
          node.Serialise(Of compPump)("Pump", PumpField)
          node.Serialise(Of compWaterSourceHeatPump)("HeatPump", HeatPumpField)
          node.SerialiseIndex(Of RefGroup)("Group", TheProject.Plantroom.RefrigerantGroups, GroupField, AddressOf SetGroup)
          ' Restores the back-link on load, where the saved index resolved to a group.
          If node.Type = XmlWrapper.WRType.Read AndAlso GroupField IsNot Nothing Then GroupField.Circuit = Me
     End Sub
End Class
