' Models a cooling circuit of one chiller, one pump and one cooling group, and builds it as a loop
' in a TPD plant room. Init and InitComponents name the circuit, mark both components as cooling,
' register them and point the group back at this circuit. Setting CircuitLength sizes the group
' and chiller pressure drops and the pump's peak pressure, but only once a group is attached.
' Export lays out, pipes and controls the loop, and RetrieveResults later finds the same parts in
' the simulated document by GUID. Clear, Clone and Serialise keep the group's Circuit link and the
' plant room's CoolGroups list in step with this object.
Imports System.ComponentModel
Imports System.Resources
Imports Karvonite40.Karvonite.Engineering
Imports TPD

Public Class ccircOneChiller
    Inherits BaseCircuit

    Dim ChillerField As New compChiller
    Dim PumpField As New compPump
    Dim GroupField As CoolGroup = Nothing
    Dim rm As ResourceManager =
            My.Resources.Resources.ResourceManager()

    Public Sub New()
        MyBase.New
        Init()
    End Sub

    ''' <summary>
    ''' Init runs first so the components are registered before the group is linked. The group is
    ''' added to the plant room's CoolGroups only when absent, so a listed group is not added twice.
    ''' </summary>
    Public Sub New(coolgrp As CoolGroup)
        Init()
        coolgrp.Circuit = Me
        CoolGroup = coolgrp
        If Not TheProject.Plantroom.CoolGroups.Contains(coolgrp) Then
            TheProject.Plantroom.CoolGroups.Add(coolgrp)
        End If
    End Sub

    Private Sub Init()
        Name = rm.GetString("LBL_NewCoolingCircuit")
        ChillerField.GroupType = tpdxEnums.GroupType.Cooling
        PumpField.GroupType = tpdxEnums.GroupType.Cooling
        InitComponents()
    End Sub

    ''' <summary>
    ''' Replaces all chiller efficiency data with one new profile holding a single COP point. For
    ''' example, X = 1 and Y = 3 leave exactly one profile with the single point (1, 3). Both the
    ''' chiller's own EfficiencyProfile and its ChillerProfiles list are cleared first, so no
    ''' earlier point remains beside the new one.
    ''' </summary>
    Public Sub SetFlatEfficiencyProfile(X As Double, Y As Double)
        Chiller.EfficiencyProfile.Clear()
        Chiller.ChillerProfiles.Clear()
        Dim ncprof As New compChillerProfile(Chiller, False)
        Chiller.ChillerProfiles.Add(ncprof)
        ncprof.EfficiencyProfile.Clear()
        Dim nptpf As New COPPoint
        nptpf.X = X
        nptpf.Y = Y
        ncprof.EfficiencyProfile.Add(nptpf)
    End Sub

    ''' <summary>
    ''' Rebuilds the list from the current fields, so it must run again whenever ChillerField or
    ''' PumpField is replaced, as Clone does.
    ''' </summary>
    Public Overrides Sub InitComponents()
        Components.Clear()
        Components.Add(ChillerField)
        Components.Add(PumpField)
        If CoolGroup IsNot Nothing Then
            CoolGroup.Circuit = Me
        End If
    End Sub

    Public Overrides ReadOnly Property Type As tpdxEnums.CircuitType
        Get
            Return tpdxEnums.CircuitType.C_OneChiller
        End Get
    End Property

    ''' <summary>
    ''' Unlinks the group and removes it from the plant room's list. The chiller and pump stay in
    ''' place.
    ''' </summary>
    Public Overrides Sub Clear()
        If GroupField IsNot Nothing Then
            GroupField.Circuit = Nothing
            If TheProject.Plantroom.CoolGroups.Contains(GroupField) Then
                TheProject.Plantroom.CoolGroups.Remove(GroupField)
            End If
        End If
        GroupField = Nothing
    End Sub
    <Browsable(False)>
    Public Overrides ReadOnly Property GroupTypes As Integer
        Get
            Dim ret As Integer = 0
            ret += tpdxEnums.GroupType.Cooling
            Return ret
        End Get
    End Property

    <Browsable(False)>
    Public Overrides Property CircuitLength As Double
        Get
            Return MyBase.CircuitLength
        End Get
        Set(value As Double)
            ' Example: a length of 100 gives the group 17 + 100 / 4 = 42, the chiller a fixed 25,
            ' and the pump (25 + 42) / 0.712, about 94.1. Without a group, only the stored length
            ' changes.
            MyBase.CircuitLength = value
            If CoolGroup IsNot Nothing Then
                CoolGroup.DesignPressureDrop = 17 + (CircuitLength / 4)
                Chiller.DesignPressureDrop = 25
                Pump.PeakPressure = (Chiller.DesignPressureDrop + CoolGroup.DesignPressureDrop) / 0.712
            End If
        End Set
    End Property

    <OurCategory("LBL_Circuit")>
    <OurDisplayName("LBL_CircuitLength")>
    Public Property CircuitLengthConv As String
        Get
            Return tpdxGlobals.Converter.GetStringByValue(CircuitLength, 12, 0, -1)
        End Get
        Set(value As String)
            Dim len As Double = tpdxGlobals.Converter.GetValueByString(value, 12, -1, 0)
            CircuitLength = len
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_Chiller")>
    Public Property Chiller As compChiller
        Get
            Return ChillerField
        End Get
        Set(value As compChiller)
            ChillerField = value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_Pump")>
    Public Property Pump As compPump
        Get
            Return PumpField
        End Get
        Set(value As compPump)
            PumpField = value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_CoolingGroup")>
    Public Property CoolGroup As CoolGroup
        Get
            Return GroupField
        End Get
        Set(value As CoolGroup)
            GroupField = value
        End Set
    End Property

    ''' <summary>
    ''' Names are rebuilt from the circuit name first, so the exported parts carry them. The parts
    ''' sit in a row 100 apart and form a closed loop: chiller → pump → group → chiller. The group
    ''' is not exported here; its existing TPDObject is used, so that object must already exist.
    ''' </summary>
    Public Overrides Sub Export(plnt As TPD.PlantRoom, offset As Drawing.Point)
        CoolGroup.Name = String.Format(rm.GetString("FMT_NameCoolingCollection"), Name)
        Pump.Name = String.Format(rm.GetString("FMT_NamePump"), Name)
        Chiller.Name = String.Format(rm.GetString("FMT_NameChiller"), Name)
        Dim grp As TPD.CoolingGroup = CoolGroup.TPDObject
        Dim tpdPump As TPD.Pump = Pump.Export(plnt, True)
        Dim multichil As MultiChiller = Chiller.Export(plnt, True)
        Dim controller As PlantController
        Dim sensorArc As PlantSensorArc
        Dim dt As PlantDayType

        multichil.SetPosition(offset.X, offset.Y)
        tpdPump.SetPosition(offset.X + 100, offset.Y)
        grp.SetPosition(offset.X + 200, offset.Y)
        plnt.AddPipe(multichil, 1, tpdPump, 1)
        plnt.AddPipe(tpdPump, 1, grp, 1)
        plnt.AddPipe(grp, 1, multichil, 1)

        ' A proportional controller drives the pump from the chiller load sensed at the group. Its
        ' output runs from 0 to 1, with setpoint 0.2 and band 0.1.
        controller = plnt.AddController
        controller.AddControlArc(tpdPump)
        sensorArc = controller.AddSensorArcToComponent(grp, 1)
        controller.SetPosition(offset.X + 180, offset.Y + 110)
        controller.Band = 0.1
        controller.ControlType = tpdControlType.tpdControlTypeProportional
        controller.Gradient = 1
        controller.Max = 1
        controller.Min = 0
        controller.SensorArc1 = sensorArc
        controller.SensorType = tpdSensorType.tpdSensorTypeChillerLoad
        controller.Setpoint = 0.2
        ' Calendar day types are numbered from 1, and each one is added so the controller applies
        ' on every day type.
        For i As Integer = 1 To plnt.GetEnergyCentre().GetCalendar().GetDayTypeCount()
            dt = plnt.GetEnergyCentre().GetCalendar().GetDayType(i)
            controller.AddDayType(dt)
        Next
    End Sub

    Public Overrides Function Clone(srcs As Dictionary(Of FuelSource, FuelSource), renews As Dictionary(Of Renewable, Renewable), grps As Dictionary(Of BaseGroup, BaseGroup)) As BaseCircuit
        ' Initializers run in order, so CoolGroup, ChillerField and PumpField are set before
        ' CircuitLength. Its setter then sizes the cloned parts. grps must hold the current group,
        ' or Item throws KeyNotFoundException.
        Dim myClone As New ccircOneChiller With {
            .BRUKL_HVACMonitoring = BRUKL_HVACMonitoring,
            .Name = Name,
            .CoolGroup = grps.Item(CoolGroup),
            .ChillerField = Chiller.Clone(Nothing, srcs, Nothing, Nothing),
            .PumpField = Pump.Clone(Nothing, srcs, Nothing, Nothing),
            .CircuitLength = CircuitLength
        }
        ' The parameterless constructor registered its own chiller and pump. This call swaps in
        ' the cloned ones and points the cloned group at the clone.
        myClone.InitComponents()

        ' The cloned group gets a new regs object that copies only the cooling type. DirectCast
        ' throws if the source regs object is not a BRUKL_CoolCirc.
        Dim srcReg As BRUKL_CoolCirc = DirectCast(CoolGroup.RegsObject, BRUKL_CoolCirc)
        Dim regsObj As New BRUKL_CoolCirc With {
            .CoolingType = New BRUKLCoolingType(srcReg.CoolingType.Type)
        }
        myClone.CoolGroup.RegsObject = regsObj

        Return myClone
    End Function

    Public Overrides Function RetrieveResults(doc As TPDDoc) As Collections.ObjectModel.Collection(Of ResultContainer)
        ' Only the first plant room is searched. A GUID match rebinds that part's TPDObject, so
        ' GetResults and GetDemand then read from the simulated document.
        Dim plantroom As TPD.PlantRoom = doc.EnergyCentre.GetPlantRoom(1)
        Dim comp As PlantComponent
        For i As Integer = 1 To plantroom.GetComponentCount
            comp = plantroom.GetComponent(i)
            Dim guid As String = GetComponentGUID(comp)
            If guid = Chiller.GUID Then
                Chiller.TPDObject = comp
            End If
            If guid = Pump.GUID Then
                Pump.TPDObject = comp
            End If
            If guid = CoolGroup.GUID Then
                CoolGroup.TPDObject = comp
            End If
        Next
        Dim ret As New Collections.ObjectModel.Collection(Of ResultContainer)
        Dim list As Collections.ObjectModel.Collection(Of ResultContainer) = Chiller.GetResults
        For Each item As ResultContainer In list
            item.Type = ResultCategoryType.ChillerCoolingConsumption
            ret.Add(item)
        Next
        Dim chilDemand As Collections.ObjectModel.Collection(Of ResultContainer) = Chiller.GetDemand
        For Each item As ResultContainer In chilDemand
            ret.Add(item)
        Next
        ret.Add(Pump.GetResults)
        ret.Add(CoolGroup.GetResults)
        Return ret
    End Function

    ''' <summary>
    ''' Sets only the field and leaves the group's Circuit untouched. Serialise uses it as the read
    ''' callback and relinks the group afterwards.
    ''' </summary>
    Public Sub SetGroup(y As CoolGroup)
        GroupField = y
    End Sub

    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)

        node.Serialise(Of compChiller)("Chiller", ChillerField)
        node.Serialise(Of compPump)("Pump", PumpField)
        ' The group is stored as its index in the plant room's cooling groups and restored through
        ' SetGroup. On read, the back-reference of a group that was read is relinked.
        node.SerialiseIndex("Group", TheProject.Plantroom.CoolGroups, GroupField, AddressOf SetGroup)
        If node.Type = XmlWrapper.WRType.Read AndAlso GroupField IsNot Nothing Then
            GroupField.Circuit = Me
        End If
    End Sub
End Class
