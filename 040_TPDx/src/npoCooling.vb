' Models a water-source chiller plant as one circuit: a chiller, its pump, a cooling tower, a
' tower pump, and a link to a CoolGroup that records this circuit as its Circuit. Constructors and
' Init create and tag the four components. CircuitLength derives pressure drops from the length.
' Export writes the components into a TPD plant room, applies preset design values for some
' SystemType codes, lays the parts out, pipes them and adds a pump controller. RetrieveResults
' later re-binds each wrapper to its plant component by GUID before gathering results. Serialise
' stores the group as an index into the project's CoolGroups list.
Imports System.Collections.ObjectModel
Imports TPD

''' <summary>
''' Represents a virtual chiller circuit.
''' </summary>
Public Class npoCooling
    Inherits BaseCircuit

    ''' <summary>
    ''' The four components are created with the circuit, so they are never Nothing; Init tags each
    ''' as Cooling and InitComponents lists them in Components.
    ''' </summary>
    Private ChillerField As New compWSChiller
    Private ChillerPumpField As New compPump
    Private CoolingTowerField As New compCoolingTower
    Private TowerPumpField As New compPump
    ''' <summary>
    ''' Stays Nothing for the parameterless constructor until Clone, Serialise or the CoolGroup
    ''' property sets it. Clear resets it to Nothing.
    ''' </summary>
    Private GroupField As CoolGroup = Nothing
    ''' <summary>
    ''' The default of -1 matches no Case in Export, so an exported circuit keeps the component
    ''' defaults unless a type is set.
    ''' </summary>
    Private SystemTypeField As Integer = -1

    Private rm As System.Resources.ResourceManager = My.Resources.ResourceManager

    Public Sub New()
        Init()
    End Sub

    ''' <summary>
    ''' Chains to the group constructor first, so the back-link and registration happen before the
    ''' type is stored.
    ''' </summary>
    Public Sub New(coolgrp As CoolGroup, type As Integer)
        Me.New(coolgrp)
        SystemTypeField = type
    End Sub

    Public Sub New(coolgrp As CoolGroup)
        Init()

        ' Sets the two-way link: the group points back at this circuit, and the circuit holds the
        ' group.
        coolgrp.Circuit = Me
        CoolGroup = coolgrp

        ' The Contains check stops a group shared by several constructions from being listed twice
        ' in the plant room.
        If TheProject.Plantroom.CoolGroups.Contains(coolgrp) = False Then
            TheProject.Plantroom.CoolGroups.Add(coolgrp)
        End If
    End Sub


    ''' <summary>
    ''' Shared by both constructors. Its name comes from the resource table, so it follows the UI
    ''' language.
    ''' </summary>
    Private Sub Init()
        Me.Name = rm.GetString("LBL_NewCoolingCircuit")
        ChillerField.GroupType = tpdxEnums.GroupType.Cooling
        ChillerPumpField.GroupType = tpdxEnums.GroupType.Cooling

        CoolingTowerField.GroupType = tpdxEnums.GroupType.Cooling
        TowerPumpField.GroupType = tpdxEnums.GroupType.Cooling

        InitComponents()
    End Sub

    ''' <summary>
    ''' Adds a single, fixed Eff @ PLR point to the chiller object.
    ''' </summary>
    Public Sub SetFlatEfficiencyProfile(ByVal X As Double, ByVal Y As Double)
        ' Clearing first means repeated calls replace the profile instead of adding points.
        Chiller.EfficiencyProfile.Clear()
        Dim copp As New COPPoint
        copp.X = X
        copp.Y = Y
        Chiller.EfficiencyProfile.Add(copp)
    End Sub

    ''' <summary>
    ''' Rebuilds Components in a fixed order from the current fields. It must be rerun whenever a
    ''' component field is replaced, as Clone does, or Components keeps the old objects.
    ''' </summary>
    Public Overrides Sub InitComponents()
        Components.Clear()
        Components.Add(ChillerField)
        Components.Add(ChillerPumpField)
        Components.Add(CoolingTowerField)
        Components.Add(TowerPumpField)
        ' Restores the group's back-link each time the component list is rebuilt.
        If CoolGroup IsNot Nothing Then
            CoolGroup.Circuit = Me
        End If
    End Sub

    Public Overrides ReadOnly Property Type As tpdxEnums.CircuitType
        Get
            Return tpdxEnums.CircuitType.C_NPOWSChiller
        End Get
    End Property

    ''' <summary>
    ''' Detaches the group from the circuit and from the project's CoolGroups list. The components
    ''' themselves stay in place.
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

    <System.ComponentModel.Browsable(False)>
    Public Overrides ReadOnly Property GroupTypes As Integer
        Get
            Return 0 + 2
        End Get
    End Property

    <System.ComponentModel.Browsable(False)>
    Public Overrides Property CircuitLength As Double
        Get
            Return MyBase.CircuitLength
        End Get
        Set(value As Double)
            ' The stored length always updates, but the derived pressures change only when a group
            ' is attached. Example: length 40 gives group drop 17 + 40/4 = 27, and chiller pump
            ' peak (25 + 27) / 0.712 ≈ 73.0.
            MyBase.CircuitLength = value
            If CoolGroup IsNot Nothing Then
                CoolGroup.DesignPressureDrop = 17.0 + CircuitLength / 4
                Chiller.DesignPressureDropRight = 25.0
                ChillerPump.PeakPressure = (Chiller.DesignPressureDropRight + CoolGroup.DesignPressureDrop) / 0.712
            End If
        End Set
    End Property

    <OurCategory("LBL_Circuit")>
    <OurDisplayName("LBL_CircuitLength")>
    Public Property CircuitLengthConv As String
        Get
            ' Converts between the stored number and its display string through Converter, using
            ' the same conversion code in both directions.
            Return Converter.GetStringByValue(CircuitLength, 12, 0, -1)
        End Get
        Set(value As String)
            Dim d As Double = Converter.GetValueByString(value, 12, -1, 0)
            ' Assigning through CircuitLength, not the field, makes the derived pressure drops
            ' update too.
            CircuitLength = d
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_Chiller")>
    Public Property Chiller As compWSChiller
        Get
            Return ChillerField
        End Get
        Set(value As compWSChiller)
            ChillerField = value
        End Set
    End Property

    Public Property ChillerPump As compPump
        Get
            Return ChillerPumpField
        End Get
        Set(value As compPump)
            ChillerPumpField = value
        End Set
    End Property

    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_CoolingTower")>
    Public Property CoolingTower As compCoolingTower
        Get
            Return CoolingTowerField
        End Get
        Set(value As compCoolingTower)
            CoolingTowerField = value
        End Set
    End Property

    Public Property TowerPump As compPump
        Get
            Return TowerPumpField
        End Get
        Set(value As compPump)
            TowerPumpField = value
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

    Public Property SystemType As Integer
        Get
            Return SystemTypeField
        End Get
        Set(value As Integer)
            SystemTypeField = value
        End Set
    End Property

    Public Overrides Sub Export(ByVal plnt As TPD.PlantRoom, ByVal offset As Point)
        ' Needs CoolGroup to be set, since its Name is written first. Each name is a resource
        ' format string filled with the circuit name.
        CoolGroup.Name = String.Format(rm.GetString("FMT_NameCoolingCollection"), Name)
        ChillerPump.Name = String.Format(rm.GetString("FMT_NameChillerPump"), Name)
        Chiller.Name = String.Format(rm.GetString("FMT_NameChiller"), Name)
        CoolingTower.Name = String.Format(rm.GetString("FMT_NameCoolingTower"), Name)
        TowerPump.Name = String.Format(rm.GetString("FMT_NameCoolingTowerPump"), Name)

        ' The group is not exported here; its TPDObject must already exist in the plant room.
        Dim cg As CoolingGroup = CoolGroup.TPDObject
        Dim pump As Pump = ChillerPump.Export(plnt, True)
        Dim chl As WaterSourceChiller = Chiller.Export(plnt, True)
        Dim p2 As Pump = TowerPump.Export(plnt, True)
        Dim ct As TPD.CoolingTower = CoolingTower.Export(plnt, True)

        ' Only codes 7 and 8 get preset design values. Codes 1 to 6 and any other value leave the
        ' exported defaults as they are.
        Select Case SystemType
            Case 7, 8
                chl.Setpoint.Value = Temperature_CfromF(44.0)
                chl.DesignDeltaT1 = DeltaT_CfromF(10.0)
                chl.DesignDeltaT2 = DeltaT_CfromF(12.0)
                chl.Duty.SizeFraction = 1.15


                ' Adds a setpoint table keyed on outside air temperature with two points: 60→54
                ' and 80→44, in the units passed to Temperature_CfromF.
                Dim t As ProfileDataModifierTable = chl.Setpoint.AddModifierTable
                t.Multiplier = tpdProfileDataModifierMultiplier.tpdProfileDataModifierMultiplierDeltaT
                t.Clear()
                t.SetVariable(1, tpdProfileDataVariableType.tpdProfileDataVariableOutsideAirTemp)
                t.AddPoint(Temperature_CfromF(60.0), Temperature_CfromF(54.0))
                t.AddPoint(Temperature_CfromF(80.0), Temperature_CfromF(44.0))

                cg.DesignDeltaT = DeltaT_CfromF(12.0)
                cg.MaximumReturnTemp = 100


#Disable Warning BC40000 ' Type or member is obsolete
                chl.DesignPressureDrop2 = 100
#Enable Warning BC40000 ' Type or member is obsolete
                cg.DesignPressureDrop = 248.7
                pump.Pressure = 500.0
                chl.DesignPressureDrop1 = 100


                ct.DesignPressureDrop = 201.1

                p2.Pressure = 500.0

                ' Existing modifiers are cleared first, so the linear building-load curve is the
                ' only one on the maximum air flow.
                ct.MaxAirFlowRate.ClearModifiers()
                Dim tt As ProfileDataModifierCurve = ct.MaxAirFlowRate.AddModifierCurve()
                tt.Multiplier = tpdProfileDataModifierMultiplier.tpdProfileDataModifierMultiplierDeltaT
                tt.CurveType = tpdProfileDataCurveType.tpdProfileDataCurveLinear
                tt.SetParameter(1, 0.0)
                tt.SetParameter(2, 1000)
                tt.SetVariable(1, tpdProfileDataVariableType.tpdProfileDataVariableBuildingLoad)

            Case 1, 2, 3, 4, 5, 6
        End Select

        ' The parts sit 100 units apart in one row from offset X to X+400. This matches the 500 ×
        ' 170 Size.
        ct.SetPosition(offset.X, offset.Y)
        p2.SetPosition(offset.X + 100, offset.Y)
        chl.SetPosition(offset.X + 200, offset.Y)
        pump.SetPosition(offset.X + 300, offset.Y)
        cg.SetPosition(offset.X + 400, offset.Y)

        ' Builds two loops through the chiller. Port 1 runs chiller → tower → tower pump →
        ' chiller. Port 2 runs chiller → chiller pump → group → chiller.
        plnt.AddPipe(chl, 1, ct, 1)
        plnt.AddPipe(ct, 1, p2, 1)
        plnt.AddPipe(p2, 1, chl, 1)
        plnt.AddPipe(chl, 2, pump, 1)
        plnt.AddPipe(pump, 1, cg, 1)
        plnt.AddPipe(cg, 1, chl, 2)
        ' One controller drives both pumps from a sensor on group port 1. Its output is limited to
        ' 0–1, with band 0.1 and setpoint 0.2.
        Dim ctrl As TPD.PlantController = plnt.AddController()
        ctrl.AddControlArc(pump)
        ctrl.AddControlArc(p2)
        Dim sensorArc As TPD.PlantSensorArc = ctrl.AddSensorArcToComponent(cg, 1)
        ctrl.SetPosition(offset.X + 380, offset.Y + 110)
        ctrl.Band = 0.1
        ctrl.ControlType = 0
        ctrl.Gradient = 1.0
        ctrl.Max = 1.0
        ctrl.Min = 0.0
        ctrl.SensorArc1 = sensorArc
        ctrl.SensorType = 10
        ctrl.Setpoint = 0.2

        ' Day types are 1-based. The controller is enabled on every day type in the energy centre
        ' calendar.
        For l1 As Integer = 1 To plnt.GetEnergyCentre().GetCalendar().GetDayTypeCount()
            Dim dayType As PlantDayType = plnt.GetEnergyCentre().GetCalendar().GetDayType(l1)
            ctrl.AddDayType(dayType)
        Next
    End Sub


    ''' <summary>
    ''' Returns a new object with copied data.
    ''' </summary>
    Public Overrides Function Clone(ByVal srcs As Dictionary(Of FuelSource, FuelSource), ByVal renews As Dictionary(Of Renewable, Renewable), ByVal grps As Dictionary(Of BaseGroup, BaseGroup)) As BaseCircuit
        ' Fields are set in order, so CoolGroup and the cloned components exist before
        ' CircuitLength runs its setter, which writes the derived pressures onto the clones. grps
        ' must contain the source group, or the dictionary lookup throws.
        Dim result As New npoCooling With {
            .BRUKL_HVACMonitoring = Me.BRUKL_HVACMonitoring,
            .Name = Me.Name,
            .SystemType = Me.SystemType,
            .CoolGroup = grps(Me.CoolGroup),
            .ChillerField = Chiller.Clone(Nothing, srcs, Nothing, Nothing),
            .ChillerPumpField = ChillerPump.Clone(Nothing, srcs, Nothing, Nothing),
            .CoolingTowerField = CoolingTower.Clone(Nothing, srcs, Nothing, Nothing),
            .TowerPumpField = TowerPump.Clone(Nothing, srcs, Nothing, Nothing),
            .CircuitLength = Me.CircuitLength}
        ' New() built Components from the fresh default parts; this rebuilds the list with the
        ' clones and sets the mapped group's back-link.
        result.InitComponents()

        ' Gives the mapped group a new BRUKL_CoolCirc that holds a new cooling type copied by
        ' Type. This way the clone does not share the source's object.
        Dim bcg As BRUKL_CoolCirc = CType(Me.CoolGroup.RegsObject, BRUKL_CoolCirc)
        Dim ng As New BRUKL_CoolCirc With {
            .CoolingType = New BRUKLCoolingType(bcg.CoolingType.Type)
            }
        result.CoolGroup.RegsObject = ng

        Return result
    End Function

    Public Overrides Function RetrieveResults(ByVal doc As TPDDoc) As Collection(Of ResultContainer)
        ' Scans every component of plant room 1 (1-based). A wrapper whose GUID is not found keeps
        ' its previous TPDObject.
        Dim plantRoom As TPD.PlantRoom = doc.EnergyCentre.GetPlantRoom(1)
        Dim count As Integer = plantRoom.GetComponentCount
        For id As Integer = 1 To count
            Dim comp As TPD.PlantComponent = plantRoom.GetComponent(id)

            Dim guid As String = GetComponentGUID(comp)
            If guid = Chiller.GUID Then
                Chiller.TPDObject = comp
            End If
            If guid = ChillerPump.GUID Then
                ChillerPump.TPDObject = comp
            End If
            If guid = CoolGroup.GUID Then
                CoolGroup.TPDObject = comp
            End If
            If guid = CoolingTower.GUID Then
                CoolingTower.TPDObject = comp
            End If
            If guid = TowerPump.GUID Then
                TowerPump.TPDObject = comp
            End If
        Next

        ' Results are returned in this order: chiller consumption, chiller demand, chiller pump,
        ' group, tower, tower pump.
        Dim result As New Collection(Of ResultContainer)

        ' chiller
        Dim resultsChiller As Collection(Of ResultContainer) = Chiller.GetResults
        For Each rc As ResultContainer In resultsChiller
            ' Only the chiller's own results are tagged as cooling consumption; the demand entries
            ' keep the type they come with.
            rc.Type = ResultCategoryType.ChillerCoolingConsumption
            result.Add(rc)
        Next

        ' chiller demand
        Dim resultsChillerDemand As Collection(Of ResultContainer) = Chiller.GetDemand
        For Each rc As ResultContainer In resultsChillerDemand
            result.Add(rc)
        Next

        ' chiller pump
        result.Add(ChillerPump.GetResults)

        ' cooling group
        result.Add(CoolGroup.GetResults)

        ' cooling tower
        result.Add(CoolingTower.GetResults)

        ' cooling tower pump
        result.Add(TowerPump.GetResults)

        Return result
    End Function

    <System.ComponentModel.Browsable(False)>
    Public Overrides ReadOnly Property Size As Point
        Get
            Return New Point(500, 170)
        End Get
    End Property

    ''' <summary>
    ''' Used as the index-resolution callback during reading. It sets only the field and does not
    ''' touch the group's back-link.
    ''' </summary>
    Public Sub SetGroup(y As CoolGroup)
        GroupField = y
    End Sub

    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)

        ' The same method both reads and writes, depending on node.Type. Keeping the key order the
        ' same keeps saved files readable.
        node.Serialise(Of compWSChiller)("Chiller", ChillerField)
        node.Serialise(Of compPump)("ChillerPump", ChillerPumpField)
        node.Serialise(Of compCoolingTower)("CoolingTower", CoolingTowerField)
        node.Serialise(Of compPump)("TowerPump", TowerPumpField)
        ' The group is stored as its position in the project's CoolGroups list, so that list must
        ' already be loaded when this runs.
        node.SerialiseIndex(Of CoolGroup)("Group", TheProject.Plantroom.CoolGroups, GroupField, AddressOf SetGroup)
        node.Serialise("SystemType", SystemTypeField)

        ' The back-link is restored after reading, where the group index resolved.
        If node.Type = XmlWrapper.WRType.Read AndAlso GroupField IsNot Nothing Then
            GroupField.Circuit = Me
        End If
    End Sub

End Class
