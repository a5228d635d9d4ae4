' Combines a heating circuit (boiler plus CHP) and a DHW circuit (boiler, exchanger, tank) into
' one circuit. The heating side's port is the DHW exchanger's left port, so CHP heat reaches both
' services. Construction builds both subcircuits and registers their components. Export writes
' them into a TPD plant room, then positions, names and wires the controllers. RetrieveResults
' relinks the TPD objects by GUID, splits CHP output between DHW and heating by hourly pipe
' temperature differences, and rewrites both boilers' custom profiles from the annual shares.
' Clone, Serialise and the property-transfer pair all work through the two subcircuit fields.
Imports System.Collections.ObjectModel

Public Class hdcircBoilerCHPTank
    Inherits BaseCircuit
    ''' <summary>
    ''' Builds both subcircuits through Init but attaches no heating or DHW group here.
    ''' </summary>
    Public Sub New(pl As Plantroom)
        MyBase.New(pl)
        Init()
    End Sub
    ''' <summary>
    ''' Init, and therefore InitComponents, runs before the groups exist, so the group-to-circuit
    ''' links are made by hand below.
    ''' </summary>
    Public Sub New(pl As Plantroom, heatgrp As HeatGroup, dhwgrp As DHWGroup)
        MyBase.New(pl)
        Init()
        ' The casing differs from the HeatingCircuit property, but VB names are case-insensitive,
        ' so this is the same property.
        Heatingcircuit.HeatGroup = heatgrp
        DHWCircuit.DHWGroup = dhwgrp
        heatgrp.Circuit = Heatingcircuit
        dhwgrp.Circuit = DHWCircuit
        ' Each group is added to the plant room only when it is absent, so passing an already
        ' registered group adds no duplicate.
        If Not PlantRoom.HeatGroups.Contains(heatgrp) Then PlantRoom.HeatGroups.Add(heatgrp)
        If Not PlantRoom.DHWGroups.Contains(dhwgrp) Then PlantRoom.DHWGroups.Add(dhwgrp)
    End Sub

    ''' <summary>
    ''' The DHW subcircuit is created first because the heating subcircuit's port is taken from its
    ''' exchanger's left port. Both subcircuits therefore share that one port object.
    ''' </summary>
    Private Sub Init()
        Name = RM.GetString("LBL_NewHeatingAndDHWCircuit")
        dcircField = New dcircBoilerExchTank(Me)
        hcircField = New hcircBoilerCHPPort(Me)
        hcircField.Port = dcircField.Exchanger.LeftPort
        hcircField.Port.PortNumber = 1
        ' DHW priority on the heating side matches the CHP being sized from DHW just below.
        hcircField.Priority = tpdxEnums.PriorityType.DHW
        hcircField.BoilerPump.Name = RM.GetString("LBL_HeatSideBoilerPump")
        hcircField.CHPPump.Name = RM.GetString("LBL_HeatSideCHPPump")
        dcircField.PrimaryPump.Name = RM.GetString("LBL_DHWSidePump")
        dcircField.SecondaryPump.Name = RM.GetString("LBL_DHWGroupPump")
        ' GroupType is reset to zero and then built up by addition, so the CHP carries the DHW and
        ' Heating values summed, the same total that GroupTypes returns.
        hcircField.CHP.GroupType = 0
        hcircField.CHP.GroupType += tpdxEnums.GroupType.DHW
        hcircField.CHP.GroupType += tpdxEnums.GroupType.Heating
        hcircField.CHP.SizeMethod = tpdxEnums.CHPSizeMethod.DHW
        hcircField.CHP.SizeFraction = 1.0
        hcircField.Boiler.GroupType = 0
        hcircField.Boiler.GroupType += tpdxEnums.GroupType.Heating
        ' These 71 setpoints on both boilers and both exchangers are written again onto the TPD
        ' objects in Export.
        hcircField.Boiler.Setpoint = 71.0
        dcircField.Boiler.GroupType = 0
        dcircField.Boiler.GroupType += tpdxEnums.GroupType.DHW
        dcircField.Boiler.Setpoint = 71.0
        dcircField.Boiler.MinTemp = 60.0
        ' The heating exchanger's bypass and setpoint are on the left and the DHW exchanger's are
        ' on the right. Export sets the matching TPD setpoint positions.
        hcircField.HeatExchanger.Bypass = tpdxEnums.HeatExchangerBypassType.Left
        hcircField.HeatExchanger.Setpoint = 71
        hcircField.HeatExchanger.SetpointPosition = tpdxEnums.HeatExchangerBypassType.Left
        dcircField.Exchanger.Bypass = tpdxEnums.HeatExchangerBypassType.Right
        dcircField.Exchanger.Setpoint = 71
        dcircField.Exchanger.SetpointPosition = tpdxEnums.HeatExchangerBypassType.Right
        InitComponents()
    End Sub

    ''' <summary>
    ''' Rebuilds Components from scratch in a fixed order: CHP, boiler, pumps, tank, then DHW
    ''' boiler. The exchangers and groups are not in the list. When a group is attached, it is
    ''' pointed back at its subcircuit, which Clone relies on after swapping in new subcircuits.
    ''' </summary>
    Public Overrides Sub InitComponents()
        Components.Clear()
        Components.Add(hcircField.CHP)
        Components.Add(hcircField.Boiler)
        Components.Add(hcircField.CHPPump)
        Components.Add(hcircField.BoilerPump)
        Components.Add(dcircField.PrimaryPump)
        Components.Add(dcircField.SecondaryPump)
        Components.Add(dcircField.Tank)
        Components.Add(dcircField.Boiler)
        If hcircField.HeatGroup IsNot Nothing AndAlso hcircField.HeatGroup IsNot Nothing Then hcircField.HeatGroup.Circuit = hcircField
        If dcircField.DHWGroup IsNot Nothing AndAlso dcircField.DHWGroup IsNot Nothing Then dcircField.DHWGroup.Circuit = dcircField
    End Sub

    Public Overrides ReadOnly Property Type As tpdxEnums.CircuitType
        Get
            Return tpdxEnums.CircuitType.HD_BoilerCHPTank
        End Get
    End Property

    ''' <summary>
    ''' Detaches and removes both groups; the DHW group goes through RemoveDHWGroup and the heating
    ''' group straight from the list. Export and RetrieveResults dereference both groups, so they
    ''' expect new groups to be attached after this.
    ''' </summary>
    Public Overrides Sub Clear()
        If dcircField.DHWGroup IsNot Nothing Then
            dcircField.DHWGroup.Circuit = Nothing
            PlantRoom.RemoveDHWGroup(dcircField.DHWGroup)
        End If
        dcircField.DHWGroup = Nothing
        If hcircField.HeatGroup IsNot Nothing Then
            hcircField.HeatGroup.Circuit = Nothing
            If PlantRoom.HeatGroups.Contains(hcircField.HeatGroup) Then
                PlantRoom.HeatGroups.Remove(hcircField.HeatGroup)
            End If
        End If
        hcircField.HeatGroup = Nothing
    End Sub

    <System.ComponentModel.Browsable(False)>
    Public Overrides ReadOnly Property GroupTypes() As Integer
        Get
            ' A fixed sum of the DHW and Heating values, matching the value Init gives the CHP's
            ' GroupType.
            Return 0 + tpdxEnums.GroupType.DHW + tpdxEnums.GroupType.Heating
        End Get
    End Property

    ''' <summary>
    ''' The setter only swaps the reference and does not relink groups or components; Clone follows
    ''' its assignments with InitComponents for that reason.
    ''' </summary>
    Dim hcircField As hcircBoilerCHPPort = Nothing
    Public Property HeatingCircuit As hcircBoilerCHPPort
        Get
            Return hcircField
        End Get
        Set(value As hcircBoilerCHPPort)
            hcircField = value
        End Set
    End Property
    Dim dcircField As dcircBoilerExchTank = Nothing
    Public Property DHWCircuit As dcircBoilerExchTank
        Get
            Return dcircField
        End Get
        Set(value As dcircBoilerExchTank)
            dcircField = value
        End Set
    End Property

    ''' <summary>
    ''' The subcircuit exports run first because the TPDObject references read below are only used
    ''' after them.
    ''' </summary>
    Public Overrides Sub Export(plnt As TPD.PlantRoom, offset As Point)
        DHWCircuit.Export(plnt, offset)
        HeatingCircuit.Export(plnt, offset)
        Dim boil As TPD.MultiBoiler = DHWCircuit.Boiler.TPDObject
        Dim ex1 As TPD.HeatExchanger = DHWCircuit.Exchanger.TPDObject
        Dim chp As TPD.CHP = HeatingCircuit.CHP.TPDObject
        ' Every placement is relative to offset, so the whole circuit moves as one block.
        chp.SetPosition(offset.X + 0, offset.Y + 210)
        HeatingCircuit.CHPPump.TPDObject.SetPosition(offset.X + 100, offset.Y + 200)
        HeatingCircuit.HeatExchanger.TPDObject.SetPosition(offset.X + 200, offset.Y + 160)
        HeatingCircuit.Boiler.TPDObject.SetPosition(offset.X + 160, offset.Y + 20)
        HeatingCircuit.BoilerPump.TPDObject.SetPosition(offset.X + 250, offset.Y + 10)
        HeatingCircuit.HeatGroup.TPDObject.SetPosition(offset.X + 360, offset.Y + 0)
        chp.SetDirection(TPD.tpdDirection.DIR_LEFT)
        HeatingCircuit.CHPPump.TPDObject.SetDirection(TPD.tpdDirection.DIR_LEFT)
        HeatingCircuit.HeatExchanger.TPDObject.SetDirection(TPD.tpdDirection.DIR_RIGHT)
        HeatingCircuit.Boiler.TPDObject.SetDirection(TPD.tpdDirection.DIR_LEFT)
        HeatingCircuit.BoilerPump.TPDObject.SetDirection(TPD.tpdDirection.DIR_LEFT)
        HeatingCircuit.HeatGroup.TPDObject.SetDirection(TPD.tpdDirection.DIR_LEFT)
        ' Under LCUKBR the CHP and DHW boiler each get a UKBR DHW design condition. Otherwise the
        ' value 2 is ORed into the DHW boiler's flags, leaving its other bits as they were.
        If LCUKBR() Then
            chp.Duty.AddDesignCondition(GetUKBRDHWDesignCondition(plnt.GetEnergyCentre))
            boil.Duty.AddDesignCondition(GetUKBRDHWDesignCondition(plnt.GetEnergyCentre))
        Else
            boil.Flags = boil.Flags Or 2
        End If
        ' The CHP setpoint of 200, boiler delta T of 11 and the 71 setpoints are fixed values
        ' written on every export.
        chp.Setpoint.Value = 200
        boil.DesignDeltaT = 11
        boil.Setpoint.Value = 71
        ex1.Setpoint.Value = 71

        Dim heatpmp As TPD.Pump
        Dim dhwpmp As TPD.Pump
        Dim primpmp As TPD.Pump
        Dim dhwg As TPD.DHWGroup
        Dim ex2 As TPD.HeatExchanger
        heatpmp = HeatingCircuit.BoilerPump.TPDObject
        dhwpmp = DHWCircuit.SecondaryPump.TPDObject
        primpmp = DHWCircuit.PrimaryPump.TPDObject
        dhwg = DHWCircuit.DHWGroup.TPDObject
        ex2 = DHWCircuit.Exchanger.TPDObject
        Dim cbp As TPD.Pipe
        ' The tank's outlet pipe is the sensor for the UKBR controller. The DHW group's outlet
        ' pipe (cbp2) is the sensor for the non-UKBR one.
        cbp = DHWCircuit.Tank.TPDObject.GetOutputPipe(1, 1)

        Dim hgrp As TPD.HeatingGroup
        Dim cb As TPD.MultiBoiler
        Dim cp As TPD.Pump
        Dim sk As TPD.HeatExchanger
        hgrp = HeatingCircuit.HeatGroup.TPDObject
        cb = HeatingCircuit.Boiler.TPDObject
        cp = HeatingCircuit.CHPPump.TPDObject
        sk = HeatingCircuit.HeatExchanger.TPDObject

        Dim cbp2 As TPD.Pipe
        cbp2 = dhwg.GetOutputPipe(1, 1)

        ' Heating-side parts take their names from the heating subcircuit's name and DHW-side
        ' parts from the DHW subcircuit's name.
        chp.Name = FmtStr("FMT_NameCHP", HeatingCircuit.Name)
        cp.Name = FmtStr("FMT_NameCHPPump", HeatingCircuit.Name)
        sk.Name = FmtStr("FMT_NameHeatingCircuitExchanger", HeatingCircuit.Name)
        cb.Name = FmtStr("FMT_NameBackupHeatingBoiler", HeatingCircuit.Name)
        heatpmp.Name = FmtStr("FMT_NameHeatingPump", HeatingCircuit.Name)
        hgrp.Name = FmtStr("FMT_NameHeatingCollection", HeatingCircuit.Name)
        ex2.Name = FmtStr("FMT_NameDHWCircuitExchanger", DHWCircuit.Name)
        boil.Name = FmtStr("FMT_NameBackupDHWBoiler", DHWCircuit.Name)
        dhwg.Name = FmtStr("FMT_NameDHWCollection", DHWCircuit.Name)



        ' A second setpoint of 189 goes on both exchangers, on the same sides used in Init.
        ex2.SetpointPosition = TPD.tpdExchangerPosition.EXCH_POS_RIGHT
        ex2.Setpoint2.Value = 189

        sk.SetpointPosition = TPD.tpdExchangerPosition.EXCH_POS_LEFT
        sk.Setpoint2.Value = 189

        ' Four controllers are always created. ct6 or ct10 exists depending on LCUKBR, and ct7
        ' exists only with the timer switch, so those three stay Nothing otherwise and are guarded
        ' wherever they are used.
        Dim ct2 As TPD.PlantController = plnt.AddController
        Dim ct3 As TPD.PlantController = plnt.AddController
        Dim ct5 As TPD.PlantController = plnt.AddController
        Dim ct4 As TPD.PlantController = plnt.AddController
        Dim ct6 As TPD.PlantController = Nothing
        Dim ct7 As TPD.PlantController = Nothing
        Dim ct10 As TPD.PlantController = Nothing
        ' The UKBR controller senses the tank outlet, follows the DHW group's occupancy schedule
        ' and uses a high-temperature setup of 57 with 2, plus fixed setback values. When
        ' GLOBAL_UKBR_DHW_PUMPS_LOAD_DAYS_ONLY is set, the secondary pump also gets that schedule.
        If LCUKBR() Then
            ct10 = plnt.AddController
            Dim cta As TPD.PlantSensorArc = ct10.AddSensorArc(cbp)
            ct10.SetPosition(offset.X + 400, offset.Y + 230)
            ct10.SensorArc1 = cta
            Dim ps As TPD.PlantSchedule
            ps = dhwg.GenerateScheduleOccupancy(-1)
            ct10.SetSchedule(ps)
            SetupWSCtrl(ct10, tpdxEnums.WSCtrlSetup.TempHighZero, 57, 2)
            ct10.SetbackBand = 1
            ct10.SetbackGradient = 1
            ct10.SetbackMax = 1
            ct10.SetbackMin = 0
            ct10.SetbackSetpoint = 150
            If GLOBAL_UKBR_DHW_PUMPS_LOAD_DAYS_ONLY Then
                DHWCircuit.SecondaryPump.TPDObject.SetSchedule(ps)
            End If
        Else
            ' Without UKBR, ct6 senses the DHW group outlet instead, with a low-temperature setup
            ' of 10 and 0.
            ct6 = plnt.AddController
            Dim cta As TPD.PlantSensorArc = ct6.AddSensorArc(cbp2)
            ct6.SetPosition(offset.X + 400, offset.Y + 230)
            ct6.SensorArc1 = cta
            SetupWSCtrl(ct6, tpdxEnums.WSCtrlSetup.TempLowZero, 10, 0)
        End If

        ' The resulting tree: ct2 controls the CHP pump and chains to ct4 and ct3. ct3 controls
        ' the heating boiler pump. ct4 controls the DHW primary pump and chains to ct5, and also
        ' to ct10 under UKBR.
        ct3.AddControlArc(heatpmp)
        ct2.AddControlArc(cp)
        ct4.AddChainArc(ct5)
        ct2.AddChainArc(ct4)
        ct2.AddChainArc(ct3)
        ct4.AddControlArc(primpmp)
        If LCUKBR() Then
            ct4.AddChainArc(ct10)
        End If

        ' With the timer switch, ct7 drives the secondary pump under capacity control and chains
        ' to ct5, plus ct6 when not UKBR. Without it, ct6 drives the pump directly when not UKBR.
        ' Under UKBR with no timer switch, nothing here adds a control arc to that pump.
        If DHWCircuit.SecondaryCirculationTimerSwitch Then
            ct7 = plnt.AddController
            ct7.AddChainArc(ct5)
            ct7.AddControlArc(dhwpmp)
            If Not LCUKBR() Then
                ct7.AddChainArc(ct6)
            End If
            ct7.SetPosition(offset.X + 380, offset.Y + 160)
            ct7.ControlType = TPD.tpdControlType.CONT_CAPACITY
        Else
            If Not LCUKBR() Then
                ct6.AddControlArc(dhwpmp)
            End If
        End If
        ' ct5 senses the DHW group and ct3 the heating group. Both are set up below as load
        ' controllers with 0.1 values.
        Dim sa1 As TPD.PlantSensorArc = ct5.AddSensorArcToComponent(dhwg, 1)
        Dim sa2 As TPD.PlantSensorArc = ct3.AddSensorArcToComponent(hgrp, 1)

        ct2.SetPosition(offset.X + 150, offset.Y + 250)
        ct5.SetPosition(offset.X + 460, offset.Y + 420)
        ct3.SetPosition(offset.X + 300, offset.Y + 60)
        If ct7 IsNot Nothing Then ct7.SetPosition(offset.X + 430, offset.Y + 380)
        If ct6 IsNot Nothing Then ct6.SetPosition(offset.X + 400, offset.Y + 420)
        ct4.SetPosition(offset.X + 150, offset.Y + 400)

        ' ct2 and ct4 sit at the top of the chains and use load control.
        ct2.ControlType = TPD.tpdControlType.CONT_LOAD
        ct4.ControlType = TPD.tpdControlType.CONT_LOAD


        ct5.SensorArc1 = sa1
        SetupWSCtrl(ct5, tpdxEnums.WSCtrlSetup.Load, 0.1, 0.1) 'Use the flowrate if available else use 0.1
        ct3.SensorArc1 = sa2
        SetupWSCtrl(ct3, tpdxEnums.WSCtrlSetup.Load, 0.1, 0.1)

        ' Day types are 1-based. Every controller that was created receives every day type from
        ' the energy centre calendar.
        Dim dayt As TPD.PlantDayType
        Dim i As Integer
        For i = 1 To plnt.GetEnergyCentre.GetCalendar.GetDayTypeCount()
            dayt = plnt.GetEnergyCentre.GetCalendar.GetDayType(i)
            ct2.AddDayType(dayt)
            ct3.AddDayType(dayt)
            ct5.AddDayType(dayt)
            If ct7 IsNot Nothing Then ct7.AddDayType(dayt)
            If ct6 IsNot Nothing Then ct6.AddDayType(dayt)
            If ct10 IsNot Nothing Then ct10.AddDayType(dayt)
            ct4.AddDayType(dayt)
        Next
    End Sub

    ''' <summary>
    ''' The new instance's constructor builds default subcircuits, which are then replaced by clones
    ''' of this one's. The dictionaries map the original fuel sources, renewables and groups to
    ''' their copies.
    ''' </summary>
    Public Overrides Function Clone(pl As Plantroom, srcs As Dictionary(Of IFuelSource, IFuelSource), renews As Dictionary(Of Renewable, Renewable), grps As Dictionary(Of BaseGroup, BaseGroup)) As BaseCircuit
        Dim cc2 As New hdcircBoilerCHPTank(pl)
        cc2.BRUKL_HVACMonitoring = Me.BRUKL_HVACMonitoring
        cc2.Name = Name
        cc2.HeatingCircuit = DirectCast(HeatingCircuit.Clone(cc2, srcs, renews, grps), hcircBoilerCHPPort)
        cc2.DHWCircuit = DirectCast(DHWCircuit.Clone(cc2, srcs, renews, grps), dcircBoilerExchTank)
        ' The cloned heating port must belong to the cloned DHW exchanger, because in the original
        ' the heating port is that exchanger's left port.
        cc2.HeatingCircuit.Port.Parent = cc2.DHWCircuit.Exchanger
        ' Rebuilds the component list from the cloned subcircuits and points their groups back at
        ' them.
        cc2.InitComponents()
        cc2.CircuitLength = CircuitLength
        Return cc2
    End Function


    ''' <summary>
    ''' The first loop rebinds every tracked component's TPDObject to the plant-room-1 component
    ''' with the same GUID. Components with no match are ignored, and tracked objects with no match
    ''' keep their previous TPDObject.
    ''' </summary>
    Public Overrides Function RetrieveResults(doc As TPD.TPDDoc) As ObjectModel.Collection(Of ResultContainer)
        Dim plant As TPD.PlantRoom = (DirectCast(doc.EnergyCentre, TPD.IEnergyCentre)).GetPlantRoom(1)
        Dim n As Integer
        For n = 1 To plant.GetComponentCount
            Dim c As TPD.PlantComponent = plant.GetComponent(n)
            Dim compGuid As String = GetComponentGUID(c)
            If compGuid = HeatingCircuit.Boiler.GUID Then
                HeatingCircuit.Boiler.TPDObject = c
            End If
            If compGuid = HeatingCircuit.BoilerPump.GUID Then
                HeatingCircuit.BoilerPump.TPDObject = c
            End If
            If compGuid = HeatingCircuit.CHP.GUID Then
                HeatingCircuit.CHP.TPDObject = c
            End If
            If compGuid = HeatingCircuit.CHPPump.GUID Then
                HeatingCircuit.CHPPump.TPDObject = c
            End If
            If compGuid = DHWCircuit.PrimaryPump.GUID Then
                DHWCircuit.PrimaryPump.TPDObject = c
            End If
            If compGuid = DHWCircuit.SecondaryPump.GUID Then
                DHWCircuit.SecondaryPump.TPDObject = c
            End If
            If compGuid = DHWCircuit.Boiler.GUID Then
                DHWCircuit.Boiler.TPDObject = c
            End If
            If compGuid = HeatingCircuit.HeatGroup.GUID Then
                HeatingCircuit.HeatGroup.TPDObject = c
            End If
            If compGuid = DHWCircuit.DHWGroup.GUID Then
                DHWCircuit.DHWGroup.TPDObject = c
            End If
            If compGuid = HeatingCircuit.HeatExchanger.GUID Then
                HeatingCircuit.HeatExchanger.TPDObject = c
            End If
            If compGuid = DHWCircuit.Exchanger.GUID Then
                DHWCircuit.Exchanger.TPDObject = c
            End If
            If compGuid = DHWCircuit.Tank.GUID Then
                DHWCircuit.Tank.TPDObject = c
            End If
        Next
        Dim cC As TPD.CHP = HeatingCircuit.CHP.TPDObject

        Dim hex1 As TPD.HeatExchanger = HeatingCircuit.HeatExchanger.TPDObject
        Dim thex1 As TPD.HeatExchanger = DHWCircuit.Exchanger.TPDObject

        ' The hourly temperature arrays are read with index jj+1, so hour jj maps to element jj+1.
        Dim pricw1t As Array = cC.GetInputPipe(1, 1).GetTempHourly()
        Dim pricw2t As Array = cC.GetOutputPipe(1, 1).GetTempHourly()
        Dim seccw1t As Array = hex1.GetInputPipe(2, 1).GetTempHourly()
        Dim seccw2t As Array = hex1.GetOutputPipe(2, 1).GetTempHourly()
        Dim deccw1t As Array = thex1.GetInputPipe(1, 1).GetTempHourly()
        Dim deccw2t As Array = thex1.GetOutputPipe(1, 1).GetTempHourly()

        Dim beng As Collection(Of ResultContainer) = HeatingCircuit.Boiler.GetDemand
        Dim beng2 As Collection(Of ResultContainer) = DHWCircuit.Boiler.GetDemand
        Dim chpdemd As ResultContainer = HeatingCircuit.CHP.GetDemand
        Dim chpres As Collection(Of ResultContainer) = HeatingCircuit.CHP.GetResults()
        Dim ccres As ResultContainer = chpres(0)

        ' One value per hour for 8760 hours. Fresh arrays start at zero, which is what the demand
        ' arrays keep in hours the split skips.
        Dim ldload(8759) As Single
        Dim ldHload(8759) As Single
        Dim ldHload2(8759) As Single
        Dim ldloadh(8759) As Single
        Dim loadfrac As Double, hloadfrac As Double
        Dim jj As Integer
        Dim flcw As Double, fhcw As Double
        ' flcw is the CHP's temperature rise, fhcw the DHW exchanger's drop on side 1, and hhcw
        ' the heating exchanger's drop on side 2. For example, a rise of 10, DHW drop 4 and
        ' heating drop 6 give fractions 0.4 and 0.6, so 50 of consumption splits into 20 DHW and
        ' 30 heating. The fractions are not forced to sum to 1. A rise of zero or less gives that
        ' hour no share.
        For jj = 0 To 8759
            flcw = pricw2t(jj + 1) - pricw1t(jj + 1)
            fhcw = deccw1t(jj + 1) - deccw2t(jj + 1)
            Dim hhcw As Double = seccw1t(jj + 1) - seccw2t(jj + 1)
            If flcw > 0 Then
                loadfrac = fhcw / flcw
                hloadfrac = hhcw / flcw
                ldload(jj) = ccres.Values(jj) * loadfrac
                ldloadh(jj) = ccres.Values(jj) * hloadfrac
                ldHload2(jj) = chpdemd.Values(jj) * loadfrac
                ldHload(jj) = chpdemd.Values(jj) * hloadfrac
            Else
                ldload(jj) = 0
                ldloadh(jj) = 0
            End If
        Next
        Dim c2 As New Collection(Of ResultContainer)
        ' Three containers are built: DHW consumption, heating consumption and heating demand. The
        ' DHW demand share (ldHload2) is not returned but feeds the DHW total below.
        Dim r4 As ResultContainer = New ResultContainer(HeatingCircuit.CHP, ResultCategoryType.CHPDHWConsumption, HeatingCircuit.CHP.FuelSource, ldload)
        Dim r5 As ResultContainer = New ResultContainer(HeatingCircuit.CHP, ResultCategoryType.CHPHeatingConsumption, HeatingCircuit.CHP.FuelSource, ldloadh)
        Dim r6 As ResultContainer = New ResultContainer(HeatingCircuit.CHP, ResultCategoryType.HeatingDemand, Nothing, ldHload) 'Heating load on CHP
        c2.Add(r4)
        c2.Add(r5)
        c2.Add(r6)

        ' The returned boiler result containers are retyped in place, heating boiler as heating
        ' consumption and DHW boiler as DHW consumption, before being added.
        Dim cbr As Collection(Of ResultContainer) = HeatingCircuit.Boiler.GetResults()
        For Each r As ResultContainer In cbr
            r.Type = ResultCategoryType.BoilerHeatingConsumption
            c2.Add(r)
        Next
        Dim cbrd As Collection(Of ResultContainer) = DHWCircuit.Boiler.GetResults()
        For Each r As ResultContainer In cbrd
            r.Type = ResultCategoryType.BoilerDHWConsumption
            c2.Add(r)
        Next

        ' Annual totals of the CHP demand shares for DHW (phget) and heating (chpht).
        Dim phget As Double = 0
        Dim chpht As Double = 0
        Dim hh As Integer
        For hh = 0 To 8759
            phget += ldHload2(hh)
            chpht += ldHload(hh)
        Next
        ' Per-profile annual boiler demand is keyed by each container's profile object, and Add
        ' throws if two containers share one. Only the heating boiler's demand containers are also
        ' added to the returned results.
        Dim dhwBoilerAnnualTot As Double = 0
        Dim dhwBoilerProf As New Dictionary(Of compBoilerProfile, Double)
        For Each rc As ResultContainer In beng2
            dhwBoilerAnnualTot += rc.GetAnnualValue
            dhwBoilerProf.Add(rc.Obj, rc.GetAnnualValue)
        Next
        Dim chpBoilerAnnualTot As Double = 0
        Dim chpBoilerProf As New Dictionary(Of compBoilerProfile, Double)
        For Each rc As ResultContainer In beng
            chpBoilerAnnualTot += rc.GetAnnualValue
            chpBoilerProf.Add(rc.Obj, rc.GetAnnualValue)
            c2.Add(rc)
        Next
        ' Shares are percentages of each service's total. For example, phget 300 and DHW boiler
        ' demand 700 give dhwCHPFrac 30. A zero total leaves the share at 0.
        Dim dhwtot As Double = phget + dhwBoilerAnnualTot
        Dim heattot As Double = chpht + chpBoilerAnnualTot
        Dim dhwCHPFrac As Double = 0
        Dim heatCHPFrac As Double = 0
        If dhwtot <> 0 Then dhwCHPFrac = phget / dhwtot * 100
        If heattot <> 0 Then heatCHPFrac = chpht / heattot * 100

        'Add two new boiler profiles to contain the CHP generated profiles.  
        DHWCircuit.Boiler.CustomBoilerProfiles.Clear()
        ' The custom profiles are rebuilt on each call. First comes a CHP-originated profile whose
        ' Capacity holds the CHP percentage and which uses the CHP's fuel source.
        Dim cbpdhw As New compBoilerProfile(DHWCircuit.Boiler)
        cbpdhw.Capacity = dhwCHPFrac
        cbpdhw.FuelSource = HeatingCircuit.CHP.FuelSource
        cbpdhw.IsHeatPump = False
        cbpdhw.Name = RM.GetString("LBL_CHPOriginatedBoiler")
        DHWCircuit.Boiler.CustomBoilerProfiles.Add(cbpdhw)

        HeatingCircuit.Boiler.CustomBoilerProfiles.Clear()
        Dim cbphw As New compBoilerProfile(Me.HeatingCircuit.Boiler)
        cbphw.Capacity = heatCHPFrac
        cbphw.FuelSource = HeatingCircuit.CHP.FuelSource
        cbphw.IsHeatPump = False
        cbphw.Name = RM.GetString("LBL_CHPOriginatedBoiler")
        HeatingCircuit.Boiler.CustomBoilerProfiles.Add(cbphw)

        ' Each boiler profile is copied with Capacity set to its share of the same total.
        ' Continuing the example, a profile with 700 gets 70, so together with the CHP profile the
        ' shares sum to 100.
        For Each cbp As compBoilerProfile In DHWCircuit.Boiler.BoilerProfiles
            Dim profperc As Double = 0
            ' Every entry in BoilerProfiles needs a demand container from GetDemand whenever the
            ' total is non-zero, otherwise the dictionary lookup throws.
            If dhwBoilerAnnualTot <> 0 Then profperc = dhwBoilerProf(cbp) / dhwtot * 100
            Dim cbp2 As compBoilerProfile = cbp.Copy
            cbp2.Capacity = profperc
            DHWCircuit.Boiler.CustomBoilerProfiles.Add(cbp2)
        Next
        For Each cbp As compBoilerProfile In HeatingCircuit.Boiler.BoilerProfiles
            Dim profperc As Double = 0
            If chpBoilerAnnualTot <> 0 Then profperc = chpBoilerProf(cbp) / heattot * 100
            Dim cbp2 As compBoilerProfile = cbp.Copy
            cbp2.Capacity = profperc
            HeatingCircuit.Boiler.CustomBoilerProfiles.Add(cbp2)
        Next

        ' The CHP's second result container is passed through unchanged, followed by the pump and
        ' group results.
        c2.Add(chpres(1))
        c2.Add(HeatingCircuit.BoilerPump.GetResults)
        c2.Add(HeatingCircuit.CHPPump.GetResults)
        c2.Add(HeatingCircuit.HeatGroup.GetResults)
        c2.Add(DHWCircuit.DHWGroup.GetResults)
        c2.Add(DHWCircuit.PrimaryPump.GetResults)
        c2.Add(DHWCircuit.SecondaryPump.GetResults)
        Return c2
    End Function


    Public Overrides ReadOnly Property Size As Point
        Get
            ' A fixed footprint for the combined circuit drawing.
            Return New Point(440, 540)
        End Get
    End Property


    ''' <summary>
    ''' The base properties are written first, then the two subcircuits under the "hcirc" and
    ''' "dcirc" keys, with this circuit passed alongside.
    ''' </summary>
    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise(Of hcircBoilerCHPPort)("hcirc", hcircField, Me)
        node.Serialise(Of dcircBoilerExchTank)("dcirc", dcircField, Me)
    End Sub

    ''' <summary>
    ''' A circuit with a Parent hands the transfer upward and stops. Otherwise each section is
    ''' applied only when its Set flag is true. Only the heating boiler receives boiler settings;
    ''' the DHW boiler is left as it is.
    ''' </summary>
    Public Overrides Sub ApplyPropertyTransferStorePlant(ptsp As PropertyTransferStorePlant)
        If Parent IsNot Nothing Then Parent.ApplyPropertyTransferStorePlant(ptsp) : Return
        Try
            If ptsp.HeatingGroupSet Then
                With Me.HeatingCircuit.HeatGroup
                    .DistributionEfficiency = ptsp.HeatingGroupDistributionEfficiency
                    .DistributionHeatLoss = ptsp.HeatingGroupDistributionLoss
                    .UseDistributionHeatLossProfile = ptsp.HeatingGroupUseDistributionHeatLossProfile
                End With
            End If

            If ptsp.DHWGroupSet Then
                With Me.DHWCircuit.DHWGroup
                    .DistributionEfficiency = ptsp.DHWGroupDistributionEfficiency
                    .DistributionHeatLoss = ptsp.DHWGroupDistributionLoss
                    .UseDistributionHeatLossProfile = ptsp.DHWGroupUseDistributionHeatLossProfile
                End With
            End If

            If ptsp.BoilerSet Then
                With Me.HeatingCircuit.Boiler
                    .ControlStrategy = ptsp.BoilerControlStrategy
                    .NewDistrictHeating = ptsp.BoilerNewDistrictHeating
                    .SetBoilerProfiles(ptsp.BoilerProfiles.profiles)
                    .SetCustomBoilerProfiles(ptsp.BoilerCustomProfiles.profiles)
                    .SupplyTempReset = ptsp.BoilerSupplyTempReset
                End With
            End If

            If ptsp.TankSet Then
                With Me.DHWCircuit.Tank
                    .HeatLossForInsulationSizing = ptsp.TankDesignHeatLoss
                    .InsulationSizeType = ptsp.TankHeatLossMethod
                    .Height = ptsp.TankHeight
                    .InsulationConductivity = ptsp.TankInsulationConductivity
                    .InsulationThickness = ptsp.TankInsulationThickness
                    .Volume = ptsp.TankVolume
                End With
            End If

            If ptsp.SecondarySet Then
                With Me.DHWCircuit
                    .BRUKLGroupPumpPeakPower = ptsp.SecondaryPumpPower
                    .SecondaryCirculationTimerSwitch = ptsp.SecondaryTimerSwitch
                End With
            End If
        Catch ex As Exception
            ' Settings applied before the exception stay in place when the base implementation
            ' then runs.
            DBGMSG("Something went wrong")
            MyBase.ApplyPropertyTransferStorePlant(ptsp)
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors ApplyPropertyTransferStorePlant, with every Set flag true, boiler data from the
    ''' heating boiler only and tank and secondary data from the DHW side.
    ''' </summary>
    Public Overrides Function CreatePropertyTransferStorePlant() As PropertyTransferStorePlant
        If Parent IsNot Nothing Then Return Parent.CreatePropertyTransferStorePlant
        Try
            Dim ptsp As New PropertyTransferStorePlant
            With ptsp
                .HeatingGroupSet = True
                .HeatingGroupUseDistributionHeatLossProfile = Me.HeatingCircuit.HeatGroup.UseDistributionHeatLossProfile
                .HeatingGroupDistributionLoss = Me.HeatingCircuit.HeatGroup.DistributionHeatLoss
                .HeatingGroupDistributionEfficiency = Me.HeatingCircuit.HeatGroup.DistributionEfficiency
                .DHWGroupSet = True
                .DHWGroupUseDistributionHeatLossProfile = Me.DHWCircuit.DHWGroup.UseDistributionHeatLossProfile
                .DHWGroupDistributionLoss = Me.DHWCircuit.DHWGroup.DistributionHeatLoss
                .DHWGroupDistributionEfficiency = Me.DHWCircuit.DHWGroup.DistributionEfficiency
                .BoilerSet = True
                .BoilerControlStrategy = Me.HeatingCircuit.Boiler.ControlStrategy
                .BoilerNewDistrictHeating = Me.HeatingCircuit.Boiler.NewDistrictHeating
                .BoilerProfiles = New compBoiler.BoilerProfilesObject(Me.HeatingCircuit.Boiler.Profiles)
                ' BoilerProfiles is assigned on the line above, so its Project is available for
                ' building the custom profiles object here.
                .BoilerCustomProfiles = New compBoiler.BoilerProfilesObject(.BoilerProfiles.Project, Me.HeatingCircuit.Boiler.CustomBoilerProfiles)
                .BoilerSupplyTempReset = Me.HeatingCircuit.Boiler.SupplyTempReset
                .TankSet = True
                .TankDesignHeatLoss = Me.DHWCircuit.Tank.HeatLossForInsulationSizing
                .TankHeatLossMethod = Me.DHWCircuit.Tank.InsulationSizeType
                .TankHeight = Me.DHWCircuit.Tank.Height
                .TankInsulationConductivity = Me.DHWCircuit.Tank.InsulationConductivity
                .TankInsulationThickness = Me.DHWCircuit.Tank.InsulationThickness
                .TankVolume = Me.DHWCircuit.Tank.Volume
                .SecondarySet = True
                .SecondaryPumpPower = Me.DHWCircuit.BRUKLGroupPumpPeakPower
                .SecondaryTimerSwitch = Me.DHWCircuit.SecondaryCirculationTimerSwitch
            End With
            Return ptsp
        Catch ex As Exception
            ' Any failure while reading the subcircuits returns the base implementation's store
            ' instead.
            DBGMSG("Something went wrong")
            Return MyBase.CreatePropertyTransferStorePlant
        End Try
    End Function

End Class
