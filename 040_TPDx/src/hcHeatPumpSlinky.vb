' Models a circuit in which a slinky ground coil, a pump and a water-source heat pump serve a
' refrigerant group, laid out and piped in a TPD plant room on export. Given a group, the
' constructor attaches it, builds the components and registers it in the plant room's refrigerant
' groups if absent. InitComponents and the RefrigerantGroup getter both keep the group's Circuit
' set to this circuit. Changing CircuitLength also changes the group's design pressure drop.
' Export uses the group's TPD object as it already stands.
Imports System.ComponentModel
Imports TPDx.tpdxEnums

Public Class hcHeatPumpSlinky

     Inherits BaseCircuit

     Dim PumpField As New compPump
     Dim HeatPumpField As New compWaterSourceHeatPump
     Dim GroupField As RefGroup = Nothing
     Dim SlinkyField As New compSlinky

     Dim rm As System.Resources.ResourceManager = My.Resources.ResourceManager

     Sub New()
          Init()
     End Sub
     Sub New(ByVal refgrp As RefGroup)
          ' Assigning the group first lets InitComponents, run from Init, set the group's
          ' back-link.
          RefrigerantGroup = refgrp
          Init()
          If Not TheProject.Plantroom.RefrigerantGroups.Contains(refgrp) Then TheProject.Plantroom.RefrigerantGroups.Add(refgrp)

     End Sub

     Private Sub Init()
          Name = rm.GetString("LBL_NewRefrigerantCircuit")
          HeatPumpField.GroupType = GroupType.Refrigerant
          InitComponents()
     End Sub

     ''' <summary>
     ''' Component order is heat pump, pump, slinky; rerun after any component field is swapped so
     ''' the list holds the current objects.
     ''' </summary>
     Public Overrides Sub InitComponents()
          Components.Clear()
          Components.Add(HeatPumpField)
          Components.Add(PumpField)
          Components.Add(SlinkyField)
          If RefrigerantGroup IsNot Nothing Then
               RefrigerantGroup.Circuit = Me
          End If
     End Sub
     Public Overrides ReadOnly Property Type() As CircuitType
          Get
               Type = CircuitType.HC_HPSlinky
          End Get
     End Property

     ''' <summary>
     ''' Detaches the group from this circuit and from the plant room's refrigerant group list
     ''' before dropping the reference.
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
     Public Overrides Property CircuitLength() As Double
          Get
               CircuitLength = MyBase.CircuitLength
          End Get
          Set(Value As Double)
               MyBase.CircuitLength = Value
               ' Requires an assigned group. For example, a length of 40 yields 17 + 40 / 4 = 27.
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
     <OurCategory("LBL_Components"), OurDisplayName("LBL_Pump")>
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
     <OurDisplayName("LBL_SlinkyCoil"), OurCategory("LBL_Components")>
     Public Property Slinky() As compSlinky
          Get
               Return SlinkyField
          End Get
          Set(Value As compSlinky)
               SlinkyField = Value
          End Set
     End Property
     <OurDisplayName("LBL_RefrigerantGroup"), OurCategory("LBL_Components")>
     Public Property RefrigerantGroup() As RefGroup
          Get
               ' Reading the property resets the group's Circuit to this circuit whenever it
               ' points elsewhere.
               If GroupField IsNot Nothing Then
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
          Dim gh As TPD.SlinkyCoil

          ' The slinky coil keeps its own name; only the group, heat pump and pump are renamed
          ' from the circuit name.
          RefrigerantGroup.Name = String.Format(rm.GetString("FMT_NameRefrigerantCollection"), Name)
          HeatPump.Name = String.Format(rm.GetString("FMT_NameHeatPump"), Name)
          Pump.Name = String.Format(rm.GetString("FMT_NamePump"), Name)

          gh = Slinky.Export(plnt, True)
          pmp = Pump.Export(plnt, True)
          ' Only the group's existing TPDObject is used, so the group has to be exported before
          ' this circuit.
          rg = RefrigerantGroup.TPDObject
          hp = HeatPump.Export(plnt, True)
          ' Each item is placed 70 units right of the previous one on the same Y: coil at offset
          ' X, pump at +70, heat pump at +140, group at +210.
          gh.SetPosition(offset.X, offset.Y)
          pmp.SetPosition(offset.X + 70, offset.Y)
          hp.SetPosition(offset.X + 140, offset.Y)
          rg.SetPosition(offset.X + 210, offset.Y)

          plntrm = plnt
          ' Port 1 pipes close a loop from coil through pump and heat pump back to the coil, while
          ' heat pump port 2 connects to the group in both directions.
          plntrm.AddPipe(gh, 1, pmp, 1)
          plntrm.AddPipe(pmp, 1, hp, 1)
          plntrm.AddPipe(hp, 1, gh, 1)
          plntrm.AddPipe(hp, 2, rg, 1)
          plntrm.AddPipe(rg, 1, hp, 2)
     End Sub ' hcHeatPumpSlinky.Export

     Public Overrides Function Clone(ByVal srcs As Dictionary(Of FuelSource, FuelSource), ByVal renews As Dictionary(Of Renewable, Renewable), ByVal grps As Dictionary(Of BaseGroup, BaseGroup)) As BaseCircuit
          Dim nc As BaseCircuit

          ' grps must contain the source group as a key, or the Dictionary lookup throws; each
          ' component is cloned using the fuel source map srcs.
          nc = New hcHeatPumpSlinky With {
               .Name = Me.Name,
               .RefrigerantGroup = grps(Me.RefrigerantGroup),
               .Pump = Me.Pump.Clone(Nothing, srcs, Nothing, Nothing),
               .HeatPump = Me.HeatPump.Clone(Nothing, srcs, Nothing, Nothing),
               .Slinky = Me.Slinky.Clone(Nothing, srcs, Nothing, Nothing)
          }
          ' The initializer overwrote the component fields after the constructor listed the
          ' originals, so the list is rebuilt here, which also links the new group.
          nc.InitComponents()
          ' Placed after the group is assigned because the setter writes that group's design
          ' pressure drop.
          nc.CircuitLength = CircuitLength
          Clone = nc
     End Function ' hcHeatPumpSlinky.Clone

     ''' <summary>
     ''' Used by SerialiseIndex to set the field directly, without the getter's back-link.
     ''' </summary>
     Sub SetGroup(ByVal y As RefGroup)
          GroupField = y
     End Sub   ' hcHeatPumpSlinky.SetGroup

     Public Overrides Sub Serialise(ByVal node As XmlWrapper)

          MyBase.Serialise(node)
          node.Serialise(Of compPump)("Pump", PumpField)
          node.Serialise(Of compWaterSourceHeatPump)("HeatPump", HeatPumpField)
          node.Serialise(Of compSlinky)("Slinky", SlinkyField)
          node.SerialiseIndex(Of RefGroup)("Group", TheProject.Plantroom.RefrigerantGroups, GroupField, AddressOf SetGroup)
          ' Reconnects the group to this circuit on load, when the saved index resolved to one.
          If node.Type = XmlWrapper.WRType.Read AndAlso GroupField IsNot Nothing Then
               GroupField.Circuit = Me
          End If
     End Sub
End Class
