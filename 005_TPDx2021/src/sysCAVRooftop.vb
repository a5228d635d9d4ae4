' Models a constant-volume rooftop air system in which every zone has its own member record
' holding supply and extract fans, heating, cooling and pre-heat coils, an exchanger and an
' optimiser. The Zones setter and AddZone keep that member list matched to the zone list. Export
' builds the plant network in one of two ways. The UKBR path creates one TPD system per member.
' The other path creates a single system whose component group is repeated once per member and
' then overwritten with each member's own settings. Clone, the property-transfer pair and result
' retrieval all walk the same member list, using the first member as the template where one set of
' values is needed.
Imports CYDAFEN.CalcSheetAttributes
Imports CYDAFEN.OutputWriterAttributes
Imports TPDx2021.tpdxEnums
Imports System.ComponentModel
Imports TPDx2021.OurCategoryAttribute
Imports System.Collections.ObjectModel

Public Class sysCAVRooftop : Inherits HVACSystem

   Public Sub New(ByVal model As Model)
      MyBase.New(model)
   End Sub

#Region "Properties"

#Region "Public"

   <OurCategory("LBL_System")>
   <Browsable(False)>
   Public Overrides ReadOnly Property Type As SystemType
      Get
         Return SystemType.sysCAVRooftop
      End Get
   End Property

   <Browsable(False)>
   Public Overrides ReadOnly Property TypeStr As String
      Get
         ' Localised label that prefixes every exported system name, giving names such as "label -
         ' zone name" or "label - system name".
         Return RM.GetString("LBL_CAV")
      End Get
   End Property

   <OurCategory("LBL_System")>
   <Browsable(False)>
   Public Overrides Property Zones As Collection(Of Zone)
      Get
         Return ZonesField
      End Get
      Set(value As Collection(Of Zone))
         ' After the base setter stores the new collection, two passes reconcile Members with it:
         ' first drop stale members, then create missing ones.
         MyBase.Zones = value

         'Remove any SYSTEM MEMBERS not present in zones
         For i As Integer = Members.Count - 1 To 0 Step -1
            ' Walks backwards so that removing the member at index i does not shift any member
            ' still to be visited.
            Dim c As sysCAVRooftopMember = Members(i)
            ' A member whose zone is not in the new collection is discarded along with its
            ' component settings.
            If Not Zones.Contains(c.Zone) Then Members.Remove(c)
         Next

         'Add any SYSTEM MEMBERS not already present for zones
         For i As Integer = Zones.Count - 1 To 0 Step -1
            ' New members are appended in reverse zone order. For zones A, B, C and no existing
            ' members, Members ends up as C, B, A. This order later decides Members(0) and each
            ' member's group block in ExportOther.
            Dim z As Zone = Zones(i)
            ' Every zone is pointed back at this system, including zones that already had a
            ' member.
            z.System = Me
            'Search for an exiting member
            Dim bFound As Boolean = False
            For j As Integer = 0 To Members.Count - 1
               ' Reference comparison, so a member counts as existing only if it holds this exact
               ' Zone instance.
               If Members(j).Zone Is z Then
                  bFound = True
                  Exit For
               End If
            Next
            If Not bFound Then
               ' Members created here keep their default components. AddZone, by contrast, copies
               ' them from the first member.
               Dim m As New sysCAVRooftopMember(Me)
               m.Zone = z
               Members.Add(m)
            End If
         Next


      End Set
   End Property

#End Region

#End Region 'Properties

#Region "Methods"

#Region "Public"

   Public Overrides Sub AddZone(_zone As Zone)
      ' Adding a zone that is already present does nothing at all, not even the back-reference.
      If Not Zones.Contains(_zone) Then
         Zones.Add(_zone)
         _zone.System = Me

         'Search for an exiting member
         Dim bFound As Boolean = False
         For j As Integer = 0 To Members.Count - 1
            If Members(j).Zone Is _zone Then
               bFound = True
               Exit For
            End If
         Next
         If Not bFound Then
            Dim m As New sysCAVRooftopMember(Me)
            m.Zone = _zone
            ' When there are no members yet, the new member keeps its defaults. Otherwise
            ' Members.First serves as the template for its description and components.
            If Members.Count > 0 Then
               Dim m0 As sysCAVRooftopMember = Members.First
               m.Description = m0.Description
               m.ExtractFan = m0.ExtractFan.Clone(m, Nothing, Nothing)
               m.FreshAirFan = m0.FreshAirFan.Clone(m, Nothing, Nothing)
               m.HeatingCoil = m0.HeatingCoil.Clone(m, Nothing, Nothing)
               m.CoolingCoil = m0.CoolingCoil.Clone(m, Nothing, Nothing)
               m.Exchanger = m0.Exchanger.Clone(m, Nothing, Nothing)
               m.Optimiser = m0.Optimiser.Clone(m, Nothing, Nothing)
               m.PreHeatCoil = m0.PreHeatCoil.Clone(m, Nothing, Nothing)
               ' Clone is called without group dictionaries, so any group that is set is then
               ' assigned from the template itself. The new member shares the template's group
               ' objects rather than copies of them.
               If Not m0.ExtractFan.ElecGroup Is Nothing Then m.ExtractFan.ElecGroup = m0.ExtractFan.ElecGroup
               If Not m0.FreshAirFan.ElecGroup Is Nothing Then m.FreshAirFan.ElecGroup = m0.FreshAirFan.ElecGroup
               If Not m0.HeatingCoil.HeatingGroup Is Nothing Then m.HeatingCoil.HeatingGroup = m0.HeatingCoil.HeatingGroup
               If Not m0.CoolingCoil.CoolGroup Is Nothing Then m.CoolingCoil.CoolGroup = m0.CoolingCoil.CoolGroup
               If Not m0.PreHeatCoil.HeatingGroup Is Nothing Then m.PreHeatCoil.HeatingGroup = m0.PreHeatCoil.HeatingGroup
               ' Runs only after all seven components have been replaced, so it sees the cloned
               ' set.
               m.InitComponents()
               m.Zone.System = Me
            End If

            Members.Add(m)
         End If
      End If
   End Sub

#End Region

#Region "Internal"

   ''' <summary>
   ''' LCUKBR selects the layout: one system per member, or one grouped system for all members.
   ''' </summary>
   Public Overrides Sub Export(plant As TPD.PlantRoom)
      If LCUKBR() Then
         ExportUKBR(plant)
      Else
         ExportOther(plant)
      End If
   End Sub

   Public Sub ExportUKBR(ByVal plant As TPD.PlantRoom)
      ' Each member becomes its own TPD system. The system's GUID is stored on the member, not on
      ' this object.
      For Each m As sysCAVRooftopMember In Members

         'INITIALISES FAN FLOW RATES
         m.ExtractFan.FlowRate = m.FreshAirFan.FlowRate
         m.Optimiser.MaxFreshAir = m.FreshAirFan.FlowRate

         Dim SyS As TPD.System = plant.AddSystem()
         m.GUID = SyS.GUID
         SyS.Multiplicity = m.Multiplicity
         SyS.Name = Me.TypeStr + " - " + m.Zone.Name
         Dim j1 As TPD.Junction = SyS.AddJunction()
         Dim j2 As TPD.Junction = SyS.AddJunction()
         Dim Opt As TPD.Optimiser = m.Optimiser.Export(SyS, True)
         Dim j0 As TPD.Junction = SyS.AddJunction()
         Dim hc As TPD.HeatingCoil = m.HeatingCoil.Export(SyS, True)
         Dim cc As TPD.CoolingCoil = m.CoolingCoil.Export(SyS, True)
         Dim hx As TPD.Exchanger = m.Exchanger.Export(SyS, True)
         Dim df As TPD.Fan = m.FreshAirFan.Export(SyS, True)
         Dim ef As TPD.Fan = m.ExtractFan.Export(SyS, True)
         Dim sz As TPD.SystemZone = m.Zone.Export(SyS, True, Nothing, Nothing)

         ' ph stays Nothing unless pre-heat is enabled. In the off-coil limits below, a zone lower
         ' limit of 21 with a heating DeltaT of 10 caps the heating coil at 31. An upper limit of
         ' 24 with a cooling DeltaT of 8 floors the cooling coil at 16.
         Dim ph As TPD.HeatingCoil = Nothing

         'SET UP HEATING COIL MAXIMUM OFFCOIL TEMPERATURE
         hc.MaximumOffcoil.Value = m.Zone.LowerLimit + m.HeatingCoil.DeltaT
         'SET UP COOLING COIL MAXIMUM OFFCOIL TEMPERATURE
         cc.MinimumOffcoil.Value = m.Zone.UpperLimit - m.CoolingCoil.DeltaT

         ' Diagram coordinates only. The same layout is repeated in ExportOther.
         j1.SetPosition(100, 110)
         j2.SetPosition(100, 190)
         Opt.SetPosition(260, 100)
         j0.SetPosition(260, 200)
         hc.SetPosition(380, 100)
         cc.SetPosition(330, 100)
         hx.SetPosition(160, 100)
         df.SetPosition(450, 100)
         ef.SetPosition(400, 240)
         sz.SetPosition(630, 80)

         ' Four controllers are created: reheat on the heating coil, cooling on the cooling coil,
         ' ohC on the exchanger and mbC on the optimiser.
         Dim ReHC As TPD.Controller = SyS.AddController()
         ReHC.SetPosition(590, 170)
         Dim CWC As TPD.Controller = SyS.AddController()
         CWC.SetPosition(590, 210)
         Dim ohC As TPD.Controller = SyS.AddController()
         ohC.SetPosition(350, 40)
         Dim mbC As TPD.Controller = SyS.AddController()
         mbC.SetPosition(350, 70)

         ef.SetDirection(1)
         j2.SetDirection(1)
         j0.SetDirection(3)

         ' When enabled, pre-heat sits between inlet junction j1 and exchanger port 1. Otherwise
         ' j1 feeds the exchanger directly.
         If m.PreHeatCoil.Enabled Then
            ph = m.PreHeatCoil.Export(SyS, True)
            ph.SetPosition(130, 100)
            SyS.AddDuct(j1, 1, ph, 1)
            SyS.AddDuct(ph, 1, hx, 1)
         Else
            SyS.AddDuct(j1, 1, hx, 1)
         End If

         ' Supply path runs exchanger, optimiser, cooling coil, heating coil, supply fan, zone.
         ' Return runs from the zone through the extract fan to j0. j0 feeds both exchanger port 2
         ' and optimiser port 2, and exchanger port 2 exits at j2.
         SyS.AddDuct(hx, 1, Opt, 1)
         SyS.AddDuct(Opt, 1, cc, 1)
         SyS.AddDuct(cc, 1, hc, 1)
         ' d1 is kept because both the exchanger and mixing box controllers sense on this duct,
         ' downstream of the heating coil.
         Dim d1 As TPD.Duct = SyS.AddDuct(hc, 1, df, 1)
         SyS.AddDuct(df, 1, sz, 1)
         ' d2 and d3 are kept only so that routing nodes can be added to them.
         Dim d2 As TPD.Duct = SyS.AddDuct(sz, 1, ef, 1)
         Dim d3 As TPD.Duct = SyS.AddDuct(ef, 1, j0, 1)
         d3.AddNode(270, 250)
         SyS.AddDuct(j0, 1, hx, 2)
         SyS.AddDuct(j0, 1, Opt, 2)
         SyS.AddDuct(hx, 2, j2, 1)

         d2.AddNode(730, 110)
         d2.AddNode(730, 260)

         ohC.AddControlArc(hx).AddNode(180, 50)
         CWC.AddControlArc(cc).AddNode(340, 220)
         ReHC.AddControlArc(hc).AddNode(390, 180)
         mbC.AddControlArc(Opt).AddNode(290, 80)
         Dim saCW As TPD.SensorArc = CWC.AddSensorArcToComponent(sz, 1)            'TAIR IN RELATION TO FIXED COOLING SET POINT
         saCW.AddNode(645, 220)
         CWC.SensorArc1 = saCW
         ' The UKBR path passes 0.25 here and -0.25 for reheat, where ExportOther passes 0.0 for
         ' both.
         SetupASCtrl(CWC, CtrlSetup.ThermUL, 0.25, 0.5)
         Dim saReH As TPD.SensorArc = ReHC.AddSensorArcToComponent(sz, 1)          'TAIR IN RELATION TO FIXED HEATING SET POINT
         saReH.AddNode(645, 180)
         ReHC.SensorArc1 = saReH
         SetupASCtrl(ReHC, CtrlSetup.ThermLL, -0.25, 0.5)
         Dim saOh As TPD.SensorArc = ohC.AddSensorArc(d1)
         saOh.AddNode(425, 50)
         ohC.SensorArc1 = saOh
         SetupASCtrl(ohC, CtrlSetup.TempPassThrough, 0.0, 0.0)
         ' The bitwise Or sets this bit while keeping any flags the exchanger export already set.
         hx.Flags = hx.Flags Or 1                                                    'MEMBER ZERO ASSUMES NO MIXING
         Dim saMb As TPD.SensorArc = mbC.AddSensorArc(d1)
         saMb.AddNode(425, 80)
         mbC.SensorArc1 = saMb
         ' An optimiser-type mixing box gets a pass-through controller with a localised name.
         ' Every other behaviour gets AlwaysReturnOne.
         If m.Optimiser.Behaviour = MixingBoxType.Optimiser Then
            SetupASCtrl(mbC, CtrlSetup.TempPassThrough, 0.0, 0.0)
            mbC.Name = RM.GetString("LBL_PassThroughOp")
         Else
            SetupASCtrl(mbC, CtrlSetup.AlwaysReturnOne, 0.0, 0.0)
         End If

         ' Calendar day types are indexed from 1. Every day type is attached to all four
         ' controllers.
         For I As Integer = 1 To plant.GetEnergyCentre().GetCalendar().GetDayTypeCount()
            Dim d As TPD.PlantDayType = plant.GetEnergyCentre().GetCalendar().GetDayType(I)
            ReHC.AddDayType(d)
            CWC.AddDayType(d)
            ohC.AddDayType(d)
            mbC.AddDayType(d)
         Next
      Next
   End Sub

   Public Sub ExportOther(plant As TPD.PlantRoom)

      ' Only one system is created here. Its GUID is stored on this object, and RetreieveResults
      ' checks against it. Members(0) below is the template, so this path needs at least one
      ' member.
      Dim sys As TPD.System = plant.AddSystem()
      Me.GUID = sys.GUID
      sys.Name = Me.TypeStr + " - " + Me.Name
      'RECORDS CORRESPOND TO GROUP MEMBERS, EACH MEMBER BEING IDENTICAL 
      'AND REPRESENTING ONE OF N GROUPED SYSTEMS
      Dim m As sysCAVRooftopMember = Members(0)
      Dim j1 As TPD.Junction = sys.AddJunction()
      Dim j2 As TPD.Junction = sys.AddJunction()
      ' Only the optimiser and exchanger are exported from the template. The coils, fans and zone
      ' are left blank because the member loop fills each group copy.
      Dim Opt As TPD.Optimiser = m.Optimiser.Export(sys, True)
      Dim j0 As TPD.Junction = sys.AddJunction()
      Dim hc As TPD.HeatingCoil = sys.AddHeatingCoil()
      Dim cc As TPD.CoolingCoil = sys.AddCoolingCoil()
      Dim hx As TPD.Exchanger = m.Exchanger.Export(sys, True)
      Dim df As TPD.Fan = sys.AddFan()
      Dim ef As TPD.Fan = sys.AddFan()
      Dim sz As TPD.SystemZone = sys.AddSystemZone()

      Dim ph As TPD.HeatingCoil = Nothing

      Dim ReHC As TPD.Controller = sys.AddController()
      Dim CWC As TPD.Controller = sys.AddController()
      Dim ohC As TPD.Controller = sys.AddController()

      j1.SetPosition(100, 110)
      j2.SetPosition(100, 190)
      Opt.SetPosition(260, 100)
      j0.SetPosition(260, 200)
      hc.SetPosition(380, 100)
      cc.SetPosition(330, 100)
      hx.SetPosition(160, 100)
      df.SetPosition(450, 100)
      ef.SetPosition(400, 240)
      sz.SetPosition(630, 80)

      ReHC.SetPosition(590, 170)
      CWC.SetPosition(590, 210)
      ohC.SetPosition(350, 40)

      ef.SetDirection(1)
      j2.SetDirection(1)
      j0.SetDirection(3)

      ' Pre-heat wiring matches ExportUKBR. Whether it is present depends on the first member
      ' alone.
      If m.PreHeatCoil.Enabled Then
         ph = m.PreHeatCoil.Export(sys, True)
         ph.SetPosition(130, 100)
         sys.AddDuct(j1, 1, ph, 1)
         sys.AddDuct(ph, 1, hx, 1)
      Else
         sys.AddDuct(j1, 1, hx, 1)
      End If

      ' Duct topology is identical to ExportUKBR, so both layouts describe the same air path.
      sys.AddDuct(hx, 1, Opt, 1)
      sys.AddDuct(Opt, 1, cc, 1)
      sys.AddDuct(cc, 1, hc, 1)
      Dim d1 As TPD.Duct = sys.AddDuct(hc, 1, df, 1)
      sys.AddDuct(df, 1, sz, 1)
      Dim d2 As TPD.Duct = sys.AddDuct(sz, 1, ef, 1)
      Dim d3 As TPD.Duct = sys.AddDuct(ef, 1, j0, 1)
      d3.AddNode(270, 250)
      sys.AddDuct(j0, 1, hx, 2)
      sys.AddDuct(j0, 1, Opt, 2)
      sys.AddDuct(hx, 2, j2, 1)

      d2.AddNode(730, 110)
      d2.AddNode(730, 260)

      ohC.AddControlArc(hx).AddNode(180, 50)
      CWC.AddControlArc(cc).AddNode(340, 220)
      ReHC.AddControlArc(hc).AddNode(390, 180)
      Dim saCW As TPD.SensorArc = CWC.AddSensorArcToComponent(sz, 1)     'TAIR IN RELATION TO FIXED SET POINT
      saCW.AddNode(645, 220)
      CWC.SensorArc1 = saCW
      SetupASCtrl(CWC, CtrlSetup.ThermUL, 0.0, 0.5)
      Dim saReH As TPD.SensorArc = ReHC.AddSensorArcToComponent(sz, 1)   'TAIR IN RELATION TO FIXED SET POINT
      saReH.AddNode(645, 180)
      ReHC.SensorArc1 = saReH
      SetupASCtrl(ReHC, CtrlSetup.ThermLL, 0.0, 0.5)
      Dim saOh As TPD.SensorArc = ohC.AddSensorArc(d1)
      saOh.AddNode(425, 50)
      ohC.SensorArc1 = saOh
      SetupASCtrl(ohC, CtrlSetup.TempPassThrough, 0.0, 0.0)
      hx.Flags = hx.Flags Or 2                                           'MEMBERS ZERO AND GREATER ASSUME MIXING UNLESS FLAGS IS SET
      ' The mixing box controller is created last here, unlike in ExportUKBR, but it is still
      ' listed fourth in lstControl.
      Dim MbC As TPD.Controller = sys.AddController()
      MbC.SetPosition(350, 70)
      MbC.AddControlArc(Opt).AddNode(290, 80)
      Dim saMb As TPD.SensorArc = MbC.AddSensorArc(d1)
      saMb.AddNode(425, 80)
      MbC.SensorArc1 = saMb
      If m.Optimiser.Behaviour = MixingBoxType.Optimiser Then
         SetupASCtrl(MbC, CtrlSetup.TempPassThrough, 0.0, 0.0)
         MbC.Name = RM.GetString("LBL_PassThroughOp")
      Else
         SetupASCtrl(MbC, CtrlSetup.AlwaysReturnOne, 0.0, 0.0)
      End If

      For I As Integer = 1 To plant.GetEnergyCentre().GetCalendar().GetDayTypeCount()
         Dim d As TPD.PlantDayType = plant.GetEnergyCentre().GetCalendar().GetDayType(I)
         ReHC.AddDayType(d)
         CWC.AddDayType(d)
         ohC.AddDayType(d)
         MbC.AddDayType(d)
      Next

      ' This only sets the template. The member loop below sets MinFreshAirType and
      ' DesignFlowType on each member's copy according to that member's own flow types.
      If m.Optimiser.FlowType = FanType.Sized Then
         Opt.MinFreshAirType = 3
      End If

      If m.FreshAirFan.FanType = FanType.Sized Then
         ' Zone sizing values are written only on the template zone. Each member's zone export
         ' below receives that member's optimiser and supply fan instead.
         sz.FlowRate.SizeValue1 = m.HeatingCoil.DeltaT
         sz.FlowRate.SizeValue2 = m.CoolingCoil.DeltaT
         df.DesignFlowType = 2
         ef.DesignFlowType = 2
         Opt.DesignFlowType = 2
      End If


      ' Array order fixes the per-member offsets used below. Offsets 4, 5, 6, 8, 9 and 10 are the
      ' array positions of Opt, hc, cc, df, ef and sz plus one.
      Dim lstSysComp(9) As TPD.SystemComponent
      lstSysComp(0) = j1
      lstSysComp(1) = j2
      lstSysComp(2) = j0
      lstSysComp(3) = Opt
      lstSysComp(4) = hc
      lstSysComp(5) = cc
      lstSysComp(6) = hx
      lstSysComp(7) = df
      lstSysComp(8) = ef
      lstSysComp(9) = sz
      Dim CompPerMember As Int16 = 10
      If m.PreHeatCoil.Enabled Then
         ' ReDim Preserve keeps the first ten entries, and ph goes last so the other offsets stay
         ' valid. With pre-heat, the member at index 2 finds its optimiser at 2 * 11 + 4 = 26.
         ReDim Preserve lstSysComp(10)
         lstSysComp(10) = ph
         CompPerMember = 11
      End If

      Dim lstControl(3) As TPD.Controller
      lstControl(0) = ReHC
      lstControl(1) = CWC
      lstControl(2) = ohC
      lstControl(3) = MbC

      ' The group repeats these components and controllers once per member, so the system has
      ' Members.Count copies.
      Dim grp As TPD.ComponentGroup = sys.AddGroup(lstSysComp, lstControl)
      grp.SetMultiplicity(Members.Count)
      For Each mGrp As sysCAVRooftopMember In Members
         'INITIALISES FAN FLOW RATES
         mGrp.ExtractFan.FlowRate = mGrp.FreshAirFan.FlowRate
         ' Same flow initialisation as ExportUKBR, applied to each member before its copy is
         ' exported.
         mGrp.Optimiser.MaxFreshAir = mGrp.FreshAirFan.FlowRate

         ' Members.IndexOf locates this member's block of CompPerMember components. The member's
         ' position in the list therefore decides which copy it configures.
         Dim opto As TPD.Optimiser = mGrp.Optimiser.Export(grp.GetComponent(Members.IndexOf(mGrp) * CompPerMember + 4), False)
         Dim hco As TPD.HeatingCoil = mGrp.HeatingCoil.Export(grp.GetComponent(Members.IndexOf(mGrp) * CompPerMember + 5), False)
         Dim cco As TPD.CoolingCoil = mGrp.CoolingCoil.Export(grp.GetComponent(Members.IndexOf(mGrp) * CompPerMember + 6), False)
         Dim dfo As TPD.Fan = mGrp.FreshAirFan.Export(grp.GetComponent(Members.IndexOf(mGrp) * CompPerMember + 8), False)
         Dim efo As TPD.Fan = mGrp.ExtractFan.Export(grp.GetComponent(Members.IndexOf(mGrp) * CompPerMember + 9), False)

         'SET UP HEATING COIL MAXIMUM OFFCOIL TEMPERATURE
         hco.MaximumOffcoil.Value = mGrp.Zone.LowerLimit + mGrp.HeatingCoil.DeltaT
         'SET UP COOLING COIL MAXIMUM OFFCOIL TEMPERATURE
         cco.MinimumOffcoil.Value = mGrp.Zone.UpperLimit - mGrp.CoolingCoil.DeltaT


         ' The zone export is given this member's optimiser and supply fan, which the template
         ' zone never receives.
         Dim szo As TPD.SystemZone = mGrp.Zone.Export(grp.GetComponent(Members.IndexOf(mGrp) * CompPerMember + 10), False, mGrp.Optimiser, mGrp.FreshAirFan)

         ' Repeats the template's flow-type settings on this member's copy, based on this member's
         ' own settings.
         If mGrp.Optimiser.FlowType = FanType.Sized Then
            opto.MinFreshAirType = 3
         End If
         If mGrp.FreshAirFan.FanType = FanType.Sized Then
            dfo.DesignFlowType = 2
            efo.DesignFlowType = 2
            opto.DesignFlowType = 2
         End If
      Next
      ' Description and multiplicity are set on the system only after grouping. Group multiplicity
      ' stays at the member count.
      sys.Description = Me.Description
      sys.Multiplicity = Me.Multiplicity
   End Sub

   Public Overrides Function Clone(ByVal model As Model, zonesByGuid As Dictionary(Of String, Zone), grps As Dictionary(Of BaseGroup, BaseGroup), dcs As Dictionary(Of DesignCondition, DesignCondition)) As HVACSystem
      ' The copy keeps the same GUID and exclusion flag, so it matches the original in GUID-based
      ' lookups.
      Dim cpy As New sysCAVRooftop(model)
      cpy.Description = Description
      cpy.Multiplicity = Multiplicity
      cpy.Name = Name
      cpy.GUID = GUID
      cpy.ExcludeFromExport = ExcludeFromExport

      Dim col As New Collection(Of Zone)
      For Each z As Zone In Zones
         ' Each zone is swapped for its counterpart in the target model. A zone whose GUID is
         ' absent from zonesByGuid makes the dictionary lookup throw.
         col.Add(zonesByGuid(z.GUID))
      Next
      ' Assigning Zones runs the setter, which creates one default member per zone. The loop below
      ' then overwrites those members.
      cpy.Zones = col

      'GET STANDARD DATA
      For Each cm As sysCAVRooftopMember In cpy.Members
         ' The source member is found with the copy member's zone GUID, which equals the original
         ' zone's GUID only when zonesByGuid preserves GUIDs.
         Dim m As sysCAVRooftopMember = FindMemberByGUID(cm.Zone.GUID)
         cm.Description = m.Description

         ' Components are cloned with the group and design-condition dictionaries, so references
         ' are remapped into the target model.
         cm.ExtractFan = m.ExtractFan.Clone(cm, dcs, grps)
         cm.FreshAirFan = m.FreshAirFan.Clone(cm, dcs, grps)
         cm.HeatingCoil = m.HeatingCoil.Clone(cm, dcs, grps)
         cm.CoolingCoil = m.CoolingCoil.Clone(cm, dcs, grps)
         cm.Exchanger = m.Exchanger.Clone(cm, dcs, grps)
         cm.Optimiser = m.Optimiser.Clone(cm, dcs, grps)
         cm.PreHeatCoil = m.PreHeatCoil.Clone(cm, dcs, grps)
         m.CopyAdditionalExtractOptionsToArgObject(cm, grps, dcs)
         ' Runs after every component and extract option has been copied onto the new member.
         cm.InitComponents()
         cm.Zone.System = cpy
      Next

      ' Regulation settings are cloned only when present. Otherwise the copy keeps its constructor
      ' default.
      If Me.RegsObject IsNot Nothing Then
         cpy.RegsObject = Me.RegsObject.Clone(model)
      End If

      Return cpy
   End Function

#Region "Updating Property Transfer"

   Public Overrides Sub UpdatePropertyTransferStore()
      ' The store is created on first use and reused afterwards.
      If (Me.PropertyTransferStore Is Nothing) Then
         Me.PropertyTransferStore = New PropertyTransferStore
      End If

      Try
         ' Values are read from the first member only. If Members is empty, or any read fails, the
         ' Catch falls back to the base implementation.
         Dim m As sysCAVRooftopMember = Members(0)

         'FAN PROPERTIES 
         Me.PropertyTransferStore.SupplyFanSet = True
         Me.PropertyTransferStore.SupplyFanSFP = m.FreshAirFan.SFP
         Me.PropertyTransferStore.SupplyFanHeatGain = m.FreshAirFan.HeatGainFactor

         Me.PropertyTransferStore.ExtractFanSet = True
         Me.PropertyTransferStore.ExtractFanSFP = m.ExtractFan.SFP
         Me.PropertyTransferStore.ExtractFanHeatGain = m.ExtractFan.HeatGainFactor

         'EXCHANGER PROPERTIES 
         Me.PropertyTransferStore.ExchangerSet = True
         Me.PropertyTransferStore.ExchangerSensEff = m.Exchanger.SensibleEfficiency
         Me.PropertyTransferStore.ExchangerLateEff = m.Exchanger.LatentEfficiency

         ' The UKBR amendment runs after all three groups of values have been written.
         If LCUKBR() Then Me.PropertyTransferStore.AmendForUKBR()

      Catch
         DBGMSG("Something went wrong")
         MyBase.UpdatePropertyTransferStore()
      End Try
   End Sub

   Public Overrides Sub ApplyPropertyTransferStore()
      Try
         With Me.PropertyTransferStore
            ' Each group is applied only if its Set flag is true, and then to every member alike.
            ' If the store is Nothing, the first access throws and the base method runs instead.
            If .SupplyFanSet Then
               For Each othermember As sysCAVRooftopMember In Members
                  othermember.FreshAirFan.SFP = .SupplyFanSFP
                  othermember.FreshAirFan.HeatGainFactor = .SupplyFanHeatGain
               Next
            End If

            If .ExtractFanSet Then
               For Each othermember As sysCAVRooftopMember In Members
                  othermember.ExtractFan.SFP = .ExtractFanSFP
                  othermember.ExtractFan.HeatGainFactor = .ExtractFanHeatGain
               Next
            End If

            If .ExchangerSet Then
               For Each othermember As sysCAVRooftopMember In Members
                  othermember.Exchanger.SensibleEfficiency = .ExchangerSensEff
                  othermember.Exchanger.LatentEfficiency = .ExchangerLateEff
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

      ' On read, components are initialised again after the base deserialisation. Writing adds
      ' nothing beyond the base.
      If node.Type = XmlWrapper.WRType.Read Then
         InitComponents()
      End If
   End Sub

#End Region
#End Region

#Region "IMPORT RESULTS"
   Public Overrides Sub RetreieveResults(ByVal tpdSystem As TPD.System)
      ' Accepts only the system whose GUID equals this object's GUID. Each member then reads its
      ' heating results from the component carrying its heating coil's GUID.
      If tpdSystem.GUID = Me.GUID Then
         For Each m As sysCAVRooftopMember In Members
            m.RetreieveHeatingDemandResults(tpdSystem.GetComponentByGUID(m.HeatingCoil.GUID))
         Next m
      Else
         Throw New Exception("Retreiving Results for the incorrect air side system!")
      End If
   End Sub
#End Region

#End Region 'Methods

End Class
