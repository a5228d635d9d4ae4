' Builds a DHW circuit of one boiler, one pump and a DHW group, keeps group and circuit linked
' both ways, and keeps the group listed in the project's plant room. Export lays the three
' components out in a TPD plant room, joins them with junctions and pipes, and adds a timer
' controller linked to a thermostat on the group and a flow controller on the pipe leaving it.
' Clone rebuilds the circuit against mapped groups and fuel sources. RetrieveResults rebinds
' components by GUID before collecting results and rescaling boiler profile capacities by demand
' share.
Imports TPDx.XmlWrapper
Imports Common
Imports System.ComponentModel
Imports TasConv
Imports TPDx.tpdxEnums
Imports EDSL.Controls

Partial Public Class dcircBoilerNoTank
    Inherits BaseCircuit
    Private rm As Resources.ResourceManager = My.Resources.ResourceManager

    ''' <summary>
    ''' Created with the circuit; if Boiler or Pump is replaced, InitComponents must run again to
    ''' refresh Components.
    ''' </summary>
    Private BoilerField As New compBoiler
    Private PumpField As New compPump
    Private GroupField As DHWGroup = Nothing
    Public Sub New()
        Init()
    End Sub
    ''' <summary>
    ''' The back-link is set first, and the group is added to the project's list only if absent, so
    ''' two circuits built on one group do not list it twice.
    ''' </summary>
    Public Sub New(dhwgrp As DHWGroup)
        dhwgrp.Circuit = Me
        GroupField = dhwgrp
        Init()
        If TheProject.Plantroom.DHWGroups.Contains(dhwgrp) = False Then
            TheProject.Plantroom.DHWGroups.Add(dhwgrp)
        End If
    End Sub
    ''' <summary>
    ''' GroupType is zeroed before the DHW flag is added, so each component ends with exactly the
    ''' DHW value rather than adding it to an earlier one.
    ''' </summary>
    Private Sub Init()
        Name = rm.GetString("LBL_NewDHWCircuit")

        BoilerField.GroupType = 0
        PumpField.GroupType = 0

        Boiler.DesignDeltaT = 0
        Boiler.MinTemp = 60

        BoilerField.GroupType += CInt(GroupType.DHW)
        PumpField.GroupType += CInt(GroupType.DHW)
        InitComponents()
    End Sub
    ''' <summary>
    ''' Rebuilds the list from scratch so repeated calls never duplicate entries, and re-asserts the
    ''' group's back-link.
    ''' </summary>
    Public Overrides Sub InitComponents()
        Components.Clear()
        Components.Add(BoilerField)
        Components.Add(PumpField)
        If DHWGroup IsNot Nothing Then
            DHWGroup.Circuit = Me
        End If

    End Sub

    Public Overrides ReadOnly Property Type As CircuitType
        Get
            Return CircuitType.D_OneBoiler
        End Get
    End Property

    ''' <summary>
    ''' Unlinks the group in both directions and drops it from the project's list; Boiler and Pump
    ''' are left as they are.
    ''' </summary>
    Public Overrides Sub Clear()
        If GroupField IsNot Nothing Then
            GroupField.Circuit = Nothing
            If TheProject.Plantroom.DHWGroups.Contains(GroupField) = True Then
                TheProject.Plantroom.DHWGroups.Remove(GroupField)
            End If
        End If
        GroupField = Nothing
    End Sub
    <Browsable(False)> Public Overrides ReadOnly Property GroupTypes As Integer
        Get
            Dim tmp = 0
            tmp += GroupType.DHW
            Return tmp
        End Get
    End Property
    ''' <summary>
    ''' Setting the length recalculates pressure drops, so DHWGroup must be set first. For a length
    ''' of 100: group drop 17 + 100/4 = 42, boiler drop 25, pump peak (25 + 42) / 0.712 ≈ 94.1.
    ''' </summary>
    <Browsable(False)> Public Overrides Property CircuitLength As Double
        Get
            Return MyBase.CircuitLength
        End Get
        Set(value As Double)
            MyBase.CircuitLength = value
            DHWGroup.DesignPressureDrop = 17 + CircuitLength / 4
            Boiler.DesignPressureDrop = 25
            Pump.PeakPressure = (Boiler.DesignPressureDrop + DHWGroup.DesignPressureDrop) / 0.712
        End Set
    End Property
    ''' <summary>
    ''' Text passes through Converter and then the CircuitLength setter, so editing it here also
    ''' recalculates the pressure drops.
    ''' </summary>
    <OurCategory("LBL_Circuit"), OurDisplayName("LBL_CircuitLength")> Public Property CircuitLengthConv As String
        Get
            Return Converter.GetStringByValue(CircuitLength, 12, 0, -1)
        End Get
        Set(value As String)
            Dim tmp = Converter.GetValueByString(value, 12, -1, 0)
            CircuitLength = tmp
        End Set
    End Property
    <OurCategory("LBL_Components"), OurDisplayName("LBL_Boiler")> Public Property Boiler As compBoiler
        Get
            Return BoilerField
        End Get
        Set(value As compBoiler)
            BoilerField = value
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_Pump")> Public Property Pump As compPump
        Get
            Return PumpField
        End Get
        Set(value As compPump)
            PumpField = value
        End Set
    End Property
    <OurCategory("LBL_Components"), OurDisplayName("LBL_DHWGroup")> Public Property DHWGroup As DHWGroup
        Get
            Return GroupField
        End Get
        Set(value As DHWGroup)
            GroupField = value
        End Set
    End Property

    ''' <summary>
    ''' The group is not exported here, so its TPDObject must already exist, while pump and boiler
    ''' are exported now; names derive from the circuit's Name through resource format strings.
    ''' </summary>
    Public Overrides Sub Export(ByVal plnt As TPD.PlantRoom, ByVal offset As System.Drawing.Point)

        DHWGroup.Name = String.Format(rm.GetString("FMT_NameDHWCollection"), Name)
        Pump.Name = String.Format(rm.GetString("FMT_NamePump"), Name)
        Boiler.Name = String.Format(rm.GetString("FMT_NameBoiler"), Name)

        Dim cDHW As TPD.DHWGroup = CType(DHWGroup.TPDObject, TPD.DHWGroup)

        Dim cPmp As TPD.Pump = CType(Pump.Export(plnt, True), TPD.Pump)
        Dim cBoi As TPD.MultiBoiler = CType(Boiler.Export(plnt, True), TPD.MultiBoiler)
        Dim pjn1 As TPD.PlantJunction = plnt.AddJunction
        Dim pjn2 As TPD.PlantJunction = plnt.AddJunction


        ' Boiler, pump and group sit 100 units apart in a row; both junctions sit 70 below, one
        ' under the pump and one 40 to its right.
        cBoi.SetPosition(offset.X, offset.Y)
        cPmp.SetPosition(offset.X + 100, offset.Y)
        cDHW.SetPosition(offset.X + 200, offset.Y)
        pjn1.SetPosition(offset.X + 100, offset.Y + 70)
        pjn2.SetPosition(offset.X + 140, offset.Y + 70)
        pjn1.SetDirection(TPD.tpdDirection.tpdDUp)
        pjn2.SetDirection(TPD.tpdDirection.tpdDUp)

        ' Pipes run junction 1, boiler, pump, group, junction 2; the last pipe is kept because the
        ' pump controller senses it.
        plnt.AddPipe(pjn1, 1, cBoi, 1)
        plnt.AddPipe(cBoi, 1, cPmp, 1)
        plnt.AddPipe(cPmp, 1, cDHW, 1)
        Dim trnkpipe As TPD.Pipe = plnt.AddPipe(cDHW, 1, pjn2, 1)

        'controls
        Dim ctrlBoiler As TPD.PlantController = plnt.AddController
        Dim ctrlDHW As TPD.PlantController = plnt.AddController
        Dim ctrlPump As TPD.PlantController = plnt.AddController

        ' The timer controller gets a control arc to the pump and chain arcs to the other two
        ' controllers.
        ctrlBoiler.AddControlArc(cPmp)
        ctrlBoiler.AddChainArc(ctrlDHW)
        ctrlBoiler.AddChainArc(ctrlPump)

        Dim dhwSensor As TPD.PlantSensorArc = ctrlDHW.AddSensorArcToComponent(cDHW, 1)
        Dim pmpSensor As TPD.PlantSensorArc = ctrlPump.AddSensorArc(trnkpipe)

        ctrlBoiler.SetPosition(offset.X + 140, offset.Y + 110)
        ctrlBoiler.ControlType = TPD.tpdControlType.tpdCTimer
        ctrlDHW.SetPosition(offset.X + 180, offset.Y + 110)
        ctrlDHW.Band = 0.1
        ctrlDHW.ControlType = TPD.tpdControlType.tpdCThermostat
        ctrlDHW.Gradient = 1
        ctrlDHW.Max = 1
        ctrlDHW.Min = 0
        ctrlDHW.SensorArc1 = dhwSensor
        ctrlDHW.SensorType = TPD.tpdSensorType.tpdSTOn
        ctrlDHW.Setpoint = 0.2
        ctrlPump.SetPosition(offset.X + 170, offset.Y + 140)
        ctrlPump.Band = 0
        ctrlPump.ControlType = TPD.tpdControlType.tpdCThermostat
        ctrlPump.Gradient = 1
        ctrlPump.Max = 1
        ctrlPump.Min = 0
        ctrlPump.SensorArc1 = pmpSensor
        ctrlPump.SensorType = TPD.tpdSensorType.tpdSTFlow
        ctrlPump.Setpoint = 10
        'add daytypes
        Dim cnt As Integer = plnt.GetEnergyCentre.GetCalendar.GetDayTypeCount
        For idx1 As Integer = 1 To cnt
            Dim tpdDT As TPD.PlantDayType = plnt.GetEnergyCentre.GetCalendar.GetDayType(idx1)
            ctrlBoiler.AddDayType(tpdDT)
            ctrlDHW.AddDayType(tpdDT)
            ctrlPump.AddDayType(tpdDT)
        Next
    End Sub

    ''' <summary>
    ''' grps must map the current DHWGroup, or Item throws. The initialiser runs after the
    ''' constructor's Init, so InitComponents runs again to replace the default boiler and pump in
    ''' Components. CircuitLength is set after the group is assigned, as the setter needs, and
    ''' recalculates the clone's pressure drops and pump peak.
    ''' </summary>
    Public Overrides Function Clone(srcs As Dictionary(Of FuelSource, FuelSource), renews As Dictionary(Of Renewable, Renewable), grps As Dictionary(Of BaseGroup, BaseGroup)) As BaseCircuit
        Dim nc As New dcircBoilerNoTank With {
        .BRUKL_HVACMonitoring = Me.BRUKL_HVACMonitoring,
        .Name = Name,
        .DHWGroup = grps.Item(DHWGroup),
        .Boiler = Boiler.Clone(Nothing, srcs, Nothing, Nothing),
        .Pump = Pump.Clone(Nothing, srcs, Nothing, Nothing)
        }
        nc.InitComponents()
        nc.CircuitLength = CircuitLength
        ' The clone's group gets a new BRUKL_DHWCirc with a new BRUKLDHWType of the same type
        ' instead of sharing the source's object; RegsObject must hold a BRUKL_DHWCirc or the cast
        ' fails.
        Dim grp As BRUKL_DHWCirc = CType(DHWGroup.RegsObject, BRUKL_DHWCirc)
        Dim newg As New BRUKL_DHWCirc
        newg.DHWType = New BRUKLDHWType(grp.DHWType.Type)
        nc.DHWGroup.RegsObject = newg
        Return nc

    End Function
    ''' <summary>
    ''' Only the first plant room is scanned; a component whose GUID matches the boiler, pump or
    ''' group becomes that object's TPDObject, so results are read from this document.
    ''' </summary>
    Public Overrides Function RetrieveResults(doc As TPD.TPDDoc) As ObjectModel.Collection(Of ResultContainer)
        Dim pr As TPD.PlantRoom = doc.EnergyCentre.GetPlantRoom(1)
        Dim tmp As String
        For idx = 1 To pr.GetComponentCount
            Dim cmp = pr.GetComponent(idx)
            tmp = GetComponentGUID(cmp)
            If tmp = Boiler.GUID Then
                Boiler.TPDObject = cmp
            End If
            If tmp = Pump.GUID Then
                Pump.TPDObject = cmp
            End If

            If tmp = DHWGroup.GUID Then
                DHWGroup.TPDObject = cmp
            End If
        Next
        Dim output As New ObjectModel.Collection(Of ResultContainer)

        Dim boilerprofiles As ObjectModel.Collection(Of ResultContainer) = Boiler.GetResults
        Dim boilerdemand As ObjectModel.Collection(Of ResultContainer) = Boiler.GetDemand


        ' Boiler results are re-tagged as BoilerDHWConsumption, keeping object, fuel source and
        ' values.
        For Each rc In boilerprofiles
            Dim rc1 As New ResultContainer(rc.Obj, ResultCategoryType.BoilerDHWConsumption, rc.FuelSource, rc.Values)
            output.Add(rc1)
        Next

#Region "rescale profiles here"
        ' Each profile's capacity becomes its percentage of total annual demand: demands of 300
        ' and 100 give 75 and 25, and a zero total gives 0 for all. Every profile in
        ' BoilerProfiles needs a demand entry or Item throws, and a profile appearing twice in the
        ' demand list makes Add throw.
        Dim totalboilerdemand As Double = 0
        Dim demandvalues As New Dictionary(Of compBoilerProfile, Double)
        For Each demand In boilerdemand
            totalboilerdemand += demand.GetAnnualValue
            demandvalues.Add(demand.Obj, demand.GetAnnualValue)
        Next
        ' Cleared first so repeated retrievals replace the copies rather than appending to them.
        Boiler.CustomBoilerProfiles.Clear()
        For Each profile In Boiler.BoilerProfiles

            Dim capacity As Double = 0
            If totalboilerdemand <> 0 Then capacity = demandvalues.Item(profile) / totalboilerdemand * 100
            Dim c = profile.Copy
            c.Capacity = capacity
            Boiler.CustomBoilerProfiles.Add(c)
        Next
#End Region

        output.Add(Pump.GetResults)
        output.Add(DHWGroup.GetResults)

        Return output
    End Function
    ''' <summary>
    ''' Passed to SerialiseIndex so the group can be assigned when loading.
    ''' </summary>
    Public Sub SetGroup(y As DHWGroup)
        GroupField = y
    End Sub
    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise("Boiler", BoilerField)
        node.Serialise("Pump", PumpField)
        ' The group is handled against the project's DHWGroups list and assigned back through
        ' SetGroup.
        node.SerialiseIndex("Group", TheProject.Plantroom.DHWGroups, GroupField, AddressOf SetGroup)
        ' After loading, a group's back-link to this circuit is restored; a circuit saved
        ' without a group stays without one.
        If node.Type = XmlWrapper.WRType.Read AndAlso GroupField IsNot Nothing Then
            GroupField.Circuit = Me
        End If
    End Sub

End Class
