' Builds a variable-air-volume air-handling system that owns seven plant components: pre-heat
' coil, heat exchanger, supply and extract fans, mixing box, heating coil and cooling coil. The
' system also keeps one member per served zone. The constructor and the Zones setter, AddZone and
' Clone keep those members matched to the zones. Export writes the whole plant into a TPD plant
' room: ducts, controllers, day types and a grouped damper-and-zone pair repeated once per member.
' Export stores the new TPD system's GUID in the GUID property, and RetreieveResults later checks
' that GUID before reading radiator and heating-coil results back. Serialise, Clone and the
' property-transfer methods move the component settings in and out, and each path that replaces
' components calls InitComponents afterwards.
Imports System.Collections.ObjectModel
Imports System.ComponentModel

''' <summary>
''' VAV air-side system whose components are held in private fields, published through the
''' Components list by InitComponents, and referenced directly by Export rather than through that
''' list.
''' </summary>
Public Class sysVAV
    Inherits HVACSystem

    ''' <summary>
    ''' One field per plant component; the constructor creates all seven, so none stays Nothing
    ''' unless a property setter or a clone replaces it with Nothing.
    ''' </summary>
    Dim _exchanger As compExchanger = Nothing
    Dim _farfan As compFan = Nothing
    Dim _extrfan As compFan = Nothing
    Dim _optimiser As compOptimiser = Nothing
    Dim _heatCoil As compHeatCoil = Nothing
    Dim _coolCoil As compCoolCoil = Nothing
    Dim _preHeat As compPreHeat = Nothing

    ''' <summary>
    ''' Creates the seven components with Me as owner, applies default names and settings, and
    ''' finishes with InitComponents so that the Components list holds exactly these new instances.
    ''' </summary>
    Public Sub New(ByVal model As Model)
        MyBase.New(model)

        ' The Boolean arguments are passed to the component constructors as they stand; both fans
        ' receive the same three flags.
        _exchanger = New compExchanger(Me, False)
        _farfan = New compFan(Me, False, True, False)
        _extrfan = New compFan(Me, False, True, False)
        _optimiser = New compOptimiser(Me)
        _heatCoil = New compHeatCoil(Me)
        _coolCoil = New compCoolCoil(Me)
        _preHeat = New compPreHeat(Me)

        _exchanger.Name = RM.GetString("LBL_Exchanger")
        ' Default SFP values: 1 for the supply fan and 0.6 for the extract fan.
        ' UpdatePropertyTransferStore and ApplyPropertyTransferStore copy these values later.
        _farfan.SFP = 1
        _farfan.Name = RM.GetString("LBL_SupplyFan")
        _extrfan.SFP = 0.6
        _extrfan.Name = RM.GetString("LBL_ExtractFan")
        _optimiser.Name = RM.GetString("LBL_MixingBox")
        _heatCoil.Name = RM.GetString("LBL_HeatingCoil")
        _coolCoil.Name = RM.GetString("LBL_CoolingCoil")
        _preHeat.Name = RM.GetString("LBL_PreHeatCoil")

        ' Both fans start as Sized; Export reads each member's FreshAirFan.FanType to decide
        ' whether to write the zone flow sizing values.
        _farfan.FanType = tpdxEnums.FanType.Sized
        _extrfan.FanType = tpdxEnums.FanType.Sized

        ' Option 2 is switched on for the cooling coil and the supply fan. DehumDewpoint 5 is the
        ' amount Export adds to the cooling off-coil value at the first modifier-table point, and
        ' it only takes effect when the coil uses option 1.
        _coolCoil.SetExtraOption(2, True)
        _coolCoil.DehumDewpoint = 5

        _farfan.SetExtraOption(2, True)

        ' Must run after all seven fields are assigned, because it copies the current field
        ' references into Components.
        InitComponents()

    End Sub

    <OurCategory("LBL_System"), Browsable(False)>
    Public Overrides ReadOnly Property Type() As tpdxEnums.SystemType
        Get
            ' Fixed to sysVAV here. The sysBaseline5 branches in the Zones setter and in Export
            ' are only taken when Type reports sysBaseline5.
            Return tpdxEnums.SystemType.sysVAV
        End Get
    End Property

    <Browsable(False)>
    Public Overrides ReadOnly Property TypeStr() As String
        Get
            ' Export prefixes the TPD system name with this text and also compares it against the
            ' baseline-number strings in its Select Case.
            Return RM.GetString("LBL_VAV")
        End Get
    End Property

    ''' <summary>
    ''' Rebuilds the Components list from the current field values in a fixed order. It runs from
    ''' the constructor, Clone and Serialise, each time after the fields may have been replaced.
    ''' </summary>
    Public Overrides Sub InitComponents()
        ' Clearing first keeps repeated calls from duplicating entries, and it drops any component
        ' instance that a property setter has since replaced.
        Me.Components.Clear()
        Me.Components.Add(_preHeat)
        Me.Components.Add(_exchanger)
        Me.Components.Add(_farfan)
        Me.Components.Add(_extrfan)
        Me.Components.Add(_optimiser)
        Me.Components.Add(_heatCoil)
        Me.Components.Add(_coolCoil)
        ' Both coils are flagged as having a setpoint before the base class processes the list.
        _heatCoil.HasSetpoint = True
        _coolCoil.HasSetpoint = True
        MyBase.InitComponents()
    End Sub

    ''' <summary>
    ''' Passes the initialisation kind to every component first and then to the base class, so
    ''' base-class handling sees components that have already been initialised.
    ''' </summary>
    Public Overrides Sub InitSpecial(type As tpdxEnums.InitType)
        _exchanger.InitSpecial(type)
        _farfan.InitSpecial(type)
        _extrfan.InitSpecial(type)
        _optimiser.InitSpecial(type)
        _heatCoil.InitSpecial(type)
        _coolCoil.InitSpecial(type)
        _preHeat.InitSpecial(type)

        MyBase.InitSpecial(type)
    End Sub

    ''' <summary>
    ''' The setters below only swap the field. Components keeps the old instance until
    ''' InitComponents runs again, which is why Clone calls it after assigning all seven clones.
    ''' </summary>
    Public Property ExtractFan() As compFan
        Get
            Return _extrfan
        End Get
        Set(value As compFan)
            _extrfan = value
        End Set
    End Property
    Public Property FreshAirFan() As compFan
        Get
            Return _farfan
        End Get
        Set(value As compFan)
            _farfan = value
        End Set
    End Property

    Public Property PreHeatCoil() As compPreHeat
        Get
            Return _preHeat
        End Get
        Set(value As compPreHeat)
            _preHeat = value
        End Set
    End Property

    Public Property Exchanger() As compExchanger
        Get
            Return _exchanger
        End Get
        Set(ByVal value As compExchanger)
            _exchanger = value
        End Set
    End Property

    Public Property Optimiser() As compOptimiser
        Get
            Return _optimiser
        End Get
        Set(ByVal value As compOptimiser)
            _optimiser = value
        End Set
    End Property

    Public Property HeatingCoil() As compHeatCoil
        Get
            Return _heatCoil
        End Get
        Set(ByVal value As compHeatCoil)
            _heatCoil = value
        End Set
    End Property
    Public Property CoolingCoil() As compCoolCoil
        Get
            Return _coolCoil
        End Get
        Set(ByVal value As compCoolCoil)
            _coolCoil = value
        End Set
    End Property

    ''' <summary>
    ''' The getter returns ZonesField directly. The setter passes the new collection to the base
    ''' class and then reconciles Members in two passes: it removes members whose zone is gone, then
    ''' adds a member for each zone that has none.
    ''' </summary>
    <OurCategory("LBL_System"), Browsable(False)>
    Public Overrides Property Zones() As Collection(Of Zone)
        Get
            Return ZonesField
        End Get
        Set(values As Collection(Of Zone))
            ' Members are reconciled only after the base setter has run, because the checks below
            ' read Me.Zones and so see the new collection.
            MyBase.Zones = values

            ' The two branches differ only in member type. Baseline 5 casts to and creates
            ' npoPackVAVReheatMember, the other branch uses sysVAVMember, so every existing member
            ' must already be of the type for its branch or the CType throws.
            If Type = tpdxEnums.SystemType.sysBaseline5 Then
                ' Walks backwards so that Remove does not shift entries that have not been visited
                ' yet; a forward walk would skip the member after each removal.
                For i As Integer = Me.Members.Count - 1 To 0 Step -1
                    Dim _m As npoPackVAVReheatMember = CType(Me.Members(i), npoPackVAVReheatMember)
                    If Not Me.Zones.Contains(_m.Zone) Then
                        Me.Members.Remove(_m)
                    End If
                Next i
                ' Zones are visited from last to first, so new members are appended in reverse
                ' zone order. For example, zones A, B, C with no members produce members C, B, A.
                ' Export's group indices follow Members order.
                For i As Integer = Me.Zones.Count - 1 To 0 Step -1
                    Dim z As Zone = Me.Zones(i)
                    z.System = Me
                    Dim found As Boolean = False
                    For j As Integer = 0 To Me.Members.Count - 1
                        If Me.Members(j).Zone Is z Then
                            found = True
                            Exit For
                        End If
                    Next
                    ' Only zones without a member get one, so setting the same collection twice
                    ' leaves Members unchanged; a zone listed twice still ends up with a single
                    ' member.
                    If Not found Then
                        Dim _m As New npoPackVAVReheatMember(Me)
                        _m.Zone = z
                        Me.Members.Add(_m)
                    End If
                Next i
            Else
                ' Same two-pass reconciliation for ordinary VAV members: remove orphans backwards,
                ' then add a sysVAVMember for each uncovered zone.
                For i As Integer = Me.Members.Count - 1 To 0 Step -1
                    Dim _m As sysVAVMember = CType(Me.Members(i), sysVAVMember)
                    If Not Me.Zones.Contains(_m.Zone) Then
                        Me.Members.Remove(_m)
                    End If
                Next i
                ' Each zone is also pointed back at this system, including zones that already had
                ' a member.
                For i As Integer = Me.Zones.Count - 1 To 0 Step -1
                    Dim z As Zone = Me.Zones(i)
                    z.System = Me
                    Dim found As Boolean = False
                    For j As Integer = 0 To Me.Members.Count - 1
                        If Me.Members(j).Zone Is z Then
                            found = True
                            Exit For
                        End If
                    Next
                    If Not found Then
                        Dim _m As New sysVAVMember(Me)
                        _m.Zone = z
                        Me.Members.Add(_m)
                    End If
                Next i
            End If
        End Set
    End Property

    ''' <summary>
    ''' Adds a single zone and its member without rebuilding the others. The new member copies its
    ''' settings from the first existing member, so newly added zones start like the earliest one.
    ''' Passing a zone that is already present does nothing.
    ''' </summary>
    Public Overrides Sub AddZone(_zone As Zone)
        ' The whole body is skipped for a zone already in Zones, so a repeated call adds neither a
        ' zone nor a member.
        If Not Zones.Contains(_zone) Then
            Zones.Add(_zone)
            _zone.System = Me

            Dim found As Boolean = False
            For j As Integer = 0 To Members.Count - 1
                If Members(j).Zone Is _zone Then
                    found = True
                    Exit For
                End If
            Next

            If Not found Then
                ' Always creates a sysVAVMember, whatever Type reports.
                Dim _m As New sysVAVMember(Me)
                _m.Zone = _zone
                ' With no existing members the new member keeps its constructor defaults;
                ' otherwise the first member acts as the template.
                If (Me.Members.Count > 0) Then
                    Dim m0 As sysVAVMember = CType(Me.Members.First(), sysVAVMember)
                    ' Copy useful info over from "first member"  
                    _m.Description = m0.Description
                    ' A copy is needed for the Radiator so the a subsequently edit to the existing 
                    ' does not updated the new member => these components needs its own heat coil 
                    _m.Radiator = m0.Radiator.Clone(_m, Nothing, Nothing)
                    ' The damper is cloned as well, so the new member gets its own damper
                    ' instance; no design-condition or group dictionaries are passed.
                    _m.Damper = m0.Damper.Clone(_m, Nothing, Nothing)

                    ' The radiator group is shared by reference, not cloned, so both radiators
                    ' belong to the same group object.
                    If (m0.Radiator.Group IsNot Nothing) Then
                        _m.Radiator.Group = m0.Radiator.Group
                    End If
                    ' Rebuilds the member's own component list after its radiator and damper have
                    ' been replaced.
                    _m.InitComponents()
                    _m.Zone.System = Me
                End If

                ' The member is appended whether or not it was initialised from a template.
                Members.Add(_m)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes this system into a TPD plant room. It first syncs flow rates and derives limits and
    ''' pressure drops, then creates the components, lays them out and joins them with ducts. After
    ''' that it builds the controller network, registers every day type on the controllers, groups
    ''' the per-zone damper and zone pair, and exports each member into its copy of the group.
    ''' </summary>
    Public Overrides Sub Export(ByVal plant As TPD.PlantRoom)

        ' Changes the model itself: the extract fan flow rate and the mixing-box maximum fresh air
        ' both take the supply fan flow rate before anything is exported.
        ExtractFan.FlowRate = FreshAirFan.FlowRate
        Optimiser.MaxFreshAir = FreshAirFan.FlowRate

        ' fHighest ends as the smallest zone upper limit and fLowest as the largest zone lower
        ' limit. For example, upper limits 26 and 24 give 24, and lower limits 18 and 21 give 21.
        ' With no zones the starting values 150 and -50 remain.
        Dim fHighest As Double = 150
        Dim fLowest As Double = -50
        For Each z As Zone In Zones
            If z.UpperLimit < fHighest Then fHighest = z.UpperLimit
            If z.LowerLimit > fLowest Then fLowest = z.LowerLimit
        Next

        Dim sfaDP As Double
        Dim efaDP As Double
        Dim sfaDamper As Double
        Dim sfaDuct As Double
        Dim efaDamper As Double
        Dim mixingBoxDP As Double

        ' Damper and duct pressure drops come from the two fan pressures. For example, supply 300
        ' and extract 150 give a supply damper of 300×2/3−5 = 195 and an extract damper of
        ' 150×2/3+5 = 105.
        sfaDP = FreshAirFan.Pressure
        efaDP = ExtractFan.Pressure
        sfaDamper = (sfaDP * 2 / 3) - 5
        efaDamper = (efaDP * 2 / 3) + 5

        ' Supply greater than extract: the mixing box takes a third of the difference and the
        ' supply duct gets 0. With 300 and 150 that is (300−150)/3 = 50.
        If sfaDP > efaDP Then
            mixingBoxDP = (sfaDP - efaDP) / 3
            sfaDuct = 0
        ElseIf sfaDP = efaDP Then

            ' Equal pressures: both values are (sfaDamper+5)/10. With 300 and 300, sfaDamper is
            ' 195, so both become 200/10 = 20.
            sfaDuct = (sfaDamper + 5) / 10
            mixingBoxDP = sfaDuct
        Else
            ' Extract greater than supply: the mixing box is (sfaDamper+5)/10 and the supply duct
            ' adds the pressure gap. With supply 150 and extract 300, sfaDamper is 95, the mixing
            ' box is 10 and sfaDuct is 10+300−150 = 160.
            mixingBoxDP = (sfaDamper + 5) / 10
            sfaDuct = mixingBoxDP + efaDP - sfaDP
        End If

        ' The GUID of the new TPD system is stored on this object; RetreieveResults later refuses
        ' a TPD system whose GUID differs.
        Dim system As TPD.System = CType(plant, TPD.IPlantRoom).AddSystem()
        Me.GUID = CType(system, TPD.ISystem).GUID
        ' A data-store integer keyed by "AshraeSystemType" plus the system GUID is written only
        ' when TypeStr equals the formatted baseline text for 5 or 7; any other TypeStr writes
        ' nothing.
        Select Case Me.TypeStr
            Case FmtStr("FMT_BaselineSystemNo", "5")
                CType(CType(CType(system, TPD.ISystem).GetPlantRoom(), TPD.IPlantRoom).GetEnergyCentre(), TPD.IEnergyCentre).DataStore.SetInt("AshraeSystemType" & CType(system, TPD.ISystem).GUID, 5)
            Case FmtStr("FMT_BaselineSystemNo", "7")
                CType(CType(CType(system, TPD.ISystem).GetPlantRoom(), TPD.IPlantRoom).GetEnergyCentre(), TPD.IEnergyCentre).DataStore.SetInt("AshraeSystemType" & CType(system, TPD.ISystem).GUID, 7)
        End Select

        'Add two junctions
        Dim cool As TPD.CoolingCoil = Nothing
        Dim dx As TPD.DXCoil = Nothing
        Dim heatt As TPD.HeatingCoil = Nothing

        ' The TPD system name is TypeStr, a spaced dash, then this system's Name.
        CType(system, TPD.ISystem).Name = TypeStr & " - " & Name
        ' junc is the supply-side inlet junction and junc2 receives the exchanger's second outlet;
        ' both get positions and ducts further down.
        Dim junc As TPD.Junction = CType(system, TPD.ISystem).AddJunction()
        Dim junc2 As TPD.Junction = CType(system, TPD.ISystem).AddJunction()


        ' Each component's Export receives the new system and True, and the returned TPD objects
        ' are wired together by the code below.
        Dim tpdExchanger As TPD.Exchanger = Exchanger.Export(system, True)
        Dim supplyFan As TPD.Fan = FreshAirFan.Export(system, True)
        Dim tpdExtractFan As TPD.Fan = ExtractFan.Export(system, True)
        Dim supplyDamper As TPD.Damper = CType(system, TPD.ISystem).AddDamper()
        Dim extractDamper As TPD.Damper = CType(system, TPD.ISystem).AddDamper()
        Dim zoneComponent As TPD.SystemZone = CType(system, TPD.ISystem).AddSystemZone()
        Dim tpdOptimiser As TPD.Optimiser = Optimiser.Export(system, True)
        Dim jointe2 As TPD.Junction = CType(system, TPD.ISystem).AddJunction()
        Dim heatAfterFan As TPD.HeatingCoil = HeatingCoil.Export(system, True)

        ' Baseline 5 exports the cooling coil as a DX coil into dx and leaves cool as Nothing;
        ' otherwise the reverse. Every later use checks Type the same way, so these branches must
        ' stay matched.
        If Type = tpdxEnums.SystemType.sysBaseline5 Then
            dx = CoolingCoil.ExportDXCoolingCoil(system, True)
        Else
            cool = CoolingCoil.Export(system, True)
        End If

        ' These coordinates only place the items on the system drawing; the ducts and arcs below
        ' add bend nodes in the same coordinate space.
        junc.SetPosition(100, 110)
        junc2.SetPosition(100, 190)
        tpdExchanger.SetPosition(160, 100)
        tpdOptimiser.SetPosition(240, 100)
        heatAfterFan.SetPosition(350, 100)
        If Type = tpdxEnums.SystemType.sysBaseline5 Then
            dx.SetPosition(310, 100)
        Else
            cool.SetPosition(310, 100)
        End If
        supplyFan.SetPosition(390, 100)
        tpdExtractFan.SetPosition(380, 240)
        supplyDamper.SetPosition(530, 90)
        extractDamper.SetPosition(530, 240)
        zoneComponent.SetPosition(630, 80)
        jointe2.SetPosition(240, 200)
        tpdExtractFan.SetDirection(TPD.tpdDirection.tpdDirectionUp)
        extractDamper.SetDirection(TPD.tpdDirection.tpdDirectionUp)
        junc2.SetDirection(TPD.tpdDirection.tpdDirectionUp)
        jointe2.SetDirection(TPD.tpdDirection.tpdDirectionLeft)

        ' The pressure drops derived above go onto the supply damper, the extract damper and the
        ' mixing box.
        CType(supplyDamper, TPD.IDamper).DesignPressureDrop = sfaDamper
        CType(extractDamper, TPD.IDamper).DesignPressureDrop = efaDamper
        ' mixingBoxDP is used only here, as the mixing box design pressure drop.
        CType(tpdOptimiser, TPD.IOptimiser).DesignPressureDrop = mixingBoxDP

        If Type = tpdxEnums.SystemType.sysBaseline5 Then
            ' The cooling off-coil minimum is the tightest zone upper limit minus the coil DeltaT.
            ' For example, 24 − 10 gives 14.
            CType(CType(dx, TPD.IDXCoil).MinimumOffcoil, TPD.IProfileData).Value = fHighest - CoolingCoil.DeltaT
            ' With cooling-coil option 1, any existing modifiers are replaced by a multiplication
            ' table on the outside variable with two points. With 24, DeltaT 10 and DehumDewpoint
            ' 5, the points are (0.5, 19) and (0.6, 14).
            If CoolingCoil.UsesExtraOption(1) Then
                CType(CType(dx, TPD.IDXCoil).MinimumOffcoil, TPD.IProfileData).ClearModifiers()
                Dim table As TPD.ProfileDataModifierTable = CType(CType(dx, TPD.IDXCoil).MinimumOffcoil, TPD.IProfileData).AddModifierTable()
                CType(table, TPD.IProfileDataModifierTable).Multiplier = TPD.tpdProfileDataModifierMultiplier.tpdProfileDataModifierMultiplication
                CType(table, TPD.IProfileDataModifierTable).Clear()
                CType(table, TPD.IProfileDataModifierTable).SetVariable(1, TPD.tpdProfileDataVariableType.tpdProfileDataVariableOutside)
                CType(table, TPD.IProfileDataModifierTable).AddPoint(0.5, fHighest - CoolingCoil.DeltaT + CoolingCoil.DehumDewpoint)
                CType(table, TPD.IProfileDataModifierTable).AddPoint(0.6, fHighest - CoolingCoil.DeltaT)
            End If
        Else
            ' Same off-coil minimum and optional modifier table as the DX branch, applied to the
            ' chilled-water cooling coil.
            CType(CType(cool, TPD.ICoolingCoil).MinimumOffcoil, TPD.IProfileData).Value = fHighest - CoolingCoil.DeltaT
            If CoolingCoil.UsesExtraOption(1) Then
                CType(CType(cool, TPD.ICoolingCoil).MinimumOffcoil, TPD.IProfileData).ClearModifiers()
                Dim table As TPD.ProfileDataModifierTable = CType(CType(cool, TPD.ICoolingCoil).MinimumOffcoil, TPD.IProfileData).AddModifierTable()
                CType(table, TPD.IProfileDataModifierTable).Multiplier = TPD.tpdProfileDataModifierMultiplier.tpdProfileDataModifierMultiplication
                CType(table, TPD.IProfileDataModifierTable).Clear()
                CType(table, TPD.IProfileDataModifierTable).SetVariable(1, TPD.tpdProfileDataVariableType.tpdProfileDataVariableOutside)
                CType(table, TPD.IProfileDataModifierTable).AddPoint(0.5, fHighest - CoolingCoil.DeltaT + CoolingCoil.DehumDewpoint)
                CType(table, TPD.IProfileDataModifierTable).AddPoint(0.6, fHighest - CoolingCoil.DeltaT)
            End If
        End If
        ' The heating-coil off-coil maximum is the tightest zone lower limit plus the coil DeltaT.
        ' For example, 21 + 8 gives 29.
        CType(CType(heatAfterFan, TPD.IHeatingCoil).MaximumOffcoil, TPD.IProfileData).Value = fLowest + HeatingCoil.DeltaT
        Dim ductToEx As TPD.Duct = Nothing
        Dim ductFan As TPD.Duct = Nothing
        Dim ductDamper As TPD.Duct = Nothing
        Dim ductEx1 As TPD.Duct = Nothing
        Dim ductExFan As TPD.Duct = Nothing

        ' When the pre-heat coil is enabled it sits between the inlet junction and the exchanger;
        ' either way, ductToEx is the first duct leaving junc and is later sensed by the ASHRAE
        ' controller.
        If PreHeatCoil.Enabled Then
            heatt = PreHeatCoil.Export(system, True)
            heatt.SetPosition(130, 100)
            ductToEx = CType(system, TPD.ISystem).AddDuct(junc, 1, heatt, 1)
            CType(system, TPD.ISystem).AddDuct(heatt, 1, tpdExchanger, 1)
        Else
            ductToEx = CType(system, TPD.ISystem).AddDuct(junc, 1, tpdExchanger, 1)
        End If
        ' Supply path: exchanger port 1, mixing box port 1, cooling coil, heating coil, supply
        ' fan, supply damper, then zone.
        CType(system, TPD.ISystem).AddDuct(tpdExchanger, 1, tpdOptimiser, 1)
        If Type = tpdxEnums.SystemType.sysBaseline5 Then
            CType(system, TPD.ISystem).AddDuct(tpdOptimiser, 1, dx, 1)
            CType(system, TPD.ISystem).AddDuct(dx, 1, heatAfterFan, 1)
        Else
            CType(system, TPD.ISystem).AddDuct(tpdOptimiser, 1, cool, 1)
            CType(system, TPD.ISystem).AddDuct(cool, 1, heatAfterFan, 1)
        End If
        ductFan = CType(system, TPD.ISystem).AddDuct(heatAfterFan, 1, supplyFan, 1)
        ductDamper = CType(system, TPD.ISystem).AddDuct(supplyFan, 1, supplyDamper, 1)
        CType(system, TPD.ISystem).AddDuct(supplyDamper, 1, zoneComponent, 1)
        ' Extract path: zone, extract damper, extract fan, then junction jointe2. The two nodes
        ' route the duct around the drawing.
        ductEx1 = CType(system, TPD.ISystem).AddDuct(zoneComponent, 1, extractDamper, 1)
        CType(ductEx1, TPD.IDuct).AddNode(680, 110)
        CType(ductEx1, TPD.IDuct).AddNode(680, 260)
        CType(system, TPD.ISystem).AddDuct(extractDamper, 1, tpdExtractFan, 1)
        ductExFan = CType(system, TPD.ISystem).AddDuct(tpdExtractFan, 1, jointe2, 1)
        CType(ductExFan, TPD.IDuct).AddNode(250, 250)
        ' jointe2 splits the extract air into the exchanger's and the mixing box's second ports,
        ' and exchanger port 2 then leaves through junc2.
        CType(system, TPD.ISystem).AddDuct(jointe2, 1, tpdExchanger, 2)
        CType(system, TPD.ISystem).AddDuct(jointe2, 1, tpdOptimiser, 2)
        CType(system, TPD.ISystem).AddDuct(tpdExchanger, 2, junc2, 1)
        ' Twelve controllers are always created here; the fresh-air option and the ASHRAE branch
        ' add more further down.
        Dim heatControllerMin As TPD.Controller = CType(system, TPD.ISystem).AddController()
        CType(heatControllerMin, TPD.IController).Name = RM.GetString("LBL_HeatMin")
        Dim heatControllerGroup As TPD.Controller = CType(system, TPD.ISystem).AddController()
        CType(heatControllerGroup, TPD.IController).Name = RM.GetString("LBL_HeatGroup")
        Dim coolControllerMin As TPD.Controller = CType(system, TPD.ISystem).AddController()
        CType(coolControllerMin, TPD.IController).Name = RM.GetString("LBL_CoolMin")
        Dim coolControllerGroup As TPD.Controller = CType(system, TPD.ISystem).AddController()
        CType(coolControllerGroup, TPD.IController).Name = RM.GetString("LBL_CoolGroup")
        Dim fanPressureController As TPD.Controller = CType(system, TPD.ISystem).AddController()
        CType(fanPressureController, TPD.IController).Name = RM.GetString("LBL_FanPresure")
        Dim extractPressureController As TPD.Controller = CType(system, TPD.ISystem).AddController()
        CType(extractPressureController, TPD.IController).Name = RM.GetString("LBL_ExtractPresure")
        Dim exchangerController As TPD.Controller = CType(system, TPD.ISystem).AddController()
        CType(exchangerController, TPD.IController).Name = RM.GetString("LBL_PassThrough")
        Dim heatNotAboveController As TPD.Controller = CType(system, TPD.ISystem).AddController()
        CType(heatNotAboveController, TPD.IController).Name = RM.GetString("LBL_Heating")
        Dim coolNotAboveController As TPD.Controller = CType(system, TPD.ISystem).AddController()
        CType(coolNotAboveController, TPD.IController).Name = RM.GetString("LBL_Cooling")
        Dim heatNotBelowController As TPD.Controller = CType(system, TPD.ISystem).AddController()
        CType(heatNotBelowController, TPD.IController).Name = RM.GetString("LBL_NotCooling")
        Dim coolNotBelowController As TPD.Controller = CType(system, TPD.ISystem).AddController()
        CType(coolNotBelowController, TPD.IController).Name = RM.GetString("LBL_HeatingMin")
        Dim switchConroller As TPD.Controller = CType(system, TPD.ISystem).AddController()
        CType(switchConroller, TPD.IController).Name = RM.GetString("LBL_Max")
        CType(heatControllerMin, TPD.IController).SetPosition(370, 180)
        CType(heatControllerGroup, TPD.IController).SetPosition(540, 180)
        CType(coolControllerMin, TPD.IController).SetPosition(330, 200)
        CType(coolControllerGroup, TPD.IController).SetPosition(570, 200)
        CType(fanPressureController, TPD.IController).SetPosition(440, 140)
        CType(extractPressureController, TPD.IController).SetPosition(460, 280)
        CType(exchangerController, TPD.IController).SetPosition(320, 30)
        CType(heatNotAboveController, TPD.IController).SetPosition(600, 140)
        CType(coolNotAboveController, TPD.IController).SetPosition(620, 160)
        CType(heatNotBelowController, TPD.IController).SetPosition(510, 160)
        CType(coolNotBelowController, TPD.IController).SetPosition(570, 140)
        CType(switchConroller, TPD.IController).SetPosition(540, 140)
        ' heatControllerMin drives the heating coil and chains to heatControllerGroup;
        ' coolControllerMin does the same for the cooling coil with coolControllerGroup.
        CType(CType(heatControllerMin, TPD.IController).AddControlArc(heatAfterFan), TPD.IControlArc).AddNode(360, 190)
        CType(CType(heatControllerMin, TPD.IController).AddChainArc(heatControllerGroup), TPD.IControlArc).AddNode(380, 190)
        If Type = tpdxEnums.SystemType.sysBaseline5 Then
            CType(CType(coolControllerMin, TPD.IController).AddControlArc(dx), TPD.IControlArc).AddNode(320, 210)
        Else
            CType(CType(coolControllerMin, TPD.IController).AddControlArc(cool), TPD.IControlArc).AddNode(320, 210)
        End If
        CType(CType(coolControllerMin, TPD.IController).AddChainArc(coolControllerGroup), TPD.IControlArc).AddNode(340, 210)
        CType(CType(fanPressureController, TPD.IController).AddControlArc(supplyFan), TPD.IControlArc).AddNode(410, 150)
        CType(CType(extractPressureController, TPD.IController).AddControlArc(tpdExtractFan), TPD.IControlArc).AddNode(420, 290)
        CType(CType(exchangerController, TPD.IController).AddControlArc(tpdExchanger), TPD.IControlArc).AddNode(180, 40)
        ' Chain tree on the damper side: switchConroller chains to coolNotAboveController and
        ' coolNotBelowController, coolNotBelowController chains to the heat-not-above and
        ' heat-not-below controllers, and switchConroller alone drives the supply damper.
        CType(CType(coolNotBelowController, TPD.IController).AddChainArc(heatNotAboveController), TPD.IControlArc).AddNode(580, 150)
        CType(CType(coolNotBelowController, TPD.IController).AddChainArc(heatNotBelowController), TPD.IControlArc).AddNode(580, 170)
        CType(CType(switchConroller, TPD.IController).AddChainArc(coolNotAboveController), TPD.IControlArc).AddNode(550, 170)
        CType(CType(switchConroller, TPD.IController).AddChainArc(coolNotBelowController), TPD.IControlArc).AddNode(550, 150)
        ' This control arc gets no bend node, unlike the other arcs.
        CType(switchConroller, TPD.IController).AddControlArc(supplyDamper)

        ' The group, not-above and minimum-fresh-air controllers all sense port 1 of the system
        ' zone; each sensor arc is later made that controller's SensorArc1.
        Dim heatNext As TPD.SensorArc = CType(heatControllerGroup, TPD.IController).AddSensorArcToComponent(zoneComponent, 1)
        CType(heatNext, TPD.ISensorArc).AddNode(645, 190)
        Dim coolNext As TPD.SensorArc = CType(coolControllerGroup, TPD.IController).AddSensorArcToComponent(zoneComponent, 1)
        CType(coolNext, TPD.ISensorArc).AddNode(645, 210)
        ' Extract pressure is sensed on the zone-to-extract-damper duct with sensor port 778, and
        ' heat-not-below senses the fan-to-damper duct with port 875; both port numbers are used
        ' as given.
        Dim extrPres As TPD.SensorArc = CType(extractPressureController, TPD.IController).AddSensorArc(ductEx1)
        CType(extrPres, TPD.ISensorArc).SensorPort = 778
        CType(extrPres, TPD.ISensorArc).AddNode(630, 290)
        Dim coolAbove As TPD.SensorArc = CType(coolNotAboveController, TPD.IController).AddSensorArcToComponent(zoneComponent, 1)
        CType(coolAbove, TPD.ISensorArc).AddNode(645, 170)
        Dim heatAbove As TPD.SensorArc = CType(heatNotAboveController, TPD.IController).AddSensorArcToComponent(zoneComponent, 1)
        CType(heatAbove, TPD.ISensorArc).AddNode(645, 150)
        Dim heatBelow As TPD.SensorArc = CType(heatNotBelowController, TPD.IController).AddSensorArc(ductDamper)
        CType(heatBelow, TPD.ISensorArc).SensorPort = 875
        Dim exchElec As TPD.SensorArc = CType(exchangerController, TPD.IController).AddSensorArc(ductFan)
        CType(exchElec, TPD.ISensorArc).AddNode(380, 40)
        ' The numeric control types 3 and 4 are assigned as literal values; switchConroller and
        ' coolNotBelowController get 4 and 3 below.
        CType(heatControllerMin, TPD.IController).ControlType = 3
        CType(coolControllerMin, TPD.IController).ControlType = 4
        CType(heatControllerGroup, TPD.IController).SensorArc1 = heatNext
        ' The thermostat controllers differ only when LCUKBR() is true. Heating then passes −0.25
        ' and cooling 0.25 instead of 0, and the last argument is 0.5 in both cases.
        If LCUKBR() Then
            SetupASCtrl(heatControllerGroup, tpdxEnums.CtrlSetup.ThermLL, -0.25, 0.5)
        Else
            SetupASCtrl(heatControllerGroup, tpdxEnums.CtrlSetup.ThermLL, 0, 0.5)
        End If
        CType(coolControllerGroup, TPD.IController).SensorArc1 = coolNext
        If LCUKBR() Then
            SetupASCtrl(coolControllerGroup, tpdxEnums.CtrlSetup.ThermUL, 0.25, 0.5)
        Else
            SetupASCtrl(coolControllerGroup, tpdxEnums.CtrlSetup.ThermUL, 0, 0.5)
        End If
        CType(extractPressureController, TPD.IController).SensorArc1 = extrPres
        ' The extract-pressure setting is the supply duct drop plus 10 with a band of 5. With
        ' sfaDuct 160 that gives 170; with sfaDuct 0 it gives 10.
        SetupASCtrl(extractPressureController, tpdxEnums.CtrlSetup.Press, sfaDuct + 10, 5)
        CType(extractPressureController, TPD.IController).Gradient = 1
        CType(switchConroller, TPD.IController).ControlType = 4
        CType(coolNotBelowController, TPD.IController).ControlType = 3
        CType(heatNotAboveController, TPD.IController).SensorArc1 = heatAbove
        If LCUKBR() Then
            SetupASCtrl(heatNotAboveController, tpdxEnums.CtrlSetup.ThermLL, -0.25, 0.5)
        Else
            SetupASCtrl(heatNotAboveController, tpdxEnums.CtrlSetup.ThermLL, 0, 0.5)
        End If
        CType(coolNotAboveController, TPD.IController).SensorArc1 = coolAbove
        If LCUKBR() Then
            SetupASCtrl(coolNotAboveController, tpdxEnums.CtrlSetup.ThermUL, 0.25, 0.5)
        Else
            SetupASCtrl(coolNotAboveController, tpdxEnums.CtrlSetup.ThermUL, 0, 0.5)
        End If
        CType(heatNotBelowController, TPD.IController).SensorArc1 = heatBelow
        ' The heat-not-below controller is set from the tightest lower limit minus 1. For example,
        ' 21 gives 20.
        SetupASCtrl(heatNotBelowController, tpdxEnums.CtrlSetup.TempLowZero, fLowest - 1, 0.5)
        CType(exchangerController, TPD.IController).SensorArc1 = exchElec
        ' The exchanger controller senses the duct after the heating coil and uses the
        ' pass-through setup with zero arguments.
        SetupASCtrl(exchangerController, tpdxEnums.CtrlSetup.TempPassThrough, 0, 0)
        ' LCUKBR() decides whether the exchanger flags gain the normally-open or the
        ' normally-closed bit; the existing flags are kept by the Or.
        If LCUKBR() Then
            CType(tpdExchanger, TPD.IExchanger).Flags = CType(tpdExchanger, TPD.IExchanger).Flags Or TPD.tpdExchangerFlags.tpdTSDNormallyOpen
        Else
            CType(tpdExchanger, TPD.IExchanger).Flags = CType(tpdExchanger, TPD.IExchanger).Flags Or TPD.tpdExchangerFlags.tpdTSDNormallyClosed
        End If

        ' Both stay Nothing unless supply-fan option 1 is set; the day-type loop and the grouping
        ' check the same option before touching them, so all three checks must stay in step.
        Dim switchMinVSat As TPD.Controller = Nothing
        Dim switchMinV As TPD.Controller = Nothing
        ' With option 1, a minimum-fresh-air controller senses optimiser results at the zone and
        ' is chained from switchConroller, and a switch controller is placed between the
        ' fan-pressure controller and switchConroller. The fan-pressure controller then runs as
        ' max-band-with-sum between 0.1 and 1.
        If FreshAirFan.UsesExtraOption(1) Then
            switchMinV = CType(system, TPD.ISystem).AddController()
            CType(switchMinV, TPD.IController).Name = RM.GetString("LBL_MinFreshAir")
            CType(switchMinV, TPD.IController).SetPosition(580, 120)
            Dim minVSensor As TPD.SensorArc = CType(switchMinV, TPD.IController).AddSensorArcToComponent(zoneComponent, 1)
            CType(minVSensor, TPD.ISensorArc).AddNode(640, 130)
            CType(switchMinV, TPD.IController).SensorArc1 = minVSensor
            CType(switchConroller, TPD.IController).AddChainArc(switchMinV)
            CType(switchMinV, TPD.IController).SensorType = TPD.tpdSensorType.tpdOptimiserResults
            CType(switchMinV, TPD.IController).Setpoint = 0
            CType(switchMinV, TPD.IController).Band = 2
            CType(switchMinV, TPD.IController).Gradient = -1
            switchMinVSat = CType(system, TPD.ISystem).AddController()
            CType(CType(switchMinVSat, TPD.IController).AddChainArc(switchConroller), TPD.IControlArc).AddNode(480, 150)
            CType(switchMinVSat, TPD.IController).ControlType = TPD.tpdControlType.tpdControlSwitch
            CType(switchMinVSat, TPD.IController).SetPosition(470, 140)
            ' The fan-pressure controller chains to the new switch controller, which in turn
            ' chains to switchConroller.
            CType(CType(fanPressureController, TPD.IController).AddChainArc(switchMinVSat), TPD.IControlArc).AddNode(450, 150)
            CType(fanPressureController, TPD.IController).ControlType = TPD.tpdControlType.tpdControlMaxBandWithSum
            CType(fanPressureController, TPD.IController).Setpoint = 0.99
            CType(fanPressureController, TPD.IController).Band = 0.09
            CType(fanPressureController, TPD.IController).Gradient = 1
            CType(fanPressureController, TPD.IController).Min = 0.1
            CType(fanPressureController, TPD.IController).Max = 1

        Else
            ' Without option 1, the fan-pressure controller senses the supply duct after the fan.
            ' Its setting is sfaDamper + sfaDuct + 5; for example, 195 + 0 + 5 = 200, with a band
            ' of 5 and gradient −1.
            Dim fArcSens As TPD.SensorArc = CType(fanPressureController, TPD.IController).AddSensorArc(ductDamper)
            CType(fArcSens, TPD.ISensorArc).AddNode(490, 150)
            CType(fanPressureController, TPD.IController).SensorArc1 = fArcSens
            SetupASCtrl(fanPressureController, tpdxEnums.CtrlSetup.Press, sfaDamper + sfaDuct + 5, 5)
            CType(fanPressureController, TPD.IController).Gradient = -1
        End If
        Dim asAPController As TPD.Controller = Nothing
        Dim asVavController As TPD.Controller = Nothing
        Dim asSupTController As TPD.Controller = Nothing
        Dim asSysController As TPD.Controller = Nothing
        Dim controller As TPD.Controller = Nothing


        ' ASHRAE systems get four controllers around the mixing box. The pass-through controller
        ' drives the optimiser and chains to the other three on control ports 0, 1 and 2. Other
        ' systems get a single controller on the optimiser that senses the duct after the heating
        ' coil.
        If Me.IsAshrae Then
            asAPController = CType(system, TPD.ISystem).AddController()
            asVavController = CType(system, TPD.ISystem).AddController()
            asSupTController = CType(system, TPD.ISystem).AddController()
            asSysController = CType(system, TPD.ISystem).AddController()
            CType(asAPController, TPD.IController).SetPosition(270, 60)
            CType(asVavController, TPD.IController).SetPosition(200, 60)
            CType(asSupTController, TPD.IController).SetPosition(330, 60)
            CType(asSysController, TPD.IController).SetPosition(290, 180)

            ' cValve, cTavSet and cOutdoor are kept so that their control ports can be set after
            ' the sensors are attached.
            CType(asAPController, TPD.IController).AddControlArc(tpdOptimiser)
            Dim cValve As TPD.ControlArc = CType(asAPController, TPD.IController).AddChainArc(asVavController)
            Dim cOutdoor As TPD.ControlArc = CType(asAPController, TPD.IController).AddChainArc(asSupTController)
            Dim cTavSet As TPD.ControlArc = CType(asAPController, TPD.IController).AddChainArc(asSysController)

            CType(cValve, TPD.IControlArc).AddNode(270, 70)
            CType(cOutdoor, TPD.IControlArc).AddNode(270, 70)
            CType(cTavSet, TPD.IControlArc).AddNode(300, 80)
            Dim actTavSensor As TPD.SensorArc = CType(asSupTController, TPD.IController).AddSensorArc(ductFan)
            Dim actTsaSensor As TPD.SensorArc = CType(asVavController, TPD.IController).AddSensorArc(ductToEx)
            CType(actTavSensor, TPD.ISensorArc).AddNode(380, 70)
            CType(actTsaSensor, TPD.ISensorArc).AddNode(140, 70)
            CType(asAPController, TPD.IController).ControlType = TPD.tpdControlType.tpdControlPassThroughInstructionProfile
            CType(cValve, TPD.IControlArc).ControlPort = 0
            CType(cTavSet, TPD.IControlArc).ControlPort = 1
            CType(cOutdoor, TPD.IControlArc).ControlPort = 2
            CType(asVavController, TPD.IController).SensorArc1 = actTsaSensor
            ' Optimiser special option 2 selects the enthalpy setup instead of temperature for the
            ' high-limit shutoff; both use the optimiser's HighLimitShutoff with a band of 0.01.
            If Optimiser.SpecialOptions = 2 Then
                SetupASCtrl(asVavController, tpdxEnums.CtrlSetup.EnthLowZero, Optimiser.HighLimitShutoff, 0.01)
            Else
                SetupASCtrl(asVavController, tpdxEnums.CtrlSetup.TempLowZero, Optimiser.HighLimitShutoff, 0.01)
            End If

            ' A minimum of 1 on this controller applies only to the optimiser mixing box behaviour.
            If Optimiser.Behaviour = tpdxEnums.MixingBoxType.Optimiser Then CType(asVavController, TPD.IController).Min = 1

            Dim actTrhEx As TPD.SensorArc = CType(asSysController, TPD.IController).AddSensorArc(ductExFan)
            CType(asSysController, TPD.IController).SensorArc1 = actTrhEx
            SetupASCtrl(asSysController, tpdxEnums.CtrlSetup.TempPassThrough, 0, 0)
            CType(asSupTController, TPD.IController).SensorArc1 = actTavSensor
            SetupASCtrl(asSupTController, tpdxEnums.CtrlSetup.TempPassThrough, 0, 0)
        Else
            ' The non-ASHRAE controller is named and set up as pass-through only for the Optimiser
            ' mixing-box behaviour; otherwise it uses the always-return-one setup and keeps no
            ' name.
            controller = CType(system, TPD.ISystem).AddController()
            CType(controller, TPD.IController).SetPosition(320, 70)
            Dim actTrhEx As TPD.SensorArc = CType(controller, TPD.IController).AddSensorArc(ductFan)
            CType(actTrhEx, TPD.ISensorArc).AddNode(380, 80)
            CType(CType(controller, TPD.IController).AddControlArc(tpdOptimiser), TPD.IControlArc).AddNode(270, 80)
            CType(controller, TPD.IController).SensorArc1 = actTrhEx
            ' Only this branch gives the controller a name; the day-type loop below adds day types
            ' to it only when the behaviour is not Optimiser.
            If Optimiser.Behaviour = tpdxEnums.MixingBoxType.Optimiser Then
                SetupASCtrl(controller, tpdxEnums.CtrlSetup.TempPassThrough, 0, 0)
                CType(controller, TPD.IController).Name = RM.GetString("LBL_PassThroughOp")
            Else
                SetupASCtrl(controller, tpdxEnums.CtrlSetup.AlwaysReturnOne, 0, 0)
            End If
        End If

        ' Every controller created above must be registered for each calendar day type, and the
        ' loop covers all of them. Day types are read from the energy centre calendar with 1-based
        ' indices from 1 to the count.
        Dim tpdDayType As TPD.PlantDayType
        For i As Integer = 1 To CType(CType(plant, TPD.IPlantRoom).GetEnergyCentre(), TPD.IEnergyCentre).GetCalendar().GetDayTypeCount()
            tpdDayType = CType(CType(plant, TPD.IPlantRoom).GetEnergyCentre(), TPD.IEnergyCentre).GetCalendar().GetDayType(i)
            CType(heatControllerMin, TPD.IController).AddDayType(tpdDayType)
            CType(heatControllerGroup, TPD.IController).AddDayType(tpdDayType)
            CType(coolControllerMin, TPD.IController).AddDayType(tpdDayType)
            CType(coolControllerGroup, TPD.IController).AddDayType(tpdDayType)
            CType(exchangerController, TPD.IController).AddDayType(tpdDayType)
            CType(fanPressureController, TPD.IController).AddDayType(tpdDayType)
            CType(extractPressureController, TPD.IController).AddDayType(tpdDayType)
            CType(heatNotAboveController, TPD.IController).AddDayType(tpdDayType)
            CType(coolNotAboveController, TPD.IController).AddDayType(tpdDayType)
            CType(heatNotBelowController, TPD.IController).AddDayType(tpdDayType)
            CType(coolNotBelowController, TPD.IController).AddDayType(tpdDayType)
            CType(switchConroller, TPD.IController).AddDayType(tpdDayType)
            ' The option-1 and ASHRAE controllers exist only under the same conditions used when
            ' they were created, so these guards match the creation code.
            If FreshAirFan.UsesExtraOption(1) Then
                CType(switchMinVSat, TPD.IController).AddDayType(tpdDayType)
                CType(switchMinV, TPD.IController).AddDayType(tpdDayType)
            End If
            If Me.IsAshrae Then
                CType(asVavController, TPD.IController).AddDayType(tpdDayType)
                CType(asAPController, TPD.IController).AddDayType(tpdDayType)
                CType(asSysController, TPD.IController).AddDayType(tpdDayType)
                CType(asSupTController, TPD.IController).AddDayType(tpdDayType)
            Else
                ' In the non-ASHRAE case, the single optimiser controller receives day types only
                ' when the behaviour is not Optimiser.
                If Optimiser.Behaviour <> tpdxEnums.MixingBoxType.Optimiser Then CType(controller, TPD.IController).AddDayType(tpdDayType)
            End If
        Next i


        'Group
        Dim groupedControllers() As TPD.Controller
        ' The group repeats the supply damper and the system zone together with their seven
        ' zone-level controllers. The minimum-fresh-air controller is appended as an eighth entry
        ' only when the supply fan uses option 1.
        Dim groupedComponents(1) As TPD.SystemComponent
        groupedComponents(0) = supplyDamper
        groupedComponents(1) = zoneComponent
        groupedControllers = New TPD.Controller(6) {}
        groupedControllers(0) = heatControllerGroup
        groupedControllers(1) = coolControllerGroup
        groupedControllers(2) = coolNotAboveController
        groupedControllers(3) = heatNotAboveController
        groupedControllers(4) = heatNotBelowController
        groupedControllers(5) = coolNotBelowController
        groupedControllers(6) = switchConroller
        ' ReDim Preserve grows the array from 7 to 8 entries and keeps the first seven.
        If FreshAirFan.UsesExtraOption(1) Then
            ReDim Preserve groupedControllers(7)
            groupedControllers(7) = switchMinV
        End If
        Dim tpdGroup As TPD.ComponentGroup = CType(system, TPD.ISystem).AddGroup(groupedComponents, groupedControllers)
        ' One copy of the group per member; Members.Count of zero passes zero.
        CType(tpdGroup, TPD.IComponentGroup).SetMultiplicity(Members.Count)


        ' Each member is exported into its own copy of the damper and zone. A member at index i
        ' uses group components 2+2i+1 and 2+2i+2, so member 0 uses 3 and 4 and member 1 uses 5
        ' and 6.
        If Me.Type = tpdxEnums.SystemType.sysBaseline5 Then
            For Each m As npoPackVAVReheatMember In Members
                m.Damper.Name = FmtStr("FMT_NameDamper", m.Zone.Name)
                ' The member's damper is renamed from its zone name before export, so each damper
                ' carries its zone's name in TPD.
                Dim tpdSupplyDamper As TPD.Damper = CType(m.Damper.Export(CType(tpdGroup, TPD.IComponentGroup).GetComponent(2 + Members.IndexOf(m) * 2 + 1), False), TPD.Damper)
                Dim tpdZone As TPD.SystemZone = m.Zone.Export(CType(tpdGroup, TPD.IComponentGroup).GetComponent(2 + Members.IndexOf(m) * 2 + 2), False, Optimiser, FreshAirFan)
                Dim tpdRadiator As TPD.Radiator = CType(m.Radiator.Export(tpdZone, True), TPD.Radiator)
                CType(CType(tpdRadiator, TPD.IRadiator).Duty, TPD.ISizedVariable).AddDesignCondition(CType(CType(plant, TPD.IPlantRoom).GetEnergyCentre(), TPD.IEnergyCentre).GetNullDesignCondition())
                If Me.CoolingCoil.DesignCondition IsNot Nothing Then CType(CType(tpdRadiator, TPD.IRadiator).Duty, TPD.ISizedVariable).AddDesignCondition(CType(CoolingCoil.DesignCondition.TPDObject, TPD.DesignConditionLoad))

                CType(tpdSupplyDamper, TPD.IDamper).Capacity = CType(m.Zone.GetZoneLoad(CType(CType(system, TPD.ISystem).GetPlantRoom(), TPD.IPlantRoom).GetEnergyCentre()), TPD.IZoneLoad).FloorArea
                CType(tpdSupplyDamper, TPD.IDamper).DesignPressureDrop = sfaDamper
                ' The system multiplicity is overwritten on every pass, so after the loop it holds
                ' the last member's Multiplicity.
                CType(system, TPD.ISystem).Multiplicity = m.Multiplicity

                ' Flow sizing values come from the member's own heating and cooling coil DeltaT,
                ' and only when the member's supply fan is Sized.
                If m.FreshAirFan.FanType = tpdxEnums.FanType.Sized Then
                    CType(CType(tpdZone, TPD.ISystemZone).FlowRate, TPD.ISizedFlowVariable).SizeValue1 = m.HeatingCoil.DeltaT
                    CType(CType(tpdZone, TPD.ISystemZone).FlowRate, TPD.ISizedFlowVariable).SizeValue2 = m.CoolingCoil.DeltaT
                End If
                ' Baseline 5 zones always get a minimum flow fraction of 0.3; the VAV branch does
                ' this only for ASHRAE systems.
                CType(tpdZone, TPD.ISystemZone).MinimumFlowFraction = 0.3

            Next

        Else
            ' Same per-member export for VAV members. The radiator's design conditions and the
            ' damper flow settings then depend on LCUKBR().
            For Each m As sysVAVMember In Members
                m.Damper.Name = FmtStr("FMT_NameDamper", m.Zone.Name)
                Dim tpdSupplyDamper As TPD.Damper = CType(m.Damper.Export(CType(tpdGroup, TPD.IComponentGroup).GetComponent(2 + Members.IndexOf(m) * 2 + 1), False), TPD.Damper)
                Dim tpdZone As TPD.SystemZone = m.Zone.Export(CType(tpdGroup, TPD.IComponentGroup).GetComponent(2 + Members.IndexOf(m) * 2 + 2), False, Optimiser, FreshAirFan)
                Dim tpdRadiator As TPD.Radiator = CType(m.Radiator.Export(tpdZone, True), TPD.Radiator)
                If Me.CoolingCoil.DesignCondition IsNot Nothing Then CType(CType(tpdRadiator, TPD.IRadiator).Duty, TPD.ISizedVariable).AddDesignCondition(CType(CoolingCoil.DesignCondition.TPDObject, TPD.DesignConditionLoad))
                CType(tpdSupplyDamper, TPD.IDamper).Capacity = CType(m.Zone.GetZoneLoad(CType(CType(system, TPD.ISystem).GetPlantRoom(), TPD.IPlantRoom).GetEnergyCentre()), TPD.IZoneLoad).FloorArea
                CType(tpdSupplyDamper, TPD.IDamper).DesignPressureDrop = sfaDamper
                ' MinimumFlowType 5 is assigned as a literal; when LCUKBR() is true it is
                ' overwritten below with the fixed type.
                CType(tpdSupplyDamper, TPD.IDamper).MinimumFlowType = 5

                CType(system, TPD.ISystem).Multiplicity = m.Multiplicity

                ' When LCUKBR() is true, the null design condition is removed from the radiator
                ' duty and the damper uses fixed design and minimum flows from the member damper's
                ' MaxFlowRate and MinFlowRate.
                If LCUKBR() Then
                    CType(CType(tpdRadiator, TPD.IRadiator).Duty, TPD.ISizedVariable).RemoveDesignCondition(CType(CType(plant, TPD.IPlantRoom).GetEnergyCentre(), TPD.IEnergyCentre).GetNullDesignCondition())
                    CType(tpdSupplyDamper, TPD.IDamper).DesignFlowType = TPD.tpdFlowRateType.tpdFlowRateFixed
                    CType(CType(tpdSupplyDamper, TPD.IDamper).DesignFlowRate, TPD.ISizedFlowVariable).Value = m.Damper.MaxFlowRate

                    CType(tpdSupplyDamper, TPD.IDamper).MinimumFlowType = TPD.tpdFlowRateType.tpdFlowRateFixed
                    CType(CType(tpdSupplyDamper, TPD.IDamper).MinimumFlowRate, TPD.ISizedFlowVariable).Value = m.Damper.MinFlowRate
                Else
                    ' Otherwise the null design condition is added to the radiator duty, with
                    ' optional zone flow sizing and the ASHRAE-only minimum flow fraction.
                    CType(CType(tpdRadiator, TPD.IRadiator).Duty, TPD.ISizedVariable).AddDesignCondition(CType(CType(plant, TPD.IPlantRoom).GetEnergyCentre(), TPD.IEnergyCentre).GetNullDesignCondition())
                    If m.FreshAirFan.FanType = tpdxEnums.FanType.Sized Then
                        CType(CType(tpdZone, TPD.ISystemZone).FlowRate, TPD.ISizedFlowVariable).SizeValue1 = m.HeatingCoil.DeltaT
                        CType(CType(tpdZone, TPD.ISystemZone).FlowRate, TPD.ISizedFlowVariable).SizeValue2 = m.CoolingCoil.DeltaT
                    End If
                    If Me.IsAshrae Then CType(tpdZone, TPD.ISystemZone).MinimumFlowFraction = 0.3
                End If
            Next
        End If

        ' When LCUKBR() is true, the extract damper design flow is fixed at the supply fan flow
        ' rate and both fans' minimum flow is fixed at the optimiser's MinFreshAir.
        If LCUKBR() Then
            CType(extractDamper, TPD.IDamper).DesignFlowType = TPD.tpdFlowRateType.tpdFlowRateFixed
            CType(CType(extractDamper, TPD.IDamper).DesignFlowRate, TPD.ISizedFlowVariable).Value = FreshAirFan.FlowRate

            CType(supplyFan, TPD.IFan).MinimumFlowType = TPD.tpdFlowRateType.tpdFlowRateFixed
            CType(CType(supplyFan, TPD.IFan).MinimumFlowRate, TPD.ISizedFlowVariable).Value = Optimiser.MinFreshAir

            CType(tpdExtractFan, TPD.IFan).MinimumFlowType = TPD.tpdFlowRateType.tpdFlowRateFixed
            CType(CType(tpdExtractFan, TPD.IFan).MinimumFlowRate, TPD.ISizedFlowVariable).Value = Optimiser.MinFreshAir
        Else
            ' Otherwise the minimum flows of the mixing box and both fans use the min-opening-DP
            ' type, and their design flows, together with the extract damper's, use the
            ' min-opening-band type.
            CType(tpdOptimiser, TPD.IOptimiser).MinFreshAirType = TPD.tpdFlowRateType.tpdFlowRateMinOpeningDP
            CType(supplyFan, TPD.IFan).MinimumFlowType = TPD.tpdFlowRateType.tpdFlowRateMinOpeningDP
            CType(tpdExtractFan, TPD.IFan).MinimumFlowType = TPD.tpdFlowRateType.tpdFlowRateMinOpeningDP

            CType(supplyFan, TPD.IFan).DesignFlowType = TPD.tpdFlowRateType.tpdFlowRateMinOpeningBand
            CType(tpdExtractFan, TPD.IFan).DesignFlowType = TPD.tpdFlowRateType.tpdFlowRateMinOpeningBand
            CType(extractDamper, TPD.IDamper).DesignFlowType = TPD.tpdFlowRateType.tpdFlowRateMinOpeningBand
            CType(tpdOptimiser, TPD.IOptimiser).DesignFlowType = TPD.tpdFlowRateType.tpdFlowRateMinOpeningBand
        End If
        End Sub
    ''' <summary>
    ''' Builds an independent copy with cloned components and members. zones must map every source
    ''' zone's GUID to the zone the copy should use, and grps and dcs are passed to each component
    ''' clone. The GUID is copied unchanged.
    ''' </summary>
    Public Overrides Function Clone(ByVal model As Model, ByVal zones As Dictionary(Of String, Zone), ByVal grps As Dictionary(Of BaseGroup, BaseGroup), ByVal dcs As Dictionary(Of DesignCondition, DesignCondition)) As HVACSystem

        ' The constructor's default components are replaced below; they only exist to satisfy the
        ' constructor.
        Dim sys As sysVAV = New sysVAV(model)

        sys.Description = Me.Description
        sys.Multiplicity = Me.Multiplicity
        sys.Name = Me.Name
        sys.GUID = Me.GUID
        sys.ExcludeFromExport = Me.ExcludeFromExport

        ' Each component is cloned with the new system as owner before InitComponents, so that
        ' Components ends up listing the clones.
        sys.ExtractFan = Me.ExtractFan.Clone(sys, dcs, grps)
        sys.FreshAirFan = Me.FreshAirFan.Clone(sys, dcs, grps)
        sys.Exchanger = Me.Exchanger.Clone(sys, dcs, grps)
        sys.Optimiser = Me.Optimiser.Clone(sys, dcs, grps)
        sys.HeatingCoil = Me.HeatingCoil.Clone(sys, dcs, grps)
        sys.CoolingCoil = Me.CoolingCoil.Clone(sys, dcs, grps)
        sys.PreHeatCoil = Me.PreHeatCoil.Clone(sys, dcs, grps)

        ' Without this call Components would still hold the constructor's default instances
        ' instead of the clones.
        sys.InitComponents()

        Dim lstZones As Collection(Of Zone) = New Collection(Of Zone)

        For Each z As Zone In Me.Zones
            ' The Dictionary indexer throws KeyNotFoundException if a source zone's GUID is
            ' missing from zones.
            lstZones.Add(zones(z.GUID))
        Next
        ' Going through the Zones setter creates one member per mapped zone; those members are
        ' then filled from the source below.
        sys.Zones = lstZones ' set as a collection "just" to ensure that the "VAV" members are created...

        ' Each new member is matched to its source by zone GUID, so the mapped zones must keep the
        ' source zone GUIDs, or memberMy is Nothing and the next line throws.
        For Each m As sysVAVMember In sys.Members
            ' The cast requires the source member to be a sysVAVMember.
            Dim memberMy As sysVAVMember = CType(Me.FindMemberByGUID(m.Zone.GUID), sysVAVMember)
            m.Description = memberMy.Description
            ' A copy is needed for the Radiator so the a subsequently edit to the existing 
            ' does not updated the new member
            m.Radiator = memberMy.Radiator.Clone(m, dcs, grps)
            m.Damper = memberMy.Damper.Clone(m, dcs, grps)

            m.Zone.System = sys
            ' Extract options are copied after the radiator and damper clones are attached, and
            ' before InitComponents rebuilds the member's list.
            memberMy.CopyAdditionalExtractOptionsToArgObject(m, grps, dcs)

            m.InitComponents()

        Next

        ' RegsObject is cloned against the new model only when present; otherwise the copy keeps
        ' whatever its constructor set.
        If Me.RegsObject IsNot Nothing Then sys.RegsObject = Me.RegsObject.Clone(model)


        Return sys

    End Function

    ''' <summary>
    ''' Applies the occupancy schedule to the TPD mixing box; Optimiser.TPDObject must already refer
    ''' to the exported object. The order matters, because each later step overrides the earlier
    ''' ones.
    ''' </summary>
    Public Overrides Sub ApplyOccupancySchedule(sched As TPD.PlantSchedule)
        Optimiser.TPDObject.SetSchedule(sched)
        Optimiser.TPDObject.ScheduleMode = TPD.tpdOptimiserScheduleMode.tpdOptimiserFollowSchedule

        ' ASHRAE systems switch from following the schedule to the mass variant of it.
        If Me.IsAshrae Then Optimiser.TPDObject.ScheduleMode = TPD.tpdOptimiserScheduleMode.tpdOptimiserFollowScheduleMass

        ' With the Optimiser behaviour the schedule just set is removed again, so only the mode
        ' change remains.
        If Optimiser.Behaviour = tpdxEnums.MixingBoxType.Optimiser Then Optimiser.TPDObject.RemoveSchedule()

    End Sub

    ''' <summary>
    ''' Copies the fan SFP and heat gain values and the exchanger efficiencies into the transfer
    ''' store, setting a flag for each group so that ApplyPropertyTransferStore knows which groups
    ''' are present.
    ''' </summary>
    Public Overrides Sub UpdatePropertyTransferStore()
        ' The store is created on first use, so this method never needs an existing store.
        If Me.PropertyTransferStore Is Nothing Then Me.PropertyTransferStore = New PropertyTransferStore()

        Try
            Me.PropertyTransferStore.SupplyFanSet = True
            Me.PropertyTransferStore.SupplyFanSFP = Me.FreshAirFan.SFP
            Me.PropertyTransferStore.SupplyFanHeatGain = Me.FreshAirFan.HeatGainFactor

            Me.PropertyTransferStore.ExtractFanSet = True
            Me.PropertyTransferStore.ExtractFanSFP = Me.ExtractFan.SFP
            Me.PropertyTransferStore.ExtractFanHeatGain = Me.ExtractFan.HeatGainFactor

            Me.PropertyTransferStore.ExchangerSet = True
            Me.PropertyTransferStore.ExchangerSensEff = Me.Exchanger.SensibleEfficiency
            Me.PropertyTransferStore.ExchangerLateEff = Me.Exchanger.LatentEfficiency

            ' Only when LCUKBR() is true is the store amended after all values have been copied.
            If LCUKBR() Then Me.PropertyTransferStore.AmendForUKBR()

        Catch
            ' Any exception is logged and the base implementation runs instead; flags and values
            ' set before the failure remain in the store.
            DBGMSG("Something went wrong")
            MyBase.UpdatePropertyTransferStore()
        End Try
    End Sub

    ''' <summary>
    ''' Reverses UpdatePropertyTransferStore. Each group is applied only when its flag is set, so a
    ''' store filled elsewhere can change some components and leave the others alone.
    ''' </summary>
    Public Overrides Sub ApplyPropertyTransferStore()
        Try
            ' If PropertyTransferStore is Nothing, the member access throws
            ' NullReferenceException, which the Catch turns into the base-class fallback.
            With Me.PropertyTransferStore
                If .SupplyFanSet Then
                    Me.FreshAirFan.SFP = .SupplyFanSFP
                    Me.FreshAirFan.HeatGainFactor = .SupplyFanHeatGain
                End If

                If .ExtractFanSet Then
                    Me.ExtractFan.SFP = .ExtractFanSFP
                    Me.ExtractFan.HeatGainFactor = .ExtractFanHeatGain
                End If

                If .ExchangerSet Then
                    Me.Exchanger.SensibleEfficiency = .ExchangerSensEff
                    Me.Exchanger.LatentEfficiency = .ExchangerLateEff
                End If

            End With

        Catch
            ' Values applied before a failure stay in place, and the base implementation then runs
            ' as well.
            DBGMSG("Something went wrong")
            MyBase.ApplyPropertyTransferStore()
        End Try
    End Sub

    ''' <summary>
    ''' The base class is serialised first, then each component under a fixed element name with Me
    ''' passed as the constructor argument. These names must not change, or earlier data will not
    ''' match.
    ''' </summary>
    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        ' The same seven calls run when node.Type is Read, so writing and reading share one
        ' element order.
        node.Serialise(Of compExchanger)("Exchanger", Me._exchanger, New Object() {Me})
        node.Serialise(Of compFan)("FreshAirFan", Me._farfan, New Object() {Me})
        node.Serialise(Of compFan)("ExtractFan", Me._extrfan, New Object() {Me})
        node.Serialise(Of compOptimiser)("Optimiser", Me._optimiser, New Object() {Me})
        node.Serialise(Of compHeatCoil)("HeatingCoil", Me._heatCoil, New Object() {Me})
        node.Serialise(Of compCoolCoil)("CoolingCoil", Me._coolCoil, New Object() {Me})
        node.Serialise(Of compPreHeat)("PreHeatCoil", Me._preHeat, New Object() {Me})
        ' After a read, Components is rebuilt so that it lists the loaded component instances
        ' rather than the constructor defaults.
        If node.Type = XmlWrapper.WRType.Read Then
            Me.InitComponents()
        End If
    End Sub

    ''' <summary>
    ''' Reads simulation results back after Export. The TPD system must be the one created by that
    ''' Export, which is checked by GUID.
    ''' </summary>
    Public Overrides Sub RetreieveResults(tpdSystem As TPD.System)
        ' The GUID was assigned from the TPD system in Export, so results from any other system
        ' throw.
        If CType(tpdSystem, TPD.ISystem).GUID <> Me.GUID Then Throw New Exception("Retreiving Results for the incorrect air side system!")

        ' Each member's radiator is found by its GUID; the cast requires every member to be a
        ' sysVAVMember.
        For Each m As sysVAVMember In Me.Members
            m.RetreieveHeatingDemandResults(CType(tpdSystem, TPD.ISystem).GetComponentByGUID(m.Radiator.GUID))
        Next

        ' TryCast yields Nothing when the component is missing or is not a heating coil; in that
        ' case the coil's object and MonthlyAHUHeating are left unchanged.
        Dim hc As TPD.HeatingCoil = TryCast(CType(tpdSystem, TPD.ISystem).GetComponentByGUID(Me.HeatingCoil.GUID), TPD.HeatingCoil)
        If hc IsNot Nothing Then
            Me.HeatingCoil.TPDObject = hc
            Me.MonthlyAHUHeating = Me.HeatingCoil.getHeatingDemandFromHeatingCoil()
        End If

    End Sub

End Class
