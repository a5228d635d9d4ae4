' Models a chilled ceiling / active chilled beam air system in which each served zone has its own
' sysChilledCeilingChilledBeamMember holding that zone's fans, coils, exchanger and pre-heat coil.
' Zone assignment through the Zones setter or AddZone keeps the Members collection in step with
' the zone list and points each zone back at this system. Export then builds one TPD.System per
' member in the given plant room: it adds components and controllers, wires them with ducts and
' control arcs, and copies the calendar's day types onto every controller. Clone, the property
' transfer store methods, Serialise and RetreieveResults each work per member.
Imports System.ComponentModel
Imports System.Xml.Serialization


Public Class sysChilledCeilingChilledBeam
    Inherits TPDx2021.HVACSystem


    Public Sub New(Byval model As Model)
        MyBase.New(model)
    End Sub

    ''' <summary>
    ''' Fixed system type, hidden from the property grid, so callers can identify this system
    ''' without a type test.
    ''' </summary>
    <OurCategory("LBL_System"), Browsable(False)> Public Overrides ReadOnly Property Type() As tpdxEnums.SystemType
        Get
            Return tpdxEnums.SystemType.sysChilledCeilingChilledBeam
        End Get
    End Property

    <Browsable(False)> Public Overrides ReadOnly Property TypeStr() As String
        Get
            ' The localised label is also the prefix of every exported TPD system name.
            TypeStr = RM.GetString("LBL_ActiveChilledBeam")
        End Get
    End Property

    <OurCategory("LBL_System"), Browsable(False)> Public Overrides Property Zones() As System.Collections.ObjectModel.Collection(Of TPDx2021.Zone)
        Get
            Return ZonesField
        End Get
        Set(ByVal Value As System.Collections.ObjectModel.Collection(Of Zone))
            Dim z As Zone
            ' The base setter stores the new list first, so the loops below read Zones, which
            ' returns ZonesField, against the new zones.
            MyBase.Zones = Value
            'Delete any Members that are no longer required
            For i As Integer = Members.Count - 1 To 0 Step -1
                ' The cast assumes every member is a sysChilledCeilingChilledBeamMember; any other
                ' member type would throw here.
                Dim hvm As sysChilledCeilingChilledBeamMember = CType(Members(i), sysChilledCeilingChilledBeamMember)
                If Zones.Contains(hvm.Zone) = False Then
                    Members.Remove(hvm)
                End If
            Next i
            'Add any new zones
            For i As Integer = Zones.Count - 1 To 0 Step -1
                z = Zones(i)
                z.System = Me
                Dim Found As Boolean = False
                For j As Integer = 0 To Members.Count - 1
                    If Members(j).Zone Is z Then
                        Found = True
                        Exit For
                    End If
                Next
                If Not Found Then
                    Dim hvm As New sysChilledCeilingChilledBeamMember(Me)
                    hvm.Zone = z
                    Members.Add(hvm)
                End If
            Next i
        End Set
    End Property

    ''' <summary>
    ''' A zone already in Zones is ignored completely, so calling this twice with the same zone adds
    ''' no duplicate member.
    ''' </summary>
    Public Overrides Sub AddZone(ByVal _zone As Zone)
        If Not Zones.Contains(_zone) Then
            Zones.Add(_zone)
            _zone.System = Me
            ' if this zone not already in Members collection, add it
            Dim Found As Boolean = False
            For i As Integer = 0 To Members.Count - 1
                If Members(i).Zone Is _zone Then
                    Found = True
                    Exit For
                End If
            Next i
            If Not Found Then
                Dim hvm As New sysChilledCeilingChilledBeamMember(Me)
                hvm.Zone = _zone
                ' With at least one existing member, the new member inherits the first member's
                ' description and copies of its components, so zones added later start with the
                ' same settings. With no members it keeps the defaults from its constructor.
                If Members.Count > 0 Then
                    Dim ExistHVM As sysChilledCeilingChilledBeamMember = CType(Members.First, sysChilledCeilingChilledBeamMember)
                    hvm.Description = ExistHVM.Description
                    hvm.ExtractFan = CType(ExistHVM.ExtractFan.Clone(hvm, Nothing, Nothing), compFan)
                    hvm.FreshAirFan = CType(ExistHVM.FreshAirFan.Clone(hvm, Nothing, Nothing), compFan)
                    hvm.HeatingCoil = CType(ExistHVM.HeatingCoil.Clone(hvm, Nothing, Nothing), compHeatCoil)
                    hvm.CoolingCoil = CType(ExistHVM.CoolingCoil.Clone(hvm, Nothing, Nothing), compCoolCoil)
                    hvm.Exchanger = CType(ExistHVM.Exchanger.Clone(hvm, Nothing, Nothing), compExchanger)
                    hvm.PreHeatCoil = CType(ExistHVM.PreHeatCoil.Clone(hvm, Nothing, Nothing), compPreHeat)
                    ' Fan groups
                    If ExistHVM.ExtractFan.ElecGroup IsNot Nothing Then
                        hvm.ExtractFan.ElecGroup = ExistHVM.ExtractFan.ElecGroup
                    End If
                    If ExistHVM.FreshAirFan.ElecGroup IsNot Nothing Then
                        hvm.FreshAirFan.ElecGroup = ExistHVM.FreshAirFan.ElecGroup
                    End If
                    ' Heating coil groups
                    If ExistHVM.HeatingCoil.HeatingGroup IsNot Nothing Then
                        hvm.HeatingCoil.HeatingGroup = ExistHVM.HeatingCoil.HeatingGroup
                    End If
                    'cooling coil groups
                    If ExistHVM.CoolingCoil.CoolGroup IsNot Nothing Then
                        hvm.CoolingCoil.CoolGroup = ExistHVM.CoolingCoil.CoolGroup
                    End If

                    If ExistHVM.PreHeatCoil.HeatingGroup IsNot Nothing Then
                        hvm.PreHeatCoil.HeatingGroup = ExistHVM.PreHeatCoil.HeatingGroup
                    End If

                    ' Runs after all components and groups are assigned, so initialisation sees
                    ' the final component set.
                    hvm.InitComponents()
                    hvm.Zone.System = Me
                End If
                Members.Add(hvm)
            End If
        End If
    End Sub

    Public Overrides Sub Export(ByVal plant As TPD.PlantRoom)
        ' Each member becomes a separate TPD system in the plant. Two zones therefore give two
        ' systems, each holding its own full set of components and controllers.
        For Each hvm1 As sysChilledCeilingChilledBeamMember In Members
            '== Ensure that the flow rate is set ==
            hvm1.ExtractFan.FlowRate = hvm1.FreshAirFan.FlowRate

            '=========================================
            Dim sys As TPD.System = plant.AddSystem
            ' Storing the TPD GUID on the member is what lets results be matched to this system
            ' later. RetreieveResults compares the system's own GUID and looks components up by
            ' GUID.
            hvm1.GUID = sys.GUID
            sys.Multiplicity = hvm1.Multiplicity
            ' The system name is used only when there is exactly one member and tpdxMisc.LCUKBR()
            ' is False. In every other case each system is named after its zone, which keeps names
            ' distinct across members.
            If Members.Count = 1 AndAlso tpdxMisc.LCUKBR() = False Then
                sys.Name = TypeStr & " - " & Name
            Else
                sys.Name = TypeStr & " - " & hvm1.Zone.Name
            End If

            Dim j1 As TPD.Junction = sys.AddJunction
            Dim j2 As TPD.Junction = sys.AddJunction
            Dim j3 As TPD.Junction = sys.AddJunction
            Dim j4 As TPD.Junction = sys.AddJunction
            Dim hc As TPD.HeatingCoil = CType(hvm1.HeatingCoil.Export(sys, True), TPD.HeatingCoil)
            Dim cc As TPD.CoolingCoil = CType(hvm1.CoolingCoil.Export(sys, True), TPD.CoolingCoil)
            Dim ex As TPD.Exchanger = CType(hvm1.Exchanger.Export(sys, True), TPD.Exchanger)
            Dim faf As TPD.Fan = CType(hvm1.FreshAirFan.Export(sys, True), TPD.Fan)
            Dim eaf As TPD.Fan = CType(hvm1.ExtractFan.Export(sys, True), TPD.Fan)
            Dim fan As TPD.Fan = sys.AddFan
            ' The exported zone is the supply end of the air chain and is also the sensing point
            ' for the heating and cooling controllers.
            Dim sz As TPD.SystemZone = hvm1.Zone.Export(sys, True, Nothing, Nothing)

            ' Set component positions 
            j1.SetPosition(100, 110)
            j2.SetPosition(100, 190)
            j3.SetPosition(360, 100)
            j4.SetPosition(360, 200)
            hc.SetPosition(480, 90)
            cc.SetPosition(440, 90)
            ex.SetPosition(160, 100)
            faf.SetPosition(240, 100)
            eaf.SetPosition(240, 190)
            fan.SetPosition(520, 90)
            sz.SetPosition(630, 70)

            ' Left-pointing parts lie on the return and exhaust path drawn below the supply path.
            eaf.SetDirection(TPD.tpdDirection.DIRECTION_LEFT)
            j2.SetDirection(TPD.tpdDirection.DIRECTION_LEFT)
            j4.SetDirection(TPD.tpdDirection.DIRECTION_LEFT)

            ' Six controllers in all. hcont and ccont drive the heating and cooling coils, hw is
            ' chained to ccont, and ftstat drives the exchanger and feeds hw, fstat and econt
            ' through its ports.
            Dim hcont As TPD.Controller = sys.AddController
            Dim ccont As TPD.Controller = sys.AddController
            Dim econt As TPD.Controller = sys.AddController
            Dim fstat As TPD.Controller = sys.AddController
            Dim ftstat As TPD.Controller = sys.AddController
            Dim hw As TPD.Controller = sys.AddController

            hcont.SetPosition(590, 130)
            ccont.SetPosition(560, 150)
            econt.SetPosition(150, 280)
            fstat.SetPosition(380, 280)
            ftstat.SetPosition(265, 250)
            hw.SetPosition(400, 160)


            ' dly is set in every branch below and is the duct fstat later senses. Where it sits
            ' depends on the branch: after the pre-heat coil, between the pre-heat coil and the
            ' exchanger, or after the exchanger.
            Dim ph As TPD.HeatingCoil = Nothing
            Dim dly As TPD.Duct
            ' When tpdxMisc.LCUKBR() is True, a new pre-heat coil is always added after the
            ' exchanger, whatever PreHeatCoil.Enabled says. Its setpoint of 16.49 is the same
            ' value passed to fstat below.
            If tpdxMisc.LCUKBR() = True Then
                ' Add in a single pre-heat coil, positioned on the inlet side of the lsat part 
                ph = sys.AddHeatingCoil
                ph.SetPosition(210, 100)
                ph.Setpoint.Value = 16.49
                ' These three checks run in order, so if more than one group is set, the last one
                ' applied wins: HeatingGroup over FuelGroup over ElecGroup.
                If hvm1.HeatingCoil.ElecGroup IsNot Nothing Then
                    With hvm1.HeatingCoil.ElecGroup
                        ph.SetHeatingGroup(.TPDObject)
                    End With
                End If
                If hvm1.HeatingCoil.FuelGroup IsNot Nothing Then
                    With hvm1.HeatingCoil.FuelGroup
                        ph.SetHeatingGroup(.TPDObject)
                    End With
                End If
                If hvm1.HeatingCoil.HeatingGroup IsNot Nothing Then
                    With hvm1.HeatingCoil.HeatingGroup
                        ph.SetHeatingGroup(.TPDObject)
                    End With
                End If
                ' A fixed, unsized duty for this added coil.
                ph.Duty.Type = TPD.tpdSizedVariable.VARIABLE_SIZE_NO
                ' Connect up
                sys.AddDuct(j1, 1, ex, 1)
                sys.AddDuct(ex, 1, ph, 1)
                dly = sys.AddDuct(ph, 1, faf, 1)
            ElseIf hvm1.PreHeatCoil.Enabled Then
                ' pre heat coil
                ph = CType(hvm1.PreHeatCoil.Export(sys, True), TPD.HeatingCoil)
                ' In this branch the member's own pre-heat coil sits before the exchanger, so the
                ' order is j1, pre-heat, exchanger, fresh air fan.
                ph.SetPosition(130, 100)
                sys.AddDuct(j1, 1, ph, 1)
                dly = sys.AddDuct(ph, 1, ex, 1)
                sys.AddDuct(ex, 1, faf, 1)
            Else
                ' no pre heat coil, just use ex
                sys.AddDuct(j1, 1, ex, 1)
                dly = sys.AddDuct(ex, 1, faf, 1)
            End If


            ' Common supply path: fresh air fan, mixing junction j3, cooling coil, heating coil,
            ' terminal fan, then the zone. The cooling coil therefore always comes before the
            ' heating coil.
            sys.AddDuct(faf, 1, j3, 1)
            sys.AddDuct(j3, 1, cc, 1)
            sys.AddDuct(cc, 1, hc, 1)
            sys.AddDuct(hc, 1, fan, 1)
            sys.AddDuct(fan, 1, sz, 1)
            ' ret leaves the zone for junction j4. From j4 air either goes back to j3 as
            ' recirculation, or through the extract fan into exchanger port 2 and out at j2.
            Dim ret As TPD.Duct = sys.AddDuct(sz, 1, j4, 1)
            sys.AddDuct(j4, 1, j3, 1)
            sys.AddDuct(j4, 1, eaf, 1)
            ' jm is the extract-side duct entering the exchanger and is the sensing point for
            ' econt.
            Dim jm As TPD.Duct = sys.AddDuct(eaf, 1, ex, 2)
            sys.AddDuct(ex, 2, j2, 1)

            ' add retrn t point
            ret.AddNode(730, 100)
            ' The nodes only route the drawn return duct around the zone.
            ret.AddNode(730, 210)

            ' set fan properties 
            fan.Pressure = 1000
            ' The terminal fan moves the member's terminal flow at a fixed pressure, with zero
            ' heat gain and unit efficiency, so it adds no energy of its own to the air.
            fan.DesignFlowRate.Value = hvm1.TerminalFlowRate
            fan.HeatGainFactor = 0
            fan.OverallEfficiency.Value = 1

            Dim ca1 As TPD.ControlArc, ca2 As TPD.ControlArc, ca3 As TPD.ControlArc, ca As TPD.ControlArc
            Dim sa1 As TPD.SensorArc, sa2 As TPD.SensorArc

            ' Each coil controller gets one control arc to its coil, with a node added only for
            ' drawing.
            ca1 = hcont.AddControlArc(hc)
            ca1.AddNode(490, 140)
            ca2 = ccont.AddControlArc(cc)
            ca2.AddNode(450, 160)
            ' hw is chained into ccont through port 0 rather than controlling a component
            ' directly.
            ca3 = hw.AddChainArc(ccont)

            ' Its setpoint and band are both 0.001 on a return-satisfy control.
            hw.ControlType = TPD.tpdControlType.CONTROL_RETURN_SATISFY
            hw.Setpoint = 0.001
            hw.Band = 0.001
            ca3.ControlPort = 0

            'ft to scv, vent coil out, fan out
            ftstat.AddControlArc(ex)
            ' ftstat controls the exchanger directly and combines three chained inputs through
            ' CONTROL_COMMS_3: hw on port 0, fstat on port 1 and econt on port 2.
            ca = ftstat.AddChainArc(hw)
            Dim ca4 As TPD.ControlArc = ftstat.AddChainArc(econt)
            Dim ca5 As TPD.ControlArc = ftstat.AddChainArc(fstat)
            ftstat.ControlType = TPD.tpdControlType.CONTROL_COMMS_3
            ca.ControlPort = 0
            ca5.ControlPort = 1
            ca4.ControlPort = 2

            ' econt senses the extract duct entering the exchanger and is set up to always return
            ' one.
            econt.SensorArc1 = econt.AddSensorArc(jm)
            ' vent controller
            tpdxMisc.SetupASCtrl(econt, tpdxEnums.CtrlSetup.AlwaysReturnOne, 0, 0)

            ' fstat senses dly and uses TempHighZero with 16.49 and 0.5, the same 16.49 used as
            ' the added pre-heat setpoint.
            fstat.SensorArc1 = fstat.AddSensorArc(dly)
            tpdxMisc.SetupASCtrl(fstat, tpdxEnums.CtrlSetup.TempHighZero, 16.49, 0.5)

            ' Sets bit 1 of the exchanger flags while keeping any flags already set.
            If tpdxMisc.LCUKBR() Then ex.Flags = ex.Flags Or 1    ' KBR update per 23268
            ' sensor arcs
            sa1 = ccont.AddSensorArcToComponent(sz, 1)
            ' ccont and hcont both sense the zone on port 1. When tpdxMisc.LCUKBR() is True, their
            ' offsets become 0.25 and -0.25 instead of 0, with the same 0.5 band.
            sa1.AddNode(645, 160)
            ccont.SensorArc1 = sa1
            If tpdxMisc.LCUKBR() Then
                tpdxMisc.SetupASCtrl(ccont, tpdxEnums.CtrlSetup.ThermUL, 0.25, 0.5)
            Else
                tpdxMisc.SetupASCtrl(ccont, tpdxEnums.CtrlSetup.ThermUL, 0, 0.5)
            End If

            sa2 = hcont.AddSensorArcToComponent(sz, 1)
            sa2.AddNode(645, 140)
            hcont.SensorArc1 = sa2
            If tpdxMisc.LCUKBR() Then
                tpdxMisc.SetupASCtrl(hcont, tpdxEnums.CtrlSetup.ThermLL, -0.25, 0.5)
            Else
                tpdxMisc.SetupASCtrl(hcont, tpdxEnums.CtrlSetup.ThermLL, 0, 0.5)
            End If

            ' add day types 
            For i As Integer = 1 To plant.GetEnergyCentre().GetCalendar().GetDayTypeCount()
                ' The calendar's day types are 1-based, from 1 to GetDayTypeCount. Every
                ' controller gets every day type; a controller left without one would fall outside
                ' the calendar's day coverage.
                Dim dt As TPD.PlantDayType = plant.GetEnergyCentre().GetCalendar().GetDayType(i)
                ccont.AddDayType(dt)
                hcont.AddDayType(dt)
                econt.AddDayType(dt)
                fstat.AddDayType(dt)
                ftstat.AddDayType(dt)
                hw.AddDayType(dt)
            Next i


            ' flow rates
            If tpdxMisc.LCUKBR() = False Then
                ' Only when tpdxMisc.LCUKBR() is False does this set the zone flow size values to
                ' 8 and pick the flow types below: constant for the terminal fan, greater-of-two
                ' for the supply and extract fans.
                sz.FlowRate.SizeValue1 = 8
                sz.FlowRate.SizeValue2 = 8
                fan.DesignFlowType = TPD.tpdFlowRateType.FLOWRATE_CONSTANT
                faf.DesignFlowType = TPD.tpdFlowRateType.FLOWRATE_VARIABLE_GREATER_OF_2
                eaf.DesignFlowType = TPD.tpdFlowRateType.FLOWRATE_VARIABLE_GREATER_OF_2
            End If

        Next
    End Sub


    ''' <summary>
    ''' The dictionaries map original zones (by GUID), groups and design conditions to their
    ''' counterparts in the target model. Every zone GUID of this system must be a key in zones, or
    ''' the lookup below throws.
    ''' </summary>
    Public Overrides Function Clone(model As Model, zones As Dictionary(Of String, Zone), grps As Dictionary(Of BaseGroup, BaseGroup), dcs As Dictionary(Of DesignCondition, DesignCondition)) As HVACSystem
        Dim hvs As New sysChilledCeilingChilledBeam(model)
        hvs.Description = Description
        hvs.Multiplicity = Multiplicity
        hvs.Name = Name
        hvs.GUID = GUID
        hvs.ExcludeFromExport = ExcludeFromExport
        ' Assigning through the Zones setter creates one default member per new zone. Those
        ' default members are then overwritten with copies of the originals' components.
        Dim znsnew As New Collections.ObjectModel.Collection(Of Zone)
        For Each z As Zone In Me.Zones
            znsnew.Add(zones(z.GUID))
        Next
        hvs.Zones = znsnew
        For Each hvm As sysChilledCeilingChilledBeamMember In hvs.Members
            ' Matches each new member to the original member by zone GUID. This relies on the
            ' mapped zones keeping the same GUID as the original zones.
            Dim mZone As sysChilledCeilingChilledBeamMember = CType(FindMemberByGUID(hvm.Zone.GUID), sysChilledCeilingChilledBeamMember)
            hvm.Description = mZone.Description
            hvm.ExtractFan = CType(mZone.ExtractFan.Clone(hvm, dcs, grps), compFan)
            hvm.FreshAirFan = CType(mZone.FreshAirFan.Clone(hvm, dcs, grps), compFan)
            hvm.HeatingCoil = CType(mZone.HeatingCoil.Clone(hvm, dcs, grps), compHeatCoil)
            hvm.CoolingCoil = CType(mZone.CoolingCoil.Clone(hvm, dcs, grps), compCoolCoil)
            hvm.Exchanger = CType(mZone.Exchanger.Clone(hvm, dcs, grps), compExchanger)
            hvm.PreHeatCoil = CType(mZone.PreHeatCoil.Clone(hvm, dcs, grps), compPreHeat)
            ' Extra extract options are copied before InitComponents, so initialisation sees them.
            mZone.CopyAdditionalExtractOptionsToArgObject(hvm, grps, dcs)
            hvm.InitComponents()
            hvm.Zone.System = hvs
        Next
        'Regs
        If RegsObject IsNot Nothing Then
            ' Any regulations object is cloned into the target model rather than shared.
            hvs.RegsObject = RegsObject.Clone(model)
        End If
        Return hvs
    End Function

    ''' <summary>
    ''' Only the first member's supply fan, extract fan and exchanger values are stored. The store
    ''' thus represents the whole system by member 0.
    ''' </summary>
    Public Overrides Sub UpdatePropertyTransferStore()

        ' Created on demand, so a system that never had a store still gets one before values are
        ' written.
        If Me.PropertyTransferStore Is Nothing Then Me.PropertyTransferStore = New PropertyTransferStore
        Try
            ' With no members, Members(0) throws and the catch falls back to the base
            ' implementation.
            With CType(Members(0), sysChilledCeilingChilledBeamMember)
                'SupplyFan
                Me.PropertyTransferStore.SupplyFanSet = True
                Me.PropertyTransferStore.SupplyFanSFP = .FreshAirFan.SFP
                Me.PropertyTransferStore.SupplyFanHeatGain = .FreshAirFan.HeatGainFactor

                'Extraction Fan
                Me.PropertyTransferStore.ExtractFanSet = True
                Me.PropertyTransferStore.ExtractFanSFP = .ExtractFan.SFP
                Me.PropertyTransferStore.ExtractFanHeatGain = .ExtractFan.HeatGainFactor

                'Heat Exchanger
                Me.PropertyTransferStore.ExchangerSet = True
                Me.PropertyTransferStore.ExchangerSensEff = .Exchanger.SensibleEfficiency
                Me.PropertyTransferStore.ExchangerLateEff = .Exchanger.LatentEfficiency

                ''2019.1.66 Flag to copy all properties UKBR
                If tpdxMisc.LCUKBR() Then
                    'transfer additional things in case any features are introduced after release.
                    PropertyTransferStore.AmendForUKBR()
                End If
            End With
        Catch ex As Exception
            ' Any exception here is logged, and the base class then fills the store instead.
            tpdxMisc.DBGMSG("Something went wrong")
            MyBase.UpdatePropertyTransferStore()
        End Try

    End Sub

    ''' <summary>
    ''' The reverse of UpdatePropertyTransferStore. Each section is applied to every member, and
    ''' only when its Set flag is True, so unset sections leave the members unchanged.
    ''' </summary>
    Public Overrides Sub ApplyPropertyTransferStore()
        Try
            With Me.PropertyTransferStore

                'SupplySystem
                If .SupplyFanSet Then
                    For Each hvm As sysChilledCeilingChilledBeamMember In Members
                        hvm.FreshAirFan.SFP = .SupplyFanSFP
                        hvm.FreshAirFan.HeatGainFactor = .SupplyFanHeatGain
                    Next
                End If
                'ExtractFan
                If .ExtractFanSet Then
                    For Each hvm As sysChilledCeilingChilledBeamMember In Members
                        hvm.ExtractFan.SFP = .ExtractFanSFP
                        hvm.ExtractFan.HeatGainFactor = .ExtractFanHeatGain
                    Next
                End If

                'Heat Exchanger
                If .ExchangerSet Then
                    For Each hvm As sysChilledCeilingChilledBeamMember In Members
                        hvm.Exchanger.SensibleEfficiency = .ExchangerSensEff
                        hvm.Exchanger.LatentEfficiency = .ExchangerLateEff
                    Next
                End If

            End With
        Catch ex As Exception
            ' On failure this logs, then defers to the base implementation.
            tpdxMisc.DBGMSG("Something went wrong")
            MyBase.ApplyPropertyTransferStore()
        End Try
    End Sub


    ''' <summary>
    ''' After the base class reads or writes the XML, components are re-initialised only on read, so
    ''' a loaded system starts from a consistent state.
    ''' </summary>
    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        If node.Type = XmlWrapper.WRType.Read Then
            InitComponents()
        End If
    End Sub

    Public Overrides Sub RetreieveResults(tpdSystem As TPD.System)

        ' Rejects any TPD system whose GUID differs from this system's GUID.
        If tpdSystem.GUID <> GUID Then Throw New Exception("Retreiving Results for the incorrect air side system!")
        ' For each member, heating demand results are fetched from the component whose GUID
        ' matches that member's heating coil.
        For Each sysHVM As sysChilledCeilingChilledBeamMember In Members
            sysHVM.RetreieveHeatingDemandResults(tpdSystem.GetComponentByGUID(sysHVM.HeatingCoil.GUID))
        Next

    End Sub

End Class
