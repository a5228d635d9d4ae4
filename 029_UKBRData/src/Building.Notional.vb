' Derives a notional building model from the actual design's template TPDx model, replacing each
' zone's real plant with standardised systems, groups and circuits. Template zones are cloned,
' then grouped into one notional HVAC system per distinct combination of activity, system type,
' multiplicity and export flag. Each zone is also described by NotionalPlantDescription objects
' built from the template's boilers, heat pumps and electric heaters. Equal descriptions share one
' heat or DHW group, and each group receives a generated circuit whose boiler profiles carry the
' looked-up fuel source and SCoP. Cooling coils share one of two cool groups and electrical loads
' use one electricity fuel source. Flow-rate and coil sizing run last, before the model is stored
' on the file set.
Imports Microsoft.Office.Interop
Imports System.Data.OleDb
Imports UKBREnums
Imports System.Runtime.InteropServices
Imports TPDx
Imports TPDx.tpdxEnums
Imports System.Collections.ObjectModel

Partial Public Class Building
    Implements IXmlSerialise

    ''' <summary>
    ''' Builds the notional TPDx model from the actual design's template model. Returns Nothing
    ''' whenever cancellation is pending at a checkpoint. On an exception it shows a message and
    ''' returns Nothing.
    ''' </summary>
    Public Function PrepareNotionalTPDx(ByVal fs As FileSet,
                                        Optional ByVal bgw As System.ComponentModel.BackgroundWorker = Nothing,
                                        Optional ByVal runData As Object = Nothing) As TPDx.Model
        ' step_ names the current phase so the Catch block can say where a failure happened; it
        ' stays empty during template initialisation and is set before each later phase.
        Dim step_ As String
        step_ = ""

        ' The result stays Nothing on cancellation or error, and it is returned only after the
        ' final cancellation check.
        Dim curTPDx As TPDx.Model = Nothing

        'Get template TPDx model
        Dim templateTPD As TPDx.Model
        ' The template is read from the parent run's actual file set rather than from fs, so the
        ' notional model comes from the actual design's model; fs only supplies file paths and
        ' receives the result.
        templateTPD = fs.ParentRun.ActualFileSet.TPDxTemplate
        Dim curTPDxtpdFP As String
        curTPDxtpdFP = TPDxSource

        Dim gasavail As Boolean
        ' Local copy of the project's mains-gas flag; it is passed to every fuel and SCoP lookup
        ' below and may be switched on by the fuel-source scan.
        gasavail = Project.Building.IsMainsGasAvailable

        Try
            'Init all components on template model
            If bgw IsNot Nothing AndAlso bgw.CancellationPending Then _
                Return Nothing
            ' Every circuit on the template has its components initialised before any template
            ' systems, groups or circuits are read below.
            For Each bc As TPDx.BaseCircuit In templateTPD.Plantroom.Circuits
                bc.InitComponents()
            Next

            step_ = "Create Notional systems from actual HVAC data"


            'Create TPDx model
            curTPDx = New TPDx.Model
            ' The notional model points at the same TPD file as fs. Its TSD list is cleared and
            ' rebuilt, so it holds the TSD files of every building set in fs, in building-set
            ' order.
            curTPDx.TPDFilePath = fs.TPDFile.FilePath

            curTPDx.TSDs.Clear()
            For Each bset As BuildingSet In fs.BuildingSet
                For Each tsd As FileDetails In bset.TSDFiles
                    curTPDx.TSDs.Add(tsd.FilePath)
                Next
            Next

            ' When the project says mains gas is unavailable but the template already has a
            ' MainsGasAndLPG fuel source, the flag is switched on both locally and on
            ' Project.Building. That change outlives this call, even if a later step fails.
            If Not gasavail Then
                'Check here for mains gas in fuel sources.
                For Each fuelSource As TPDx.FuelSource In templateTPD.Plantroom.FuelSources
                    If fuelSource.Type = FuelType.MainsGasAndLPG Then
                        Project.Building.IsMainsGasAvailable = True
                        gasavail = True
                        Exit For
                    End If
                Next
            End If

            'Copy zones and store in dictionary with packets for further processing
            Dim tzone As TPDx.Zone
            Dim zoneDict As New Dictionary(Of TPDx.Zone, TPDx.Zone)
            ' Each template zone is cloned into the new model; the clone is found again in the
            ' zone loop through curTPDx.ZoneByGUID, using the template zone's GUID.
            For Each gbpzone As TPDx.Zone In templateTPD.Zones
                tzone = gbpzone.Clone(curTPDx)
                zoneDict.Add(gbpzone, tzone)
                curTPDx.Zones.Add(tzone)
            Next


            Dim singlefuelsource As FuelSource
            ' This one ElectricitySite source serves pumps, chillers and every electrical group.
            ' Generated boiler profiles also reuse it when a looked-up fuel source has the same
            ' type and CO2 factor.
            singlefuelsource = New TPDx.FuelSource(FuelType.ElectricitySite)
            curTPDx.Plantroom.FuelSources.Add(singlefuelsource)

            Dim singleCoolGroup As CoolGroup
            ' Both cool groups are created up front and added to the plantroom whether or not any
            ' coil uses them. The Used flags decide later whether each receives a chiller circuit:
            ' mixed-mode members use MMFreshCoolGroup and all other members use singleCoolGroup.
            singleCoolGroup = New TPDx.CoolGroup(curTPDx.Plantroom)
            curTPDx.Plantroom.CoolGroups.Add(singleCoolGroup)
            Dim singleCoolGroupUsed As Boolean
            singleCoolGroupUsed = False

            Dim MMFreshCoolGroup As CoolGroup
            MMFreshCoolGroup = New TPDx.CoolGroup(curTPDx.Plantroom)
            curTPDx.Plantroom.CoolGroups.Add(MMFreshCoolGroup)
            Dim MMFreshCoolGroupUsed As Boolean
            MMFreshCoolGroupUsed = False

            'Sort zone into notional systems - create list of notional system classes
            Dim notSystemList As New Collection(Of HelperClasses.NotionalPlantDescription)

            ' notSystemList keeps one instance per distinct description, compared with isEqual.
            ' These three dictionaries are keyed by those stored instances, so zones with equal
            ' descriptions share one group. Space-heating and DHW descriptions go into the same
            ' list.
            Dim notHeatGroupDict As New Dictionary(Of HelperClasses.NotionalPlantDescription, TPDx.HeatGroup)
            Dim notDHWGroupDict As New Dictionary(Of HelperClasses.NotionalPlantDescription, TPDx.DHWGroup)
            Dim notElecGroupDict As New Dictionary(Of HelperClasses.NotionalPlantDescription, TPDx.ElecGroup)


            Dim vs As TPDx.HVACSystem
            Dim hs As TPDx.HVACSystem
            Dim hssp As TPDx.HVACSystemMember
            Dim hsvp As TPDx.HVACSystemMember

            ' zddhw maps each distinct ICHVACPair to the notional HVAC system created for it, so
            ' zones with the same key share one system.
            Dim zddhw As New Dictionary(Of ICHVACPair, TPDx.HVACSystem)


            ' A zone's key is first matched against this list with Matches, so the same ICHVACPair
            ' instance is reused as the zddhw key. For example, two zones with activity 12,
            ' Fan_Coil_Air, multiplicity 1 and not excluded share one pair and one sysFancoil. A
            ' third zone that differs only in having multiplicity 2 gets its own pair and system.
            Dim NotIchvacPairs = New Collection(Of ICHVACPair)

            For Each vz As TPDx.Zone In templateTPD.Zones
                If bgw IsNot Nothing Then
                    ' Cancellation is checked once per template zone; returning here abandons the
                    ' partly built model and leaves fs.TPDxTemplate unchanged.
                    If bgw.CancellationPending Then Return Nothing
                End If
                ' gbpzone is the clone in the notional model and dz is the project zone with the
                ' same GUID. dz supplies activity and lighting data, and vz supplies the template
                ' system.
                Dim gbpzone As TPDx.Zone = curTPDx.ZoneByGUID(vz.GUID)

                Dim dz As Zone = GetZoneByGUID(vz.GUID)

                vs = vz.System
                hs = Nothing
                ' Zones without a template system are skipped entirely: they get no notional
                ' system, no plant description and no DHW group.
                If Not vs Is Nothing Then
                    Dim ActivityID As Integer = dz.ActivityID
                    Dim sysType As SystemType = vs.Type
                    Dim Multiplicity As Integer = vs.Multiplicity
                    Dim ExcludeFromExport As Boolean = vs.ExcludeFromExport
                    Dim DHW As Boolean = dz.dhw

                    Dim co As ICHVACPair = Nothing
                    For Each pair As ICHVACPair In NotIchvacPairs
                        If pair.Matches(ActivityID, sysType, Multiplicity, ExcludeFromExport) Then
                            co = pair
                            Exit For
                        End If
                    Next
                    If co Is Nothing Then
                        co = New ICHVACPair(ActivityID, sysType, Multiplicity, ExcludeFromExport)
                        NotIchvacPairs.Add(co)
                    End If

                    If zddhw.ContainsKey(co) Then
                        hs = zddhw(co)
                    Else
                        ' Each listed template system type maps to one notional system class; all
                        ' fan-coil variants, radiant panels, VRF and thermal walls become
                        ' sysFancoil. Any other type leaves hs as Nothing, so the next line raises
                        ' an exception, which the outer Catch reports with the current step.
                        Select Case sysType
                            Case tpdxEnums.SystemType.Occupied_Unheated
                                hs = New sysOccupiedUnheated(curTPDx)
                            Case SystemType.Natural_Vent
                                hs = New sysNatVent(curTPDx)
                            Case SystemType.Extract_Only
                                hs = New sysExtractOnly(curTPDx)
                            Case SystemType.Intake_and_Extract, SystemType.Intake_Only
                                hs = New sysMechVent(curTPDx)

                            Case SystemType.Fan_Coil_Air, SystemType.Fan_Coil_Compact, SystemType.FC_1P2PC, SystemType.FC_1P3PC, _
                                SystemType.FC_2P2PC, SystemType.FC_2P3PC, SystemType.FC_4P2PC, SystemType.FC_4P4PC, _
                                SystemType.Fan_Coil_Discrete, SystemType.Radiant_Panel, SystemType.VRF, SystemType.Thermal_Wall
                                hs = New sysFancoil(curTPDx)
                            Case SystemType.Fan_Coil_Discrete_Heating_Only
                                hs = New sysFancoilHeatingOnly(curTPDx)
                            Case SystemType.Mixed_Mode
                                hs = New sysMixedMode(curTPDx)
                        End Select
                        ' Only the export flag, name and multiplicity are set on a new system. It
                        ' is registered in both the model and zddhw, so later zones with the same
                        ' key reuse it without these steps.
                        hs.ExcludeFromExport = vs.ExcludeFromExport
                        curTPDx.Systems.Add(hs)
                        zddhw.Add(co, hs)

                        hs.Name = "Notional"
                        hs.Multiplicity = Multiplicity
                    End If

                    ' The zone is added before FindMemberByGUID so that its member can be located
                    ' in the notional system.
                    hs.AddZone(gbpzone)

                    'Get dz and vz zone members now as idealised systems
                    hssp = vs.FindMemberByGUID(vz.GUID)
                    hsvp = hs.FindMemberByGUID(gbpzone.GUID)

                    ' Both descriptions are fresh for each zone. Each one is later swapped for an
                    ' equal description already stored in notSystemList, if one exists.
                    Dim NotionalSpace As New HelperClasses.NotionalPlantDescription
                    Dim NotionalDHW As New HelperClasses.NotionalPlantDescription

                    If Not hsvp Is Nothing Then
                        'Space Has heating

                        NotionalSpace.SpaceHeating = True
                        ' These flags are set only inside this block, so a zone without a notional
                        ' member leaves NotionalDHW's flags at their defaults. The DHW description
                        ' copies the lighting flag but keeps SpaceHeating and Radiant off.
                        NotionalDHW.SpaceHeating = False

                        ' No_Lit and Side_Lit both count as NoLitSideLit; any other lit type, such
                        ' as Roof_Lit, sets it False.
                        If dz.TopLitSideLit = LitType.No_Lit Or dz.TopLitSideLit = LitType.Side_Lit Then
                            NotionalSpace.NoLitSideLit = True
                            NotionalDHW.NoLitSideLit = True
                        Else
                            NotionalSpace.NoLitSideLit = False
                            NotionalDHW.NoLitSideLit = False
                        End If

                        NotionalDHW.Radiant = False

                        Dim brukl As BRUKL_System = CType(vs.RegsObject, BRUKL_System)
                        Dim syst As SystemType = Nothing
                        syst = CType(tpdxEnums.SystemType.NotSet, SystemType)

                        ' Radiant turns on only when the template system is one of the
                        ' ventilation-only types or discrete heating-only fan coil, and the
                        ' reference activity from ActivityLookupv5_2 is Roof_Lit. A missing
                        ' reference activity leaves it False.
                        NotionalSpace.Radiant = False

                        If Not vz.System Is Nothing Then
                            syst = CType(vz.System.Type, SystemType)
                            If (syst = tpdxEnums.SystemType.Intake_and_Extract Or syst = tpdxEnums.SystemType.Extract_Only _
                                Or syst = tpdxEnums.SystemType.Intake_Only _
                                Or syst = tpdxEnums.SystemType.Natural_Vent Or syst = tpdxEnums.SystemType.Fan_Coil_Discrete_Heating_Only) Then

                                Dim refAct As HelperClasses.ActivityData = Nothing

                                refAct = Project.ActivityLookupv5_2(dz.ActivityID)
                                If Not refAct Is Nothing Then
                                    If refAct.TopLitSideLit = LitType.Roof_Lit Then
                                        NotionalSpace.Radiant = True
                                    End If
                                End If
                            End If

                        End If

                        ' First pass over the template system's own components, collecting
                        ' generator data for this zone's space heating. The description flags are
                        ' read when each lookup is called, so a boiler handled before an electric
                        ' heater still sees DirectElectric as False.
                        For Each cb As TPDx.compBase In vs.Components
                            Select Case cb.ComponentType
                                Case tpdxEnums.ComponentType.Tanked_DHW_Heater, tpdxEnums.ComponentType.Untanked_DHW_Heater ' A Boiler

                                    Dim bgroup As BaseGroup
                                    Dim circ As BaseCircuit

                                    ' An Untanked_DHW_Heater that converts to compPreHeat leaves
                                    ' the Select at once and adds nothing. When that conversion
                                    ' throws, the exception is swallowed and the component is read
                                    ' as a compHeatCoil, whose heating group gives the circuit.
                                    ' Tanked heaters reach their circuit through
                                    ' compZoneHeating.Group.
                                    If cb.ComponentType = tpdxEnums.ComponentType.Untanked_DHW_Heater Then
                                        Dim prehC As compPreHeat
                                        Try
                                            prehC = cb
                                            Exit Select
                                        Catch ex As Exception

                                        End Try
                                        bgroup = CType(cb, compHeatCoil).HeatingGroup
                                        circ = bgroup.Circuit
                                    Else
                                        circ = CType(cb, compZoneHeating).Group.Circuit
                                    End If

                                    ' Only boilers whose GroupType has the Heating flag set count:
                                    ' = binds tighter than And, so the test holds for a Boiler
                                    ' when GroupType And Heating is non-zero. Each matching
                                    ' boiler's GUID overwrites NotionalSpace.GUID, so the last
                                    ' match wins.
                                    For Each cc As TPDx.compBase In circ.Components
                                        If cc.ComponentType = tpdxEnums.ComponentType.Boiler And (cc.GroupType _
                                            And tpdxEnums.GroupType.Heating) Then
                                            Dim tboil As compBoiler = CType(cc, compBoiler)
                                            NotionalSpace.GUID = tboil.GUID
                                            ' Each custom profile becomes one generator entry with
                                            ' the same capacity. A heat pump is marked electric
                                            ' when its fuel is ElectricitySite, and non-electric
                                            ' otherwise. FuelSourceLookup and SCoPLookup then give
                                            ' the notional fuel and SCoP from the current flags,
                                            ' country and gas availability.
                                            For Each cp As compBoilerProfile In tboil.CustomBoilerProfiles
                                                Dim nfs As New HelperClasses.HeatingGeneratorFuelType

                                                nfs.Capacity = cp.Capacity
                                                If cp.IsHeatPump Then
                                                    If cp.FuelSource.Type = tpdxEnums.FuelType.ElectricitySite Then
                                                        nfs.ElectricHeatPump = True
                                                    Else
                                                        nfs.NonElectricHeatPump = True
                                                    End If
                                                Else
                                                    nfs.ElectricHeatPump = False
                                                    nfs.NonElectricHeatPump = False
                                                End If

                                                nfs.notFuelSource = nfs.FuelSourceLookup(cp.FuelSource, nfs.ElectricHeatPump, _
                                                                NotionalSpace.DirectElectric, nfs.NonElectricHeatPump, Country, gasavail)
                                                nfs.notGeneratorSCoP = nfs.SCoPLookup(NotionalSpace.NoLitSideLit, NotionalSpace.SpaceHeating, _
                                                                NotionalSpace.Radiant, nfs.ElectricHeatPump, nfs.NonElectricHeatPump, _
                                                                NotionalSpace.DirectElectric, cp.FuelSource, Country, gasavail)

                                                NotionalSpace.notGeneratorFuelTypeCol.Add(nfs)
                                            Next
                                        End If
                                    Next


                                ' A direct electric heater sets DirectElectric before its own
                                ' lookups, so they see True. It adds one non-heat-pump generator
                                ' with a fixed capacity of 100, using its electrical group's fuel
                                ' source.
                                Case tpdxEnums.ComponentType.Electric_Heater
                                    NotionalSpace.DirectElectric = True

                                    Dim dg As ElecGroup = CType(cb, compZoneHeating).Group

                                    Dim nfs As New HelperClasses.HeatingGeneratorFuelType
                                    nfs.Capacity = 100
                                    nfs.ElectricHeatPump = False
                                    nfs.NonElectricHeatPump = False

                                    nfs.notFuelSource = nfs.FuelSourceLookup(dg.FuelSource, nfs.ElectricHeatPump, NotionalSpace.DirectElectric, _
                                                                    nfs.NonElectricHeatPump, Country, gasavail)
                                    nfs.notGeneratorSCoP = nfs.SCoPLookup(NotionalSpace.NoLitSideLit, NotionalSpace.SpaceHeating, _
                                                                    NotionalSpace.Radiant, nfs.ElectricHeatPump, nfs.NonElectricHeatPump, _
                                                                    NotionalSpace.DirectElectric, dg.FuelSource, Country, gasavail)


                                    NotionalSpace.notGeneratorFuelTypeCol.Add(nfs)

                            End Select

                        Next

                        ' Second pass, over the zone's member in the template system, with the
                        ' same handling as the first pass. Here compPreHeat is skipped by a type
                        ' test, and untanked heaters are read directly as compHeatCoil. Both
                        ' passes append to the same collection, so a boiler reached in both passes
                        ' adds its profiles once per pass.
                        For Each cb As TPDx.compBase In hssp.Components
                            If TypeOf cb Is TPDx.compPreHeat Then
                            Else
                                Select Case cb.ComponentType
                                    Case tpdxEnums.ComponentType.Tanked_DHW_Heater, tpdxEnums.ComponentType.Untanked_DHW_Heater ' A Boiler

                                        Dim circ As BaseCircuit

                                        If cb.ComponentType = tpdxEnums.ComponentType.Untanked_DHW_Heater Then
                                            circ = CType(cb, compHeatCoil).HeatingGroup.Circuit
                                        Else
                                            circ = CType(cb, compZoneHeating).Group.Circuit
                                        End If

                                        For Each cc As TPDx.compBase In circ.Components
                                            If cc.ComponentType = tpdxEnums.ComponentType.Boiler And (cc.GroupType _
                                                And tpdxEnums.GroupType.Heating) Then
                                                Dim tboil As compBoiler = CType(cc, compBoiler)
                                                NotionalSpace.GUID = tboil.GUID
                                                For Each cp As compBoilerProfile In tboil.CustomBoilerProfiles

                                                    Dim nfs As New HelperClasses.HeatingGeneratorFuelType

                                                    nfs.Capacity = cp.Capacity
                                                    If cp.IsHeatPump Then
                                                        If cp.FuelSource.Type = tpdxEnums.FuelType.ElectricitySite Then
                                                            nfs.ElectricHeatPump = True
                                                        Else
                                                            nfs.NonElectricHeatPump = True
                                                        End If
                                                    Else
                                                        nfs.ElectricHeatPump = False
                                                        nfs.NonElectricHeatPump = False
                                                    End If

                                                    nfs.notFuelSource = nfs.FuelSourceLookup(cp.FuelSource, nfs.ElectricHeatPump, _
                                                                    NotionalSpace.DirectElectric, nfs.NonElectricHeatPump, Country, gasavail)
                                                    nfs.notGeneratorSCoP = nfs.SCoPLookup(NotionalSpace.NoLitSideLit,
                                                                    NotionalSpace.SpaceHeating, NotionalSpace.Radiant, _
                                                                    nfs.ElectricHeatPump, nfs.NonElectricHeatPump, NotionalSpace.DirectElectric, _
                                                                    cp.FuelSource, Country, gasavail)
                                                    NotionalSpace.notGeneratorFuelTypeCol.Add(nfs)

                                                Next

                                            End If

                                        Next

                                    ' As in the first pass, DirectElectric is set before the
                                    ' lookups, and it stays True for every component read after
                                    ' this one.
                                    Case tpdxEnums.ComponentType.Electric_Heater

                                        NotionalSpace.DirectElectric = True

                                        Dim dg As ElecGroup = CType(cb, compZoneHeating).Group

                                        Dim nfs As New HelperClasses.HeatingGeneratorFuelType
                                        nfs.Capacity = 100
                                        nfs.ElectricHeatPump = False
                                        nfs.NonElectricHeatPump = False

                                        nfs.notFuelSource = nfs.FuelSourceLookup(dg.FuelSource, nfs.ElectricHeatPump,
                                                        NotionalSpace.DirectElectric, nfs.NonElectricHeatPump, Country, gasavail)
                                        nfs.notGeneratorSCoP = nfs.SCoPLookup(NotionalSpace.NoLitSideLit, NotionalSpace.SpaceHeating,
                                                        NotionalSpace.Radiant, nfs.ElectricHeatPump, nfs.NonElectricHeatPump,
                                                        NotionalSpace.DirectElectric, dg.FuelSource, Country, gasavail)

                                        NotionalSpace.notGeneratorFuelTypeCol.Add(nfs)

                                End Select
                            End If
                        Next

                    End If

                    'Heating from DHW Groups
                    NotionalDHW.DirectElectric = False
                    ' DHW generators come from the template zone's own DHW group circuit, where
                    ' only boilers with the DHW flag in GroupType count. Their profiles go through
                    ' the same lookups with NotionalDHW's flags, and DirectElectric is False for
                    ' all of them. This runs for every zone with a system, even when hsvp is
                    ' Nothing.
                    For Each cc As TPDx.compBase In vz.DHWGroup.Circuit.Components
                        If cc.ComponentType = tpdxEnums.ComponentType.Boiler And (cc.GroupType _
                            And tpdxEnums.GroupType.DHW) Then
                            Dim tboil As compBoiler = CType(cc, compBoiler)
                            NotionalDHW.GUID = tboil.GUID

                            For Each cp As compBoilerProfile In tboil.CustomBoilerProfiles

                                Dim nfs As New HelperClasses.HeatingGeneratorFuelType

                                nfs.Capacity = cp.Capacity
                                If cp.IsHeatPump Then
                                    If cp.FuelSource.Type = tpdxEnums.FuelType.ElectricitySite Then
                                        nfs.ElectricHeatPump = True
                                    Else
                                        nfs.NonElectricHeatPump = True
                                    End If
                                Else
                                    nfs.ElectricHeatPump = False
                                    nfs.NonElectricHeatPump = False
                                End If

                                nfs.notFuelSource = nfs.FuelSourceLookup(cp.FuelSource, nfs.ElectricHeatPump, NotionalDHW.DirectElectric, nfs.NonElectricHeatPump, Country, gasavail)
                                nfs.notGeneratorSCoP = nfs.SCoPLookup(NotionalDHW.NoLitSideLit, NotionalDHW.SpaceHeating, NotionalDHW.Radiant, nfs.ElectricHeatPump, nfs.NonElectricHeatPump, NotionalDHW.DirectElectric, cp.FuelSource, Country, gasavail)

                                NotionalDHW.notGeneratorFuelTypeCol.Add(nfs)


                            Next

                        End If
                    Next

                    'Add cooling system to notional definition and generic cooling components
                    If Not hsvp Is Nothing Then
                        ' Pass over the notional member: fans get an electrical group, cooling
                        ' coils a cool group, and heater components a heat group shared by equal
                        ' space descriptions.
                        For Each cc As TPDx.compBase In hsvp.Components
                            'Find cooling component
                            'If yes, point to cooling group

                            Select Case cc.ComponentType
                                Case tpdxEnums.ComponentType.Fan
                                    Dim tfan As TPDx.compFan
                                    tfan = CType(cc, compFan)
                                    Dim eg As ElecGroup
                                    eg = Nothing
                                    ' All notional fans share the group named "Electrical Group -
                                    ' Fans". It is found by name among the model's electrical
                                    ' groups, or created on first use with the single electricity
                                    ' source.
                                    For Each teg As ElecGroup In curTPDx.Plantroom.ElectricGroups
                                        If teg.Name = "Electrical Group - Fans" Then
                                            eg = teg
                                            Exit For
                                        End If
                                    Next
                                    If eg Is Nothing Then
                                        eg = New ElecGroup(curTPDx.Plantroom)
                                        eg.Name = "Electrical Group - Fans"
                                        eg.FuelSource = singlefuelsource
                                        curTPDx.Plantroom.ElectricGroups.Add(eg)
                                    End If
                                    tfan.ElecGroup = eg

                                Case tpdxEnums.ComponentType.Cooling_Coil
                                    Dim tcc As TPDx.compCoolCoil
                                    tcc = CType(cc, compCoolCoil)

                                    Dim notType As Type
                                    notType = hsvp.GetType

                                    ' The exact runtime type is compared, so only a member whose
                                    ' type is exactly sysMixedModeMember uses the mixed-mode
                                    ' group. Setting the Used flag is what later adds a chiller
                                    ' circuit for that group.
                                    If notType Is GetType(sysMixedModeMember) Then
                                        tcc.CoolGroup = MMFreshCoolGroup
                                        MMFreshCoolGroupUsed = True
                                    Else
                                        tcc.CoolGroup = singleCoolGroup
                                        singleCoolGroupUsed = True
                                    End If
                                Case tpdxEnums.ComponentType.Untanked_DHW_Heater 'Heat Coil
                                    Dim c As compHeatCoil = CType(cc, compHeatCoil)
                                    Dim nsp As HelperClasses.NotionalPlantDescription = Nothing
                                    ' NotionalSpace is replaced by the first stored description
                                    ' that isEqual reports as equal, or stored itself if none
                                    ' matches. The heat group is looked up by that stored
                                    ' instance, so zones with equal space descriptions share the
                                    ' HeatGroup created for the first of them.
                                    For Each ns As HelperClasses.NotionalPlantDescription In notSystemList
                                        If ns.isEqual(NotionalSpace) Then
                                            nsp = ns
                                            Exit For
                                        End If
                                    Next
                                    If nsp Is Nothing Then
                                        'Add ns to list and use
                                        notSystemList.Add(NotionalSpace)
                                        nsp = NotionalSpace
                                    End If
                                    'HeatGroup

                                    Dim bG As HeatGroup = Nothing
                                    If notHeatGroupDict.ContainsKey(nsp) Then
                                        bG = notHeatGroupDict.Item(nsp)
                                    Else
                                        bG = New HeatGroup(curTPDx.Plantroom)
                                        curTPDx.Plantroom.HeatGroups.Add(bG)
                                        notHeatGroupDict.Add(nsp, bG)
                                    End If
                                    c.HeatingGroup = bG


                                ' Same sharing as for the untanked heater, but the group is set
                                ' through compZoneHeating.Group.
                                Case tpdxEnums.ComponentType.Tanked_DHW_Heater
                                    Dim c As compZoneHeating = CType(cc, compZoneHeating)
                                    Dim nsp As HelperClasses.NotionalPlantDescription = Nothing
                                    For Each ns As HelperClasses.NotionalPlantDescription In notSystemList
                                        If ns.isEqual(NotionalSpace) Then
                                            nsp = ns
                                            Exit For
                                        End If
                                    Next
                                    If nsp Is Nothing Then
                                        'Add ns to list and use
                                        notSystemList.Add(NotionalSpace)
                                        nsp = NotionalSpace
                                    End If
                                    'HeatGroup
                                    Dim bG As HeatGroup = Nothing
                                    If notHeatGroupDict.ContainsKey(nsp) Then
                                        bG = notHeatGroupDict.Item(nsp)
                                    Else
                                        bG = New HeatGroup(curTPDx.Plantroom)
                                        curTPDx.Plantroom.HeatGroups.Add(bG)
                                        notHeatGroupDict.Add(nsp, bG)
                                    End If

                                    c.Group = bG


                                ' An electric heater on the notional member gets no group here;
                                ' only a console message is written.
                                Case tpdxEnums.ComponentType.Electric_Heater
                                    'Electric Heater Group
                                    Console.WriteLine("WARNING: SHOULD NOT GET HERE")
                            End Select

                        Next

                        ' This runs after the component loop has given every fan the shared fan
                        ' group. For template Fan_Coil_Discrete systems it detaches the terminal,
                        ' fresh-air and extract fans again; for VRF it detaches only the terminal
                        ' fan.
                        Select Case hssp.Parent.Type
                            Case SystemType.Fan_Coil_Discrete
                                'If fan coil - remove terminal fan
                                Dim hsvpfc As sysFancoilMember = CType(hsvp, sysFancoilMember)
                                hsvpfc.TerminalFan.ElecGroup = Nothing
                                hsvpfc.FreshAirFan.ElecGroup = Nothing
                                hsvpfc.ExtractFan.ElecGroup = Nothing

                            Case SystemType.VRF
                                CType(hsvp, sysFancoilMember).TerminalFan.ElecGroup = Nothing
                        End Select
                    End If


                    'DHW group
                    Dim nsdhw As HelperClasses.NotionalPlantDescription = Nothing
                    ' The DHW description uses the same shared list, so it can match a stored
                    ' space description that isEqual reports equal. The DHW group dictionary is
                    ' separate, so such a match still gets a DHWGroup of its own. Every zone with
                    ' a system gets a DHW group, even one with no DHW generators.
                    For Each ns As HelperClasses.NotionalPlantDescription In notSystemList
                        If ns.isEqual(NotionalDHW) Then
                            nsdhw = ns
                            Exit For
                        End If
                    Next
                    If nsdhw Is Nothing Then
                        'Add ns to list and use
                        notSystemList.Add(NotionalDHW)
                        nsdhw = NotionalDHW
                    End If
                    Dim bGD As DHWGroup = Nothing
                    If notDHWGroupDict.ContainsKey(nsdhw) Then
                        bGD = notDHWGroupDict.Item(nsdhw)
                    Else
                        bGD = New DHWGroup(curTPDx.Plantroom)
                        curTPDx.Plantroom.DHWGroups.Add(bGD)
                        notDHWGroupDict.Add(nsdhw, bGD)
                    End If

                    ' Replaces whatever DHW group the clone carried with the shared notional one.
                    gbpzone.DHWGroup = bGD

                End If

            Next

            'Add plant to zones

            'hw boilers first
            For Each gPair As KeyValuePair(Of HelperClasses.NotionalPlantDescription, TPDx.HeatGroup) In notHeatGroupDict
                ' One single-boiler heating circuit is built per shared heat group. A description
                ' with no generators gets no circuit, so its HeatGroup stays in the plantroom
                ' without one.
                Dim nSystem As HelperClasses.NotionalPlantDescription = CType(gPair.Key, HelperClasses.NotionalPlantDescription)
                Dim bG As HeatGroup = CType(gPair.Value, HeatGroup)
                If nSystem.notGeneratorFuelTypeCol.Count = 0 Then
                    'Nothing to add to group
                Else
                    Dim newcir As hcircOneBoiler
                    newcir = New hcircOneBoiler(curTPDx.Plantroom)
                    newcir.Pump.FuelSource = singlefuelsource
                    newcir.HeatGroup = bG
                    bG.Circuit = CType(newcir, TPDx.BaseCircuit)

                    ' The circuit's default boiler profiles are cleared and replaced by one
                    ' profile per generator, in collection order.
                    newcir.Boiler.BoilerProfiles.Clear()
                    For Each hgfpType As HelperClasses.HeatingGeneratorFuelType In nSystem.notGeneratorFuelTypeCol
                        Dim nbp As compBoilerProfile
                        nbp = New compBoilerProfile(newcir.Boiler)

                        Dim notFS As FuelSource = Nothing
                        ' A fuel source is reused when both type and CO2 factor match an existing
                        ' one; otherwise a new source with that type and factor is added. For
                        ' example, two generators whose lookups give the same type and factor
                        ' share one FuelSource, and an electric result equal to singlefuelsource
                        ' reuses it.
                        For Each fsrc As FuelSource In curTPDx.Plantroom.FuelSources
                            If fsrc.Type = hgfpType.notFuelSource.Type And fsrc.CO2Factor = hgfpType.notFuelSource.CO2Factor Then
                                notFS = fsrc
                                Exit For
                            End If
                        Next
                        If notFS Is Nothing Then
                            notFS = New FuelSource(hgfpType.notFuelSource.Type)
                            notFS.CO2Factor = hgfpType.notFuelSource.CO2Factor
                            curTPDx.Plantroom.FuelSources.Add(notFS)
                        End If
                        nbp.FuelSource = notFS
                        nbp.Capacity = hgfpType.Capacity
                        ' IsHeatPump is set when either heat-pump flag is set. Each profile gets a
                        ' single efficiency point, (100, SCoP), using the looked-up value.
                        If hgfpType.ElectricHeatPump = True Or hgfpType.NonElectricHeatPump = True Then
                            nbp.IsHeatPump = True
                        Else
                            nbp.IsHeatPump = False
                        End If
                        nbp.EfficiencyProfile.Clear()
                        nbp.EfficiencyProfile.Add(New EfficiencyPoint(100, hgfpType.notGeneratorSCoP))

                        newcir.Boiler.BoilerProfiles.Add(nbp)
                    Next
                    curTPDx.Plantroom.Circuits.Add(CType(newcir, BaseCircuit))

                End If
            Next

            'now dhw boilers 
            For Each gPair As KeyValuePair(Of HelperClasses.NotionalPlantDescription, TPDx.DHWGroup) In notDHWGroupDict
                ' DHW circuits are built like the heating ones, but with a no-tank boiler circuit
                ' and no empty-collection check. A DHW group whose description has no generators
                ' therefore still gets a circuit whose boiler has no profiles.
                Dim nSystem As HelperClasses.NotionalPlantDescription = CType(gPair.Key, HelperClasses.NotionalPlantDescription)
                Dim bGD As DHWGroup = CType(gPair.Value, DHWGroup)

                Dim newcir As dcircBoilerNoTank
                newcir = New dcircBoilerNoTank(curTPDx.Plantroom)
                newcir.Pump.FuelSource = singlefuelsource
                newcir.DHWGroup = bGD
                bGD.Circuit = CType(newcir, TPDx.BaseCircuit)

                newcir.Boiler.BoilerProfiles.Clear()
                For Each hgfpType As HelperClasses.HeatingGeneratorFuelType In nSystem.notGeneratorFuelTypeCol
                    Dim nbp As compBoilerProfile
                    nbp = New compBoilerProfile(newcir.Boiler)
                    nbp.Parent = newcir.Boiler

                    Dim notFS As FuelSource = Nothing
                    For Each fsrc As FuelSource In curTPDx.Plantroom.FuelSources
                        If fsrc.Type = hgfpType.notFuelSource.Type And fsrc.CO2Factor = hgfpType.notFuelSource.CO2Factor Then
                            notFS = fsrc
                            Exit For
                        End If
                    Next
                    If notFS Is Nothing Then
                        notFS = New FuelSource(hgfpType.notFuelSource.Type)
                        notFS.CO2Factor = hgfpType.notFuelSource.CO2Factor
                        curTPDx.Plantroom.FuelSources.Add(notFS)
                    End If
                    nbp.FuelSource = notFS
                    nbp.Capacity = hgfpType.Capacity
                    If hgfpType.ElectricHeatPump = True Or hgfpType.NonElectricHeatPump = True Then
                        nbp.IsHeatPump = True
                    Else
                        nbp.IsHeatPump = False
                    End If
                    nbp.EfficiencyProfile.Clear()
                    nbp.EfficiencyProfile.Add(New EfficiencyPoint(100, hgfpType.notGeneratorSCoP))

                    newcir.Boiler.BoilerProfiles.Add(nbp)
                Next
                curTPDx.Plantroom.Circuits.Add(CType(newcir, TPDx.BaseCircuit))


            Next

            'Add one circuit for cooling groups - foreach group

            If singleCoolGroupUsed = True Then
                'Only add chiller if one is used
                Dim newcirC As TPDx.ccircOneChiller
                ' A chiller circuit is added only for a cool group that some coil uses. The main
                ' group gets a flat profile value of 3.6 at 100. Its chiller profiles and pump are
                ' then moved onto the single electricity source.
                newcirC = New TPDx.ccircOneChiller(curTPDx.Plantroom)
                newcirC.SetFlatEfficiencyProfile(100, 3.6)
                newcirC.CoolGroup = singleCoolGroup
                singleCoolGroup.Circuit = CType(newcirC, TPDx.BaseCircuit)
                curTPDx.Plantroom.Circuits.Add(CType(newcirC, TPDx.BaseCircuit))

                'Set all chillers that are on the circuit to the single fuel source
                For Each cp As compChillerProfile In newcirC.Chiller.ChillerProfiles
                    cp.FuelSource = singlefuelsource
                Next
                newcirC.Pump.FuelSource = singlefuelsource
            End If

            If MMFreshCoolGroupUsed = True Then
                'Only add chiller if one is used
                Dim newcirC As TPDx.ccircOneChiller

                ' Same as the main cool group, but with the flat value 2.7.
                newcirC = New TPDx.ccircOneChiller(curTPDx.Plantroom)
                newcirC.SetFlatEfficiencyProfile(100, 2.7)
                newcirC.CoolGroup = MMFreshCoolGroup
                MMFreshCoolGroup.Circuit = CType(newcirC, TPDx.BaseCircuit)
                curTPDx.Plantroom.Circuits.Add(CType(newcirC, TPDx.BaseCircuit))

                'Set all chillers that are on the circuit to the single fuel source
                For Each cp As compChillerProfile In newcirC.Chiller.ChillerProfiles
                    cp.FuelSource = singlefuelsource
                Next
                newcirC.Pump.FuelSource = singlefuelsource
            End If

            For Each tvs As TPDx.HVACSystem In curTPDx.Systems
                ' InitSpecial runs on every notional system only after all groups and circuits
                ' exist.
                tvs.InitSpecial(tpdxEnums.InitType.Normal)
            Next
            ' Every electrical group present at this point, including the shared fan group, is
            ' pointed at the single electricity source.
            For Each tegL As TPDx.ElecGroup In curTPDx.Plantroom.ElectricGroups
                tegL.FuelSource = singlefuelsource
            Next

            If bgw IsNot Nothing AndAlso bgw.CancellationPending Then _
                Return Nothing


            step_ = "Sizing flowrates"
            ' runData is cast to Run, so the call gets Nothing when no run data was given. Flow
            ' rates are sized only once the plant is complete, and coil sizing follows them.
            SizeFlowRatesNotional(curTPDx, bgw, CType(runData, Run))

            If bgw IsNot Nothing AndAlso bgw.CancellationPending Then _
                Return Nothing


            step_ = "Sizing coils"
            SetupActualCoilSizing(curTPDx)


            ' The notional model is stored as fs's template before the final cancellation check. A
            ' cancellation that arrives after this point leaves fs updated while the function
            ' returns Nothing.
            fs.TPDxTemplate = curTPDx

        Catch ex As Exception
            ' step_ names the phase that failed. The error is not rethrown, and the function goes
            ' on to return Nothing.
            MsgBox("Error at step: " & step_ & ", Error: " & ex.Message, MsgBoxStyle.OkOnly, "Error")
            ' Clearing the result makes the caller get Nothing. Changes already made, such as the
            ' mains-gas flag on Project.Building, remain.
            curTPDx = Nothing
        End Try

        ' The built model is returned only if no cancellation is pending after the Try block.
        If bgw IsNot Nothing AndAlso bgw.CancellationPending _
                Then Return Nothing
        Return curTPDx

    End Function

End Class
