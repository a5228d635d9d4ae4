' Models a combined heating and hot-water plant circuit: a CHP unit and a backup boiler serve a
' heating group, and a DHW loop with its own boiler draws heat through an exchanger whose left
' port is also the heating side's port. Init builds both sub-circuits, links them and fills
' Components. Export names, places and orients their TPD objects and adds five controllers tied to
' every calendar day type. After simulation, RetrieveResults rebinds each part to its TPD object
' by GUID, splits hourly CHP output between the loops by exchanger temperature drops, and rewrites
' the custom boiler profiles as percentage shares.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Public Class hdcircBoilerCHP
    Inherits BaseCircuit
    ''' <summary>
    ''' Heating side, owned by this circuit: Init sets its Parent to Me, and the HeatingCircuit
    ''' setter or Clone may replace it.
    ''' </summary>
    Private hcircField As hcircBoilerCHPPort = Nothing
    Private dcircField As dcircBoilerExch = Nothing
    ''' <summary>
    ''' Supplies the localised labels and name format strings used by Init, Export and
    ''' RetrieveResults.
    ''' </summary>
    Private rm As Resources.ResourceManager = My.Resources.ResourceManager
    ''' <summary>
    ''' Builds default sub-circuits with no groups attached; Clone uses this constructor and then
    ''' swaps in cloned sub-circuits.
    ''' </summary>
    Public Sub New()
        Init()
    End Sub
    Public Sub New(heatgrp As HeatGroup, dhwgrp As DHWGroup)
        Init()
        HeatingCircuit.HeatGroup = heatgrp
        DHWCircuit.DHWGroup = dhwgrp
        heatgrp.Circuit = HeatingCircuit
        dhwgrp.Circuit = DHWCircuit
        If Not tpdxGlobals.TheProject.Plantroom.HeatGroups.Contains(heatgrp) Then tpdxGlobals.TheProject.Plantroom.HeatGroups.Add(heatgrp)
        If Not tpdxGlobals.TheProject.Plantroom.DHWGroups.Contains(dhwgrp) Then tpdxGlobals.TheProject.Plantroom.DHWGroups.Add(dhwgrp)
    End Sub
    ''' <summary>
    ''' Order matters: both sub-circuits must exist before the heating port can be taken from the
    ''' DHW exchanger, and InitComponents runs last because it reads the components created here.
    ''' </summary>
    Private Sub Init()
        Name = rm.GetString("LBL_NewHeatingAndDHWCircuit")
        dcircField = New dcircBoilerExch
        hcircField = New hcircBoilerCHPPort
        dcircField.Parent = Me
        hcircField.Parent = Me
        ' The heating side's port is the DHW exchanger's left port, so the heating loop feeds that
        ' exchanger; Clone restores this link on the copy through Port.Parent.
        hcircField.Port = dcircField.Exchanger.LeftPort
        hcircField.Port.PortNumber = 1
        hcircField.Priority = tpdxEnums.PriorityType.DHW
        hcircField.BoilerPump.Name = rm.GetString("LBL_HeatSideBoilerPump")
        hcircField.CHPPump.Name = rm.GetString("LBL_HeatSideCHPPump")
        dcircField.Pump.Name = rm.GetString("LBL_DHWSidePump")
        ' The CHP serves all three categories; the flags are added one at a time, once each,
        ' giving the same sum that GroupTypes returns.
        hcircField.CHP.GroupType = tpdxEnums.GroupType.Heating
        hcircField.CHP.GroupType += tpdxEnums.GroupType.DHW
        hcircField.CHP.GroupType += tpdxEnums.GroupType.Electrical
        ' The CHP is sized on the DHW demand, with a fraction of 1 meaning the whole of it.
        hcircField.CHP.SizeMethod = tpdxEnums.CHPSizeMethod.DHW
        hcircField.CHP.SizeFraction = 1
        hcircField.Boiler.GroupType = tpdxEnums.GroupType.Heating
        hcircField.Boiler.GroupType += tpdxEnums.GroupType.Electrical
        ' Matches the heating exchanger setpoint of 71 set below.
        hcircField.Boiler.Setpoint = 71
        dcircField.Boiler.GroupType = tpdxEnums.GroupType.Heating
        dcircField.Boiler.GroupType += tpdxEnums.GroupType.DHW
        ' Matches the DHW exchanger setpoint of 60 set below.
        dcircField.Boiler.MinTemp = 60
        ' The heating exchanger bypasses and controls on its left side; the DHW exchanger below
        ' uses its right side.
        hcircField.HeatExchanger.Bypass = tpdxEnums.HeatExchangerBypassType.Left
        hcircField.HeatExchanger.Setpoint = 71
        hcircField.HeatExchanger.SetpointPosition = tpdxEnums.HeatExchangerBypassType.Left
        dcircField.Exchanger.Bypass = tpdxEnums.HeatExchangerBypassType.Right
        dcircField.Exchanger.Setpoint = 60
        dcircField.Exchanger.SetpointPosition = tpdxEnums.HeatExchangerBypassType.Right
        InitComponents()
    End Sub
    ''' <summary>
    ''' Clears the list first, so that repeated calls from Init and Clone add no duplicates. The
    ''' list holds six entries, while the exchangers and groups stay out of it. Each group is then
    ''' pointed back at the current sub-circuit, which matters after a setter or Clone has replaced
    ''' one.
    ''' </summary>
    Public Overrides Sub InitComponents()
        Me.Components.Clear()
        Components.Add(hcircField.CHP)
        Components.Add(hcircField.Boiler)
        Components.Add(hcircField.CHPPump)
        Components.Add(hcircField.BoilerPump)
        Components.Add(dcircField.Pump)
        Components.Add(dcircField.Boiler)
        If Not hcircField.HeatGroup Is Nothing AndAlso Not hcircField.HeatGroup Is Nothing Then hcircField.HeatGroup.Circuit = hcircField
        If Not dcircField.DHWGroup Is Nothing AndAlso Not dcircField.DHWGroup Is Nothing Then dcircField.DHWGroup.Circuit = dcircField
    End Sub
    Public Overrides ReadOnly Property Type As tpdxEnums.CircuitType
        Get
            Return tpdxEnums.CircuitType.HD_BoilerCHP
        End Get
    End Property
    ''' <summary>
    ''' Each attached group loses its circuit link and is removed from its plantroom list. The group
    ''' references are cleared either way, so with no groups attached only the two assignments to
    ''' Nothing run.
    ''' </summary>
    Public Overrides Sub Clear()
        If Not dcircField.DHWGroup Is Nothing Then
            dcircField.DHWGroup.Circuit = Nothing
            If tpdxGlobals.TheProject.Plantroom.DHWGroups.Contains(dcircField.DHWGroup) Then
                tpdxGlobals.TheProject.Plantroom.DHWGroups.Remove(dcircField.DHWGroup)
            End If
        End If
        dcircField.DHWGroup = Nothing
        If Not hcircField.HeatGroup Is Nothing Then
            hcircField.HeatGroup.Circuit = Nothing
            If tpdxGlobals.TheProject.Plantroom.HeatGroups.Contains(hcircField.HeatGroup) Then
                tpdxGlobals.TheProject.Plantroom.HeatGroups.Remove(hcircField.HeatGroup)
            End If
        End If
        hcircField.HeatGroup = Nothing
    End Sub
    ''' <summary>
    ''' Hidden from property grids; the value is the same sum of three categories as the CHP's
    ''' GroupType.
    ''' </summary>
    <Browsable(False)>
    Public Overrides ReadOnly Property GroupTypes As Integer
        Get
            Return (tpdxEnums.GroupType.Heating + tpdxEnums.GroupType.DHW + tpdxEnums.GroupType.Electrical)
        End Get
    End Property
    ''' <summary>
    ''' The setter only swaps the reference, without setting Parent or rebuilding Components; Clone
    ''' does both itself after assigning.
    ''' </summary>
    Public Property HeatingCircuit As hcircBoilerCHPPort
        Get
            Return hcircField
        End Get
        Set(value As hcircBoilerCHPPort)
            hcircField = value
        End Set
    End Property
    Public Property DHWCircuit As dcircBoilerExch
        Get
            Return dcircField
        End Get
        Set(value As dcircBoilerExch)
            dcircField = value
        End Set
    End Property
    ''' <summary>
    ''' Both groups must be set, because every block below dereferences HeatGroup and DHWGroup.
    ''' Names are formatted from the circuit Name before the sub-circuit exports run. The
    ''' positioning, direction and controller steps then work on each component's TPDObject.
    ''' </summary>
    Public Overrides Sub Export(plnt As TPD.PlantRoom, offset As System.Drawing.Point)
        'set up names
        HeatingCircuit.CHP.Name = String.Format(rm.GetString("FMT_NameCHP"), Name)
        HeatingCircuit.CHPPump.Name = String.Format(rm.GetString("FMT_NameCHPPump"), Name)
        HeatingCircuit.HeatExchanger.Name = String.Format(rm.GetString("FMT_NameHeatingCircuitExchanger"), Name)
        HeatingCircuit.Boiler.Name = String.Format(rm.GetString("FMT_NameBackupHeatingBoiler"), Name)
        HeatingCircuit.BoilerPump.Name = String.Format(rm.GetString("FMT_NameHeatingPump"), Name)
        HeatingCircuit.HeatGroup.Name = String.Format(rm.GetString("FMT_NameHeatingCollection"), Name)
        DHWCircuit.Exchanger.Name = String.Format(rm.GetString("FMT_NameDHWCircuitExchanger"), Name)
        DHWCircuit.Pump.Name = String.Format(rm.GetString("FMT_NameDHWPump"), Name)
        DHWCircuit.Boiler.Name = String.Format(rm.GetString("FMT_NameBackupDHWBoiler"), Name)
        DHWCircuit.DHWGroup.Name = String.Format(rm.GetString("FMT_NameDHWCollection"), Name)

        DHWCircuit.Export(plnt, offset)
        HeatingCircuit.Export(plnt, offset)

        'set varying positions here
        HeatingCircuit.CHP.TPDObject.SetPosition(offset.X + 0, offset.Y + 210)
        HeatingCircuit.CHPPump.TPDObject.SetPosition(offset.X + 100, offset.Y + 200)
        HeatingCircuit.HeatExchanger.TPDObject.SetPosition(offset.X + 200, offset.Y + 160)
        HeatingCircuit.Boiler.TPDObject.SetPosition(offset.X + 160, offset.Y + 20)
        HeatingCircuit.BoilerPump.TPDObject.SetPosition(offset.X + 250, offset.Y + 10)
        HeatingCircuit.HeatGroup.TPDObject.SetPosition(offset.X + 360, offset.Y + 0)

        DHWCircuit.Exchanger.TPDObject.SetPosition(offset.X + 200, offset.Y + 290)
        DHWCircuit.Pump.TPDObject.SetPosition(offset.X + 100, offset.Y + 330)
        DHWCircuit.Boiler.TPDObject.SetPosition(offset.X + 200, offset.Y + 460)
        DHWCircuit.DHWGroup.TPDObject.SetPosition(offset.X + 70, offset.Y + 460)

        ' pipe work code here
        HeatingCircuit.CHP.TPDObject.SetDirection(TPD.tpdDirection.tpdDirDown)
        HeatingCircuit.CHPPump.TPDObject.SetDirection(TPD.tpdDirection.tpdDirDown)
        HeatingCircuit.HeatExchanger.TPDObject.SetDirection(TPD.tpdDirection.tpdDirLeft)
        HeatingCircuit.Boiler.TPDObject.SetDirection(TPD.tpdDirection.tpdDirDown)
        HeatingCircuit.BoilerPump.TPDObject.SetDirection(TPD.tpdDirection.tpdDirDown)
        HeatingCircuit.HeatGroup.TPDObject.SetDirection(TPD.tpdDirection.tpdDirDown)

        DHWCircuit.Exchanger.TPDObject.SetDirection(TPD.tpdDirection.tpdDirLeft)
        DHWCircuit.Pump.TPDObject.SetDirection(TPD.tpdDirection.tpdDirDown)
        DHWCircuit.Boiler.TPDObject.SetDirection(TPD.tpdDirection.tpdDirUp)
        DHWCircuit.DHWGroup.TPDObject.SetDirection(TPD.tpdDirection.tpdDirLeft)

        ' set setpoints
        CType(HeatingCircuit.CHP.TPDObject, TPD.CHP).Setpoint.Value = 200
        CType(DHWCircuit.Boiler.TPDObject, TPD.MultiBoiler).DesignDeltaT = 0

        ' now set up the controllers
        Dim dpmp As TPD.Pump = DHWCircuit.Pump.TPDObject
        Dim dhwgrp As TPD.DHWGroup = DHWCircuit.DHWGroup.TPDObject
        Dim dhwhex As TPD.HeatExchanger = DHWCircuit.Exchanger.TPDObject
        Dim hpmp As TPD.Pump = HeatingCircuit.BoilerPump.TPDObject
        Dim hgrp As TPD.HeatingGroup = HeatingCircuit.HeatGroup.TPDObject
        Dim chppmp As TPD.Pump = HeatingCircuit.CHPPump.TPDObject
        Dim hboil As TPD.MultiBoiler = HeatingCircuit.Boiler.TPDObject
        Dim ex As TPD.HeatExchanger = HeatingCircuit.HeatExchanger.TPDObject
        ' Both exchangers get a second setpoint of 189, placed at the DHW exchanger's left port 2
        ' and the heating exchanger's output port 1.
        dhwhex.SetpointPosition = TPD.tpdExchangerPosition.tpdLeftPort2
        dhwhex.Setpoint2.Value = 189
        ex.SetpointPosition = TPD.tpdExchangerPosition.tpdOutputPort1
        ex.Setpoint2.Value = 189

        ' Links built below: chpfraccontroller controls the CHP pump and chains to hfraccontroller
        ' and chpcontroller. chpcontroller controls the heating boiler pump and senses the heating
        ' group. hcontroller0 controls the DHW pump and chains to hfraccontroller and
        ' dcontroller0. hfraccontroller senses the DHW group, and dcontroller0 senses the DHW
        ' group's first output pipe.
        Dim chpfraccontroller As TPD.PlantController = plnt.AddController
        Dim chpcontroller As TPD.PlantController = plnt.AddController
        Dim hfraccontroller As TPD.PlantController = plnt.AddController
        Dim hcontroller0 As TPD.PlantController = plnt.AddController
        Dim dcontroller0 As TPD.PlantController = plnt.AddController

        chpcontroller.AddControlArc(hpmp)
        hcontroller0.AddChainArc(hfraccontroller)

        chpfraccontroller.AddControlArc(chppmp)
        chpfraccontroller.AddChainArc(hfraccontroller)
        chpfraccontroller.AddChainArc(chpcontroller)

        hcontroller0.AddControlArc(dpmp)
        hcontroller0.AddChainArc(dcontroller0)

        Dim dhwsens As TPD.PlantSensorArc = hfraccontroller.AddSensorArcToComponent(dhwgrp, 1)
        Dim heatsens As TPD.PlantSensorArc = chpcontroller.AddSensorArcToComponent(hgrp, 1)
        Dim dayonoffsens As TPD.PlantSensorArc = dcontroller0.AddSensorArc(dhwgrp.GetOutputPipe(1, 1))

        chpfraccontroller.SetPosition(offset.X + 150, offset.Y + 250)
        hfraccontroller.SetPosition(offset.X + 160, offset.Y + 420)
        chpcontroller.SetPosition(offset.X + 300, offset.Y + 60)
        hcontroller0.SetPosition(offset.X + 130, offset.Y + 380)
        dcontroller0.SetPosition(offset.X + 100, offset.Y + 420)

        ' The two controllers that chain to others get on/off types; the other three are set to
        ' modulate below.
        chpfraccontroller.ControlType = TPD.tpdControlType.tpdOneOnOffPlus
        hcontroller0.ControlType = TPD.tpdControlType.tpdDualOnOff

        ' Modulates between 0 and 1 around a setpoint of 0.2 with a band of 0.1, sensing
        ' temperature at the DHW group.
        hfraccontroller.Band = 0.1
        hfraccontroller.ControlType = TPD.tpdControlType.tpdModulating
        hfraccontroller.Gradient = 1
        hfraccontroller.Max = 1
        hfraccontroller.Min = 0
        hfraccontroller.SensorArc1 = dhwsens
        hfraccontroller.SensorType = TPD.tpdSensorType.tpdSensorTemp
        hfraccontroller.Setpoint = 0.2

        ' Same modulating settings as hfraccontroller, but sensing temperature at the heating
        ' group.
        chpcontroller.Band = 0.1
        chpcontroller.ControlType = TPD.tpdControlType.tpdModulating
        chpcontroller.Gradient = 1
        chpcontroller.Max = 1
        chpcontroller.Min = 0
        chpcontroller.SensorArc1 = heatsens
        chpcontroller.SensorType = TPD.tpdSensorType.tpdSensorTemp
        chpcontroller.Setpoint = 0.2

        ' Senses flow rather than temperature, with a zero band around a setpoint of 10.
        dcontroller0.Band = 0
        dcontroller0.ControlType = TPD.tpdControlType.tpdModulating
        dcontroller0.Gradient = 1
        dcontroller0.Max = 1
        dcontroller0.Min = 0
        dcontroller0.SensorArc1 = dayonoffsens
        dcontroller0.SensorType = TPD.tpdSensorType.tpdSensorFlow
        dcontroller0.Setpoint = 10.0


        ' Day types are 1-based; every controller gets each one, and with no day types the loop
        ' adds none.
        Dim dt As TPD.PlantDayType
        For ix As Integer = 1 To plnt.GetEnergyCentre.GetCalendar.GetDayTypeCount
            dt = plnt.GetEnergyCentre.GetCalendar.GetDayType(ix)
            chpfraccontroller.AddDayType(dt)
            chpcontroller.AddDayType(dt)
            hfraccontroller.AddDayType(dt)
            hcontroller0.AddDayType(dt)
            dcontroller0.AddDayType(dt)
        Next
    End Sub
    ''' <summary>
    ''' The new instance starts with default sub-circuits, which are replaced by clones that map
    ''' fuel sources, renewables and groups through the dictionaries. The shared port is re-parented
    ''' to the cloned DHW exchanger so the copy does not point into the source circuit.
    ''' InitComponents then rebuilds Components and relinks the groups.
    ''' </summary>
    Public Overrides Function Clone(srcs As Dictionary(Of FuelSource, FuelSource), renews As Dictionary(Of Renewable, Renewable), grps As Dictionary(Of BaseGroup, BaseGroup)) As BaseCircuit
        Dim result As New hdcircBoilerCHP
        result.BRUKL_HVACMonitoring = BRUKL_HVACMonitoring
        result.Name = Name
        result.HeatingCircuit = HeatingCircuit.Clone(srcs, renews, grps)
        result.DHWCircuit = DHWCircuit.Clone(srcs, renews, grps)
        result.HeatingCircuit.Port.Parent = result.DHWCircuit.Exchanger
        result.HeatingCircuit.Parent = result
        result.DHWCircuit.Parent = result
        result.InitComponents()
        result.CircuitLength = CircuitLength
        Return result
    End Function

    ''' <summary>
    ''' Only plantroom 1 is read. Each component, counted from 1, is checked against all ten GUIDs
    ''' so that every part gets its simulated object; both groups must be set.
    ''' </summary>
    Public Overrides Function RetrieveResults(doc As TPD.TPDDoc) As Collections.ObjectModel.Collection(Of ResultContainer)
        Dim plantroom As TPD.PlantRoom = doc.EnergyCentre.GetPlantRoom(1)

        ' loop thru all plantroom elements to set pointers
        For ix As Integer = 1 To plantroom.GetComponentCount
            Dim pltcomp As TPD.PlantComponent = plantroom.GetComponent(ix)
            Dim compg As String = GetComponentGUID(pltcomp)
            If compg = hcircField.Boiler.GUID Then hcircField.Boiler.TPDObject = pltcomp
            If compg = hcircField.BoilerPump.GUID Then hcircField.BoilerPump.TPDObject = pltcomp
            If compg = hcircField.CHP.GUID Then hcircField.CHP.TPDObject = pltcomp
            If compg = hcircField.CHPPump.GUID Then hcircField.CHPPump.TPDObject = pltcomp
            If compg = dcircField.Pump.GUID Then dcircField.Pump.TPDObject = pltcomp
            If compg = dcircField.Boiler.GUID Then dcircField.Boiler.TPDObject = pltcomp
            If compg = hcircField.HeatGroup.GUID Then hcircField.HeatGroup.TPDObject = pltcomp
            If compg = dcircField.DHWGroup.GUID Then dcircField.DHWGroup.TPDObject = pltcomp
            If compg = hcircField.HeatExchanger.GUID Then hcircField.HeatExchanger.TPDObject = pltcomp
            If compg = dcircField.Exchanger.GUID Then dcircField.Exchanger.TPDObject = pltcomp
        Next
        Dim chp As TPD.CHP = hcircField.CHP.TPDObject
        Dim hex As TPD.HeatExchanger = hcircField.HeatExchanger.TPDObject
        Dim dhwhex As TPD.HeatExchanger = dcircField.Exchanger.TPDObject
        ' Hourly temperature arrays; the loop below reads them at ix + 1, treating them as 1-based
        ' with 8760 hours.
        Dim chpflowin As Array = chp.GetInputPipe(1, 1).GetTempHourly
        Dim chpflowout As Array = chp.GetOutputPipe(1, 1).GetTempHourly
        Dim hbuflowin As Array = hex.GetInputPipe(2, 1).GetTempHourly
        Dim hbuflowout As Array = hex.GetOutputPipe(2, 1).GetTempHourly
        Dim dbuflowin As Array = dhwhex.GetInputPipe(1, 1).GetTempHourly
        Dim dbuflowout As Array = dhwhex.GetOutputPipe(1, 1).GetTempHourly


        Dim hse As ResultContainer = hcircField.HeatGroup.GetResults()
        Dim dwhse As ResultContainer = dcircField.DHWGroup.GetResults()

        Dim hbue As Collection(Of ResultContainer) = HeatingCircuit.Boiler.GetDemand
        Dim dhwbue As Collection(Of ResultContainer) = DHWCircuit.Boiler.GetDemand
        Dim chpc As ResultContainer = HeatingCircuit.CHP.GetDemand
        Dim chped As Collection(Of ResultContainer) = HeatingCircuit.CHP.GetResults
        Dim chpe As ResultContainer = chped(0)
        'assume these conntainers contain only one profile
        Dim heatdeff As Single = HeatingCircuit.HeatGroup.DistributionEfficiency / 100
        Dim dhwdeff As Single = DHWCircuit.DHWGroup.DistributionEfficiency / 100
        'apportion the overall chp gas consumption between the two components according to design flows to the two hex circuits
        'first set up containers
        Dim chpheat(8759) As Single
        Dim chpdhw(8759) As Single
        Dim fcheat(8759) As Single
        Dim fcdhw(8759) As Single
        'now extract results
        For ix As Integer = 0 To 8759

            ' df is the CHP's temperature rise; dhds and dhwdhds are the drops across the heating
            ' and DHW exchanger sides. For example, CHP 60 to 80 gives df 20, a heating drop of 5
            ' gives hf 0.25 and a DHW drop of 15 gives dhwf 0.75; an hourly value of 100 then puts
            ' 25 in chpdhw and 75 in chpheat.
            Dim df As Double = chpflowout(ix + 1) - chpflowin(ix + 1)
            Dim dhds As Double = hbuflowin(ix + 1) - hbuflowout(ix + 1)
            Dim dhwdhds As Double = dbuflowin(ix + 1) - dbuflowout(ix + 1)
            'if chp is not operating, leave the container elements as zero
            If df > 0 Then
                Dim hf As Double = dhds / df
                Dim dhwf As Double = dhwdhds / df
                chpdhw(ix) = chpe.Values(ix) * hf
                chpheat(ix) = chpe.Values(ix) * dhwf
                fcdhw(ix) = chpc.Values(ix) * hf
                fcheat(ix) = chpc.Values(ix) * dhwf
            Else
                chpdhw(ix) = 0
                chpheat(ix) = 0
            End If
        Next

        ' Three containers come from the arrays above: chpheat under CHPDHWConsumption, chpdhw
        ' under CHPHeatingConsumption, and fcdhw under HeatingDemand with no fuel source.
        Dim result As New Collection(Of ResultContainer)
        ' post chp fuel consumption  to the res container
        Dim h As New ResultContainer(HeatingCircuit.CHP, ResultCategoryType.CHPDHWConsumption, HeatingCircuit.CHP.FuelSource, chpheat)
        Dim d As New ResultContainer(HeatingCircuit.CHP, ResultCategoryType.CHPHeatingConsumption, HeatingCircuit.CHP.FuelSource, chpdhw)
        Dim e2 As New ResultContainer(HeatingCircuit.CHP, ResultCategoryType.HeatingDemand, Nothing, fcdhw)
        result.Add(h)
        result.Add(d)
        result.Add(e2)

        ' The boiler's own result containers are retagged by category before being added.
        Dim r As Collection(Of ResultContainer) = hcircField.Boiler.GetResults()
        For Each res As ResultContainer In r
            res.Type = ResultCategoryType.BoilerHeatingConsumption
            result.Add(res)
        Next

        Dim dhwres As Collection(Of ResultContainer) = dcircField.Boiler.GetResults()
        For Each res As ResultContainer In dhwres
            res.Type = ResultCategoryType.BoilerDHWConsumption
            result.Add(res)
        Next


        ' need to apportion the boiler demand to the two demands - non chp element according to the overall fracs of demand
        Dim dhwbdem As Double = 0
        Dim hbdem As Double = 0
        For ix As Integer = 0 To 8759
            dhwbdem += fcheat(ix)
            hbdem += fcdhw(ix)
        Next
        Dim dhwsplittotal As Double = 0
        ' Keyed by profile object; two containers with the same Obj would make Add throw. Of the
        ' two boilers, only the heating boiler's demand containers also go into result.
        Dim dhwbused As New Dictionary(Of compBoilerProfile, Double)
        For Each res As ResultContainer In dhwbue
            dhwsplittotal += res.GetAnnualValue
            dhwbused.Add(res.Obj, res.GetAnnualValue)
        Next
        Dim hsplittotal As Double = 0
        Dim hbused As New Dictionary(Of compBoilerProfile, Double)
        For Each res As ResultContainer In hbue
            hsplittotal += res.GetAnnualValue
            hbused.Add(res.Obj, res.GetAnnualValue)
            result.Add(res)
        Next
        Dim totaldhwbdem As Double = dhwbdem + dhwsplittotal
        Dim totalhbdem As Double = hbdem + hsplittotal

        Dim dhwbtoheatingboiler As Double = 0
        Dim hbtoheatingboiler As Double = 0
        If totaldhwbdem <> 0 Then dhwbtoheatingboiler = (dhwbdem / totaldhwbdem) * 100
        If totalhbdem <> 0 Then hbtoheatingboiler = (hbdem / totalhbdem) * 100

        ' DHW boilers
        dcircField.Boiler.CustomBoilerProfiles.Clear()
        Dim chpdhwbprof As compBoilerProfile = New compBoilerProfile(dcircField.Boiler)
        chpdhwbprof.Capacity = dhwbtoheatingboiler
        chpdhwbprof.FuelSource = HeatingCircuit.CHP.FuelSource
        chpdhwbprof.IsHeatPump = False
        chpdhwbprof.Name = rm.GetString("LBL_CHPOriginatedBoiler")
        dcircField.Boiler.CustomBoilerProfiles.Add(chpdhwbprof)

        ' Heating boiler
        hcircField.Boiler.CustomBoilerProfiles.Clear()
        Dim chphbprof As compBoilerProfile = New compBoilerProfile(hcircField.Boiler)
        chphbprof.Capacity = hbtoheatingboiler
        chphbprof.FuelSource = HeatingCircuit.CHP.FuelSource
        chphbprof.IsHeatPump = False
        chphbprof.Name = rm.GetString("LBL_CHPOriginatedBoiler")
        hcircField.Boiler.CustomBoilerProfiles.Add(chphbprof)


        ' Now report the two component demands based on their placing in the collection
        For Each bp As compBoilerProfile In DHWCircuit.Boiler.BoilerProfiles
            Dim pct As Double = 0
            If dhwsplittotal <> 0 Then pct = dhwbused(bp) / totaldhwbdem * 100
            Dim np As compBoilerProfile = bp.Copy
            np.Capacity = pct
            DHWCircuit.Boiler.CustomBoilerProfiles.Add(np)
        Next
        For Each bp As compBoilerProfile In HeatingCircuit.Boiler.BoilerProfiles
            Dim pct As Double = 0
            If hsplittotal <> 0 Then pct = hbused(bp) / totalhbdem * 100
            Dim np As compBoilerProfile = bp.Copy
            np.Capacity = pct
            HeatingCircuit.Boiler.CustomBoilerProfiles.Add(np)

        Next

        'add chp electric
        result.Add(chped(1))
        'add everything else
        result.Add(hcircField.BoilerPump.GetResults)
        result.Add(hcircField.CHPPump.GetResults)
        result.Add(hcircField.HeatGroup.GetResults)
        result.Add(dcircField.DHWGroup.GetResults)
        result.Add(dcircField.Pump.GetResults)

        Return result
    End Function

    ''' <summary>
    ''' Bounding box that contains every offset position used in Export.
    ''' </summary>
    Public Overrides ReadOnly Property Size As Point
        Get
            Return New Point(440, 540)
        End Get
    End Property
    ''' <summary>
    ''' Base data is written first, then the two sub-circuits under the names hcirc and dcirc; the
    ''' groups and components are saved only through them.
    ''' </summary>
    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise(Of hcircBoilerCHPPort)("hcirc", hcircField)
        node.Serialise(Of dcircBoilerExch)("dcirc", dcircField)
    End Sub
End Class
