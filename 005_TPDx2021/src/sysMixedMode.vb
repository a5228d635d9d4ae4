' Models a mixed-mode HVAC system as a set of sysMixedModeMember objects, one per zone, each
' holding its own fans, coils, heat exchanger and pre-heat coil. The Zones setter and AddZone keep
' Members in step with Zones, and they set each zone's System back-reference. Export then writes
' the system into a tpd.PlantRoom in one of two ways. When LCUKBR() is true, every member gets its
' own tpd.System. Otherwise one template system is built from the first member, wrapped in a
' component group and multiplied by the member count. Clone rebuilds a copy through the Zones
' setter, and the property-transfer methods read settings from the first member and apply them to
' all members.
Imports System.ComponentModel
Imports System.Xml.Serialization

''' <summary>
''' Every method here casts Members items to sysMixedModeMember with CType, so Members must only
''' ever hold that type or the casts throw.
''' </summary>
Public Class sysMixedMode
       Inherits HVACSystem

	Public Sub New(model As Model)
		MyBase.New(model)
	End Sub

	<OurCategory("LBL_System")>
	<Browsable(False)>
	Overrides ReadOnly Property Type As tpdxEnums.SystemType
		Get
			Return tpdxEnums.SystemType.sysMixedMode
		End Get
	End Property

	<Browsable(False)>
	Overrides ReadOnly Property TypeStr As String
		Get
			' Resource string used as the display name, and as the prefix of the exported
			' tpd.System name in both export paths.
			Return RM.GetString("LBL_MixedMode")
		End Get
	End Property

	<OurCategory("LBL_System")>
	<Browsable(False)>
       Overrides Property Zones As Collections.ObjectModel.Collection(Of Zone)
		Get
               Return ZonesField
           End Get
           Set(value As Collections.ObjectModel.Collection(Of Zone))
               ' The base setter runs first so that every later read of Zones in this setter sees
               ' the new collection, not the old one.
               MyBase.Zones = value
               'Make sure any members that do not match our set of zones are removed
               Dim vMem As sysMixedModeMember
			' The loop walks backwards so that Members.Remove does not shift the items still to be
			' visited. For example, with members for zones A, C and new zones A, B, the member for
			' C is removed here and one for B is created below.
			For iMem As Integer = Members.Count - 1 To 0 Step -1
                   vMem = CType(Members.Item(iMem), sysMixedModeMember)
                   If Not Zones.Contains(vMem.Zone) Then
                       Members.Remove(vMem)
                   End If
               Next

               'Make sure we have a member for each of our zones, and add them if we don't
               Dim vZone As Zone
               ' Zones are walked from last to first, so missing members are appended in reverse
               ' zone order. For example, zones A, B, C with no members yield Members ordered C,
               ' B, A. That order matters because ExportOther uses Members(0) as its template and
               ' indexes group copies by Members.IndexOf.
               For iZone As Integer = Zones.Count - 1 To 0 Step -1
                   vZone = Zones.Item(iZone)
                   ' The back-reference is set on every zone, including zones that already had a
                   ' member.
                   vZone.System = Me
                   Dim vFound As Boolean = False
                   ' The match is by object identity (Is), not by GUID, so a different Zone
                   ' instance with the same GUID counts as unmatched.
                   For iMem As Integer = 0 To Members.Count - 1
                       If Members.Item(iMem).Zone Is vZone Then
                           vFound = True
                           Exit For
                       End If
                   Next
                   If Not vFound Then
                       ' Members created here only get their Zone set. Components are not copied
                       ' from another member, unlike in AddZone; Clone fills them in after
                       ' assigning Zones.
                       Dim vMemb As New sysMixedModeMember(Me)
                       vMemb.Zone = vZone
                       Members.Add(vMemb)
                   End If
               Next
           End Set
       End Property

       Overrides Sub AddZone(_zone As Zone)
           ' Adding a zone that is already present does nothing at all, not even a member check.
           If Not Zones.Contains(_zone) Then
               Zones.Add(_zone)
               _zone.System = Me
               'Make sure we have a member
               Dim vFound As Boolean = False
               For iMem As Integer = 0 To Members.Count - 1
                   If Members.Item(iMem).Zone Is _zone Then
                       vFound = True
                       Exit For
                   End If
               Next
               If Not vFound Then
                   Dim vMemb As New sysMixedModeMember(Me)
                   vMemb.Zone = _zone
                   ' A new member copies its description and components from the first member, so
                   ' members added one by one start alike. The very first member keeps its default
                   ' components.
                   If Members.Count > 0 Then
                       Dim vFirst As sysMixedModeMember = CType(Members.First, sysMixedModeMember)
                       vMemb.Description = vFirst.Description
                       ' The clones get no design-condition or group maps (Nothing), which is why
                       ' the group references are reassigned explicitly below.
                       vMemb.ExtractFan = CType(vFirst.ExtractFan.Clone(vMemb, Nothing, Nothing), compFan)
                       vMemb.FreshAirFan = CType(vFirst.FreshAirFan.Clone(vMemb, Nothing, Nothing), compFan)
                       vMemb.TerminalFan = CType(vFirst.TerminalFan.Clone(vMemb, Nothing, Nothing), compFan)
                       vMemb.HeatingCoil = CType(vFirst.HeatingCoil.Clone(vMemb, Nothing, Nothing), compHeatCoil)
                       vMemb.CoolingCoil = CType(vFirst.CoolingCoil.Clone(vMemb, Nothing, Nothing), compCoolCoil)
                       vMemb.Exchanger = CType(vFirst.Exchanger.Clone(vMemb, Nothing, Nothing), compExchanger)
                       vMemb.PreHeatCoil = CType(vFirst.PreHeatCoil.Clone(vMemb, Nothing, Nothing), compPreHeat)
                       ' Each group is assigned only when the first member has one. The new member
                       ' then refers to the same group object, so both members sit in one
                       ' electrical, heating or cooling group.
                       If Not vFirst.ExtractFan.ElecGroup Is Nothing Then
                           vMemb.ExtractFan.ElecGroup = vFirst.ExtractFan.ElecGroup
                       End If
                       If Not vFirst.FreshAirFan.ElecGroup Is Nothing Then
                           vMemb.FreshAirFan.ElecGroup = vFirst.FreshAirFan.ElecGroup
                       End If
                       If Not vFirst.TerminalFan.ElecGroup Is Nothing Then
                           vMemb.TerminalFan.ElecGroup = vFirst.TerminalFan.ElecGroup
                       End If
                       If Not vFirst.HeatingCoil.HeatingGroup Is Nothing Then
                           vMemb.HeatingCoil.HeatingGroup = vFirst.HeatingCoil.HeatingGroup
                       End If
                       If Not vFirst.CoolingCoil.CoolGroup Is Nothing Then
                           vMemb.CoolingCoil.CoolGroup = vFirst.CoolingCoil.CoolGroup
                       End If
                       If Not vFirst.PreHeatCoil.HeatingGroup Is Nothing Then
                           vMemb.PreHeatCoil.HeatingGroup = vFirst.PreHeatCoil.HeatingGroup
                       End If
                       ' Called only after every component has been replaced, so it sees the final
                       ' set.
                       vMemb.InitComponents()
                       vMemb.Zone.System = Me
                   End If
                   ' The member is added whether or not it received copied components.
                   Members.Add(vMemb)
               End If
           End If
       End Sub

       ''' <summary>
       ''' Chooses the export layout. With LCUKBR() true there is one tpd.System per member;
       ''' otherwise there is a single system whose components are grouped and multiplied by
       ''' Members.Count.
       ''' </summary>
       Public Overrides Sub Export(plant As tpd.PlantRoom)
           If LCUKBR() Then
               ExportUKBR(plant)
           Else
               ExportOther(plant)
           End If
       End Sub

       ''' <summary>
       ''' Builds for each member the same duct and controller layout that ExportOther builds once,
       ''' but with no component group, and with thermostat offsets and an exchanger bypass flag
       ''' that ExportOther does not set.
       ''' </summary>
       Public Sub ExportUKBR(plant As tpd.PlantRoom)
           Dim mixedMode As sysMixedModeMember
           For Each Member As HVACSystemMember In Members
               mixedMode = CType(Member, sysMixedModeMember)
               ' Set fresh air and extract flow rates to be the same
               mixedMode.ExtractFan.FlowRate = mixedMode.FreshAirFan.FlowRate
               ' Add a system
               Dim m_tpdSystem As tpd.System = plant.AddSystem()
               ' The member's GUID is replaced by the GUID of the newly created tpd.System on
               ' every export.
               mixedMode.GUID = m_tpdSystem.GUID
               m_tpdSystem.Multiplicity = mixedMode.Multiplicity
               m_tpdSystem.Description = mixedMode.Description
               ' Create components
               Dim heatCoil As tpd.HeatingCoil = CType(mixedMode.HeatingCoil.Export(m_tpdSystem, True), tpd.HeatingCoil)
               Dim coolCoil As tpd.CoolingCoil = CType(mixedMode.CoolingCoil.Export(m_tpdSystem, True), tpd.CoolingCoil)
               Dim exchanger As tpd.Exchanger = CType(mixedMode.Exchanger.Export(m_tpdSystem, True), tpd.Exchanger)
               Dim suppFan As tpd.Fan = CType(mixedMode.FreshAirFan.Export(m_tpdSystem, True), tpd.Fan)
               Dim extractFan As tpd.Fan = CType(mixedMode.ExtractFan.Export(m_tpdSystem, True), tpd.Fan)
               Dim termFan As tpd.Fan = CType(mixedMode.TerminalFan.Export(m_tpdSystem, True), tpd.Fan)
               Dim termZone As tpd.SystemZone = mixedMode.Zone.Export(m_tpdSystem, True, mixedMode.FreshAirFan, mixedMode.TerminalFan)
               Dim preHeatCoil As tpd.HeatingCoil = Nothing

               ' The name is TypeStr, then " - ", then the zone name, so each per-member system is
               ' named after its zone.
               m_tpdSystem.Name = TypeStr + " - " + mixedMode.Zone.Name
               ' Add junctions
               Dim juncEATSply As tpd.Junction = m_tpdSystem.AddJunction()
               Dim juncEXSply As tpd.Junction = m_tpdSystem.AddJunction()
               Dim juncSUPEX As tpd.Junction = m_tpdSystem.AddJunction()
               ' Add heating and cooling controls
               Dim FancoilHeatingCtrl As tpd.Controller = m_tpdSystem.AddController()
               Dim FanCoilCoolingCtrl As tpd.Controller = m_tpdSystem.AddController()
               Dim CoolCoilOnOffCtrl As tpd.Controller = m_tpdSystem.AddController()
               ' Set junctions' and coils' positions
               juncEATSply.SetPosition(100, 110)
               juncEXSply.SetPosition(100, 190)
               juncSUPEX.SetPosition(360, 200)
               heatCoil.SetPosition(480, 90)
               coolCoil.SetPosition(440, 90)
               exchanger.SetPosition(160, 100)
               suppFan.SetPosition(220, 100)
               extractFan.SetPosition(260, 190)
               termFan.SetPosition(520, 90)
               termZone.SetPosition(630, 70)
               ' Set position for controllers
               FancoilHeatingCtrl.SetPosition(580, 140)
               FanCoilCoolingCtrl.SetPosition(600, 170)
               CoolCoilOnOffCtrl.SetPosition(560, 240)
               ' Set directions for fans and dummies
               extractFan.SetDirection(tpd.tpdDirection.dirRight)
               juncEXSply.SetDirection(tpd.tpdDirection.dirRight)
               juncSUPEX.SetDirection(tpd.tpdDirection.dirRight)
               ' When enabled, the pre-heat coil sits between the inlet junction and the
               ' exchanger; otherwise the inlet junction feeds the exchanger directly.
               If mixedMode.PreHeatCoil.Enabled Then
                   preHeatCoil = CType(mixedMode.PreHeatCoil.Export(m_tpdSystem, True), tpd.HeatingCoil)
                   preHeatCoil.SetPosition(130, 100)
                   'Connect system components up
                   m_tpdSystem.AddDuct(juncEATSply, 1, preHeatCoil, 1)
                   m_tpdSystem.AddDuct(preHeatCoil, 1, exchanger, 1)
               Else
                   m_tpdSystem.AddDuct(juncEATSply, 1, exchanger, 1)
               End If
               ' The supply path is exchanger side 1, supply fan, juncEATETO1, cooling coil,
               ' heating coil, terminal fan, zone. The return path is zone, juncSUPEX, extract
               ' fan, exchanger side 2, exhaust junction.
               m_tpdSystem.AddDuct(exchanger, 1, suppFan, 1)
               m_tpdSystem.AddDuct(coolCoil, 1, heatCoil, 1)
               ' duct3, from the heating coil to the terminal fan, is kept because the exchanger
               ' controller senses on it.
               Dim duct3 As tpd.Duct = m_tpdSystem.AddDuct(heatCoil, 1, termFan, 1)
               m_tpdSystem.AddDuct(termFan, 1, termZone, 1)
               ' duct4 is kept so that routing nodes can be added to it below.
               Dim duct4 As tpd.Duct = m_tpdSystem.AddDuct(termZone, 1, juncSUPEX, 1)
               m_tpdSystem.AddDuct(juncSUPEX, 1, extractFan, 1)
               m_tpdSystem.AddDuct(extractFan, 1, exchanger, 2)
               m_tpdSystem.AddDuct(exchanger, 2, juncEXSply, 1)
               Dim juncEATETO1 As tpd.Junction = m_tpdSystem.AddJunction()
               juncEATETO1.SetPosition(360, 100)
               m_tpdSystem.AddDuct(suppFan, 1, juncEATETO1, 1)
               m_tpdSystem.AddDuct(juncEATETO1, 1, coolCoil, 1)
               ' Connect junctions and controllers
               m_tpdSystem.AddDuct(juncSUPEX, 1, juncEATETO1, 1)
               duct4.AddNode(730, 100)
               duct4.AddNode(730, 210)
               ' The on/off controller drives the supply, extract and terminal fans and chains to
               ' both thermostat controllers, so the coils follow its state.
               CoolCoilOnOffCtrl.AddControlArc(suppFan).AddNode(240, 250)
               CoolCoilOnOffCtrl.AddControlArc(extractFan).AddNode(300, 250)
               CoolCoilOnOffCtrl.AddControlArc(termFan).AddNode(540, 250)
               CoolCoilOnOffCtrl.AddChainArc(FancoilHeatingCtrl).AddNode(590, 260)
               CoolCoilOnOffCtrl.AddChainArc(FanCoilCoolingCtrl).AddNode(610, 260)
               CoolCoilOnOffCtrl.ControlType = tpd.tpdControlType.contOnOff
               FanCoilCoolingCtrl.SensorArc1 = FanCoilCoolingCtrl.AddSensorArcToComponent(termZone, 1)
               ' Here the cooling and heating thermostats get offsets of 0.25 and -0.25;
               ' ExportOther passes 0 for both. The 0.5 argument is the same in both paths.
               SetupASCtrl(FanCoilCoolingCtrl, tpdxEnums.CtrlSetup.ThermUL, 0.25, 0.5)
               FanCoilCoolingCtrl.AddControlArc(coolCoil).AddNode(450, 180)
               FancoilHeatingCtrl.SensorArc1 = FancoilHeatingCtrl.AddSensorArcToComponent(termZone, 1)
               SetupASCtrl(FancoilHeatingCtrl, tpdxEnums.CtrlSetup.ThermLL, -0.25, 0.5)
               FancoilHeatingCtrl.AddControlArc(heatCoil).AddNode(490, 150)
               Dim heatingXRecovCtrl As tpd.Controller = m_tpdSystem.AddController()
               heatingXRecovCtrl.SetPosition(265, 50)
               ' The exchanger controller senses duct3, so it reads conditions after the heating
               ' coil, and it is set up as a temperature pass-through with zero arguments.
               heatingXRecovCtrl.AddControlArc(exchanger).AddNode(180, 60)
               Dim heatingExchangerSArc As tpd.SensorArc = heatingXRecovCtrl.AddSensorArc(duct3)
               heatingExchangerSArc.AddNode(510, 60)
               heatingXRecovCtrl.SensorArc1 = heatingExchangerSArc
               SetupASCtrl(heatingXRecovCtrl, tpdxEnums.CtrlSetup.TempPassThrough, 0, 0)
               ' Or keeps any flags already on the exchanger while adding the bypass flag. Only
               ' this UKBR path sets it.
               exchanger.Flags = exchanger.Flags Or tpd.tpdPlantFlowFlag.flpowExchBypass
               ' Add day types to controllers
               Dim pDayType As tpd.PlantDayType
               ' Day types are numbered from 1 to the count. Every controller gets every day type,
               ' and with a count of 0 the loop does not run.
               For dayType As Integer = 1 To plant.GetEnergyCentre().GetCalendar.GetDayTypeCount()
                   pDayType = plant.GetEnergyCentre().GetCalendar().GetDayType(dayType)
                   FancoilHeatingCtrl.AddDayType(pDayType)
                   FanCoilCoolingCtrl.AddDayType(pDayType)
                   CoolCoilOnOffCtrl.AddDayType(pDayType)
                   heatingXRecovCtrl.AddDayType(pDayType)
               Next
           Next
       End Sub

       ''' <summary>
       ''' Builds one tpd.System from the first member and then lets a component group replicate it
       ''' once per member. Members(0) needs at least one member, otherwise the indexer throws.
       ''' </summary>
       Public Sub ExportOther(plant As tpd.PlantRoom)
           ' Add a system
           Dim m_tpdSystem As tpd.System = plant.AddSystem()
           ' Here the system's own GUID is replaced, not a member's as in ExportUKBR.
           GUID = m_tpdSystem.GUID
           ' Create components
           m_tpdSystem.Name = TypeStr + " " + Name
           Dim mixedMode As sysMixedModeMember = CType(Members(0), sysMixedModeMember)
           ' All Mixed Mode systems must share the same extract and fresh air flow rate
           mixedMode.ExtractFan.FlowRate = mixedMode.FreshAirFan.FlowRate
           m_tpdSystem.Description = mixedMode.Description
           Dim heatCoil As tpd.HeatingCoil = CType(mixedMode.HeatingCoil.Export(m_tpdSystem, True), tpd.HeatingCoil)
           Dim coolCoil As tpd.CoolingCoil = CType(mixedMode.CoolingCoil.Export(m_tpdSystem, True), tpd.CoolingCoil)
           Dim exchanger As tpd.Exchanger = CType(mixedMode.Exchanger.Export(m_tpdSystem, True), tpd.Exchanger)
           Dim suppFan As tpd.Fan = CType(mixedMode.FreshAirFan.Export(m_tpdSystem, True), tpd.Fan)
           Dim extractFan As tpd.Fan = CType(mixedMode.ExtractFan.Export(m_tpdSystem, True), tpd.Fan)
           Dim termFan As tpd.Fan = CType(mixedMode.TerminalFan.Export(m_tpdSystem, True), tpd.Fan)
           Dim termZone As tpd.SystemZone = mixedMode.Zone.Export(m_tpdSystem, True, mixedMode.FreshAirFan, mixedMode.TerminalFan)
           Dim preHeatCoil As tpd.HeatingCoil = Nothing

           'Add junctions
           Dim juncEATSply As tpd.Junction = m_tpdSystem.AddJunction()
           Dim juncEXSply As tpd.Junction = m_tpdSystem.AddJunction()
           ' juncSUPEA is the supply junction after the supply fan, and juncSUPEX collects the
           ' zone return.
           Dim juncSUPEA As tpd.Junction = m_tpdSystem.AddJunction()
           Dim juncSUPEX As tpd.Junction = m_tpdSystem.AddJunction()
           ' Heating and cooling controls - to make fancoil behave like VAV system
           Dim FancoilHeatingCtrl As tpd.Controller = m_tpdSystem.AddController()
           Dim FanCoilCoolingCtrl As tpd.Controller = m_tpdSystem.AddController()
           Dim CoolCoilOnOffCtrl As tpd.Controller = m_tpdSystem.AddController()
           'Set junctions' and coils' positions
           juncEATSply.SetPosition(100, 110)
           juncEXSply.SetPosition(100, 190)
           juncSUPEA.SetPosition(360, 100)
           juncSUPEX.SetPosition(360, 200)
           heatCoil.SetPosition(480, 90)
           coolCoil.SetPosition(440, 90)
           exchanger.SetPosition(160, 100)
           suppFan.SetPosition(220, 100)
           extractFan.SetPosition(260, 190)
           termFan.SetPosition(520, 90)
           termZone.SetPosition(630, 70)
           ' Set position for controllers
           FancoilHeatingCtrl.SetPosition(580, 140)
           FanCoilCoolingCtrl.SetPosition(600, 170)
           CoolCoilOnOffCtrl.SetPosition(560, 240)
           ' Set directions for fans and dummies
           extractFan.SetDirection(tpd.tpdDirection.dirRight)
           juncEXSply.SetDirection(tpd.tpdDirection.dirRight)
           juncSUPEX.SetDirection(tpd.tpdDirection.dirRight)
           If mixedMode.PreHeatCoil.Enabled Then
               preHeatCoil = CType(mixedMode.PreHeatCoil.Export(m_tpdSystem, True), tpd.HeatingCoil)
               preHeatCoil.SetPosition(130, 100)
               ' Connect system components
               m_tpdSystem.AddDuct(juncEATSply, 1, preHeatCoil, 1)
               m_tpdSystem.AddDuct(preHeatCoil, 1, exchanger, 1)
           Else
               m_tpdSystem.AddDuct(juncEATSply, 1, exchanger, 1)
           End If
           m_tpdSystem.AddDuct(exchanger, 1, suppFan, 1)
           m_tpdSystem.AddDuct(suppFan, 1, juncSUPEA, 1)
           m_tpdSystem.AddDuct(juncSUPEA, 1, coolCoil, 1)
           m_tpdSystem.AddDuct(coolCoil, 1, heatCoil, 1)
           Dim duct3 As tpd.Duct = m_tpdSystem.AddDuct(heatCoil, 1, termFan, 1)
           m_tpdSystem.AddDuct(termFan, 1, termZone, 1)
           Dim duct4 As tpd.Duct = m_tpdSystem.AddDuct(termZone, 1, juncSUPEX, 1)
           ' This is the recirculation link from return to supply, matching the juncSUPEX to
           ' juncEATETO1 duct in ExportUKBR.
           m_tpdSystem.AddDuct(juncSUPEX, 1, juncSUPEA, 1)
           m_tpdSystem.AddDuct(juncSUPEX, 1, extractFan, 1)
           m_tpdSystem.AddDuct(extractFan, 1, exchanger, 2)
           m_tpdSystem.AddDuct(exchanger, 2, juncEXSply, 1)
           duct4.AddNode(730, 100)
           duct4.AddNode(730, 210)
           ' Connect junctions and controllers
           CoolCoilOnOffCtrl.AddControlArc(suppFan).AddNode(240, 250)
           CoolCoilOnOffCtrl.AddControlArc(extractFan).AddNode(300, 250)
           CoolCoilOnOffCtrl.AddControlArc(termFan).AddNode(540, 250)
           CoolCoilOnOffCtrl.AddChainArc(FancoilHeatingCtrl).AddNode(590, 260)
           CoolCoilOnOffCtrl.AddChainArc(FanCoilCoolingCtrl).AddNode(610, 260)
           CoolCoilOnOffCtrl.ControlType = tpd.tpdControlType.contOnOff
           FanCoilCoolingCtrl.SensorArc1 = FanCoilCoolingCtrl.AddSensorArcToComponent(termZone, 1)
           SetupASCtrl(FanCoilCoolingCtrl, tpdxEnums.CtrlSetup.ThermUL, 0, 0.5)
           FanCoilCoolingCtrl.AddControlArc(coolCoil).AddNode(450, 180)
           FancoilHeatingCtrl.SensorArc1 = FancoilHeatingCtrl.AddSensorArcToComponent(termZone, 1)
           SetupASCtrl(FancoilHeatingCtrl, tpdxEnums.CtrlSetup.ThermLL, 0, 0.5)
           FancoilHeatingCtrl.AddControlArc(heatCoil).AddNode(490, 150)
           Dim heatingXRecovCtrl As tpd.Controller = m_tpdSystem.AddController()
           heatingXRecovCtrl.SetPosition(265, 50)
           heatingXRecovCtrl.AddControlArc(exchanger).AddNode(180, 60)
           Dim heatingExchangerSArc As tpd.SensorArc = heatingXRecovCtrl.AddSensorArc(duct3)
           heatingExchangerSArc.AddNode(510, 60)
           heatingXRecovCtrl.SensorArc1 = heatingExchangerSArc
           SetupASCtrl(heatingXRecovCtrl, tpdxEnums.CtrlSetup.TempPassThrough, 0, 0)
           ' Add day types to controllers
           Dim pDayType As tpd.PlantDayType
           For dayType As Integer = 1 To plant.GetEnergyCentre().GetCalendar.GetDayTypeCount()
               pDayType = plant.GetEnergyCentre().GetCalendar().GetDayType(dayType)
               FancoilHeatingCtrl.AddDayType(pDayType)
               FanCoilCoolingCtrl.AddDayType(pDayType)
               CoolCoilOnOffCtrl.AddDayType(pDayType)
               heatingXRecovCtrl.AddDayType(pDayType)
           Next
           ' Add group
           termFan.DesignFlowType = tpd.tpdFlowRateType.flrFourier
           If mixedMode.TerminalFan.FanType = tpdxEnums.FanType.Sized Then
               termZone.FlowRate.SizeValue1 = mixedMode.TerminalFan.SizingDeltaT
               termZone.FlowRate.SizeValue2 = mixedMode.TerminalFan.SizingDeltaT
           End If
           ' VB bounds are inclusive, so comps(10) holds 11 slots (0 to 10). compNum counts the
           ' components and is used below as the stride between member copies in the group.
           Dim comps(10) As tpd.SystemComponent
           comps(0) = heatCoil
           comps(1) = coolCoil
           comps(2) = exchanger
           comps(3) = suppFan
           comps(4) = extractFan
           comps(5) = termFan
           comps(6) = termZone
           comps(7) = juncEATSply
           comps(8) = juncEXSply
           comps(9) = juncSUPEA
           comps(10) = juncSUPEX
           Dim compNum As Short = 11
           ' The pre-heat coil is appended last, so the indices of the other components stay the
           ' same whether or not it exists.
           If mixedMode.PreHeatCoil.Enabled Then
               ReDim Preserve comps(11)
               comps(11) = preHeatCoil
               compNum = 12
           End If
           ' All four controllers go into the group, so every copy has its own set.
           Dim conts(3) As tpd.Controller
           conts(0) = FancoilHeatingCtrl
           conts(1) = FanCoilCoolingCtrl
           conts(2) = CoolCoilOnOffCtrl
           conts(3) = heatingXRecovCtrl
           ' The group is multiplied by Members.Count, giving one copy of the template's
           ' components and controllers per member.
           Dim mixedModeSys As tpd.ComponentGroup = m_tpdSystem.AddGroup(comps, conts)
           mixedModeSys.SetMultiplicity(Members.Count)
           For Each Member As sysMixedModeMember In Members
               ' All Mixed Mode systems must share the same extract and fresh air flow rate
               Member.ExtractFan.FlowRate = Member.FreshAirFan.FlowRate
               ' GetComponent is indexed as memberIndex * compNum + slot + 1, which assumes the
               ' copies are laid out in blocks of compNum in comps order. For example, with
               ' compNum 11 and member index 2, the heating coil (slot 0) is 23 and the zone (slot
               ' 6) is 29. The exchanger, junctions and pre-heat coil are not exported per member,
               ' so they keep the template settings.
               Member.HeatingCoil.Export(mixedModeSys.GetComponent((Members.IndexOf(Member) * compNum) + 1), False)
               Member.CoolingCoil.Export(mixedModeSys.GetComponent((Members.IndexOf(Member) * compNum) + 2), False)
               Dim suppFanGrp As tpd.Fan = CType(Member.FreshAirFan.Export(mixedModeSys.GetComponent((Members.IndexOf(Member) * compNum) + 4), False), tpd.Fan)
               Dim extractFanGrp As tpd.Fan = CType(Member.ExtractFan.Export(mixedModeSys.GetComponent((Members.IndexOf(Member) * compNum) + 5), False), tpd.Fan)
               Member.TerminalFan.Export(mixedModeSys.GetComponent((Members.IndexOf(Member) * compNum) + 6), False)
               Member.Zone.Export(mixedModeSys.GetComponent((Members.IndexOf(Member) * compNum) + 7), False, Member.FreshAirFan, Member.TerminalFan)
               ' These are set after each member's fan export, so autosize is the final design
               ' flow type on every copy's supply and extract fan.
               suppFanGrp.DesignFlowType = tpd.tpdFlowRateType.flrAutosize
               extractFanGrp.DesignFlowType = tpd.tpdFlowRateType.flrAutosize
           Next
       End Sub

       ''' <summary>
       ''' Zones are mapped through the zones dictionary by old GUID, which throws if any zone is
       ''' missing. Assigning rtn.Zones creates blank members, which are then filled from the old
       ''' members.
       ''' </summary>
       Overrides Function Clone(model As Model, zones As Dictionary(Of String, Zone), grps As Dictionary(Of BaseGroup, BaseGroup), dcs As Dictionary(Of DesignCondition, DesignCondition)) As HVACSystem
           Dim rtn As New sysMixedMode(model)
           rtn.Description = Description
           rtn.Multiplicity = Multiplicity
           rtn.Name = Name
           rtn.GUID = GUID
           rtn.ExcludeFromExport = ExcludeFromExport
           Dim nzones As New Collections.ObjectModel.Collection(Of Zone)
           For Each Zone As Zone In Me.Zones
               nzones.Add(zones(Zone.GUID))
           Next
           rtn.Zones = nzones
           For Each newMember As sysMixedModeMember In rtn.Members
               ' The old member is found by the new zone's GUID, so this works only when the
               ' mapped zone carries the same GUID as the zone of the old member.
               Dim oldMember As sysMixedModeMember = CType(FindMemberByGUID(newMember.Zone.GUID), sysMixedModeMember)
               newMember.Description = oldMember.Description
               ' Unlike AddZone, these clones receive the design-condition and group maps, so the
               ' copies can refer to the mapped groups and conditions.
               newMember.ExtractFan = CType(oldMember.ExtractFan.Clone(newMember, dcs, grps), compFan)
               newMember.FreshAirFan = CType(oldMember.FreshAirFan.Clone(newMember, dcs, grps), compFan)
               newMember.TerminalFan = CType(oldMember.TerminalFan.Clone(newMember, dcs, grps), compFan)
               newMember.HeatingCoil = CType(oldMember.HeatingCoil.Clone(newMember, dcs, grps), compHeatCoil)
               newMember.CoolingCoil = CType(oldMember.CoolingCoil.Clone(newMember, dcs, grps), compCoolCoil)
               newMember.Exchanger = CType(oldMember.Exchanger.Clone(newMember, dcs, grps), compExchanger)
               newMember.PreHeatCoil = CType(oldMember.PreHeatCoil.Clone(newMember, dcs, grps), compPreHeat)
               oldMember.CopyAdditionalExtractOptionsToArgObject(newMember, grps, dcs)
               newMember.InitComponents()
               ' Set again after InitComponents so that each cloned zone points at the new system,
               ' not at this one.
               newMember.Zone.System = rtn
           Next
           ' A missing RegsObject is left as Nothing on the copy.
           If Not RegsObject Is Nothing Then
               rtn.RegsObject = RegsObject.Clone(model)
           End If
           Return rtn

       End Function

       ''' <summary>
       ''' Fills the shared store from the first member only, so with several members the store
       ''' reflects Members(0). The store is created on first use.
       ''' </summary>
       Public Overrides Sub UpdatePropertyTransferStore()
           If PropertyTransferStore Is Nothing Then
               PropertyTransferStore = New PropertyTransferStore
           End If
           Try
               Dim Member As sysMixedModeMember = CType(Members(0), sysMixedModeMember)
               PropertyTransferStore.SupplyFanSet = True
               PropertyTransferStore.SupplyFanSFP = Member.FreshAirFan.SFP
               PropertyTransferStore.SupplyFanHeatGain = Member.FreshAirFan.HeatGainFactor
               PropertyTransferStore.ExtractFanSet = True
               PropertyTransferStore.ExtractFanSFP = Member.ExtractFan.SFP
               PropertyTransferStore.ExtractFanHeatGain = Member.ExtractFan.HeatGainFactor
               PropertyTransferStore.ExchangerSet = True
               PropertyTransferStore.ExchangerSensEff = Member.Exchanger.SensibleEfficiency
               PropertyTransferStore.ExchangerLateEff = Member.Exchanger.LatentEfficiency
               PropertyTransferStore.TerminalFanSet = True
               ' Only one terminal-fan rate is recorded, chosen by fan type. For a Sized fan none
               ' of the three rates is written, only the type.
               If Member.TerminalFan.FanType = tpdxEnums.FanType.AirChangesPerHour Then
                   PropertyTransferStore.TerminalFanFlowRateACH = Member.TerminalFan.FlowRateACH
               ElseIf Member.TerminalFan.FanType = tpdxEnums.FanType.LitrePerSecPerMetreSq Then
                   PropertyTransferStore.TerminalFanFlowPerArea = Member.TerminalFan.FlowRatePerMetreSq
               ElseIf Member.TerminalFan.FanType <> tpdxEnums.FanType.Sized Then
                   PropertyTransferStore.TerminalFanFlowRate = Member.TerminalFan.FlowRate
               End If
               PropertyTransferStore.TerminalFanSFP = Member.TerminalFan.SFP
               PropertyTransferStore.TerminalFanHeatGain = Member.TerminalFan.HeatGainFactor
               PropertyTransferStore.TerminalFanFlowSizeType = Member.TerminalFan.FanType
               ' The UKBR amendment runs after every value has been copied, so it works on the
               ' completed store.
               If LCUKBR() Then
                   PropertyTransferStore.AmendForUKBR()
               End If
           Catch ex As Exception
               DBGMSG("Something went wrong")
               MyBase.UpdatePropertyTransferStore()
           End Try
       End Sub

       ''' <summary>
       ''' Writes each section of the store to every member, but only when that section's Set flag
       ''' is true.
       ''' </summary>
       Public Overrides Sub ApplyPropertyTransferStore()
           Try
               With PropertyTransferStore
                   If .SupplyFanSet Then
                       For Each Member As sysMixedModeMember In Members
                           Member.FreshAirFan.SFP = .SupplyFanSFP
                           Member.FreshAirFan.HeatGainFactor = .SupplyFanHeatGain
                       Next
                   End If
                   If .ExtractFanSet Then
                       For Each Member As sysMixedModeMember In Members
                           Member.ExtractFan.SFP = .ExtractFanSFP
                           Member.ExtractFan.HeatGainFactor = .ExtractFanHeatGain
                       Next
                   End If
                   If .ExchangerSet Then
                       For Each Member As sysMixedModeMember In Members
                           Member.Exchanger.SensibleEfficiency = .ExchangerSensEff
                           Member.Exchanger.LatentEfficiency = .ExchangerLateEff
                       Next
                   End If
                   If .TerminalFanSet Then
                       For Each Member As sysMixedModeMember In Members
                           Member.TerminalFan.SFP = .TerminalFanSFP
                           ' A zero rate in the store means "leave unchanged", so a member keeps
                           ' its own value for any rate not recorded by
                           ' UpdatePropertyTransferStore.
                           If .TerminalFanFlowRateACH <> 0 Then Member.TerminalFan.FlowRateACH = .TerminalFanFlowRateACH
                           If .TerminalFanFlowRate <> 0 Then Member.TerminalFan.FlowRate = .TerminalFanFlowRate
                           If .TerminalFanFlowPerArea <> 0 Then Member.TerminalFan.FlowRatePerMetreSq = .TerminalFanFlowPerArea
                           Member.TerminalFan.HeatGainFactor = .TerminalFanHeatGain
                           ' The fan type is applied after the rates, so the member ends up with
                           ' the type recorded by the store.
                           Member.TerminalFan.FanType = .TerminalFanFlowSizeType
                       Next
                   End If
               End With
           Catch ex As Exception
               DBGMSG("Something went wrong")
               MyBase.ApplyPropertyTransferStore()
           End Try
       End Sub

       Public Overrides Sub Serialise(ByVal node As XmlWrapper)
           MyBase.Serialise(node)
           ' Components are reinitialised only after a read, once the base class has restored the
           ' members. A write needs no extra step.
           If node.Type = XmlWrapper.WRType.Read Then
               InitComponents()
           End If
       End Sub

       Public Overrides Sub RetreieveResults(ByVal tpdSystem As tpd.System)

       End Sub

   End Class
