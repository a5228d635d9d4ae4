' Models a domestic hot water circuit in which a boiler and a pump feed one DHW group directly,
' with no storage tank. The circuit owns the boiler and pump. It links to the group both ways: the
' group's Circuit points back here, and the group is registered in the plant room's DHWGroups
' list. Setting CircuitLength derives the pressure drops and the pump's peak pressure, so the
' group must already be attached. Export builds the TPD pipe loop and its controllers, and it
' needs the group exported first. RetrieveResults relinks the TPD objects by GUID and then turns
' the boiler demand into percentage shares per profile.
Imports System.ComponentModel

Public Class dcircBoilerNoTank
    Inherits BaseCircuit
#Region "Lib Code"
    ''' <summary>
    ''' Both components are created with this circuit as their owner.
    ''' </summary>
    Private BoilerField As New compBoiler(Me)
    Private PumpField As New compPump(Me)
    Private GroupField As DHWGroup = Nothing
    Public Sub New(ByVal pl As Plantroom)
        MyBase.New(pl)
        Init()
    End Sub
    Public Sub New(ByVal pl As Plantroom, ByVal dhwgrp As DHWGroup)
        MyBase.New(pl)
        GroupField = dhwgrp
        Init()
        ' The group is added to the plant room list only when it is not already there, so it is
        ' never listed twice.
        If PlantRoom.DHWGroups.Contains(dhwgrp) = False Then PlantRoom.DHWGroups.Add(dhwgrp)
    End Sub
    Private Sub Init()
        If LCUKBR() Then
            Name = RM.GetString("LBL_NewHWSCircuit")
        Else
            Name = RM.GetString("LBL_NewDHWCircuit")
        End If
        ' The types are reset to 0 before DHW is added, so the result is always DHW and
        ' matches GroupTypes instead of accumulating.
        BoilerField.GroupType = 0
        PumpField.GroupType = 0
        ' The boiler starts with DesignDeltaT 0 and MinTemp 60 for every new circuit of this kind.
        Boiler.DesignDeltaT = 0
        Boiler.MinTemp = 60
        BoilerField.GroupType += GroupType.DHW
        PumpField.GroupType += GroupType.DHW
        InitComponents()
    End Sub
    Public Overrides Sub InitComponents()
        ' The list is cleared first, so calling this again, as Clone does after swapping in new
        ' components, leaves exactly the boiler and the pump.
        Components.Clear()
        Components.Add(BoilerField)
        Components.Add(PumpField)
        ' This sets the group's back-link to this circuit; Init calls it after the constructor has
        ' stored the group.
        If DHWGroup IsNot Nothing Then DHWGroup.Circuit = Me
    End Sub
    Public Overrides ReadOnly Property Type As CircuitType
        Get
            Return CircuitType.D_OneBoiler
        End Get
    End Property
    Public Overrides Sub Clear()
        If (GroupField IsNot Nothing) Then
            ' Breaks both links: the group no longer points here and is dropped from the plant
            ' room list.
            GroupField.Circuit = Nothing
            If PlantRoom.DHWGroups.Contains(GroupField) Then PlantRoom.DHWGroups.Remove(GroupField)
        End If
        GroupField = Nothing
    End Sub
    <Browsable(False)>
    Public Overrides ReadOnly Property GroupTypes As Integer
        Get
            ' Always reports DHW, whatever the group types of the components are.
            Return 0 + GroupType.DHW
        End Get
    End Property
    <Browsable(False)>
    Public Overrides Property CircuitLength As Double
        Get
            Return MyBase.CircuitLength
        End Get
        Set(ByVal value As Double)
            MyBase.CircuitLength = value
            ' DHWGroup must be set before this setter runs. For example, a length of 100 gives a
            ' group drop of 17 + 25 = 42 and a boiler drop of 25, so the pump peak is 67 / 0.712 ≈
            ' 94.1.
            DHWGroup.DesignPressureDrop = 17 + CircuitLength / 4
            Boiler.DesignPressureDrop = 25
            Pump.PeakPressure = (Boiler.DesignPressureDrop + DHWGroup.DesignPressureDrop) / 0.712
        End Set
    End Property
    <OurCategory("LBL_Circuit"), OurDisplayName("LBL_CircuitLength")>
    Public Property CircuitLengthConv As String
        Get
            ' Formats the length for display through Converter with unit code 12 and parses it
            ' back the same way in the setter.
            Return Converter.GetStringByValue(CircuitLength, 12, 0, -1)
        End Get
        Set(ByVal Value As String)
            Dim val As Double = Converter.GetValueByString(Value, 12, -1, 0)
            CircuitLength = val
        End Set
    End Property
    <OurCategory("LBL_Components"), OurDisplayName("LBL_Boiler")>
    Public Property Boiler As compBoiler
        Get
            Return BoilerField
        End Get
        Set(ByVal value As compBoiler)
            BoilerField = value
        End Set
    End Property
    <OurCategory("LBL_Components"), OurDisplayName("LBL_Pump")>
    Public Property Pump As compPump
        Get
            Return PumpField
        End Get
        Set(ByVal value As compPump)
            PumpField = value
        End Set
    End Property
    <OurCategory("LBL_Components"), OurDisplayName("LBL_DHWGroup")>
    Public Property DHWGroup As DHWGroup
        Get
            Return GroupField
        End Get
        Set(ByVal value As DHWGroup)
            GroupField = value
        End Set
    End Property
#Region "File Access"
    Public Overrides Sub Export(ByVal plnt As TPD.PlantRoom, ByVal offset As Point)
        Pump.Name = FmtStr("FMT_NamePump", Name)
        Boiler.Name = FmtStr("FMT_NameBoiler", Name)
        ' The group must already have been exported, because its TPD object is reused here rather
        ' than created.
        Dim grp As TPD.DHWGroup = DirectCast(DHWGroup.TPDObject, TPD.DHWGroup)
        Dim pmp As TPD.Pump = Pump.Export(plnt, True)
        Dim blr As TPD.MultiBoiler = Boiler.Export(plnt, True)
        ' The two junctions close the loop: junction 1 feeds the boiler, and the group returns to
        ' junction 2.
        Dim jnct1 As TPD.PlantJunction = plnt.AddJunction
        Dim jnct2 As TPD.PlantJunction = plnt.AddJunction
        If LCUKBR() Then
            blr.Duty.AddDesignCondition(GetUKBRDHWDesignCondition(plnt.GetEnergyCentre))
        Else
            blr.Flags = blr.Flags Or 2 ' IGNORE_ZERO_RESULT
        End If

        grp.Name = FmtStr("FMT_NameDHWCollection", Name)

        ' Layout places the boiler, pump and group in a row 100 apart, with the junctions 70
        ' below.
        blr.SetPosition(offset.X, offset.Y)
        pmp.SetPosition(offset.X + 100, offset.Y)
        grp.SetPosition(offset.X + 200, offset.Y)
        jnct1.SetPosition(offset.X + 100, offset.Y + 70)
        jnct2.SetPosition(offset.X + 140, offset.Y + 70)

        jnct1.SetDirection(TPD.tpdDirection.tpdDirectionSE)
        jnct2.SetDirection(TPD.tpdDirection.tpdDirectionSE)

        plnt.AddPipe(jnct1, 1, blr, 1)
        plnt.AddPipe(blr, 1, pmp, 1)
        plnt.AddPipe(pmp, 1, grp, 1)
        ' The return pipe from the group is kept so a controller can sense it.
        Dim pipe = plnt.AddPipe(grp, 1, jnct2, 1)

        ' Add the controls
        Dim l_pc1 As TPD.PlantController = plnt.AddController
        Dim l_pc2 As TPD.PlantController = plnt.AddController
        Dim l_pc3 As TPD.PlantController = plnt.AddController
        ' Controller 1 drives the pump and is chained to two sensing controllers. Controller 2
        ' watches the group's load, and controller 3 watches the return pipe; each is set up
        ' through SetupWSCtrl.
        l_pc1.AddControlArc(pmp)
        l_pc1.AddChainArc(l_pc2)
        l_pc1.AddChainArc(l_pc3)
        Dim l_psa2 As TPD.PlantSensorArc = l_pc2.AddSensorArcToComponent(grp, 1)
        Dim l_psa3 As TPD.PlantSensorArc = l_pc3.AddSensorArc(pipe)
        l_pc1.SetPosition(offset.X + 140, offset.Y + 110)
        l_pc1.ControlType = TPD.tpdControlType.tpdTempSense

        l_pc2.SetPosition(offset.X + 180, offset.Y + 110)
        l_pc2.SensorArc1 = l_psa2
        SetupWSCtrl(l_pc2, WSCtrlSetup.Load, 0.1, 0.1)

        l_pc3.SetPosition(offset.X + 170, offset.Y + 140)
        l_pc3.SensorArc1 = l_psa3
        SetupWSCtrl(l_pc3, WSCtrlSetup.TempLowZero, 10, 0)

        Dim l_lType As TPD.PlantDayType = Nothing
        ' Calendar day types are indexed from 1, and every controller is given all of them.
        For l_iIndex As Integer = 1 To plnt.GetEnergyCentre.GetCalendar.GetDayTypeCount()
            l_lType = plnt.GetEnergyCentre.GetCalendar.GetDayType(l_iIndex)
            l_pc1.AddDayType(l_lType)
            l_pc2.AddDayType(l_lType)
            l_pc3.AddDayType(l_lType)
        Next
    End Sub
    Public Overrides Function Clone(pl As Plantroom, srcs As Dictionary(Of IFuelSource, IFuelSource), renews As Dictionary(Of Renewable, Renewable), grps As Dictionary(Of BaseGroup, BaseGroup)) As BaseCircuit
        ' The clone is built without a group, so it is attached below from the group map.
        Dim res As New dcircBoilerNoTank(pl)
        res.BRUKL_HVACMonitoring = BRUKL_HVACMonitoring
        res.Name = Name
        ' grps must contain the current group as a key, or the lookup throws.
        res.DHWGroup = DirectCast(grps(DHWGroup), DHWGroup)
        res.Boiler = DirectCast(Boiler.Clone(res, srcs, Nothing), compBoiler)
        res.Pump = DirectCast(Pump.Clone(res, srcs, Nothing), compPump)
        ' This runs after the cloned boiler and pump replace the constructor's own components, so
        ' Components holds the clones and the group points to the new circuit.
        res.InitComponents()
        ' Assigned after DHWGroup because the setter writes pressure drops onto the group.
        res.CircuitLength = CircuitLength
        ' Only the DHW type is carried over, into a fresh regulations object on the mapped group.
        Dim dhwsorce As BRUKL_DHWCirc = DirectCast(DHWGroup.RegsObject, BRUKL_DHWCirc)
        Dim dhwcloned As New BRUKL_DHWCirc()
        dhwcloned.DHWType = New BRUKLDHWType(dhwsorce.DHWType.Type)
        res.DHWGroup.RegsObject = dhwcloned
        Return res
    End Function
    Public Overrides Function RetrieveResults(ByVal doc As TPD.TPDDoc) As Collections.ObjectModel.Collection(Of ResultContainer)
        ' Only the first plant room is scanned; components are matched to this circuit's parts by
        ' GUID so their results can be read.
        Dim p As TPD.PlantRoom = doc.EnergyCentre.GetPlantRoom(1)
        For i As Integer = 1 To p.GetComponentCount
            Dim c As TPD.PlantComponent = p.GetComponent(i)
            Dim g As String = GetComponentGUID(c)
            If g = Boiler.GUID Then Boiler.TPDObject = c
            If g = Pump.GUID Then Pump.TPDObject = c
            If g = DHWGroup.GUID Then DHWGroup.TPDObject = c
        Next
        Dim res As New Collections.ObjectModel.Collection(Of ResultContainer)

        Dim blrfuel As Collections.ObjectModel.Collection(Of ResultContainer) = Boiler.GetResults
        Dim blrdem As Collections.ObjectModel.Collection(Of ResultContainer) = Boiler.GetDemand
        For Each rc As ResultContainer In blrfuel
            ' Boiler fuel results are copied under the DHW consumption category, keeping their
            ' fuel source and values.
            Dim rcres As New ResultContainer(rc.Obj, ResultCategoryType.BoilerDHWConsumption, rc.FuelSource, rc.Values)
            res.Add(rcres)
        Next

        Dim teststorageann As Double = 0
        Dim blrdemanns As New Dictionary(Of compBoilerProfile, Double)
        For Each rc As ResultContainer In blrdem
            ' Each profile may appear only once in the demand results, because a repeated key
            ' makes Add throw.
            teststorageann += rc.GetAnnualValue
            blrdemanns.Add(rc.Obj, rc.GetAnnualValue)
        Next

        Boiler.CustomBoilerProfiles.Clear()
        For Each profile As compBoilerProfile In Boiler.BoilerProfiles
            Dim share As Double = 0
            ' Every profile needs a demand entry. For example, demands of 300 and 100 give
            ' capacities of 75 and 25, and a zero total gives 0 to each.
            If teststorageann <> 0 Then share = blrdemanns(profile) / teststorageann * 100
            Dim cust As compBoilerProfile = profile.Copy
            cust.Capacity = share
            Boiler.CustomBoilerProfiles.Add(cust)
        Next

        res.Add(Pump.GetResults)
        res.Add(DHWGroup.GetResults)
        Return res
    End Function
    Public Sub SetGroup(ByVal y As DHWGroup)
        GroupField = y
    End Sub
    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise("Boiler", BoilerField, Me)
        node.Serialise("Pump", PumpField, Me)
        ' The group is stored as its index in PlantRoom.DHWGroups, so that list has to be loaded
        ' before this circuit. After loading, a group's back-link is restored because SetGroup
        ' only assigns the field.
        node.SerialiseIndex(Of DHWGroup)("Group", PlantRoom.DHWGroups, GroupField, AddressOf SetGroup)
        If node.Type = XmlWrapper.WRType.Read AndAlso GroupField IsNot Nothing Then GroupField.Circuit = Me
    End Sub

    Public Overrides Sub ApplyPropertyTransferStorePlant(ptsp As PropertyTransferStorePlant)
        ' A circuit with a parent hands the whole transfer to the parent.
        If Parent IsNot Nothing Then Parent.ApplyPropertyTransferStorePlant(ptsp) : Exit Sub
        Try
            ' Only the sections flagged as set are applied, so a store with BoilerSet False leaves
            ' the boiler unchanged.
            If ptsp.DHWGroupSet Then
                DHWGroup.DistributionEfficiency = ptsp.DHWGroupDistributionEfficiency
                DHWGroup.DistributionHeatLoss = ptsp.DHWGroupDistributionLoss
                DHWGroup.UseDistributionHeatLossProfile = ptsp.DHWGroupUseDistributionHeatLossProfile
            End If
            If ptsp.BoilerSet Then
                Boiler.ControlStrategy = ptsp.BoilerControlStrategy
                Boiler.NewDistrictHeating = ptsp.BoilerNewDistrictHeating
                Boiler.SetBoilerProfiles(ptsp.BoilerProfiles.profiles)
                Boiler.SetCustomBoilerProfiles(ptsp.BoilerCustomProfiles.profiles)
                Boiler.SupplyTempReset = ptsp.BoilerSupplyTempReset
            End If
        Catch ex As Exception
            DBGMSG("Something went wrong")
            MyBase.ApplyPropertyTransferStorePlant(ptsp)
        End Try
    End Sub
    Public Overrides Function CreatePropertyTransferStorePlant() As PropertyTransferStorePlant
        If Parent IsNot Nothing Then Return Parent.CreatePropertyTransferStorePlant()
        Try
            ' Both section flags are set, so applying this store later copies both the group and
            ' the boiler settings.
            Dim res As New PropertyTransferStorePlant With {
            .DHWGroupSet = True,
            .DHWGroupUseDistributionHeatLossProfile = DHWGroup.UseDistributionHeatLossProfile,
            .DHWGroupDistributionLoss = DHWGroup.DistributionHeatLoss,
            .DHWGroupDistributionEfficiency = DHWGroup.DistributionEfficiency,
            .BoilerSet = True,
            .BoilerControlStrategy = Boiler.ControlStrategy,
            .BoilerNewDistrictHeating = Boiler.NewDistrictHeating,
            .BoilerProfiles = New compBoiler.BoilerProfilesObject(Boiler.Profiles)}
            ' The custom profiles are wrapped with the same Project as the standard profiles.
            res.BoilerCustomProfiles = New compBoiler.BoilerProfilesObject(res.BoilerProfiles.Project, Boiler.CustomBoilerProfiles)
            res.BoilerSupplyTempReset = Boiler.SupplyTempReset
            Return res
        Catch ex As Exception
            DBGMSG("Something went wrong")
            ' On any failure the base implementation's store is returned instead.
            Return MyBase.CreatePropertyTransferStorePlant
        End Try
    End Function
#End Region
#End Region
#Region "Code To be removed to dll"

#End Region
End Class
