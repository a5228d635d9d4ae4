' Models a VRF HVAC system as one sysVRFMember per zone, each holding a DX cooling coil, a heating
' coil, a terminal fan and fresh-air and terminal flow rates. The Zones setter and AddZone keep
' the member list matched to the zone list. Export writes to a TPD plant room in one of two ways.
' When LaunchClient is UKBRStudio, ExportUKBR builds one system per member with ducts, fans and
' controllers. Otherwise, ExportOther builds one system whose single zone sits in a component
' group multiplied by the member count. Clone, the property transfer store and Serialise copy,
' share and reload member settings, and each of them calls InitComponents after changing the
' component fields.
Imports CYDAFEN
Imports System.ComponentModel

Imports TPD

Public Class sysVRF
    Inherits HVACSystem
    Dim rm As Resources.ResourceManager = My.Resources.ResourceManager
    Sub New()
    End Sub

    <OurCategory("LBL_System")>
    <Browsable(False)>
    Public Overrides ReadOnly Property Type As tpdxEnums.SystemType
        Get
            Return tpdxEnums.SystemType.sysVRF
        End Get
    End Property

    <Browsable(False)>
    Public Overrides ReadOnly Property TypeStr As String
        Get
            Return rm.GetString("LBL_VRFWithNaturalVentilation")
        End Get
    End Property

    <OurCategory("LBL_System")>
    <Browsable(False)>
    Public Overrides Property Zones As Collections.ObjectModel.Collection(Of Zone)
        Get
            Return ZonesField
        End Get
        Set(value As Collections.ObjectModel.Collection(Of Zone))
            MyBase.Zones = value
            ' Now delete all the members whose zones aren't in the list
            For i = Members.Count - 1 To 0 Step -1
                Dim crt As sysVRFMember = Members(i)
                If Not Zones.Contains(crt.Zone) Then
                    Members.Remove(crt)
                End If
            Next
            ' Now cycle through the zones, and add any missing zones
            For i = Zones.Count - 1 To 0 Step -1
                Dim crt As Zone = Zones(i)
                crt.System = Me
                Dim Found As Boolean = False
                For j = 0 To Members.Count - 1
                    If Members(j).Zone Is crt Then
                        Found = True
                        Exit For
                    End If
                Next
                If Not Found Then
                    ' Ooops, zone isn't a member
                    Dim new_mem As New sysVRFMember(Me)
                    new_mem.Zone = crt
                    Members.Add(new_mem)
                End If
            Next
        End Set
    End Property

    ''' <summary>
    ''' Adding a zone already in the list does nothing. A new zone gets a member only if none refers
    ''' to it yet, matched by reference.
    ''' </summary>
    Public Overrides Sub AddZone(_zone As Zone)
        If Not Zones.Contains(_zone) Then
            Zones.Add(_zone)
            _zone.System = Me
            ' Do we have a member for this zone?
            Dim found As Boolean = False
            For i = 0 To Members.Count - 1
                If Members(i).Zone Is _zone Then
                    found = True
                    Exit For
                End If
            Next

            If Not found Then
                ' Create one
                Dim mem As New sysVRFMember(Me)
                mem.Zone = _zone
                If Members.Count > 0 Then
                    ' For the VRF, the settings of the first member are copied to the new member,
                    ' including the description, the coils, the flow rates and the fan.
                    Dim mem_to_copy_from As sysVRFMember = Members.First()
                    mem.Description = mem_to_copy_from.Description
                    ' The copies are cloned with no group or design-condition maps, so the groups
                    ' of the first member are re-attached by reference just below.
                    mem.HeatingCoil = mem_to_copy_from.HeatingCoil.Clone(Me, Nothing, Nothing, Nothing)
                    mem.CoolingCoil = mem_to_copy_from.CoolingCoil.Clone(Me, Nothing, Nothing, Nothing)
                    mem.FreshAirFlowRate = mem_to_copy_from.FreshAirFlowRate
                    mem.TerminalFlowRate = mem_to_copy_from.TerminalFlowRate
                    mem.Fan = mem_to_copy_from.Fan.Clone(Me, Nothing, Nothing, Nothing)
                    If Not mem_to_copy_from.HeatingCoil.HeatingGroup Is Nothing Then
                        mem.HeatingCoil.HeatingGroup = mem_to_copy_from.HeatingCoil.HeatingGroup
                    End If
                    If Not mem_to_copy_from.CoolingCoil.CoolGroup Is Nothing Then
                        mem.CoolingCoil.CoolGroup = mem_to_copy_from.CoolingCoil.CoolGroup
                    End If
                    If Not mem_to_copy_from.Fan.ElecGroup Is Nothing Then
                        mem.Fan.ElecGroup = mem_to_copy_from.Fan.ElecGroup
                    End If

                    ' Rebuilds the member's Components list so that it holds the newly cloned
                    ' coils and fan rather than the ones created by the constructor.
                    mem.InitComponents()

                    mem.HeatingCoil.ParentObject = Me
                    mem.CoolingCoil.ParentObject = Me
                    mem.Zone.System = Me
                End If
                Members.Add(mem)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Selects the export layout by launch client. ExportUKBR gives each member its own system, and
    ''' ExportOther gives one grouped system.
    ''' </summary>
    Public Overrides Sub Export(doc As TPDDoc, plant As TPD.PlantRoom)
        If LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Then
            ExportUKBR(doc, plant)
        Else
            ExportOther(doc, plant)
        End If

    End Sub

    ''' <summary>
    ''' Builds, for each member, a fresh-air fan path and a terminal path. The duct order is fa_j1,
    ''' fa_fan, term_j1, cooling coil, heating coil, terminal fan, zone, then term_j2. From term_j2,
    ''' air recirculates to term_j1 and exhausts to fa_j2. The cooling coil and the heating coil
    ''' each get a controller that senses the zone.
    ''' </summary>
    Public Sub ExportUKBR(doc As TPDDoc, plant As TPD.PlantRoom)
        Dim sys As TPD.System = Nothing
        Dim y As Integer = 50
        Dim x As Integer = 0

        ' With UKBRStudio, the system is created per member inside the loop instead. With any
        ' other client, all members share this one system.
        If LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio Then
            sys = plant.AddSystem()
            GUID = sys.GUID
            sys.Multiplicity = Multiplicity
            sys.Name = TypeStr + " - " + Name
        End If

        For Each mem As sysVRFMember In Members
            If LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Then
                sys = plant.AddSystem()
                mem.GUID = sys.GUID
                sys.Multiplicity = mem.Multiplicity
                sys.Name = TypeStr + " - " + mem.Zone.Name
                ' Each per-member system starts its layout afresh, so every zone is placed at
                ' (630, 70).
                y = 70
                x = 0
            End If
            Dim fa_j1 As TPD.Junction = Nothing
            Dim fa_j2 As TPD.Junction = Nothing
            Dim term_j1 As TPD.Junction = Nothing
            Dim term_j2 As TPD.Junction = Nothing

            Dim hcoil As TPD.HeatingCoil = Nothing
            Dim ccoil As TPD.CoolingCoil = Nothing
            Dim fa_fan As TPD.Fan = Nothing
            Dim term_fan As TPD.Fan = Nothing
            Dim sys_zone As TPD.SystemZone = Nothing
            Dim ttu_controller As TPD.Controller = Nothing
            Dim fa_controller As TPD.Controller = Nothing

            ' Put in the zone
            sys_zone = mem.Zone.Export(sys, True)
            ' Clears only the loop flag bit and keeps every other flag on the exported zone.
            sys_zone.Flags = sys_zone.Flags And (Not tpdSystemZoneFlags.tpdSystemZoneFlagLoop)

            ' If VRF all of the ducts come out of the zone
            ' Ducts to the left, conns to the right

            fa_j1 = sys.AddJunction
            fa_j2 = sys.AddJunction
            fa_fan = sys.AddFan
            term_j1 = sys.AddJunction
            term_j2 = sys.AddJunction

            hcoil = mem.HeatingCoil.Export(sys, True)
            ccoil = mem.CoolingCoil.Export(sys, True)
            term_fan = sys.AddFan
            ttu_controller = sys.AddController
            fa_controller = sys.AddController

            hcoil.SetPosition(480, 90)
            ccoil.SetPosition(440, 90)
            term_fan.SetPosition(520, 90)

            ttu_controller.SetPosition(590, 130)
            fa_controller.SetPosition(610, 150)


            term_j1.SetPosition(360, 100)
            term_j2.SetPosition(360, 200)
            fa_j1.SetPosition(100, 110)
            fa_j2.SetPosition(100, 200)
            fa_fan.SetPosition(240, 100)

            fa_j2.SetDirection(tpdDirection.tpdDirectionLeft)
            term_j2.SetDirection(tpdDirection.tpdDirectionLeft)

            sys.AddDuct(fa_j1, 1, fa_fan, 1)

            sys.AddDuct(fa_fan, 1, term_j1, 1)

            sys.AddDuct(term_j1, 1, ccoil, 1)

            sys.AddDuct(ccoil, 1, hcoil, 1)

            sys.AddDuct(hcoil, 1, term_fan, 1)

            sys.AddDuct(term_fan, 1, sys_zone, 1)

            ' The zone-to-term_j2 duct is kept so that it can be given routing nodes further down.
            Dim fa_duct As tpd.Duct = sys.AddDuct(sys_zone, 1, term_j2, 1)

            sys.AddDuct(term_j2, 1, term_j1, 1)
            sys.AddDuct(term_j2, 1, fa_j2, 1)

            ' Add the Terminal Fan
            term_fan.Pressure = 1000

            term_fan.DesignFlowRate.Value = mem.TerminalFlowRate

            term_fan.HeatGainFactor = 0
            term_fan.OverallEfficiency.Value = 1.0

            ' Add the controllers
            Dim hcoil_carc As tpd.ControlArc = ttu_controller.AddControlArc(hcoil)
            ' The fresh-air controller drives the cooling coil and the terminal controller drives
            ' the heating coil. Both take their sensor arc from zone port 1.
            Dim ccoil_carc As tpd.ControlArc = fa_controller.AddControlArc(ccoil)
            Dim sensor_carc As tpd.SensorArc = ttu_controller.AddSensorArcToComponent(sys_zone, 1)
            Dim sensor_carc1 As tpd.SensorArc = fa_controller.AddSensorArcToComponent(sys_zone, 1)
            hcoil_carc.AddNode(490, 140)
            ccoil_carc.AddNode(450, 160)
            sensor_carc1.AddNode(645, 160)
            sensor_carc.AddNode(645, 140)

            fa_controller.Band = 1
            fa_controller.ControlType = tpdControlType.tpdControlType1Sided
            ' Both controllers are one-sided with output between 0 and 1. The fresh-air controller
            ' has gradient +1 and the terminal controller has gradient -1, so their outputs move
            ' in opposite directions as the sensed value rises.
            fa_controller.Gradient = 1
            fa_controller.Max = 1
            fa_controller.Min = 0
            fa_controller.SensorArc1 = sensor_carc1
            ' This needs to be set last as a weird bug on the TPD.dll
            fa_controller.SensorType = tpdSensorType.tpdSensorTypeDewPointTemperature
            fa_controller.SensorPresetType = tpdSensorPresetType.tpdSensorPresetTypeSpaceDB


            ttu_controller.Band = 1
            ttu_controller.ControlType = tpdControlType.tpdControlType1Sided
            ttu_controller.Gradient = -1
            ttu_controller.Max = 1
            ttu_controller.Min = 0
            ttu_controller.SensorArc1 = sensor_carc
            ' This needs to be set last as a weird bug on the TPD.dll
            ttu_controller.SensorType = tpdSensorType.tpdSensorTypeDewPointTemperature
            ttu_controller.SensorPresetType = tpdSensorPresetType.tpdSensorPresetTypeRADB

            Dim dt As PlantDayType
            ' Add dt EnvCon
            For i = 1 To doc.EnergyCentre.GetCalendar().GetDayTypeCount
                dt = doc.EnergyCentre.GetCalendar.GetDayType(i)
                fa_controller.AddDayType(dt)
                ttu_controller.AddDayType(dt)
            Next

            fa_duct.AddNode(730, 100)
            fa_duct.AddNode(730, 210)

            ' Stores the fresh-air fan so that ApplyOccupancySchedule can later attach a schedule
            ' to it. This happens only on this export path.
            mem.SetFAFanObject(fa_fan)
            fa_fan.Pressure = 1000

            fa_fan.DesignFlowRate.Value = mem.FreshAirFlowRate

            fa_fan.HeatGainFactor = 0

            fa_fan.OverallEfficiency.Value = 1.0

            ' Add the sync zone
            sys_zone.SetPosition(x + 630, y)
            y += 100
            If y > 2400 Then
                y = 50
                x += 150
            End If
        Next

    End Sub

    ''' <summary>
    ''' Exports a single system zone, places it in a component group and sets the group's
    ''' multiplicity to the member count. Each member's zone is then exported onto the group
    ''' component at the member's 1-based position.
    ''' </summary>
    Public Sub ExportOther(doc As TPDDoc, plant As TPD.PlantRoom)

        Dim sys As TPD.System = Nothing
        sys = plant.AddSystem()
        GUID = sys.GUID
        sys.Multiplicity = Multiplicity
        sys.Name = TypeStr + " - " + Name
        'Export the zone, and the ducting
        Dim z As TPD.SystemZone = sys.AddSystemZone

        ' Ducts to the left, conns to the right
        z.SetPosition(630, 50)
        'Create the comp grp
        Dim grp As TPD.ComponentGroup = sys.AddGroup(New TPD.SystemComponent() {z}, Nothing)
        ' Set the multiplicty on the group
        grp.SetMultiplicity(Members.Count)

        For Each mem As sysVRFMember In Members
            ' IndexOf gives a 0-based position, so with 3 members the zones map to components 1, 2
            ' and 3.
            Dim t As TPD.SystemZone = mem.Zone.Export(grp.GetComponent(Members.IndexOf(mem) * 1 + 1), False)
            ' For the DXCoilUnit
            ' DB & Flow Rate come from the zone
            ' Fan Pressure, EC from the zone (currently)
            Dim dxcoilunit As TPD.DXCoilUnit = New compFanCoilUnit(mem, mem.Fan, mem.HeatingCoil, mem.CoolingCoil, tpdxEnums.ZoneCompPositionType.Terminal, True).Export(t, True)
            t.Flags = t.Flags And (Not tpdSystemZoneFlags.tpdSystemZoneFlagLoop)

            ' Only a Sized fan links the coils' design conditions to the unit flow rate. In that
            ' case both size values of the zone flow rate take the fan's sizing delta T.
            If mem.Fan.FanType = tpdxEnums.FanType.Sized Then
                If mem.HeatingCoil.DesignCondition IsNot Nothing Then
                    dxcoilunit.DesignFlowRate.AddDesignCondition(mem.HeatingCoil.DesignCondition.TPDObject)
                End If
                If mem.CoolingCoil.DesignCondition IsNot Nothing Then
                    dxcoilunit.DesignFlowRate.AddDesignCondition(mem.CoolingCoil.DesignCondition.TPDObject)
                End If
                ' Delta T for the flow rate setting
                t.FlowRate.SizeValue1 = mem.Fan.SizingDeltaT
                t.FlowRate.SizeValue2 = mem.Fan.SizingDeltaT
            End If
            dxcoilunit.ZonePosition = tpdZoneComponentPosition.tpdZoneComponentPositionLoad

        Next
    End Sub


    ''' <summary>
    ''' Zones are remapped through zoneLookup by GUID, and any GUID missing from the dictionary
    ''' throws. Setting ret.Zones creates the new members. Each new member is then matched to an
    ''' original member by zone GUID, and its coils and fan are cloned using the group and
    ''' design-condition maps.
    ''' </summary>
    Public Overrides Function Clone(zoneLookup As Dictionary(Of String, Zone), grps As Dictionary(Of BaseGroup, BaseGroup), dcs As Dictionary(Of DesignCondition, DesignCondition)) As HVACSystem
        Dim ret As New sysVRF()

        ret.Description = Description
        ret.Multiplicity = Multiplicity
        ret.Name = Name
        ret.GUID = GUID
        ret.ExcludeFromExport = ExcludeFromExport
        Dim z As New Collections.ObjectModel.Collection(Of Zone)()
        For Each crt_zone In Zones
            z.Add(zoneLookup(crt_zone.GUID))
        Next
        ret.Zones = z
        For Each mem As sysVRFMember In ret.Members
            Dim orig_mem As sysVRFMember = FindMemberByGUID(mem.Zone.GUID)
            mem.Description = orig_mem.Description
            mem.HeatingCoil = orig_mem.HeatingCoil.Clone(ret, Nothing, dcs, grps)
            mem.CoolingCoil = orig_mem.CoolingCoil.Clone(ret, Nothing, dcs, grps)
            mem.FreshAirFlowRate = orig_mem.FreshAirFlowRate
            mem.TerminalFlowRate = orig_mem.TerminalFlowRate
            mem.Fan = orig_mem.Fan.Clone(ret, Nothing, dcs, grps)
            ' This must follow the field assignments so that Components refers to the cloned coils
            ' and fan.
            mem.InitComponents()

            mem.HeatingCoil.ParentObject = ret
            mem.CoolingCoil.ParentObject = ret
            mem.Fan.ParentObject = ret
            mem.Zone.System = ret
        Next

        ' Regulation data is cloned only when it exists, so a missing object stays missing in the
        ' copy.
        If Not RegsObject Is Nothing Then
            ret.RegsObject = RegsObject.Clone
        End If

        Return ret
    End Function


    ''' <summary>
    ''' Reads the terminal fan settings from the first member only. With no members, Members(0)
    ''' throws and the Catch falls back to the base behaviour.
    ''' </summary>
    Public Overrides Sub UpdatePropertyTransferStore()
        Try
            Dim mem As sysVRFMember = Members(0)

            PropertyTransferStore.TerminalFanSet = True

            ' Update the Fans
            If mem.Fan.FanType = tpdxEnums.FanType.AirChangesPerHour Then
                PropertyTransferStore.TerminalFanFlowRateACH = mem.Fan.FlowRateACH
            ElseIf mem.Fan.FanType = tpdxEnums.FanType.LitrePerSecPerMetreSq Then
                PropertyTransferStore.TerminalFanFlowPerArea = mem.Fan.FlowRatePerMetreSq
            ElseIf mem.Fan.FanType <> tpdxEnums.FanType.Sized Then
                PropertyTransferStore.TerminalFanFlowRate = mem.Fan.FlowRate
            End If
            PropertyTransferStore.TerminalFanSFP = mem.Fan.SFP
            PropertyTransferStore.TerminalFanHeatGain = mem.Fan.HeatGainFactor
            PropertyTransferStore.TerminalFanFlowSizeType = mem.Fan.FanType

            ' if Studio then copy into non UKBR properties
            If LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Then
                PropertyTransferStore.AmendForUKBR()
            End If

        Catch
            MyBase.UpdatePropertyTransferStore()
        End Try

    End Sub

    ''' <summary>
    ''' Pushes the stored fan settings onto every member's fan, and does so only when TerminalFanSet
    ''' is True. Any exception falls back to the base implementation.
    ''' </summary>
    Public Overrides Sub ApplyPropertyTransferStore()
        Dim pts As PropertyTransferStore

        Try
            pts = PropertyTransferStore
            If pts.TerminalFanSet Then
                For Each mem As sysVRFMember In Members

                    ' The FA Fan and Fan Details
                    ' And the TTU Fan and Fan Details (have to be same fan type)
                    mem.Fan.SFP = pts.TerminalFanSFP
                    ' Comparing a Double with Nothing compares it with 0, so a zero flow value
                    ' leaves the member's existing value unchanged.
                    If pts.TerminalFanFlowRateACH <> Nothing Then
                        mem.Fan.FlowRateACH = pts.TerminalFanFlowRateACH
                    End If
                    If pts.TerminalFanFlowRate <> Nothing Then
                        mem.Fan.FlowRate = pts.TerminalFanFlowRate
                    End If
                    If pts.TerminalFanFlowPerArea <> Nothing Then
                        mem.Fan.FlowRatePerMetreSq = pts.TerminalFanFlowPerArea
                    End If
                    mem.Fan.HeatGainFactor = pts.TerminalFanHeatGain
                    mem.Fan.FanType = pts.TerminalFanFlowSizeType

                Next
            End If
        Catch ex As Exception
            ' Changed to base and to cope with Non UKBR
            MyBase.ApplyPropertyTransferStore()
        End Try

    End Sub
    ''' <summary>
    ''' After a read, InitComponents rebuilds the component list from the loaded fields.
    ''' </summary>
    Public Overrides Sub Serialise(node As XmlWrapper)
        ' Serialise
        ' Ids
        MyBase.Serialise(node)

        If node.Type = XmlWrapper.WRType.Read Then
            ' Project Specific Fans, et. IVF Only
            InitComponents()
        End If
    End Sub

End Class

''' <summary>
''' Stores the equipment for one zone of a sysVRF. The coil and fan fields are mirrored into
''' Components by InitComponents, which must run again after any of these fields is replaced.
''' </summary>
Public Class sysVRFMember
    Inherits HVACSystemMember
    Private CoolingCoilField As compCoolCoil = Nothing
    Private HeatingCoilField As compHeatCoil = Nothing
    Private FanField As compFan = Nothing
    Private FreshAirFlowRateField As Double = 0.0
    Private TerminalFlowRateField As Double = 0.0
    ' This is the fresh air fan, which feed into the AHU1
    Private FAFanObject As TPD.Fan = Nothing

    Private ZoneField As Zone = Nothing
    Dim rm As Resources.ResourceManager = My.Resources.ResourceManager

    Sub New()

    End Sub

    Sub New(bNotional As Boolean)
        Init(bNotional)

    End Sub

    ''' <summary>
    ''' The parent is assigned before Init, so that Init's single-zone check can see it.
    ''' </summary>
    Sub New(parent As sysVRF, Optional bNotional As Boolean = False)
        ParentField = parent
        Init(bNotional)
    End Sub

    ''' <summary>
    ''' Always creates both coils. Under UKBRStudio, the coils get terminal names and no fan is
    ''' made. Under any other client, the coils get DX names and a Sized fan with SFP 0.6 is
    ''' created.
    ''' </summary>
    Private Sub Init(bNotional As Boolean)
        CoolingCoilField = New compCoolCoil(Me)
        HeatingCoilField = New compHeatCoil(Me)

        If LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Then
            CoolingCoilField.Name = rm.GetString("LBL_TerminalCoolingCoil")
            HeatingCoilField.Name = rm.GetString("LBL_TerminalHeatingCoil")
        Else
            CoolingCoilField.Name = rm.GetString("LBL_DXCoil")
            HeatingCoilField.Name = rm.GetString("LBL_DXCoil")
            FanField = New compFan(Me, True, True, False)
            FanField.SFP = 0.6
            FanField.FanType = tpdxEnums.FanType.Sized

        End If

        InitComponents()

        'initialize for BRUKL
        If LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Then
            ' BRUKL defaults are applied only when the parent system has exactly one zone at
            ' construction time.
            If Parent IsNot Nothing AndAlso Parent.Zones.Count() = 1 Then
                InitBRUKL()
            End If
        End If
    End Sub

    Public Overrides Sub InitBRUKL()
        HVACType.Type = TPDx.hvacType.Smss
        PumpConfigType.Type = enumPumpConfig.CSP
        DemandControlType.Type = TPDx.DemandControlType.None
        CoolingConfigType.Type = hvacTypeCooling.SmsaciVRF
        DHWConfigType.Type = hvacTypeDHW.DFng
        HeatingConfigType.Type = hvacTypeHeating.BNBNG
        HeatSourceConfigType.Type = hvacHeatSource.LTHWb
        FanType.Type = hvacTypeFan.NBolufcurwa

    End Sub

    Overrides Sub InitSpecial(type As tpdxEnums.InitType)
        CoolingCoil.InitSpecial(type)
        HeatingCoil.InitSpecial(type)
    End Sub

    ''' <summary>
    ''' Clearing first keeps repeated calls from duplicating entries. The fan is listed only for
    ''' clients other than UKBRStudio, which matches Init creating it only there.
    ''' </summary>
    Public Overrides Sub InitComponents()
        Components.Clear()
        Components.Add(CoolingCoilField)
        Components.Add(HeatingCoilField)

        ' If desktop client
        If LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio Then
            Components.Add(FanField)
        End If

        MyBase.InitComponents()
    End Sub


    Public Sub SetFAFanObject(fan As TPD.Fan)
        FAFanObject = fan
    End Sub
    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_DXTerminalFan")>
    Public Property Fan As compFan
        Set(value As compFan)
            FanField = value
        End Set
        Get
            ' Creates the fan on first access, so callers get an object even under UKBRStudio,
            ' where Init leaves the field empty.
            If FanField Is Nothing Then
                FanField = New compFan(Me, True, True, False)
            End If
            Return FanField
        End Get
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_DXHeating")>
    Public Property HeatingCoil As compHeatCoil
        Set(value As compHeatCoil)
            HeatingCoilField = value
        End Set
        Get
            Return HeatingCoilField
        End Get
    End Property
    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_DXCooling")>
    Public Property CoolingCoil As compCoolCoil
        Set(value As compCoolCoil)
            CoolingCoilField = value
        End Set
        Get
            Return CoolingCoilField
        End Get
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_Zone")>
    Public Overrides Property Zone As Zone
        Get
            Return ZoneField
        End Get
        Set(value As Zone)
            ZoneField = value
        End Set
    End Property

    <Browsable(True)>
    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_FreshAirFlowRate")>
    Public Property FreshAirFlowRate As Double
        Set(value As Double)
            FreshAirFlowRateField = value
        End Set
        Get
            Return FreshAirFlowRateField
        End Get
    End Property

    <Browsable(True)>
    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_TerminalFlowRate")>
    Public Property TerminalFlowRate As Double
        Set(value As Double)
            TerminalFlowRateField = value
        End Set
        Get
            Return TerminalFlowRateField
        End Get
    End Property

    ''' <summary>
    ''' Applies the schedule to the fresh-air fan stored by ExportUKBR. Before that export, or after
    ''' ExportOther, the call does nothing.
    ''' </summary>
    Public Overrides Sub ApplyOccupancySchedule(sched As PlantSchedule)
        ' Our VRF system has no Occupancy level
        If Not FAFanObject Is Nothing Then
            FAFanObject.SetSchedule(sched)
        End If
    End Sub

    Sub SetZone(y As Zone)
        ZoneField = y
    End Sub
    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        ' Writes the raw fan field, not the Fan property, so a fan that was never created is not
        ' forced into existence here.
        node.Serialise(Of compCoolCoil)("CoolingCoil", CoolingCoilField)
        node.Serialise(Of compHeatCoil)("HeatingCoil", HeatingCoilField)
        node.Serialise(Of compFan)("Fan", FanField)
        node.Serialise("FreshAirFlowRate", FreshAirFlowRateField)
        node.Serialise("TerminalFlowRate", TerminalFlowRateField)
        ' The zone is stored as an index into TheProject.Zones, and on read SetZone assigns the
        ' matching zone back.
        node.SerialiseIndex(Of Zone)("Zone", TheProject.Zones, ZoneField, AddressOf SetZone)

        If node.Type = XmlWrapper.WRType.Read Then
            InitComponents()
        End If
    End Sub

End Class
