''' <summary>
''' A mechanical-ventilation HVAC system that keeps one sysMechVentMember per assigned zone, each
''' member holding its own fresh-air fan, extract fan, exchanger, zone heating and preheat coil.
''' Assigning Zones or calling AddZone keeps Members in step with the zone list and points each
''' zone's System back at this object. Export builds TPD plant-room systems: when LCUKBR() is true
''' it makes one TPD system per member, otherwise one system whose component group repeats once per
''' member. Clone, the property-transfer store pair, Serialise and RetreieveResults copy, share,
''' reload and read back settings and results across those members.
''' </summary>
Public Class sysMechVent
    Inherits HVACSystem

    Sub New(Model As Model)
        MyBase.New(Model)
    End Sub

    <OurCategory("LBL_System")>
    <System.ComponentModel.Browsable(False)>
    Public Overrides ReadOnly Property Type() As tpdxEnums.SystemType
        Get
            Return tpdxEnums.SystemType.sysMechVent
        End Get
    End Property

    <System.ComponentModel.Browsable(False)>
    Public Overrides ReadOnly Property TypeStr() As String
        Get
            Return RM.GetString("LBL_MechanicalVentilation")
        End Get
    End Property


    <OurCategory("LBL_System")>
    <System.ComponentModel.Browsable(False)>
    Public Overrides Property Zones() As ObjectModel.Collection(Of Zone)
        Get
            ' Returns the backing field directly, so callers that add to or remove from this
            ' collection bypass the member reconciliation done in the setter.
            Return ZonesField
        End Get
        Set(ByVal value As ObjectModel.Collection(Of Zone))
            ' The base setter stores the new collection; the two loops below then bring Members
            ' into line with it.
            MyBase.Zones = value

            ' Walks backwards so removing a member does not shift the indices still to be visited;
            ' members whose zone is no longer in the list are dropped.
            For p As Integer = Members.Count - 1 To 0 Step -1
                Dim tmp As sysMechVentMember = Members(p)
                If Not Zones.Contains(tmp.Zone) Then
                    Members.Remove(tmp)
                End If
            Next


            ' Every zone is pointed at this system, and any zone without a member gets a new
            ' default member, unlike AddZone, which copies settings from the first member.
            For p As Integer = Zones.Count - 1 To 0 Step -1
                Dim Zone As Zone = Zones(p)
                Zone.System = Me
                Dim AlreadyHasZone As Boolean = False
                ' Matching is by reference (Is), so a different Zone object with the same data
                ' counts as a new zone.
                For i As Integer = 0 To Members.Count - 1
                    If Members(i).Zone Is Zone Then
                        AlreadyHasZone = True
                        Exit For
                    End If
                Next
                If Not AlreadyHasZone Then
                    Dim zmem As New sysMechVentMember(Me)
                    zmem.Zone = Zone
                    Members.Add(zmem)
                End If
            Next
        End Set
    End Property

    ''' <summary>
    ''' Does nothing if the zone is already assigned.
    ''' </summary>
    Public Overrides Sub AddZone(_zone As Zone)
        If Not Zones.Contains(_zone) Then
            Zones.Add(_zone)
            _zone.System = Me

            Dim AlreadyHasZone As Boolean = False
            For i As Integer = 0 To Members.Count - 1
                If Members(i).Zone Is _zone Then
                    AlreadyHasZone = True
                    Exit For
                End If
            Next
            If Not AlreadyHasZone Then
                Dim zmem As New sysMechVentMember(Me)
                zmem.Zone = _zone
                ' When members already exist, the new member copies the first member's components;
                ' if Members is empty it keeps its defaults and InitComponents is not called here.
                If Members.Count > 0 Then
                    Dim FirstMember As sysMechVentMember = Members.First
                    zmem.Description = FirstMember.Description
                    ' Clone is given Nothing for both lookup dictionaries, after which the group
                    ' references are copied across so the new member joins the same electrical and
                    ' heating groups as the first one.
                    zmem.ExtractFan = FirstMember.ExtractFan.Clone(zmem, Nothing, Nothing)
                    zmem.FreshAirFan = FirstMember.FreshAirFan.Clone(zmem, Nothing, Nothing)
                    zmem.Exchanger = FirstMember.Exchanger.Clone(zmem, Nothing, Nothing)
                    zmem.ZoneHeating = FirstMember.ZoneHeating.Clone(zmem, Nothing, Nothing)
                    zmem.PreHeatCoil = FirstMember.PreHeatCoil.Clone(zmem, Nothing, Nothing)
                    If FirstMember.ExtractFan.ElecGroup IsNot Nothing Then zmem.ExtractFan.ElecGroup = FirstMember.ExtractFan.ElecGroup
                    If FirstMember.FreshAirFan.ElecGroup IsNot Nothing Then zmem.FreshAirFan.ElecGroup = FirstMember.FreshAirFan.ElecGroup
                    If FirstMember.PreHeatCoil.HeatingGroup IsNot Nothing Then zmem.PreHeatCoil.HeatingGroup = FirstMember.PreHeatCoil.HeatingGroup
                    If FirstMember.ZoneHeating.Group IsNot Nothing Then zmem.ZoneHeating.Group = FirstMember.ZoneHeating.Group
                    zmem.Zone.System = Me
                    ' Called after every component has been replaced, so the member's internal
                    ' wiring points at the clones.
                    zmem.InitComponents()
                End If

                Members.Add(zmem)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Defaults to True for new systems and keeps that value unless Serialise reads a stored one.
    ''' </summary>
    Private FreshAirIsHeatedField As Boolean = True
    <OurCategory("LBL_System")>
    <ComponentModel.DisplayName("Part L: Fresh Air is Heated")>
    <ComponentModel.Description("If this value is set to true, Extract Fan Type can be disregarded.")>
    Public Property FreshAirIsHeated As Boolean
        Get
            Return FreshAirIsHeatedField
        End Get
        Set(value As Boolean)
            FreshAirIsHeatedField = value
        End Set
    End Property


    ''' <summary>
    ''' Chooses between one TPD system per zone member and one shared system with a repeated
    ''' component group.
    ''' </summary>
    Overrides Sub Export(plant As TPD.PlantRoom)
        If LCUKBR() Then
            ExportUKBR(plant)
        Else
            ExportOther(plant)
        End If
    End Sub

    Public Sub ExportUKBR(plant As TPD.PlantRoom)
        For Each zmem As sysMechVentMember In Members
            ' Extract flow is forced equal to fresh-air flow before export, so supply and extract
            ' stay balanced in every member.
            zmem.ExtractFan.FlowRate = zmem.FreshAirFan.FlowRate
            Dim tpdSystem As TPD.System = plant.AddSystem()
            ' Each member takes its own TPD system's GUID; this object's GUID is not set on this
            ' path.
            zmem.GUID = tpdSystem.GUID
            tpdSystem.Multiplicity = zmem.Multiplicity
            tpdSystem.Name = TypeStr + " - " + zmem.Zone.Name
            Dim JunIn As TPD.Junction = tpdSystem.AddJunction()
            Dim JunOut As TPD.Junction = tpdSystem.AddJunction()
            Dim tpdExchanger As TPD.Exchanger = zmem.Exchanger.Export(tpdSystem, True)
            Dim FreshAirFan As TPD.Fan = zmem.FreshAirFan.Export(tpdSystem, True)
            Dim ExtractFan As TPD.Fan = zmem.ExtractFan.Export(tpdSystem, True)
            Dim Zone As TPD.SystemZone = zmem.Zone.Export(tpdSystem, True)
            ' Bitwise Or adds the casing flag while keeping any flags the exchanger export already
            ' set.
            tpdExchanger.Flags = tpdExchanger.Flags Or TPD.tpdExchangerFlags.bmHasCasing
            ' Schematic coordinates; the zone sits at x 630 and the return duct bends at x 730,
            ' 100 units to its right.
            JunIn.SetPosition(100, 110)
            JunOut.SetPosition(100, 190)
            tpdExchanger.SetPosition(160, 100)
            FreshAirFan.SetPosition(240, 100)
            ExtractFan.SetPosition(240, 190)
            Zone.SetPosition(630, 80)
            ExtractFan.SetDirection(TPD.tpdDirection.tpdDirectionDown)
            JunOut.SetDirection(TPD.tpdDirection.tpdDirectionDown)
            Dim preheat As TPD.HeatingCoil = Nothing
            ' The preheat coil, when enabled, sits between the inlet junction and exchanger port
            ' 1; otherwise the junction feeds the exchanger directly.
            If zmem.PreHeatCoil.Enabled Then
                preheat = zmem.PreHeatCoil.Export(tpdSystem, True)
                preheat.SetPosition(130, 100)
                tpdSystem.AddDuct(JunIn, 1, preheat, 1)
                tpdSystem.AddDuct(preheat, 1, tpdExchanger, 1)
            Else
                tpdSystem.AddDuct(JunIn, 1, tpdExchanger, 1)
            End If
            ' Supply runs exchanger port 1, fresh-air fan, zone; return runs zone, extract fan,
            ' exchanger port 2, outlet junction.
            tpdSystem.AddDuct(tpdExchanger, 1, FreshAirFan, 1)
            tpdSystem.AddDuct(FreshAirFan, 1, Zone, 1)
            Dim retduct As TPD.Duct = tpdSystem.AddDuct(Zone, 1, ExtractFan, 1)
            tpdSystem.AddDuct(ExtractFan, 1, tpdExchanger, 2)
            tpdSystem.AddDuct(tpdExchanger, 2, JunOut, 1)
            retduct.AddNode(730, 110)
            retduct.AddNode(730, 210)
            zmem.ZoneHeating.Export(Zone, True)
            ' The exported heating object is cast to Radiator, so any other type throws
            ' InvalidCastException; the energy centre's null design condition is then removed from
            ' its duty.
            CType(zmem.ZoneHeating.TPDObject, TPD.Radiator).Duty.RemoveDesignCondition(plant.GetEnergyCentre.GetNullDesignCondition)
        Next

    End Sub
    ''' <summary>
    ''' Builds one template of blank fans and zone, groups it, and then exports each member's data
    ''' into that member's copy within the group.
    ''' </summary>
    Public Sub ExportOther(plant As TPD.PlantRoom)
        Dim tpdSystem As TPD.System = plant.AddSystem()
        Me.GUID = tpdSystem.GUID
        Dim preheat As TPD.HeatingCoil = Nothing
        tpdSystem.Name = TypeStr + " - " + Name
        ' Members(0) supplies the exchanger and preheat settings for all copies, so at least one
        ' member is required.
        Dim zmem As sysMechVentMember = Members(0)
        Dim JunIn As TPD.Junction = tpdSystem.AddJunction()
        Dim JunOut As TPD.Junction = tpdSystem.AddJunction()
        Dim tpdExchanger As TPD.Exchanger = zmem.Exchanger.Export(tpdSystem, True)
        Dim FreshAirFan As TPD.Fan = tpdSystem.AddFan()
        Dim ExtractFan As TPD.Fan = tpdSystem.AddFan()
        Dim Zone As TPD.SystemZone = tpdSystem.AddSystemZone()
        JunIn.SetPosition(100, 110)
        JunOut.SetPosition(100, 190)
        tpdExchanger.SetPosition(160, 100)
        FreshAirFan.SetPosition(240, 100)
        ExtractFan.SetPosition(240, 190)
        Zone.SetPosition(430, 80)
        ExtractFan.SetDirection(TPD.tpdDirection.tpdDirectionDown)
        JunOut.SetDirection(TPD.tpdDirection.tpdDirectionDown)
        If zmem.PreHeatCoil.Enabled Then
            preheat = zmem.PreHeatCoil.Export(tpdSystem, True)
            preheat.SetPosition(130, 100)
            tpdSystem.AddDuct(JunIn, 1, preheat, 1)
            tpdSystem.AddDuct(preheat, 1, tpdExchanger, 1)
        Else
            tpdSystem.AddDuct(JunIn, 1, tpdExchanger, 1)
        End If
        tpdSystem.AddDuct(tpdExchanger, 1, FreshAirFan, 1)
        tpdSystem.AddDuct(FreshAirFan, 1, Zone, 1)
        Dim retduct As TPD.Duct = tpdSystem.AddDuct(Zone, 1, ExtractFan, 1)
        tpdSystem.AddDuct(ExtractFan, 1, tpdExchanger, 2)
        tpdSystem.AddDuct(tpdExchanger, 2, JunOut, 1)
        retduct.AddNode(530, 110)
        retduct.AddNode(530, 210)
        ' The template's component list; the preheat coil, when present, is appended last so the
        ' first six entries keep their order.
        Dim cmps(5) As TPD.SystemComponent
        cmps(0) = JunIn
        cmps(1) = JunOut
        cmps(2) = tpdExchanger
        cmps(3) = FreshAirFan
        cmps(4) = ExtractFan
        cmps(5) = Zone
        ' Components per group copy, used below to step from one member's copy to the next.
        Dim count As Int16 = 6 '  Number of components per member
        If zmem.PreHeatCoil.Enabled Then
            ReDim Preserve cmps(6)
            cmps(6) = preheat
            count = 7
        End If
        Dim grp As TPD.ComponentGroup = tpdSystem.AddGroup(cmps, Nothing)
        ' One copy of the template per member.
        grp.SetMultiplicity(Me.Members.Count)
        For Each zmem In Members
            zmem.ExtractFan.FlowRate = zmem.FreshAirFan.FlowRate
            ' Index = member position times count plus offset; e.g. the third member (index 2)
            ' with preheat enabled (count 7) exports its fresh-air fan to component 2*7+4 = 18,
            ' its extract fan to 19 and its zone to 20.
            Dim tpdFreshAirFan As TPD.Fan = zmem.FreshAirFan.Export(grp.GetComponent(Members.IndexOf(zmem) * count + 4), False)
            Dim tpdExtractFan As TPD.Fan = zmem.ExtractFan.Export(grp.GetComponent(Members.IndexOf(zmem) * count + 5), False)
            Dim tpdZone As TPD.SystemZone = zmem.Zone.Export(grp.GetComponent(Members.IndexOf(zmem) * count + 6), False, zmem.FreshAirFan, Nothing)
            ' The radiator is exported onto this copy's zone and has the null design condition
            ' removed, as in the per-member export.
            CType(zmem.ZoneHeating.Export(tpdZone, True), TPD.Radiator).Duty.RemoveDesignCondition(plant.GetEnergyCentre.GetNullDesignCondition)
            ' Both fans are set to the Total flow-rate type after their data has been exported.
            tpdFreshAirFan.DesignFlowType = TPD.tpdFlowRateType.tpdFlowRateTypeTotal
            tpdExtractFan.DesignFlowType = TPD.tpdFlowRateType.tpdFlowRateTypeTotal
        Next

        ' The whole system's multiplicity and description come from this object rather than from
        ' any member.
        tpdSystem.Multiplicity = Multiplicity
        tpdSystem.Description = Description
    End Sub

    Public Overrides Function Clone(model As Model, zones As Dictionary(Of String, Zone), grps As Dictionary(Of BaseGroup, BaseGroup), dcs As Dictionary(Of DesignCondition, DesignCondition)) As HVACSystem
        Dim res As New sysMechVent(model)
        res.Description = Description
        res.Multiplicity = Multiplicity
        res.Name = Name
        res.GUID = GUID
        res.ExcludeFromExport = ExcludeFromExport
        res.FreshAirIsHeated = FreshAirIsHeated
        ' Zones are mapped to the target model's zones by GUID; a GUID missing from the dictionary
        ' throws KeyNotFoundException.
        Dim newZones As New ObjectModel.Collection(Of Zone)
        For Each zone As Zone In Me.Zones
            newZones.Add(zones(zone.GUID))
        Next
        ' Going through the Zones setter creates default members in res, whose components the loop
        ' below overwrites.
        res.Zones = newZones
        For Each zmem As sysMechVentMember In res.Members
            ' The source member is found through the zone GUID, which matches because the mapped
            ' zone carries the same GUID.
            Dim srcmem As sysMechVentMember = FindMemberByGUID(zmem.Zone.GUID)
            zmem.Description = srcmem.Description
            zmem.ExtractFan = srcmem.ExtractFan.Clone(zmem, dcs, grps)
            zmem.FreshAirFan = srcmem.FreshAirFan.Clone(zmem, dcs, grps)
            zmem.Exchanger = srcmem.Exchanger.Clone(zmem, dcs, grps)
            zmem.ZoneHeating = srcmem.ZoneHeating.Clone(zmem, dcs, grps)
            zmem.Zone.System = res
            zmem.PreHeatCoil = srcmem.PreHeatCoil.Clone(zmem, dcs, grps)
            ' Extra extract options are copied after the components exist on the new member, then
            ' InitComponents wires them up.
            srcmem.CopyAdditionalExtractOptionsToArgObject(zmem, grps, dcs)
            zmem.InitComponents()
        Next
        ' The regulations object is cloned only when one exists; otherwise res keeps its own.
        If Me.RegsObject IsNot Nothing Then
            res.RegsObject = Me.RegsObject.Clone(model)
        End If
        Return res
    End Function

    ''' <summary>
    ''' Fills the shared store from the first member only, so values that differ in other members
    ''' are not captured.
    ''' </summary>
    Public Overrides Sub UpdatePropertyTransferStore()
        If Me.PropertyTransferStore Is Nothing Then
            Me.PropertyTransferStore = New PropertyTransferStore
        End If
        ' Any failure, such as having no members, falls back to the base version of this update.
        Try
            Dim memb As sysMechVentMember = Members(0)
            PropertyTransferStore.SupplyFanSet = True
            PropertyTransferStore.SupplyFanSFP = memb.FreshAirFan.SFP
            PropertyTransferStore.SupplyFanHeatGain = memb.FreshAirFan.HeatGainFactor

            PropertyTransferStore.ExtractFanSet = True
            PropertyTransferStore.ExtractFanSFP = memb.ExtractFan.SFP
            PropertyTransferStore.ExtractFanHeatGain = memb.ExtractFan.HeatGainFactor

            PropertyTransferStore.ExchangerSet = True
            PropertyTransferStore.ExchangerSensEff = memb.Exchanger.SensibleEfficiency
            PropertyTransferStore.ExchangerLateEff = memb.Exchanger.LatentEfficiency

            ' When LCUKBR() is true the store applies its AmendForUKBR adjustments after the
            ' member values are copied.
            If LCUKBR() Then
                PropertyTransferStore.AmendForUKBR()
            End If
        Catch ex As Exception
            DBGMSG("Something went wrong")
            MyBase.UpdatePropertyTransferStore()
        End Try


    End Sub

    ''' <summary>
    ''' Pushes stored values to every member; each group of settings is written only when its Set
    ''' flag is true.
    ''' </summary>
    Public Overrides Sub ApplyPropertyTransferStore()
        Try
            With Me.PropertyTransferStore
                If .SupplyFanSet Then
                    For Each memb As sysMechVentMember In Me.Members
                        memb.FreshAirFan.SFP = .SupplyFanSFP
                        memb.FreshAirFan.HeatGainFactor = .SupplyFanHeatGain
                    Next
                End If
                If .ExtractFanSet Then
                    For Each memb As sysMechVentMember In Me.Members
                        memb.ExtractFan.SFP = .ExtractFanSFP
                        memb.ExtractFan.HeatGainFactor = .ExtractFanHeatGain
                    Next
                End If
                If .ExchangerSet Then
                    For Each memb As sysMechVentMember In Me.Members
                        memb.Exchanger.SensibleEfficiency = .ExchangerSensEff
                        memb.Exchanger.LatentEfficiency = .ExchangerLateEff
                    Next
                End If
            End With
        Catch ex As Exception
            DBGMSG("Something went wrong")
            MyBase.ApplyPropertyTransferStore()
        End Try


    End Sub

    ''' <summary>
    ''' One method serves both reading and writing; the flag is handled after the base data, and on
    ''' read InitComponents rebuilds the component links.
    ''' </summary>
    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise("FreshAirIsHeated", FreshAirIsHeatedField)
        If node.Type = XmlWrapper.WRType.Read Then InitComponents()
    End Sub

    Public Overrides Sub RetreieveResults(tpdSystem As TPD.System)
        ' Results are refused unless the TPD system carries this system's GUID.
        If tpdSystem.GUID <> Me.GUID Then Throw New Exception("Retreiving Results for the incorrect air side system!")
        For Each memb As sysMechVentMember In Members
            ' Each member reads heating-demand results from the component whose GUID matches its
            ' ZoneHeating GUID.
            memb.RetreieveHeatingDemandResults(tpdSystem.GetComponentByGUID(memb.ZoneHeating.GUID))
        Next
    End Sub
End Class
