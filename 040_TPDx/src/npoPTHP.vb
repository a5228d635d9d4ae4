''' <summary>
''' Models a packaged terminal heat pump system in which each zone gets its own member carrying
''' fans, DX coils, an exchanger, a preheat coil and an optimiser, while instances of this class in
''' a project share one heat pump circuit and its refrigerant group. The model constructor reuses
''' another instance's circuit or creates and registers a new one. Setting Zones or calling AddZone
''' keeps a member for each zone, and SetupMember then applies fixed sizing and efficiency defaults.
''' Export builds one TPD system per member with ducts, controllers and day types. ClearSystem drops
''' the shared circuit only when no other system of this type remains, and Serialise restores the
''' circuit by its index in the plantroom's circuit list.
''' </summary>
Public Class npoPTHP
  Inherits HVACSystem

  ''' <summary>
  ''' Circuit shared with every other instance; it stays Nothing after the parameterless constructor
  ''' until SetCirc or Serialise assigns it, and SetupMember dereferences it.
  ''' </summary>
  Private circField As hcHeatPump = Nothing

  Private rm As System.Resources.ResourceManager = My.Resources.ResourceManager

  ''' <summary>
  ''' Leaves circField unset; Clone relies on this and calls SetCirc before it assigns Zones.
  ''' </summary>
  Public Sub New()
  End Sub

  ''' <summary>
  ''' The first other system whose exact runtime type is npoPTHP donates its circuit, so derived
  ''' types never count as a match.
  ''' </summary>
  Public Sub New(proj As Model)
    Dim first As Boolean = True
    Dim grp As RefGroup = Nothing

    For Each sys In proj.Systems
      If sys IsNot Me And sys.GetType() Is GetType(npoPTHP) Then
        first = False
        Dim p As npoPTHP = sys
        circField = p.Circuit
        grp = circField.RefrigerantGroup
        Exit For
      End If
    Next

    ' Only when no match was found does this instance create the circuit, lock it and add it to
    ' the plantroom; the 1.15 and 1.25 fractions match the coil SizeFraction values that
    ' SetupMember sets.
    If first Then
      grp = New RefGroup
      circField = New hcHeatPump(grp)
      circField.Locked = True
      proj.Plantroom.Circuits.Add(circField)
      circField.HeatPump.CoolingSizeFraction = 1.15
      circField.HeatPump.HeatingSizeFraction = 1.25
    End If

  End Sub

  Public ReadOnly Property Circuit() As BaseCircuit
    Get
      Return circField
    End Get
  End Property

  Public Overrides ReadOnly Property IsAshrae() As Boolean
    Get
      Return True
    End Get
  End Property

  <OurCategory("LBL_System")>
  <System.ComponentModel.Browsable(False)>
  Public Overrides ReadOnly Property Type() As tpdxEnums.SystemType
    Get
      ' ClearSystem matches on this value rather than on the runtime type.
      Return tpdxEnums.SystemType.sysBaseline2
    End Get
  End Property

  <System.ComponentModel.Browsable(False)>
  Public Overrides ReadOnly Property TypeStr() As String
    Get
      Return rm.GetString("LBL_ASHRAESys2FullName")
    End Get
  End Property

  ''' <summary>
  ''' Gets or sets the zones included in this system
  ''' </summary>
  Public Overrides Property Zones As System.Collections.ObjectModel.Collection(Of Zone)
    Get
      Return Me.ZonesField
    End Get
    Set(value As System.Collections.ObjectModel.Collection(Of Zone))
      ' The base setter stores the collection, and the steps below bring Members back into line
      ' with it.
      MyBase.Zones = value

      ' Walks backward so that removing a member does not shift unvisited indexes.
      For ii = Members.Count - 1 To 0 Step -1
        Dim m As npoPTHPMember = Members(ii)
        If Not Zones.Contains(m.Zone) Then
          Me.Members.Remove(m)
        End If
      Next

      ' Because of the backward walk, members for later zones are appended before those for
      ' earlier zones.
      For ii = Zones.Count - 1 To 0 Step -1
        Dim z As Zone = Zones(ii)
        z.System = Me
        Dim found As Boolean = False
        For jj As Integer = 0 To Members.Count - 1
          If Members(jj).Zone Is z Then
            found = True
            Exit For
          End If
        Next
        If Not found Then
          Dim mem As npoPTHPMember = New npoPTHPMember(Me, False)
          mem.Zone = z
          Me.Members.Add(mem)
        End If
      Next

      ' Runs on existing members too, so any reassignment of Zones resets their sizing, DeltaT,
      ' exchanger and optimiser settings to the defaults.
      For Each mem As npoPTHPMember In Members
        SetupMember(mem)
      Next
    End Set
  End Property

  ''' <summary>
  ''' Does nothing if the zone is already assigned; otherwise it adds a member only when none refers
  ''' to the zone.
  ''' </summary>
  Public Overrides Sub AddZone(_zone As Zone)
    If Not Zones.Contains(_zone) Then
      Zones.Add(_zone)
      _zone.System = Me
      Dim found As Boolean = False
      For ii As Integer = 0 To Members.Count - 1
        If Members(ii).Zone Is _zone Then
          found = True
          Exit For
        End If
      Next
      If Not found Then
        Dim mem As npoPTHPMember = New npoPTHPMember(Me, False)
        mem.Zone = _zone

        ' With existing members, the new one copies the first member's description and component
        ' clones. With none, it keeps the components its constructor made.
        If Members.Count > 0 Then
          Dim first As npoPTHPMember = Members.First()
          mem.Description = first.Description
          mem.ExtractFan = first.ExtractFan.Clone(Me, Nothing, Nothing, Nothing)
          mem.FreshAirFan = first.FreshAirFan.Clone(Me, Nothing, Nothing, Nothing)
          mem.HeatingCoil = first.HeatingCoil.Clone(Me, Nothing, Nothing, Nothing)
          mem.CoolingCoil = first.CoolingCoil.Clone(Me, Nothing, Nothing, Nothing)
          mem.Exchanger = first.Exchanger.Clone(Me, Nothing, Nothing, Nothing)
          mem.PreHeatCoil = first.PreHeatCoil.Clone(Me, Nothing, Nothing, Nothing)
          ' Clone is given no group maps here, so each group the first member holds is assigned
          ' explicitly and the new member shares those same group objects.
          If first.ExtractFan.ElecGroup IsNot Nothing Then
            mem.ExtractFan.ElecGroup = first.ExtractFan.ElecGroup
          End If
          If first.FreshAirFan.ElecGroup IsNot Nothing Then
            mem.FreshAirFan.ElecGroup = first.FreshAirFan.ElecGroup
          End If
          If first.HeatingCoil.HeatingGroup IsNot Nothing Then
            mem.HeatingCoil.HeatingGroup = first.HeatingCoil.HeatingGroup
          End If
          If first.CoolingCoil.CoolGroup IsNot Nothing Then
            mem.CoolingCoil.CoolGroup = first.CoolingCoil.CoolGroup
          End If
          If first.PreHeatCoil.HeatingGroup IsNot Nothing Then
            mem.PreHeatCoil.HeatingGroup = first.PreHeatCoil.HeatingGroup
          End If
          ' Runs after the components are replaced, then points both coils and the zone back at
          ' this system.
          mem.InitComponents()
          mem.HeatingCoil.ParentObject = Me
          mem.CoolingCoil.ParentObject = Me
          mem.Zone.System = Me
        End If

        Me.Members.Add(mem)
        ' Overwrites the cloned sizing, DeltaT and efficiency values with the defaults.
        SetupMember(mem)
      End If
    End If

  End Sub

  ''' <summary>
  ''' Needs circField set, because every member's three coils join the shared circuit's refrigerant
  ''' group.
  ''' </summary>
  Private Sub SetupMember(_mem As npoPTHPMember)
    _mem.CoolingCoil.RefrigerantGroup = circField.RefrigerantGroup
    _mem.HeatingCoil.RefrigerantGroup = circField.RefrigerantGroup
    _mem.PreHeatCoil.RefrigerantGroup = circField.RefrigerantGroup
    _mem.CoolingCoil.SizeFraction = 1.15
    _mem.HeatingCoil.SizeFraction = 1.25

    ' Export uses both DeltaT values for the off-coil limits and the sized-flow values.
    _mem.CoolingCoil.DeltaT = tpdxMisc.DeltaT_CfromF(20)
    _mem.HeatingCoil.DeltaT = tpdxMisc.DeltaT_CfromF(20)

    _mem.Exchanger.SensibleEfficiency = 0.5
    _mem.Exchanger.LatentEfficiency = 0.5
    _mem.Exchanger.EnthLatentExchange = True

    ' With MixingBox behaviour, Export pins the fraction controller's output at 1.
    _mem.Optimiser.Behaviour = tpdxEnums.MixingBoxType.MixingBox
  End Sub

  ''' <summary>
  ''' The circuit and its refrigerant group are removed only when no other system in the global
  ''' project reports sysBaseline2, so the last remaining instance cleans up the shared circuit.
  ''' </summary>
  Public Overrides Sub ClearSystem(newType As tpdxEnums.SystemType)
    Dim first As Boolean = True

    For Each sys In tpdxGlobals.TheProject.Systems
      If sys IsNot Me And sys.Type = tpdxEnums.SystemType.sysBaseline2 Then
        first = False
        Exit For
      End If
    Next

    If first Then
      tpdxGlobals.TheProject.Plantroom.RefrigerantGroups.Remove(circField.RefrigerantGroup)
      tpdxGlobals.TheProject.Plantroom.Circuits.Remove(circField)
    End If
  End Sub

  Public Overrides Sub Export(doc As TPD.TPDDoc, plant As TPD.PlantRoom)
    For Each mem As npoPTHPMember In Me.Members
      ' Sets the extract flow and the optimiser's maximum fresh air equal to the fresh air fan's
      ' flow before anything is exported.
      mem.ExtractFan.FlowRate = mem.FreshAirFan.FlowRate
      mem.Optimiser.MaxFreshAir = mem.FreshAirFan.FlowRate

      Dim sys As TPD.System = plant.AddSystem()
      mem.GUID = sys.GUID
      sys.Multiplicity = mem.Multiplicity
      ' Tags the new TPD system as type 2 in the energy centre's data store, keyed by the system
      ' GUID.
      sys.GetPlantRoom().GetEnergyCentre().DataStore.SetInt("AshraeSystemType" & sys.GUID, 2)
      sys.Name = Me.TypeStr & " - " & mem.Zone.Name

      Dim j0 As TPD.Junction = sys.AddJunction()
      Dim j1 As TPD.Junction = sys.AddJunction()

      Dim opt As TPD.Optimiser = mem.Optimiser.Export(sys, True)
      Dim mixin As TPD.Junction = sys.AddJunction()
      Dim htg As TPD.DXCoil = mem.HeatingCoil.ExportDXHeatingCoil(sys, True)
      Dim clg As TPD.DXCoil = mem.CoolingCoil.ExportDXCoolingCoil(sys, True)
      Dim exch As TPD.Exchanger = mem.Exchanger.Export(sys, True)
      Dim fan1 As TPD.Fan = mem.FreshAirFan.Export(sys, True)
      Dim fan2 As TPD.Fan = mem.ExtractFan.Export(sys, True)
      Dim sysZone As TPD.SystemZone = mem.Zone.Export(sys, True)

      ' Off-coil limits come from the zone limits: a lower limit of 20 with a heating DeltaT of 10
      ' gives a maximum of 30, and an upper limit of 26 with a cooling DeltaT of 10 gives a
      ' minimum of 16.
      htg.MaximumOffcoil.Value = mem.Zone.LowerLimit + mem.HeatingCoil.DeltaT
      clg.MinimumOffcoil.Value = mem.Zone.UpperLimit - mem.CoolingCoil.DeltaT

      Dim heatctrl As TPD.Controller = sys.AddController()
      Dim coolctrl As TPD.Controller = sys.AddController()
      Dim controlctrl As TPD.Controller = sys.AddController()

      ' These are diagram coordinates only and do not affect the simulation.
      j0.SetPosition(100, 110)
      j1.SetPosition(100, 190)
      opt.SetPosition(260, 100)
      mixin.SetPosition(260, 200)
      htg.SetPosition(380, 100)
      clg.SetPosition(330, 100)
      exch.SetPosition(160, 100)
      fan1.SetPosition(450, 100)
      fan2.SetPosition(400, 240)
      sysZone.SetPosition(630, 80)
      heatctrl.SetPosition(590, 170)
      coolctrl.SetPosition(590, 210)
      controlctrl.SetPosition(350, 40)

      fan2.SetDirection(tpd.tpdDirection.tpd_W)
      j1.SetDirection(tpd.tpdDirection.tpd_W)
      mixin.SetDirection(tpd.tpdDirection.tpd_S)

      ' The preheat coil sits between the inlet junction and the exchanger only when it is
      ' enabled; otherwise the inlet feeds the exchanger directly.
      If mem.PreHeatCoil.Enabled Then
        Dim preheat As TPD.DXCoil = mem.PreHeatCoil.ExportDXHeatingCoil(sys, True)
        preheat.SetPosition(130, 100)
        sys.AddDuct(j0, 1, preheat, 1)
        sys.AddDuct(preheat, 1, exch, 1)
      Else
        sys.AddDuct(j0, 1, exch, 1)
      End If

      ' Supply path runs exchanger, optimiser, cooling coil, heating coil, supply fan, zone,
      ' extract fan and then the mixing junction.
      sys.AddDuct(exch, 1, opt, 1)
      sys.AddDuct(opt, 1, clg, 1)
      sys.AddDuct(clg, 1, htg, 1)

      ' ductin is kept because both the exchanger controller and the fraction controller sense it.
      Dim ductin As TPD.Duct = sys.AddDuct(htg, 1, fan1, 1)
      sys.AddDuct(fan1, 1, sysZone, 1)
      Dim ductout As TPD.Duct = sys.AddDuct(sysZone, 1, fan2, 1)
      sys.AddDuct(fan2, 1, mixin, 1).AddNode(270, 250)

      ' Return air splits at the mixing junction to the exchanger's second port and the
      ' optimiser's second port, and the exchanger's second side then exhausts to j1.
      sys.AddDuct(mixin, 1, exch, 2) 'P.17(b) mixin must connect to HR secondary 
      sys.AddDuct(mixin, 1, opt, 2)
      sys.AddDuct(exch, 2, j1, 1)    'P.17(b) HR must connect to j1

      ductout.AddNode(730, 110)
      ductout.AddNode(730, 260)

      ' Despite the variable names, controlctrl drives the exchanger, coolctrl drives the cooling
      ' coil and heatctrl drives the heating coil on control port 1.
      Dim coolctrl1 As TPD.ControlArc = controlctrl.AddControlArc(exch)
      Dim coolctrl2 As TPD.ControlArc = coolctrl.AddControlArc(clg)
      Dim heatctrl1 As TPD.ControlArc = heatctrl.AddControlArc(htg)
      heatctrl1.ControlPort = 1

      Dim superheatctrl As TPD.SensorArc = controlctrl.AddSensorArc(ductin)
      ' Each coil controller senses the zone, and the arcs' names are swapped relative to the
      ' controllers that own them.
      Dim coolingctrl As TPD.SensorArc = heatctrl.AddSensorArcToComponent(sysZone, 1)
      Dim heatingctrl As TPD.SensorArc = coolctrl.AddSensorArcToComponent(sysZone, 1)

      coolctrl1.AddNode(180, 50)
      superheatctrl.AddNode(430, 50)
      heatctrl1.AddNode(400, 180)
      coolingctrl.AddNode(645, 180)
      coolctrl2.AddNode(340, 220)
      heatingctrl.AddNode(645, 220)

      coolctrl.Band = 0.5
      coolctrl.ControlType = tpd.tpdControlType.tpd_PID
      coolctrl.Gradient = 1
      coolctrl.Max = 1.0
      coolctrl.Min = 0.0
      coolctrl.SensorArc1 = heatingctrl
      coolctrl.SensorType = tpd.tpdSensorType.tpd_SEN_Differential
      coolctrl.SensorPresetType = tpd.tpdSensorPresetType.tpd_SPR_HeatingProportionalCool

      heatctrl.Band = 0.5
      heatctrl.ControlType = tpd.tpdControlType.tpd_PID
      ' Same band and range as the cooling controller, but with the opposite gradient sign and a
      ' different sensor preset.
      heatctrl.Gradient = -1
      heatctrl.Max = 1.0
      heatctrl.Min = 0.0
      heatctrl.SensorArc1 = coolingctrl
      heatctrl.SensorType = tpd.tpdSensorType.tpd_SEN_Differential
      heatctrl.SensorPresetType = tpd.tpdSensorPresetType.tpd_SPR_ExtractionRateProportionalCool

      ' Switches the exchanger on the supply duct reading against a zero setpoint.
      controlctrl.ControlType = tpd.tpdControlType.tpd_ON_OFF_WITH_PROPORTIONAL
      controlctrl.Setpoint = 0.0
      controlctrl.SensorArc1 = superheatctrl

      Dim fraction As TPD.Controller = sys.AddController()

      fraction.SetPosition(350, 70)
      Dim fractionFAN As TPD.ControlArc = fraction.AddControlArc(opt)
      fractionFAN.AddNode(290, 80)
      Dim fraction2 As TPD.SensorArc = fraction.AddSensorArc(ductin)
      fraction2.AddNode(430, 80)
      ' Only Optimiser behaviour gets on/off proportional control; any other behaviour gets PID
      ' with Min and Max both 1, holding the fresh air fraction fixed.
      If mem.Optimiser.Behaviour = tpdxEnums.MixingBoxType.Optimiser Then
        fraction.ControlType = tpd.tpdControlType.tpd_ON_OFF_WITH_PROPORTIONAL
      Else
        fraction.ControlType = tpd.tpdControlType.tpd_PID
        fraction.Min = 1
        fraction.Max = 1
      End If
      fraction.Setpoint = 0.0
      fraction.SensorArc1 = fraction2

      ' Day types are 1-based, and every controller of this member's system receives each calendar
      ' day type.
      For ii As Integer = 1 To doc.EnergyCentre.GetCalendar().GetDayTypeCount()
        Dim dt As TPD.PlantDayType = doc.EnergyCentre.GetCalendar().GetDayType(ii)
        heatctrl.AddDayType(dt)
        coolctrl.AddDayType(dt)
        controlctrl.AddDayType(dt)
        fraction.AddDayType(dt)
      Next

      ' Sized-flow settings are skipped entirely when the launch client is UKBRStudio.
      If tpdxGlobals.LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio Then
        If mem.Optimiser.FlowType = tpdxEnums.FanType.Sized Then
          opt.MinFreshAirType = tpd.tpdFlowRateType.tpd_FTYP_ZoneDryBulbProportion
        End If
        If mem.FreshAirFan.FanType = tpdxEnums.FanType.Sized Then
          ' A sized supply fan makes the zone flow sized from the heating and cooling DeltaT, and
          ' switches both fans and the optimiser to temperature-differential design flow.
          Dim t As TPD.SizedFlowVariable = sysZone.FlowRate
          t.SizeValue1 = mem.HeatingCoil.DeltaT
          t.SizeValue2 = mem.CoolingCoil.DeltaT
          fan1.DesignFlowType = tpd.tpdFlowRateType.tpd_FTYP_TempDifferential
          fan2.DesignFlowType = tpd.tpdFlowRateType.tpd_FTYP_TempDifferential
          opt.DesignFlowType = tpd.tpdFlowRateType.tpd_FTYP_TempDifferential
        End If
      End If
    Next

  End Sub

  ''' <summary>
  ''' Builds a copy that shares this system's circuit and maps zones, design conditions and groups
  ''' through the given dictionaries.
  ''' </summary>
  Public Overrides Function Clone(zones As Dictionary(Of String, Zone), grps As Dictionary(Of BaseGroup, BaseGroup), dcs As Dictionary(Of DesignCondition, DesignCondition)) As HVACSystem
    Dim newSys As New npoPTHP

    newSys.Description = Me.Description
    newSys.Multiplicity = Me.Multiplicity
    newSys.Name = Me.Name
    newSys.GUID = Me.GUID
    newSys.ExcludeFromExport = Me.ExcludeFromExport
    ' Must come before Zones is assigned, because the setter's SetupMember reads the circuit's
    ' refrigerant group.
    newSys.SetCirc(circField)

    Dim newZns As New System.Collections.ObjectModel.Collection(Of Zone)
    For Each zone1 As Zone In Me.Zones
      ' Zones are looked up by GUID, so a zone missing from the dictionary makes the indexer
      ' throw.
      newZns.Add(zones(zone1.GUID))
    Next
    newSys.Zones = newZns

    ' These clones replace the components that SetupMember configured in the setter, so the copy
    ' carries the source member's values rather than the defaults.
    For Each mem As npoPTHPMember In newSys.Members
      Dim m As npoPTHPMember = FindMemberByGUID(mem.Zone.GUID)

      mem.Description = m.Description
      mem.ExtractFan = m.ExtractFan.Clone(newSys, Nothing, dcs, grps)
      mem.FreshAirFan = m.FreshAirFan.Clone(newSys, Nothing, dcs, grps)
      mem.HeatingCoil = m.HeatingCoil.Clone(newSys, Nothing, dcs, grps)
      mem.CoolingCoil = m.CoolingCoil.Clone(newSys, Nothing, dcs, grps)
      mem.Exchanger = m.Exchanger.Clone(newSys, Nothing, dcs, grps)
      mem.PreHeatCoil = m.PreHeatCoil.Clone(newSys, Nothing, dcs, grps)
      mem.InitComponents()
      mem.HeatingCoil.ParentObject = newSys
      mem.CoolingCoil.ParentObject = newSys
      mem.Zone.System = newSys
    Next

    If Me.RegsObject IsNot Nothing Then
      newSys.RegsObject = Me.RegsObject.Clone()
    End If

    Return newSys
  End Function

  Public Overrides Sub UpdatePropertyTransferStore()
    PropertyTransferStore = New PropertyTransferStore()
    'Put properties to be kept here.
  End Sub

  Public Overrides Sub ApplyPropertyTransferStore()
    'Get properties to be kept here.
    PropertyTransferStore = Nothing
  End Sub

  ''' <summary>
  ''' Used by Clone, and by Serialise as the callback that restores the circuit on read.
  ''' </summary>
  Public Sub SetCirc(y As hcHeatPump)
    circField = y
  End Sub

  Public Overrides Sub Serialise(node As XmlWrapper)
    MyBase.Serialise(node)

    ' Writes the circuit as its position in the global project's plantroom circuit list, and on
    ' read resolves that position back through SetCirc.
    node.SerialiseIndex("circ", tpdxGlobals.TheProject.Plantroom.Circuits, circField, AddressOf SetCirc)

    If node.Type = XmlWrapper.WRType.Read Then
      InitComponents()
    End If

  End Sub

End Class
