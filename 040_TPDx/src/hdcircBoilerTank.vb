' Combines a boiler-and-port heating circuit with a tank-based DHW circuit into one plant circuit.
' The two sub-circuits share one boiler, and the heating side's port is the tank's top port. Both
' sub-circuits get this object as Parent, so the heating side's component list and Clear resolve
' to this circuit. Export writes both halves to a TPD plantroom, moves the parts into one layout
' and adds five linked controllers. RetrieveResults rebinds the components by GUID and then
' divides the boiler's consumption, hour by hour, into DHW and heating shares.
Imports System.ComponentModel
Public Class hdcircBoilerTank : Inherits BaseCircuit

    Private hcircField As hcircBoilerPort = Nothing
    Private dcircField As dcircTank = Nothing

    Private rm As Resources.ResourceManager = My.Resources.ResourceManager
    Sub New()
        Init()
    End Sub
    ''' <summary>
    ''' Each group is linked to its sub-circuit in both directions, and the groups are registered in
    ''' the project's plantroom.
    ''' </summary>
    Sub New(ByVal heatgrp As HeatGroup, ByVal dhwgrp As DHWGroup)
        Init()
        HeatingCircuit.HeatGroup = heatgrp
        DHWCircuit.DHWGroup = dhwgrp
        heatgrp.Circuit = HeatingCircuit
        dhwgrp.Circuit = DHWCircuit
        ' The Contains checks keep the project lists free of duplicates when a group is already
        ' registered.
        If Not tpdxGlobals.TheProject.Plantroom.HeatGroups.Contains(heatgrp) Then tpdxGlobals.TheProject.Plantroom.HeatGroups.Add(heatgrp)
        If Not tpdxGlobals.TheProject.Plantroom.DHWGroups.Contains(dhwgrp) Then tpdxGlobals.TheProject.Plantroom.DHWGroups.Add(dhwgrp)
    End Sub
    Private Sub Init()
        Name = rm.GetString("LBL_NewHeatingAndDHWCircuit")
        dcircField = New dcircTank
        hcircField = New hcircBoilerPort
        ' Setting Parent before anything else makes the heating sub-circuit's Components return
        ' this circuit's list, which InitComponents fills below.
        dcircField.Parent = Me
        hcircField.Parent = Me

        ' The heating loop connects to the tank's top port, and port number 3 is what the heating
        ' export passes to AddPipe.
        hcircField.Port = dcircField.Tank.TopPort
        hcircField.Port.PortNumber = 3

        hcircField.Pump.Name = rm.GetString("LBL_HeatSidePump")
        dcircField.Pump.Name = rm.GetString("LBL_DHWSidePump")
        ' Each GroupType is zeroed and then built with +=, so the shared boiler ends with the sum
        ' of the Heating and DHW values, and each pump ends with only its own value.
        dcircField.Pump.GroupType = CType(0, tpdxEnums.GroupType)
        hcircField.Boiler.GroupType = CType(0, tpdxEnums.GroupType)
        hcircField.Pump.GroupType = CType(0, tpdxEnums.GroupType)

        ' These are the boiler's starting temperature values for the combined circuit.
        hcircField.Boiler.MinTemp = 60
        hcircField.Boiler.Setpoint = 71

        dcircField.Pump.GroupType += tpdxEnums.GroupType.DHW
        hcircField.Boiler.GroupType += tpdxEnums.GroupType.Heating
        hcircField.Boiler.GroupType += tpdxEnums.GroupType.DHW
        hcircField.Pump.GroupType += tpdxEnums.GroupType.Heating

        InitComponents()

    End Sub

    Public Overrides Sub InitComponents()
        ' There are four entries: the shared boiler appears once, along with both pumps and the
        ' tank. The DHW side adds no boiler of its own.
        Components.Clear()
        Components.Add(hcircField.Boiler)
        Components.Add(hcircField.Pump)
        Components.Add(dcircField.Pump)
        Components.Add(dcircField.Tank)

        ' Each group's Circuit points to its sub-circuit, not to this combined object, and this is
        ' redone after Clone replaces the sub-circuits.
        If Not hcircField.HeatGroup Is Nothing AndAlso Not hcircField.HeatGroup Is Nothing Then
            hcircField.HeatGroup.Circuit = hcircField
        End If

        If Not dcircField.DHWGroup Is Nothing AndAlso Not dcircField.DHWGroup Is Nothing Then
            dcircField.DHWGroup.Circuit = dcircField
        End If

    End Sub
    Overrides ReadOnly Property Type As tpdxEnums.CircuitType
        Get
            Return tpdxEnums.CircuitType.HD_BoilerTank
        End Get
    End Property
    Overrides Sub Clear()
        ' The DHW group and the heat group are each unlinked and taken out of the project's
        ' plantroom lists, and the sub-circuits' group fields are left as Nothing.
        If Not dcircField.DHWGroup Is Nothing Then
            dcircField.DHWGroup.Circuit = Nothing
            If tpdxGlobals.TheProject.Plantroom.DHWGroups.Contains(dcircField.DHWGroup) Then tpdxGlobals.TheProject.Plantroom.DHWGroups.Remove(dcircField.DHWGroup)
        End If
        dcircField.DHWGroup = Nothing
        If Not hcircField.HeatGroup Is Nothing Then
            hcircField.HeatGroup.Circuit = Nothing
            If tpdxGlobals.TheProject.Plantroom.HeatGroups.Contains(hcircField.HeatGroup) Then tpdxGlobals.TheProject.Plantroom.HeatGroups.Remove(hcircField.HeatGroup)
        End If
        hcircField.HeatGroup = Nothing

    End Sub
    <Browsable(False)> Public Overrides ReadOnly Property GroupTypes() As Integer
        Get
            Return 5
        End Get
    End Property
    Public Property HeatingCircuit As hcircBoilerPort
        Get
            Return hcircField
        End Get
        Set(ByVal value As hcircBoilerPort)
            hcircField = value
        End Set
    End Property
    Public Property DHWCircuit As dcircTank
        Get
            Return dcircField
        End Get
        Set(ByVal value As dcircTank)
            dcircField = value
        End Set
    End Property

    Public Overrides Sub Export(ByVal plnt As TPD.PlantRoom, ByVal offset As Point)
        '' export this circuit to the plantroom SENSEI object (plnt)
        '' the (offset) is the plantroom coordinates of the bottom left corner of where 
        '' this circuits bounding box should go: however, it is possible that parts of
        '' this circuit poke out from under that point - easier to do that than calculate
        '' where everything should go so it all looks neat!

        '' so... let's give the objects some initial names

        HeatingCircuit.Boiler.Name = String.Format(rm.GetString("FMT_NameHeatingBoiler"), Name)
        ' Each name is built from a resource format string and this circuit's Name, so the
        ' exported parts can be told apart between circuits.
        HeatingCircuit.Pump.Name = String.Format(rm.GetString("FMT_NameHeatingPump"), Name)
        HeatingCircuit.HeatGroup.Name = String.Format(rm.GetString("FMT_NameHeatingCollection"), Name)

        DHWCircuit.Tank.Name = String.Format(rm.GetString("FMT_NameDHWTank"), Name)
        DHWCircuit.Pump.Name = String.Format(rm.GetString("FMT_NameDHWPump"), Name)
        DHWCircuit.DHWGroup.Name = String.Format(rm.GetString("FMT_NameDHWCollection"), Name)

        '' first, export the subcircuits...
        DHWCircuit.Export(plnt, New Point(offset.X + 50, offset.Y + 130))

        ' The DHW side, which holds the tank, is exported before the heating side, whose Export
        ' pipes to the TPD object of its port's parent.
        HeatingCircuit.Export(plnt, offset)

        '' OK so that's the sub components exported.... but where are they???
        '' and they'll probably overlap.... so let's move them:

        HeatingCircuit.Boiler.TPDObject.SetPosition(offset.X + 0, offset.Y + 100)
        ' These positions replace the ones set by the sub-circuit exports. The heating group is at
        ' offset + (250, 0), and the tank, DHW pump and DHW group sit to the right of it.
        HeatingCircuit.Pump.TPDObject.SetPosition(offset.X + 60, offset.Y + 10)
        HeatingCircuit.HeatGroup.TPDObject.SetPosition(offset.X + 250, offset.Y + 0)

        DHWCircuit.Tank.TPDObject.SetPosition(offset.X + 250, offset.Y + 130)
        DHWCircuit.Pump.TPDObject.SetPosition(offset.X + 350, offset.Y + 100)
        DHWCircuit.DHWGroup.TPDObject.SetPosition(offset.X + 450, offset.Y + 130)

        '' set the pipe directions

        HeatingCircuit.Boiler.TPDObject.SetDirection(CType(0, TPD.tpdDirection))
        HeatingCircuit.Pump.TPDObject.SetDirection(CType(0, TPD.tpdDirection))
        HeatingCircuit.HeatGroup.TPDObject.SetDirection(CType(0, TPD.tpdDirection))
        DHWCircuit.Tank.TPDObject.SetDirection(CType(0, TPD.tpdDirection))
        DHWCircuit.Pump.TPDObject.SetDirection(CType(0, TPD.tpdDirection))
        DHWCircuit.DHWGroup.TPDObject.SetDirection(CType(0, TPD.tpdDirection))

        '' let's get those other objects we'll need
        '' also can skip creating the heating pump as its already been done for us...
        Dim Pump2 As TPD.Pump = CType(DHWCircuit.Pump.TPDObject, TPD.Pump)
        Dim DHWGroup As TPD.DHWGroup = CType(DHWCircuit.DHWGroup.TPDObject, TPD.DHWGroup)
        Dim Pump As TPD.Pump = CType(HeatingCircuit.Pump.TPDObject, TPD.Pump)
        Dim HeatGroup As TPD.HeatingGroup = HeatingCircuit.HeatGroup.TPDObject
        ' This is the DHW group's output pipe at (1, 1), which ctrl5 senses below.
        Dim Pipe1 As TPD.Pipe = DHWGroup.GetOutputPipe(1, 1)

        '' let's create some controllers in the SENSEI plantroom object (plnt)
        Dim ctrl1 As TPD.PlantController = plnt.AddController()
        ' Five controllers are added. ctrl1 drives the heating pump and chains to ctrl2 and ctrl3.
        ' ctrl4 drives the DHW pump and chains to ctrl2 and ctrl5. Both chains therefore share
        ' ctrl2.
        Dim ctrl2 As TPD.PlantController = plnt.AddController()
        Dim ctrl3 As TPD.PlantController = plnt.AddController()
        Dim ctrl4 As TPD.PlantController = plnt.AddController()
        Dim ctrl5 As TPD.PlantController = plnt.AddController()

        '' define the control links for each controller
        ctrl1.AddControlArc(Pump)
        ctrl4.AddChainArc(ctrl2)
        ctrl1.AddChainArc(ctrl2)
        ctrl1.AddChainArc(ctrl3)
        ctrl4.AddControlArc(Pump2)
        ctrl4.AddChainArc(ctrl5)

        ' ctrl2 senses the DHW group, ctrl3 senses the heat group and ctrl5 senses Pipe1. Each
        ' sensor arc is then assigned as SensorArc1 of its controller.
        Dim SArc1 As TPD.PlantSensorArc = ctrl2.AddSensorArcToComponent(DHWGroup, 1)

        Dim SArc2 As TPD.PlantSensorArc = ctrl5.AddSensorArc(Pipe1)
        Dim SArc3 As TPD.PlantSensorArc = ctrl3.AddSensorArcToComponent(HeatGroup, 1)

        '' set the positions of all controllers
        ctrl1.SetPosition(offset.X + 110, offset.Y + 70)
        ctrl2.SetPosition(offset.X + 400, offset.Y + 260)
        ctrl3.SetPosition(offset.X + 220, offset.Y + 110)
        ctrl4.SetPosition(offset.X + 380, offset.Y + 160)
        ctrl5.SetPosition(offset.X + 400, offset.Y + 230)

        ' Only ctrl1 and ctrl4, which drive the pumps, get these control types. The others are
        ' given type 0 below.
        ctrl1.ControlType = CType(4, TPD.tpdControlType)
        ctrl4.ControlType = CType(3, TPD.tpdControlType)

        '' set up the controllers
        ctrl2.Band = 0.1
        ' ctrl2 and ctrl3 use identical settings (band 0.1, range 0 to 1, setpoint 0.2) and differ
        ' only in the component they sense.
        ctrl2.ControlType = CType(0, TPD.tpdControlType)
        ctrl2.Gradient = 1
        ctrl2.Max = 1
        ctrl2.Min = 0
        ctrl2.SensorArc1 = SArc1
        ctrl2.SensorType = CType(10, TPD.tpdSensorType)
        ctrl2.Setpoint = 0.2

        ctrl3.Band = 0.1
        ctrl3.ControlType = CType(0, TPD.tpdControlType)
        ctrl3.Gradient = 1
        ctrl3.Max = 1
        ctrl3.Min = 0
        ctrl3.SensorArc1 = SArc3
        ctrl3.SensorType = CType(10, TPD.tpdSensorType)
        ctrl3.Setpoint = 0.2

        ' ctrl5 uses no band, a different sensor type and a setpoint of 10 on the DHW outlet pipe.
        ctrl5.Band = 0
        ctrl5.ControlType = CType(0, TPD.tpdControlType)
        ctrl5.Gradient = 1
        ctrl5.Max = 1
        ctrl5.Min = 0
        ctrl5.SensorArc1 = SArc2
        ctrl5.SensorType = CType(1, TPD.tpdSensorType)
        ctrl5.Setpoint = 10

        '' add day types -- all controllers follow same
        Dim nDayTypes As Integer = plnt.GetEnergyCentre.GetCalendar.GetDayTypeCount
        ' Day types are indexed from 1 to the calendar's count, and every controller gets each
        ' one. A count of zero adds none.
        For j As Integer = 1 To nDayTypes
            Dim dt As TPD.PlantDayType = plnt.GetEnergyCentre.GetCalendar.GetDayType(j)
            ctrl1.AddDayType(dt)
            ctrl2.AddDayType(dt)
            ctrl3.AddDayType(dt)
            ctrl4.AddDayType(dt)
            ctrl5.AddDayType(dt)
        Next
    End Sub

    Public Overrides Function Clone(srcs As Dictionary(Of FuelSource, FuelSource), renews As Dictionary(Of Renewable, Renewable), grps As Dictionary(Of BaseGroup, BaseGroup)) As BaseCircuit
        ' Each sub-circuit is cloned with the same maps, and the copies are then re-parented to
        ' the new object.
        Dim newCirc1 As New hdcircBoilerTank
        newCirc1.BRUKL_HVACMonitoring = BRUKL_HVACMonitoring
        newCirc1.Name = Name
        newCirc1.HeatingCircuit = Me.HeatingCircuit.Clone(srcs, renews, grps)
        newCirc1.DHWCircuit = Me.DHWCircuit.Clone(srcs, renews, grps)
        newCirc1.HeatingCircuit.Port.Parent = newCirc1.DHWCircuit.Tank
        newCirc1.HeatingCircuit.Parent = newCirc1
        newCirc1.DHWCircuit.Parent = newCirc1

        newCirc1.InitComponents()

        newCirc1.CircuitLength = CircuitLength
        newCirc1.hcircField.Port = newCirc1.dcircField.Tank.TopPort
        Return newCirc1

    End Function
    Public Overrides Function RetrieveResults(ByVal doc As TPD.TPDDoc) As System.Collections.ObjectModel.Collection(Of ResultContainer)
        ' Only plantroom 1 of the document is searched.
        Dim plnt As TPD.PlantRoom = doc.EnergyCentre.GetPlantRoom(1)
        Dim cc As Integer = plnt.GetComponentCount
        Dim heatgrpdhw As ResultContainer, heatgrpheat As ResultContainer
        Dim rcb As Collections.ObjectModel.Collection(Of ResultContainer), rcb2 As Collections.ObjectModel.Collection(Of ResultContainer)
        ' Each document component whose GUID matches one of the six parts becomes that part's
        ' TPDObject, so the results read below come from this document. Parts with no match keep
        ' their previous object.
        For i As Integer = 1 To cc
            Dim comp As TPD.PlantComponent = plnt.GetComponent(i)
            Dim guid As String = GetComponentGUID(comp)
            If guid = Me.HeatingCircuit.Boiler.GUID Then Me.HeatingCircuit.Boiler.TPDObject = comp
            If guid = Me.HeatingCircuit.Pump.GUID Then Me.HeatingCircuit.Pump.TPDObject = comp
            If guid = Me.DHWCircuit.Pump.GUID Then Me.DHWCircuit.Pump.TPDObject = comp
            If guid = Me.HeatingCircuit.HeatGroup.GUID Then Me.HeatingCircuit.HeatGroup.TPDObject = comp
            If guid = Me.DHWCircuit.DHWGroup.GUID Then Me.DHWCircuit.DHWGroup.TPDObject = comp
            If guid = Me.DHWCircuit.Tank.GUID Then Me.DHWCircuit.Tank.TPDObject = comp
        Next

        ' heatgrpdhw holds the heat group's results and heatgrpheat holds the DHW group's results.
        ' The first drives the hourly split below, and both are appended at the end.
        heatgrpdhw = Me.hcircField.HeatGroup.GetResults()
        heatgrpheat = Me.dcircField.DHWGroup.GetResults

        rcb = Me.HeatingCircuit.Boiler.GetDemand

        ' DistributionEfficiency is a percentage, so a value of 80 gives 0.8.
        Dim grpefficiency As Single = HeatingCircuit.HeatGroup.DistributionEfficiency / 100
        Dim dhwfraction(8759) As Single
        Dim heatfraction(8759) As Single
        ' For each of the 8760 entries, tot is the sum of all boiler demand series, added up in
        ' Double and then stored in a Single.
        For t As Integer = 0 To 8759
            Dim eff As Single = heatgrpdhw.Values(t)
            Dim tot As Single
            Dim ttot As Double = 0
            For Each rcd As ResultContainer In rcb
                ttot += rcd.Values(t)
            Next
            tot = ttot

            ' An hour with no boiler demand gets 0 for both fractions rather than a division by
            ' zero.
            If tot = 0 Then
                dhwfraction(t) = 0
                heatfraction(t) = 0
            Else
                ' For example, with an efficiency of 0.8, a group value of 40 and a total of 100,
                ' the ratio is 40 / 0.8 / 100 = 0.5, so heatfraction is 0.5 and dhwfraction is
                ' 0.5. A group value of 90 gives 1.125, which is capped to 1, so dhwfraction is 0.
                Dim dhwproporion As Single = eff / grpefficiency / tot
                If dhwproporion > 1 Then dhwproporion = 1
                heatfraction(t) = dhwproporion
                dhwfraction(t) = 1 - heatfraction(t)
            End If
        Next

        rcb2 = New Collections.ObjectModel.Collection(Of ResultContainer)

        ' Every boiler consumption series is turned into two containers, a DHW consumption one and
        ' a heating consumption one. Each gets its own copy of the hourly values, along with
        ' dhwfraction or heatfraction respectively.
        Dim rcc As Collections.ObjectModel.Collection(Of ResultContainer) = Me.hcircField.Boiler.GetResults()
        For Each rc As ResultContainer In rcc

            Dim dhwdata(8759) As Single
            Dim heatdata(8759) As Single
            rc.Values.CopyTo(dhwdata, 0)
            rc.Values.CopyTo(heatdata, 0)
            Dim rcnew1 As New ResultContainer(rc.Obj, ResultCategoryType.BoilerDHWConsumption, rc.FuelSource, dhwdata, dhwfraction)
            Dim rcnew2 As New ResultContainer(rc.Obj, ResultCategoryType.BoilerHeatingConsumption, rc.FuelSource, heatdata, heatfraction)
            rcb2.Add(rcnew1)
            rcb2.Add(rcnew2)
        Next

        Dim total As Double = 0
        ' The key is each demand container's Obj, so two containers with the same Obj make
        ' Dictionary.Add throw ArgumentException.
        Dim heatdemands As New Dictionary(Of compBoilerProfile, Double)
        For Each rc As ResultContainer In rcb
            total += rc.GetAnnualValue
            heatdemands.Add(rc.Obj, rc.GetAnnualValue)
            Dim heatingdata(8759) As Single
            rc.Values.CopyTo(heatingdata, 0)
            Dim rcnew As New ResultContainer(rc.Obj, ResultCategoryType.HeatingDemand, Nothing, heatingdata, heatfraction)
            rcb2.Add(rcnew)
        Next
        ' The custom profiles are rebuilt on each call from copies of BoilerProfiles. Every
        ' profile must have a demand entry, or the lookup below throws KeyNotFoundException.
        Me.HeatingCircuit.Boiler.CustomBoilerProfiles.Clear()
        For Each prof As compBoilerProfile In Me.HeatingCircuit.Boiler.BoilerProfiles
            Dim cap As Double = 0
            If total <> 0 Then
                ' Capacity is the profile's percentage share of the annual demand. For example,
                ' annual demands of 300 and 100 give 75 and 25. A total of 0 gives every profile
                ' 0.
                cap = heatdemands(prof) / total * 100
            End If
            Dim fst As tpdxEnums.FuelType = prof.FuelSource.Type
            Dim newprof As compBoilerProfile = prof.Copy()
            newprof.Capacity = cap
            Me.HeatingCircuit.Boiler.CustomBoilerProfiles.Add(newprof)
        Next

        ' Both pumps' results and both groups' results go into the returned collection after the
        ' boiler split.
        rcb2.Add(Me.hcircField.Pump.GetResults)
        rcb2.Add(Me.dcircField.Pump.GetResults)

        rcb2.Add(heatgrpdhw)
        rcb2.Add(heatgrpheat)

        Return rcb2
    End Function


    Public Overrides ReadOnly Property Size As Point
        Get
            ' The layout box is 530 wide and 300 high, which matches the Export positions, where
            ' the DHW group sits at 450 and ctrl2 sits at a height of 260.
            Return New Point(530, 3 * 100)
        End Get
    End Property

    Public Overrides Sub Serialise(ByVal node As XmlWrapper)
        If node.Type = XmlWrapper.WRType.Write Then
            ' The heating port is re-pointed to the tank's top port before writing, so the saved
            ' port is the tank's current one.
            hcircField.Port = dcircField.Tank.TopPort
        End If

        MyBase.Serialise(node)

        ' The sub-circuits are stored after the base data, under the keys "hcirc" and "dcirc".
        node.Serialise("hcirc", hcircField)
        node.Serialise("dcirc", dcircField)


    End Sub
End Class
