' Builds a heating circuit of one boiler, one pump and a heat group, and keeps the group and the
' circuit linked both ways through the group's Circuit. Setting CircuitLength works out pressure
' drops for the group, the boiler and the pump. Export names and places the parts, pipes them in a
' loop from boiler to pump to group and back, and adds an on/off controller that drives the pump
' from the group's heating setpoint. RetrieveResults relinks the TPD objects by GUID, collects the
' results and rebuilds the boiler's custom profiles as percentage shares of demand.
Imports TPD
Public Class hcircOneBoiler
    Inherits BaseCircuit

    ''' <summary>
    ''' Each circuit creates its own boiler and pump; Clone replaces them.
    ''' </summary>
    Private BoilerField As compBoiler = New compBoiler
    Private PumpField As compPump = New compPump
    Private GroupField As HeatGroup = Nothing

    Private rm As Resources.ResourceManager = My.Resources.ResourceManager

    Public Sub New()
        MyBase.New()

        Init()
    End Sub

    ''' <summary>
    ''' HeatGroup is set before Init so that InitComponents can link the group back to this circuit.
    ''' The group is added to the project's HeatGroups so that Serialise can find it by index.
    ''' </summary>
    Public Sub New(heatgrp As HeatGroup)
        MyBase.New()

        Me.HeatGroup = heatgrp
        Init()

        If Not TheProject.Plantroom.HeatGroups.Contains(heatgrp) Then
            TheProject.Plantroom.HeatGroups.Add(heatgrp)
        End If
    End Sub

    Private Sub Init()
        Name = rm.GetString("LBL_NewHeatingCircuit")
        BoilerField.GroupType = GroupType.Heating
        PumpField.GroupType = GroupType.Heating

        BoilerField.Setpoint = 71

        InitComponents()
    End Sub

    ''' <summary>
    ''' Clears the list before adding, so a second call, as in Clone after Boiler and Pump are
    ''' replaced, leaves only the current boiler and pump.
    ''' </summary>
    Public Overrides Sub InitComponents()
        Components.Clear()
        Components.Add(BoilerField)
        Components.Add(PumpField)

        If HeatGroup IsNot Nothing Then
            HeatGroup.Circuit = Me
        End If
    End Sub

    Public Overrides ReadOnly Property Type As CircuitType
        Get
            Return CircuitType.H_OneBoiler
        End Get
    End Property

    ''' <summary>
    ''' Unlinks the group and removes it from the project's HeatGroups.
    ''' </summary>
    Public Overrides Sub Clear()
        If GroupField IsNot Nothing Then
            GroupField.Circuit = Nothing
            If TheProject.Plantroom.HeatGroups.Contains(GroupField) Then
                TheProject.Plantroom.HeatGroups.Remove(GroupField)
            End If
        End If
        GroupField = Nothing
    End Sub

    <ComponentModel.Browsable(False)>
    Public Overrides ReadOnly Property GroupTypes As Integer
        Get
            Return 0 + 1
        End Get
    End Property

    ''' <summary>
    ''' The setter needs HeatGroup to be set. For a length of 100: the group drop is 17+100/4=42,
    ''' the boiler drop is 25, and the pump peak is (25+42)/0.712≈94.1.
    ''' </summary>
    <ComponentModel.Browsable(False)>
    Public Overrides Property CircuitLength As Double
        Get
            Return MyBase.CircuitLength
        End Get
        Set(ByVal value As Double)
            MyBase.CircuitLength = value
            HeatGroup.DesignPressureDrop = 17 + CircuitLength / 4
            Boiler.DesignPressureDrop = 25
            Pump.PeakPressure = (Boiler.DesignPressureDrop + HeatGroup.DesignPressureDrop) / 0.712
        End Set
    End Property

    <OurCategory("LBL_Circuit")>
    <OurDisplayName("LBL_CircuitLength")>
    Public Property CircuitLengthConv As String
        Get
            Return Converter.GetStringByValue(CircuitLength, 12, 0, -1)
        End Get
        Set(value As String)
            CircuitLength = Converter.GetValueByString(value, 12, -1, 0)
        End Set
    End Property

    <OurDisplayName("LBL_Boiler")>
    <OurCategory("LBL_Components")>
    Public Property Boiler As compBoiler
        Get
            Return BoilerField
        End Get
        Set(value As compBoiler)
            BoilerField = value
        End Set
    End Property

    <OurDisplayName("LBL_Pump")>
    <OurCategory("LBL_Components")>
    Public Property Pump As compPump
        Get
            Return PumpField
        End Get
        Set(value As compPump)
            PumpField = value
        End Set
    End Property

    ''' <summary>
    ''' Each get makes the group's Circuit point back to this circuit if it points elsewhere. The
    ''' setter only stores the field.
    ''' </summary>
    <OurDisplayName("LBL_HeatingGroup")>
    <OurCategory("LBL_Components")>
    Public Property HeatGroup As HeatGroup
        Get
            If GroupField IsNot Nothing Then
                If Not (GroupField.Circuit Is Me) Then
                    GroupField.Circuit = Me
                End If
            End If
            Return GroupField
        End Get
        Set(value As HeatGroup)
            GroupField = value
        End Set
    End Property

    ''' <summary>
    ''' Part names come from the circuit name. The heat group is not exported here; its TPDObject
    ''' must already exist. Parts are placed 100 apart along X. The controller drives the pump,
    ''' senses port 1 of the group, and is added to every day type in the calendar, indexed from 1.
    ''' </summary>
    Public Overrides Sub Export(plnt As TPD.PlantRoom, offset As Point)
        HeatGroup.Name = String.Format(rm.GetString("FMT_NameHeatingCollection"), Name)
        Pump.Name = String.Format(rm.GetString("FMT_NamePump"), Name)
        Boiler.Name = String.Format(rm.GetString("FMT_NameBoiler"), Name)

        Dim tpdHG As HeatingGroup = HeatGroup.TPDObject
        Dim tpdP As Pump = Pump.Export(plnt, True)
        Dim tpdB As MultiBoiler = Boiler.Export(plnt, True)

        tpdB.SetPosition(offset.X, offset.Y)
        tpdP.SetPosition(offset.X + 100, offset.Y)
        tpdHG.SetPosition(offset.X + 200, offset.Y)

        '----------------------

        plnt.AddPipe(tpdB, 1, tpdP, 1)
        plnt.AddPipe(tpdP, 1, tpdHG, 1)
        plnt.AddPipe(tpdHG, 1, tpdB, 1)

        '*********** CONTROL ****************

        Dim Controller As PlantController = plnt.AddController() ' Controller component
        Controller.AddControlArc(tpdP)
        Dim Controller_Arc1 As PlantSensorArc = Controller.AddSensorArcToComponent(tpdHG, 1)
        Controller.SetPosition(offset.X + 180, offset.Y + 110)
        Controller.Band = 0.1
        Controller.ControlType = tpdControlType.tpdControlTypeOnOffOperation
        Controller.Gradient = 1
        Controller.Max = 1
        Controller.Min = 0
        Controller.SensorArc1 = Controller_Arc1
        Controller.SensorType = tpdSensorType.tpdSensorTypeHeatingSetpoint
        Controller.Setpoint = 0.2
        For count As Integer = 1 To plnt.GetEnergyCentre.GetCalendar.GetDayTypeCount
            Dim dt As PlantDayType = plnt.GetEnergyCentre.GetCalendar.GetDayType(count)
            Controller.AddDayType(dt)
        Next
    End Sub

    ''' <summary>
    ''' grps must contain the current HeatGroup, or the Dictionary indexer throws. InitComponents
    ''' runs after the initializer because the constructor's Init added the default boiler and pump
    ''' to Components. CircuitLength is set after the group so the setter can reach it.
    ''' </summary>
    Public Overrides Function Clone(srcs As Dictionary(Of FuelSource, FuelSource), renews As Dictionary(Of Renewable, Renewable), grps As Dictionary(Of BaseGroup, BaseGroup)) As BaseCircuit
        Dim res As New hcircOneBoiler With {
            .BRUKL_HVACMonitoring = Me.BRUKL_HVACMonitoring,
            .Name = Me.Name,
            .HeatGroup = grps(Me.HeatGroup),
            .Boiler = Boiler.Clone(Nothing, srcs, Nothing, Nothing),
            .Pump = Pump.Clone(Nothing, srcs, Nothing, Nothing)
        }
        res.InitComponents()

        res.CircuitLength = CircuitLength

        ' The cloned group gets a new BRUKL_HeatCirc object. Only the heat source type and heating
        ' type are copied into it.
        Dim bregs As BRUKL_HeatCirc = Me.HeatGroup.RegsObject
        Dim hc As New BRUKL_HeatCirc
        hc.HeatSource = New BRUKLHeatSource(bregs.HeatSource.Type)
        hc.HeatingType = New BRUKLHeatingType(bregs.HeatingType.Type)
        res.HeatGroup.RegsObject = hc

        Return res
    End Function

    ''' <summary>
    ''' Matching is by GUID, and one component can match more than one part.
    ''' </summary>
    Public Overrides Function RetrieveResults(doc As TPD.TPDDoc) As ObjectModel.Collection(Of ResultContainer)
        Dim tpdPR As TPD.PlantRoom = doc.EnergyCentre.GetPlantRoom(1)
        For i As Integer = 1 To tpdPR.GetComponentCount
            Dim comp As PlantComponent = tpdPR.GetComponent(i)
            Dim compguid As String = GetComponentGUID(comp)
            If compguid = Boiler.GUID Then
                Boiler.TPDObject = comp
            End If
            If compguid = Pump.GUID Then
                Pump.TPDObject = comp
            End If
            If compguid = HeatGroup.GUID Then
                HeatGroup.TPDObject = comp
            End If
        Next
        Dim res As New ObjectModel.Collection(Of ResultContainer)
        Dim bheatdem As ObjectModel.Collection(Of ResultContainer) = Boiler.GetResults

        Dim bprof As ObjectModel.Collection(Of ResultContainer) = Boiler.GetDemand

        For Each res1 As ResultContainer In bheatdem
            Dim resadd As New ResultContainer(res1.Obj, ResultCategoryType.BoilerHeatingConsumption, res1.FuelSource, res1.Values)
            res.Add(resadd)
        Next
        ' Demand is summed per boiler profile to rebuild CustomBoilerProfiles as percentages. For
        ' annual values of 300 and 100, the capacities become 75 and 25; if the total is 0, each
        ' becomes 0. Every entry in BoilerProfiles must appear as an Obj in the demand results, or
        ' the cpdict lookup throws. A repeated Obj makes cpdict.Add throw.
        Dim totptemp As Double = 0
        Dim cpdict As New Dictionary(Of compBoilerProfile, Double)
        '* then create the % values as a custom profile based on the existing values
        For Each resp As ResultContainer In bprof
            totptemp += resp.GetAnnualValue
            cpdict.Add(resp.Obj, resp.GetAnnualValue)
            res.Add(resp)
        Next
        Boiler.CustomBoilerProfiles.Clear()
        For Each bp As compBoilerProfile In Boiler.BoilerProfiles
            Dim ind As Double = 0
            If totptemp <> 0 Then
                ind = (cpdict(bp) / totptemp) * 100
            End If
            Dim desc As String = bp.FuelSource.Type
            ' Capacity is set on the copy returned by bp.Copy.
            Dim res1 As compBoilerProfile = bp.Copy
            res1.Capacity = ind
            Boiler.CustomBoilerProfiles.Add(res1)
        Next

        res.Add(Pump.GetResults)
        res.Add(HeatGroup.GetResults)

        Return res
    End Function

    Public Sub SetGroup(y As HeatGroup)
        Me.GroupField = y
    End Sub

    ''' <summary>
    ''' Stores the group as its index in the project's HeatGroups. SetGroup sets only the field, so
    ''' after a read the group's Circuit is pointed back here.
    ''' </summary>
    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise(Of compBoiler)("Boiler", Me.BoilerField)
        node.Serialise(Of compPump)("Pump", Me.PumpField)
        node.SerialiseIndex(Of HeatGroup)("Group", TheProject.Plantroom.HeatGroups, Me.GroupField, AddressOf SetGroup)
        If node.Type = XmlWrapper.WRType.Read AndAlso Me.GroupField IsNot Nothing Then
            Me.GroupField.Circuit = Me
        End If
    End Sub

End Class
