' Models a heating circuit made of one boiler, one pump and one heat group. It keeps two links in
' step: the group's Circuit back-reference points to this circuit, and the group is listed in the
' plantroom's HeatGroups. Each constructor calls Init, which sets defaults and then
' InitComponents, which fills Components. Setting CircuitLength derives the pressure drops and the
' pump's peak pressure. Export writes the parts into a TPD plant room as a closed pipe loop with a
' pump controller, and RetrieveResults later finds those TPD components again by GUID. Clone,
' Serialise and the property-transfer pair copy or persist the same state.
Imports System.ComponentModel
Imports TasConv

Public Class hcircOneBoiler
    Inherits BaseCircuit

    ''' <summary>
    ''' Both components are created with this circuit as owner. They can be replaced through the
    ''' Boiler and Pump properties.
    ''' </summary>
    Private BoilerField As New compBoiler(Me)
    Private PumpField As New compPump(Me)
    ''' <summary>
    ''' Stays Nothing until a group is assigned, and Clear sets it back to Nothing.
    ''' </summary>
    Private GroupField As HeatGroup = Nothing

    Public Sub New(pl As Plantroom)
        MyBase.New(pl)
        Init()
    End Sub

    Public Sub New(parent As BaseCircuit)
        MyBase.New(parent)
        Init()
    End Sub

    ''' <summary>
    ''' The group is assigned before Init so that InitComponents confirms its back-reference. It is
    ''' added to the plantroom list only if missing, so passing a group that is already registered
    ''' does not add it twice.
    ''' </summary>
    Public Sub New(pl As Plantroom, heatgrp As HeatGroup)
        MyBase.New(pl)
        Me.HeatGroup = heatgrp
        Init()
        If (Not pl.HeatGroups.Contains(heatgrp)) Then
            pl.HeatGroups.Add(heatgrp)
        End If
    End Sub

    ''' <summary>
    ''' Tags both components as heating before InitComponents puts them into Components.
    ''' </summary>
    Private Sub Init()
        Name = RM.GetString("LBL_NewHeatingCircuit")
        BoilerField.GroupType = GroupType.Heating
        PumpField.GroupType = GroupType.Heating
        BoilerField.Setpoint = 71
        InitComponents()
    End Sub

    ''' <summary>
    ''' Rebuilds Components from whatever BoilerField and PumpField hold now. It must run again
    ''' after Boiler or Pump is replaced, as Clone does, or Components keeps the old objects. The
    ''' heat group is not added to Components; only its back-reference is set here.
    ''' </summary>
    Public Overrides Sub InitComponents()
        Components.Clear()
        Components.Add(BoilerField)
        Components.Add(PumpField)
        If HeatGroup IsNot Nothing Then
            HeatGroup.Circuit = Me
        End If
    End Sub

    Public Overrides ReadOnly Property Type() As tpdxEnums.CircuitType
        Get
            Return CircuitType.H_OneBoiler
        End Get
    End Property

    ''' <summary>
    ''' Detaches the group in both directions (its Circuit link and its plantroom entry) and leaves
    ''' the boiler and pump in place.
    ''' </summary>
    Public Overrides Sub Clear()
        If (GroupField IsNot Nothing) Then
            GroupField.Circuit = Nothing
            If (PlantRoom.HeatGroups.Contains(GroupField)) Then
                PlantRoom.HeatGroups.Remove(GroupField)
            End If
        End If
        GroupField = Nothing
    End Sub

    <Browsable(False)> _
    Public Overrides ReadOnly Property GroupTypes() As Integer
        Get
            ' Adding the enum to 0 turns the Heating flag into the Integer this property returns.
            Return 0 + GroupType.Heating
        End Get
    End Property

    <Browsable(False)>
    Public Overrides Property CircuitLength As Double
        Get
            Return MyBase.CircuitLength
        End Get
        Set(ByVal value As Double)
            ' The base value is stored first because the lines below read it back. For example, a
            ' length of 40 gives a heat group drop of 17 + 40/4 = 27, a boiler drop of 25 and a
            ' pump peak of (25 + 27) / 0.712 ≈ 73.03. HeatGroup must be set, because it is
            ' dereferenced here.
            MyBase.CircuitLength = value
            HeatGroup.DesignPressureDrop = 17 + (CircuitLength / 4)
            Boiler.DesignPressureDrop = 25
            Pump.PeakPressure = (Boiler.DesignPressureDrop + HeatGroup.DesignPressureDrop) / 0.712
        End Set
    End Property

    <OurCategory("LBL_Circuit"), OurDisplayName("LBL_CircuitLength")> _
    Public Property CircuitLengthConv() As String
        Get
            Return Converter.GetStringByValue(CircuitLength, 12, 0, -1)
        End Get
        Set(ByVal value As String)
            ' The parsed value goes through CircuitLength rather than the base property, so
            ' editing the string also recalculates the pressures.
            Dim v As Double = Converter.GetValueByString(value, 12, -1, 0)
            CircuitLength = v
        End Set
    End Property

    <OurDisplayName("LBL_Boiler"), OurCategory("LBL_Components")> _
      Public Property Boiler As compBoiler
        Set(value As compBoiler)
            ' Replacing the boiler does not update Components; call InitComponents afterwards.
            BoilerField = value
        End Set
        Get
            Return BoilerField
        End Get
    End Property

    <OurDisplayName("LBL_Pump"), OurCategory("LBL_Components")> _
        Public Property Pump As compPump
        Set(value As compPump)
            ' Replacing the pump does not update Components either; call InitComponents
            ' afterwards.
            PumpField = value
        End Set
        Get
            Return PumpField
        End Get
    End Property

    <OurDisplayName("LBL_HeatingGroup"), OurCategory("LBL_Components")> _
        Public Property HeatGroup() As HeatGroup
        Get
            ' Checks the invariant that an assigned group points back to this circuit.
            TasAssert(GroupField Is Nothing OrElse (GroupField.Circuit Is Me))
            Return GroupField
        End Get
        Set(ByVal g As HeatGroup)
            ' Assigning Nothing leaves the old group's Circuit reference as it was; only a group
            ' that is assigned gets relinked.
            GroupField = g
            If (GroupField IsNot Nothing AndAlso (Not (GroupField.Circuit Is Me))) Then
                GroupField.Circuit = Me
            End If
        End Set
    End Property

#Region "Import/Export"

    ''' <summary>
    ''' HeatGroup must already have a TPD object, since its TPDObject is cast rather than exported
    ''' here. The boiler and pump are exported now.
    ''' </summary>
    Public Overrides Sub Export(plnt As TPD.PlantRoom, offset As Point)
        Pump.Name = FmtStr("FMT_NamePump", Me.Name)
        Boiler.Name = FmtStr("FMT_NameBoiler", Me.Name)

        Dim hgrp As TPD.HeatingGroup = CType(HeatGroup.TPDObject, TPD.HeatingGroup)
        Dim pmp As TPD.Pump = CType(Pump.Export(plnt, True), TPD.Pump)
        Dim bol As TPD.MultiBoiler = CType(Boiler.Export(plnt, True), TPD.MultiBoiler)

        hgrp.Name = FmtStr("FMT_NameHeatingCollection", Me.Name)

        ' Boiler, pump and group are placed 100 units apart along one row, starting at the offset.
        bol.SetPosition(offset.X, offset.Y)
        pmp.SetPosition(offset.X + 100, offset.Y)
        hgrp.SetPosition(offset.X + 200, offset.Y)

        ' The three pipes form a closed loop, boiler to pump to group and back to the boiler, each
        ' joined at port 1.
        plnt.AddPipe(bol, 1, pmp, 1)
        plnt.AddPipe(pmp, 1, hgrp, 1)
        plnt.AddPipe(hgrp, 1, bol, 1)

        ' The controller drives the pump and takes its first sensor arc from the heat group's port
        ' 1.
        Dim pltCtrl As TPD.PlantController = plnt.AddController()
        pltCtrl.AddControlArc(pmp)
        Dim hgrpArc As TPD.PlantSensorArc = pltCtrl.AddSensorArcToComponent(hgrp, 1)
        pltCtrl.SetPosition(offset.X + 180, offset.Y + 110)
        pltCtrl.SensorArc1 = hgrpArc

        SetupWSCtrl(pltCtrl, WSCtrlSetup.Load, 0.1, 0.1)

        ' The TPD calendar is indexed from 1, and the controller is given every day type in it.
        For i As Integer = 1 To plnt.GetEnergyCentre.GetCalendar.GetDayTypeCount()
            Dim dt As TPD.PlantDayType = plnt.GetEnergyCentre.GetCalendar.GetDayType(i)
            pltCtrl.AddDayType(dt)
        Next
    End Sub

#End Region    'Import/Export

#Region "Circuit Manipulation"

    ''' <summary>
    ''' grps must hold an entry for this circuit's HeatGroup, or the dictionary lookup throws. The
    ''' boiler and pump are cloned with the new circuit as owner, and InitComponents then puts the
    ''' clones into Components. CircuitLength is set last so that its setter writes to the cloned
    ''' group and components.
    ''' </summary>
    Public Overrides Function Clone(
      pl As Plantroom,
      srcs As Dictionary(Of IFuelSource, IFuelSource),
      renews As Dictionary(Of Renewable, Renewable),
      grps As Dictionary(Of BaseGroup, BaseGroup)
    ) As BaseCircuit
        Dim newcirc = New hcircOneBoiler(pl)

        newcirc.BRUKL_HVACMonitoring = Me.BRUKL_HVACMonitoring
        newcirc.Name = Me.Name
        newcirc.HeatGroup = grps(Me.HeatGroup)
        newcirc.Boiler = CType(Me.Boiler.Clone(newcirc, srcs, Nothing), compBoiler)
        newcirc.Pump = CType(Me.Pump.Clone(newcirc, srcs, Nothing), compPump)
        newcirc.InitComponents()
        newcirc.CircuitLength = Me.CircuitLength

        ' Only the HeatSource and HeatingType types are copied into a new regulations object;
        ' every other field of it keeps its default.
        Dim regs As BRUKL_HeatCirc = CType(Me.HeatGroup.RegsObject, BRUKL_HeatCirc)
        Dim nregs As New BRUKL_HeatCirc()
        nregs.HeatSource = New BRUKLHeatSource(regs.HeatSource.Type)
        nregs.HeatingType = New BRUKLHeatingType(regs.HeatingType.Type)
        newcirc.HeatGroup.RegsObject = nregs

        Return newcirc
    End Function

    ''' <summary>
    ''' Reads plant room 1 of the solved document and links the boiler, pump and group to their TPD
    ''' components by GUID. Components matching none of the three GUIDs are ignored.
    ''' </summary>
    Public Overrides Function RetrieveResults(doc As TPD.TPDDoc) As Collections.ObjectModel.Collection(Of ResultContainer)
        Dim plant As TPD.PlantRoom = CType(doc.EnergyCentre, TPD.IEnergyCentre).GetPlantRoom(1)
        For i As Integer = 1 To plant.GetComponentCount
            Dim obj As TPD.PlantComponent = plant.GetComponent(i)
            Dim guid As String = GetComponentGUID(obj)
            If (guid = Boiler.GUID) Then
                Boiler.TPDObject = obj
            End If
            If (guid = Pump.GUID) Then
                Pump.TPDObject = obj
            End If
            If (guid = HeatGroup.GUID) Then
                HeatGroup.TPDObject = obj
            End If
        Next

        Dim boilerContainers As New Collections.ObjectModel.Collection(Of ResultContainer)
        Dim boilerResults As Collections.ObjectModel.Collection(Of ResultContainer) = Boiler.GetResults

        Dim pd As Collections.ObjectModel.Collection(Of ResultContainer) = Boiler.GetDemand

        ' The boiler's raw results are rewrapped under the BoilerHeatingConsumption category,
        ' keeping the object, fuel source and values.
        For Each rc As ResultContainer In boilerResults
            Dim newContainer As New ResultContainer(
              rc.Obj,
              ResultCategoryType.BoilerHeatingConsumption,
              rc.FuelSource,
              rc.Values
      )

            boilerContainers.Add(newContainer)
        Next

        'Calculate annual heating demand
        Dim annualHeating As Double = 0
        ' Demand is keyed by the profile held in each container's Obj. A profile that appears
        ' twice makes Add throw.
        Dim demandIndexedByProfile As Dictionary(Of compBoilerProfile, Double) = New Dictionary(Of compBoilerProfile, Double)
        For Each rc As ResultContainer In pd
            annualHeating += rc.GetAnnualValue()
            demandIndexedByProfile.Add(rc.Obj, rc.GetAnnualValue())
            boilerContainers.Add(rc)
        Next

        ' Rebuilds the custom profiles as copies whose Capacity is each profile's percentage share
        ' of annual demand. For example, demands of 300 and 100 give 75 and 25. A total of zero
        ' gives every copy 0. A profile with no demand entry makes the dictionary lookup throw.
        Boiler.CustomBoilerProfiles.Clear()
        For Each bp As compBoilerProfile In Boiler.BoilerProfiles
            Dim profileDemand As Double = 0
            If (annualHeating <> 0) Then
                profileDemand = (demandIndexedByProfile(bp) / annualHeating) * 100
            End If

            Dim newBoilerProfile As compBoilerProfile = bp.Copy()
            newBoilerProfile.Capacity = profileDemand
            Boiler.CustomBoilerProfiles.Add(newBoilerProfile)
        Next

        ' The result order is boiler consumption, then demand, then pump, then group.
        ' Plantroom.RetrieveResults reverses this list.
        boilerContainers.Add(Pump.GetResults)
        boilerContainers.Add(HeatGroup.GetResults)

        Return boilerContainers
    End Function

#End Region

#Region "XML Serialising"

    ''' <summary>
    ''' Sets the field without the back-reference. It is the callback SerialiseIndex uses on load.
    ''' </summary>
    Public Sub SetGroup(y As HeatGroup)
        GroupField = y
    End Sub

    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise(Of compBoiler)("Boiler", BoilerField, Me)
        node.Serialise(Of compPump)("Pump", PumpField, Me)
        ' The group is stored as its index in PlantRoom.HeatGroups, so those groups must be
        ' serialised before the circuits, as Plantroom.Serialise does.
        node.SerialiseIndex("Group", PlantRoom.HeatGroups, GroupField, AddressOf SetGroup)
        ' On load, SetGroup leaves Circuit unset, so the back-reference is restored here to keep
        ' the HeatGroup assertion true, for a group that was resolved.
        If node.Type = XmlWrapper.WRType.Read AndAlso GroupField IsNot Nothing Then
            GroupField.Circuit = Me
        End If
    End Sub

#End Region    'XML Serialising

#Region "Property Transfer"
    ''' <summary>
    ''' A nested circuit hands the transfer to its parent. Otherwise only the sections flagged as
    ''' set are copied. If an exception occurs, any assignments already made stay in place, and the
    ''' base implementation is then applied.
    ''' </summary>
    Public Overrides Sub ApplyPropertyTransferStorePlant(ptsp As PropertyTransferStorePlant)
        If (Me.Parent IsNot Nothing) Then
            Me.Parent.ApplyPropertyTransferStorePlant(ptsp)
            Return
        End If

        Try
            If (ptsp.HeatingGroupSet) Then
                Me.HeatGroup.DistributionEfficiency = ptsp.HeatingGroupDistributionEfficiency
                Me.HeatGroup.DistributionHeatLoss = ptsp.HeatingGroupDistributionLoss
                Me.HeatGroup.UseDistributionHeatLossProfile = ptsp.HeatingGroupUseDistributionHeatLossProfile
            End If

            If (ptsp.BoilerSet) Then
                Me.Boiler.ControlStrategy = ptsp.BoilerControlStrategy
                Me.Boiler.NewDistrictHeating = ptsp.BoilerNewDistrictHeating
                Me.Boiler.SetBoilerProfiles(ptsp.BoilerProfiles.profiles)
                Me.Boiler.SetCustomBoilerProfiles(ptsp.BoilerCustomProfiles.profiles)
                Me.Boiler.SupplyTempReset = ptsp.BoilerSupplyTempReset
            End If
        Catch e As Exception
            DBGMSG("Something went wrong")
            MyBase.ApplyPropertyTransferStorePlant(ptsp)
        End Try
    End Sub

    ''' <summary>
    ''' A nested circuit returns its parent's store. On an exception, the base store is returned
    ''' instead.
    ''' </summary>
    Public Overrides Function CreatePropertyTransferStorePlant() As PropertyTransferStorePlant
        If (Me.Parent IsNot Nothing) Then
            Return Me.Parent.CreatePropertyTransferStorePlant()
        End If
        Try
            If (Me.Parent IsNot Nothing) Then
                Return Me.Parent.CreatePropertyTransferStorePlant()
            End If

            Dim newObj As New PropertyTransferStorePlant With
                    {
                        .HeatingGroupSet = True,
                        .HeatingGroupUseDistributionHeatLossProfile = Me.HeatGroup.UseDistributionHeatLossProfile,
                        .HeatingGroupDistributionLoss = Me.HeatGroup.DistributionHeatLoss,
                        .HeatingGroupDistributionEfficiency = Me.HeatGroup.DistributionEfficiency,
                        .BoilerSet = True,
                        .BoilerControlStrategy = Me.Boiler.ControlStrategy,
                        .BoilerNewDistrictHeating = Me.Boiler.NewDistrictHeating,
                        .BoilerProfiles = New compBoiler.BoilerProfilesObject(Me.Boiler.Profiles)
                        }

            ' The custom profiles are built against the same project as the copied standard
            ' profiles.
            newObj.BoilerCustomProfiles = New compBoiler.BoilerProfilesObject(newObj.BoilerProfiles.Project, Me.Boiler.CustomBoilerProfiles)
            newObj.BoilerSupplyTempReset = Me.Boiler.SupplyTempReset
            Return newObj
        Catch e As Exception
            DBGMSG("Something went wrong")
            Return MyBase.CreatePropertyTransferStorePlant()
        End Try
    End Function
#End Region
End Class
