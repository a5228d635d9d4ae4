' Models a combined heating and hot-water circuit where one CHP unit feeds two loops through heat
' exchangers: a heating loop backed by its own boiler, and a DHW loop backed by a second boiler.
' Construction builds the two sub-circuits, links the heating side to the DHW exchanger's left
' port, then lists their parts in Components. Export writes layout, names, set points and
' controllers to a TPD plant room. RetrieveResults later rebinds those TPD objects by GUID and
' splits the CHP's hourly output between heating and DHW. Serialisation, cloning and property
' transfer all go through the two sub-circuit fields.
Imports System.Collections.ObjectModel
Imports System.ComponentModel

Public Class hdcircBoilerCHP
    Inherits BaseCircuit

    ''' <summary>
    ''' Heating sub-circuit: the CHP, the backup heating boiler, both heating-side pumps, the
    ''' heating exchanger and the heat group; its Port is the DHW exchanger's left port.
    ''' </summary>
    Private hcircField As hcircBoilerCHPPort = Nothing
    ''' <summary>
    ''' DHW sub-circuit: the exchanger that the heating side connects to, the DHW pump, the backup
    ''' DHW boiler and the DHW group.
    ''' </summary>
    Private dcircField As dcircBoilerExch = Nothing

    ''' <summary>
    ''' Builds the default sub-circuits with no groups attached; Clone uses this and then replaces
    ''' both sub-circuits.
    ''' </summary>
    Public Sub New(pl As Plantroom)
        MyBase.New(pl)
        Init()
    End Sub

    ''' <summary>
    ''' Links each group to its sub-circuit in both directions, so group and sub-circuit point at
    ''' each other. The groups are then registered with the plant room only when not already listed,
    ''' so passing an existing group adds no duplicate.
    ''' </summary>
    Public Sub New(pl As Plantroom, heatgrp As HeatGroup, dhwgrp As DHWGroup)
        MyBase.New(pl)
        Init()
        HeatingCircuit.HeatGroup = heatgrp
        DHWCircuit.DHWGroup = dhwgrp
        heatgrp.Circuit = HeatingCircuit
        dhwgrp.Circuit = DHWCircuit

        If Not PlantRoom.HeatGroups.Contains(heatgrp) Then PlantRoom.HeatGroups.Add(heatgrp)
        If Not PlantRoom.DHWGroups.Contains(dhwgrp) Then PlantRoom.DHWGroups.Add(dhwgrp)
    End Sub

    Private Sub Init()
        Name = RM.GetString("LBL_NewHeatingAndDHWCircuit")
        ' The DHW circuit is created first because the heating circuit's port is taken from its
        ' exchanger.
        dcircField = New dcircBoilerExch(Me)
        hcircField = New hcircBoilerCHPPort(Me)
        ' Shares the DHW exchanger's left port rather than creating a new one, so the heating loop
        ' is connected through that exchanger.
        hcircField.Port = dcircField.Exchanger.LeftPort
        hcircField.Port.PortNumber = 1

        'Must set priority to dhw to ensure that port order is right in GUI
        hcircField.Priority = PriorityType.DHW
        hcircField.BoilerPump.Name = RM.GetString("LBL_HeatSideBoilerPump")
        hcircField.CHPPump.Name = RM.GetString("LBL_HeatSideCHPPump")
        dcircField.Pump.Name = RM.GetString("LBL_DHWSidePump")
        ' GroupType is reset to zero and then built by adding flags, so the CHP carries both the
        ' DHW and the heating flag while each boiler carries only its own.
        hcircField.CHP.GroupType = 0
        hcircField.CHP.GroupType += tpdxEnums.GroupType.DHW
        hcircField.CHP.GroupType += tpdxEnums.GroupType.Heating
        ' The CHP is sized from the DHW load at the full fraction of 1.
        hcircField.CHP.SizeMethod = CHPSizeMethod.DHW
        hcircField.CHP.SizeFraction = 1
        hcircField.Boiler.GroupType = 0
        hcircField.Boiler.GroupType += tpdxEnums.GroupType.Heating
        ' The heating boiler and heating exchanger share the set point 71, while the DHW exchanger
        ' uses 60, the same as the DHW boiler's minimum temperature.
        hcircField.Boiler.Setpoint = 71
        dcircField.Boiler.GroupType = 0
        dcircField.Boiler.GroupType += tpdxEnums.GroupType.DHW
        dcircField.Boiler.MinTemp = 60
        ' The two exchangers take bypass and set point on opposite sides: left on the heating
        ' exchanger, right on the DHW exchanger.
        hcircField.HeatExchanger.Bypass = HeatExchangerBypassType.Left
        hcircField.HeatExchanger.Setpoint = 71
        hcircField.HeatExchanger.SetpointPosition = HeatExchangerBypassType.Left
        dcircField.Exchanger.Bypass = HeatExchangerBypassType.Right
        dcircField.Exchanger.Setpoint = 60
        dcircField.Exchanger.SetpointPosition = HeatExchangerBypassType.Right

        ' Runs last so the component list is built from the fully configured parts.
        InitComponents()
    End Sub

    ''' <summary>
    ''' Rebuilds the component list from scratch in a fixed order, then points any attached group
    ''' back to its sub-circuit. The Clear first means repeated calls, such as from Clone, leave no
    ''' duplicates. Exchangers and groups are not put in the list.
    ''' </summary>
    Public Overrides Sub InitComponents()
        Components.Clear()
        Components.Add(hcircField.CHP)
        Components.Add(hcircField.Boiler)
        Components.Add(hcircField.CHPPump)
        Components.Add(hcircField.BoilerPump)
        Components.Add(dcircField.Pump)
        Components.Add(dcircField.Boiler)
        If hcircField.HeatGroup IsNot Nothing AndAlso hcircField.HeatGroup IsNot Nothing Then hcircField.HeatGroup.Circuit = hcircField
        If dcircField.DHWGroup IsNot Nothing AndAlso dcircField.DHWGroup IsNot Nothing Then dcircField.DHWGroup.Circuit = dcircField
    End Sub

    ''' <summary>
    ''' Identifies this circuit kind; the value is the same for every instance.
    ''' </summary>
    Public Overrides ReadOnly Property Type() As CircuitType
        Get
            Return CircuitType.HD_BoilerCHP
        End Get
    End Property

    ''' <summary>
    ''' Detaches both groups and removes them from the plant room, leaving both sub-circuits without
    ''' groups. The DHW group goes through RemoveDHWGroup, while the heat group is taken out of
    ''' HeatGroups directly and only when present. Export and RetrieveResults read both groups, so
    ''' they expect groups to be attached again.
    ''' </summary>
    Public Overrides Sub Clear()
        'Break connections
        If dcircField.DHWGroup IsNot Nothing Then
            dcircField.DHWGroup.Circuit = Nothing
            PlantRoom.RemoveDHWGroup(dcircField.DHWGroup)
        End If
        dcircField.DHWGroup = Nothing

        If hcircField.HeatGroup IsNot Nothing Then
            hcircField.HeatGroup.Circuit = Nothing
            If PlantRoom.HeatGroups.Contains(hcircField.HeatGroup) Then PlantRoom.HeatGroups.Remove(hcircField.HeatGroup)
        End If
        hcircField.HeatGroup = Nothing
    End Sub

    ''' <summary>
    ''' Hidden from property grids; returns the fixed value 5 whatever the sub-circuits hold.
    ''' </summary>
    <Browsable(False)>
    Public Overrides ReadOnly Property GroupTypes() As Integer
        Get
            Return 0 + 4 + 1
        End Get
    End Property

    ''' <summary>
    ''' Assigning a sub-circuit here does not rebuild Components or reconnect ports; Clone sets the
    ''' port's parent and calls InitComponents itself after assigning.
    ''' </summary>
    Public Property HeatingCircuit() As hcircBoilerCHPPort
        Get
            Return hcircField
        End Get
        Set(ByVal value As hcircBoilerCHPPort)
            hcircField = value
        End Set
    End Property

    Public Property DHWCircuit() As dcircBoilerExch
        Get
            Return dcircField
        End Get
        Set(ByVal value As dcircBoilerExch)
            dcircField = value
        End Set
    End Property

    ''' <summary>
    ''' Each sub-circuit's Export runs first and creates the TPD objects; everything after that
    ''' repositions, renames and configures them. The DirectCasts therefore need both boilers to be
    ''' MultiBoiler objects, the CHP a CHP, and so on. Positions are offsets from the circuit origin
    ''' and fit within Size.
    ''' </summary>
    Public Overrides Sub Export(plnt As TPD.PlantRoom, offset As Point)
        DHWCircuit.Export(plnt, offset)
        HeatingCircuit.Export(plnt, offset)

        Dim phb As TPD.MultiBoiler = DirectCast(DHWCircuit.Boiler.TPDObject, TPD.MultiBoiler)
        Dim pchp As TPD.CHP = DirectCast(HeatingCircuit.CHP.TPDObject, TPD.CHP)

        ' Heating parts sit in the upper part of the layout, with y up to 210, and DHW parts
        ' below, with y from 290 to 460.
        Call pchp.SetPosition(offset.X + 0, offset.Y + 210)
        HeatingCircuit.CHPPump.TPDObject.SetPosition(offset.X + 100, offset.Y + 200)
        HeatingCircuit.HeatExchanger.TPDObject.SetPosition(offset.X + 200, offset.Y + 160)
        HeatingCircuit.Boiler.TPDObject.SetPosition(offset.X + 160, offset.Y + 20)
        HeatingCircuit.BoilerPump.TPDObject.SetPosition(offset.X + 250, offset.Y + 10)
        HeatingCircuit.HeatGroup.TPDObject.SetPosition(offset.X + 360, offset.Y + 0)

        DHWCircuit.Exchanger.TPDObject.SetPosition(offset.X + 200, offset.Y + 290)
        DHWCircuit.Pump.TPDObject.SetPosition(offset.X + 100, offset.Y + 330)
        Call phb.SetPosition(offset.X + 200, offset.Y + 460)
        DHWCircuit.DHWGroup.TPDObject.SetPosition(offset.X + 70, offset.Y + 460)

        ' Direction codes are set per component after positioning; both exchangers and the DHW
        ' group share one code, while the DHW boiler has its own.
        pchp.SetDirection(CType(0, TPD.tpdDirection))
        HeatingCircuit.CHPPump.TPDObject.SetDirection(CType(0, TPD.tpdDirection))
        HeatingCircuit.HeatExchanger.TPDObject.SetDirection(CType(2, TPD.tpdDirection))
        HeatingCircuit.Boiler.TPDObject.SetDirection(CType(0, TPD.tpdDirection))
        HeatingCircuit.BoilerPump.TPDObject.SetDirection(CType(0, TPD.tpdDirection))
        HeatingCircuit.HeatGroup.TPDObject.SetDirection(CType(0, TPD.tpdDirection))
        DHWCircuit.Exchanger.TPDObject.SetDirection(CType(2, TPD.tpdDirection))
        DHWCircuit.Pump.TPDObject.SetDirection(CType(0, TPD.tpdDirection))
        Call phb.SetDirection(CType(3, TPD.tpdDirection))
        DHWCircuit.DHWGroup.TPDObject.SetDirection(CType(2, TPD.tpdDirection))

        ' When LCUKBR returns True, both the CHP and the DHW boiler get the energy centre's DHW
        ' design condition. Otherwise only a flag bit is set on the DHW boiler, and the Or leaves
        ' its other bits unchanged.
        If LCUKBR() Then
            pchp.Duty.AddDesignCondition(GetUKBRDHWDesignCondition(plnt.GetEnergyCentre))
            phb.Duty.AddDesignCondition(GetUKBRDHWDesignCondition(plnt.GetEnergyCentre))
        Else
            phb.Flags = phb.Flags Or 2
        End If
        ' Applied in both branches, after the design conditions.
        pchp.Setpoint.Value = 200
        phb.DesignDeltaT = 0

        'Name the components to something more meaningfull that the tpd default.
        Dim pdump As TPD.Pump = DirectCast(DHWCircuit.Pump.TPDObject, TPD.Pump)
        Dim pgrp As TPD.DHWGroup = DirectCast(DHWCircuit.DHWGroup.TPDObject, TPD.DHWGroup)
        Dim pdhwexch As TPD.HeatExchanger = DirectCast(DHWCircuit.Exchanger.TPDObject, TPD.HeatExchanger)
        Dim pldump As TPD.Pump = DirectCast(HeatingCircuit.BoilerPump.TPDObject, TPD.Pump)
        Dim pgrph As TPD.HeatingGroup = DirectCast(HeatingCircuit.HeatGroup.TPDObject, TPD.HeatingGroup)
        Dim phdump As TPD.Pump = DirectCast(HeatingCircuit.CHPPump.TPDObject, TPD.Pump)
        Dim phb1 As TPD.MultiBoiler = DirectCast(HeatingCircuit.Boiler.TPDObject, TPD.MultiBoiler)
        Dim pldhwexch As TPD.HeatExchanger = DirectCast(HeatingCircuit.HeatExchanger.TPDObject, TPD.HeatExchanger)

        ' Names are built from the owning sub-circuit's name, so heating parts follow
        ' HeatingCircuit.Name and DHW parts follow DHWCircuit.Name.
        pchp.Name = FmtStr("FMT_NameCHP", HeatingCircuit.Name)
        phdump.Name = FmtStr("FMT_NameCHPPump", HeatingCircuit.Name)
        pldhwexch.Name = FmtStr("FMT_NameHeatingCircuitExchanger", HeatingCircuit.Name)
        phb1.Name = FmtStr("FMT_NameBackupHeatingBoiler", HeatingCircuit.Name)
        pldump.Name = FmtStr("FMT_NameHeatingPump", HeatingCircuit.Name)
        pgrph.Name = FmtStr("FMT_NameHeatingCollection", HeatingCircuit.Name)

        pdhwexch.Name = FmtStr("FMT_NameDHWCircuitExchanger", DHWCircuit.Name)
        pdump.Name = FmtStr("FMT_NameDHWPump", DHWCircuit.Name)
        phb.Name = FmtStr("FMT_NameBackupDHWBoiler", DHWCircuit.Name)
        pgrp.Name = FmtStr("FMT_NameDHWCollection", DHWCircuit.Name)

        ' Both exchangers get the same second set point, 189, but at different setpoint positions.
        pdhwexch.SetpointPosition = CType(4, TPD.tpdExchangerPosition)
        pdhwexch.Setpoint2.Value = 189
        pldhwexch.SetpointPosition = CType(3, TPD.tpdExchangerPosition)
        pldhwexch.Setpoint2.Value = 189

        'Add Controllers
        Dim pcont1 As TPD.PlantController = plnt.AddController
        Dim pcont2 As TPD.PlantController = plnt.AddController
        Dim pcont3 As TPD.PlantController = plnt.AddController
        Dim pcont4 As TPD.PlantController = plnt.AddController
        Dim pcont5 As TPD.PlantController = plnt.AddController
        pcont2.AddControlArc(pldump)
        pcont4.AddChainArc(pcont3)
        pcont1.AddControlArc(phdump)
        pcont1.AddChainArc(pcont3)
        pcont1.AddChainArc(pcont2)
        pcont4.AddControlArc(pdump)
        pcont4.AddChainArc(pcont5)

        'For Warm start control
        Dim ln1 As TPD.PlantSensorArc
        Dim ln2 As TPD.PlantSensorArc
        Dim ln3 As TPD.PlantSensorArc
        ' pcont3 and pcont2 sense the DHW and heating groups at port 1, and pcont5 senses the DHW
        ' group's first output pipe. Each arc is kept so it can become that controller's
        ' SensorArc1 below.
        ln1 = pcont3.AddSensorArcToComponent(pgrp, 1)
        ln2 = pcont2.AddSensorArcToComponent(pgrph, 1)
        ln3 = pcont5.AddSensorArc(pgrp.GetOutputPipe(1, 1))
        pcont1.SetPosition(offset.X + 150, offset.Y + 250)
        pcont3.SetPosition(offset.X + 160, offset.Y + 420)
        pcont2.SetPosition(offset.X + 300, offset.Y + 60)
        pcont4.SetPosition(offset.X + 130, offset.Y + 380)
        pcont5.SetPosition(offset.X + 100, offset.Y + 420)

        ' Only pcont1 and pcont4 get an explicit control type. The three sensing controllers are
        ' configured through SetupWSCtrl after their sensor arc is assigned: pcont3 and pcont2
        ' alike as load controls, pcont5 by temperature.
        pcont1.ControlType = CType(4, TPD.tpdControlType)
        pcont4.ControlType = CType(3, TPD.tpdControlType)
        pcont3.SensorArc1 = ln1
        SetupWSCtrl(pcont3, WSCtrlSetup.Load, 0.1, 0.1)
        pcont2.SensorArc1 = ln2
        SetupWSCtrl(pcont2, WSCtrlSetup.Load, 0.1, 0.1)
        pcont5.SensorArc1 = ln3
        SetupWSCtrl(pcont5, WSCtrlSetup.TempLowZero, 10, 0)

        ' Every controller receives every day type in the energy centre's calendar. The calendar
        ' is indexed from 1 to its count, and with no day types the loop runs zero times.
        Dim dt As TPD.PlantDayType
        Dim cdcount As Integer = plnt.GetEnergyCentre.GetCalendar.GetDayTypeCount
        For cdc As Integer = 1 To cdcount
            dt = plnt.GetEnergyCentre.GetCalendar.GetDayType(cdc)
            pcont1.AddDayType(dt)
            pcont2.AddDayType(dt)
            pcont3.AddDayType(dt)
            pcont4.AddDayType(dt)
            pcont5.AddDayType(dt)
        Next
    End Sub

    ''' <summary>
    ''' The new circuit's constructor makes default sub-circuits, which are replaced by clones built
    ''' with the shared source, renewable and group maps. The cloned heating port is re-parented to
    ''' the cloned DHW exchanger, so the copy does not stay linked to the original exchanger.
    ''' InitComponents then rebuilds the list from the cloned parts.
    ''' </summary>
    Public Overrides Function Clone(pl As Plantroom, srcs As Dictionary(Of IFuelSource, IFuelSource), renews As Dictionary(Of Renewable, Renewable), grps As Dictionary(Of BaseGroup, BaseGroup)) As BaseCircuit
        Dim nc As hdcircBoilerCHP = New hdcircBoilerCHP(pl)
        nc.BRUKL_HVACMonitoring = BRUKL_HVACMonitoring
        nc.Name = Name
        nc.HeatingCircuit = HeatingCircuit.Clone(nc, srcs, renews, grps)
        nc.DHWCircuit = DHWCircuit.Clone(nc, srcs, renews, grps)
        nc.HeatingCircuit.Port.Parent = nc.DHWCircuit.Exchanger
        nc.InitComponents()
        nc.CircuitLength = CircuitLength
        Return nc
    End Function

    ''' <summary>
    ''' Reads a solved TPD document: rebinds each part to its TPD component, splits CHP generation
    ''' and demand hour by hour between heating and DHW, and gathers result containers. As a side
    ''' effect it rewrites both boilers' custom profiles with the shares computed here.
    ''' </summary>
    Public Overrides Function RetrieveResults(doc As TPD.TPDDoc) As Collections.ObjectModel.Collection(Of ResultContainer)
        Dim pp1 As TPD.PlantRoom = doc.EnergyCentre.GetPlantRoom(1)
        ' Matches by GUID across the document's first plant room, counting from 1. Each test is
        ' independent, so an unmatched component is skipped and a part with no match keeps its
        ' previous TPDObject.
        For cmpc = 1 To pp1.GetComponentCount()
            Dim cmp As TPD.PlantComponent = pp1.GetComponent(cmpc)
            Dim g As String = GetComponentGUID(cmp)
            If g = hcircField.Boiler.GUID Then hcircField.Boiler.TPDObject = cmp
            If g = hcircField.BoilerPump.GUID Then hcircField.BoilerPump.TPDObject = cmp
            If g = hcircField.CHP.GUID Then hcircField.CHP.TPDObject = cmp
            If g = hcircField.CHPPump.GUID Then hcircField.CHPPump.TPDObject = cmp
            If g = dcircField.Pump.GUID Then dcircField.Pump.TPDObject = cmp
            If g = dcircField.Boiler.GUID Then dcircField.Boiler.TPDObject = cmp
            If g = hcircField.HeatGroup.GUID Then hcircField.HeatGroup.TPDObject = cmp
            If g = dcircField.DHWGroup.GUID Then dcircField.DHWGroup.TPDObject = cmp
            If g = hcircField.HeatExchanger.GUID Then hcircField.HeatExchanger.TPDObject = cmp
            If g = dcircField.Exchanger.GUID Then dcircField.Exchanger.TPDObject = cmp
        Next

        Dim pchp As TPD.CHP = DirectCast(hcircField.CHP.TPDObject, TPD.CHP)
        Dim phex As TPD.HeatExchanger = DirectCast(hcircField.HeatExchanger.TPDObject, TPD.HeatExchanger)
        Dim pdhwx As TPD.HeatExchanger = DirectCast(dcircField.Exchanger.TPDObject, TPD.HeatExchanger)

        ' These arrays are read at hc + 1 below, so hours are taken from indices 1 to 8760. Side 2
        ' of the heating exchanger and side 1 of the DHW exchanger are the sides used.
        Dim hexint As Array = pchp.GetInputPipe(1, 1).GetTempHourly()
        Dim hexoutt As Array = pchp.GetOutputPipe(1, 1).GetTempHourly()
        Dim hxint As Array = phex.GetInputPipe(2, 1).GetTempHourly()
        Dim hxoutt As Array = phex.GetOutputPipe(2, 1).GetTempHourly()
        Dim dhxint As Array = pdhwx.GetInputPipe(1, 1).GetTempHourly()
        Dim dhxoutt As Array = pdhwx.GetOutputPipe(1, 1).GetTempHourly()

        ' chpgens(0) is the generation container used for the split; chpgens(1) is added at the
        ' end.
        Dim hbdm As Collection(Of ResultContainer) = HeatingCircuit.Boiler.GetDemand
        Dim dbdm As Collection(Of ResultContainer) = DHWCircuit.Boiler.GetDemand
        Dim chpdm As ResultContainer = HeatingCircuit.CHP.GetDemand
        Dim chpgens As Collection(Of ResultContainer) = HeatingCircuit.CHP.GetResults
        Dim chpgen As ResultContainer = chpgens(0)

        ' Each array holds 8760 hourly values at indices 0 to 8759 and starts at zero.
        Dim dhw(8759) As Single
        Dim h(8759) As Single
        Dim dhwdmd(8759) As Single
        Dim hd(8759) As Single

        For hc As Integer = 0 To 8759
            ' The CHP temperature rise is taken as all the heat it delivers, and each exchanger's
            ' temperature drop as the part passed to that side. For example, a rise of 20, a
            ' heating drop of 12 and a DHW drop of 8 give fractions 0.6 and 0.4, so a generation
            ' of 50 splits into 30 for heating and 20 for DHW.
            Dim chpdhwdt As Double = hexoutt(hc + 1) - hexint(hc + 1)
            Dim hxdelta As Double = hxint(hc + 1) - hxoutt(hc + 1)
            Dim dhxdelta As Double = dhxint(hc + 1) - dhxoutt(hc + 1)

            ' When the CHP shows no rise, or a fall, that hour's shares stay zero. The demand
            ' arrays also keep their initial zero, and no division takes place.
            If (chpdhwdt > 0) Then
                Dim ph As Double = hxdelta / chpdhwdt
                Dim pdhw As Double = dhxdelta / chpdhwdt
                h(hc) = chpgen.Values(hc) * ph
                dhw(hc) = chpgen.Values(hc) * pdhw
                hd(hc) = chpdm.Values(hc) * ph
                dhwdmd(hc) = chpdm.Values(hc) * pdhw
            Else
                h(hc) = 0
                dhw(hc) = 0
            End If

        Next

        Dim rch As New Collection(Of ResultContainer)

        ' The DHW and heating shares are reported against the CHP fuel source, while the heating
        ' demand share carries no fuel source.
        Dim chpdhw As ResultContainer = New ResultContainer(HeatingCircuit.CHP, ResultCategoryType.CHPDHWConsumption, HeatingCircuit.CHP.FuelSource, dhw)
        Dim chph As ResultContainer = New ResultContainer(HeatingCircuit.CHP, ResultCategoryType.CHPHeatingConsumption, HeatingCircuit.CHP.FuelSource, h)
        Dim chpdd As ResultContainer = New ResultContainer(HeatingCircuit.CHP, ResultCategoryType.HeatingDemand, Nothing, hd)

        rch.Add(chpdhw)
        rch.Add(chph)
        rch.Add(chpdd)

        ' Boiler result containers are relabelled in place, so heating and DHW boiler consumption
        ' stay distinct in the returned collection.
        Dim bh As Collection(Of ResultContainer) = hcircField.Boiler.GetResults
        For Each rc As ResultContainer In bh
            rc.Type = ResultCategoryType.BoilerHeatingConsumption
            rch.Add(rc)
        Next
        Dim bd As Collection(Of ResultContainer) = dcircField.Boiler.GetResults
        For Each rc As ResultContainer In bd
            rc.Type = ResultCategoryType.BoilerDHWConsumption
            rch.Add(rc)
        Next

        ' The annual CHP-served demand on each side is the sum of the hourly demand shares.
        Dim chpdhwgen As Double = 0
        Dim chphgen As Double = 0
        For hc As Integer = 0 To 8759
            chpdhwgen += dhwdmd(hc)
            chphgen += hd(hc)
        Next

        ' totbd sums the DHW boiler's annual demand, and prop holds that demand
        ' per profile. Add throws if two containers share the same profile.
        Dim totbd As Double = 0
        Dim prop As New Dictionary(Of compBoilerProfile, Double)
        For Each rc As ResultContainer In dbdm
            totbd += rc.GetAnnualValue
            prop.Add(rc.Obj, rc.GetAnnualValue)
        Next
        ' totbh and propd hold the same figures for the heating boiler. Only these demand
        ' containers are also added to the results.
        Dim totbh As Double = 0
        Dim propd As New Dictionary(Of compBoilerProfile, Double)
        For Each rc As ResultContainer In hbdm
            totbh += rc.GetAnnualValue
            propd.Add(rc.Obj, rc.GetAnnualValue)
            rch.Add(rc)
        Next

        ' CHP shares are percentages of the combined CHP and boiler demand on each side, left at
        ' zero when that total is zero. Example: 300 from the CHP and 700 from the DHW boiler give
        ' a total of 1000 and a CHP share of 30.
        Dim totdhw As Double = chpdhwgen + totbd
        Dim totheat As Double = chphgen + totbh
        Dim chpperc As Double = 0
        Dim chpheatperc As Double = 0
        If totdhw <> 0 Then chpperc = (chpdhwgen / (totdhw)) * 100.0
        If totheat <> 0 Then chpheatperc = (chphgen / (totheat)) * 100.0

        ' Each boiler's custom profiles are cleared and rebuilt: first an entry for the CHP's
        ' share, using the CHP fuel source, then a copy of each regular profile.
        dcircField.Boiler.CustomBoilerProfiles.Clear()
        Dim bp As New compBoilerProfile(dcircField.Boiler)
        bp.Capacity = chpperc
        bp.FuelSource = HeatingCircuit.CHP.FuelSource
        bp.IsHeatPump = False
        bp.Name = RM.GetString("LBL_CHPOriginatedBoiler")
        dcircField.Boiler.CustomBoilerProfiles.Add(bp)

        hcircField.Boiler.CustomBoilerProfiles.Clear()
        Dim bp1 As New compBoilerProfile(hcircField.Boiler)
        bp1.Capacity = chpheatperc
        bp1.FuelSource = HeatingCircuit.CHP.FuelSource
        bp1.IsHeatPump = False
        bp1.Name = RM.GetString("LBL_CHPOriginatedBoiler")
        hcircField.Boiler.CustomBoilerProfiles.Add(bp1)

        ' Each regular profile's capacity is its demand over the same combined total. With the
        ' figures above, a single profile gets 70, which with the CHP's 30 makes 100. prop(bp0)
        ' needs a demand container for every profile in BoilerProfiles, since the dictionary
        ' lookup throws on a missing key.
        For Each bp0 As compBoilerProfile In DHWCircuit.Boiler.BoilerProfiles
            Dim bpval As Double = 0
            If totbd <> 0 Then bpval = (prop(bp0) / totdhw) * 100.0
            Dim bp0a As compBoilerProfile = bp0.Copy
            bp0a.Capacity = bpval
            DHWCircuit.Boiler.CustomBoilerProfiles.Add(bp0a)
        Next

        For Each bp0 As compBoilerProfile In HeatingCircuit.Boiler.BoilerProfiles
            Dim bpval As Double = 0
            If totbh <> 0 Then bpval = (propd(bp0) / totheat) * 100.0
            Dim bp0a As compBoilerProfile = bp0.Copy
            bp0a.Capacity = bpval
            HeatingCircuit.Boiler.CustomBoilerProfiles.Add(bp0a)
        Next

        ' Pump and group results are added after the CHP and boiler containers.
        rch.Add(chpgens(1))           'Add electricity container
        rch.Add(hcircField.BoilerPump.GetResults)
        rch.Add(hcircField.CHPPump.GetResults)
        rch.Add(hcircField.HeatGroup.GetResults)
        rch.Add(dcircField.DHWGroup.GetResults)
        rch.Add(dcircField.Pump.GetResults)
        Return rch
    End Function

    ''' <summary>
    ''' Drawing extent of the circuit; every position set in Export lies inside it.
    ''' </summary>
    Public Overrides ReadOnly Property Size() As Point
        Get
            Return New Point(440, 540)
        End Get
    End Property

    ' Load/save
    Public Overrides Sub Serialise(ByVal node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise(Of hcircBoilerCHPPort)("hcirc", hcircField, Me)
        node.Serialise(Of dcircBoilerExch)("dcirc", dcircField, Me)
    End Sub

    ''' <summary>
    ''' With a parent, the whole transfer is handed to it. Otherwise group settings are applied only
    ''' when their Set flag is True, and boiler settings go only to the heating boiler, not the DHW
    ''' boiler. If any step throws, the base version runs after whatever was already applied.
    ''' </summary>
    Public Overrides Sub ApplyPropertyTransferStorePlant(ptsp As PropertyTransferStorePlant)
        If Parent IsNot Nothing Then
            Parent.ApplyPropertyTransferStorePlant(ptsp)
        Else
            Try
                If ptsp.HeatingGroupSet Then
                    HeatingCircuit.HeatGroup.DistributionEfficiency = ptsp.HeatingGroupDistributionEfficiency
                    HeatingCircuit.HeatGroup.DistributionHeatLoss = ptsp.HeatingGroupDistributionLoss
                    HeatingCircuit.HeatGroup.UseDistributionHeatLossProfile = ptsp.HeatingGroupUseDistributionHeatLossProfile
                End If
                If ptsp.DHWGroupSet Then
                    DHWCircuit.DHWGroup.DistributionEfficiency = ptsp.DHWGroupDistributionEfficiency
                    DHWCircuit.DHWGroup.DistributionHeatLoss = ptsp.DHWGroupDistributionLoss
                    DHWCircuit.DHWGroup.UseDistributionHeatLossProfile = ptsp.DHWGroupUseDistributionHeatLossProfile
                End If
                If ptsp.BoilerSet Then
                    HeatingCircuit.Boiler.ControlStrategy = ptsp.BoilerControlStrategy
                    HeatingCircuit.Boiler.NewDistrictHeating = ptsp.BoilerNewDistrictHeating
                    HeatingCircuit.Boiler.SetBoilerProfiles(ptsp.BoilerProfiles.profiles)
                    HeatingCircuit.Boiler.SetCustomBoilerProfiles(ptsp.BoilerCustomProfiles.profiles)
                    HeatingCircuit.Boiler.SupplyTempReset = ptsp.BoilerSupplyTempReset
                End If
            Catch ex As Exception
                DBGMSG("Something went wrong")
                MyBase.ApplyPropertyTransferStorePlant(ptsp)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the apply method: with a parent it returns the parent's store. Otherwise it marks
    ''' all three sections as set and captures, from the heating boiler and both groups, the same
    ''' fields the apply method restores. Any exception falls back to the base store.
    ''' </summary>
    Public Overrides Function CreatePropertyTransferStorePlant() As PropertyTransferStorePlant
        If Parent IsNot Nothing Then
            Return Parent.CreatePropertyTransferStorePlant
        Else
            Try
                Dim ptsp As New PropertyTransferStorePlant
                ptsp.HeatingGroupSet = True
                ptsp.HeatingGroupUseDistributionHeatLossProfile = HeatingCircuit.HeatGroup.UseDistributionHeatLossProfile
                ptsp.HeatingGroupDistributionLoss = HeatingCircuit.HeatGroup.DistributionHeatLoss
                ptsp.HeatingGroupDistributionEfficiency = HeatingCircuit.HeatGroup.DistributionEfficiency
                ptsp.DHWGroupSet = True
                ptsp.DHWGroupUseDistributionHeatLossProfile = DHWCircuit.DHWGroup.UseDistributionHeatLossProfile
                ptsp.DHWGroupDistributionLoss = DHWCircuit.DHWGroup.DistributionHeatLoss
                ptsp.DHWGroupDistributionEfficiency = DHWCircuit.DHWGroup.DistributionEfficiency
                ptsp.BoilerSet = True
                ptsp.BoilerControlStrategy = HeatingCircuit.Boiler.ControlStrategy
                ptsp.BoilerNewDistrictHeating = HeatingCircuit.Boiler.NewDistrictHeating
                ptsp.BoilerProfiles = New compBoiler.BoilerProfilesObject(HeatingCircuit.Boiler.Profiles)
                ' Reuses the project of the regular profiles object built on the line above, so it
                ' must be created second.
                ptsp.BoilerCustomProfiles = New compBoiler.BoilerProfilesObject(ptsp.BoilerProfiles.Project, HeatingCircuit.Boiler.CustomBoilerProfiles)
                ptsp.BoilerSupplyTempReset = HeatingCircuit.Boiler.SupplyTempReset
                Return ptsp
            Catch ex As Exception
                DBGMSG("Something went wrong")
                Return MyBase.CreatePropertyTransferStorePlant()
            End Try
        End If
    End Function

End Class
