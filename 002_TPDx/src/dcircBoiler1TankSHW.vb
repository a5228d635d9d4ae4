' Models a plant circuit in which a boiler and its pump heat a storage tank, a group pump carries
' tank water to a DHW group, and an SHW panel loop with its own pump feeds the tank's bottom port.
' Construction runs Init, which sets defaults, creates the SHW port and fills the Components list
' through InitComponents, while Clear detaches the group and panel from the plant room again.
' Setting CircuitLength recomputes the design pressure drops and pump peak pressures. Export
' builds the matching TPD pipes, junctions and controllers, RetrieveResults later binds the
' simulated TPD components back by GUID and collects their results, and Serialise and Clone copy
' the circuit's state.
#Region "Imports"
Imports TPDx.Utility
Imports TPD
Imports Ionic.Zip
Imports System.ComponentModel
#End Region

#Region "TPDx"

    Public Class dcircBoiler1TankSHW
        Inherits BaseCircuit

#Region "Fields"
        'nb SHW Panel is not a component - it's a renewable
        Private BoilerField As New compBoiler(Me)
        Private BoilerPumpField As New compPump(Me)
        ''' <summary>
        ''' Stays Nothing when the circuit is built from a plant room alone; it is filled by the
        ''' three-argument constructor, the DHWGroup property, SetGroup or Serialise.
        ''' </summary>
        Private GroupField As DHWGroup = Nothing

        Private TankField As New compTank(Me)
        Private GroupPumpField As New compPump(Me)
        Private shwCircField As shwcircPort = Nothing ' must be instantiated by init func
#End Region

#Region "New"
        ''' <summary>
        ''' Builds a circuit with default components and no group or panel; Clone uses this and then
        ''' replaces the parts.
        ''' </summary>
        Public Sub New(ByVal pl As Plantroom)
            MyBase.New(pl)
            Init()
        End Sub

        Public Sub New(ByVal pl As Plantroom, ByVal dhwgrp As DHWGroup, ByVal shwpnl As SHWPanel)
            MyBase.New(pl)
            ' Set before Init so that InitComponents, at the end of Init, links the group back to
            ' this circuit.
            GroupField = dhwgrp
            Init()
            ' Must follow Init, because the SHW port object that the panel is wired to is only
            ' created there.
            shwpnl.Circuit = Me.SHWCircuit
            Me.SHWCircuit.SHWPanel = shwpnl
            ' The Contains checks keep the plant room lists free of duplicates when the group or
            ' panel is already registered.
            If Not Me.PlantRoom.DHWGroups.Contains(dhwgrp) Then
                PlantRoom.DHWGroups.Add(dhwgrp)
            End If
            If Not Me.PlantRoom.Renewables.Contains(shwpnl) Then
                Me.PlantRoom.Renewables.Add(shwpnl)
            End If
        End Sub

        Private Sub Init()
            If LCUKBR() Then
                Me.Name = RM.GetString("LBL_NewHWSCircuit")
            Else
                Me.Name = RM.GetString("LBL_NewDHWCircuit")
            End If
            BoilerField.GroupType = GroupType.A_GroupDHW
            BoilerPumpField.GroupType = GroupType.A_GroupDHW
            TankField.GroupType = GroupType.A_GroupDHW
            GroupPumpField.GroupType = GroupType.A_GroupDHW

            ' Tank.BottomPort is readable here because field initializers, which create TankField,
            ' run before the constructor body.
            shwCircField = New shwcircPort(Me)
            shwCircField.Port = Tank.BottomPort
            shwCircField.Port.PortNumber = 2 'bottom!
            shwCircField.Pump.Name = RM.GetString("LBL_SHWPump")

            ' Default boiler settings; Clone replaces the boiler afterwards, so these only hold
            ' for fresh circuits.
            Boiler.DesignDeltaT = 11
            Boiler.MinTemp = 60
            Boiler.Setpoint = 71

            ' Each component ends as A_GroupDHW plus 4, the same offset of 4 that GroupTypes
            ' reports for this circuit.
            BoilerField.GroupType += 4 'aug 2013
            BoilerPumpField.GroupType += 4
            TankField.GroupType += 4
            GroupPumpField.GroupType += 4

            InitComponents()
        End Sub

        Public Overrides Sub InitComponents()
            ' Clearing first lets this run again after parts are swapped, as Clone does, without
            ' leaving stale or duplicate entries.
            Me.Components.Clear()
            Components.Add(BoilerField)
            Components.Add(BoilerPumpField)
            Components.Add(TankField)
            Components.Add(GroupPumpField)
            ' The SHW pump is listed with the circuit's own components, so anything walking
            ' Components also sees it.
            Components.Add(shwCircField.Pump) 'aug 2016
            If Not Me.DHWGroup Is Nothing Then
                Me.DHWGroup.Circuit = Me
            End If
        End Sub
#End Region

#Region "Props"
        Public Overrides ReadOnly Property Type() As CircuitType
            Get
                Return CircuitType.D_BoilerTankSHW
            End Get
        End Property
#End Region

#Region "Ovrd"
        ''' <summary>
        ''' Undoes the links made by the three-argument constructor; it relies on Init having
        ''' created shwCircField.
        ''' </summary>
        Public Overrides Sub Clear()
            If Not GroupField Is Nothing Then
                GroupField.Circuit = Nothing
                If Me.PlantRoom.DHWGroups.Contains(GroupField) Then
                    Me.PlantRoom.DHWGroups.Remove(GroupField)
                End If
            End If
            GroupField = Nothing
            If Not shwCircField.SHWPanel Is Nothing Then
                shwCircField.SHWPanel.Circuit = Nothing
                If Me.PlantRoom.Renewables.Contains(shwCircField.SHWPanel) Then
                    Me.PlantRoom.Renewables.Remove(shwCircField.SHWPanel)
                End If
                ' Surfaces that still carry the removed panel are cleared so none points at a
                ' panel no longer in Renewables.
                For Each s As Surface In Me.PlantRoom.Project.Surfaces
                    If s.Renewable Is shwCircField.SHWPanel Then s.Renewable = Nothing
                Next
            End If
            shwCircField.SHWPanel = Nothing
        End Sub

        <Browsable(False)>
        Public Overrides ReadOnly Property GroupTypes() As Integer
            Get
                ' Reports the offset of 4 that Init adds to every component's GroupType.
                Return 0 + 4
            End Get
        End Property

        <Browsable(False)>
        Public Overrides Property CircuitLength() As Double
            Get
                Return MyBase.CircuitLength
            End Get
            Set(ByVal value As Double)
                ' The base value is stored first, because the formulas below read it back through
                ' CircuitLength. For a length of 100 the group drop is 17 + 100 / 4 = 42, the
                ' boiler pump peak is (25 + 25) / 0.712 ≈ 70.2 and the group pump peak is (25 +
                ' 42) / 0.712 ≈ 94.1.
                MyBase.CircuitLength = value

                'fig1.11
                DHWGroup.DesignPressureDrop = 17 + CircuitLength / 4

                Boiler.DesignPressureDrop = 25

                'section 5.10
                '0.712 is using 'tank to pump' risers.
                BoilerPump.PeakPressure = (Boiler.DesignPressureDrop + 25) / 0.712

                '19.05.15 : include DHW pressure drop in the tank
                Tank.DesignPressureDropTank = 25

                '0.712 is using 'tank to pump' risers.
                GroupPump.PeakPressure = (Tank.DesignPressureDropTank + DHWGroup.DesignPressureDrop) / 0.712
            End Set
        End Property
        <OurCategory("LBL_Circuit")>
        <OurDisplayName("LBL_CircuitLength")>
        Public Property CircuitLengthConv() As String
            Get
                ' Formats and parses the length through Converter with unit code 12; the setter
                ' goes through CircuitLength so the pressure values are recomputed.
                Return Converter.GetStringByValue(CircuitLength, 12, 0, -1)
            End Get
            Set(ByVal Value As String)
                Dim d As Double = Converter.GetValueByString(Value, 12, -1, 0)
                CircuitLength = d
            End Set
        End Property


#End Region

#Region "Components"
        ''' <summary>
        ''' The component setters only replace the field; Components keeps the old object until
        ''' InitComponents runs again, which Clone does after swapping parts.
        ''' </summary>
        <OurCategory("LBL_Components")>
        <OurDisplayName("LBL_Boiler")>
        Public Property Boiler() As compBoiler
            Get
                Return Me.BoilerField
            End Get
            Set(ByVal value As compBoiler)
                Me.BoilerField = value
            End Set
        End Property
        <OurCategory("LBL_Components")>
        <OurDisplayName("LBL_BoilerPump")>
        Public Property BoilerPump() As compPump
            Get
                Return Me.BoilerPumpField
            End Get
            Set(ByVal value As compPump)
                Me.BoilerPumpField = value
            End Set
        End Property
        <OurCategory("LBL_Components")>
        <OurDisplayName("LBL_DHWGroup")>
        Public Property DHWGroup() As DHWGroup
            Get
                Return GroupField
            End Get
            Set(ByVal value As DHWGroup)
                GroupField = value
            End Set
        End Property

        <OurCategory("LBL_Components")>
        <OurDisplayName("LBL_Tank")>
        Public Property Tank() As compTank
            Get
                Return TankField
            End Get
            Set(ByVal value As compTank)
                TankField = value
            End Set
        End Property


        <OurCategory("LBL_Components")>
        <OurDisplayName("LBL_DHWGroupPump")>
        Public Property GroupPump() As compPump
            Get
                Return GroupPumpField
            End Get
            Set(ByVal value As compPump)
                GroupPumpField = value
            End Set
        End Property

        Public Property SHWCircuit() As shwcircPort
            Get
                Return Me.shwCircField
            End Get
            Set(ByVal value As shwcircPort)
                Me.shwCircField = value
            End Set
        End Property


#End Region

#Region "Export"
        ''' <summary>
        ''' Lays out the circuit left to right from offset: boiler, boiler pump, tank, group pump,
        ''' group, with the SHW pump and panel placed below the boiler pump.
        ''' </summary>
        Public Overrides Sub Export(ByVal plnt As TPD.PlantRoom, ByVal offset As System.Drawing.Point)

            ' The group is not exported here; its TPDObject is used as it stands and must already
            ' exist.
            Dim tpdGroup As TPD.DHWGroup = DHWGroup.TPDObject

            Dim tpdBoilerPump As TPD.Pump = BoilerPump.Export(plnt, True)
            Dim tpdGroupPump As TPD.Pump = GroupPump.Export(plnt, True)
            Dim tpdTank As TPD.Tank = Tank.Export(plnt, True)
            Dim tpdBoiler As TPD.MultiBoiler = Boiler.Export(plnt, True)

            Dim PlantJunction As TPD.PlantJunction
            Dim PlantJunction2 As TPD.PlantJunction

            PlantJunction = plnt.AddJunction()
            PlantJunction2 = plnt.AddJunction()

            ' The SHW loop is exported before its pump and panel are positioned further down,
            ' where their TPDObject values are read.
            SHWCircuit.Export(plnt, offset)

            'Give everything a position on the screen
            tpdGroup.Name = FmtStr("FMT_NameDHWCollection", Name)
            tpdBoiler.SetPosition(offset.X, offset.Y + 10)

            tpdBoilerPump.SetPosition(offset.X + 100, offset.Y + 10)

            tpdTank.setposition(offset.X + 200, offset.Y)

            tpdGroupPump.setposition(offset.X + 300, offset.Y - 30)
            tpdGroup.SetPosition(offset.X + 400, offset.Y)
            PlantJunction.SetPosition(offset.X + 220, offset.Y + 120)
            PlantJunction2.SetPosition(offset.X + 360, offset.Y + 70)

            Dim tpdShwPump As TPD.Pump = SHWCircuit.Pump.TPDObject
            tpdShwPump.SetPosition(offset.X + 100, offset.Y + 90) 'move down a bit to avoid DHW pipe
            SHWCircuit.SHWPanel.TPDObject.SetPosition(offset.X + 100, offset.Y + 150)

            PlantJunction.SetDirection(TPD.tpdDirection.DN)
            PlantJunction2.SetDirection(TPD.tpdDirection.UP)

            ' The first three pipes close the primary loop boiler, pump, tank port 3, boiler; the
            ' next four run from junction 1 through tank port 1, the group pump and the group,
            ' ending at junction 2.
            plnt.AddPipe(tpdBoiler, 1, tpdBoilerPump, 1)
            plnt.AddPipe(tpdBoilerPump, 1, tpdTank, 3)
            plnt.AddPipe(tpdTank, 3, tpdBoiler, 1)
            plnt.AddPipe(PlantJunction, 1, tpdTank, 1)
            plnt.AddPipe(tpdTank, 1, tpdGroupPump, 1)
            plnt.AddPipe(tpdGroupPump, 1, tpdGroup, 1)
            ' The return pipe is kept so controller 3 can sense it.
            Dim tpdRetPipe As TPD.Pipe = plnt.AddPipe(tpdGroup, 1, PlantJunction2, 1)
            '5.JUL.2007
            Dim tpdController1 As TPD.PlantController = plnt.AddController()
            Dim tpdController2 As TPD.PlantController = plnt.AddController()
            Dim tpdController3 As TPD.PlantController = plnt.AddController()

            ' Controller 1 drives the group pump as a temperature-difference controller and chains
            ' controllers 2 and 3, which sense the group load and the return pipe.
            tpdController1.AddControlArc(tpdGroupPump)
            tpdController1.AddChainArc(tpdController2)
            tpdController1.AddChainArc(tpdController3)

            Dim asa1 As TPD.PlantSensorArc = tpdController2.AddSensorArcToComponent(tpdGroup, 1)
            Dim asar As TPD.PlantSensorArc = tpdController3.AddSensorArc(tpdRetPipe)

            tpdController1.SetPosition(offset.X + 320, offset.Y + 50)
            tpdController1.ControlType = TPD.tpdControlType.CTRL_TYPE_TEMP_DIFF '16.JUL.2007,35

            tpdController2.SetPosition(offset.X + 380, offset.Y + 110)
            tpdController2.SensorArc1 = asa1
            SetupWSCtrl(tpdController2, WSCtrlSetup.Load, 0.1, 0.1)

            tpdController3.SetPosition(offset.X + 370, offset.Y + 140)
            tpdController3.SensorArc1 = asar
            SetupWSCtrl(tpdController3, WSCtrlSetup.TempLowZero, 10, 0)
            '26.JUN.2007
            tpdController2.AddControlArc(tpdBoilerPump)

            ' Controller 4 drives the SHW pump by the temperature difference between the SHW pump
            ' outlet and the tank outlet.
            Dim tpdController4 As TPD.PlantController = plnt.AddController()

            tpdController4.AddControlArc(tpdShwPump)
            Dim tpdsensA As TPD.PlantSensorArc = tpdController4.AddSensorArc(tpdShwPump.GetOutputPipe(1, 1))
            Dim tpdsensB As TPD.PlantSensorArc = tpdController4.AddSensorArc(tpdTank.GetOutputPipe(1, 1))
            tpdController4.SetPosition(offset.X + 300, offset.Y + 150)
            tpdController4.SensorArc1 = tpdsensA
            tpdController4.SensorArc2 = tpdsensB
            SetupWSCtrl(tpdController4, WSCtrlSetup.TempDifference, 1, 1)
            'add any day types
            Dim pdt As TPD.PlantDayType
            ' Day types are counted from 1; with no day types in the calendar none are added to
            ' the four controllers.
            For i As Integer = 1 To plnt.GetEnergyCentre().GetCalendar().GetDayTypeCount
                pdt = plnt.GetEnergyCentre().GetCalendar().GetDayType(i)
                tpdController1.AddDayType(pdt)
                tpdController2.AddDayType(pdt)
                tpdController3.AddDayType(pdt)
                tpdController4.AddDayType(pdt)
            Next

        End Sub
#End Region

#Region "Clone"
        ''' <summary>
        ''' Builds a fresh circuit in pl and replaces its default parts with clones that point at
        ''' the new circuit.
        ''' </summary>
        Public Overrides Function Clone(pl As Plantroom, srcs As Generic.Dictionary(Of FuelSource, FuelSource), renews As System.Collections.Generic.Dictionary(Of Renewable, Renewable), grps As System.Collections.Generic.Dictionary(Of BaseGroup, BaseGroup)) As BaseCircuit
            Dim ret As New dcircBoiler1TankSHW(pl)
            With ret
                .BRUKL_HVACMonitoring = Me.BRUKL_HVACMonitoring

                .Name = Me.Name
                ' The source group must be a key in grps; a missing key makes the dictionary
                ' lookup throw.
                .DHWGroup = grps(Me.DHWGroup)
                .Boiler = Me.Boiler.Clone(ret, srcs, Nothing)
                .BoilerPump = Me.BoilerPump.Clone(ret, srcs, Nothing)
                .Tank = Me.Tank.Clone(ret, srcs, Nothing)
                .GroupPump = Me.GroupPump.Clone(ret, srcs, Nothing)
                .SHWCircuit = DirectCast(Me.SHWCircuit.Clone(ret, srcs, renews, grps), shwcircPort)
                ' Rebuilds Components so it holds the cloned parts instead of the defaults that
                ' the constructor added.
                .InitComponents()
                ' Set after the parts are in place, so the setter writes its pressure values into
                ' the cloned boiler, pumps, tank and mapped group.
                .CircuitLength = Me.CircuitLength

                ' The clone's group gets a new regs object that carries over only the DHW type, so
                ' it does not share the source's object; the source must hold a BRUKL_DHWCirc or
                ' DirectCast throws.
                Dim r1 As BRUKL_DHWCirc = DirectCast(Me.DHWGroup.RegsObject, BRUKL_DHWCirc)
                Dim r2 As New BRUKL_DHWCirc
                r2.DHWType = New BRUKLDHWType(r1.DHWType.Type)
                .DHWGroup.RegsObject = r2

                .SHWCircuit.Port.Parent = .Tank 'makes life easier
            End With
            Return ret
        End Function
#End Region

#Region "Results"
        ''' <summary>
        ''' Only the first plant room of the document is searched.
        ''' </summary>
        Public Overrides Function RetrieveResults(ByVal doc As TPD.TPDDoc) As System.Collections.ObjectModel.Collection(Of ResultContainer)
            Dim pl As TPD.PlantRoom = doc.EnergyCentre.GetPlantRoom(1)
            For i As Integer = 1 To pl.GetComponentCount ' get components with results
                Dim c As TPD.PlantComponent = pl.GetComponent(i)
                ' Each TPD component is matched by GUID to one of this circuit's parts and bound
                ' as its TPDObject, so the GetResults calls below read simulated values.
                Dim guid As String = GetComponentGUID(c)
                If guid = Boiler.GUID Then Boiler.TPDObject = c
                If guid = BoilerPump.GUID Then BoilerPump.TPDObject = c
                If guid = Tank.GUID Then Tank.TPDObject = c
                If guid = GroupPump.GUID Then GroupPump.TPDObject = c
                If guid = Me.DHWGroup.GUID Then Me.DHWGroup.TPDObject = c
                If guid = Me.shwCircField.Pump.GUID Then Me.shwCircField.Pump.TPDObject = c
            Next
            'Create the collection that the results will be stored in
            Dim col As New ObjectModel.Collection(Of ResultContainer)

            ' update 22.mar.2015: need to calculate load based on annual boiler load.
            'Call the methods of the component that will fill out the ResultContainers
            Dim boilerresults As ObjectModel.Collection(Of ResultContainer) = Boiler.GetResults
            Dim boilerdemand As ObjectModel.Collection(Of ResultContainer) = Boiler.GetDemand

            ' calculate boiler load
            For Each rc As ResultContainer In boilerresults
                Dim g As ResultContainer
                g = New ResultContainer(rc.Obj, ResultCategoryType.BoilerDHWConsumption, rc.FuelSource, rc.Values)
                col.Add(g)
            Next

            Dim totalload As Double = 0
            Dim dic As New Generic.Dictionary(Of compBoilerProfile, Double)
            ' Each demand container is keyed by its profile, so no two of them may share a
            ' profile, or Add throws.
            For Each x As ResultContainer In boilerdemand
                totalload += x.GetAnnualValue
                dic.Add(x.Obj, x.GetAnnualValue)
            Next

            ' update/cheat the custom profile values so we can use what we already have in the report
            Boiler.CustomBoilerProfiles.Clear()
            For Each cbp As compBoilerProfile In Boiler.BoilerProfiles
                Dim fraction As Double = 0
                ' total can be 0 if boiler is off all year!
                If totalload <> 0R Then
                    ' With annual demands of 300 and 100 the total is 400, giving 75 and 25; every
                    ' boiler profile must have a demand entry, or the lookup throws.
                    fraction = dic.Item(cbp) / totalload * 100
                End If
                ' A copy is changed, so the original profiles keep their capacities.
                Dim newbp As compBoilerProfile = cbp.Copy
                newbp.Capacity = fraction
                Boiler.CustomBoilerProfiles.Add(newbp)
            Next

            col.Add(BoilerPump.GetResults())
            col.Add(GroupPump.GetResults())
            col.Add(Me.DHWGroup.GetResults)
            col.Add(shwCircField.Pump.GetResults)

            Return col
        End Function
#End Region

#Region "Serialise"

        ''' <summary>
        ''' Callback for SerialiseIndex; it only assigns the group and does not link the group's
        ''' Circuit back, which Serialise does on read.
        ''' </summary>
        Public Sub SetGroup(ByVal y As DHWGroup)
            GroupField = y
        End Sub

        ''' <summary>
        ''' 24.09.2015
        ''' fix issue when importing a TPDx file with only one group. The group will not self connect when the tpd is assigned.
        ''' Notes:
        ''' - the TPD doesn't look right; the boiler SHW is connected to the tank, but there is no loadsetter - causes a crash.
        ''' </summary>
        ''' <param name="node"></param>
        ''' <remarks></remarks>
        Public Overrides Sub Serialise(ByVal node As XmlWrapper)
            ' Base state is handled first, then each part under its own element name; read and
            ' write share this one routine.
            MyBase.Serialise(node)
            node.Serialise(Of compBoiler)("Boiler", BoilerField, Me)
            node.Serialise(Of compPump)("BoilerPump", BoilerPumpField, Me)
            node.Serialise(Of compTank)("Tank", TankField, Me)
            node.Serialise(Of compPump)("GroupPump", GroupPumpField, Me)
            ' The group is stored as its index in the plant room's DHW group list, so that list
            ' must be read before this circuit for the index to resolve.
            node.SerialiseIndex("Group", Me.PlantRoom.DHWGroups, GroupField, AddressOf SetGroup)
            node.Serialise(Of shwcircPort)("shwCirc", shwCircField, Me)
            ' NEW 23.09.2015 : self connect!
            If node.Type = XmlWrapper.xType.Read AndAlso GroupField IsNot Nothing Then
                ' On read, SetGroup has already resolved the group index. A file that yields no
                ' group leaves the circuit without one.
                GroupField.Circuit = Me
            End If
        End Sub
#End Region

    End Class

#End Region
