' Models an air-handling system with a fixed chain of plant components and one sysFATVAVMember per
' zone. The plant chain is an optional pre-heat coil, a heat exchanger, an optimiser or mixing
' box, cooling and heating coils, and supply and extract fans; each member holds its zone's
' damper, radiator and terminal fan. Zones and AddZone keep Members in step with the zone list.
' Clone, the property transfer store methods and Serialise copy or persist the same component
' fields. Export writes the equivalent plant network into a TPD document through ExportUKBR or
' ExportTraditional, each laying out ducts, controllers and a per-zone component group.
' InitComponents must run whenever a component field is replaced, so that the shared Components
' list points at the current objects.
Imports System.ComponentModel

Public Class sysFATVAV
    Inherits HVACSystem

    ''' <summary>
    ''' Plant components owned by this system. The constructor fills all but the pre-heat coil, and
    ''' InitComponents copies them into Components in a fixed order.
    ''' </summary>
    Private ExchangerField As compExchanger = Nothing
    Private FreshAirFanField As compFan = Nothing
    Private ExtractFanField As compFan = Nothing
    Private OptimiserField As compOptimiser = Nothing
    Private HeatingCoilField As compHeatCoil = Nothing
    Private CoolingCoilField As compCoolCoil = Nothing
    ''' <summary>
    ''' Starts as Nothing and is created on first read of PreHeatCoil or by Serialise. Code that may
    ''' run before then should use the property, not this field.
    ''' </summary>
    Private PreHeatCoilField As compPreHeat = Nothing

    ''' <summary>
    ''' Source of every localized component, controller and system label used below.
    ''' </summary>
    Private rm As Resources.ResourceManager = My.Resources.ResourceManager
    ''' <summary>
    ''' Builds default components: supply fan SFP 1.2, extract fan SFP 0.9, both sized, with names
    ''' from resources. InitComponents runs last so that Components holds these exact instances;
    ''' through the PreHeatCoil getter it also creates the pre-heat coil.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        ExchangerField = New compExchanger
        FreshAirFanField = New compFan(Me, False, True, False)
        ExtractFanField = New compFan(Me, False, True, False)
        OptimiserField = New compOptimiser()
        HeatingCoilField = New compHeatCoil(Me)
        CoolingCoilField = New compCoolCoil(Me)
        ExchangerField.Name = rm.GetString("LBL_Exchanger")
        FreshAirFanField.SFP = 1.2
        FreshAirFanField.Name = rm.GetString("LBL_FreshAirFan")
        ExtractFanField.SFP = 0.9
        ExtractFanField.Name = rm.GetString("LBL_ExtractFan")
        OptimiserField.Name = rm.GetString("LBL_MixingBox")
        HeatingCoilField.Name = rm.GetString("LBL_HeatingCoil")
        CoolingCoilField.Name = rm.GetString("LBL_CoolingCoil")
        FreshAirFanField.FanType = tpdxEnums.FanType.Sized
        ExtractFanField.FanType = tpdxEnums.FanType.Sized
        InitComponents()

    End Sub


    ''' <summary>
    ''' Fixed system kind for this class, hidden from property grids by Browsable(False).
    ''' </summary>
    <OurCategory("LBL_System"), Browsable(False)>
    Public Overrides ReadOnly Property Type() As tpdxEnums.SystemType
        Get
            Return tpdxEnums.SystemType.sysFATVAV
        End Get
    End Property

    <Browsable(False)>
    Public Overrides ReadOnly Property TypeStr() As String
        Get
            ' Localized display name; exports also use it as the prefix of the plant system name,
            ' followed by " - " and Name.
            Return rm.GetString("LBL_FATVAV")
        End Get
    End Property

    ''' <summary>
    ''' Rebuilds Components from the current fields in plant order, starting with the pre-heat coil,
    ''' then marks both main coils as having setpoints before the base class runs. Call it after any
    ''' component field is swapped, as Clone and Serialise do, or Components keeps the old objects.
    ''' </summary>
    Public Overrides Sub InitComponents()
        ' Cleared first so that repeated calls do not add the same components twice.
        Components.Clear()
        ' Goes through the property, so a missing pre-heat coil is created rather than Nothing
        ' being added.
        Components.Add(PreHeatCoil)
        Components.Add(ExchangerField)
        Components.Add(FreshAirFanField)
        Components.Add(ExtractFanField)
        Components.Add(OptimiserField)
        Components.Add(HeatingCoilField)
        Components.Add(CoolingCoilField)

        HeatingCoilField.HasSetpoint = True
        CoolingCoilField.HasSetpoint = True
        ' The base call comes after the list is filled and the flags are set, so it sees the final
        ' component set.
        MyBase.InitComponents()
    End Sub

    Public Overrides Sub InitSpecial(ByVal type As tpdxEnums.InitType)
        MyBase.InitSpecial(type)
    End Sub

    ''' <summary>
    ''' Lazily creates a default compPreHeat on read. Assigning Nothing is allowed, and the next
    ''' read replaces it with a fresh default.
    ''' </summary>
    Public Property PreHeatCoil() As compPreHeat
        Get
            If PreHeatCoilField Is Nothing Then PreHeatCoilField = New compPreHeat
            Return PreHeatCoilField
        End Get
        Set(ByVal value As compPreHeat)
            PreHeatCoilField = value
        End Set
    End Property

    ''' <summary>
    ''' Plain field accessors, as are those below. Assigning a new component does not update
    ''' Components, so follow it with InitComponents.
    ''' </summary>
    Public Property ExtractFan() As compFan
        Get
            Return ExtractFanField
        End Get
        Set(ByVal Value As compFan)
            ExtractFanField = Value
        End Set
    End Property

    Public Property FreshAirFan() As compFan
        Get
            Return FreshAirFanField
        End Get
        Set(ByVal Value As compFan)
            FreshAirFanField = Value
        End Set
    End Property

    Public Property Exchanger() As compExchanger
        Get
            Return ExchangerField
        End Get
        Set(ByVal Value As compExchanger)
            ExchangerField = Value
        End Set
    End Property

    Public Property Optimiser() As compOptimiser
        Get
            Return OptimiserField
        End Get
        Set(ByVal Value As compOptimiser)
            OptimiserField = Value
        End Set
    End Property

    Public Property HeatingCoil() As compHeatCoil
        Get
            Return HeatingCoilField
        End Get
        Set(ByVal Value As compHeatCoil)
            HeatingCoilField = Value
        End Set
    End Property

    Public Property CoolingCoil() As compCoolCoil
        Get
            Return CoolingCoilField
        End Get
        Set(ByVal Value As compCoolCoil)
            CoolingCoilField = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting the list reconciles Members with it. Members whose zone left the list are removed,
    ''' and each zone is pointed at this system. Zones without a member get a new sysFATVAVMember
    ''' whose terminal fan is set to 8 air changes per hour. Existing members keep their settings,
    ''' unlike AddZone, which copies settings from the first member.
    ''' </summary>
    <OurCategory("LBL_System"), Browsable(False)>
    Public Overrides Property Zones() As System.Collections.ObjectModel.Collection(Of Zone)
        Get
            Return ZonesField
        End Get
        Set(ByVal Value As System.Collections.ObjectModel.Collection(Of Zone))
            MyBase.Zones = Value

            ' Walks backwards so that removing an entry does not shift the indices still to be
            ' visited.
            For i As Integer = Members.Count - 1 To 0 Step -1
                ' The cast expects every member to be a sysFATVAVMember; any other member type
                ' raises InvalidCastException here.
                Dim oMem As sysFATVAVMember = CType(Members(i), sysFATVAVMember)
                If Not Zones.Contains(oMem.Zone) Then Members.Remove(CType(oMem, HVACSystemMember))
            Next i

            ' Make members up to date 
            For i As Integer = Zones.Count - 1 To 0 Step -1
                ' Membership is tested by reference with Is, so a different Zone object holding
                ' the same data still counts as having no member.
                Dim oZ As Zone = Zones(i)
                oZ.System = Me
                Dim ExistingMember As Boolean = False
                For iM As Integer = 0 To Members.Count - 1
                    If Members(iM).Zone Is oZ Then
                        ExistingMember = True
                        Exit For
                    End If
                Next iM
                If Not ExistingMember Then
                    Dim oMem As New sysFATVAVMember(Me)
                    oMem.Zone = oZ
                    ' Default flow when a member is created without a template: 8 air changes per
                    ' hour.
                    oMem.TerminalFan.FlowRateACH = 8
                    Members.Add(CType(oMem, HVACSystemMember))
                End If
            Next i
        End Set
    End Property

    ''' <summary>
    ''' Ignores a zone already in the list; otherwise adds it, points it at this system and gives it
    ''' a member if none exists. When members exist, the first one in Members is the template: its
    ''' description is copied and its radiator, damper and terminal fan are cloned, so the new zone
    ''' matches existing terminal settings. With no members, a default member with 8 air changes per
    ''' hour is used.
    ''' </summary>
    Public Overrides Sub AddZone(ByVal _zone As Zone)
        If Not Zones.Contains(_zone) Then
            Zones.Add(_zone)
            _zone.System = Me
            Dim ExistingMember As Boolean = False
            For iM As Integer = 0 To Members.Count - 1
                If Members(iM).Zone Is _zone Then
                    ExistingMember = True
                    Exit For
                End If
            Next iM
            If Not ExistingMember Then
                Dim oMem As New sysFATVAVMember(Me)
                oMem.Zone = _zone

                If Members.Count > 0 Then
                    Dim oTemplate As sysFATVAVMember = CType(Members.First, sysFATVAVMember)
                    oMem.Description = oTemplate.Description
                    ' These clones receive no design-condition or group maps. The template's
                    ' heating and electrical groups are therefore reattached below, and the new
                    ' member shares those same group objects rather than copies.
                    oMem.Radiator = CType(oTemplate.Radiator.Clone(Me, Nothing, Nothing, Nothing), compHeatCoil)
                    oMem.Damper = CType(oTemplate.Damper.Clone(Me, Nothing, Nothing, Nothing), compDamper)
                    oMem.TerminalFan = CType(oTemplate.TerminalFan.Clone(Me, Nothing, Nothing, Nothing), compFan)
                    If oTemplate.Radiator.HeatingGroup IsNot Nothing Then oMem.Radiator.HeatingGroup = oTemplate.Radiator.HeatingGroup
                    If oTemplate.TerminalFan.ElecGroup IsNot Nothing Then oMem.TerminalFan.ElecGroup = oTemplate.TerminalFan.ElecGroup
                    ' Re-run after its components are replaced, so that the member's own component
                    ' list points at the clones.
                    oMem.InitComponents()
                    oMem.Zone.System = Me
                Else
                    oMem.TerminalFan.FlowRateACH = 8
                End If
                Members.Add(CType(oMem, HVACSystemMember))
            End If
        End If
    End Sub

    ''' <summary>
    ''' UKBR Studio clients, and any system with IsAshrae set, get the controller-chain network from
    ''' ExportUKBR. Every other case gets the pressure-controlled network from ExportTraditional.
    ''' </summary>
    Public Overrides Sub Export(ByVal doc As TPD.TPDDoc, ByVal plant As TPD.PlantRoom)
        If tpdxGlobals.LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Or IsAshrae Then
            ExportUKBR(doc, plant)
        Else
            ExportTraditional(doc, plant)
        End If
    End Sub

    ''' <summary>
    ''' Builds one TPD plant system with a single damper on the supply side. In it the heating coil,
    ''' the cooling coil and both fans are each driven by a chain of controllers that read the
    ''' system zone and the supply duct. When reached through Export, branches testing LaunchClient
    ''' &lt;&gt; UKBRStudio cover only the IsAshrae case. Side effects: ExtractFan.FlowRate,
    ''' Optimiser.MaxFreshAir, GUID and every member's damper name are overwritten.
    ''' </summary>
    Public Sub ExportUKBR(ByVal doc As TPD.TPDDoc, ByVal plant As TPD.PlantRoom)

        'for a FATVAV system the Extract fan must be approximately equal to the Fresh Air fan 
        ExtractFan.FlowRate = FreshAirFan.FlowRate

        'Optimiser max flow is equal to the fresh air fan flow
        Optimiser.MaxFreshAir = FreshAirFan.FlowRate

        ' Sentinels lie outside any room temperature. After the loop, MinHeatTemp is the lowest
        ' UpperLimit and MaxCoolTemp is the highest LowerLimit. Example: zones with limits 20–24
        ' and 21–26 give MinHeatTemp 24 and MaxCoolTemp 21. With no zones, 150 and -50 remain and
        ' feed the setpoints below unchanged.
        Dim MinHeatTemp As Double = 150
        Dim MaxCoolTemp As Double = -50
        For Each z As Zone In Zones
            If z.UpperLimit < MinHeatTemp Then MinHeatTemp = z.UpperLimit
            If z.LowerLimit > MaxCoolTemp Then MaxCoolTemp = z.LowerLimit
        Next z

        ' The model system takes the GUID of the TPD system created here, so each export replaces
        ' it.
        Dim oPlantSystem As TPD.System = plant.AddSystem()
        GUID = oPlantSystem.GUID
        oPlantSystem.Name = TypeStr & " - " & Name

        ' Plant Room junction
        Dim oPSJunc2 As TPD.Junction = oPlantSystem.AddJunction()
        ' As the ducts below connect them, oPSJunc2 starts the supply path and oPSJuncMb ends the
        ' path leaving the exchanger's second port.
        Dim oPSJuncMb As TPD.Junction = oPlantSystem.AddJunction()

        ' Exports each component into oPlantSystem and casts the result to the concrete TPD type
        ' needed for positions, ducts and controller arcs.
        Dim oPlantHx As TPD.Exchanger = CType(Exchanger.Export(oPlantSystem, True), TPD.Exchanger)

        Dim oPlantFanS As TPD.Fan = CType(FreshAirFan.Export(oPlantSystem, True), TPD.Fan)
        Dim oPlantFanR As TPD.Fan = CType(ExtractFan.Export(oPlantSystem, True), TPD.Fan)

        ' In this layout the damper named R sits on the supply side, between the supply fan and
        ' the system zone; there is no separate return damper.
        Dim oPlantDamperR As TPD.Damper = oPlantSystem.AddDamper()
        Dim oPlantSysZone As TPD.SystemZone = oPlantSystem.AddSystemZone()

        Dim oPlantOpt As TPD.Optimiser = CType(Optimiser.Export(oPlantSystem, True), TPD.Optimiser)

        ' Add PSJunction2 down here, for some reason algorithms get confused if added earlier
        Dim oPSJunc3 As TPD.Junction = oPlantSystem.AddJunction()

        Dim oHeatCoil As TPD.HeatingCoil = CType(HeatingCoil.Export(oPlantSystem, True), TPD.HeatingCoil)
        Dim oCoolCoil As TPD.CoolingCoil = CType(CoolingCoil.Export(oPlantSystem, True), TPD.CoolingCoil)

        ' Add Juncs
        oPSJunc2.SetPosition(100, 110)
        oPSJuncMb.SetPosition(100, 190)

        ' Layout System
        oPlantHx.SetPosition(160, 100)
        oPlantOpt.SetPosition(240, 100)
        oHeatCoil.SetPosition(350, 100)
        oCoolCoil.SetPosition(310, 100)
        oPlantFanS.SetPosition(390, 100)
        oPlantFanR.SetPosition(380, 240)
        oPlantDamperR.SetPosition(530, 90)
        oPlantSysZone.SetPosition(630, 80)
        oPSJunc3.SetPosition(240, 200)

        oPlantFanR.SetDirection(tpdDirection.tpdDirectionUp)
        oPSJuncMb.SetDirection(tpdDirection.tpdDirectionUp)
        oPSJunc3.SetDirection(tpdDirection.tpdDirectionLeft)

        ' Add Hc2 for pre-heat coil if necessary
        If PreHeatCoil.Enabled Then
            ' When enabled, the pre-heat coil sits between the inlet junction and the exchanger.
            ' Otherwise the inlet connects straight to the exchanger's first port.
            Dim oPreHeat As TPD.HeatingCoil = CType(PreHeatCoil.Export(oPlantSystem, True), TPD.HeatingCoil)
            oPreHeat.SetPosition(130, 100)
            'Ducts
            oPlantSystem.AddDuct(oPSJunc2, 1, oPreHeat, 1)
            oPlantSystem.AddDuct(oPreHeat, 1, oPlantHx, 1)
        Else
            'Ducts
            oPlantSystem.AddDuct(oPSJunc2, 1, oPlantHx, 1)
        End If

        ' Supply order is exchanger port 1, optimiser port 1, cooling coil, then heating coil, so
        ' air is cooled before it is reheated.
        oPlantSystem.AddDuct(oPlantHx, 1, oPlantOpt, 1)
        oPlantSystem.AddDuct(oPlantOpt, 1, oCoolCoil, 1)
        oPlantSystem.AddDuct(oCoolCoil, 1, oHeatCoil, 1)


        ' Capture for controllers
        Dim oDSFan As TPD.Duct = oPlantSystem.AddDuct(oHeatCoil, 1, oPlantFanS, 1)

        ' oDSFan (heating coil to supply fan) and oDMain (supply fan to damper) are kept in
        ' variables because controllers below sense them.
        Dim oDMain As TPD.Duct = oPlantSystem.AddDuct(oPlantFanS, 1, oPlantDamperR, 1)
        oPlantSystem.AddDuct(oPlantDamperR, 1, oPlantSysZone, 1)
        ' Return air leaves the system zone directly for the extract fan; the two nodes route this
        ' duct down the right side of the drawing.
        Dim oDSFanR As TPD.Duct = oPlantSystem.AddDuct(oPlantSysZone, 1, oPlantFanR, 1)
        oDSFanR.AddNode(680, 110)
        oDSFanR.AddNode(680, 260)

        ' Rec
        oPlantSystem.AddDuct(oPlantFanR, 1, oPSJunc3, 1).AddNode(250, 250)
        ' Extract air splits at oPSJunc3 between the exchanger's second port and the optimiser's
        ' second port.
        oPlantSystem.AddDuct(oPSJunc3, 1, oPlantHx, 2)
        oPlantSystem.AddDuct(oPSJunc3, 1, oPlantOpt, 2)
        ' Make OA
        oPlantSystem.AddDuct(oPlantHx, 2, oPSJuncMb, 1)


        ' PLANT CONTROLLERS ------------------
        Dim oNCCHeatMin As TPD.Controller = oPlantSystem.AddController()
        ' Three controller families follow. Heating has HeatMin, HeatTemp, HeatCombine and
        ' HeatGroup, and cooling has the same shape. The fan family has MvCombine with a heating
        ' and a cooling branch. A pass-through controller serves the exchanger.
        oNCCHeatMin.Name = rm.GetString("LBL_HeatMin")
        Dim oNCCHeatTemp As TPD.Controller = oPlantSystem.AddController()
        oNCCHeatTemp.Name = rm.GetString("LBL_HeatTemp")
        Dim oNCCHeatCombine As TPD.Controller = oPlantSystem.AddController()
        oNCCHeatCombine.Name = rm.GetString("LBL_HeatGroupCombiner")
        Dim oNCCHeatGroup As TPD.Controller = oPlantSystem.AddController()
        oNCCHeatGroup.Name = rm.GetString("LBL_HeatGroup")

        Dim oNCCCoolMin As TPD.Controller = oPlantSystem.AddController()
        oNCCCoolMin.Name = rm.GetString("LBL_CoolMin")
        Dim oNCCCoolTemp As TPD.Controller = oPlantSystem.AddController()
        oNCCCoolTemp.Name = rm.GetString("LBL_CoolTemp")
        Dim oNCCCoolCombine As TPD.Controller = oPlantSystem.AddController()
        oNCCCoolCombine.Name = rm.GetString("LBL_CoolGroupCombiner")
        Dim oNCCCoolGroup As TPD.Controller = oPlantSystem.AddController()
        oNCCCoolGroup.Name = rm.GetString("LBL_CoolGroup")

        Dim oNCCMvCombine As TPD.Controller = oPlantSystem.AddController()
        oNCCMvCombine.Name = rm.GetString("LBL_FanCombiner")
        Dim oNCCMvHeatCombine As TPD.Controller = oPlantSystem.AddController()
        oNCCMvHeatCombine.Name = rm.GetString("LBL_FanHeatCombiner")
        Dim oNCCMvCoolCombine As TPD.Controller = oPlantSystem.AddController()
        oNCCMvCoolCombine.Name = rm.GetString("LBL_FanCoolCombiner")
        Dim oNCCMvHeatGroup As TPD.Controller = oPlantSystem.AddController()
        oNCCMvHeatGroup.Name = rm.GetString("LBL_FanHeatGroup")
        Dim oNCCMvCoolGroup As TPD.Controller = oPlantSystem.AddController()
        oNCCMvCoolGroup.Name = rm.GetString("LBL_FanCoolGroup")

        Dim oNCCPass As TPD.Controller = oPlantSystem.AddController()
        oNCCPass.Name = rm.GetString("LBL_PassThrough")

        ' Layout
        oNCCHeatMin.SetPosition(350, 150)
        oNCCHeatTemp.SetPosition(420, 150)
        oNCCHeatCombine.SetPosition(370, 180)
        oNCCHeatGroup.SetPosition(540, 160)
        oNCCCoolMin.SetPosition(310, 150)
        oNCCCoolTemp.SetPosition(460, 150)
        oNCCCoolCombine.SetPosition(330, 180)
        oNCCCoolGroup.SetPosition(570, 180)
        oNCCMvCombine.SetPosition(430, 200)
        oNCCMvHeatCombine.SetPosition(460, 200)
        oNCCMvCoolCombine.SetPosition(460, 220)
        oNCCMvHeatGroup.SetPosition(600, 200)
        oNCCMvCoolGroup.SetPosition(570, 220)

        oNCCPass.SetPosition(320, 30)

        ' Controller Arcs
        oNCCHeatMin.AddControlArc(oHeatCoil).AddNode(360, 160)
        ' HeatMin drives the heating coil and chains to HeatTemp and to HeatCombine, which in turn
        ' chains to HeatGroup. The cooling chain below mirrors this shape.
        oNCCHeatMin.AddChainArc(oNCCHeatTemp).AddNode(360, 160)
        Dim oArcHeatCombine As TPD.ControlArc = oNCCHeatMin.AddChainArc(oNCCHeatCombine)
        oArcHeatCombine.AddNode(360, 190)
        oArcHeatCombine.AddNode(360, 170)
        Dim oArcHeatGroup As TPD.ControlArc = oNCCHeatCombine.AddChainArc(oNCCHeatGroup)
        oArcHeatGroup.AddNode(530, 170)
        oArcHeatGroup.AddNode(530, 190)
        oArcHeatGroup.AddNode(380, 190)

        oNCCCoolMin.AddControlArc(oCoolCoil).AddNode(320, 160)
        oNCCCoolMin.AddChainArc(oNCCCoolTemp).AddNode(320, 160)
        Dim oArcCoolCombine As TPD.ControlArc = oNCCCoolMin.AddChainArc(oNCCCoolCombine)
        oArcCoolCombine.AddNode(320, 190)
        oArcCoolCombine.AddNode(320, 170)
        oNCCCoolCombine.AddChainArc(oNCCCoolGroup).AddNode(340, 190)

        ' One combiner drives both the supply and extract fans, so their flows move together. Its
        ' two branches lead to the heating and cooling fan group controllers.
        oNCCMvCombine.AddControlArc(oPlantFanS).AddNode(410, 210)
        oNCCMvCombine.AddControlArc(oPlantFanR).AddNode(420, 210)
        oNCCMvCombine.AddChainArc(oNCCMvHeatCombine)
        oNCCMvCombine.AddChainArc(oNCCMvCoolCombine)
        oNCCMvHeatCombine.AddChainArc(oNCCMvHeatGroup).AddNode(470, 210)
        oNCCMvCoolCombine.AddChainArc(oNCCMvCoolGroup).AddNode(470, 230)

        ' The pass-through controller acts on the exchanger and senses oDSFan, the air leaving the
        ' heating coil.
        oNCCPass.AddControlArc(oPlantHx).AddNode(180, 40)


        'Sensor Arcs
        ' sensor handle for controllers
        Dim oSensHGZone As TPD.SensorArc = oNCCHeatGroup.AddSensorArcToComponent(oPlantSysZone, 1)
        oSensHGZone.AddNode(645, 170)
        ' Both temperature controllers sense oDMain, the duct just after the supply fan; the group
        ' controllers sense port 1 of the system zone.
        Dim oSensHTDamper As TPD.SensorArc = oNCCHeatTemp.AddSensorArc(oDMain)
        oSensHTDamper.AddNode(490, 160)
        Dim oSensCGZone As TPD.SensorArc = oNCCCoolGroup.AddSensorArcToComponent(oPlantSysZone, 1)
        oSensCGZone.AddNode(645, 190)
        Dim oSensCTDamper As TPD.SensorArc = oNCCCoolTemp.AddSensorArc(oDMain)
        oSensCTDamper.AddNode(490, 160)

        'Fan Combiner
        Dim oSensHFZone As TPD.SensorArc = oNCCMvHeatGroup.AddSensorArcToComponent(oPlantSysZone, 1)
        Dim oSensCFZone As TPD.SensorArc = oNCCMvCoolGroup.AddSensorArcToComponent(oPlantSysZone, 1)
        oSensHFZone.AddNode(645, 210)
        oSensCFZone.AddNode(645, 230)

        'Pass through
        Dim oSensExit As TPD.SensorArc = oNCCPass.AddSensorArc(oDSFan)
        oSensExit.AddNode(380, 40)


        ' Controller setups

        oNCCHeatMin.ControlType = tpdControlType.tpdControlTypeManual
        oNCCHeatCombine.ControlType = tpdControlType.tpdControlTypeManual

        ' HeatTemp is proportional on supply duct temperature with a falling gradient and output 0
        ' to 1 over a band of 1. Its setpoint is MaxCoolTemp plus the heating coil DeltaT; for
        ' example, 21 and 10 give 31.
        oNCCHeatTemp.Band = 1
        oNCCHeatTemp.ControlType = tpdControlType.tpdControlTypeProportional
        oNCCHeatTemp.Gradient = -1
        oNCCHeatTemp.Max = 1
        oNCCHeatTemp.Min = 0
        oNCCHeatTemp.SensorArc1 = oSensHTDamper
        oNCCHeatTemp.SensorType = tpdSensorType.tpdSensorTypeDuctTemp
        oNCCHeatTemp.Setpoint = MaxCoolTemp + HeatingCoil.DeltaT

        ' HeatGroup reads the zone's heating preset with setpoint 0.5 and band 0.5. CoolGroup
        ' below uses -0.5 with the opposite gradient, so the two act on opposite sides of zero.
        oNCCHeatGroup.Band = 0.5
        oNCCHeatGroup.ControlType = tpdControlType.tpdControlTypeProportional
        oNCCHeatGroup.Gradient = -1
        oNCCHeatGroup.Max = 1
        oNCCHeatGroup.Min = 0
        oNCCHeatGroup.SensorArc1 = oSensHGZone
        oNCCHeatGroup.SensorType = tpdSensorType.tpdSensorTypeSystemZone
        oNCCHeatGroup.SensorPresetType = tpdSensorPresetType.tpdSensorPresetHeating
        oNCCHeatGroup.Setpoint = 0.5

        oNCCCoolMin.ControlType = tpdControlType.tpdControlTypeManual
        oNCCCoolCombine.ControlType = tpdControlType.tpdControlTypeFallthrough

        oNCCCoolTemp.Band = 1
        oNCCCoolTemp.ControlType = tpdControlType.tpdControlTypeProportional
        oNCCCoolTemp.Gradient = 1
        oNCCCoolTemp.Max = 1
        oNCCCoolTemp.Min = 0
        oNCCCoolTemp.SensorArc1 = oSensCTDamper
        oNCCCoolTemp.SensorType = tpdSensorType.tpdSensorTypeDuctTemp
        ' CoolTemp mirrors HeatTemp with a rising gradient. Its setpoint is MinHeatTemp less the
        ' cooling coil DeltaT, for example 24 − 8 = 16.
        oNCCCoolTemp.Setpoint = MinHeatTemp - CoolingCoil.DeltaT

        oNCCCoolGroup.Band = 0.5
        oNCCCoolGroup.ControlType = tpdControlType.tpdControlTypeProportional
        oNCCCoolGroup.Gradient = 1
        oNCCCoolGroup.Max = 1
        oNCCCoolGroup.Min = 0
        oNCCCoolGroup.SensorArc1 = oSensCGZone
        oNCCCoolGroup.SensorType = tpdSensorType.tpdSensorTypeSystemZone
        oNCCCoolGroup.SensorPresetType = tpdSensorPresetType.tpdSensorPresetCooling
        oNCCCoolGroup.Setpoint = -0.5

        oNCCMvCombine.ControlType = tpdControlType.tpdControlTypeFallthrough

        oNCCMvHeatCombine.ControlType = tpdControlType.tpdControlTypeManual

        oNCCMvCoolCombine.ControlType = tpdControlType.tpdControlTypeFallthrough

        ' The fan group controllers centre on 0 with band 0.5; only their lower limit depends on
        ' the client, as set below.
        oNCCMvHeatGroup.Band = 0.5
        oNCCMvHeatGroup.Setpoint = 0
        oNCCMvHeatGroup.ControlType = tpdControlType.tpdControlTypeProportional
        oNCCMvHeatGroup.Gradient = -1
        oNCCMvHeatGroup.Max = 1

        oNCCMvCoolGroup.Band = 0.5
        oNCCMvCoolGroup.Setpoint = 0
        oNCCMvCoolGroup.ControlType = tpdControlType.tpdControlTypeProportional
        oNCCMvCoolGroup.Gradient = 1
        oNCCMvCoolGroup.Max = 1

        ' On the non-UKBR path, the group minimum is 0 and both fans track their minimum flow. On
        ' the UKBR path, the minimum is the squared ratio of the optimiser's minimum fresh air to
        ' the supply fan flow. Example: 0.5 / 2.0 = 0.25, squared 0.0625.
        If tpdxGlobals.LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio Then
            oNCCMvHeatGroup.Min = 0
            oNCCMvCoolGroup.Min = 0
            oPlantFanS.MinimumFlowType = tpdFlowRateType.tpdFlowRateTypeTracking
            oPlantFanR.MinimumFlowType = tpdFlowRateType.tpdFlowRateTypeTracking
        Else
            oNCCMvHeatGroup.Min = (Optimiser.MinFreshAir / FreshAirFan.FlowRate) ^ 2
            oNCCMvCoolGroup.Min = (Optimiser.MinFreshAir / FreshAirFan.FlowRate) ^ 2
        End If


        oNCCMvHeatGroup.SensorArc1 = oSensHFZone
        oNCCMvHeatGroup.SensorType = tpdSensorType.tpdSensorTypeSystemZone
        oNCCMvHeatGroup.SensorPresetType = tpdSensorPresetType.tpdSensorPresetHeating
        oNCCMvHeatGroup.Setpoint = 0

        oNCCMvCoolGroup.SensorArc1 = oSensCFZone
        oNCCMvCoolGroup.SensorType = tpdSensorType.tpdSensorTypeSystemZone
        oNCCMvCoolGroup.SensorPresetType = tpdSensorPresetType.tpdSensorPresetCooling
        oNCCMvCoolGroup.Setpoint = 0

        oNCCPass.ControlType = tpdControlType.tpdControlTypePassThruAir
        oNCCPass.Setpoint = 0
        oNCCPass.SensorArc1 = oSensExit

        'OPTIMISER BOX CONTROL
        Dim oNCCPassOp As TPD.Controller = Nothing
        ' The optimiser controller is created unless the client is UKBR Studio and the box is a
        ' plain mixing box. Optimiser behaviour gets a pass-through controller; any other
        ' behaviour gets a proportional controller whose Min and Max are both 1. Like oNCCPass, it
        ' senses oDSFan.
        If Not (tpdxGlobals.LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio And Optimiser.Behaviour = tpdxEnums.MixingBoxType.MixingBox) Then
            oNCCPassOp = oPlantSystem.AddController
            oNCCPassOp.SetPosition(320, 70)
            Dim SEExit As TPD.SensorArc = oNCCPassOp.AddSensorArc(oDSFan)
            SEExit.AddNode(380, 80)
            oNCCPassOp.AddControlArc(oPlantOpt).AddNode(270, 80)
            If Optimiser.Behaviour = tpdxEnums.MixingBoxType.Optimiser Then
                oNCCPassOp.ControlType = tpdControlType.tpdControlTypePassThruAir
                oNCCPassOp.Name = rm.GetString("LBL_PassThroughOp")
            Else
                oNCCPassOp.ControlType = tpdControlType.tpdControlTypeProportional
                oNCCPassOp.Min = 1
                oNCCPassOp.Max = 1
            End If
            oNCCPassOp.Setpoint = 0
            oNCCPassOp.SensorArc1 = SEExit
        End If

        'Day Types
        Dim dt As TPD.PlantDayType

        ' Day types are indexed from 1, and every controller created above receives every calendar
        ' day type.
        For i2 As Integer = 1 To doc.EnergyCentre.GetCalendar().GetDayTypeCount()
            dt = doc.EnergyCentre.GetCalendar().GetDayType(i2)
            oNCCHeatMin.AddDayType(dt)
            oNCCHeatTemp.AddDayType(dt)
            oNCCHeatCombine.AddDayType(dt)
            oNCCHeatGroup.AddDayType(dt)
            oNCCCoolMin.AddDayType(dt)
            oNCCCoolTemp.AddDayType(dt)
            oNCCCoolCombine.AddDayType(dt)
            oNCCCoolGroup.AddDayType(dt)
            oNCCPass.AddDayType(dt)
            oNCCMvCombine.AddDayType(dt)
            oNCCMvHeatCombine.AddDayType(dt)
            oNCCMvCoolCombine.AddDayType(dt)
            oNCCMvHeatGroup.AddDayType(dt)
            oNCCMvCoolGroup.AddDayType(dt)
            ' This test must match the one that created oNCCPassOp exactly; otherwise AddDayType
            ' would be called on Nothing.
            If Not (tpdxGlobals.LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio And Optimiser.Behaviour = tpdxEnums.MixingBoxType.MixingBox) Then oNCCPassOp.AddDayType(dt)
        Next i2

        ' Set up Groups
        ' VAVs
        ' dampers / zones
        Dim aList(1) As TPD.SystemComponent
        ' The damper and the system zone form the template repeated for each zone, together with
        ' the four controllers in cList.
        aList(0) = oPlantDamperR
        aList(1) = oPlantSysZone

        ' controllers
        Dim cList(3) As TPD.Controller
        'first terminal group controller
        cList(0) = oNCCHeatGroup
        cList(1) = oNCCCoolGroup
        cList(2) = oNCCMvHeatGroup
        cList(3) = oNCCMvCoolGroup
        Dim oGrpR As TPD.ComponentGroup = oPlantSystem.AddGroup(aList, cList)
        ' Multiplicity equals the member count, so each member in the loop below finds its own
        ' copy.
        oGrpR.SetMultiplicity(Members.Count)


        For Each oSfam As sysFATVAVMember In Members

            'SetComp Names Temp fix
            oSfam.Damper.Name = String.Format(rm.GetString("FMT_NameDamper"), oSfam.Zone.Name)

            ' The member at index i uses group components 2 + 2i + 1 and 2 + 2i + 2. That is 3 and
            ' 4 for the first member and 5 and 6 for the second, so each member takes the next
            ' damper and zone pair in member order.
            Dim oPlantDamper As TPD.Damper = CType(oSfam.Damper.Export(oGrpR.GetComponent(2 + Members.IndexOf(oSfam) * 2 + 1), False), TPD.Damper)
            Dim oSysZone As TPD.SystemZone = oSfam.Zone.Export(oGrpR.GetComponent(2 + Members.IndexOf(oSfam) * 2 + 2), False)
            'Fan Coil
            Dim oFanCoilUnit As TPD.FanCoilUnit = CType(New compFanCoilUnit(oSfam, oSfam.TerminalFan, oSfam.Radiator, Nothing, tpdxEnums.ZoneCompPositionType.Terminal).Export(oSysZone, True), TPD.FanCoilUnit)
            If CoolingCoil.DesignCondition IsNot Nothing Then
                oFanCoilUnit.HeatingDuty.AddDesignCondition(CoolingCoil.DesignCondition.TPDObject)
            End If
            ' The damper's capacity is the zone floor area taken from the energy centre's zone
            ' load.
            oPlantDamper.Capacity = oSfam.Zone.GetZoneLoad(oPlantSystem.GetPlantRoom().GetEnergyCentre()).FloorArea

            ' Assigned on every pass, so after the loop the plant system holds the last member's
            ' Multiplicity.
            oPlantSystem.Multiplicity = oSfam.Multiplicity

            ' Apply the terminal fan match to the optimiser 
            If tpdxGlobals.LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio Then
                ' Uses the member's own fan type and sizes the member's own zone.
                If oSfam.FreshAirFan.FanType = tpdxEnums.FanType.Sized Then
                    oSysZone.FlowRate.SizeValue1 = oSfam.HeatingCoil.DeltaT
                    oSysZone.FlowRate.SizeValue2 = oSfam.CoolingCoil.DeltaT
                End If

            End If
        Next oSfam

        'UKBR Special
        If tpdxGlobals.LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Then
            ' For regulations type NI, the lowest bit of the exchanger's flags is set; the Or
            ' keeps the other bits.
            If Model.RegsCountry = tpdxEnums.RegsType.NI Then
                oPlantHx.Flags = oPlantHx.Flags Or 1
            End If
        End If

        ' Smooth out optimiser / fan minimum setting
        If tpdxGlobals.LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio Then
            ' A sized optimiser sets minimum fresh air and both fan minimums to tracking.
            ' Otherwise both fans take the optimiser's minimum fresh air rate as their minimum
            ' flow.
            If Optimiser.FlowType = tpdxEnums.FanType.Sized Then
                oPlantOpt.MinFreshAirType = tpdFlowRateType.tpdFlowRateTypeTracking
                oPlantFanS.MinimumFlowType = tpdFlowRateType.tpdFlowRateTypeTracking
                oPlantFanR.MinimumFlowType = tpdFlowRateType.tpdFlowRateTypeTracking
            Else
                oPlantFanS.MinimumFlowRate.Value = oPlantOpt.MinFreshAirRate.Value
                oPlantFanR.MinimumFlowRate.Value = oPlantOpt.MinFreshAirRate.Value
            End If
            ' A sized supply fan gives both fans and the optimiser a fixed-flow design type.
            If FreshAirFan.FanType = tpdxEnums.FanType.Sized Then
                oPlantFanS.DesignFlowType = tpdFlowRateType.tpdFlowRateTypeFixedFlow
                oPlantFanR.DesignFlowType = tpdFlowRateType.tpdFlowRateTypeFixedFlow

                oPlantOpt.DesignFlowType = tpdFlowRateType.tpdFlowRateTypeFixedFlow


            End If
        End If


    End Sub

    ''' <summary>
    ''' Builds a network with separate supply and return dampers, where the fans follow duct
    ''' pressure and the coils are bounded by off-coil temperature limits. It has the same side
    ''' effects as ExportUKBR. The damper, optimiser and fan pressure settings all derive from the
    ''' supply and extract fan pressures.
    ''' </summary>
    Public Sub ExportTraditional(ByVal doc As TPD.TPDDoc, ByVal plant As TPD.PlantRoom)

        ' As in ExportUKBR, the extract flow and the optimiser's maximum fresh air follow the
        ' supply fan flow.
        ExtractFan.FlowRate = FreshAirFan.FlowRate

        Optimiser.MaxFreshAir = FreshAirFan.FlowRate

        ' Same zone-limit scan as ExportUKBR, giving the lowest UpperLimit and the highest
        ' LowerLimit, or 150 and -50 with no zones.
        Dim MinHeatTemp As Double = 150
        Dim MaxCoolTemp As Double = -50
        For Each z As Zone In Zones
            If z.UpperLimit < MinHeatTemp Then MinHeatTemp = z.UpperLimit
            If z.LowerLimit > MaxCoolTemp Then MaxCoolTemp = z.LowerLimit
        Next z

        ' The fan pressures are split between the dampers and the optimiser, and tpdExtractOffset
        ' raises the fan setpoints when extract pressure is at least supply pressure. Supply 300
        ' with extract 200 gives dampers 195 and 138.3, optimiser 33.3, offset 0. Both at 300 give
        ' 195, 205, 20 and offset 20. Supply 200 with extract 300 gives 128.3, 205, 13.3 and
        ' offset 113.3.
        Dim Fan1 As Double = FreshAirFan.Pressure
        Dim Fan2 As Double = ExtractFan.Pressure
        Dim DamperDp1 As Double
        Dim DamperDp2 As Double
        Dim OptDp As Double
        Dim tpdExtractOffset As Double
        If Fan1 > Fan2 Then
            DamperDp1 = Fan1 * 2 / 3 - 5
            DamperDp2 = Fan2 * 2 / 3 + 5
            OptDp = (Fan1 - Fan2) / 3
            tpdExtractOffset = 0
        ElseIf Fan1 = Fan2 Then
            DamperDp1 = Fan1 * 2 / 3 - 5
            DamperDp2 = Fan2 * 2 / 3 + 5
            OptDp = (DamperDp1 + 5) / 10
            tpdExtractOffset = OptDp
        Else
            DamperDp1 = Fan1 * 2 / 3 - 5
            DamperDp2 = Fan2 * 2 / 3 + 5
            OptDp = (DamperDp1 + 5) / 10
            tpdExtractOffset = OptDp + Fan2 - Fan1
        End If


        Dim oPlantSystem As TPD.System = plant.AddSystem()
        GUID = oPlantSystem.GUID
        oPlantSystem.Name = TypeStr & " - " & Name

        ' Plant Room junction
        Dim oPSJunc2 As TPD.Junction = oPlantSystem.AddJunction()
        Dim oPSJuncMb As TPD.Junction = oPlantSystem.AddJunction()

        Dim oPlantHx As TPD.Exchanger = CType(Exchanger.Export(oPlantSystem, True), TPD.Exchanger)

        Dim oPlantFanS As TPD.Fan = CType(FreshAirFan.Export(oPlantSystem, True), TPD.Fan)
        Dim oPlantFanR As TPD.Fan = CType(ExtractFan.Export(oPlantSystem, True), TPD.Fan)

        ' Unlike the UKBR layout, there is a supply damper S before the zone and a return damper R
        ' before the extract fan.
        Dim oPlantDamperS As TPD.Damper = oPlantSystem.AddDamper()
        Dim oPlantDamperR As TPD.Damper = oPlantSystem.AddDamper()
        Dim oPlantSysZone As TPD.SystemZone = oPlantSystem.AddSystemZone()

        Dim oPlantOpt As TPD.Optimiser = CType(Optimiser.Export(oPlantSystem, True), TPD.Optimiser)

        Dim oPSJunc3 As TPD.Junction = oPlantSystem.AddJunction()

        Dim oHeatCoil As TPD.HeatingCoil = CType(HeatingCoil.Export(oPlantSystem, True), TPD.HeatingCoil)
        Dim oCoolCoil As TPD.CoolingCoil = CType(CoolingCoil.Export(oPlantSystem, True), TPD.CoolingCoil)


        ' Add Juncs
        oPSJunc2.SetPosition(100, 110)
        oPSJuncMb.SetPosition(100, 190)

        ' Layout System
        oPlantHx.SetPosition(160, 100)
        oPlantOpt.SetPosition(240, 100)
        oHeatCoil.SetPosition(350, 100)
        oCoolCoil.SetPosition(310, 100)
        oPlantFanS.SetPosition(390, 100)
        oPlantFanR.SetPosition(380, 240)
        oPlantDamperS.SetPosition(530, 90)
        oPlantDamperR.SetPosition(530, 240)
        oPlantSysZone.SetPosition(630, 80)

        oPSJunc3.SetPosition(240, 200)

        oPlantFanR.SetDirection(tpdDirection.tpdDirectionUp)
        oPlantDamperR.SetDirection(tpdDirection.tpdDirectionUp)
        oPSJuncMb.SetDirection(tpdDirection.tpdDirectionUp)
        oPSJunc3.SetDirection(tpdDirection.tpdDirectionLeft)

        ' These are the pressure drops computed above; each zone damper later also receives
        ' DamperDp1.
        oPlantDamperS.DesignPressureDrop = DamperDp1
        oPlantDamperR.DesignPressureDrop = DamperDp2
        oPlantOpt.DesignPressureDrop = OptDp

        ' Cross over settings
        CType(oCoolCoil.MinimumOffcoil(), TPD.ProfileData).Value = MinHeatTemp - CoolingCoil.DeltaT
        ' Together with the line above, this sets crossover limits. The cooling coil may not go
        ' below MinHeatTemp − cooling DeltaT, and the heating coil may not go above MaxCoolTemp +
        ' heating DeltaT; for example, 24 − 8 = 16 and 21 + 10 = 31.
        CType(oHeatCoil.MaximumOffcoil(), TPD.ProfileData).Value = MaxCoolTemp + HeatingCoil.DeltaT

        ' Add Hc2 for pre-heat coil if necessary
        If PreHeatCoil.Enabled Then
            Dim oPreHeat As TPD.HeatingCoil = CType(PreHeatCoil.Export(oPlantSystem, True), TPD.HeatingCoil)
            oPreHeat.SetPosition(130, 100)
            'Ducts
            oPlantSystem.AddDuct(oPSJunc2, 1, oPreHeat, 1)
            oPlantSystem.AddDuct(oPreHeat, 1, oPlantHx, 1)
        Else
            'Ducts
            oPlantSystem.AddDuct(oPSJunc2, 1, oPlantHx, 1)
        End If

        oPlantSystem.AddDuct(oPlantHx, 1, oPlantOpt, 1)
        oPlantSystem.AddDuct(oPlantOpt, 1, oCoolCoil, 1)
        oPlantSystem.AddDuct(oCoolCoil, 1, oHeatCoil, 1)


        ' Capture for controllers
        Dim oDSFan As TPD.Duct = oPlantSystem.AddDuct(oHeatCoil, 1, oPlantFanS, 1)

        Dim oDMain As TPD.Duct = oPlantSystem.AddDuct(oPlantFanS, 1, oPlantDamperS, 1)
        oPlantSystem.AddDuct(oPlantDamperS, 1, oPlantSysZone, 1)
        ' Return air runs from the zone through damper R to the extract fan; oDSFanR is kept for
        ' the extract pressure sensor.
        Dim oDSFanR As TPD.Duct = oPlantSystem.AddDuct(oPlantSysZone, 1, oPlantDamperR, 1)
        oDSFanR.AddNode(680, 110)
        oDSFanR.AddNode(680, 260)
        oPlantSystem.AddDuct(oPlantDamperR, 1, oPlantFanR, 1)
        ' Rec
        oPlantSystem.AddDuct(oPlantFanR, 1, oPSJunc3, 1).AddNode(250, 250)
        oPlantSystem.AddDuct(oPSJunc3, 1, oPlantHx, 2)
        oPlantSystem.AddDuct(oPSJunc3, 1, oPlantOpt, 2)
        ' Make OA
        oPlantSystem.AddDuct(oPlantHx, 2, oPSJuncMb, 1)


        ' PLANT CONTROLLERS ------------------
        Dim oNCCHeatMin As TPD.Controller = oPlantSystem.AddController()
        ' Twelve controllers are always created here; the optimiser controller further down is
        ' conditional.
        oNCCHeatMin.Name = rm.GetString("LBL_HeatMin")

        Dim oNCCHeatGroup As TPD.Controller = oPlantSystem.AddController()
        oNCCHeatGroup.Name = rm.GetString("LBL_HeatGroup")

        Dim oNCCCoolMin As TPD.Controller = oPlantSystem.AddController()
        oNCCCoolMin.Name = rm.GetString("LBL_CoolMin")

        Dim oNCCCoolGroup As TPD.Controller = oPlantSystem.AddController()
        oNCCCoolGroup.Name = rm.GetString("LBL_CoolGroup")

        Dim oNCCFan As TPD.Controller = oPlantSystem.AddController()
        oNCCFan.Name = rm.GetString("LBL_FanPresure")
        Dim oNCCRec As TPD.Controller = oPlantSystem.AddController()
        oNCCRec.Name = rm.GetString("LBL_ExtractPresure")
        Dim oNCCPass As TPD.Controller = oPlantSystem.AddController()
        oNCCPass.Name = rm.GetString("LBL_PassThrough")
        Dim oNCCHeat As TPD.Controller = oPlantSystem.AddController()
        oNCCHeat.Name = rm.GetString("LBL_Heating")
        Dim oNCCCool As TPD.Controller = oPlantSystem.AddController()
        oNCCCool.Name = rm.GetString("LBL_Cooling")
        Dim oNCCNotCool As TPD.Controller = oPlantSystem.AddController()
        oNCCNotCool.Name = rm.GetString("LBL_NotCooling")
        Dim oNCCNotHeat As TPD.Controller = oPlantSystem.AddController()
        oNCCNotHeat.Name = rm.GetString("LBL_HeatingMin")
        Dim oNCCConstant As TPD.Controller = oPlantSystem.AddController()
        oNCCConstant.Name = rm.GetString("LBL_Max")

        ' Layout
        oNCCHeatMin.SetPosition(370, 180)
        oNCCHeatGroup.SetPosition(540, 180)
        oNCCCoolMin.SetPosition(330, 200)
        oNCCCoolGroup.SetPosition(570, 200)

        oNCCFan.SetPosition(440, 140)
        oNCCRec.SetPosition(460, 280)
        oNCCPass.SetPosition(320, 30)
        oNCCHeat.SetPosition(600, 140)
        oNCCCool.SetPosition(620, 160)
        oNCCNotCool.SetPosition(510, 160)
        oNCCNotHeat.SetPosition(570, 140)
        oNCCConstant.SetPosition(540, 140)


        ' Controller Arcs
        oNCCHeatMin.AddControlArc(oHeatCoil).AddNode(360, 190)
        ' HeatMin drives the heating coil through HeatGroup, and CoolMin drives the cooling coil
        ' through CoolGroup; both groups sense the system zone.
        oNCCHeatMin.AddChainArc(oNCCHeatGroup).AddNode(380, 190)
        oNCCCoolMin.AddControlArc(oCoolCoil).AddNode(320, 210)
        oNCCCoolMin.AddChainArc(oNCCCoolGroup).AddNode(340, 210)

        ' The supply and extract fans each have their own controller, each working from duct
        ' pressure.
        oNCCFan.AddControlArc(oPlantFanS).AddNode(410, 150)
        oNCCRec.AddControlArc(oPlantFanR).AddNode(420, 290)
        oNCCPass.AddControlArc(oPlantHx).AddNode(180, 40)
        oNCCNotHeat.AddChainArc(oNCCHeat).AddNode(580, 150)
        oNCCNotHeat.AddChainArc(oNCCNotCool).AddNode(580, 170)
        ' Constant drives supply damper S and chains to Cool and NotHeat, and NotHeat chains to
        ' Heat and NotCool. The damper's controller tree therefore draws on zone heating sensing,
        ' zone cooling sensing and supply-duct temperature.
        oNCCConstant.AddChainArc(oNCCCool).AddNode(550, 170)
        oNCCConstant.AddChainArc(oNCCNotHeat).AddNode(550, 150)
        oNCCConstant.AddControlArc(oPlantDamperS)

        'Sensor Arcs
        ' sensor handle for controllers
        Dim oSensHGZone As TPD.SensorArc = oNCCHeatGroup.AddSensorArcToComponent(oPlantSysZone, 1)
        oSensHGZone.AddNode(645, 190)
        Dim oSensCGZone As TPD.SensorArc = oNCCCoolGroup.AddSensorArcToComponent(oPlantSysZone, 1)
        oSensCGZone.AddNode(645, 210)

        'Fan Combiner
        Dim oSensFan As TPD.SensorArc = oNCCFan.AddSensorArc(oDMain)
        oSensFan.AddNode(490, 150)
        ' The extract pressure controller senses oDSFanR, the duct from the zone to damper R, on
        ' the port set on the next line.
        Dim oSensRec As TPD.SensorArc = oNCCRec.AddSensorArc(oDSFanR)
        oSensRec.SensorPort = 778
        oSensRec.AddNode(630, 290)
        Dim oSensCool As TPD.SensorArc = oNCCCool.AddSensorArcToComponent(oPlantSysZone, 1)
        oSensCool.AddNode(645, 170)
        Dim oSensHeat As TPD.SensorArc = oNCCHeat.AddSensorArcToComponent(oPlantSysZone, 1)
        oSensHeat.AddNode(645, 150)
        ' Serves NotCool despite the variable name, sensing supply duct conditions on oDMain.
        Dim oSensNotHeat As TPD.SensorArc = oNCCNotCool.AddSensorArc(oDMain)
        oSensNotHeat.SensorPort = 875

        'Pass through
        Dim oSensExit As TPD.SensorArc = oNCCPass.AddSensorArc(oDSFan)
        oSensExit.AddNode(380, 40)


        ' Controller setups

        oNCCHeatMin.ControlType = tpdControlType.tpdControlTypeManual

        oNCCHeatGroup.ControlType = tpdControlType.tpdControlTypeProportional
        oNCCHeatGroup.Setpoint = 0
        oNCCHeatGroup.Band = 0.5
        oNCCHeatGroup.Gradient = -1
        oNCCHeatGroup.Max = 1
        oNCCHeatGroup.Min = 0
        oNCCHeatGroup.SensorArc1 = oSensHGZone
        oNCCHeatGroup.SensorType = tpdSensorType.tpdSensorTypeSystemZone
        oNCCHeatGroup.SensorPresetType = tpdSensorPresetType.tpdSensorPresetHeating

        oNCCCoolMin.ControlType = tpdControlType.tpdControlTypeFallthrough

        oNCCCoolGroup.ControlType = tpdControlType.tpdControlTypeProportional
        oNCCCoolGroup.Setpoint = 0
        oNCCCoolGroup.Band = 0.5
        oNCCCoolGroup.Gradient = 1
        oNCCCoolGroup.Max = 1
        oNCCCoolGroup.Min = 0
        oNCCCoolGroup.SensorArc1 = oSensCGZone
        oNCCCoolGroup.SensorType = tpdSensorType.tpdSensorTypeSystemZone
        oNCCCoolGroup.SensorPresetType = tpdSensorPresetType.tpdSensorPresetCooling

        oNCCFan.ControlType = tpdControlType.tpdControlTypeProportional
        oNCCFan.SensorType = tpdSensorType.tpdSensorTypeDuctPres
        ' The supply fan setpoint is DamperDp1 + offset + 5, falling over a band of 5. For fan
        ' pressures 300 and 200 this gives 195 + 0 + 5 = 200.
        oNCCFan.Setpoint = DamperDp1 + tpdExtractOffset + 5
        oNCCFan.Band = 5
        oNCCFan.Gradient = -1
        oNCCFan.Min = 0
        oNCCFan.Max = 1
        oNCCFan.SensorArc1 = oSensFan

        oNCCRec.ControlType = tpdControlType.tpdControlTypeProportional
        oNCCRec.SensorType = tpdSensorType.tpdSensorTypeDuctPres
        ' The extract setpoint is offset + 10. This gives 10 whenever supply pressure exceeds
        ' extract pressure, and 123.3 for the supply 200 and extract 300 case.
        oNCCRec.Setpoint = tpdExtractOffset + 10
        oNCCRec.Band = 5
        oNCCRec.Gradient = 1
        oNCCRec.Min = 0
        oNCCRec.Max = 1
        oNCCRec.SensorArc1 = oSensRec

        oNCCConstant.ControlType = tpdControlType.tpdControlTypeFallthrough

        oNCCNotHeat.ControlType = tpdControlType.tpdControlTypeManual

        oNCCHeat.ControlType = tpdControlType.tpdControlTypeProportional
        oNCCHeat.SensorType = tpdSensorType.tpdSensorTypeSystemZone
        oNCCHeat.SensorPresetType = tpdSensorPresetType.tpdSensorPresetHeating
        oNCCHeat.Setpoint = 0
        oNCCHeat.Band = 0.5
        oNCCHeat.Gradient = -1
        oNCCHeat.Min = 0
        oNCCHeat.Max = 1
        oNCCHeat.SensorArc1 = oSensHeat

        oNCCCool.ControlType = tpdControlType.tpdControlTypeProportional
        oNCCCool.SensorType = tpdSensorType.tpdSensorTypeSystemZone
        oNCCCool.SensorPresetType = tpdSensorPresetType.tpdSensorPresetCooling
        oNCCCool.Setpoint = 0
        oNCCCool.Band = 0.5
        oNCCCool.Gradient = 1
        oNCCCool.Min = 0
        oNCCCool.Max = 1
        oNCCCool.SensorArc1 = oSensCool

        oNCCNotCool.ControlType = tpdControlType.tpdControlTypeProportional
        oNCCNotCool.SensorType = tpdSensorType.tpdSensorTypeDuctTemp
        ' NotCool acts on supply duct temperature one below MaxCoolTemp, for example 20 when the
        ' highest LowerLimit is 21.
        oNCCNotCool.Setpoint = MaxCoolTemp - 1
        oNCCNotCool.Band = 0.5
        oNCCNotCool.Gradient = 1
        oNCCNotCool.Min = 0
        oNCCNotCool.Max = 1
        oNCCNotCool.SensorArc1 = oSensNotHeat

        oNCCPass.ControlType = tpdControlType.tpdControlTypePassThruAir
        oNCCPass.Setpoint = 0
        oNCCPass.SensorArc1 = oSensExit

        'OPTIMISER BOX CONTROL
        Dim oNCCPassOp As TPD.Controller = Nothing
        ' Same optimiser controller rule as in ExportUKBR.
        If Not (tpdxGlobals.LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio And Optimiser.Behaviour = tpdxEnums.MixingBoxType.MixingBox) Then
            oNCCPassOp = oPlantSystem.AddController
            oNCCPassOp.SetPosition(320, 70)
            Dim SEExit As TPD.SensorArc = oNCCPassOp.AddSensorArc(oDSFan)
            SEExit.AddNode(380, 80)
            oNCCPassOp.AddControlArc(oPlantOpt).AddNode(270, 80)
            If Optimiser.Behaviour = tpdxEnums.MixingBoxType.Optimiser Then
                oNCCPassOp.ControlType = tpdControlType.tpdControlTypePassThruAir
                oNCCPassOp.Name = rm.GetString("LBL_PassThroughOp")
            Else
                oNCCPassOp.ControlType = tpdControlType.tpdControlTypeProportional
                oNCCPassOp.Min = 1
                oNCCPassOp.Max = 1
            End If
            oNCCPassOp.Setpoint = 0
            oNCCPassOp.SensorArc1 = SEExit
        End If


        'Day Types
        Dim dt As TPD.PlantDayType

        For i As Integer = 1 To doc.EnergyCentre.GetCalendar().GetDayTypeCount()
            dt = doc.EnergyCentre.GetCalendar().GetDayType(i)
            oNCCHeatMin.AddDayType(dt)
            oNCCHeatGroup.AddDayType(dt)
            oNCCCoolMin.AddDayType(dt)
            oNCCCoolGroup.AddDayType(dt)
            oNCCPass.AddDayType(dt)
            oNCCFan.AddDayType(dt)
            oNCCRec.AddDayType(dt)
            oNCCHeat.AddDayType(dt)
            oNCCCool.AddDayType(dt)
            oNCCNotCool.AddDayType(dt)
            oNCCNotHeat.AddDayType(dt)
            oNCCConstant.AddDayType(dt)
            ' This test mirrors the creation test above, so oNCCPassOp is never Nothing when it is
            ' called.
            If Not (tpdxGlobals.LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio And Optimiser.Behaviour = tpdxEnums.MixingBoxType.MixingBox) Then oNCCPassOp.AddDayType(dt)
        Next i

        ' Set up Groups
        ' VAVs
        ' dampers / zones
        Dim aList(1) As TPD.SystemComponent
        ' The group template is supply damper S plus the system zone, with seven controllers
        ' repeated for each zone.
        aList(0) = oPlantDamperS
        aList(1) = oPlantSysZone

        ' controllers
        Dim cList(6) As TPD.Controller
        'first terminal group controller
        cList(0) = oNCCHeatGroup
        cList(1) = oNCCCoolGroup
        cList(2) = oNCCCool
        cList(3) = oNCCHeat
        cList(4) = oNCCNotCool
        cList(5) = oNCCNotHeat
        cList(6) = oNCCConstant
        Dim oGrpR As TPD.ComponentGroup = oPlantSystem.AddGroup(aList, cList)
        oGrpR.SetMultiplicity(Members.Count)

        For Each oSfam As sysFATVAVMember In Members
            'SetComp Names Temp fix
            oSfam.Damper.Name = String.Format(rm.GetString("FMT_NameDamper"), oSfam.Zone.Name)

            ' Same slot arithmetic as ExportUKBR: components 3 and 4 for the first member, 5 and 6
            ' for the next.
            Dim oPlantDamper As TPD.Damper = CType(oSfam.Damper.Export(oGrpR.GetComponent(2 + Members.IndexOf(oSfam) * 2 + 1), False), TPD.Damper)
            Dim oSysZone As TPD.SystemZone = oSfam.Zone.Export(oGrpR.GetComponent(2 + Members.IndexOf(oSfam) * 2 + 2), False)
            'Fan Coil
            Dim oFanCoilUnit As TPD.FanCoilUnit = CType(New compFanCoilUnit(oSfam, oSfam.TerminalFan, oSfam.Radiator, Nothing, tpdxEnums.ZoneCompPositionType.Terminal).Export(oSysZone, True), TPD.FanCoilUnit)
            If CoolingCoil.DesignCondition IsNot Nothing Then
                oFanCoilUnit.HeatingDuty.AddDesignCondition(CoolingCoil.DesignCondition.TPDObject)
            End If
            oPlantDamper.Capacity = oSfam.Zone.GetZoneLoad(oPlantSystem.GetPlantRoom().GetEnergyCentre()).FloorArea
            ' Every zone damper takes the supply damper's pressure drop and a design-based minimum
            ' flow.
            oPlantDamper.DesignPressureDrop = DamperDp1
            oPlantDamper.MinimumFlowType = tpdFlowRateType.tpdFlowRateTypeDesign

            oPlantSystem.Multiplicity = oSfam.Multiplicity

            ' Apply the terminal fan match to the optimiser 
            If oSfam.FreshAirFan.FanType = tpdxEnums.FanType.Sized Then
                ' Applied without a client test, unlike the matching step in ExportUKBR.
                oSysZone.FlowRate.SizeValue1 = oSfam.HeatingCoil.DeltaT
                oSysZone.FlowRate.SizeValue2 = oSfam.CoolingCoil.DeltaT
            End If

        Next oSfam
        ' Smooth out optimiser / fan minimum setting

        If Optimiser.FlowType = tpdxEnums.FanType.Sized Then
            ' Same minimum-flow rule as ExportUKBR, but applied without a client test.
            oPlantOpt.MinFreshAirType = tpdFlowRateType.tpdFlowRateTypeTracking
            oPlantFanS.MinimumFlowType = tpdFlowRateType.tpdFlowRateTypeTracking
            oPlantFanR.MinimumFlowType = tpdFlowRateType.tpdFlowRateTypeTracking
        Else
            oPlantFanS.MinimumFlowRate.Value = oPlantOpt.MinFreshAirRate.Value
            oPlantFanR.MinimumFlowRate.Value = oPlantOpt.MinFreshAirRate.Value
        End If

        If FreshAirFan.FanType = tpdxEnums.FanType.Sized Then
            oPlantFanS.DesignFlowType = tpdFlowRateType.tpdFlowRateTypeFixedFlow
            oPlantFanR.DesignFlowType = tpdFlowRateType.tpdFlowRateTypeFixedFlow

            ' A sized supply fan also gives return damper R a fixed-flow design type; only this
            ' layout has that damper.
            oPlantDamperR.DesignFlowType = tpdFlowRateType.tpdFlowRateTypeFixedFlow

            oPlantOpt.DesignFlowType = tpdFlowRateType.tpdFlowRateTypeFixedFlow
        End If

    End Sub

    ''' <summary>
    ''' Attaches the occupancy schedule to the optimiser's TPD object in occupied mode. It removes
    ''' the schedule again for non-UKBR clients whose box is a plain mixing box. It reads
    ''' Optimiser.TPDObject, which must already be set when this runs.
    ''' </summary>
    Public Overrides Sub ApplyOccupancySchedule(ByVal sched As TPD.PlantSchedule)

        Optimiser.TPDObject.SetSchedule(sched)
        Optimiser.TPDObject.ScheduleMode = tpdOptimiserScheduleMode.tpdSchedOccupied
        ' Not applies only to the client test, so removal needs both a non-UKBR client and
        ' MixingBox behaviour.
        If Not (tpdxGlobals.LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio) And Optimiser.Behaviour = tpdxEnums.MixingBoxType.MixingBox Then Optimiser.TPDObject.RemoveSchedule()

    End Sub

    ''' <summary>
    ''' Deep-copies the system. The constructor first builds defaults, then each component is
    ''' replaced by a clone bound to the new system, and InitComponents re-points Components at the
    ''' clones. zones maps zone GUIDs to already-cloned zones; dcs and grps are passed on to the
    ''' component clones.
    ''' </summary>
    Public Overrides Function Clone(ByVal zones As System.Collections.Generic.Dictionary(Of String, Zone), ByVal grps As System.Collections.Generic.Dictionary(Of BaseGroup, BaseGroup), dcs As Dictionary(Of DesignCondition, DesignCondition)) As HVACSystem

        Dim oNewSys As New sysFATVAV
        oNewSys.Description = Me.Description
        oNewSys.Multiplicity = Me.Multiplicity
        oNewSys.Name = Me.Name
        oNewSys.GUID = Me.GUID
        ' Name, GUID and flags are copied, so the clone shares the source's GUID.
        oNewSys.ExcludeFromExport = Me.ExcludeFromExport

        oNewSys.ExtractFan = CType(Me.ExtractFan.Clone(oNewSys, Nothing, dcs, grps), compFan)
        oNewSys.FreshAirFan = CType(Me.FreshAirFan.Clone(oNewSys, Nothing, dcs, grps), compFan)
        oNewSys.Exchanger = CType(Me.Exchanger.Clone(oNewSys, Nothing, dcs, grps), compExchanger)
        oNewSys.Optimiser = CType(Me.Optimiser.Clone(oNewSys, Nothing, dcs, grps), compOptimiser)
        oNewSys.HeatingCoil = CType(Me.HeatingCoil.Clone(oNewSys, Nothing, dcs, grps), compHeatCoil)
        oNewSys.CoolingCoil = CType(Me.CoolingCoil.Clone(oNewSys, Nothing, dcs, grps), compCoolCoil)
        oNewSys.PreHeatCoil = CType(Me.PreHeatCoil.Clone(oNewSys, Nothing, dcs, grps), compPreHeat)
        oNewSys.InitComponents()

        ' Recreate the zones collection 
        Dim ZCol As New System.Collections.ObjectModel.Collection(Of Zone)
        For Each oZ As Zone In Me.Zones
            ' Every source zone's GUID must be a key in zones, or Item throws
            ' KeyNotFoundException.
            ZCol.Add(zones.Item(oZ.GUID))
        Next oZ
        ' Setting Zones creates one default member per zone. The loop below then overwrites each
        ' one from the source member that FindMemberByGUID returns for that zone's GUID.
        oNewSys.Zones = ZCol
        ' We have to do this instead because we need to access a bunch of other related properties which are not present on the Members collection
        For Each om As sysFATVAVMember In oNewSys.Members
            Dim oTemplate As sysFATVAVMember = CType(Me.FindMemberByGUID(om.Zone.GUID), sysFATVAVMember)
            om.Description = oTemplate.Description
            om.Radiator = CType(oTemplate.Radiator.Clone(oNewSys, Nothing, dcs, grps), compHeatCoil)
            om.Damper = CType(oTemplate.Damper.Clone(oNewSys, Nothing, dcs, grps), compDamper)
            om.TerminalFan = CType(oTemplate.TerminalFan.Clone(oNewSys, Nothing, dcs, grps), compFan)
            om.Zone.System = oNewSys
            ' Rebuilds the member's component list after its radiator, damper and terminal fan are
            ' replaced.
            om.InitComponents()
        Next om

        ' RegsObject is copied only when set; otherwise the new system's value is left as it is.
        If RegsObject IsNot Nothing Then oNewSys.RegsObject = RegsObject.Clone

        Return oNewSys

    End Function

    ''' <summary>
    ''' Copies supply fan, extract fan, exchanger and first-member terminal fan settings into
    ''' PropertyTransferStore, marking each part as set. For terminal flow, only the field matching
    ''' the fan type is stored: ACH, per floor area or absolute flow; Sized stores none. Any
    ''' exception, including one from reading Members(0) with no members, hands over to the base
    ''' implementation, after any fields already written.
    ''' </summary>
    Public Overrides Sub UpdatePropertyTransferStore()
        Try

            Dim oMem As sysFATVAVMember = CType(Members(0), sysFATVAVMember)
            With PropertyTransferStore
                .SupplyFanSet = True
                .SupplyFanSFP = FreshAirFan.SFP
                .SupplyFanHeatGain = FreshAirFan.HeatGainFactor
                .ExtractFanSet = True
                .ExtractFanSFP = ExtractFan.SFP
                .ExtractFanHeatGain = ExtractFan.HeatGainFactor
                .ExchangerSet = True
                .ExchangerSensEff = Exchanger.SensibleEfficiency
                .ExchangerLateEff = Exchanger.LatentEfficiency
                .TerminalFanSet = True
                If oMem.TerminalFan.FanType = tpdxEnums.FanType.AirChangesPerHour Then
                    .TerminalFanFlowRateACH = oMem.TerminalFan.FlowRateACH
                ElseIf oMem.TerminalFan.FanType = tpdxEnums.FanType.LitrePerSecPerMetreSq Then
                    .TerminalFanFlowPerArea = oMem.TerminalFan.FlowRatePerMetreSq
                ElseIf oMem.TerminalFan.FanType <> tpdxEnums.FanType.Sized Then
                    .TerminalFanFlowRate = oMem.TerminalFan.FlowRate
                End If
                .TerminalFanSFP = oMem.TerminalFan.SFP
                .TerminalFanHeatGain = oMem.TerminalFan.HeatGainFactor
                .TerminalFanFlowSizeType = oMem.TerminalFan.FanType

                ' For UKBR Studio, AmendForUKBR is applied to the finished store.
                If tpdxGlobals.LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Then
                    .AmendForUKBR()
                End If
            End With


        Catch ex As Exception
            MyBase.UpdatePropertyTransferStore()
        End Try
    End Sub

    ''' <summary>
    ''' Applies the store back, only for parts whose Set flag is true; every member's terminal fan
    ''' gets the same values. Any exception falls back to the base implementation.
    ''' </summary>
    Public Overrides Sub ApplyPropertyTransferStore()
        Try

            With PropertyTransferStore
                If .SupplyFanSet Then
                    FreshAirFan.SFP = .SupplyFanSFP
                    FreshAirFan.HeatGainFactor = .SupplyFanHeatGain
                End If
                If .ExtractFanSet Then
                    ExtractFan.SFP = .ExtractFanSFP
                    ExtractFan.HeatGainFactor = .ExtractFanHeatGain
                End If
                If .ExchangerSet Then
                    Exchanger.SensibleEfficiency = .ExchangerSensEff
                    Exchanger.LatentEfficiency = .ExchangerLateEff
                End If
                If .TerminalFanSet Then
                    For Each oMem As sysFATVAVMember In Members
                        oMem.TerminalFan.SFP = .TerminalFanSFP
                        ' A stored 0 counts as absent and leaves the fan's own value. FanType is
                        ' written last, after the rates.
                        If .TerminalFanFlowRateACH <> 0 Then oMem.TerminalFan.FlowRateACH = .TerminalFanFlowRateACH
                        If .TerminalFanFlowRate <> 0 Then oMem.TerminalFan.FlowRate = .TerminalFanFlowRate
                        If .TerminalFanFlowPerArea <> 0 Then oMem.TerminalFan.FlowRatePerMetreSq = .TerminalFanFlowPerArea
                        oMem.TerminalFan.HeatGainFactor = .TerminalFanHeatGain
                        oMem.TerminalFan.FanType = .TerminalFanFlowSizeType
                    Next oMem
                End If
            End With
        Catch ex As Exception
            MyBase.ApplyPropertyTransferStore()
        End Try
    End Sub

    ''' <summary>
    ''' Serialises in both directions, chosen by node.Type. A missing pre-heat coil is created first
    ''' and Components rebuilt, so a PreHeatCoil entry always exists. The base runs before the
    ''' fields. The element names are the keys, so renaming one changes what is written and what is
    ''' read.
    ''' </summary>
    Public Overrides Sub Serialise(ByVal node As XmlWrapper)
        If PreHeatCoilField Is Nothing Then
            PreHeatCoilField = New compPreHeat
            InitComponents()
        End If

        MyBase.Serialise(node)

        node.Serialise("Exchanger", ExchangerField)

        node.Serialise("FreshAirFan", FreshAirFanField)

        node.Serialise("ExtractFan", ExtractFanField)

        node.Serialise("Optimiser", OptimiserField)

        node.Serialise("HeatingCoil", HeatingCoilField)

        node.Serialise("CoolingCoil", CoolingCoilField)

        node.Serialise("PreHeatCoil", PreHeatCoilField)

        ' After a read the fields hold new objects, so Components is rebuilt to point at them.
        If node.Type = XmlWrapper.WRType.Read Then
            InitComponents()
        End If
    End Sub

End Class
