' Models a water-cooled circuit with a chiller, a chiller pump, a cooling tower and a tower pump,
' linked to one CoolGroup that also sits in the plant room's CoolGroups list. Every constructor
' runs Init, which tags the four components as cooling and rebuilds the Components list. Export
' writes the circuit into a TPD plant room: it exports the components, adds an extra pump and two
' junctions, sets fixed temperatures and pressures chosen by SystemType (11 selects the economiser
' variant), then pipes them together. RetrieveResults rebinds each component to its TPD object by
' GUID before collecting results. Clone and Serialise copy or persist the components and restore
' the two-way group link.
Imports System.ComponentModel

Public Class npoCooling
    Inherits BaseCircuit

    Public Sub New(ByVal pl As Plantroom)
        MyBase.New(pl)
        Init()
    End Sub

    Public Sub New(coolgrp As CoolGroup, ByVal type As Integer)
        ' Chaining to the group constructor runs Init and registers the group first;
        ' SystemTypeField is set afterwards, and Init does not change it.
        Me.New(coolgrp)
        SystemTypeField = type
    End Sub

    Public Sub New(ByVal coolgrp As CoolGroup)
        MyBase.New(coolgrp.PlantRoom)
        Init()

        ' The group and the circuit point at each other, so InitComponents and Clear can keep the
        ' link consistent from either side.
        coolgrp.Circuit = Me
        CoolGroup = coolgrp

        ' The guard stops the same group being added twice when it is already in the plant room.
        If Not PlantRoom.CoolGroups.Contains(coolgrp) Then
            PlantRoom.CoolGroups.Add(coolgrp)
        End If
    End Sub

    ''' <summary>
    ''' The component fields are initialised before this runs, because Visual Basic runs field
    ''' initializers right after MyBase.New.
    ''' </summary>
    Private Sub Init()
        Name = tpdxGlobals.RM.GetString("LBL_BaselineCoolingCircuit")

        ChillerField.GroupType = tpdxEnums.GroupType.Cooling
        ChillerPumpField.GroupType = tpdxEnums.GroupType.Cooling
        CoolingTowerField.GroupType = tpdxEnums.GroupType.Cooling
        TowerPumpField.GroupType = tpdxEnums.GroupType.Cooling

        ' The tower version is set before ApplyNPOSettings so the settings are applied for that
        ' version; v2007 is also not among the versions for which Export turns on variable fans.
        CoolingTowerField.NPOTowerType = tpdxEnums.NPOVersion.v2007
        CoolingTowerField.ApplyNPOSettings()

        InitComponents()
    End Sub


    ''' <summary>
    ''' Replaces the chiller's efficiency profile with a single point, so only the (X, Y) pair
    ''' passed in remains.
    ''' </summary>
    Public Sub SetFlatEfficiencyProfile(ByVal X As Double, ByVal Y As Double)
        Chiller.EfficiencyProfile.Clear()
        Dim x1 As New COPPoint
        x1.X = X
        x1.Y = Y
        Chiller.EfficiencyProfile.Add(x1)
    End Sub

    ''' <summary>
    ''' Rebuilds the list from the current fields, so it must be called again whenever a component
    ''' field is replaced, as Clone does.
    ''' </summary>
    Public Overrides Sub InitComponents()
        Components.Clear()
        Components.Add(ChillerField)
        Components.Add(ChillerPumpField)
        Components.Add(CoolingTowerField)
        Components.Add(TowerPumpField)

        If Not CoolGroup Is Nothing Then
            CoolGroup.Circuit = Me
        End If
    End Sub

#Region "Properties"

    Public Overrides ReadOnly Property Type() As tpdxEnums.CircuitType
        Get
            ' The default SystemType of -1, like any value other than 11, reports the chiller
            ' circuit type.
            If Me.SystemType = 11 Then
                Return tpdxEnums.CircuitType.C_NPOWSEconomiser
            Else
                Return tpdxEnums.CircuitType.C_NPOWSChiller
            End If
        End Get
    End Property

    ''' <summary>
    ''' Detaches the group from both sides and removes it from the plant room; the components are
    ''' left as they are.
    ''' </summary>
    Public Overrides Sub Clear()
        If Not GroupField Is Nothing Then
            GroupField.Circuit = Nothing
            If PlantRoom.CoolGroups.Contains(GroupField) Then
                PlantRoom.CoolGroups.Remove(GroupField)
            End If
        End If
        GroupField = Nothing
    End Sub

    <Browsable(False)>
    Public Overrides ReadOnly Property GroupTypes() As Integer
        Get
            Return 0 + 2
        End Get
    End Property

    <Browsable(False)>
    Public Overrides Property CircuitLength() As Double
        Get
            Return MyBase.CircuitLength
        End Get
        Set(value As Double)
            ' With a group assigned, setting the length also resizes pressures. For example, a
            ' length of 100 gives a group drop of 17 + 100/4 = 42, and a chiller-pump peak of (25
            ' + 42) / 0.712 ≈ 94.1. Without a group, only the length is stored.
            MyBase.CircuitLength = value

            If Not CoolGroup Is Nothing Then
                CoolGroup.DesignPressureDrop = 17 + CircuitLength / 4
                Chiller.DesignPressureDropRight = 25
                ChillerPump.PeakPressure = (Chiller.DesignPressureDropRight + CoolGroup.DesignPressureDrop) / 0.712
            End If
        End Set
    End Property

    <OurCategory("LBL_Circuit"), OurDisplayName("LBL_CircuitLength")>
    Public Property CircuitLengthConv As String
        Get
            ' Both directions use the same converter index 12, so the text shown round-trips to
            ' the stored length.
            Return tpdxGlobals.Converter.GetStringByValue(CircuitLength, 12, 0, True)
        End Get
        Set(value As String)
            Dim d As Double = tpdxGlobals.Converter.GetValueByString(value, 12, True, 0)
            CircuitLength = d
        End Set
    End Property

#Region "Components"

    ''' <summary>
    ''' Each component is created with this circuit as its owner.
    ''' </summary>
    Private ChillerField As New compWSChiller(Me)
    <OurCategory("LBL_Components"), OurDisplayName("LBL_Chiller")>
    Public Property Chiller() As compWSChiller
        Get
            Return ChillerField
        End Get
        Set(value As compWSChiller)
            ChillerField = value
        End Set
    End Property

    Private ChillerPumpField As New compPump(Me)
    Public Property ChillerPump() As compPump
        Get
            Return ChillerPumpField
        End Get
        Set(value As compPump)
            ChillerPumpField = value
        End Set
    End Property

    Private CoolingTowerField As New compCoolingTower(Me)
    <OurCategory("LBL_Components"), OurDisplayName("LBL_CoolingTower")>
    Public Property CoolingTower() As compCoolingTower
        Get
            Return CoolingTowerField
        End Get
        Set(value As compCoolingTower)
            CoolingTowerField = value
        End Set
    End Property

    Private TowerPumpField As New compPump(Me)
    Public Property TowerPump() As compPump
        Get
            Return TowerPumpField
        End Get
        Set(value As compPump)
            TowerPumpField = value
        End Set
    End Property

    Private GroupField As CoolGroup = Nothing
    <OurCategory("LBL_Components"), OurDisplayName("LBL_CoolingGroup")>
    Public Property CoolGroup() As CoolGroup
        Get
            Return GroupField
        End Get
        Set(value As CoolGroup)
            GroupField = value
        End Set
    End Property

    Private SystemTypeField As Integer = -1
    Public Property SystemType() As Integer
        Get
            Return SystemTypeField
        End Get
        Set(value As Integer)
            SystemTypeField = value
        End Set
    End Property

#End Region

#End Region

#Region "Functions"

    ''' <summary>
    ''' CoolGroup must be set and its TPDObject already created, because g is taken from it rather
    ''' than exported here.
    ''' </summary>
    Public Overrides Sub Export(plnt As TPD.PlantRoom, offset As Point)
        ChillerPump.Name = FmtStr("FMT_NameChillerPump", Name)
        Chiller.Name = FmtStr("FMT_NameChiller", Name)
        CoolingTower.Name = FmtStr("FMT_NameCoolingTower", Name)
        TowerPump.Name = FmtStr("FMT_NameCoolingTowerPump", Name)

        Dim g As TPD.CoolingGroup
        Dim p1, p2 As TPD.Pump
        Dim ch As TPD.WaterSourceChiller
        Dim ct As TPD.CoolingTower
        Dim tj1, tj2 As TPD.PlantJunction
        Dim bp As TPD.Pump

        g = CoolGroup.TPDObject
        p1 = ChillerPump.Export(plnt, True)
        ch = Chiller.Export(plnt, True)
        p2 = TowerPump.Export(plnt, True)
        ct = CoolingTower.Export(plnt, True)
        ' This extra pump is placed between junction tj1 and the group. Its efficiency is 1, and
        ' it shares the chiller pump's fuel source when there is one.
        bp = plnt.AddPump()
        bp.OverallEfficiency.Value = 1

        If Not ChillerPump.FuelSource Is Nothing Then
            bp.SetFuelSource(1, ChillerPump.FuelSource.TPDObject)
        End If

        g.Name = FmtStr("FMT_NameCoolingCollection", Name)

        ch.Setpoint.Value = Temperature_CfromF(44)
        ch.DesignDeltaT1 = DeltaT_CfromF(10)
        ch.DesignDeltaT2 = DeltaT_CfromF(12)
        ch.Duty.SizeFraction = 1.15

        ' For the non-economiser variant, an additive table keyed on external temperature lifts
        ' the setpoint: external 60°F maps to 54°F and 80°F maps to 44°F, all converted to
        ' Celsius.
        If SystemType <> 11 Then
            Dim mod1 As TPD.ProfileDataModifierTable = ch.Setpoint.AddModifierTable()
            mod1.Multiplier = TPD.tpdProfileDataModifierMultiplier.tpdPDMM_Add
            mod1.Clear()
            mod1.SetVariable(1, TPD.tpdProfileDataVariableType.tpdPDVT_ExternalTemperature)
            mod1.AddPoint(Temperature_CfromF(60), Temperature_CfromF(54))
            mod1.AddPoint(Temperature_CfromF(80), Temperature_CfromF(44))
        End If

        g.DesignDeltaT = DeltaT_CfromF(12)
        g.MaximumReturnTemp = 100

        ' Clearing the first part-load modifier on all three pumps removes any part-load curve
        ' they were exported with.
        p1.PartLoad.GetModifier(1).Clear()
        bp.PartLoad.GetModifier(1).Clear()
        p2.PartLoad.GetModifier(1).Clear()

        g.VariableFlowCapacity = -1
        g.SizeFraction = 1.15

        ' Fixed pressures, chosen by SystemType and tower SpecialOptions 4 to 6. In every branch,
        ' the chiller pump is 1.2 times the chiller's second drop (142.65 × 1.2 = 171.18), and the
        ' extra pump is 1.2 times the group drop (206.05 × 1.2 = 247.26).
        If SystemType = 11 Then
            If CoolingTower.SpecialOptions = 4 OrElse CoolingTower.SpecialOptions = 5 OrElse CoolingTower.SpecialOptions = 6 Then
                ch.DesignPressureDrop2 = 190.224
                p1.Pressure = 228.26879999999997
                g.DesignPressureDrop = 206.07600000000002
                bp.Pressure = 247.2912
            Else
                ch.DesignPressureDrop2 = 221.92592592592592
                p1.Pressure = 266.3111111111111
                g.DesignPressureDrop = 206.07407407407408
                bp.Pressure = 247.2888888888889
            End If
        Else
            ch.DesignPressureDrop2 = 142.65
            p1.Pressure = 171.18
            g.DesignPressureDrop = 206.05
            bp.Pressure = 247.26
        End If

        ' The condenser side follows the same branches. The tower pump is 2.4 times the shared
        ' chiller and tower drop, for example 150.55 × 2.4 = 361.32.
        If SystemType = 11 Then
            If CoolingTower.SpecialOptions = 4 OrElse CoolingTower.SpecialOptions = 5 OrElse CoolingTower.SpecialOptions = 6 Then
                ch.DesignPressureDrop1 = 174.4
                ct.DesignPressureDrop = 174.4
                p2.Pressure = 418.56
            Else
                ch.DesignPressureDrop1 = 190.2
                ct.DesignPressureDrop = 190.2
                p2.Pressure = 456.47999999999996
            End If
        Else
            ch.DesignPressureDrop1 = 150.55
            ct.DesignPressureDrop = 150.55
            p2.Pressure = 361.32
        End If

        ' Existing modifiers are cleared first, so only this additive power-driven curve, with
        ' parameters 0 and 1000, applies to the tower's maximum air flow.
        ct.MaxAirFlowRate.ClearModifiers()
        Dim mod2 As TPD.ProfileDataModifierCurve = ct.MaxAirFlowRate.AddModifierCurve()
        mod2.Multiplier = TPD.tpdProfileDataModifierMultiplier.tpdPDMM_Add
        mod2.CurveType = TPD.tpdProfileDataCurveType.tpdPDCT_QPower
        mod2.SetParameter(1, 0)
        mod2.SetParameter(2, 1000)
        mod2.SetVariable(1, TPD.tpdProfileDataVariableType.tpdPDVT_Power)

        ' Variable fans are turned on only for these four tower versions; other versions keep the
        ' exported setting.
        If CoolingTower.NPOTowerType = tpdxEnums.NPOVersion.v2013 OrElse CoolingTower.NPOTowerType = tpdxEnums.NPOVersion.v2016 OrElse CoolingTower.NPOTowerType = tpdxEnums.NPOVersion.v2019 OrElse CoolingTower.NPOTowerType = tpdxEnums.NPOVersion.v2022 Then
            ct.VariableFans = TPD.LOGICAL.tpdTrue
        End If

        ' The economiser variant sets free cooling with an NTU exchanger at efficiency 1, and
        ' gives the tower the same 44°F setpoint as the chiller.
        If SystemType = 11 Then
            ch.FreeCoolingType = TPD.tpdFreeCoolingType.tpdFC_Economizer
            ch.ExchCalcType = TPD.tpdExchangerCalcMethod.tpdEC_F_NTU_Method
            ch.ExchangerEfficiency.ClearModifiers()
            ch.ExchangerEfficiency.Value = 1
            ct.Setpoint.Value = Temperature_CfromF(44)
        End If

        tj1 = plnt.AddJunction()
        tj2 = plnt.AddJunction()
        tj2.SetDirection(TPD.tpdDirection.tpdDirectionLeft)

        ' The offsets lay the pieces out from left to right within the 600 by 170 area reported by
        ' Size.
        ct.SetPosition(offset.X, offset.Y + 20)
        p2.SetPosition(offset.X + 100, offset.Y + 10)
        ch.SetPosition(offset.X + 200, offset.Y)
        p1.SetPosition(offset.X + 290, offset.Y)
        tj1.SetPosition(offset.X + 370, offset.Y + 10)
        tj2.SetPosition(offset.X + 370, offset.Y + 70)
        bp.SetPosition(offset.X + 410, offset.Y)
        g.SetPosition(offset.X + 500, offset.Y)

        ' Port 1 of the chiller forms the condenser loop: chiller to tower, tower to tower pump,
        ' and back to the chiller.
        plnt.AddPipe(ch, 1, ct, 1)

        plnt.AddPipe(ct, 1, p2, 1)
        plnt.AddPipe(p2, 1, ch, 1)

        ' Port 2 forms the chilled loop: chiller, chiller pump, tj1, extra pump, group, tj2 and
        ' back to the chiller. The last pipe joins tj1 straight to tj2.
        plnt.AddPipe(ch, 2, p1, 1)
        plnt.AddPipe(p1, 1, tj1, 1)
        plnt.AddPipe(tj1, 1, bp, 1)
        plnt.AddPipe(bp, 1, g, 1)
        plnt.AddPipe(g, 1, tj2, 1)
        plnt.AddPipe(tj2, 1, ch, 2)

        plnt.AddPipe(tj1, 1, tj2, 1)
    End Sub

    ''' <summary>
    ''' grps must hold this circuit's group, or Item throws. The pl constructor is used, so the
    ''' clone does not add a group to the plant room.
    ''' </summary>
    Public Overrides Function Clone(ByVal pl As Plantroom, ByVal srcs As Dictionary(Of IFuelSource, IFuelSource), ByVal renews As Dictionary(Of Renewable, Renewable), ByVal grps As Dictionary(Of BaseGroup, BaseGroup)) As BaseCircuit

        Dim c As New npoCooling(pl)
        c.BRUKL_HVACMonitoring = Me.BRUKL_HVACMonitoring
        c.Name = Name
        c.SystemType = SystemType
        c.CoolGroup = grps.Item(Me.CoolGroup)
        c.ChillerField = Me.Chiller.Clone(c, srcs, Nothing)
        c.ChillerPumpField = Me.ChillerPump.Clone(c, srcs, Nothing)
        c.CoolingTowerField = Me.CoolingTower.Clone(c, srcs, Nothing)
        c.TowerPumpField = Me.TowerPump.Clone(c, srcs, Nothing)
        ' The length is set after the group and components are in place, so the setter's pressure
        ' changes land on the cloned objects.
        c.CircuitLength = Me.CircuitLength

        ' Needed because the component fields were replaced. This also links the mapped group back
        ' to the clone.
        c.InitComponents()

        ' The group's regulation object must be a BRUKL_CoolCirc. The clone's group gets a new one
        ' that copies only the cooling type.
        Dim r As BRUKL_CoolCirc = Me.CoolGroup.RegsObject
        Dim newreg As New BRUKL_CoolCirc
        newreg.CoolingType = New BRUKLCoolingType(r.CoolingType.Type)
        c.CoolGroup.RegsObject = newreg

        Return c

    End Function

#Region "Results"

    ''' <summary>
    ''' Only plant room 1 is searched, using 1-based component indices, and each component is
    ''' matched by GUID so later result calls read the simulated objects.
    ''' </summary>
    Public Overrides Function RetrieveResults(ByVal doc As TPD.TPDDoc) As Collections.ObjectModel.Collection(Of ResultContainer)
        Dim plnt As TPD.PlantRoom = doc.EnergyCentre.GetPlantRoom(1)

        Dim cnt As Integer = plnt.GetComponentCount
        Dim j As Integer
        For j = 1 To cnt
            Dim c As TPD.PlantComponent = plnt.GetComponent(j)

            Dim cid As String = GetComponentGUID(c)

            If cid = Chiller.GUID Then
                Chiller.TPDObject = c
            End If
            If cid = ChillerPump.GUID Then
                ChillerPump.TPDObject = c
            End If

            If cid = CoolGroup.GUID Then
                CoolGroup.TPDObject = c
            End If

            If cid = CoolingTower.GUID Then
                CoolingTower.TPDObject = c
            End If
            If cid = TowerPump.GUID Then
                TowerPump.TPDObject = c
            End If

        Next

        Dim x As New Collections.ObjectModel.Collection(Of ResultContainer)

        ' Only the chiller's consumption results are retagged; its demand results are added
        ' unchanged.
        Dim c1 As Collections.ObjectModel.Collection(Of ResultContainer) = Chiller.GetResults
        For Each r As ResultContainer In c1
            r.Type = ResultCategoryType.ChillerCoolingConsumption
            x.Add(r)
        Next
        Dim c1d As Collections.ObjectModel.Collection(Of ResultContainer) = Chiller.GetDemand
        For Each r As ResultContainer In c1d
            x.Add(r)
        Next
        x.Add(ChillerPump.GetResults)
        x.Add(CoolGroup.GetResults)
        x.Add(CoolingTower.GetResults)
        x.Add(TowerPump.GetResults)

        Return x

    End Function

#End Region

    <Browsable(False)>
    Public Overrides ReadOnly Property Size() As System.Drawing.Point
        Get
            Return New Point(600, 170)
        End Get
    End Property

    ''' <summary>
    ''' Callback used by SerialiseIndex to assign the group during a read.
    ''' </summary>
    Public Sub SetGroup(ByVal y As CoolGroup)
        GroupField = y
    End Sub

    Public Overrides Sub Serialise(ByVal node As XmlWrapper)
        MyBase.Serialise(node)

        node.Serialise("Chiller", ChillerField, Me)
        node.Serialise("ChillerPump", ChillerPumpField, Me)
        node.Serialise("CoolingTower", CoolingTowerField, Me)
        node.Serialise("TowerPump", TowerPumpField, Me)

        ' The group is written as an index into PlantRoom.CoolGroups, and not as a copy of the
        ' group.
        node.SerialiseIndex("Group", PlantRoom.CoolGroups, GroupField, AddressOf SetGroup)
        node.Serialise("SystemType", SystemTypeField)

        ' SetGroup only stores the field. The back-link from a group that was read to this
        ' circuit is restored here, after loading.
        If node.Type = XmlWrapper.WRType.Read AndAlso GroupField IsNot Nothing Then
            GroupField.Circuit = Me
        End If
    End Sub

#End Region
End Class
