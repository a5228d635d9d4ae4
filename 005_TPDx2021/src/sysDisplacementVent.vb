''' <summary>
''' Models a displacement ventilation HVAC system as one member object per served zone, each member
''' holding its own fans, coils, heat exchanger, pre-heat coil and zone heating. The Zones setter
''' and AddZone keep Members in step with Zones and point each zone back at this system. Export
''' writes the system into a TPD plant room, either as one TPD system per member (ExportUKBR) or as
''' one TPD system whose component group is repeated once per member (ExportOther), chosen by
''' tpdxMisc.LCUKBR. Clone, the property transfer store methods and Serialise copy, spread or
''' rebuild the per-member component settings.
''' </summary>
Public Class sysDisplacementVent
  Inherits HVACSystem

  Public Sub New(model As Model)
    MyBase.New(model)
  End Sub

  <OurCategory("LBL_System")>
  <ComponentModel.Browsable(False)>
  Public Overrides ReadOnly Property Type() As tpdxEnums.SystemType
    Get
      Return tpdxEnums.SystemType.sysDisplacementVent
    End Get
  End Property

  <ComponentModel.Browsable(False)>
  Public Overrides ReadOnly Property TypeStr As String
    Get
      ' Localised label, also used as the prefix of every exported TPD system name.
      Return tpdxGlobals.RM.GetString("LBL_DisplacementVentilation")
    End Get
  End Property

  <OurCategory("LBL_System")>
  <ComponentModel.Browsable(False)>
  Public Overrides Property Zones As ObjectModel.Collection(Of Zone)
    Get
      Return ZonesField
    End Get
    Set(value As ObjectModel.Collection(Of Zone))
      ' The base setter runs first, so the loops below read the new list through the Zones getter.
      MyBase.Zones = value
      'remove members not in zones
      Dim vm As sysDisplacementVentMember
      ' Walks backwards so that removing a member does not shift the members still to be visited.
      For i As Integer = Members.Count - 1 To 0 Step -1
        vm = Members(i)
        If Not Zones.Contains(vm.Zone) Then Members.Remove(vm)
      Next
      'add members for new zones
      Dim curZone As Zone
      ' Each zone is claimed by this system, and a member is found by reference, not by GUID.
      For i As Integer = Zones.Count - 1 To 0 Step -1
        curZone = Zones(i)
        curZone.System = Me
        Dim b As Boolean = False
        For k As Integer = 0 To Members.Count - 1
          If Members(k).Zone Is curZone Then b = True : Exit For
        Next
        ' A member made here keeps its default components; unlike AddZone, no settings are copied
        ' from an existing member.
        If Not b Then
          Dim tmp As New sysDisplacementVentMember(Me)
          tmp.Zone = curZone
          Members.Add(tmp)
        End If
      Next
    End Set
  End Property

  Public Overrides Sub AddZone(_zone As Zone)
    ' A zone already in the list is ignored completely, so calling this twice adds one member.
    If Not Zones.Contains(_zone) Then
      Zones.Add(_zone)
      _zone.System = Me
      Dim b As Boolean = False
      For k As Integer = 0 To Members.Count - 1
        If Members(k).Zone Is _zone Then b = True : Exit For
      Next
      If Not b Then
        Dim tmp As New sysDisplacementVentMember(Me)
        tmp.Zone = _zone
        ' When members exist, the new one inherits the first member's settings; with no members it
        ' keeps its defaults.
        If Members.Count > 0 Then
          Dim vm As sysDisplacementVentMember = Members.First()
          tmp.Description = vm.Description
          ' Clones are made with no design condition or group maps, so the group links are set
          ' again below.
          tmp.ExtractFan = vm.ExtractFan.Clone(tmp, Nothing, Nothing)
          tmp.FreshAirFan = vm.FreshAirFan.Clone(tmp, Nothing, Nothing)
          tmp.HeatingCoil = vm.HeatingCoil.Clone(tmp, Nothing, Nothing)
          tmp.CoolingCoil = vm.CoolingCoil.Clone(tmp, Nothing, Nothing)
          tmp.Exchanger = vm.Exchanger.Clone(tmp, Nothing, Nothing)
          tmp.PreHeatCoil = vm.PreHeatCoil.Clone(tmp, Nothing, Nothing)
          tmp.ZoneHeating = vm.ZoneHeating.Clone(tmp, Nothing, Nothing)
          ' Group objects are assigned, not cloned, so the new member shares the first member's
          ' electrical, heating and cooling groups.
          If Not vm.ExtractFan.ElecGroup Is Nothing Then tmp.ExtractFan.ElecGroup = vm.ExtractFan.ElecGroup
          If Not vm.FreshAirFan.ElecGroup Is Nothing Then tmp.FreshAirFan.ElecGroup = vm.FreshAirFan.ElecGroup
          If Not vm.HeatingCoil.HeatingGroup Is Nothing Then tmp.HeatingCoil.HeatingGroup = vm.HeatingCoil.HeatingGroup
          If Not vm.CoolingCoil.CoolGroup Is Nothing Then tmp.CoolingCoil.CoolGroup = vm.CoolingCoil.CoolGroup
          If Not vm.PreHeatCoil.HeatingGroup Is Nothing Then tmp.PreHeatCoil.HeatingGroup = vm.PreHeatCoil.HeatingGroup
          If Not vm.ZoneHeating.Group Is Nothing Then tmp.ZoneHeating.Group = vm.ZoneHeating.Group
          ' Runs after every component and group is set, so it sees the copied values.
          tmp.InitComponents()
          tmp.Zone.System = Me
        End If
        Members.Add(tmp)
      End If
    End If
  End Sub

  Public Overrides Sub Export(plant As TPD.PlantRoom)
    ' The flag picks between one TPD system per zone and one grouped system for the whole system.
    If tpdxMisc.LCUKBR Then
      ExportUKBR(plant)
    Else
      ExportOther(plant)
    End If
  End Sub

  Public Sub ExportUKBR(plant As TPD.PlantRoom)
    Dim oTPDSys As TPD.System
    For Each oBTU As sysDisplacementVentMember In Members
      'UKBR ONLY Use Supply Fan flow as extract Fan flow 08.12.2014
      oBTU.ExtractFan.FlowRate = oBTU.FreshAirFan.FlowRate
      oTPDSys = plant.AddSystem()
      ' Each member's GUID is tied to its own TPD system, not to the parent system.
      oBTU.GUID = oTPDSys.GUID
      oTPDSys.Multiplicity = oBTU.Multiplicity
      oTPDSys.Name = TypeStr & " - " & oBTU.Zone.Name

      Dim oTPDJunc1 As TPD.Junction = oTPDSys.AddJunction
      Dim oTPDJunc2 As TPD.Junction = oTPDSys.AddJunction
      Dim oTPDHC As TPD.HeatingCoil = oBTU.HeatingCoil.Export(oTPDSys, True)
      Dim oTPDCC As TPD.CoolingCoil = oBTU.CoolingCoil.Export(oTPDSys, True)
      Dim oTPDHEX As TPD.Exchanger = oBTU.Exchanger.Export(oTPDSys, True)
      Dim oTPDFrshFan As TPD.Fan = oBTU.FreshAirFan.Export(oTPDSys, True)
      Dim oTPDSEAFan As TPD.Fan = oBTU.ExtractFan.Export(oTPDSys, True)
      Dim oTPDZone As TPD.SystemZone = oBTU.Zone.Export(oTPDSys, True, Nothing, Nothing)
      oBTU.ZoneHeating.Export(oTPDZone, True)
      ' Every exported zone is marked this way, in both export paths.
      oTPDZone.DisplacementVent = -1 'set to -1 to signify that this is anewton zone, +ve denotes than this is a normal zone

      oTPDJunc1.SetPosition(100, 110)
      oTPDJunc2.SetPosition(100, 190)
      oTPDHC.SetPosition(380, 100)
      oTPDCC.SetPosition(340, 100)
      oTPDHEX.SetPosition(160, 100)
      oTPDFrshFan.SetPosition(440, 100)
      oTPDSEAFan.SetPosition(240, 190)
      oTPDZone.SetPosition(630, 80)

      Dim oTPDCtrlHC As TPD.Controller = oTPDSys.AddController
      Dim oTPDCtrlCC As TPD.Controller = oTPDSys.AddController
      Dim oTPDCtrlHeatX As TPD.Controller = oTPDSys.AddController
      oTPDCtrlHC.SetPosition(490, 140)
      oTPDCtrlCC.SetPosition(520, 160)
      oTPDCtrlHeatX.SetPosition(330, 60)
      oTPDSEAFan.SetDirection(CType(1, TPD.tpdDirection))
      oTPDJunc2.SetDirection(CType(1, TPD.tpdDirection))

      Dim oTPDPreHC As TPD.HeatingCoil = Nothing
      ' The pre-heat coil, when enabled, sits between the inlet junction and the exchanger's first
      ' side; otherwise the junction feeds the exchanger directly.
      If oBTU.PreHeatCoil.Enabled Then
        oTPDPreHC = oBTU.PreHeatCoil.Export(oTPDSys, True)
        oTPDPreHC.SetPosition(130, 100)
        oTPDSys.AddDuct(oTPDJunc1, 1, oTPDPreHC, 1)
        oTPDSys.AddDuct(oTPDPreHC, 1, oTPDHEX, 1)
      Else
        oTPDSys.AddDuct(oTPDJunc1, 1, oTPDHEX, 1)
      End If
      ' Supply path is exchanger, cooling coil, heating coil, fresh air fan, zone; the extract
      ' path returns through the extract fan and the exchanger's second side to the outlet
      ' junction.
      oTPDSys.AddDuct(oTPDHEX, 1, oTPDCC, 1)
      oTPDSys.AddDuct(oTPDCC, 1, oTPDHC, 1)
      Dim oTPDDuct1 As TPD.Duct = oTPDSys.AddDuct(oTPDHC, 1, oTPDFrshFan, 1)
      Dim oTPDDuct2 As TPD.Duct = oTPDSys.AddDuct(oTPDFrshFan, 1, oTPDZone, 1)
      Dim oTPDDuct3 As TPD.Duct = oTPDSys.AddDuct(oTPDZone, 1, oTPDSEAFan, 1)
      oTPDSys.AddDuct(oTPDSEAFan, 1, oTPDHEX, 2)
      oTPDSys.AddDuct(oTPDHEX, 2, oTPDJunc2, 1)
      ' Two bend nodes route the zone-to-extract duct on the drawing.
      oTPDDuct3.AddNode(730, 110) : oTPDDuct3.AddNode(730, 210)

      oTPDCtrlHC.AddControlArc(oTPDHC).AddNode(390, 150)
      oTPDCtrlCC.AddControlArc(oTPDCC).AddNode(350, 170)
      oTPDCtrlHeatX.AddControlArc(oTPDHEX).AddNode(180, 70)

      ' Both coil controllers sense the duct between the fresh air fan and the zone, so they act
      ' on supply air temperature.
      Dim sens As TPD.SensorArc = oTPDCtrlCC.AddSensorArc(oTPDDuct2) 'sensor arc for cooling coil control
      sens.AddNode(565, 170)
      oTPDCtrlCC.SensorArc1 = sens
      ' Cooling setpoint is the zone upper limit less 8, so an upper limit of 26 gives 18, with a
      ' band of 0.5.
      tpdxMisc.SetupASCtrl(oTPDCtrlCC, tpdxEnums.CtrlSetup.TempLowZero, oBTU.Zone.UpperLimit - 8, 0.5)
      sens = oTPDCtrlHC.AddSensorArc(oTPDDuct2) 'sensor arc for heater control
      sens.AddNode(565, 150)
      oTPDCtrlHC.SensorArc1 = sens
      ' Heating setpoint is the zone lower limit itself, so a lower limit of 20 gives 20.
      tpdxMisc.SetupASCtrl(oTPDCtrlHC, tpdxEnums.CtrlSetup.TempHighZero, oBTU.Zone.LowerLimit, 0.5)
      ' The exchanger controller senses the duct between the heating coil and the fresh air fan.
      sens = oTPDCtrlHeatX.AddSensorArc(oTPDDuct1) 'sensor arc for heat x control
      sens.AddNode(420, 70)
      oTPDCtrlHeatX.SensorArc1 = sens
      tpdxMisc.SetupASCtrl(oTPDCtrlHeatX, tpdxEnums.CtrlSetup.TempPassThrough, 0, 0)
      oTPDHEX.Flags = oTPDHEX.Flags Or 1

      'Gets number of day types and assigns them to the controllers
      Dim dayType As TPD.PlantDayType
      ' Calendar day types are counted from 1, and every one is added to each of the three
      ' controllers.
      Dim iDayTypeCount = plant.GetEnergyCentre.GetCalendar.GetDayTypeCount
      For i = 1 To iDayTypeCount
        dayType = plant.GetEnergyCentre.GetCalendar.GetDayType(i)
        oTPDCtrlCC.AddDayType(dayType)
        oTPDCtrlHC.AddDayType(dayType)
        oTPDCtrlHeatX.AddDayType(dayType)
      Next
    Next
  End Sub

  ''' <summary>
  ''' Reads the exchanger and pre-heat settings from Members(0), so at least one member is needed.
  ''' </summary>
  Public Sub ExportOther(plant As TPD.PlantRoom)
    Dim oTPDSys As TPD.System
    oTPDSys = plant.AddSystem()
    GUID = oTPDSys.GUID
    oTPDSys.Name = TypeStr & " - " & Name
    Dim btu = CType(Members(0), sysDisplacementVentMember)
    Dim oTPDJunc1 As TPD.Junction = oTPDSys.AddJunction
    Dim oTPDJunc2 As TPD.Junction = oTPDSys.AddJunction
    ' These template components are generic; their per-zone values are set on the group copies in
    ' the member loop below.
    Dim oTPDHC As TPD.HeatingCoil = oTPDSys.AddHeatingCoil
    Dim oTPDCC As TPD.CoolingCoil = oTPDSys.AddCoolingCoil
    ' The exchanger and pre-heat coil are exported once from the first member and are not
    ' overwritten per member later.
    Dim oTPDHEX As TPD.Exchanger = btu.Exchanger.Export(oTPDSys, True)
    Dim oTPDFrshFan As TPD.Fan = oTPDSys.AddFan
    Dim oTPDSEAFan As TPD.Fan = oTPDSys.AddFan
    Dim oTPDZone As TPD.SystemZone = oTPDSys.AddSystemZone
    oTPDZone.DisplacementVent = -1 'set to -1 to signify that this is anewton zone, +ve denotes than this is a normal zone

    oTPDJunc1.SetPosition(100, 110)
    oTPDJunc2.SetPosition(100, 190)
    oTPDHC.SetPosition(380, 100)
    oTPDCC.SetPosition(340, 100)
    oTPDHEX.SetPosition(160, 100)
    oTPDFrshFan.SetPosition(440, 100)
    oTPDSEAFan.SetPosition(240, 190)
    oTPDZone.SetPosition(630, 80)
    oTPDSEAFan.SetDirection(CType(1, TPD.tpdDirection))
    oTPDJunc2.SetDirection(CType(1, TPD.tpdDirection))

    Dim oTPDCtrlExtractFan As TPD.Controller = oTPDSys.AddController
    oTPDCtrlExtractFan.SetPosition(580, 150)
    Dim oTPDCtrlHeatX As TPD.Controller = oTPDSys.AddController
    oTPDCtrlHeatX.SetPosition(330, 60)
    Dim oTPDCtrlSupplyFan As TPD.Controller = oTPDSys.AddController
    oTPDCtrlSupplyFan.SetPosition(580, 180)

    Dim oTPDPreHC As TPD.HeatingCoil = Nothing
    If btu.PreHeatCoil.Enabled Then
      oTPDPreHC = btu.PreHeatCoil.Export(oTPDSys, True)
      oTPDPreHC.SetPosition(130, 100)
      oTPDSys.AddDuct(oTPDJunc1, 1, oTPDPreHC, 1)
      oTPDSys.AddDuct(oTPDPreHC, 1, oTPDHEX, 1)
    Else
      oTPDSys.AddDuct(oTPDJunc1, 1, oTPDHEX, 1)
    End If
    oTPDSys.AddDuct(oTPDHEX, 1, oTPDCC, 1)
    oTPDSys.AddDuct(oTPDCC, 1, oTPDHC, 1)
    Dim oTPDDuct1 As TPD.Duct = oTPDSys.AddDuct(oTPDHC, 1, oTPDFrshFan, 1)
    oTPDSys.AddDuct(oTPDFrshFan, 1, oTPDZone, 1)
    ' Here the second named duct is the zone-to-extract duct, unlike in ExportUKBR where it is the
    ' supply duct.
    Dim oTPDDuct2 As TPD.Duct = oTPDSys.AddDuct(oTPDZone, 1, oTPDSEAFan, 1)
    oTPDSys.AddDuct(oTPDSEAFan, 1, oTPDHEX, 2)
    oTPDSys.AddDuct(oTPDHEX, 2, oTPDJunc2, 1)
    oTPDDuct2.AddNode(730, 110) : oTPDDuct2.AddNode(730, 210)

    oTPDCtrlHeatX.AddControlArc(oTPDHEX).AddNode(180, 70)
    oTPDCtrlExtractFan.AddControlArc(oTPDHC).AddNode(390, 160)
    oTPDCtrlSupplyFan.AddControlArc(oTPDCC).AddNode(350, 190)

    Dim sens As TPD.SensorArc = oTPDCtrlHeatX.AddSensorArc(oTPDDuct1) 'sensor arc for heat x control
    sens.AddNode(420, 70)
    oTPDCtrlHeatX.SensorArc1 = sens
    tpdxMisc.SetupASCtrl(oTPDCtrlHeatX, tpdxEnums.CtrlSetup.TempPassThrough, 0, 0)

    ' Both fan controllers sense the zone's first port instead of a duct.
    sens = oTPDCtrlExtractFan.AddSensorArcToComponent(oTPDZone, 1)
    sens.AddNode(645, 160)
    oTPDCtrlExtractFan.SensorArc1 = sens
    tpdxMisc.SetupASCtrl(oTPDCtrlExtractFan, tpdxEnums.CtrlSetup.ThermLL, 0, 0.5)
    sens = oTPDCtrlSupplyFan.AddSensorArcToComponent(oTPDZone, 1)
    sens.AddNode(645, 190)
    oTPDCtrlSupplyFan.SensorArc1 = sens
    tpdxMisc.SetupASCtrl(oTPDCtrlSupplyFan, tpdxEnums.CtrlSetup.ThermUL, 0, 0.5)

    '---------------------------------------------------'add in the necessary day types for the controllers
    '---------------------------------------------------
    Dim dayType As TPD.PlantDayType
    Dim iDayTypeCount = plant.GetEnergyCentre.GetCalendar.GetDayTypeCount
    For i = 1 To iDayTypeCount
      dayType = plant.GetEnergyCentre.GetCalendar.GetDayType(i)
      oTPDCtrlHeatX.AddDayType(dayType)
      oTPDCtrlExtractFan.AddDayType(dayType)
      oTPDCtrlSupplyFan.AddDayType(dayType)
    Next

    oTPDFrshFan.DesignFlowType = CType(2, TPD.tpdFlowRateType)
    oTPDSEAFan.DesignFlowType = CType(2, TPD.tpdFlowRateType)

    '---------------------------------------------------------------------------------------------------------------------------------------------------------
    '---------------------------------------------------------------------------------------------- Groups
    '---------------------------------------------------------------------------------------------------------------------------------------------------------

    'collect everything together that follows the component count pattern
    Dim compArgs(7) As TPD.SystemComponent
    compArgs(0) = oTPDJunc1
    compArgs(1) = oTPDJunc2
    compArgs(2) = oTPDHC
    compArgs(3) = oTPDCC
    compArgs(4) = oTPDHEX
    compArgs(5) = oTPDFrshFan
    compArgs(6) = oTPDSEAFan
    compArgs(7) = oTPDZone
    ' Holds how many components each group copy has: 8, or 9 when the pre-heat coil is added.
    Dim iCompGroup As Short = 8
    If btu.PreHeatCoil.Enabled Then
      ' ReDim Preserve keeps the first eight entries and adds room for the pre-heat coil.
      ReDim Preserve compArgs(8)
      compArgs(8) = oTPDPreHC
      iCompGroup = 9
    End If

    'collect together ctrls that follow the pattern
    Dim controlArgs(2) As TPD.Controller
    controlArgs(0) = oTPDCtrlHeatX
    controlArgs(1) = oTPDCtrlExtractFan
    controlArgs(2) = oTPDCtrlSupplyFan

    Dim oTPDSysGrp As TPD.ComponentGroup = oTPDSys.AddGroup(compArgs, controlArgs)
    ' One group copy per member, so member N maps to the N-th copy.
    oTPDSysGrp.SetMultiplicity(Members.Count)

    For Each oMember As sysDisplacementVentMember In Members
      'UKBR ONLY Use Supply Fan flow as extract Fan flow 08.12.2014
      oMember.ExtractFan.FlowRate = oMember.FreshAirFan.FlowRate

      ' Offsets match compArgs counted from one: with pre-heat, the member at index 2 gives 2 * 9
      ' + 3 = 21, the heating coil of the third copy.
      Dim oGrpHC As TPD.HeatingCoil = oMember.HeatingCoil.Export(oTPDSysGrp.GetComponent(Members.IndexOf(oMember) * iCompGroup + 3), False)
      Dim oGrpCC As TPD.CoolingCoil = oMember.CoolingCoil.Export(oTPDSysGrp.GetComponent(Members.IndexOf(oMember) * iCompGroup + 4), False)
      oMember.FreshAirFan.Export(oTPDSysGrp.GetComponent(Members.IndexOf(oMember) * iCompGroup + 6), False)
      oMember.ExtractFan.Export(oTPDSysGrp.GetComponent(Members.IndexOf(oMember) * iCompGroup + 7), False)
      ' These off-coil limits reuse the setpoints that ExportUKBR gives its controllers: zone
      ' upper limit less 8 and zone lower limit.
      oGrpCC.MinimumOffcoil.Value = oMember.Zone.UpperLimit - 8
      oGrpHC.MaximumOffcoil.Value = oMember.Zone.LowerLimit

      ' Offset 8 is the zone, the last of the eight base components; the fresh air fan is passed
      ' along with it.
      Dim oGrpZone As TPD.SystemZone = oMember.Zone.Export(oTPDSysGrp.GetComponent(Members.IndexOf(oMember) * iCompGroup + 8), False, Nothing, oMember.FreshAirFan)
      Dim tpdRad As TPD.Radiator = oMember.ZoneHeating.Export(oGrpZone, True)
      ' The plant's null design condition is taken off the exported radiator's duty.
      tpdRad.Duty.RemoveDesignCondition(plant.GetEnergyCentre.GetNullDesignCondition)
    Next
    ' Here multiplicity comes from the system, whereas ExportUKBR uses each member's multiplicity.
    oTPDSys.Multiplicity = Multiplicity
    oTPDSys.Description = Description
  End Sub

  Public Overrides Function Clone(model As Model, zones As Dictionary(Of String, Zone), grps As Dictionary(Of BaseGroup, BaseGroup), dcs As Dictionary(Of DesignCondition, DesignCondition)) As HVACSystem
    ' Copies identity and settings, including the GUID, so the clone and the original share a
    ' GUID.
    Dim sys As New sysDisplacementVent(model)
    sys.Description = Description
    sys.Multiplicity = Multiplicity
    sys.Name = Name
    sys.GUID = GUID
    sys.ExcludeFromExport = ExcludeFromExport

    Dim zns As New ObjectModel.Collection(Of Zone)
    Dim z As Zone
    For Each z In Me.Zones
      ' Zones are looked up by GUID in the caller's map; a zone missing from the map makes the
      ' Dictionary lookup throw.
      zns.Add(zones(z.GUID))
    Next
    ' The setter builds one default member per mapped zone, and those members are then filled in
    ' below.
    sys.Zones = zns
    'copy settings from the original members to each new member
    For Each m As sysDisplacementVentMember In sys.Members
      ' Each new member finds its source member through the zone GUID, which the clone's zones
      ' share with the originals.
      Dim o As sysDisplacementVentMember = FindMemberByGUID(m.Zone.GUID)
      m.Description = o.Description
      ' Passing the design condition and group maps lets each cloned component point at the cloned
      ' groups and conditions.
      m.ExtractFan = o.ExtractFan.Clone(m, dcs, grps)
      m.FreshAirFan = o.FreshAirFan.Clone(m, dcs, grps)
      m.HeatingCoil = o.HeatingCoil.Clone(m, dcs, grps)
      m.CoolingCoil = o.CoolingCoil.Clone(m, dcs, grps)
      m.Exchanger = o.Exchanger.Clone(m, dcs, grps)
      m.PreHeatCoil = o.PreHeatCoil.Clone(m, dcs, grps)
      m.ZoneHeating = o.ZoneHeating.Clone(m, dcs, grps)
      o.CopyAdditionalExtractOptionsToArgObject(m, grps, dcs)
      ' Runs after every component and the extra extract options are set.
      m.InitComponents()
      m.Zone.System = sys
    Next
    ' Only cloned when present; otherwise the new system keeps its default.
    If Not RegsObject Is Nothing Then sys.RegsObject = RegsObject.Clone(model)
    Return sys
  End Function

  Public Overrides Sub UpdatePropertyTransferStore()
    'if the transfer store doesnt exist, create it
    If Me.PropertyTransferStore Is Nothing Then Me.PropertyTransferStore = New PropertyTransferStore
    'copy the values of the first member to the transfer store
    Try
      ' Only the first member is read, so the store holds its values even when members differ.
      Dim m1 As sysDisplacementVentMember = Members(0)

      Me.PropertyTransferStore.SupplyFanSet = True
      Me.PropertyTransferStore.SupplyFanSFP = m1.FreshAirFan.SFP
      Me.PropertyTransferStore.SupplyFanHeatGain = m1.FreshAirFan.HeatGainFactor

      Me.PropertyTransferStore.ExtractFanSet = True
      Me.PropertyTransferStore.ExtractFanSFP = m1.ExtractFan.SFP
      Me.PropertyTransferStore.ExtractFanHeatGain = m1.ExtractFan.HeatGainFactor

      Me.PropertyTransferStore.ExchangerSet = True
      Me.PropertyTransferStore.ExchangerSensEff = m1.Exchanger.SensibleEfficiency
      Me.PropertyTransferStore.ExchangerLateEff = m1.Exchanger.LatentEfficiency

      ' Applied after the three sections are marked set, when the UKBR flag is on.
      If LCUKBR() Then Me.PropertyTransferStore.AmendForUKBR()
    Catch
      ' Any failure, such as there being no members, falls back to the base class behaviour.
      DBGMSG("Something went wrong")
      MyBase.UpdatePropertyTransferStore()
    End Try
  End Sub

  Public Overrides Sub ApplyPropertyTransferStore()
    Try
      ' If the store was never created, the first field read throws and the catch falls back to
      ' the base behaviour.
      With Me.PropertyTransferStore
        'if the PropertyTransferStore contain the basic fan definitions, assign. to all member
        If .SupplyFanSet Then
          ' Each section set in the store is applied to every member alike.
          For Each d As sysDisplacementVentMember In Members
            d.FreshAirFan.SFP = .SupplyFanSFP
            d.FreshAirFan.HeatGainFactor = .SupplyFanHeatGain
          Next
        End If
        If .ExtractFanSet Then
          For Each d As sysDisplacementVentMember In Members
            d.ExtractFan.SFP = .ExtractFanSFP
            d.ExtractFan.HeatGainFactor = .ExtractFanHeatGain
          Next
        End If
        If .ExchangerSet Then
          For Each d As sysDisplacementVentMember In Members
            d.Exchanger.SensibleEfficiency = .ExchangerSensEff
            d.Exchanger.LatentEfficiency = .ExchangerLateEff
          Next
        End If
      End With
    Catch ex As Exception
      DBGMSG("Something went wrong")
      MyBase.ApplyPropertyTransferStore()
    End Try
  End Sub

  Public Overrides Sub Serialise(node As XmlWrapper)
    MyBase.Serialise(node)
    ' Component setup runs only after reading, once the base class has loaded the stored values.
    If node.Type = XmlWrapper.WRType.Read Then
      InitComponents()
    End If
  End Sub

  ''' <summary>
  ''' Nothing is read back from the TPD system for this system type.
  ''' </summary>
  Public Overrides Sub RetreieveResults(tpdSystem As TPD.System)
  End Sub

End Class
