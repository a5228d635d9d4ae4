' Builds the data behind every report this panel can show. PrepareReport takes a group number, a
' type number and an object, and fills ReportView with a report type, a display name, named data
' sources, rows and parameters. Three project-level reports, chosen by negative types, read the
' building, its TPDx plant model and, for zone assignment, each source set's TBD file opened
' read-only through a COM batch. Most other reports read a Run's actual, notional and reference
' file sets. They sum result items into kWh and divide by floor area, and for CO2 they also weight
' each value by its fuel's CO2 factor and a GetFuelFactor result. Two per-user registry flags,
' read once per call, decide whether pump and fan energy comes from SBEM totals or from simulated
' results. Rows are added to data sources by number, counting from 1, and each number refers to a
' data source added earlier in the same branch.
Imports CYDAFEN.ReportGenerator
Imports UKBRData
Imports TPDx
Imports UKBRData.HelperClasses
Imports EDSL.Controls

Partial Public Class pnlReports
    Inherits UserControl

    ''' <summary>
    ''' Fills ReportView for one report. Type picks the report and group picks the building set or
    ''' the comparison family. Obj must be a Project for the negative types and for the solar gain
    ''' report, and a Run for every other report. Each branch sets the report type, display name,
    ''' data sources, rows and parameters in that order.
    ''' </summary>
    Private Sub PrepareReport(group As Integer, type As Integer, obj As Object)
        ' Runs on every call, before any branch. It therefore also runs when the zone or solar
        ' gain report later leaves through Exit Sub, and when the group and type match no case and
        ' nothing else is added.
        pnlReport.SetActive()

#Region "Input Summary"
        ' The negative types build project-level reports from obj as a Project. These blocks do
        ' not return. The group dispatch further down still runs, but none of its type cases is
        ' negative, so it adds nothing to these reports.
        If type = -1 Then
            ' CType throws InvalidCastException when obj is not a Project, so a negative type must
            ' always come with a Project. The Run cast further down sits in a Try instead and only
            ' leaves r as Nothing when it fails.
            Dim p As Project = CType(obj, Project)
            ' As in every branch of this method, the report type is set before any data source,
            ' row or parameter is added for the report.
            ReportView.SetReportType(ReportEnums.ReportType.InputSummary)
            ' The project-level reports use fixed display names. The run reports further down
            ' build theirs from the building set label, for example "Actual Annual Demand Report".
            ReportView.ReportViewer.LocalReport.DisplayName = "UK Building Regulations Studio Input Summary"

            ' The index passed to AddDataSourceItem follows the order of the AddDataSource calls
            ' in this block: 1 is the data retriever and 5 is the source set retriever. Adding or
            ' reordering a data source means renumbering the items that follow it.
            ReportView.AddDataSource("UKBRData_DataRetriever")
            ' The data retriever source receives exactly one row, the project's DataRetriever
            ' object, however many source sets or zones the building has.
            ReportView.AddDataSourceItem(1, p.DataRetriever)

            ' This registers data source 2. If the first source set has no elements, or only
            ' elements named "Null", data source 2 stays registered but empty, and the report
            ' still gets its other sources.
            ReportView.AddDataSource("UKBRData_BuildingElement")
            ' Building elements are read only from the first source set, so SourceSets must hold
            ' at least one entry. Elements whose name is the literal text "Null" are left out.
            For Each element As BuildingElement In p.Building.SourceSets(0).BuildingElements
                If element.Name <> "Null" Then
                    ' Rows keep the order of the first source set's BuildingElements collection.
                    ' The report receives the element objects themselves, not copies of selected
                    ' fields.
                    ReportView.AddDataSourceItem(2, element)
                End If
            Next

            ReportView.AddDataSource("UKBRData_WeightedUValueObj")
            ' CalcWeightedUValue is called with Nothing each time this report is prepared. The
            ' returned collection is walked in its own order, so data source 3 follows that order
            ' apart from the skipped door entries.
            Dim uValues As System.Collections.ObjectModel.Collection(Of WeightedUValueObj) = p.Building.CalcWeightedUValue(Nothing)
            For Each uValue As WeightedUValueObj In uValues
                ' The three door types fall into the empty first Case and are skipped. Every other
                ' weighted U-value type, including any type added later, is listed.
                Select Case uValue.Type
                    Case UKBRData.Functions.WeightedUValueObjType.PedestrianDoors, UKBRData.Functions.WeightedUValueObjType.VehicleAccessDoors, UKBRData.Functions.WeightedUValueObjType.HighUsageEntranceDoors
                    Case Else
                        ReportView.AddDataSourceItem(3, uValue)
                End Select
            Next

            ReportView.AddDataSource("UKBRData_Zone")
            ' Zones are gathered from every source set in order, and external zones are left out.
            ' Unlike the building elements above, this covers more than the first set.
            For Each sSet As SourceSet In p.Building.SourceSets
                For Each srcZone As UKBRData.Zone In sSet.Zones
                    If Not srcZone.IsExternal Then
                        ReportView.AddDataSourceItem(4, srcZone)
                    End If
                Next
            Next

            ' One retriever per set comes from p.SourceSetRetriever, called with the set itself.
            ' The project must therefore be able to build a retriever for every set in SourceSets,
            ' or the report fails at this loop.
            ReportView.AddDataSource("UKBRData_SourceSetRetriever")
            For Each sSet As SourceSet In p.Building.SourceSets
                ' One retriever row is added per source set, in the same order as SourceSets.
                ReportView.AddDataSourceItem(5, p.SourceSetRetriever(sSet))
            Next

            ' These three parameters come from the project file and the clock, as in the plant
            ' summary and zone report. Every run report that sets FilePath passes the run
            ' directory instead of the project file path.
            ReportView.AddParameter("FileName", p.ProjectFile.FileName)
            ReportView.AddParameter("FilePath", p.ProjectFile.FilePath)
            ' CStr(Now) formats the date and time with the current culture, so the timestamp text
            ' depends on the machine's regional settings. The same holds for every Timestamp
            ' parameter below.
            ReportView.AddParameter("Timestamp", CStr(Now))
        End If
#End Region

#Region "Plant Summary"
        ' Each project-level block is a separate If, not an ElseIf. Because the three type values
        ' differ, at most one of them does any work for a given call.
        If type = -2 Then
            Dim p As Project = CType(obj, Project)
            ReportView.SetReportType(ReportEnums.ReportType.PlantSummary)
            ReportView.ReportViewer.LocalReport.DisplayName = "UK Building Regulations Studio Plant Summary"

            ' Plant summary rows go to two data sources. System rows go to item 1, registered
            ' here, and plant room rows go to item 2, which is registered only after every system
            ' row has been added.
            ReportView.AddDataSource("CYDAFEN_ReportGenerator_objSysData")

            ' Systems are read in the order of TPDxSource.Systems. Each system's rows all pass the
            ' same sys object, and rows that belong to the system itself rather than to a member
            ' pass Nothing as the member.
            For Each sys As HVACSystem In p.Building.TPDxSource.Systems
                ' The first row for each system carries empty component, property and value text.
                ' The system-level component rows follow it, then the member rows.
                ReportView.AddDataSourceItem(1, New objSysData(sys, Nothing, "", "", ""))

                ' Components held directly on the system are listed here. Components held on each
                ' member are handled by the member logic below, which can collapse identical
                ' members.
                For Each comp As compBase In sys.Components
                    ' Component types not named in this Select add no rows. The same five
                    ' component kinds appear in the system rows, the baseline, the comparison and
                    ' both listing branches below, so a new kind must be added in all five places
                    ' to be reported and compared alike.
                    Select Case comp.ComponentType
                        Case tpdxEnums.ComponentType.CoolCoil
                            ' The cast follows ComponentType, so a component that reports CoolCoil
                            ' must really be a compCoolCoil or CType throws InvalidCastException.
                            ' The same rule holds for every cast in these Selects.
                            Dim coolCoil As compCoolCoil = CType(comp, compCoolCoil)
                            ReportView.AddDataSourceItem(1, New objSysData(sys, Nothing, comp.Name, "Bypass Factor", coolCoil.BypassFactorConv))
                            ReportView.AddDataSourceItem(1, New objSysData(sys, Nothing, comp.Name, "Duty", coolCoil.Duty))
                        ' Radiators and direct electric heaters share the compZoneHeating class
                        ' and produce the same two rows. The Type row tells them apart by the enum
                        ' member name that ToString returns.
                        Case tpdxEnums.ComponentType.Radiator, tpdxEnums.ComponentType.DirectElectric
                            Dim zoneHeating As compZoneHeating = CType(comp, compZoneHeating)
                            ReportView.AddDataSourceItem(1, New objSysData(sys, Nothing, comp.Name, "Duty", zoneHeating.Duty))
                            ReportView.AddDataSourceItem(1, New objSysData(sys, Nothing, comp.Name, "Type", zoneHeating.Type.ToString()))
                        Case tpdxEnums.ComponentType.Exchanger
                            Dim exchanger As compExchanger = CType(comp, compExchanger)
                            ' At system level an exchanger gives a single row, its sensible
                            ' efficiency. Setpoint is not listed here even though it takes part in
                            ' the member comparison below.
                            ReportView.AddDataSourceItem(1, New objSysData(sys, Nothing, comp.Name, "Sensible Efficiency", exchanger.SensibleEfficiencyConv))
                        Case tpdxEnums.ComponentType.Fan
                            Dim fan As compFan = CType(comp, compFan)
                            ' A fan gives two rows, design flow rate and then SFP. The same order
                            ' is used in the baseline keys and in both listing branches, so all
                            ' fan rows read alike.
                            ReportView.AddDataSourceItem(1, New objSysData(sys, Nothing, comp.Name, "Design Flow Rate", fan.FlowRateConv))
                            ReportView.AddDataSourceItem(1, New objSysData(sys, Nothing, comp.Name, "SFP", fan.SFPConv))
                        Case tpdxEnums.ComponentType.HeatCoil
                            Dim heatCoil As compHeatCoil = CType(comp, compHeatCoil)
                            ReportView.AddDataSourceItem(1, New objSysData(sys, Nothing, comp.Name, "Duty", heatCoil.Duty))
                    End Select
                Next

                ' bSame starts True and is only ever turned False, so a system with no members or
                ' one member leaves it True. That is why the collapse test further down also
                ' requires more than one member.
                Dim bSame As Boolean = True
                ' DictComp stays Nothing until the first member is read. That member's values
                ' become the baseline that every later member is compared against. No member is
                ' compared with any other member.
                Dim dictComp As Dictionary(Of String, String) = Nothing
                ' The first pass of this loop builds the baseline from the first member and checks
                ' nothing. Each later pass checks one member against that baseline, and the loop
                ' stops at the first difference.
                For Each member As HVACSystemMember In sys.Members
                    If dictComp Is Nothing Then
                        ' Each key joins the component name and the property label, for example
                        ' "Supply Fan Design Flow Rate". If the first member has two components
                        ' with the same name and type, the same key is added twice and
                        ' Dictionary.Add throws ArgumentException. Component names within a member
                        ' must therefore be distinct.
                        dictComp = New Dictionary(Of String, String)
                        ' Only the five listed component kinds add keys. Components of any other
                        ' type on the first member neither enter the baseline nor affect which
                        ' members count as the same.
                        For Each comp As compBase In member.Components
                            Select Case comp.ComponentType
                                Case tpdxEnums.ComponentType.CoolCoil
                                    Dim coolCoil As compCoolCoil = CType(comp, compCoolCoil)
                                    dictComp.Add(comp.Name & " Bypass Factor", coolCoil.BypassFactorConv)
                                    ' The value is stored in a Dictionary(Of String, String), so
                                    ' it is kept as text. Later members are compared against that
                                    ' text, not against the original value.
                                    dictComp.Add(comp.Name & " Duty", coolCoil.Duty)
                                Case tpdxEnums.ComponentType.Radiator, tpdxEnums.ComponentType.DirectElectric
                                    Dim zoneHeating As compZoneHeating = CType(comp, compZoneHeating)
                                    dictComp.Add(comp.Name & " Duty", zoneHeating.Duty)
                                    ' The Type key holds the enum member name. A member whose zone
                                    ' heating matches in duty but differs in type therefore breaks
                                    ' the match and forces every member to be listed.
                                    dictComp.Add(comp.Name & " Type", zoneHeating.Type.ToString())
                                Case tpdxEnums.ComponentType.Exchanger
                                    Dim exchanger As compExchanger = CType(comp, compExchanger)
                                    dictComp.Add(comp.Name & " Sensible Efficiency", exchanger.SensibleEfficiencyConv)
                                    ' The heat exchanger setpoint takes part in the sameness check
                                    ' even though no report row shows it. Members that differ only
                                    ' in setpoint are therefore listed one by one.
                                    dictComp.Add(comp.Name & " Setpoint", exchanger.SetpointConv)
                                Case tpdxEnums.ComponentType.Fan
                                    Dim fan As compFan = CType(comp, compFan)
                                    dictComp.Add(comp.Name & " Design Flow Rate", fan.FlowRateConv)
                                    dictComp.Add(comp.Name & " SFP", fan.SFPConv)
                                Case tpdxEnums.ComponentType.HeatCoil
                                    Dim heatCoil As compHeatCoil = CType(comp, compHeatCoil)
                                    dictComp.Add(comp.Name & " Duty", heatCoil.Duty)
                            End Select
                        Next
                    Else
                        ' Later members are read through the dictionary indexer, which throws
                        ' KeyNotFoundException for a key that the first member did not produce.
                        ' Every member must have the same component names and types as the first
                        ' member, or this loop fails instead of reporting a difference.
                        For Each comp As compBase In member.Components
                            ' Later members are checked only on the components they hold, each
                            ' looked up by component name and property label. The comparison
                            ' therefore walks the later member's components in that member's own
                            ' order.
                            Select Case comp.ComponentType
                                Case tpdxEnums.ComponentType.CoolCoil
                                    Dim coolCoil As compCoolCoil = CType(comp, compCoolCoil)
                                    ' The baseline is held in a Dictionary(Of String, String), so
                                    ' each check compares the member's value with the text stored
                                    ' for the first member. Two values count as equal only when
                                    ' their string forms match.
                                    If dictComp(comp.Name & " Bypass Factor") <> coolCoil.BypassFactorConv Then
                                        ' Any single differing property turns bSame off, and
                                        ' nothing sets it back. One difference in one member is
                                        ' enough for the system to be listed member by member.
                                        bSame = False
                                    End If
                                    If dictComp(comp.Name & " Duty") <> coolCoil.Duty Then
                                        bSame = False
                                    End If
                                Case tpdxEnums.ComponentType.Radiator, tpdxEnums.ComponentType.DirectElectric
                                    Dim zoneHeating As compZoneHeating = CType(comp, compZoneHeating)
                                    If dictComp(comp.Name & " Duty") <> zoneHeating.Duty Then
                                        bSame = False
                                    End If
                                    ' Both sides of this test are enum member names from ToString.
                                    ' Two members with the same duty but different heating types
                                    ' count as different.
                                    If dictComp(comp.Name & " Type") <> zoneHeating.Type.ToString() Then
                                        bSame = False
                                    End If
                                Case tpdxEnums.ComponentType.Exchanger
                                    Dim exchanger As compExchanger = CType(comp, compExchanger)
                                    If dictComp(comp.Name & " Sensible Efficiency") <> exchanger.SensibleEfficiencyConv Then
                                        bSame = False
                                    End If
                                    If dictComp(comp.Name & " Setpoint") <> exchanger.SetpointConv Then
                                        bSame = False
                                    End If
                                Case tpdxEnums.ComponentType.Fan
                                    Dim fan As compFan = CType(comp, compFan)
                                    If dictComp(comp.Name & " Design Flow Rate") <> fan.FlowRateConv Then
                                        bSame = False
                                    End If
                                    If dictComp(comp.Name & " SFP") <> fan.SFPConv Then
                                        bSame = False
                                    End If
                                Case tpdxEnums.ComponentType.HeatCoil
                                    Dim heatCoil As compHeatCoil = CType(comp, compHeatCoil)
                                    If dictComp(comp.Name & " Duty") <> heatCoil.Duty Then
                                        bSame = False
                                    End If
                            End Select
                        Next
                    End If

                    ' The scan stops at the first mismatch, so once one member differs the
                    ' remaining members are not read at all.
                    If Not bSame Then
                        Exit For
                    End If
                Next

                ' Members collapse into a single block only when every member matched the first
                ' and there are at least two of them. Otherwise the Else branch lists each member
                ' with its own zone rows.
                If bSame And sys.Members.Count > 1 Then
                    ' A zonal system with identical members is reduced to one row holding the
                    ' member count. Its component values are not repeated in the report.
                    If sys.Type = tpdxEnums.SystemType.Zonal Then
                        ' The six-argument objSysData constructor is used with the first member,
                        ' the labels Zone and Count, the member count as text and "System" as the
                        ' sixth argument. For example, three identical zonal members give a single
                        ' row with the value "3".
                        ReportView.AddDataSourceItem(1, New objSysData(sys, sys.Members.First(), "Zone", "Count", sys.Members.Count.ToString(), "System"))
                    Else
                        ' For non-zonal systems with identical members, only the first member's
                        ' components are listed. Each row carries the zone count label, so the
                        ' other members' identical values are not repeated.
                        For Each comp As compBase In sys.Members.First().Components
                            Select Case comp.ComponentType
                                Case tpdxEnums.ComponentType.CoolCoil
                                    Dim coolCoil As compCoolCoil = CType(comp, compCoolCoil)
                                    ' The zone-count label comes from sys.Zones.Count, not from
                                    ' sys.Members.Count. The label shows the system's zone count
                                    ' while the values shown are those of the first member, for
                                    ' example "4 Zones".
                                    ReportView.AddDataSourceItem(1, New objSysData(sys, sys.Members.First(), comp.Name, "Bypass Factor", coolCoil.BypassFactorConv, sys.Zones.Count.ToString() & " Zones"))
                                    ReportView.AddDataSourceItem(1, New objSysData(sys, sys.Members.First(), comp.Name, "Duty", coolCoil.Duty, sys.Zones.Count.ToString() & " Zones"))
                                Case tpdxEnums.ComponentType.Radiator, tpdxEnums.ComponentType.DirectElectric
                                    Dim zoneHeating As compZoneHeating = CType(comp, compZoneHeating)
                                    ReportView.AddDataSourceItem(1, New objSysData(sys, sys.Members.First(), comp.Name, "Duty", zoneHeating.Duty, sys.Zones.Count.ToString() & " Zones"))
                                    ReportView.AddDataSourceItem(1, New objSysData(sys, sys.Members.First(), comp.Name, "Type", zoneHeating.Type.ToString(), sys.Zones.Count.ToString() & " Zones"))
                                Case tpdxEnums.ComponentType.Exchanger
                                    Dim exchanger As compExchanger = CType(comp, compExchanger)
                                    ReportView.AddDataSourceItem(1, New objSysData(sys, sys.Members.First(), comp.Name, "Sensible Efficiency", exchanger.SensibleEfficiencyConv, sys.Zones.Count.ToString() & " Zones"))
                                Case tpdxEnums.ComponentType.Fan
                                    Dim fan As compFan = CType(comp, compFan)
                                    ReportView.AddDataSourceItem(1, New objSysData(sys, sys.Members.First(), comp.Name, "Design Flow Rate", fan.FlowRateConv, sys.Zones.Count.ToString() & " Zones"))
                                    ReportView.AddDataSourceItem(1, New objSysData(sys, sys.Members.First(), comp.Name, "SFP", fan.SFPConv, sys.Zones.Count.ToString() & " Zones"))
                                Case tpdxEnums.ComponentType.HeatCoil
                                    Dim heatCoil As compHeatCoil = CType(comp, compHeatCoil)
                                    ReportView.AddDataSourceItem(1, New objSysData(sys, sys.Members.First(), comp.Name, "Duty", heatCoil.Duty, sys.Zones.Count.ToString() & " Zones"))
                            End Select
                        Next
                    End If
                Else
                    ' This branch runs when members differ or there is only one. Each member gets
                    ' its zone name, area and volume rows first, then one row per reported
                    ' property of each of its components.
                    For Each member As HVACSystemMember In sys.Members
                        ' Member.Zone is read without a Nothing check, so every member listed here
                        ' must have a zone. Name, area and volume rows come before the member's
                        ' component rows.
                        ReportView.AddDataSourceItem(1, New objSysData(sys, member, "Zone", "Name", member.Zone.Name))
                        ReportView.AddDataSourceItem(1, New objSysData(sys, member, "Zone", "Area", member.Zone.AreaConv))
                        ReportView.AddDataSourceItem(1, New objSysData(sys, member, "Zone", "Volume", member.Zone.VolumeConv))

                        ' Component rows follow the member's own component order and use the same
                        ' five kinds and property labels as the system-level rows above.
                        For Each comp As compBase In member.Components
                            Select Case comp.ComponentType
                                Case tpdxEnums.ComponentType.CoolCoil
                                    Dim coolCoil As compCoolCoil = CType(comp, compCoolCoil)
                                    ReportView.AddDataSourceItem(1, New objSysData(sys, member, comp.Name, "Bypass Factor", coolCoil.BypassFactorConv))
                                    ReportView.AddDataSourceItem(1, New objSysData(sys, member, comp.Name, "Duty", coolCoil.Duty))
                                Case tpdxEnums.ComponentType.Radiator, tpdxEnums.ComponentType.DirectElectric
                                    Dim zoneHeating As compZoneHeating = CType(comp, compZoneHeating)
                                    ReportView.AddDataSourceItem(1, New objSysData(sys, member, comp.Name, "Duty", zoneHeating.Duty))
                                    ReportView.AddDataSourceItem(1, New objSysData(sys, member, comp.Name, "Type", zoneHeating.Type.ToString()))
                                Case tpdxEnums.ComponentType.Exchanger
                                    Dim exchanger As compExchanger = CType(comp, compExchanger)
                                    ReportView.AddDataSourceItem(1, New objSysData(sys, member, comp.Name, "Sensible Efficiency", exchanger.SensibleEfficiencyConv))
                                Case tpdxEnums.ComponentType.Fan
                                    Dim fan As compFan = CType(comp, compFan)
                                    ReportView.AddDataSourceItem(1, New objSysData(sys, member, comp.Name, "Design Flow Rate", fan.FlowRateConv))
                                    ReportView.AddDataSourceItem(1, New objSysData(sys, member, comp.Name, "SFP", fan.SFPConv))
                                Case tpdxEnums.ComponentType.HeatCoil
                                    Dim heatCoil As compHeatCoil = CType(comp, compHeatCoil)
                                    ReportView.AddDataSourceItem(1, New objSysData(sys, member, comp.Name, "Duty", heatCoil.Duty))
                            End Select
                        Next
                    Next
                End If
            Next

            ' This is registered after every system row is added, so it is data source 2. Every
            ' plant room row below, including curve points and renewables, goes to item 2.
            ReportView.AddDataSource("CYDAFEN_ReportGenerator_objPlantData")

            ' ICircuit is the zero-based position of the circuit in Plantroom.Circuits and is
            ' passed as text. It is incremented only after the circuit's group rows, so all
            ' component rows, curve points and group rows of one circuit share one index.
            Dim iCircuit As Integer = 0
            ' Circuits are read in Plantroom.Circuits order. Each circuit's position in that order
            ' becomes the index text carried by all of its rows.
            For Each circuit As BaseCircuit In p.Building.TPDxSource.Plantroom.Circuits
                ' Each component is reported according to its kind. A circuit whose components are
                ' all of unlisted kinds still gets its group rows and still takes an index.
                For Each comp As compBase In circuit.Components
                    Select Case comp.ComponentType
                        ' Boiler rows carry the group suffix in the component column. For example,
                        ' a boiler whose GroupType has only the heating bit set appears as "Boiler
                        ' 1 (Heating)" if its name is "Boiler 1".
                        Case tpdxEnums.ComponentType.Boiler
                            Dim boiler As compBoiler = CType(comp, compBoiler)
                            Dim sGroup As String = ""
                            ' Select Case True takes the first case that is true, so the combined
                            ' heating-and-DHW test must stay first. If it were moved down, a
                            ' GroupType with both flags set would match the heating-only case and
                            ' be labelled "(Heating)".
                            Select Case True
                                ' GroupType is tested as bit flags, with 1 shown as heating and 4
                                ' as DHW. For example, 5 gives " (Heating & DHW)", 4 gives "
                                ' (DHW)", and a value with neither bit set leaves sGroup empty so
                                ' no suffix is added.
                                Case (CInt(comp.GroupType) And 1) <> 0 And (CInt(comp.GroupType) And 4) <> 0
                                    sGroup = " (Heating & DHW)"
                                Case (CInt(comp.GroupType) And 1) <> 0
                                    sGroup = " (Heating)"
                                Case (CInt(comp.GroupType) And 4) <> 0
                                    sGroup = " (DHW)"
                            End Select

                            ' Circuit rows pass the circuit name, the circuit index as text, the
                            ' circuit type as an integer, the component label, the property label
                            ' and the value. Every non-curve row in this loop follows that layout.
                            ReportView.AddDataSourceItem(2, New objPlantData(circuit.Name, iCircuit.ToString(), CInt(circuit.Type), comp.Name & sGroup, "Duty", boiler.Duty))
                            ' The control strategy enum is shown by its member name through
                            ' ToString.
                            ReportView.AddDataSourceItem(2, New objPlantData(circuit.Name, iCircuit.ToString(), CInt(circuit.Type), comp.Name & sGroup, "Control Strategy", boiler.ControlStrategy.ToString()))

                            ' ProfileNames is created anew for each boiler. Only profiles of the
                            ' same boiler are renamed, and equal profile names on two different
                            ' boilers stay unchanged.
                            Dim profileNames As New System.Collections.ObjectModel.Collection(Of String)
                            ' Profiles are listed in BoilerProfiles order. Each profile adds its
                            ' own rows and then its curve points before the next profile starts,
                            ' so rows of two profiles never interleave.
                            For Each profile As compBoilerProfile In boiler.BoilerProfiles
                                Dim sProfile As String = profile.Name
                                Dim iCopy As Integer = 1
                                ' Each pass rebuilds the name from the profile's own name with the
                                ' next counter, so the first free suffix wins. For example, three
                                ' profiles named "Main" become "Main", "Main (1)" and "Main (2)".
                                ' If the profiles are "Main", "Main (1)" and "Main", the third
                                ' becomes "Main (2)".
                                While profileNames.Contains(sProfile)
                                    sProfile = profile.Name & " (" & iCopy.ToString() & ")"
                                    iCopy += 1
                                End While
                                ' The unique name is recorded before any rows are written, so
                                ' every row and curve point of this profile uses the same name.
                                profileNames.Add(sProfile)

                                ' The fuel source row is left out when a profile has none. The
                                ' capacity and heat pump rows are always added, so a profile
                                ' always has at least two rows.
                                If profile.FuelSource IsNot Nothing Then
                                    ReportView.AddDataSourceItem(2, New objPlantData(circuit.Name, iCircuit.ToString(), CInt(circuit.Type), comp.Name & sGroup, sProfile & ": Fuel Source", profile.FuelSource.Name))
                                End If
                                ' Capacity is added through ToString. The heat pump row holds
                                ' IsHeatPump as Boolean text, "True" or "False".
                                ReportView.AddDataSourceItem(2, New objPlantData(circuit.Name, iCircuit.ToString(), CInt(circuit.Type), comp.Name & sGroup, sProfile & ": Capacity", profile.Capacity.ToString()))
                                ReportView.AddDataSourceItem(2, New objPlantData(circuit.Name, iCircuit.ToString(), CInt(circuit.Type), comp.Name & sGroup, sProfile & ": Heat Pump", profile.IsHeatPump.ToString()))

                                ' One curve point is added per entry of EfficiencyProfile, in
                                ' profile order, with X as part load and Y as efficiency.
                                For Each pt As ProfilePoint In profile.EfficiencyProfile
                                    ' Curve points use the other objPlantData constructor. They
                                    ' carry the circuit index string and a series name built from
                                    ' the component, group suffix and unique profile name, so each
                                    ' profile's curve stays a separate series.
                                    ReportView.AddDataSourceItem(2, New objPlantData(iCircuit.ToString(), comp.Name & sGroup & ": " & sProfile, "Part Load (%)", pt.X, "Efficiency (%)", pt.Y))
                                Next
                            Next

                        ' Chillers follow the boiler pattern but have no group suffix, no fuel
                        ' source row and no heat pump row. The Control Strategy row holds the
                        ' chiller's Sequence as an enum member name.
                        Case tpdxEnums.ComponentType.Chiller
                            Dim chiller As compChiller = CType(comp, compChiller)
                            ReportView.AddDataSourceItem(2, New objPlantData(circuit.Name, iCircuit.ToString(), CInt(circuit.Type), comp.Name, "Duty", chiller.Duty))
                            ReportView.AddDataSourceItem(2, New objPlantData(circuit.Name, iCircuit.ToString(), CInt(circuit.Type), comp.Name, "Control Strategy", chiller.Sequence.ToString()))

                            ' A fresh name list for each chiller gives the same renaming as for
                            ' boiler profiles. For example, two chiller profiles named "Base"
                            ' become "Base" and "Base (1)", and a profile named "Base" on a second
                            ' chiller stays "Base".
                            Dim profileNames As New System.Collections.ObjectModel.Collection(Of String)
                            For Each profile As compChillerProfile In chiller.ChillerProfiles
                                Dim sProfile As String = profile.Name
                                Dim iCopy As Integer = 1
                                While profileNames.Contains(sProfile)
                                    sProfile = profile.Name & " (" & iCopy.ToString() & ")"
                                    iCopy += 1
                                End While
                                profileNames.Add(sProfile)

                                ' Each chiller profile gives one capacity row and then its curve
                                ' points, which are labelled as COP rather than efficiency.
                                ReportView.AddDataSourceItem(2, New objPlantData(circuit.Name, iCircuit.ToString(), CInt(circuit.Type), comp.Name, sProfile & ": Capacity", profile.Capacity.ToString()))

                                For Each pt As ProfilePoint In profile.EfficiencyProfile
                                    ReportView.AddDataSourceItem(2, New objPlantData(iCircuit.ToString(), comp.Name & ": " & sProfile, "Part Load (%)", pt.X, "COP (%)", pt.Y))
                                Next
                            Next

                        ' CHP rows use the plain component name with no group suffix. They list
                        ' the fuel source when one is set, then duty, heat-to-power ratio, size
                        ' fraction, sizing method and priority, then the efficiency curve.
                        Case tpdxEnums.ComponentType.CHP
                            Dim chp As compCHP = CType(comp, compCHP)
                            If chp.FuelSource IsNot Nothing Then
                                ReportView.AddDataSourceItem(2, New objPlantData(circuit.Name, iCircuit.ToString(), CInt(circuit.Type), comp.Name, "Fuel Source", chp.FuelSource.Name))
                            End If
                            ReportView.AddDataSourceItem(2, New objPlantData(circuit.Name, iCircuit.ToString(), CInt(circuit.Type), comp.Name, "Duty", chp.Duty))
                            ReportView.AddDataSourceItem(2, New objPlantData(circuit.Name, iCircuit.ToString(), CInt(circuit.Type), comp.Name, "Heat:Power Ratio", chp.HeatPowerRatio.ToString()))
                            ReportView.AddDataSourceItem(2, New objPlantData(circuit.Name, iCircuit.ToString(), CInt(circuit.Type), comp.Name, "Size Fraction", chp.SizeFractionConv))
                            ' SizeMethod is shown by its enum member name.
                            ReportView.AddDataSourceItem(2, New objPlantData(circuit.Name, iCircuit.ToString(), CInt(circuit.Type), comp.Name, "Size Based Upon", chp.SizeMethod.ToString()))

                            ' SPriority stays empty unless the circuit is hdcircBoilerCHP or
                            ' trigenCHPAbs and its heating circuit is one of the two port circuit
                            ' classes. The priority row is still added, with empty text.
                            Dim sPriority As String = ""
                            ' Only the combined boiler-and-CHP circuit and the trigeneration
                            ' circuit can set a priority. A CHP on any other circuit type keeps
                            ' the empty priority text.
                            Select Case circuit.Type
                                Case tpdxEnums.CircuitType.HD_BoilerCHP
                                    ' The heating circuit is read as a BaseCircuit and narrowed by
                                    ' its Type before the cast, so a heating circuit of another
                                    ' class is skipped instead of cast.
                                    Dim heatCircuit As BaseCircuit = CType(circuit, hdcircBoilerCHP).HeatingCircuit
                                    Select Case heatCircuit.Type
                                        Case tpdxEnums.CircuitType.H_BoilerCHPPort
                                            ' The single-port heating circuit uses PriorityType,
                                            ' so only Heating and DHW produce text. Any other
                                            ' value of that enum leaves sPriority empty.
                                            Select Case CType(heatCircuit, hcircBoilerCHPPort).Priority
                                                Case tpdxEnums.PriorityType.Heating
                                                    sPriority = "Heating"
                                                Case tpdxEnums.PriorityType.DHW
                                                    sPriority = "DHW"
                                            End Select
                                        Case tpdxEnums.CircuitType.H_BoilerCHP2Port
                                            ' The two-port heating circuit uses
                                            ' TrigenPriorityType, whose six orderings are written
                                            ' out in full. For example, CoolingDHWHeating becomes
                                            ' "Cooling, DHW, Heating".
                                            Select Case CType(heatCircuit, hcircBoilerCHP2Port).Priority
                                                Case tpdxEnums.TrigenPriorityType.CoolingDHWHeating
                                                    sPriority = "Cooling, DHW, Heating"
                                                Case tpdxEnums.TrigenPriorityType.CoolingHeatingDHW
                                                    sPriority = "Cooling, Heating, DHW"
                                                Case tpdxEnums.TrigenPriorityType.DHWCoolingHeating
                                                    sPriority = "DHW, Cooling, Heating"
                                                Case tpdxEnums.TrigenPriorityType.DHWHeatingCooling
                                                    sPriority = "DHW, Heating, Cooling"
                                                Case tpdxEnums.TrigenPriorityType.HeatingCoolingDHW
                                                    sPriority = "Heating, Cooling, DHW"
                                                Case tpdxEnums.TrigenPriorityType.HeatingDHWCooling
                                                    sPriority = "Heating, DHW, Cooling"
                                            End Select
                                    End Select
                                ' The trigeneration circuit repeats the same two priority mappings
                                ' after casting to trigenCHPAbs. The two copies are separate, so a
                                ' new priority value has to be added to both to show in either
                                ' circuit type.
                                Case tpdxEnums.CircuitType.HDC_CHP
                                    Dim heatCircuit As BaseCircuit = CType(circuit, trigenCHPAbs).HeatingCircuit
                                    Select Case heatCircuit.Type
                                        Case tpdxEnums.CircuitType.H_BoilerCHPPort
                                            Select Case CType(heatCircuit, hcircBoilerCHPPort).Priority
                                                Case tpdxEnums.PriorityType.Heating
                                                    sPriority = "Heating"
                                                Case tpdxEnums.PriorityType.DHW
                                                    sPriority = "DHW"
                                            End Select
                                        Case tpdxEnums.CircuitType.H_BoilerCHP2Port
                                            Select Case CType(heatCircuit, hcircBoilerCHP2Port).Priority
                                                Case tpdxEnums.TrigenPriorityType.CoolingDHWHeating
                                                    sPriority = "Cooling, DHW, Heating"
                                                Case tpdxEnums.TrigenPriorityType.CoolingHeatingDHW
                                                    sPriority = "Cooling, Heating, DHW"
                                                Case tpdxEnums.TrigenPriorityType.DHWCoolingHeating
                                                    sPriority = "DHW, Cooling, Heating"
                                                Case tpdxEnums.TrigenPriorityType.DHWHeatingCooling
                                                    sPriority = "DHW, Heating, Cooling"
                                                Case tpdxEnums.TrigenPriorityType.HeatingCoolingDHW
                                                    sPriority = "Heating, Cooling, DHW"
                                                Case tpdxEnums.TrigenPriorityType.HeatingDHWCooling
                                                    sPriority = "Heating, DHW, Cooling"
                                            End Select
                                    End Select
                            End Select

                            ReportView.AddDataSourceItem(2, New objPlantData(circuit.Name, iCircuit.ToString(), CInt(circuit.Type), comp.Name, "Priority", sPriority))

                            ' CHP curve points are named by the component alone. The CHP has one
                            ' efficiency profile here rather than a list of named profiles, so no
                            ' profile name is added.
                            For Each pt As ProfilePoint In chp.EfficiencyProfile
                                ReportView.AddDataSourceItem(2, New objPlantData(iCircuit.ToString(), comp.Name, "Part Load (%)", pt.X, "Efficiency (%)", pt.Y))
                            Next

                        ' A tank gives four fixed rows, height, insulation conductivity,
                        ' insulation thickness and volume, and no curve points.
                        Case tpdxEnums.ComponentType.Tank
                            Dim tank As compTank = CType(comp, compTank)
                            ReportView.AddDataSourceItem(2, New objPlantData(circuit.Name, iCircuit.ToString(), CInt(circuit.Type), comp.Name, "Height", tank.HeightConv))
                            ReportView.AddDataSourceItem(2, New objPlantData(circuit.Name, iCircuit.ToString(), CInt(circuit.Type), comp.Name, "Insulation Conductivity", tank.InsulationConductivityConv))
                            ReportView.AddDataSourceItem(2, New objPlantData(circuit.Name, iCircuit.ToString(), CInt(circuit.Type), comp.Name, "Insulation Thickness", tank.InsulationThicknessConv))
                            ReportView.AddDataSourceItem(2, New objPlantData(circuit.Name, iCircuit.ToString(), CInt(circuit.Type), comp.Name, "Volume", tank.VolumeConv))

                        ' An absorption chiller gives duty and size fraction rows, then curve
                        ' points labelled "Part Load" and "COP", without the percent sign used by
                        ' boiler and chiller curves.
                        Case tpdxEnums.ComponentType.AbsChiller
                            Dim absChiller As compAbsChiller = CType(comp, compAbsChiller)
                            ReportView.AddDataSourceItem(2, New objPlantData(circuit.Name, iCircuit.ToString(), CInt(circuit.Type), comp.Name, "Duty", absChiller.Duty))
                            ReportView.AddDataSourceItem(2, New objPlantData(circuit.Name, iCircuit.ToString(), CInt(circuit.Type), comp.Name, "Size Fraction", absChiller.SizeFraction.ToString()))

                            For Each pt As ProfilePoint In absChiller.EfficiencyProfile
                                ReportView.AddDataSourceItem(2, New objPlantData(iCircuit.ToString(), comp.Name, "Part Load", pt.X, "COP", pt.Y))
                            Next
                    End Select
                Next

                ' Group distribution efficiencies are added after all component rows of the
                ' circuit. Circuit types not named here get no group rows.
                Select Case circuit.Type
                    ' Each case casts the circuit to the class for its Type before reading its
                    ' groups. The Type must agree with the object's class, or CType throws
                    ' InvalidCastException and the plant summary is not built.
                    Case tpdxEnums.CircuitType.C_OneChiller
                        Dim oneChiller As ccircOneChiller = CType(circuit, ccircOneChiller)
                        ReportView.AddDataSourceItem(2, New objPlantData(circuit.Name, iCircuit.ToString(), CInt(circuit.Type), "Cooling Group", "Distribution Efficiency", oneChiller.CoolGroup.DistributionEfficiencyConv))
                    Case tpdxEnums.CircuitType.D_OneBoiler
                        ' A DHW circuit of this type is read as dcircBoilerNoTank and gives a
                        ' single DHW group row.
                        Dim dhwCircuit As dcircBoilerNoTank = CType(circuit, dcircBoilerNoTank)
                        ReportView.AddDataSourceItem(2, New objPlantData(circuit.Name, iCircuit.ToString(), CInt(circuit.Type), "DHW Group", "Distribution Efficiency", dhwCircuit.DHWGroup.DistributionEfficiencyConv))
                    Case tpdxEnums.CircuitType.H_OneBoiler
                        Dim oneBoiler As hcircOneBoiler = CType(circuit, hcircOneBoiler)
                        ReportView.AddDataSourceItem(2, New objPlantData(circuit.Name, iCircuit.ToString(), CInt(circuit.Type), "Heating Group", "Distribution Efficiency", oneBoiler.HeatGroup.DistributionEfficiencyConv))
                    Case tpdxEnums.CircuitType.HD_BoilerTank
                        Dim boilerTank As hdcircBoilerTank = CType(circuit, hdcircBoilerTank)
                        ' The heating circuit is cast directly to hcircOneBoiler. If a circuit of
                        ' this type holds a heating circuit of another class, CType throws
                        ' InvalidCastException and the report is not built. The SHW and trigen
                        ' cases below follow the same rule with their own classes.
                        ReportView.AddDataSourceItem(2, New objPlantData(circuit.Name, iCircuit.ToString(), CInt(circuit.Type), "Heating Group", "Distribution Efficiency", boilerTank.HeatingCircuit.HeatGroup.DistributionEfficiencyConv))
                        ReportView.AddDataSourceItem(2, New objPlantData(circuit.Name, iCircuit.ToString(), CInt(circuit.Type), "DHW Group", "Distribution Efficiency", boilerTank.DHWCircuit.DHWGroup.DistributionEfficiencyConv))
                    Case tpdxEnums.CircuitType.HD_BoilerTankSHW
                        Dim shwCircuit As hdcircBoiler1TankSHW = CType(circuit, hdcircBoiler1TankSHW)
                        ' Solar hot water circuits list four panel rows, the two alpha values,
                        ' maximum efficiency and multiplicity, before the heating and DHW group
                        ' rows.
                        ReportView.AddDataSourceItem(2, New objPlantData(circuit.Name, iCircuit.ToString(), CInt(circuit.Type), "Solar Panel", "Alpha-1", shwCircuit.SHWCircuit.SHWPanel.AlphaOneConv))
                        ReportView.AddDataSourceItem(2, New objPlantData(circuit.Name, iCircuit.ToString(), CInt(circuit.Type), "Solar Panel", "Alpha-2", shwCircuit.SHWCircuit.SHWPanel.AlphaTwoConv))
                        ReportView.AddDataSourceItem(2, New objPlantData(circuit.Name, iCircuit.ToString(), CInt(circuit.Type), "Solar Panel", "Maximum Efficiency", shwCircuit.SHWCircuit.SHWPanel.MaximumEfficiencyConv))
                        ReportView.AddDataSourceItem(2, New objPlantData(circuit.Name, iCircuit.ToString(), CInt(circuit.Type), "Solar Panel", "Multiplication Factor", shwCircuit.SHWCircuit.SHWPanel.Multiplicity.ToString()))
                        ReportView.AddDataSourceItem(2, New objPlantData(circuit.Name, iCircuit.ToString(), CInt(circuit.Type), "Heating Group", "Distribution Efficiency", shwCircuit.HeatingCircuit.HeatGroup.DistributionEfficiencyConv))
                        ReportView.AddDataSourceItem(2, New objPlantData(circuit.Name, iCircuit.ToString(), CInt(circuit.Type), "DHW Group", "Distribution Efficiency", shwCircuit.DHWCircuit.DHWGroup.DistributionEfficiencyConv))
                    ' The two-tank variant lists three panel rows, with no Multiplication Factor
                    ' row, and then the heating and DHW group rows.
                    Case tpdxEnums.CircuitType.HD_Boiler2TankSHW
                        Dim shwCircuit As hdcircBoiler2TankSHW = CType(circuit, hdcircBoiler2TankSHW)
                        ReportView.AddDataSourceItem(2, New objPlantData(circuit.Name, iCircuit.ToString(), CInt(circuit.Type), "Solar Panel", "Alpha-1", shwCircuit.SHWCircuit.SHWPanel.AlphaOneConv))
                        ReportView.AddDataSourceItem(2, New objPlantData(circuit.Name, iCircuit.ToString(), CInt(circuit.Type), "Solar Panel", "Alpha-2", shwCircuit.SHWCircuit.SHWPanel.AlphaTwoConv))
                        ReportView.AddDataSourceItem(2, New objPlantData(circuit.Name, iCircuit.ToString(), CInt(circuit.Type), "Solar Panel", "Maximum Efficiency", shwCircuit.SHWCircuit.SHWPanel.MaximumEfficiencyConv))
                        ReportView.AddDataSourceItem(2, New objPlantData(circuit.Name, iCircuit.ToString(), CInt(circuit.Type), "Heating Group", "Distribution Efficiency", shwCircuit.HeatingCircuit.HeatGroup.DistributionEfficiencyConv))
                        ReportView.AddDataSourceItem(2, New objPlantData(circuit.Name, iCircuit.ToString(), CInt(circuit.Type), "DHW Group", "Distribution Efficiency", shwCircuit.DHWCircuit.DHWGroup.DistributionEfficiencyConv))
                    Case tpdxEnums.CircuitType.HD_BoilerCHP
                        Dim chpCircuit As hdcircBoilerCHP = CType(circuit, hdcircBoilerCHP)
                        ReportView.AddDataSourceItem(2, New objPlantData(circuit.Name, iCircuit.ToString(), CInt(circuit.Type), "Heating Group", "Distribution Efficiency", chpCircuit.HeatingCircuit.HeatGroup.DistributionEfficiencyConv))
                        ReportView.AddDataSourceItem(2, New objPlantData(circuit.Name, iCircuit.ToString(), CInt(circuit.Type), "DHW Group", "Distribution Efficiency", chpCircuit.DHWCircuit.DHWGroup.DistributionEfficiencyConv))
                    ' The trigeneration circuit is the only type that gives three group rows, for
                    ' heating, cooling and DHW in that order.
                    Case tpdxEnums.CircuitType.HDC_CHP
                        Dim trigen As trigenCHPAbs = CType(circuit, trigenCHPAbs)
                        ReportView.AddDataSourceItem(2, New objPlantData(circuit.Name, iCircuit.ToString(), CInt(circuit.Type), "Heating Group", "Distribution Efficiency", trigen.HeatingCircuit.HeatGroup.DistributionEfficiencyConv))
                        ReportView.AddDataSourceItem(2, New objPlantData(circuit.Name, iCircuit.ToString(), CInt(circuit.Type), "Cooling Group", "Distribution Efficiency", trigen.CoolingCircuit.CoolGroup.DistributionEfficiencyConv))
                        ReportView.AddDataSourceItem(2, New objPlantData(circuit.Name, iCircuit.ToString(), CInt(circuit.Type), "DHW Group", "Distribution Efficiency", trigen.DHWCircuit.DHWGroup.DistributionEfficiencyConv))
                End Select

                ' This runs once per circuit, whatever the circuit's type or components. The index
                ' therefore always equals the circuit's position in Circuits, and the renewable
                ' indices below always follow the last circuit.
                iCircuit += 1
            Next

            ' Renewables take indices after the last circuit: turbines use the circuit count and
            ' PV panels use the count plus one. For example, with three circuits (0, 1, 2) every
            ' turbine is indexed 3 and every PV panel 4. All panels of a kind therefore share one
            ' index.
            Dim iTurbineIndex As Integer = iCircuit
            Dim iPVIndex As Integer = iCircuit + 1
            ' One name list covers PV panels and turbines together, so a PV panel and a turbine
            ' with the same name still get distinct labels. The first one keeps the plain name.
            Dim renewableNames As New System.Collections.ObjectModel.Collection(Of String)
            ' Renewables are read in Plantroom.Renewables order. Each gets a name that is unique
            ' among all renewables before any of its rows is added.
            For Each ren As Renewable In p.Building.TPDxSource.Plantroom.Renewables
                Dim sName As String = ren.Name
                Dim iCopy As Integer = 1
                ' A clash appends the first free counter. For example, a PV panel and then a
                ' turbine both named "Roof" become "Roof" and "Roof (1)".
                While renewableNames.Contains(sName)
                    sName = ren.Name & " (" & iCopy.ToString() & ")"
                    iCopy += 1
                End While
                renewableNames.Add(sName)

                ' A renewable of any type other than PV or turbine still records its unique name,
                ' which can push later names to a higher counter, but it adds no rows.
                Select Case ren.Type
                    Case tpdxEnums.RenewableType.PV
                        Dim panel As PVPanel = CType(ren, PVPanel)
                        ' PV rows pass -1 and turbine rows pass -2 where circuit rows pass
                        ' CInt(circuit.Type). The inverter size row always holds the fixed text
                        ' "Sized".
                        ReportView.AddDataSourceItem(2, New objPlantData("Renewables", iPVIndex.ToString(), -1, sName, "AC Inverter Size", "Sized"))
                        ReportView.AddDataSourceItem(2, New objPlantData("Renewables", iPVIndex.ToString(), -1, sName, "Solar Conversion Efficiency", panel.SolarConversionEfficiencyConv))
                        ReportView.AddDataSourceItem(2, New objPlantData("Renewables", iPVIndex.ToString(), -1, sName, "Multiplication Factor", panel.Multiplicity.ToString()))

                        For Each pt As ProfilePoint In panel.EfficiencyProfile
                            ' Each PV curve point pairs irradiance as X with efficiency as Y,
                            ' under the PV index and the unique panel name, so each panel's curve
                            ' is its own series.
                            ReportView.AddDataSourceItem(2, New objPlantData(iPVIndex.ToString(), sName, "Irradiance (W/m²)", pt.X, "Efficiency (%)", pt.Y))
                        Next
                    Case tpdxEnums.RenewableType.Turbine
                        Dim wind As Turbine = CType(ren, Turbine)
                        ' A turbine gives five rows in fixed order, hub height, swept area,
                        ' minimum wind speed, cut-off wind speed and multiplicity, followed by its
                        ' wind speed curve.
                        ReportView.AddDataSourceItem(2, New objPlantData("Renewables", iTurbineIndex.ToString(), -2, sName, "Hub Height", wind.HubHeightConv))
                        ReportView.AddDataSourceItem(2, New objPlantData("Renewables", iTurbineIndex.ToString(), -2, sName, "Swept Area", wind.SweptAreaConv))
                        ReportView.AddDataSourceItem(2, New objPlantData("Renewables", iTurbineIndex.ToString(), -2, sName, "Minimum Wind Speed", wind.MinWindSpeedConv))
                        ReportView.AddDataSourceItem(2, New objPlantData("Renewables", iTurbineIndex.ToString(), -2, sName, "Cut-off Wind Speed", wind.CutoffWindSpeedConv))
                        ReportView.AddDataSourceItem(2, New objPlantData("Renewables", iTurbineIndex.ToString(), -2, sName, "Multiplication Factor", wind.Multiplicity.ToString()))

                        For Each pt As ProfilePoint In wind.EfficiencyProfile
                            ReportView.AddDataSourceItem(2, New objPlantData(iTurbineIndex.ToString(), sName, "Wind Speed (m/s)", pt.X, "Efficiency (%)", pt.Y))
                        Next
                End Select
            Next

            ' The plant summary ends with the same three project parameters as the input summary,
            ' after every plant room and renewable row has been added.
            ReportView.AddParameter("FileName", p.ProjectFile.FileName)
            ReportView.AddParameter("FilePath", p.ProjectFile.FilePath)
            ReportView.AddParameter("Timestamp", CStr(Now))
        End If
#End Region

#Region "Zones & Systems"
        ' Zone assignment takes internal conditions from each source set's TBD file through COM,
        ' and systems and their feeding circuits from the project's TPDx model.
        If type = -3 Then
            Dim p As Project = CType(obj, Project)

            ' Each source set gets its own batch and its own read-only open of its TBD file. Rows
            ' from all sets are added to the same data source 1, so the report lists zones of
            ' every set together.
            For Each sSet As SourceSet In p.Building.SourceSets
                ' A new batch is made for every source set, so no TBD COM object is shared between
                ' sets or reused from an earlier call.
                Dim batch As New tbdBatch(p)

                ' If any set's TBD file cannot be opened read-only, Exit Sub ends the whole
                ' method. Rows already added for earlier sets stay, this set gets no parameters,
                ' and nothing after this point runs.
                If Not FileAccess.TryOpenFileReadOnly(sSet.SourceTBD.FilePath, False) Then
                    Exit Sub
                End If

                ' The file check comes before the COM object is created, so an unreadable file
                ' leaves the method without creating one.
                Retry.RetryAction(AddressOf batch.CreateCOM, 5, 100)
                ' The Try has no Catch. An exception while reading a set still reaches the caller,
                ' but the Finally releases the TBD object first.
                Try
                ' openReadOnly receives the same path that TryOpenFileReadOnly checked just above,
                ' so only a file that passed that check is opened here.
                batch.TBD.openReadOnly(sSet.SourceTBD.FilePath)

                ' These three calls sit inside the source-set loop and repeat for every set, with
                ' the same report type, display name and data source name each time.
                ReportView.SetReportType(ReportEnums.ReportType.ZoneAssignment)
                ReportView.ReportViewer.LocalReport.DisplayName = "UK Building Regulations Studio Zone & Systems"
                ReportView.AddDataSource("CYDAFEN_ReportGenerator_objZoneAssignment")

                ' Every zone of the set gets a row, external zones included. No IsExternal filter
                ' is applied here, unlike in the input summary.
                For Each srcZone As UKBRData.Zone In sSet.Zones
                    ' The zone is matched by GUID in both the TBD building and the TPDx model.
                    ' Zone names are only used for display.
                    Dim tZone As TBD.zone = batch.TBD.Building.FindZoneNoCreate(srcZone.GUID)
                    ' tpdZone is used further down without a Nothing check, so each source zone
                    ' must have a TPDx zone with the same GUID.
                    Dim tpdZone As TPDx.Zone = p.Building.TPDxSource.ZoneByGUID(srcZone.GUID)
                    ' Only the first internal condition of the zone is reported.
                    Dim ic As TBD.InternalCondition = If(tZone IsNot Nothing, tZone.GetIC(0), Nothing)

                    ' "-" stands for any value that cannot be found, so every zone still produces
                    ' a full row.
                    Dim sZone As String = srcZone.Name
                    ' sIC stays "-" when the zone is missing from the TBD building or has no
                    ' internal condition at index 0.
                    Dim sIC As String = "-"
                    Dim sSystem As String = "-"
                    Dim sHeating As String = "-"
                    Dim sCooling As String = "-"

                    If ic IsNot Nothing Then
                        sIC = ic.name
                    End If

                    ' A zone with no system keeps "-" for the system, heating and cooling columns.
                    If tpdZone.System IsNot Nothing Then
                        ' The system name is shown for any system type. Heating and cooling are
                        ' filled only for the types listed in the Select that follows.
                        sSystem = tpdZone.System.Name

                        ' System types not listed here, zonal systems among them, keep "-" in the
                        ' heating and cooling columns even though their system name is shown.
                        Select Case tpdZone.System.Type
                            Case tpdxEnums.SystemType.sysCAVReheat
                                ' The member found by GUID is cast to the member class of this
                                ' system type. When no member matches, the lookup yields Nothing
                                ' and both columns stay "-".
                                Dim member As sysCAVReheatMember = CType(tpdZone.System.FindMemberByGUID(tpdZone.GUID), sysCAVReheatMember)
                                If member IsNot Nothing Then
                                    ' Heating and cooling are each looked up in their own Try. A
                                    ' missing coil, group or circuit on one side leaves "-" in
                                    ' that column without losing the other. Any exception is
                                    ' discarded and the zone is still reported.
                                    Try
                                        ' The heating column names the circuit at the end of the
                                        ' coil, group and circuit chain. A Nothing anywhere along
                                        ' the chain throws, the exception is discarded, and the
                                        ' column keeps "-".
                                        sHeating = member.HeatingCoil.HeatingGroup.Circuit.Name
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        sCooling = member.CoolingCoil.CoolGroup.Circuit.Name
                                    Catch ex As Exception
                                    End Try
                                End If
                            ' Rooftop, terminal, chilled ceiling, displacement, fancoil,
                            ' fan-assisted VAV, mixed mode, VAV and both VRF types follow the same
                            ' two-coil pattern as the reheat case, each with its own member class.
                            Case tpdxEnums.SystemType.sysCAVRooftop
                                Dim member As sysCAVRooftopMember = CType(tpdZone.System.FindMemberByGUID(tpdZone.GUID), sysCAVRooftopMember)
                                If member IsNot Nothing Then
                                    Try
                                        sHeating = member.HeatingCoil.HeatingGroup.Circuit.Name
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        sCooling = member.CoolingCoil.CoolGroup.Circuit.Name
                                    Catch ex As Exception
                                    End Try
                                End If
                            Case tpdxEnums.SystemType.sysCAVTerminal
                                Dim member As sysCAVTerminalMember = CType(tpdZone.System.FindMemberByGUID(tpdZone.GUID), sysCAVTerminalMember)
                                If member IsNot Nothing Then
                                    Try
                                        sHeating = member.HeatingCoil.HeatingGroup.Circuit.Name
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        sCooling = member.CoolingCoil.CoolGroup.Circuit.Name
                                    Catch ex As Exception
                                    End Try
                                End If
                            Case tpdxEnums.SystemType.sysChilledCeilingChilledBeam
                                Dim member As sysChilledCeilingChilledBeamMember = CType(tpdZone.System.FindMemberByGUID(tpdZone.GUID), sysChilledCeilingChilledBeamMember)
                                If member IsNot Nothing Then
                                    Try
                                        sHeating = member.HeatingCoil.HeatingGroup.Circuit.Name
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        sCooling = member.CoolingCoil.CoolGroup.Circuit.Name
                                    Catch ex As Exception
                                    End Try
                                End If
                            Case tpdxEnums.SystemType.sysDisplacementVent
                                Dim member As sysDisplacementVentMember = CType(tpdZone.System.FindMemberByGUID(tpdZone.GUID), sysDisplacementVentMember)
                                If member IsNot Nothing Then
                                    Try
                                        sHeating = member.HeatingCoil.HeatingGroup.Circuit.Name
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        sCooling = member.CoolingCoil.CoolGroup.Circuit.Name
                                    Catch ex As Exception
                                    End Try
                                End If
                            ' Extract-only, mechanical ventilation and natural ventilation members
                            ' all read zone heating instead of coils, each through its own member
                            ' class and with the same radiator rule.
                            Case tpdxEnums.SystemType.sysExtractOnly
                                Dim member As sysExtractOnlyMember = CType(tpdZone.System.FindMemberByGUID(tpdZone.GUID), sysExtractOnlyMember)
                                If member IsNot Nothing Then
                                    Try
                                        ' For systems with zone heating, a radiator reports the
                                        ' circuit that feeds its group, while any other zone
                                        ' heating reports the group's own name. Cooling is never
                                        ' set for these types.
                                        If member.ZoneHeating.ComponentType = tpdxEnums.ComponentType.Radiator Then
                                            sHeating = member.ZoneHeating.Group.Circuit.Name
                                        Else
                                            sHeating = member.ZoneHeating.Group.Name
                                        End If
                                    Catch ex As Exception
                                    End Try
                                End If
                            Case tpdxEnums.SystemType.sysFancoil
                                Dim member As sysFancoilMember = CType(tpdZone.System.FindMemberByGUID(tpdZone.GUID), sysFancoilMember)
                                If member IsNot Nothing Then
                                    Try
                                        sHeating = member.HeatingCoil.HeatingGroup.Circuit.Name
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        sCooling = member.CoolingCoil.CoolGroup.Circuit.Name
                                    Catch ex As Exception
                                    End Try
                                End If
                            ' Heating-only types set only sHeating, so their cooling column always
                            ' shows "-".
                            Case tpdxEnums.SystemType.sysFancoilHeatingOnly
                                Dim member As sysFancoilHeatingOnlyMember = CType(tpdZone.System.FindMemberByGUID(tpdZone.GUID), sysFancoilHeatingOnlyMember)
                                If member IsNot Nothing Then
                                    Try
                                        sHeating = member.HeatingCoil.HeatingGroup.Circuit.Name
                                    Catch ex As Exception
                                    End Try
                                End If
                            Case tpdxEnums.SystemType.sysFATVAV
                                Dim member As sysFATVAVMember = CType(tpdZone.System.FindMemberByGUID(tpdZone.GUID), sysFATVAVMember)
                                If member IsNot Nothing Then
                                    Try
                                        sHeating = member.HeatingCoil.HeatingGroup.Circuit.Name
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        sCooling = member.CoolingCoil.CoolGroup.Circuit.Name
                                    Catch ex As Exception
                                    End Try
                                End If
                            Case tpdxEnums.SystemType.sysMechVent
                                Dim member As sysMechVentMember = CType(tpdZone.System.FindMemberByGUID(tpdZone.GUID), sysMechVentMember)
                                If member IsNot Nothing Then
                                    Try
                                        If member.ZoneHeating.ComponentType = tpdxEnums.ComponentType.Radiator Then
                                            sHeating = member.ZoneHeating.Group.Circuit.Name
                                        Else
                                            sHeating = member.ZoneHeating.Group.Name
                                        End If
                                    Catch ex As Exception
                                    End Try
                                End If
                            ' Recirculating mechanical ventilation reads only its heating coil, so
                            ' its cooling column shows "-", as for the heating-only fancoil.
                            Case tpdxEnums.SystemType.sysMechVentRecirc
                                Dim member As sysMechVentRecircMember = CType(tpdZone.System.FindMemberByGUID(tpdZone.GUID), sysMechVentRecircMember)
                                If member IsNot Nothing Then
                                    Try
                                        sHeating = member.HeatingCoil.HeatingGroup.Circuit.Name
                                    Catch ex As Exception
                                    End Try
                                End If
                            Case tpdxEnums.SystemType.sysMixedMode
                                Dim member As sysMixedModeMember = CType(tpdZone.System.FindMemberByGUID(tpdZone.GUID), sysMixedModeMember)
                                If member IsNot Nothing Then
                                    Try
                                        sHeating = member.HeatingCoil.HeatingGroup.Circuit.Name
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        sCooling = member.CoolingCoil.CoolGroup.Circuit.Name
                                    Catch ex As Exception
                                    End Try
                                End If
                            Case tpdxEnums.SystemType.sysNatVent
                                Dim member As sysNatVentMember = CType(tpdZone.System.FindMemberByGUID(tpdZone.GUID), sysNatVentMember)
                                If member IsNot Nothing Then
                                    Try
                                        If member.ZoneHeating.ComponentType = tpdxEnums.ComponentType.Radiator Then
                                            sHeating = member.ZoneHeating.Group.Circuit.Name
                                        Else
                                            sHeating = member.ZoneHeating.Group.Name
                                        End If
                                    Catch ex As Exception
                                    End Try
                                End If
                            Case tpdxEnums.SystemType.sysVAV
                                Dim member As sysVAVMember = CType(tpdZone.System.FindMemberByGUID(tpdZone.GUID), sysVAVMember)
                                If member IsNot Nothing Then
                                    Try
                                        sHeating = member.HeatingCoil.HeatingGroup.Circuit.Name
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        sCooling = member.CoolingCoil.CoolGroup.Circuit.Name
                                    Catch ex As Exception
                                    End Try
                                End If
                            Case tpdxEnums.SystemType.sysVRF
                                Dim member As sysVRFMember = CType(tpdZone.System.FindMemberByGUID(tpdZone.GUID), sysVRFMember)
                                If member IsNot Nothing Then
                                    Try
                                        sHeating = member.HeatingCoil.HeatingGroup.Circuit.Name
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        sCooling = member.CoolingCoil.CoolGroup.Circuit.Name
                                    Catch ex As Exception
                                    End Try
                                End If
                            Case tpdxEnums.SystemType.sysVRFMechVent
                                Dim member As sysVRFMechVentMember = CType(tpdZone.System.FindMemberByGUID(tpdZone.GUID), sysVRFMechVentMember)
                                If member IsNot Nothing Then
                                    Try
                                        sHeating = member.HeatingCoil.HeatingGroup.Circuit.Name
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        sCooling = member.CoolingCoil.CoolGroup.Circuit.Name
                                    Catch ex As Exception
                                    End Try
                                End If
                        End Select
                    End If

                    ' Rows are added in the set's zone order, with columns in the order zone,
                    ' internal condition, system, heating and cooling.
                    ReportView.AddDataSourceItem(1, New objZoneAssignment(sZone, sIC, sSystem, sHeating, sCooling))
                Next

                ' The TBD COM object is released and the reference cleared before the next source
                ' set creates its own batch, so only one document is open at a time.
                Finally
                FileAccess.ClearCOMObject(batch.TBD)
                batch.TBD = Nothing
                End Try

                ' These parameters are set once per source set with the same values each time.
                ReportView.AddParameter("FileName", p.ProjectFile.FileName)
                ReportView.AddParameter("FilePath", p.ProjectFile.FilePath)
                ReportView.AddParameter("Timestamp", CStr(Now))
            Next
        End If
#End Region

        ' Both flags are per-user registry values and default to False when missing. When a flag
        ' is False, pump or fan auxiliary energy comes from the SBEM totals. When it is True, it
        ' comes from simulated auxiliary results of that component type. Every report below takes
        ' one source or the other for each of pumps and fans, never both, so nothing is counted
        ' twice.
        Dim bPumpCalc As Boolean = CBool(Application.UserAppDataRegistry.GetValue("PumpCalc", False))
        ' GetValue returns the stored object and CBool turns it into a Boolean. A stored value
        ' that CBool cannot convert makes this line throw before any run report is built.
        Dim bFanCalc As Boolean = CBool(Application.UserAppDataRegistry.GetValue("FanCalc", False))

        ' When obj is not a Run, for example a Project for the negative types or the solar gain
        ' report, the cast fails, the exception is discarded and r stays Nothing. Every report
        ' that reads r needs a Run.
        Dim r As Run = Nothing
        Try
            ' This is the only guarded cast. The reports that use r read it without a Nothing
            ' check, so they fail with NullReferenceException unless a Run was passed.
            r = CType(obj, Run)
        Catch

        End Try

        ' Groups 1 to 3 report one building set, and group 4 holds reports that compare the sets
        ' or cover the whole run.
        Select Case group

#Region "Run"
            'Run
            Case 1 To 3
                ' Within groups 1 to 3, types 1 to 9 are the single-set reports, 30 is the solar
                ' gain report and 40 is the renewables report. Any other type adds nothing.
                Select Case type
#Region "EPC Fuel Report"
                    ' The usage report gives one kWh row per end use plus a negative displaced
                    ' electricity row. Each row also carries that category's peak.
                    Case 1
                        ' Types 1 and 2 share this report type and the objTPDGeneric data source.
                        ' Type 1 groups rows by end use and type 2 by fuel source.
                        ReportView.SetReportType(ReportEnums.ReportType.EPCsytheticFuelReport)

                        Dim col As New Collection

                        ' The outer Case admits only 1, 2 and 3, so the group Select below always
                        ' assigns both fs and sSet.
                        Dim fs As FileSet = Nothing
                        Dim sSet As String = ""
                        ' Group 1 selects the actual set, 2 the notional and 3 the reference. The
                        ' label chosen here is reused in the display name and parameters.
                        Select Case group
                            Case 1
                                ' r is read here without a check, so this report throws
                                ' NullReferenceException when obj was not a Run.
                                fs = r.ActualFileSet
                                sSet = "Actual"
                            Case 2
                                fs = r.NotionalFileSet
                                sSet = "Notional"
                            Case 3
                                fs = r.ReferenceFileSet
                                sSet = "Reference"
                        End Select

                        ' The display name and the ReportType parameter both start with the set
                        ' label, for example "Notional Usage Report" and "Notional Building Usage
                        ' Report".
                        ReportView.ReportViewer.LocalReport.DisplayName = sSet & " Usage Report"

                        Dim d_objTPDGenHeating As New objTPDGeneric
                        Dim d_objTPDGenCooling As New objTPDGeneric
                        Dim d_objTPDGenDHW As New objTPDGeneric
                        Dim d_objTPDGenLighting As New objTPDGeneric
                        Dim d_objTPDGenAuxillary As New objTPDGeneric
                        Dim d_objTPDGenDispElec As New objTPDGeneric

                        ' The six colour pairs set here, in this order, are the same pairs the
                        ' fuel report gives its first six fuels.
                        d_objTPDGenHeating.Name = "Heating"
                        d_objTPDGenHeating.Unit = "kWh"
                        d_objTPDGenHeating.ColourA = "Firebrick"
                        d_objTPDGenHeating.ColourB = "IndianRed"

                        d_objTPDGenCooling.Name = "Cooling"
                        d_objTPDGenCooling.Unit = "kWh"
                        d_objTPDGenCooling.ColourA = "SteelBlue"
                        d_objTPDGenCooling.ColourB = "LightSteelBlue"

                        d_objTPDGenDHW.Name = "DHW"
                        d_objTPDGenDHW.Unit = "kWh"
                        d_objTPDGenDHW.ColourA = "Indigo"
                        d_objTPDGenDHW.ColourB = "Thistle"

                        d_objTPDGenLighting.Name = "Lighting"
                        d_objTPDGenLighting.Unit = "kWh"
                        d_objTPDGenLighting.ColourA = "Gold"
                        d_objTPDGenLighting.ColourB = "Khaki"

                        d_objTPDGenAuxillary.Name = "Auxiliary"
                        d_objTPDGenAuxillary.Unit = "kWh"
                        d_objTPDGenAuxillary.ColourA = "OliveDrab"
                        d_objTPDGenAuxillary.ColourB = "YellowGreen"

                        d_objTPDGenDispElec.Name = "Disp. Elec."
                        d_objTPDGenDispElec.Unit = "kWh"
                        d_objTPDGenDispElec.ColourA = "DarkGray"
                        d_objTPDGenDispElec.ColourB = "Gainsboro"

                        ' SBEM fan and pump totals are added only when the matching flag is off.
                        ' The auxiliary loop below adds simulated pump and fan results only when
                        ' the flag is on.
                        If Not bFanCalc Then
                            ' For example, 80,000 Wh of monitored and 20,000 Wh of unmonitored
                            ' SBEM fan energy add 100 kWh when the fan flag is off.
                            d_objTPDGenAuxillary.Value += (fs.ResultSet.SBEMAuxFanMon + fs.ResultSet.SBEMAuxFanNoMon) / 1000
                        End If

                        If Not bPumpCalc Then
                            d_objTPDGenAuxillary.Value += (fs.ResultSet.SBEMAuxPumpMon + fs.ResultSet.SBEMAuxPumpNoMon) / 1000
                        End If

                        ' Dividing by 1000 turns the results into kWh, matching the unit set
                        ' above. This report shows building totals, not values per floor area.
                        For Each result As ResultItem In fs.ResultSet.Heating
                            d_objTPDGenHeating.Value += result.AnnualValue / 1000
                        Next

                        For Each result As ResultItem In fs.ResultSet.Cooling
                            d_objTPDGenCooling.Value += result.AnnualValue / 1000
                        Next

                        For Each result As ResultItem In fs.ResultSet.DHW
                            d_objTPDGenDHW.Value += result.AnnualValue / 1000
                        Next

                        For Each result As ResultItem In fs.ResultSet.Lighting
                            d_objTPDGenLighting.Value += result.AnnualValue / 1000
                        Next

                        For Each result As ResultItem In fs.ResultSet.Auxiliary
                            ' Auxiliary items whose component type is neither pump nor fan add
                            ' nothing to this report.
                            Select Case result.ComponentType
                                Case ResultComponentType.Pump
                                    If bPumpCalc Then
                                        d_objTPDGenAuxillary.Value += result.AnnualValue / 1000
                                    End If
                                Case ResultComponentType.Fan
                                    If bFanCalc Then
                                        d_objTPDGenAuxillary.Value += result.AnnualValue / 1000
                                    End If
                            End Select
                        Next

                        For Each result As ResultItem In fs.ResultSet.DisplacedElectricity
                            ' Displaced electricity is subtracted, so this row is zero or
                            ' negative. It offsets the consumption rows rather than adding to
                            ' them.
                            d_objTPDGenDispElec.Value -= result.AnnualValue / 1000
                        Next

                        ' The GetPeak indices are paired with categories exactly as written: 4 is
                        ' auxiliary and 5 is lighting. The rows are added in a different order
                        ' below, so the pairing must be kept when either list changes.
                        d_objTPDGenHeating.Peak = fs.ResultSet.GetPeak(1)
                        d_objTPDGenCooling.Peak = fs.ResultSet.GetPeak(2)
                        d_objTPDGenDHW.Peak = fs.ResultSet.GetPeak(3)
                        d_objTPDGenAuxillary.Peak = fs.ResultSet.GetPeak(4)
                        d_objTPDGenLighting.Peak = fs.ResultSet.GetPeak(5)
                        d_objTPDGenDispElec.Peak = fs.ResultSet.GetPeak(6)

                        ReportView.AddDataSource("CYDAFEN_ReportGenerator_objTPDGeneric")

                        ' Rows are added in the order heating, cooling, DHW, lighting, auxiliary
                        ' and displaced electricity, which differs from the GetPeak order above.
                        ReportView.AddDataSourceItem(1, d_objTPDGenHeating)
                        ReportView.AddDataSourceItem(1, d_objTPDGenCooling)
                        ReportView.AddDataSourceItem(1, d_objTPDGenDHW)
                        ReportView.AddDataSourceItem(1, d_objTPDGenLighting)
                        ReportView.AddDataSourceItem(1, d_objTPDGenAuxillary)
                        ReportView.AddDataSourceItem(1, d_objTPDGenDispElec)

                        ' FileName is reached through the file set's parent run and that run's
                        ' project. FilePath is the run directory, not the project file path.
                        ReportView.AddParameter("FileName", fs.ParentRun.Parent.ProjectFile.FileName)
                        ReportView.AddParameter("FilePath", fs.ParentRun.RunDirectory)

                        ReportView.AddParameter("AppName", "Tas UK Regulations Studio")
                        ReportView.AddParameter("ReportType", sSet & " Building Usage Report")
                        ' ValueType is "Annual Consumption" for both this usage report and the
                        ' fuel report below.
                        ReportView.AddParameter("ValueType", "Annual Consumption")

#End Region

#Region "EPC Fuel Consumption Report"
                    ' The fuel report gives one row per fuel source of the set's TPDx template,
                    ' holding that fuel's annual consumption in kWh and its peak.
                    Case 2
                        ReportView.SetReportType(ReportEnums.ReportType.EPCsytheticFuelReport)

                        Dim col As New Collection

                        Dim fs As FileSet = Nothing
                        Dim sSet As String = ""

                        Select Case group
                            Case 1
                                fs = r.ActualFileSet
                                sSet = "Actual"
                            Case 2
                                fs = r.NotionalFileSet
                                sSet = "Notional"
                            Case 3
                                fs = r.ReferenceFileSet
                                sSet = "Reference"
                        End Select

                        ReportView.AddDataSource("CYDAFEN_ReportGenerator_objTPDGeneric")

                        ReportView.ReportViewer.LocalReport.DisplayName = sSet & " Fuel Report"

                        ' One row is added per fuel source of the set's plantroom template, in
                        ' template order. The position i decides the colours.
                        For i As Integer = 0 To fs.TPDxTemplate.Plantroom.FuelSources.Count - 1
                            Dim fontFuel As TPDx.FuelSource = fs.TPDxTemplate.Plantroom.FuelSources(i)

                            Dim d_objTPDGen As New objTPDGeneric
                            d_objTPDGen.Name = fontFuel.Name
                            d_objTPDGen.Unit = "kWh"

                            ' Only the first six fuel sources get colours here. A seventh source
                            ' onward keeps whatever colour values a new objTPDGeneric starts with.
                            Select Case i
                                Case 0
                                    d_objTPDGen.ColourA = "Firebrick"
                                    d_objTPDGen.ColourB = "IndianRed"
                                Case 1
                                    d_objTPDGen.ColourA = "SteelBlue"
                                    d_objTPDGen.ColourB = "LightSteelBlue"
                                Case 2
                                    d_objTPDGen.ColourA = "Indigo"
                                    d_objTPDGen.ColourB = "Thistle"
                                Case 3
                                    d_objTPDGen.ColourA = "Gold"
                                    d_objTPDGen.ColourB = "Khaki"
                                Case 4
                                    d_objTPDGen.ColourA = "OliveDrab"
                                    d_objTPDGen.ColourB = "YellowGreen"
                                Case 5
                                    d_objTPDGen.ColourA = "DarkGray"
                                    d_objTPDGen.ColourB = "Gainsboro"
                            End Select

                            ' The annual series is read at index 0 to get the year's single value.
                            d_objTPDGen.Value = CDbl(fs.ResultSet.ConsumptionByFuelSource(fontFuel, ResultTimeStepType.Annual).GetValue(0))
                            ' The peak comes from a separate FuelSourcePeak call for the same fuel
                            ' object used for the consumption value.
                            d_objTPDGen.Peak = fs.ResultSet.FuelSourcePeak(fontFuel)

                            ReportView.AddDataSourceItem(1, d_objTPDGen)
                        Next

                        ReportView.AddParameter("FileName", fs.ParentRun.Parent.ProjectFile.FileName)
                        ReportView.AddParameter("FilePath", fs.ParentRun.RunDirectory)
                        ReportView.AddParameter("AppName", "Tas UK Regulations Studio")
                        ' For example, the actual building gives the ReportType parameter "Actual
                        ' Building Fuel Report".
                        ReportView.AddParameter("ReportType", sSet & " Building Fuel Report")
                        ReportView.AddParameter("ValueType", "Annual Consumption")
#End Region

#Region "Annual Demand Report"
                    ' The annual demand report gives a single row for the set, built from Demand
                    ' items and shown per m² of floor area.
                    Case 3
                        ReportView.SetReportType(ReportEnums.ReportType.EPCAnnualReport)

                        Dim col As New Collection

                        Dim fs As FileSet = Nothing
                        Dim sSet As String = ""

                        Select Case group
                            Case 1
                                fs = r.ActualFileSet
                                sSet = "Actual"
                            Case 2
                                fs = r.NotionalFileSet
                                sSet = "Notional"
                            Case 3
                                fs = r.ReferenceFileSet
                                sSet = "Reference"
                        End Select

                        ReportView.AddDataSource("CYDAFEN_ReportGenerator_objEPCEnergyUse")

                        ReportView.ReportViewer.LocalReport.DisplayName = sSet & " Annual Demand Report"

                        'objEPCEnergyUse
                        Dim d_objEPCEnergyUse As New objEPCEnergyUse
                        ' Every category except displaced electricity is divided by FloorArea at
                        ' the end. Displaced electricity is divided by ShellAndCoreFloorArea and
                        ' only for the actual building.
                        d_objEPCEnergyUse.Area = fs.ResultSet.FloorArea

                        ' The reference building takes its auxiliary energy from the single SBEM
                        ' reference total and ignores both flags. The simulated auxiliary demand
                        ' below is also skipped for group 3.
                        If group = 3 Then
                            d_objEPCEnergyUse.Auxiliary += (fs.ResultSet.SBEMAuxRef / 1000)
                        Else
                            ' Both SBEM totals are worked out before the flags are tested. Each is
                            ' added only when its own flag is off.
                            Dim pumpCons As Double = (fs.ResultSet.SBEMAuxPumpMon + fs.ResultSet.SBEMAuxPumpNoMon) / 1000
                            Dim fanCons As Double = (fs.ResultSet.SBEMAuxFanMon + fs.ResultSet.SBEMAuxFanNoMon) / 1000
                            If Not bFanCalc Then
                                d_objEPCEnergyUse.Auxiliary += fanCons
                            End If
                            If Not bPumpCalc Then
                                d_objEPCEnergyUse.Auxiliary += pumpCons
                            End If
                        End If

                        ' Demand items are sorted into categories by type. Demand types not named
                        ' here are ignored, and auxiliary items other than pumps and fans add
                        ' nothing.
                        For Each r_d As DemandItem In fs.ResultSet.Demand
                            ' Heating, cooling, DHW, lighting and equipment items are added
                            ' directly by their type. Auxiliary items go through the component
                            ' check below.
                            Select Case r_d.type
                                Case DemandType.Heating
                                    d_objEPCEnergyUse.Heating += (r_d.AnnualValue / 1000)
                                Case DemandType.Cooling
                                    d_objEPCEnergyUse.Cooling += (r_d.AnnualValue / 1000)
                                Case DemandType.DHW
                                    d_objEPCEnergyUse.DHW += (r_d.AnnualValue / 1000)
                                Case DemandType.Lighting
                                    d_objEPCEnergyUse.Lighting += (r_d.AnnualValue / 1000)
                                Case DemandType.Auxiliary
                                    Select Case r_d.ComponentType
                                        Case ResultComponentType.Pump
                                            If group <> 3 Then
                                                If bPumpCalc Then
                                                    d_objEPCEnergyUse.Auxiliary += (r_d.AnnualValue / 1000)
                                                End If
                                            End If
                                        Case ResultComponentType.Fan
                                            If group <> 3 Then
                                                If bFanCalc Then
                                                    d_objEPCEnergyUse.Auxiliary += (r_d.AnnualValue / 1000)
                                                End If
                                            End If

                                    End Select
                                ' Equipment appears in this report but not in the type 1 usage
                                ' report, which has no equipment category.
                                Case DemandType.Equipment
                                    d_objEPCEnergyUse.Equipment += (r_d.AnnualValue / 1000)
                            End Select
                        Next

                        ' Only the actual building includes displaced electricity, and this report
                        ' keeps it positive. The comparison reports subtract it.
                        If group = 1 Then
                            For Each result As ResultItem In fs.ResultSet.DisplacedElectricity
                                ' For example, two displaced electricity items of 3,000,000 Wh and
                                ' 1,000,000 Wh add 4,000 kWh to DispElec.
                                d_objEPCEnergyUse.DispElec += (result.AnnualValue / 1000)
                            Next
                        End If

                        ' For example, 150,000 Wh of heating demand becomes 150 kWh, and over 300
                        ' m² that is 0.5 kWh/m². A floor area of zero gives Infinity or NaN,
                        ' because Double division does not throw.
                        d_objEPCEnergyUse.Heating /= d_objEPCEnergyUse.Area
                        d_objEPCEnergyUse.Cooling /= d_objEPCEnergyUse.Area
                        d_objEPCEnergyUse.DHW /= d_objEPCEnergyUse.Area
                        d_objEPCEnergyUse.Lighting /= d_objEPCEnergyUse.Area
                        d_objEPCEnergyUse.Auxiliary /= d_objEPCEnergyUse.Area
                        d_objEPCEnergyUse.Equipment /= d_objEPCEnergyUse.Area

                        If group = 1 Then
                            ' For example, 4,000 kWh of displaced electricity over a shell and
                            ' core area of 800 m² gives 5 kWh/m², while the other categories use
                            ' the full floor area.
                            d_objEPCEnergyUse.DispElec /= fs.ResultSet.ShellAndCoreFloorArea
                        End If

                        ' The annual report holds a single row in data source 1.
                        ReportView.AddDataSourceItem(1, d_objEPCEnergyUse)

                        ReportView.AddParameter("FileName", fs.ParentRun.Parent.ProjectFile.FileName)
                        ReportView.AddParameter("FilePath", fs.ParentRun.RunDirectory)
                        ReportView.AddParameter("Title", sSet & " Annual Demand")
                        ReportView.AddParameter("Units", "Demand (kWh/m²)")
#End Region

#Region "Annual Consumption Report"
                    ' The annual consumption report gives a single row, like the demand report,
                    ' with the same report type and data source. It is titled as consumption and
                    ' uses consumption units.
                    Case 4
                        ReportView.SetReportType(ReportEnums.ReportType.EPCAnnualReport)

                        Dim col As New Collection

                        Dim fs As FileSet = Nothing
                        Dim sSet As String = ""

                        Select Case group
                            Case 1
                                fs = r.ActualFileSet
                                sSet = "Actual"
                            Case 2
                                fs = r.NotionalFileSet
                                sSet = "Notional"
                            Case 3
                                fs = r.ReferenceFileSet
                                sSet = "Reference"
                        End Select

                        ReportView.AddDataSource("CYDAFEN_ReportGenerator_objEPCEnergyUse")

                        ReportView.ReportViewer.LocalReport.DisplayName = sSet & " Annual Consumption Report"

                        'objEPCEnergyUse
                        Dim d_objEPCEnergyUse As New objEPCEnergyUse
                        d_objEPCEnergyUse.Area = fs.ResultSet.FloorArea

                        If group = 3 Then
                            d_objEPCEnergyUse.Auxiliary += (fs.ResultSet.SBEMAuxRef / 1000)
                        Else
                            If Not bPumpCalc Then
                                ' Pump energy is added before fan energy here, the reverse of the
                                ' demand report. The order makes no difference to the sum.
                                d_objEPCEnergyUse.Auxiliary += (fs.ResultSet.SBEMAuxPumpMon + fs.ResultSet.SBEMAuxPumpNoMon) / 1000
                            End If
                            If Not bFanCalc Then
                                d_objEPCEnergyUse.Auxiliary += (fs.ResultSet.SBEMAuxFanMon + fs.ResultSet.SBEMAuxFanNoMon) / 1000
                            End If
                        End If

                        ' Consumption is built from the per-end-use result lists, while the demand
                        ' report reads Demand items. Both use the same auxiliary rules.
                        For Each result As ResultItem In fs.ResultSet.Heating
                            d_objEPCEnergyUse.Heating += (result.AnnualValue / 1000)
                        Next

                        For Each result As ResultItem In fs.ResultSet.Cooling
                            d_objEPCEnergyUse.Cooling += (result.AnnualValue / 1000)
                        Next

                        For Each result As ResultItem In fs.ResultSet.DHW
                            d_objEPCEnergyUse.DHW += (result.AnnualValue / 1000)
                        Next

                        For Each result As ResultItem In fs.ResultSet.Lighting
                            d_objEPCEnergyUse.Lighting += (result.AnnualValue / 1000)
                        Next

                        For Each result As ResultItem In fs.ResultSet.Auxiliary
                            Select Case result.ComponentType
                                Case ResultComponentType.Pump
                                    If group <> 3 Then
                                        If bPumpCalc Then
                                            d_objEPCEnergyUse.Auxiliary += (result.AnnualValue / 1000)
                                        End If
                                    End If
                                Case ResultComponentType.Fan
                                    If group <> 3 Then
                                        If bFanCalc Then
                                            d_objEPCEnergyUse.Auxiliary += (result.AnnualValue / 1000)
                                        End If
                                    End If
                            End Select
                        Next

                        ' Equipment comes from its own result list here. The demand report takes
                        ' it from Demand items of type Equipment instead.
                        For Each result As ResultItem In fs.ResultSet.Equipment
                            d_objEPCEnergyUse.Equipment += (result.AnnualValue / 1000)
                        Next

                        If group = 1 Then
                            For Each result As ResultItem In fs.ResultSet.DisplacedElectricity
                                d_objEPCEnergyUse.DispElec += (result.AnnualValue / 1000)
                            Next
                        End If

                        d_objEPCEnergyUse.Heating /= d_objEPCEnergyUse.Area
                        d_objEPCEnergyUse.Cooling /= d_objEPCEnergyUse.Area
                        d_objEPCEnergyUse.DHW /= d_objEPCEnergyUse.Area
                        d_objEPCEnergyUse.Lighting /= d_objEPCEnergyUse.Area
                        d_objEPCEnergyUse.Auxiliary /= d_objEPCEnergyUse.Area
                        d_objEPCEnergyUse.Equipment /= d_objEPCEnergyUse.Area

                        If group = 1 Then
                            d_objEPCEnergyUse.DispElec /= fs.ResultSet.ShellAndCoreFloorArea
                        End If

                        ReportView.AddDataSourceItem(1, d_objEPCEnergyUse)

                        ReportView.AddParameter("FileName", fs.ParentRun.Parent.ProjectFile.FileName)
                        ReportView.AddParameter("FilePath", fs.ParentRun.RunDirectory)
                        ReportView.AddParameter("Title", sSet & " Annual Consumption")
                        ReportView.AddParameter("Units", "Consumption (kWh/m²)")
#End Region

#Region "Monthly Demand Report"
                    ' The monthly demand report adds 12 rows, one per month. Each row applies the
                    ' annual demand rules to that month's values.
                    Case 5
                        ReportView.SetReportType(ReportEnums.ReportType.EPCMonthlyReport)

                        Dim col As New Collection

                        Dim fs As FileSet = Nothing
                        Dim sSet As String = ""

                        Select Case group
                            Case 1
                                fs = r.ActualFileSet
                                sSet = "Actual"
                            Case 2
                                fs = r.NotionalFileSet
                                sSet = "Notional"
                            Case 3
                                fs = r.ReferenceFileSet
                                sSet = "Reference"
                        End Select

                        ReportView.AddDataSource("CYDAFEN_ReportGenerator_objEPCEnergyUse")

                        ReportView.ReportViewer.LocalReport.DisplayName = sSet & " Monthly Demand Report"

                        ' One row is added per month. The monthly arrays are zero-based, so month
                        ' 1 reads index 0.
                        For month As Integer = 1 To 12
                            'objEPCEnergyUse
                            Dim d_objEPCEnergyUse As New objEPCEnergyUse
                            ' The year 2000 only serves to build a Date. "MMM" gives the current
                            ' culture's abbreviated month name, so the row labels follow the
                            ' machine's language.
                            Dim dateMonth As Date = New Date(2000, month, 1)
                            d_objEPCEnergyUse.Name = Format(dateMonth, "MMM")
                            ' Each month's values are divided by the whole floor area, so the
                            ' twelve monthly rows add up to the annual figure per m².
                            d_objEPCEnergyUse.Area = fs.ResultSet.FloorArea

                            If group = 3 Then
                                ' The reference building's monthly auxiliary comes from the SBEM
                                ' monthly reference array, indexed from zero like every other
                                ' monthly array here.
                                d_objEPCEnergyUse.Auxiliary += (fs.ResultSet.SBEMMonthlyAuxRef(month - 1) / 1000)
                            Else
                                Dim pumpCons As Double = (fs.ResultSet.SBEMMonthlyAuxPumpMon(month - 1) + fs.ResultSet.SBEMMonthlyAuxPumpNoMon(month - 1)) / 1000
                                Dim fanCons As Double = (fs.ResultSet.SBEMMonthlyAuxFanMon(month - 1) + fs.ResultSet.SBEMMonthlyAuxFanNoMon(month - 1)) / 1000
                                If Not bFanCalc Then
                                    d_objEPCEnergyUse.Auxiliary += fanCons
                                End If
                                If Not bPumpCalc Then
                                    d_objEPCEnergyUse.Auxiliary += pumpCons
                                End If
                            End If

                            For Each r_d As DemandItem In fs.ResultSet.Demand
                                Select Case r_d.type
                                    Case DemandType.Heating
                                        ' MonthlyValues(month − 1) holds the item's value for the
                                        ' month, so January reads index 0 and December reads index
                                        ' 11.
                                        d_objEPCEnergyUse.Heating += (r_d.MonthlyValues(month - 1) / 1000)
                                    Case DemandType.Cooling
                                        d_objEPCEnergyUse.Cooling += (r_d.MonthlyValues(month - 1) / 1000)
                                    Case DemandType.DHW
                                        d_objEPCEnergyUse.DHW += (r_d.MonthlyValues(month - 1) / 1000)
                                    Case DemandType.Lighting
                                        d_objEPCEnergyUse.Lighting += (r_d.MonthlyValues(month - 1) / 1000)
                                    Case DemandType.Auxiliary
                                        Select Case r_d.ComponentType
                                            Case ResultComponentType.Pump
                                                If group <> 3 Then
                                                    If bPumpCalc Then
                                                        d_objEPCEnergyUse.Auxiliary += (r_d.MonthlyValues(month - 1) / 1000)
                                                    End If
                                                End If
                                            Case ResultComponentType.Fan
                                                If group <> 3 Then
                                                    If bFanCalc Then
                                                        d_objEPCEnergyUse.Auxiliary += (r_d.MonthlyValues(month - 1) / 1000)
                                                    End If
                                                End If
                                        End Select
                                    Case DemandType.Equipment
                                        d_objEPCEnergyUse.Equipment += (r_d.MonthlyValues(month - 1) / 1000)
                                End Select
                            Next

                            If group = 1 Then
                                For Each result As ResultItem In fs.ResultSet.DisplacedElectricity
                                    ' Displaced electricity for the month is added as a positive
                                    ' value, as in the annual demand report.
                                    d_objEPCEnergyUse.DispElec += (result.MonthlyValues(month - 1) / 1000)
                                Next
                            End If

                            d_objEPCEnergyUse.Heating /= d_objEPCEnergyUse.Area
                            d_objEPCEnergyUse.Cooling /= d_objEPCEnergyUse.Area
                            d_objEPCEnergyUse.DHW /= d_objEPCEnergyUse.Area
                            d_objEPCEnergyUse.Lighting /= d_objEPCEnergyUse.Area
                            d_objEPCEnergyUse.Auxiliary /= d_objEPCEnergyUse.Area
                            d_objEPCEnergyUse.Equipment /= d_objEPCEnergyUse.Area

                            If group = 1 Then
                                d_objEPCEnergyUse.DispElec /= fs.ResultSet.ShellAndCoreFloorArea
                            End If

                            ' Rows are added in month order from January to December, each named
                            ' by its abbreviated month.
                            ReportView.AddDataSourceItem(1, d_objEPCEnergyUse)
                        Next

                        ReportView.AddParameter("FileName", fs.ParentRun.Parent.ProjectFile.FileName)
                        ReportView.AddParameter("FilePath", fs.ParentRun.RunDirectory)
                        ReportView.AddParameter("Title", sSet & " Monthly Demand")
                        ReportView.AddParameter("Units", "Demand (kWh/m²)")
#End Region

#Region "Monthly Consumption Report"
                    ' The monthly consumption report mirrors the monthly demand report but takes
                    ' each month's values from the end-use result lists.
                    Case 6
                        ReportView.SetReportType(ReportEnums.ReportType.EPCMonthlyReport)

                        Dim col As New Collection

                        Dim fs As FileSet = Nothing
                        Dim sSet As String = ""

                        Select Case group
                            Case 1
                                fs = r.ActualFileSet
                                sSet = "Actual"
                            Case 2
                                fs = r.NotionalFileSet
                                sSet = "Notional"
                            Case 3
                                fs = r.ReferenceFileSet
                                sSet = "Reference"
                        End Select

                        ReportView.ReportViewer.LocalReport.DisplayName = sSet & " Monthly Consumption Report"

                        ReportView.AddDataSource("CYDAFEN_ReportGenerator_objEPCEnergyUse")

                        For month As Integer = 1 To 12
                            'objEPCEnergyUse
                            Dim d_objEPCEnergyUse As New objEPCEnergyUse
                            Dim dateMonth As Date = New Date(2000, month, 1)
                            d_objEPCEnergyUse.Name = Format(dateMonth, "MMM")
                            ' Every month divides by the same whole-building floor area, not by a
                            ' monthly figure.
                            d_objEPCEnergyUse.Area = fs.ResultSet.FloorArea

                            If group = 3 Then
                                d_objEPCEnergyUse.Auxiliary += (fs.ResultSet.SBEMMonthlyAuxRef(month - 1) / 1000)
                            Else
                                If Not bPumpCalc Then
                                    d_objEPCEnergyUse.Auxiliary += (fs.ResultSet.SBEMMonthlyAuxPumpMon(month - 1) + fs.ResultSet.SBEMMonthlyAuxPumpNoMon(month - 1)) / 1000
                                End If
                                If Not bFanCalc Then
                                    d_objEPCEnergyUse.Auxiliary += (fs.ResultSet.SBEMMonthlyAuxFanMon(month - 1) + fs.ResultSet.SBEMMonthlyAuxFanNoMon(month - 1)) / 1000
                                End If
                            End If

                            For Each result As ResultItem In fs.ResultSet.Heating
                                d_objEPCEnergyUse.Heating += (result.MonthlyValues(month - 1) / 1000)
                            Next

                            For Each result As ResultItem In fs.ResultSet.Cooling
                                d_objEPCEnergyUse.Cooling += (result.MonthlyValues(month - 1) / 1000)
                            Next

                            For Each result As ResultItem In fs.ResultSet.DHW
                                d_objEPCEnergyUse.DHW += (result.MonthlyValues(month - 1) / 1000)
                            Next

                            For Each result As ResultItem In fs.ResultSet.Lighting
                                d_objEPCEnergyUse.Lighting += (result.MonthlyValues(month - 1) / 1000)
                            Next

                            For Each result As ResultItem In fs.ResultSet.Auxiliary
                                Select Case result.ComponentType
                                    Case ResultComponentType.Pump
                                        If group <> 3 Then
                                            If bPumpCalc Then
                                                d_objEPCEnergyUse.Auxiliary += (result.MonthlyValues(month - 1) / 1000)
                                            End If
                                        End If
                                    Case ResultComponentType.Fan
                                        If group <> 3 Then
                                            If bFanCalc Then
                                                d_objEPCEnergyUse.Auxiliary += (result.MonthlyValues(month - 1) / 1000)
                                            End If
                                        End If
                                End Select
                            Next

                            For Each result As ResultItem In fs.ResultSet.Equipment
                                d_objEPCEnergyUse.Equipment += (result.MonthlyValues(month - 1) / 1000)
                            Next

                            If group = 1 Then
                                For Each result As ResultItem In fs.ResultSet.DisplacedElectricity
                                    d_objEPCEnergyUse.DispElec += (result.MonthlyValues(month - 1) / 1000)
                                Next
                            End If

                            d_objEPCEnergyUse.Heating /= d_objEPCEnergyUse.Area
                            d_objEPCEnergyUse.Cooling /= d_objEPCEnergyUse.Area
                            d_objEPCEnergyUse.DHW /= d_objEPCEnergyUse.Area
                            d_objEPCEnergyUse.Lighting /= d_objEPCEnergyUse.Area
                            d_objEPCEnergyUse.Auxiliary /= d_objEPCEnergyUse.Area
                            d_objEPCEnergyUse.Equipment /= d_objEPCEnergyUse.Area

                            If group = 1 Then
                                d_objEPCEnergyUse.DispElec /= fs.ResultSet.ShellAndCoreFloorArea
                            End If

                            ReportView.AddDataSourceItem(1, d_objEPCEnergyUse)
                        Next

                        ReportView.AddParameter("FileName", fs.ParentRun.Parent.ProjectFile.FileName)
                        ReportView.AddParameter("FilePath", fs.ParentRun.RunDirectory)
                        ReportView.AddParameter("Title", sSet & " Monthly Consumption")
                        ReportView.AddParameter("Units", "Consumption (kWh/m²)")
#End Region

#Region "Hourly Demand Report"
                    ' The hourly demand report reuses the monthly report type, with 8,760 rows
                    ' instead of 12, each labelled by its hour number.
                    Case 7
                        ReportView.SetReportType(ReportEnums.ReportType.EPCMonthlyReport)

                        Dim col As New Collection

                        Dim fs As FileSet = Nothing
                        Dim sSet As String = ""

                        Select Case group
                            Case 1
                                fs = r.ActualFileSet
                                sSet = "Actual"
                            Case 2
                                fs = r.NotionalFileSet
                                sSet = "Notional"
                            Case 3
                                fs = r.ReferenceFileSet
                                sSet = "Reference"
                        End Select

                        ReportView.AddDataSource("CYDAFEN_ReportGenerator_objEPCEnergyUse")

                        ReportView.ReportViewer.LocalReport.DisplayName = sSet & " Hourly Demand Report"

                        ' The loop makes 8,760 rows, one for each hour of a 365-day year (365 ×
                        ' 24). HourlyValues is read at indices 0 to 8759.
                        For hour As Integer = 1 To 8760
                            'objEPCEnergyUse
                            Dim d_objEPCEnergyUse As New objEPCEnergyUse
                            ' Format with an empty format string turns the hour number into plain
                            ' text, for example "1" for the first hour.
                            d_objEPCEnergyUse.Name = Format(hour, "")
                            d_objEPCEnergyUse.Area = fs.ResultSet.FloorArea

                            ' SBEM pump and fan totals have no hourly breakdown and are not added
                            ' here. Only simulated auxiliary values can appear in the hourly rows.
                            For Each r_d As DemandItem In fs.ResultSet.Demand
                                Select Case r_d.type
                                    Case DemandType.Heating
                                        ' Hourly values are not divided by 1000. For example,
                                        ' 5,000 Wh in one hour over 250 m² becomes 20 Wh/m².
                                        d_objEPCEnergyUse.Heating += (r_d.HourlyValues(hour - 1))
                                    Case DemandType.Cooling
                                        d_objEPCEnergyUse.Cooling += (r_d.HourlyValues(hour - 1))
                                    Case DemandType.DHW
                                        d_objEPCEnergyUse.DHW += (r_d.HourlyValues(hour - 1))
                                    Case DemandType.Lighting
                                        d_objEPCEnergyUse.Lighting += (r_d.HourlyValues(hour - 1))
                                    Case DemandType.Auxiliary
                                        Select Case r_d.ComponentType
                                            Case ResultComponentType.Pump
                                                If group <> 3 Then
                                                    If bPumpCalc Then
                                                        d_objEPCEnergyUse.Auxiliary += (r_d.HourlyValues(hour - 1))
                                                    End If
                                                End If
                                            Case ResultComponentType.Fan
                                                If group <> 3 Then
                                                    If bFanCalc Then
                                                        d_objEPCEnergyUse.Auxiliary += (r_d.HourlyValues(hour - 1))
                                                    End If
                                                End If
                                        End Select
                                    Case DemandType.Equipment
                                        d_objEPCEnergyUse.Equipment += (r_d.HourlyValues(hour - 1))
                                End Select
                            Next

                            If group = 1 Then
                                For Each result As ResultItem In fs.ResultSet.DisplacedElectricity
                                    ' Displaced electricity for the hour also stays in Wh and is
                                    ' divided by the shell and core area below.
                                    d_objEPCEnergyUse.DispElec += (result.HourlyValues(hour - 1))
                                Next
                            End If

                            d_objEPCEnergyUse.Heating /= d_objEPCEnergyUse.Area
                            d_objEPCEnergyUse.Cooling /= d_objEPCEnergyUse.Area
                            d_objEPCEnergyUse.DHW /= d_objEPCEnergyUse.Area
                            d_objEPCEnergyUse.Lighting /= d_objEPCEnergyUse.Area
                            d_objEPCEnergyUse.Auxiliary /= d_objEPCEnergyUse.Area
                            d_objEPCEnergyUse.Equipment /= d_objEPCEnergyUse.Area

                            If group = 1 Then
                                d_objEPCEnergyUse.DispElec /= fs.ResultSet.ShellAndCoreFloorArea
                            End If

                            ReportView.AddDataSourceItem(1, d_objEPCEnergyUse)
                        Next

                        ReportView.AddParameter("FileName", fs.ParentRun.Parent.ProjectFile.FileName)
                        ReportView.AddParameter("FilePath", fs.ParentRun.RunDirectory)
                        ReportView.AddParameter("Title", sSet & " Hourly Demand")
                        ' The units are Wh/m² here because hourly values are never divided by
                        ' 1000.
                        ReportView.AddParameter("Units", "Demand (Wh/m²)")

                        ' The warning is always set for the reference building. For the other
                        ' buildings it is set unless both flags are on, because only then is every
                        ' auxiliary value simulated hourly. When both flags are on, no
                        ' SBEMAuxWarning parameter is added at all.
                        If group = 3 Then
                            ReportView.AddParameter("SBEMAuxWarning", "Auxiliary demand for the reference building is not calculated hourly. Please see an annual or monthly report for this data.")
                        ElseIf bPumpCalc And bFanCalc Then

                        Else
                            ReportView.AddParameter("SBEMAuxWarning", "Demand for pumps and fans calculated using the SBEM method is not calculated hourly. Please see an annual or monthly report for this data.")
                        End If
#End Region

#Region "Hourly Consumption Report "
                    ' The hourly consumption report builds the same 8,760 rows from the end-use
                    ' result lists instead of Demand items.
                    Case 8
                        ReportView.SetReportType(ReportEnums.ReportType.EPCMonthlyReport)

                        Dim col As New Collection

                        Dim fs As FileSet = Nothing
                        Dim sSet As String = ""

                        Select Case group
                            Case 1
                                fs = r.ActualFileSet
                                sSet = "Actual"
                            Case 2
                                fs = r.NotionalFileSet
                                sSet = "Notional"
                            Case 3
                                fs = r.ReferenceFileSet
                                sSet = "Reference"
                        End Select

                        ReportView.ReportViewer.LocalReport.DisplayName = sSet & " Hourly Consumption Report"

                        ReportView.AddDataSource("CYDAFEN_ReportGenerator_objEPCEnergyUse")

                        ' Hourly consumption values are not divided by 1000, so the rows are in
                        ' Wh/m², matching the units parameter below.
                        For hour As Integer = 1 To 8760
                            'objEPCEnergyUse
                            Dim d_objEPCEnergyUse As New objEPCEnergyUse
                            ' Hour rows are named 1 to 8,760 as text, so the first row is "1" and
                            ' the last "8760".
                            d_objEPCEnergyUse.Name = Format(hour, "")
                            d_objEPCEnergyUse.Area = fs.ResultSet.FloorArea

                            ' As in the hourly demand report, SBEM auxiliary totals are not added,
                            ' so the warning below tells the reader where those values are.
                            For Each result As ResultItem In fs.ResultSet.Heating
                                d_objEPCEnergyUse.Heating += (result.HourlyValues(hour - 1))
                            Next

                            For Each result As ResultItem In fs.ResultSet.Cooling
                                d_objEPCEnergyUse.Cooling += (result.HourlyValues(hour - 1))
                            Next

                            For Each result As ResultItem In fs.ResultSet.DHW
                                d_objEPCEnergyUse.DHW += (result.HourlyValues(hour - 1))
                            Next

                            For Each result As ResultItem In fs.ResultSet.Lighting
                                d_objEPCEnergyUse.Lighting += (result.HourlyValues(hour - 1))
                            Next

                            For Each result As ResultItem In fs.ResultSet.Auxiliary
                                Select Case result.ComponentType
                                    Case ResultComponentType.Pump
                                        If group <> 3 Then
                                            If bPumpCalc Then
                                                d_objEPCEnergyUse.Auxiliary += (result.HourlyValues(hour - 1))
                                            End If
                                        End If
                                    Case ResultComponentType.Fan
                                        If group <> 3 Then
                                            If bFanCalc Then
                                                d_objEPCEnergyUse.Auxiliary += (result.HourlyValues(hour - 1))
                                            End If
                                        End If
                                End Select
                            Next

                            For Each result As ResultItem In fs.ResultSet.Equipment
                                d_objEPCEnergyUse.Equipment += (result.HourlyValues(hour - 1))
                            Next

                            If group = 1 Then
                                For Each result As ResultItem In fs.ResultSet.DisplacedElectricity
                                    d_objEPCEnergyUse.DispElec += (result.HourlyValues(hour - 1))
                                Next
                            End If

                            d_objEPCEnergyUse.Heating /= d_objEPCEnergyUse.Area
                            d_objEPCEnergyUse.Cooling /= d_objEPCEnergyUse.Area
                            d_objEPCEnergyUse.DHW /= d_objEPCEnergyUse.Area
                            d_objEPCEnergyUse.Lighting /= d_objEPCEnergyUse.Area
                            d_objEPCEnergyUse.Auxiliary /= d_objEPCEnergyUse.Area
                            d_objEPCEnergyUse.Equipment /= d_objEPCEnergyUse.Area

                            If group = 1 Then
                                d_objEPCEnergyUse.DispElec /= fs.ResultSet.ShellAndCoreFloorArea
                            End If

                            ReportView.AddDataSourceItem(1, d_objEPCEnergyUse)
                        Next

                        ReportView.AddParameter("FileName", fs.ParentRun.Parent.ProjectFile.FileName)
                        ReportView.AddParameter("FilePath", fs.ParentRun.RunDirectory)
                        ReportView.AddParameter("Title", sSet & " Hourly Consumption")
                        ReportView.AddParameter("Units", "Consumption (Wh/m²)")

                        If group = 3 Then
                            ReportView.AddParameter("SBEMAuxWarning", "Auxiliary consumption for the reference building is not calculated hourly. Please see an annual or monthly report for this data.")
                        ElseIf bPumpCalc And bFanCalc Then

                        Else
                            ReportView.AddParameter("SBEMAuxWarning", "Consumption for pumps and fans calculated using the SBEM method is not calculated hourly. Please see an annual or monthly report for this data.")
                        End If
#End Region

#Region "EPC Annual Emissions Report"
                    ' The annual CO2 report chooses the analysis kind and the lighting and power
                    ' fractions from the group before any result is read.
                    Case 9
                        ReportView.SetReportType(ReportEnums.ReportType.EPCAnnualReport)

                        Dim col As New Collection

                        Dim fs As FileSet = Nothing
                        Dim sSet As String = ""
                        Dim ecoPower As Double
                        Dim ecoLight As Double
                        Dim ecoFossil As Double
                        Dim ecoElec As Double
                        ' eco is set by the group Select below and passed to every GetFuelFactor
                        ' call in this report.
                        Dim eco As epcAnalysis

                        Select Case group
                            Case 1
                                fs = r.ActualFileSet
                                eco = epcAnalysis.Actual
                                sSet = "Actual"
                                ' For the actual building, the two fractions are one minus the
                                ' run's lighting and power management factors. The notional
                                ' building uses fixed fractions, and the reference building uses
                                ' zero.
                                ecoLight = 1 - fs.ParentRun.ActualLightingManagementFactor
                                ' For example, a lighting management factor of 0.9 and a power
                                ' management factor of 0.95 give ecoLight 0.1 and ecoPower 0.05,
                                ' so ecoElec is 0.85 and ecoFossil 0.95.
                                ecoPower = 1 - fs.ParentRun.ActualPowerManagementFactor
                            Case 2
                                fs = r.NotionalFileSet
                                eco = epcAnalysis.Notional
                                sSet = "Notional"
                                ecoLight = 0.05
                                ecoPower = 0.025
                            Case 3
                                fs = r.ReferenceFileSet
                                eco = epcAnalysis.Reference
                                sSet = "Reference"
                                ecoLight = 0.0
                                ecoPower = 0.0
                        End Select

                        ' For the notional building, ecoElec = 1 − (0.025 + 0.05) = 0.925 and
                        ' ecoFossil = 1 − 0.025 = 0.975. For the reference building both are 1, so
                        ' lighting and equipment CO2 are not reduced.
                        ecoElec = 1 - (ecoPower + ecoLight)
                        ecoFossil = 1 - ecoPower

                        ReportView.ReportViewer.LocalReport.DisplayName = sSet & " Annual CO2 Report"

                        ReportView.AddDataSource("CYDAFEN_ReportGenerator_objEPCEnergyUse")
                        'objEPCEnergyUse
                        Dim d_objEPCEnergyUse As New objEPCEnergyUse
                        d_objEPCEnergyUse.Area = fs.ResultSet.FloorArea

                        ' Each CO2 figure is the energy in kWh times the fuel's CO2Factor times
                        ' the factor from GetFuelFactor. Dividing by area at the end gives kg/m².
                        Dim factor As Double = 0
                        If group = 3 Then
                            ' The SBEM reference total has no fuel of its own, so it uses the fuel
                            ' of the first auxiliary result and passes 1 as the last argument.
                            ' fs.ResultSet.Auxiliary must hold at least one item.
                            factor = fs.ResultSet.GetFuelFactor(eco, fs.ResultSet.Auxiliary(0).FuelSource.Type = tpdxEnums.FuelType.GridSuppliedElectricity, False, 1)
                            ' For example, an SBEM reference total of 1,000,000 Wh with a CO2
                            ' factor of 0.5 and a fuel factor of 1 adds 500 kg before the area
                            ' division.
                            d_objEPCEnergyUse.Auxiliary += (fs.ResultSet.SBEMAuxRef / 1000) * fs.ResultSet.Auxiliary(0).FuelSource.CO2Factor * factor
                        Else
                            For Each result As ResultItem In fs.ResultSet.Auxiliary
                                ' Simulated pump and fan results always pass True as the electric
                                ' argument, whatever fuel source they carry.
                                If (bFanCalc And result.ComponentType = ResultComponentType.Fan) Or (bPumpCalc And result.ComponentType = ResultComponentType.Pump) Then
                                    factor = fs.ResultSet.GetFuelFactor(eco, True, result.HVACMonitoring, ecoPower)
                                    ' For example, a fan result of 2,000,000 Wh with a CO2 factor
                                    ' of 0.5 and a fuel factor of 0.9 adds 2,000 × 0.5 × 0.9 = 900
                                    ' kg.
                                    d_objEPCEnergyUse.Auxiliary += result.AnnualValue / 1000 * result.FuelSource.CO2Factor * factor
                                End If
                            Next
                            ' The SBEM totals are split into unmonitored and monitored parts so
                            ' each part gets its own factor: False for the unmonitored part and
                            ' True for the monitored one. Both parts use the fuel of the first
                            ' auxiliary result.
                            If Not bPumpCalc Then
                                factor = fs.ResultSet.GetFuelFactor(eco, fs.ResultSet.Auxiliary(0).FuelSource.Type = tpdxEnums.FuelType.GridSuppliedElectricity, False, ecoPower)
                                d_objEPCEnergyUse.Auxiliary += fs.ResultSet.SBEMAuxPumpNoMon / 1000 * fs.ResultSet.Auxiliary(0).FuelSource.CO2Factor * factor
                                factor = fs.ResultSet.GetFuelFactor(eco, fs.ResultSet.Auxiliary(0).FuelSource.Type = tpdxEnums.FuelType.GridSuppliedElectricity, True, ecoPower)
                                d_objEPCEnergyUse.Auxiliary += fs.ResultSet.SBEMAuxPumpMon / 1000 * fs.ResultSet.Auxiliary(0).FuelSource.CO2Factor * factor
                            End If
                            If Not bFanCalc Then
                                factor = fs.ResultSet.GetFuelFactor(eco, fs.ResultSet.Auxiliary(0).FuelSource.Type = tpdxEnums.FuelType.GridSuppliedElectricity, False, ecoPower)
                                d_objEPCEnergyUse.Auxiliary += fs.ResultSet.SBEMAuxFanNoMon / 1000 * fs.ResultSet.Auxiliary(0).FuelSource.CO2Factor * factor
                                factor = fs.ResultSet.GetFuelFactor(eco, fs.ResultSet.Auxiliary(0).FuelSource.Type = tpdxEnums.FuelType.GridSuppliedElectricity, True, ecoPower)
                                d_objEPCEnergyUse.Auxiliary += fs.ResultSet.SBEMAuxFanMon / 1000 * fs.ResultSet.Auxiliary(0).FuelSource.CO2Factor * factor
                            End If
                        End If

                        For Each result As ResultItem In fs.ResultSet.Heating
                            ' The electric argument is whether the result's fuel is grid-supplied
                            ' electricity, the monitoring argument comes from the result itself,
                            ' and ecoPower comes from the set.
                            factor = fs.ResultSet.GetFuelFactor(eco, result.FuelSource.Type = tpdxEnums.FuelType.GridSuppliedElectricity, result.HVACMonitoring, ecoPower)
                            d_objEPCEnergyUse.Heating += result.AnnualValue / 1000 * result.FuelSource.CO2Factor * factor
                        Next

                        For Each result As ResultItem In fs.ResultSet.Cooling
                            factor = fs.ResultSet.GetFuelFactor(eco, result.FuelSource.Type = tpdxEnums.FuelType.GridSuppliedElectricity, result.HVACMonitoring, ecoPower)
                            d_objEPCEnergyUse.Cooling += result.AnnualValue / 1000 * result.FuelSource.CO2Factor * factor
                        Next

                        For Each result As ResultItem In fs.ResultSet.DHW
                            factor = fs.ResultSet.GetFuelFactor(eco, result.FuelSource.Type = tpdxEnums.FuelType.GridSuppliedElectricity, result.HVACMonitoring, ecoPower)
                            d_objEPCEnergyUse.DHW += result.AnnualValue / 1000 * result.FuelSource.CO2Factor * factor
                        Next

                        For Each result As ResultItem In fs.ResultSet.Lighting
                            ' Lighting is scaled by ecoElec and equipment by ecoFossil instead of
                            ' a GetFuelFactor result, so their factors depend only on the set
                            ' chosen above.
                            d_objEPCEnergyUse.Lighting += result.AnnualValue / 1000 * result.FuelSource.CO2Factor * ecoElec
                        Next

                        For Each result As ResultItem In fs.ResultSet.Equipment
                            ' Equipment is weighted by ecoFossil whatever fuel it uses, for
                            ' example 0.975 for the notional building.
                            d_objEPCEnergyUse.Equipment += result.AnnualValue / 1000 * result.FuelSource.CO2Factor * ecoFossil
                        Next

                        If group = 1 Then
                            For Each result As ResultItem In fs.ResultSet.DisplacedElectricity
                                ' Displaced electricity from CHP gets a fuel factor with 1 as the
                                ' last argument, while PV and turbines use a factor of 1. This
                                ' report adds the result as a positive value.
                                If result.ComponentType = ResultComponentType.CHP Then
                                    factor = fs.ResultSet.GetFuelFactor(eco, False, result.HVACMonitoring, 1)
                                Else
                                    factor = 1
                                End If
                                d_objEPCEnergyUse.DispElec += result.AnnualValue / 1000 * result.FuelSource.CO2Factor * factor
                            Next
                        End If

                        d_objEPCEnergyUse.Heating /= d_objEPCEnergyUse.Area
                        d_objEPCEnergyUse.Cooling /= d_objEPCEnergyUse.Area
                        d_objEPCEnergyUse.DHW /= d_objEPCEnergyUse.Area
                        d_objEPCEnergyUse.Lighting /= d_objEPCEnergyUse.Area
                        d_objEPCEnergyUse.Auxiliary /= d_objEPCEnergyUse.Area
                        d_objEPCEnergyUse.Equipment /= d_objEPCEnergyUse.Area

                        If group = 1 Then
                            d_objEPCEnergyUse.DispElec /= fs.ResultSet.ShellAndCoreFloorArea
                        End If

                        ReportView.AddDataSourceItem(1, d_objEPCEnergyUse)

                        ReportView.AddParameter("FileName", fs.ParentRun.Parent.ProjectFile.FileName)
                        ReportView.AddParameter("FilePath", fs.ParentRun.RunDirectory)
                        ReportView.AddParameter("Title", sSet & " Annual CO2 Emissions")
                        ' The units parameter is kg/m², matching the division of CO2 in kg by
                        ' floor area.
                        ReportView.AddParameter("Units", "CO2 (kg/m²)")
#End Region

#Region "Solar gain report"
                    Case 30
                        ' This report reads obj as a Project even though it sits among the run
                        ' reports. r is therefore Nothing here and is not used.
                        Dim p As Project = CType(obj, Project)

                        ReportView.SetReportType(ReportEnums.ReportType.SolarGainReport)

                        Dim col As New Collection

                        ' The solar gain report adds one row to data source 1 per zone of every
                        ' source set. Facade length comes from each set's TBD file and every other
                        ' value from the source zone.
                        ReportView.AddDataSource("CYDAFEN_ReportGenerator_objSolarGain")

                        ReportView.ReportViewer.LocalReport.DisplayName = "Solar Gain Report"

                        ' Each set opens its own TBD file and COM batch, as in the zone assignment
                        ' report.
                        For Each sSet As SourceSet In p.Building.SourceSets

                            Dim batch As New tbdBatch(p)

                            ' When a TBD file cannot be opened, the method ends here. Rows already
                            ' added for earlier sets stay, and no parameter is set.
                            If Not FileAccess.TryOpenFileReadOnly(sSet.SourceTBD.FilePath, False) Then
                                Exit Sub
                            End If

                            Retry.RetryAction(AddressOf batch.CreateCOM, 5, 100)
                            ' The open and the zone loop are not wrapped in Try and Finally here,
                            ' so the release below runs once the loop for the set has finished.
                            batch.TBD.openReadOnly(sSet.SourceTBD.FilePath)

                            For Each srcZone As UKBRData.Zone In sSet.Zones

                                ' tZone.facadeLength is read without a Nothing check, so every
                                ' source zone must exist in the set's TBD building.
                                Dim tZone As TBD.zone = batch.TBD.Building.FindZoneNoCreate(srcZone.GUID)

                                Dim dUseGlareSourceSolar As Double = 0

                                ' This is the percentage by which the actual solar gain exceeds
                                ' the limit. For example, 120 against a limit of 100 gives 20, and
                                ' 80 gives −20. A limit of zero gives Infinity or NaN.
                                dUseGlareSourceSolar = ((srcZone.ActualSolarGain / srcZone.SolarLimit) - 1) * 100

                                Dim dDaylightFactor As Double

                                ' The user-entered daylight factor replaces the design value only
                                ' when its flag is set.
                                If srcZone.bUserDaylightFactor Then
                                    dDaylightFactor = srcZone.UserDaylightFactor
                                Else
                                    dDaylightFactor = srcZone.DesignDaylightFactor
                                End If

                                ' Math.Round with two digits rounds midpoint values to the even
                                ' neighbour by default. TopLitSideLit is passed as its integer
                                ' value.
                                ReportView.AddDataSourceItem(1, New objSolarGain(srcZone.Name, tZone.facadeLength, srcZone.Area, CType(srcZone.TopLitSideLit, Integer), srcZone.ActualSolarGain, srcZone.SolarLimit, srcZone.InternalBlinds, srcZone.bSolarGainCheck, dUseGlareSourceSolar, Math.Round(dDaylightFactor, 2)))

                            Next

                            ' Each set's TBD COM object is released before the next set opens its
                            ' own.
                            FileAccess.ClearCOMObject(batch.TBD)

                            batch.TBD = Nothing

                        Next

                        ReportView.AddParameter("FileName", p.ProjectFile.FileName)
                        ReportView.AddParameter("FilePath", p.ProjectFile.FilePath)
                        ' The weather file enum is passed as the text that
                        ' Functions.WeatherFileEnumToBRUKLString gives for it.
                        ReportView.AddParameter("WeatherFile", Functions.WeatherFileEnumToBRUKLString(p.Building.WeatherFile))
#End Region

#Region "Renewables Report"
                    ' The renewables report gives a single row with PV, wind turbine, CHP and
                    ' solar hot water output per m² for the actual building.
                    Case 40
                        ReportView.SetReportType(ReportEnums.ReportType.EnergeiaSBEM1_2Renewables)

                        ReportView.ReportViewer.LocalReport.DisplayName = "Renewables Report"
                        Dim col As New Collection

                        ' This report always reads the actual file set, whatever the group. Only
                        ' group 1 adds anything, so groups 2 and 3 produce all-zero rows, or NaN
                        ' when the area is zero.
                        Dim fs As FileSet = r.ActualFileSet

                        ReportView.AddDataSource("CYDAFEN_ReportGenerator_objEPCRenewables")

                        Dim d_objEPCRenewables As New objEPCRenewables
                        ' All four renewable figures are divided by ShellAndCoreFloorArea, not by
                        ' FloorArea.
                        d_objEPCRenewables.Area = fs.ResultSet.ShellAndCoreFloorArea

                        If group = 1 Then '  Actual
                            ' PV, turbine and CHP figures come from displaced electricity, and
                            ' solar hot water from the solar panel results. Other component types
                            ' are ignored.
                            For Each result As ResultItem In fs.ResultSet.DisplacedElectricity
                                Select Case result.ComponentType
                                    Case ResultComponentType.PVPanel
                                        ' For example, PV results of 6,000,000 Wh and 3,000,000 Wh
                                        ' add 9,000 kWh, and over 450 m² of shell and core area
                                        ' that becomes 20 kWh/m².
                                        d_objEPCRenewables.PV += result.AnnualValue / 1000
                                    Case ResultComponentType.Turbine
                                        d_objEPCRenewables.Turbines += result.AnnualValue / 1000
                                    Case ResultComponentType.CHP
                                        d_objEPCRenewables.CHP += result.AnnualValue / 1000
                                End Select
                            Next

                            For Each result As ResultItem In fs.ResultSet.SolarPanel
                                ' Solar hot water output is read from the SolarPanel results, not
                                ' from displaced electricity.
                                d_objEPCRenewables.SHW += result.AnnualValue / 1000
                            Next
                        End If

                        d_objEPCRenewables.PV /= d_objEPCRenewables.Area
                        d_objEPCRenewables.SHW /= d_objEPCRenewables.Area
                        d_objEPCRenewables.Turbines /= d_objEPCRenewables.Area
                        d_objEPCRenewables.CHP /= d_objEPCRenewables.Area

                        ReportView.AddDataSourceItem(1, d_objEPCRenewables)

                        ReportView.AddParameter("FileName", fs.ParentRun.Parent.ProjectFile.FileName)
                        ReportView.AddParameter("FilePath", fs.ParentRun.RunDirectory)
#End Region

                End Select

#End Region

#Region "Comparison"
            ' Group 4 reports read all three file sets of r, or r's project, rather than a single
            ' building set.
            Case 4
                Select Case type
#Region "Consumption Comparison Report"
                    ' The consumption comparison gives one row per set, named Actual, Notional or
                    ' Reference, built with the annual consumption rules.
                    Case 1
                        ReportView.SetReportType(ReportEnums.ReportType.EPCConsumptionComparison)
                        ReportView.ReportViewer.LocalReport.DisplayName = "Consumption Comparison Report"

                        ' The reference row is added only when the reference set has results.
                        ' r.ReferenceFileSet must not be Nothing, because its ResultSet is read
                        ' directly.
                        Dim iSets As Integer = 2
                        If r.ReferenceFileSet.ResultSet IsNot Nothing Then
                            iSets = 3
                        End If

                        ' Pass 1 is the actual building, 2 the notional and 3 the reference. Each
                        ' pass adds one row named after its set to data source 1.
                        For i As Integer = 1 To iSets
                            Dim col As New Collection

                            Dim fs As FileSet = Nothing

                            ' AddDataSource runs once per pass, with the same name each time.
                            ReportView.AddDataSource("CYDAFEN_ReportGenerator_objEPCEnergyUse")

                            ' A new energy-use object is created for each pass, so no value
                            ' carries over from one set to the next.
                            Dim d_objEPCEnergyUse As New objEPCEnergyUse

                            Select Case i
                                Case 1
                                    fs = r.ActualFileSet
                                    d_objEPCEnergyUse.Name = "Actual"
                                Case 2
                                    fs = r.NotionalFileSet
                                    d_objEPCEnergyUse.Name = "Notional"
                                Case 3
                                    fs = r.ReferenceFileSet
                                    d_objEPCEnergyUse.Name = "Reference"
                            End Select

                            ' Each pass divides by its own set's floor area, so every row is per
                            ' m² of that building.
                            d_objEPCEnergyUse.Area = fs.ResultSet.FloorArea

                            If i = 3 Then
                                d_objEPCEnergyUse.Auxiliary += (fs.ResultSet.SBEMAuxRef / 1000)
                            Else
                                If Not bPumpCalc Then
                                    d_objEPCEnergyUse.Auxiliary += (fs.ResultSet.SBEMAuxPumpMon + fs.ResultSet.SBEMAuxPumpNoMon) / 1000
                                End If
                                If Not bFanCalc Then
                                    d_objEPCEnergyUse.Auxiliary += (fs.ResultSet.SBEMAuxFanMon + fs.ResultSet.SBEMAuxFanNoMon) / 1000
                                End If
                            End If

                            For Each result As ResultItem In fs.ResultSet.Heating
                                d_objEPCEnergyUse.Heating += (result.AnnualValue / 1000)
                            Next

                            For Each result As ResultItem In fs.ResultSet.Cooling
                                d_objEPCEnergyUse.Cooling += (result.AnnualValue / 1000)
                            Next

                            For Each result As ResultItem In fs.ResultSet.DHW
                                d_objEPCEnergyUse.DHW += (result.AnnualValue / 1000)
                            Next

                            For Each result As ResultItem In fs.ResultSet.Lighting
                                d_objEPCEnergyUse.Lighting += (result.AnnualValue / 1000)
                            Next

                            ' The reference pass takes auxiliary energy only from the SBEM
                            ' reference total added above. Simulated pumps and fans are skipped
                            ' for it.
                            If i < 3 Then
                                For Each result As ResultItem In fs.ResultSet.Auxiliary
                                    Select Case result.ComponentType
                                        Case ResultComponentType.Pump
                                            If bPumpCalc Then
                                                d_objEPCEnergyUse.Auxiliary += (result.AnnualValue / 1000)
                                            End If
                                        Case ResultComponentType.Fan
                                            If bFanCalc Then
                                                d_objEPCEnergyUse.Auxiliary += (result.AnnualValue / 1000)
                                            End If
                                    End Select
                                Next
                            End If

                            For Each result As ResultItem In fs.ResultSet.Equipment
                                d_objEPCEnergyUse.Equipment += (result.AnnualValue / 1000)
                            Next

                            ' Only the actual building includes displaced electricity, and it is
                            ' subtracted so it shows as a negative bar against consumption.
                            If i = 1 Then
                                For Each result As ResultItem In fs.ResultSet.DisplacedElectricity
                                    d_objEPCEnergyUse.DispElec -= (result.AnnualValue / 1000)
                                Next
                            End If

                            d_objEPCEnergyUse.Heating /= d_objEPCEnergyUse.Area
                            d_objEPCEnergyUse.Cooling /= d_objEPCEnergyUse.Area
                            d_objEPCEnergyUse.DHW /= d_objEPCEnergyUse.Area
                            d_objEPCEnergyUse.Lighting /= d_objEPCEnergyUse.Area
                            d_objEPCEnergyUse.Auxiliary /= d_objEPCEnergyUse.Area
                            d_objEPCEnergyUse.Equipment /= d_objEPCEnergyUse.Area

                            If i = 1 Then
                                d_objEPCEnergyUse.DispElec /= fs.ResultSet.ShellAndCoreFloorArea
                            End If

                            ' Every row of this comparison goes to data source 1, one row per
                            ' pass.
                            ReportView.AddDataSourceItem(1, d_objEPCEnergyUse)
                        Next

                        ' FileName and FilePath come from r and its project rather than from a
                        ' file set.
                        ReportView.AddParameter("FileName", r.Parent.ProjectFile.FileName)
                        ReportView.AddParameter("FilePath", r.RunDirectory)
#End Region

#Region "Fuel Comparison Report"
                    ' The fuel comparison gives one row per distinct fuel name across the
                    ' templates, holding each set's annual consumption in kWh.
                    Case 2
                        ReportView.SetReportType(ReportEnums.ReportType.EPCFuelComparison)
                        ReportView.ReportViewer.LocalReport.DisplayName = "Fuel Comparison Report"

                        Dim col As New Collection

                        ' r.ReferenceFileSet itself is read here without a check. Only its
                        ' ResultSet is tested further down before the reference fuels are used.
                        Dim fsActual As FileSet = r.ActualFileSet
                        Dim fsNotional As FileSet = r.NotionalFileSet
                        Dim fsReference As FileSet = r.ReferenceFileSet

                        ' Rows are keyed by fuel name, so a fuel used by more than one set appears
                        ' once, with its actual, notional and reference values side by side. Two
                        ' fuel sources with the same name in one set share a row and their values
                        ' are added together.
                        Dim dictFuel As New Dictionary(Of String, objEPCFuelConsumption)

                        ' The first three loops only register names, so the accumulation loops
                        ' below always find their key. The ContainsKey test keeps the first object
                        ' created for each name.
                        For Each fuel As TPDx.FuelSource In fsActual.TPDxTemplate.Plantroom.FuelSources
                            ' A new object is made for every fuel, but it is kept only when no
                            ' object with that name is registered yet.
                            Dim d_objFuel As New objEPCFuelConsumption
                            d_objFuel.Name = fuel.Name
                            If Not dictFuel.ContainsKey(fuel.Name) Then
                                dictFuel.Add(fuel.Name, d_objFuel)
                            End If
                        Next

                        For Each fuel As TPDx.FuelSource In fsNotional.TPDxTemplate.Plantroom.FuelSources
                            Dim d_objFuel As New objEPCFuelConsumption
                            d_objFuel.Name = fuel.Name
                            If Not dictFuel.ContainsKey(fuel.Name) Then
                                dictFuel.Add(fuel.Name, d_objFuel)
                            End If
                        Next

                        ' When the reference set has no results, its fuels are neither registered
                        ' nor summed. Their reference column stays at whatever a new
                        ' objEPCFuelConsumption starts with.
                        If fsReference.ResultSet IsNot Nothing Then
                            For Each fuel As TPDx.FuelSource In fsReference.TPDxTemplate.Plantroom.FuelSources
                                Dim d_objFuel As New objEPCFuelConsumption
                                d_objFuel.Name = fuel.Name
                                If Not dictFuel.ContainsKey(fuel.Name) Then
                                    dictFuel.Add(fuel.Name, d_objFuel)
                                End If
                            Next
                        End If

                        ' Each set adds only to its own column, so a fuel missing from a set keeps
                        ' its starting value in that column.
                        For Each fuel As TPDx.FuelSource In fsActual.TPDxTemplate.Plantroom.FuelSources
                            ' The annual series is read at index 0 and divided by 1000 to give
                            ' kWh.
                            dictFuel(fuel.Name).Actual += fsActual.ResultSet.ConsumptionByFuelSource(fuel, ResultTimeStepType.Annual)(0) / 1000
                        Next

                        ' Notional consumption is summed in the same way into the Notional column.
                        For Each fuel As TPDx.FuelSource In fsNotional.TPDxTemplate.Plantroom.FuelSources
                            dictFuel(fuel.Name).Notional += fsNotional.ResultSet.ConsumptionByFuelSource(fuel, ResultTimeStepType.Annual)(0) / 1000
                        Next

                        If fsReference.ResultSet IsNot Nothing Then
                            For Each fuel As TPDx.FuelSource In fsReference.TPDxTemplate.Plantroom.FuelSources
                                ' Reference consumption is summed only when the reference set has
                                ' results.
                                dictFuel(fuel.Name).Reference += fsReference.ResultSet.ConsumptionByFuelSource(fuel, ResultTimeStepType.Annual)(0) / 1000
                            Next
                        End If

                        ReportView.AddDataSource("ReportGenerator_objEPCFuelConsumption")

                        ' One row per registered fuel name goes to data source 1.
                        For Each d_objFuel As objEPCFuelConsumption In dictFuel.Values
                            ReportView.AddDataSourceItem(1, d_objFuel)
                        Next

                        ReportView.AddParameter("FileName", r.Parent.ProjectFile.FileName)
                        ReportView.AddParameter("FilePath", r.RunDirectory)
#End Region

#Region "Emissions Comparison Report"
                    Case 3
                        ReportView.SetReportType(ReportEnums.ReportType.EPCEmissionsComparison)
                        ReportView.ReportViewer.LocalReport.DisplayName = "Emissions Comparison Report"

                        ' This report works like the single-set CO2 report but covers all sets in
                        ' one pass each. The difference is that displaced electricity is
                        ' subtracted here.
                        Dim iSets As Integer = 2
                        If r.ReferenceFileSet.ResultSet IsNot Nothing Then
                            iSets = 3
                        End If

                        ' Pass 1 is the actual set, 2 the notional and 3 the reference. Each pass
                        ' produces one CO2 row with its own analysis kind and fractions.
                        For i As Integer = 1 To iSets
                            Dim col As New Collection

                            Dim fs As FileSet = Nothing
                            Dim eco As epcAnalysis
                            Dim ecoPower As Double
                            Dim ecoLight As Double

                            ReportView.AddDataSource("CYDAFEN_ReportGenerator_objEPCEnergyUse")

                            Dim d_objEPCEnergyUse As New objEPCEnergyUse

                            Select Case i
                                Case 1
                                    fs = r.ActualFileSet
                                    d_objEPCEnergyUse.Name = "Actual"
                                    eco = epcAnalysis.Actual
                                    ecoPower = 1 - fs.ParentRun.ActualPowerManagementFactor
                                    ecoLight = 1 - fs.ParentRun.ActualLightingManagementFactor
                                Case 2
                                    fs = r.NotionalFileSet
                                    d_objEPCEnergyUse.Name = "Notional"
                                    eco = epcAnalysis.Notional
                                    ecoLight = 0.05
                                    ecoPower = 0.025
                                Case 3
                                    fs = r.ReferenceFileSet
                                    d_objEPCEnergyUse.Name = "Reference"
                                    eco = epcAnalysis.Reference
                                    ecoLight = 0.0
                                    ecoPower = 0.0
                            End Select

                            ' The electric and fossil fractions are recomputed in every pass from
                            ' that pass's ecoLight and ecoPower, so no set inherits another set's
                            ' fractions.
                            Dim ecoElec As Double = 1 - (ecoLight + ecoPower)
                            Dim ecoFossil As Double = 1 - ecoPower

                            d_objEPCEnergyUse.Area = fs.ResultSet.FloorArea

                            Dim factor As Double = 0
                            If i = 3 Then
                                factor = fs.ResultSet.GetFuelFactor(eco, fs.ResultSet.Auxiliary(0).FuelSource.Type = tpdxEnums.FuelType.GridSuppliedElectricity, False, 1)
                                d_objEPCEnergyUse.Auxiliary += (fs.ResultSet.SBEMAuxRef / 1000) * fs.ResultSet.Auxiliary(0).FuelSource.CO2Factor * factor
                            Else
                                For Each result As ResultItem In fs.ResultSet.Auxiliary
                                    If (bFanCalc And result.ComponentType = ResultComponentType.Fan) Or (bPumpCalc And result.ComponentType = ResultComponentType.Pump) Then
                                        factor = fs.ResultSet.GetFuelFactor(eco, True, result.HVACMonitoring, ecoPower)
                                        d_objEPCEnergyUse.Auxiliary += result.AnnualValue / 1000 * result.FuelSource.CO2Factor * factor
                                    End If
                                Next
                                If Not bPumpCalc Then
                                    factor = fs.ResultSet.GetFuelFactor(eco, fs.ResultSet.Auxiliary(0).FuelSource.Type = tpdxEnums.FuelType.GridSuppliedElectricity, False, ecoPower)
                                    d_objEPCEnergyUse.Auxiliary += fs.ResultSet.SBEMAuxPumpNoMon / 1000 * fs.ResultSet.Auxiliary(0).FuelSource.CO2Factor * factor
                                    factor = fs.ResultSet.GetFuelFactor(eco, fs.ResultSet.Auxiliary(0).FuelSource.Type = tpdxEnums.FuelType.GridSuppliedElectricity, True, ecoPower)
                                    d_objEPCEnergyUse.Auxiliary += fs.ResultSet.SBEMAuxPumpMon / 1000 * fs.ResultSet.Auxiliary(0).FuelSource.CO2Factor * factor
                                End If
                                If Not bFanCalc Then
                                    factor = fs.ResultSet.GetFuelFactor(eco, fs.ResultSet.Auxiliary(0).FuelSource.Type = tpdxEnums.FuelType.GridSuppliedElectricity, False, ecoPower)
                                    d_objEPCEnergyUse.Auxiliary += fs.ResultSet.SBEMAuxFanNoMon / 1000 * fs.ResultSet.Auxiliary(0).FuelSource.CO2Factor * factor
                                    factor = fs.ResultSet.GetFuelFactor(eco, fs.ResultSet.Auxiliary(0).FuelSource.Type = tpdxEnums.FuelType.GridSuppliedElectricity, True, ecoPower)
                                    d_objEPCEnergyUse.Auxiliary += fs.ResultSet.SBEMAuxFanMon / 1000 * fs.ResultSet.Auxiliary(0).FuelSource.CO2Factor * factor
                                End If
                            End If

                            For Each result As ResultItem In fs.ResultSet.Heating
                                factor = fs.ResultSet.GetFuelFactor(eco, result.FuelSource.Type = tpdxEnums.FuelType.GridSuppliedElectricity, result.HVACMonitoring, ecoPower)
                                d_objEPCEnergyUse.Heating += result.AnnualValue / 1000 * result.FuelSource.CO2Factor * factor
                            Next

                            For Each result As ResultItem In fs.ResultSet.Cooling
                                factor = fs.ResultSet.GetFuelFactor(eco, result.FuelSource.Type = tpdxEnums.FuelType.GridSuppliedElectricity, result.HVACMonitoring, ecoPower)
                                d_objEPCEnergyUse.Cooling += result.AnnualValue / 1000 * result.FuelSource.CO2Factor * factor
                            Next

                            For Each result As ResultItem In fs.ResultSet.DHW
                                factor = fs.ResultSet.GetFuelFactor(eco, result.FuelSource.Type = tpdxEnums.FuelType.GridSuppliedElectricity, result.HVACMonitoring, ecoPower)
                                d_objEPCEnergyUse.DHW += result.AnnualValue / 1000 * result.FuelSource.CO2Factor * factor
                            Next

                            For Each result As ResultItem In fs.ResultSet.Lighting
                                d_objEPCEnergyUse.Lighting += result.AnnualValue / 1000 * result.FuelSource.CO2Factor * ecoElec
                            Next

                            For Each result As ResultItem In fs.ResultSet.Equipment
                                d_objEPCEnergyUse.Equipment += result.AnnualValue / 1000 * result.FuelSource.CO2Factor * ecoFossil
                            Next

                            If i = 1 Then
                                For Each result As ResultItem In fs.ResultSet.DisplacedElectricity
                                    If result.ComponentType = ResultComponentType.CHP Then
                                        factor = fs.ResultSet.GetFuelFactor(eco, False, result.HVACMonitoring, 1)
                                    Else
                                        factor = 1
                                    End If
                                    ' Displaced electricity CO2 is subtracted here, while the
                                    ' single-set CO2 report adds it. The sign must be kept
                                    ' consistent with the chart that reads this data source.
                                    d_objEPCEnergyUse.DispElec -= result.AnnualValue / 1000 * result.FuelSource.CO2Factor * factor
                                Next
                            End If

                            d_objEPCEnergyUse.Heating /= d_objEPCEnergyUse.Area
                            d_objEPCEnergyUse.Cooling /= d_objEPCEnergyUse.Area
                            d_objEPCEnergyUse.DHW /= d_objEPCEnergyUse.Area
                            d_objEPCEnergyUse.Lighting /= d_objEPCEnergyUse.Area
                            d_objEPCEnergyUse.Auxiliary /= d_objEPCEnergyUse.Area
                            d_objEPCEnergyUse.Equipment /= d_objEPCEnergyUse.Area

                            If i = 1 Then
                                d_objEPCEnergyUse.DispElec /= fs.ResultSet.ShellAndCoreFloorArea
                            End If

                            ReportView.AddDataSourceItem(1, d_objEPCEnergyUse)
                        Next

                        ReportView.AddParameter("FileName", r.Parent.ProjectFile.FileName)
                        ReportView.AddParameter("FilePath", r.RunDirectory)
                        ' Among the comparison reports, only this one passes a Timestamp along
                        ' with the title, units and axis parameters.
                        ReportView.AddParameter("Timestamp", CStr(Now))
                        ReportView.AddParameter("Title", "Annual CO2 Emissions Comparison")
                        ReportView.AddParameter("Units", "kg₂CO2/m²")
                        ReportView.AddParameter("GraphYAxisTitle", "CO₂ Emissions")
#End Region

#Region "System Summary Report"
                    ' The system summary gives one row per TPDx zone that has a system, holding
                    ' zone name, area, system name and type text.
                    Case 4
                        ReportView.SetReportType(ReportEnums.ReportType.EPCSystemSummary)
                        ReportView.AddDataSource("CYDAFEN_ReportGenerator_objEPCSysSum")

                        ' Zones come from the TPDx source of r's project. Zones without a system
                        ' are skipped.
                        For Each tpdZone As TPDx.Zone In r.Parent.Building.TPDxSource.Zones
                            If tpdZone.System IsNot Nothing Then
                                Dim sType As String = ""
                                ' Only extract-only, fancoil and natural ventilation systems get a
                                ' type name. Every other system type is reported with empty type
                                ' text.
                                Select Case tpdZone.System.Type
                                    Case tpdxEnums.SystemType.sysExtractOnly
                                        sType = "Extract Only"
                                    Case tpdxEnums.SystemType.sysFancoil
                                        sType = "Fancoil"
                                    Case tpdxEnums.SystemType.sysNatVent
                                        sType = "Natural Ventilation"
                                End Select

                                ' The source zone is found by the TPDx zone's GUID. Each system
                                ' zone needs a matching source zone, since its area is read
                                ' straight away.
                                Dim srcZone As UKBRData.Zone = r.Parent.Building.GetZoneByGUID(tpdZone.GUID)

                                Dim d_objSysSum As New objEPCSysSum
                                d_objSysSum.ZoneName = tpdZone.Name
                                d_objSysSum.Area = srcZone.Area
                                ' MinFA is filled from the source zone's FARmax.
                                d_objSysSum.MinFA = srcZone.FARmax
                                d_objSysSum.Name = tpdZone.System.Name
                                d_objSysSum.Type = sType

                                ReportView.AddDataSourceItem(1, d_objSysSum)
                            End If
                        Next

                        ReportView.AddParameter("FileName", r.Parent.ProjectFile.FileName)
                        ReportView.AddParameter("FilePath", r.RunDirectory)
#End Region

#Region "Auxiliary Calculation Report"
                    ' The auxiliary calculation report gives one row per zone with a system,
                    ' pairing actual and notional pump power density, fan figures and heating
                    ' hours.
                    Case 5
                        ReportView.SetReportType(ReportEnums.ReportType.EPCAuxCalc)
                        ReportView.AddDataSource("CYDAFEN_ReportGenerator_objAuxCalc")
                        ReportView.ReportViewer.LocalReport.DisplayName = "Auxiliary Calculation Report"

                        ' Zones come from the project's current run, not from r. This report
                        ' reflects the current run even when r is a different run.
                        For Each tpdZone As TPDx.Zone In r.Parent.CurrentRun.ActualFileSet.TPDxTemplate.Zones
                            ' Zones without a system are skipped, as in the system summary.
                            If tpdZone.System IsNot Nothing Then
                                ' The source zone must be found by GUID, because its activity ID,
                                ' area and fan figures are read without a Nothing check.
                                Dim srcZone As UKBRData.Zone = r.Parent.Building.GetZoneByGUID(tpdZone.GUID)
                                ' The system's RegsObject is cast to BRUKL_System. Every system
                                ' attached to a zone must carry one, because its pump data is read
                                ' below.
                                Dim brukl As BRUKL_System = CType(tpdZone.System.RegsObject, BRUKL_System)

                                Dim dNotionalPPD As Double = 0
                                Dim iActualHours As Integer = 0
                                Dim iNotionalHours As Integer = 0

                                ' Heating hours are looked up by the zone's activity ID, and a
                                ' missing entry gives 0 hours. The notional hours are a copy of
                                ' the actual hours.
                                Dim heatHours As Sys_Heat_T_Hours = r.Parent.Sys_Heat_T_HoursLookupv4_1d(srcZone.ActivityID)
                                If heatHours IsNot Nothing Then
                                    iActualHours = heatHours.GetAnnualHours()
                                Else
                                    iActualHours = 0
                                End If
                                iNotionalHours = iActualHours

                                ' The notional pump power density is fixed for each pump power
                                ' type. Types not named here keep the starting value of 0.
                                Select Case brukl.HVACType.GetPumpPowerType()
                                    Case enumPumpPower.None
                                        dNotionalPPD = 0
                                    Case enumPumpPower.LTHWOnly
                                        dNotionalPPD = 0.3
                                    Case enumPumpPower.BothLTHWAndCHW
                                        dNotionalPPD = 0.9
                                End Select

                                Dim d_objAuxCalc As New objAuxCalc
                                d_objAuxCalc.ZoneName = tpdZone.Name
                                d_objAuxCalc.SystemName = tpdZone.System.Name
                                d_objAuxCalc.SystemType = tpdZone.System.TypeStr
                                d_objAuxCalc.Area = srcZone.Area
                                ' Both the actual and notional fan figures come straight from the
                                ' source zone.
                                d_objAuxCalc.ActualFPS = srcZone.ActualFPS
                                ' The actual pump power density is looked up from the pump
                                ' configuration type and the HVAC type's pump power entry.
                                d_objAuxCalc.ActualPPD = brukl.PumpConfigType.PumpPowerDensity(brukl.PumpConfigType.Type, brukl.HVACType.PumpPowerDataLookup(brukl.HVACType.Type).ePumpPower)
                                d_objAuxCalc.ActualHours = iActualHours
                                d_objAuxCalc.NotionalFPS = srcZone.NotionalFPS
                                d_objAuxCalc.NotionalPPD = dNotionalPPD
                                d_objAuxCalc.NotionalHours = iNotionalHours
                                ' Multi carries the system's multiplicity.
                                d_objAuxCalc.Multi = tpdZone.System.Multiplicity

                                ' System types not listed in either case leave IsGroupType at the
                                ' default of a new objAuxCalc.
                                Select Case tpdZone.System.Type
                                    Case tpdxEnums.SystemType.sysCAVTerminal, tpdxEnums.SystemType.sysCAVReheat, tpdxEnums.SystemType.sysFATVAV, tpdxEnums.SystemType.sysMechVentRecirc, tpdxEnums.SystemType.sysVAV
                                        d_objAuxCalc.IsGroupType = True
                                    Case tpdxEnums.SystemType.sysCAVRooftop, tpdxEnums.SystemType.sysChilledCeilingChilledBeam, tpdxEnums.SystemType.sysFancoil, tpdxEnums.SystemType.sysMechVent, tpdxEnums.SystemType.sysExtractOnly, tpdxEnums.SystemType.sysMixedMode, tpdxEnums.SystemType.sysNatVent, tpdxEnums.SystemType.sysVRF, tpdxEnums.SystemType.sysVRFMechVent, tpdxEnums.SystemType.Zonal
                                        d_objAuxCalc.IsGroupType = False
                                End Select

                                ReportView.AddDataSourceItem(1, d_objAuxCalc)
                            End If
                        Next

                        ReportView.AddParameter("FileName", r.Parent.ProjectFile.FileName)
                        ReportView.AddParameter("FilePath", r.RunDirectory)
#End Region

#Region "Tabular Comparison Report"
                    ' The tabular comparison builds demand, consumption and CO2 tables together,
                    ' with one row per set in each.
                    Case 6
                        ReportView.SetReportType(ReportEnums.ReportType.EPCTabularComparison)
                        ReportView.ReportViewer.LocalReport.DisplayName = "Tabular Comparison Report"

                        Dim iSets As Integer = 2
                        If r.ReferenceFileSet.ResultSet IsNot Nothing Then
                            iSets = 3
                        End If

                        ' The demand, consumption and CO2 objects of each pass go to items 1,
                        ' 2 and 3, matching the order of these three data source names.
                        ReportView.AddDataSource("Annual_Demand")
                        ReportView.AddDataSource("Annual_Consumption")
                        ReportView.AddDataSource("Annual_CO2")
                        ' Each pass fills all three tables for one set, so the three tables
                        ' receive their rows in the same set order.
                        For i As Integer = 1 To iSets
                            Dim col As New Collection

                            Dim fs As FileSet = Nothing
                            Dim eco As epcAnalysis
                            Dim ecoPower As Double
                            Dim ecoLight As Double

                            ' Three objects are created for each pass, one per table, and all
                            ' three are given the set name.
                            Dim d_objDemand As New objEPCEnergyUse
                            Dim d_objConsumption As New objEPCEnergyUse
                            Dim d_objCO2 As New objEPCEnergyUse

                            Select Case i
                                Case 1
                                    fs = r.ActualFileSet
                                    eco = epcAnalysis.Actual
                                    d_objDemand.Name = "Actual"
                                    d_objConsumption.Name = "Actual"
                                    d_objCO2.Name = "Actual"
                                    ecoPower = 1 - fs.ParentRun.ActualPowerManagementFactor
                                    ecoLight = 1 - fs.ParentRun.ActualLightingManagementFactor
                                Case 2
                                    fs = r.NotionalFileSet
                                    eco = epcAnalysis.Notional
                                    d_objDemand.Name = "Notional"
                                    d_objConsumption.Name = "Notional"
                                    d_objCO2.Name = "Notional"
                                    ecoLight = 0.05
                                    ecoPower = 0.025
                                Case 3
                                    fs = r.ReferenceFileSet
                                    eco = epcAnalysis.Reference
                                    d_objDemand.Name = "Reference"
                                    d_objConsumption.Name = "Reference"
                                    d_objCO2.Name = "Reference"
                                    ecoLight = 0.0
                                    ecoPower = 0.0
                            End Select

                            ' The fractions are worked out again in every pass, as in the
                            ' emissions comparison.
                            Dim ecoElec As Double = 1 - (ecoLight + ecoPower)
                            Dim ecoFossil As Double = 1 - ecoPower

                            ' All three tables divide by the same FloorArea, except displaced
                            ' electricity, which uses ShellAndCoreFloorArea.
                            d_objDemand.Area = fs.ResultSet.FloorArea
                            d_objConsumption.Area = fs.ResultSet.FloorArea
                            d_objCO2.Area = fs.ResultSet.FloorArea

                            Dim factor As Double = 0
                            ' The reference pass puts the SBEM reference total into all three
                            ' tables. Its CO2 factor uses the first auxiliary result's fuel and 1
                            ' as the last argument.
                            If i = 3 Then
                                ' For the reference set, the SBEM total goes unchanged into demand
                                ' and consumption, and into CO2 weighted by the first auxiliary
                                ' result's fuel.
                                d_objDemand.Auxiliary += fs.ResultSet.SBEMAuxRef / 1000
                                d_objConsumption.Auxiliary += fs.ResultSet.SBEMAuxRef / 1000
                                factor = fs.ResultSet.GetFuelFactor(eco, fs.ResultSet.Auxiliary(0).FuelSource.Type = tpdxEnums.FuelType.GridSuppliedElectricity, False, 1)
                                d_objCO2.Auxiliary += fs.ResultSet.SBEMAuxRef / 1000 * fs.ResultSet.Auxiliary(0).FuelSource.CO2Factor * factor
                            Else
                                For Each result As ResultItem In fs.ResultSet.Auxiliary
                                    If (bFanCalc And result.ComponentType = ResultComponentType.Fan) Or (bPumpCalc And result.ComponentType = ResultComponentType.Pump) Then
                                        ' Simulated pumps and fans are added here to consumption
                                        ' and CO2 only. The demand table takes its simulated
                                        ' auxiliary values from the Demand items below.
                                        d_objConsumption.Auxiliary += result.AnnualValue / 1000
                                        factor = fs.ResultSet.GetFuelFactor(eco, True, result.HVACMonitoring, ecoPower)
                                        d_objCO2.Auxiliary += result.AnnualValue / 1000 * result.FuelSource.CO2Factor * factor
                                    End If
                                Next
                                If Not bPumpCalc Then
                                    ' When a flag is off, the SBEM totals are added to all three
                                    ' tables. For CO2 they are split into unmonitored and
                                    ' monitored parts with separate factors.
                                    d_objDemand.Auxiliary += (fs.ResultSet.SBEMAuxPumpMon + fs.ResultSet.SBEMAuxPumpNoMon) / 1000
                                    d_objConsumption.Auxiliary += (fs.ResultSet.SBEMAuxPumpMon + fs.ResultSet.SBEMAuxPumpNoMon) / 1000
                                    factor = fs.ResultSet.GetFuelFactor(eco, fs.ResultSet.Auxiliary(0).FuelSource.Type = tpdxEnums.FuelType.GridSuppliedElectricity, False, ecoPower)
                                    d_objCO2.Auxiliary += fs.ResultSet.SBEMAuxPumpNoMon / 1000 * fs.ResultSet.Auxiliary(0).FuelSource.CO2Factor * factor
                                    factor = fs.ResultSet.GetFuelFactor(eco, fs.ResultSet.Auxiliary(0).FuelSource.Type = tpdxEnums.FuelType.GridSuppliedElectricity, True, ecoPower)
                                    d_objCO2.Auxiliary += fs.ResultSet.SBEMAuxPumpMon / 1000 * fs.ResultSet.Auxiliary(0).FuelSource.CO2Factor * factor
                                End If
                                If Not bFanCalc Then
                                    d_objDemand.Auxiliary += (fs.ResultSet.SBEMAuxFanMon + fs.ResultSet.SBEMAuxFanNoMon) / 1000
                                    d_objConsumption.Auxiliary += (fs.ResultSet.SBEMAuxFanMon + fs.ResultSet.SBEMAuxFanNoMon) / 1000
                                    factor = fs.ResultSet.GetFuelFactor(eco, fs.ResultSet.Auxiliary(0).FuelSource.Type = tpdxEnums.FuelType.GridSuppliedElectricity, False, ecoPower)
                                    d_objCO2.Auxiliary += fs.ResultSet.SBEMAuxFanNoMon / 1000 * fs.ResultSet.Auxiliary(0).FuelSource.CO2Factor * factor
                                    factor = fs.ResultSet.GetFuelFactor(eco, fs.ResultSet.Auxiliary(0).FuelSource.Type = tpdxEnums.FuelType.GridSuppliedElectricity, True, ecoPower)
                                    d_objCO2.Auxiliary += fs.ResultSet.SBEMAuxFanMon / 1000 * fs.ResultSet.Auxiliary(0).FuelSource.CO2Factor * factor
                                End If
                            End If

                            ' The demand table is built from Demand items, while consumption and
                            ' CO2 are built from the end-use result lists that follow.
                            For Each r_d As DemandItem In fs.ResultSet.Demand
                                ' Demand is built from Demand items here, so its auxiliary column
                                ' takes simulated pumps and fans from those items rather than from
                                ' the loop above.
                                Select Case r_d.type
                                    Case DemandType.Heating
                                        d_objDemand.Heating += (r_d.AnnualValue / 1000)
                                    Case DemandType.Cooling
                                        d_objDemand.Cooling += (r_d.AnnualValue / 1000)
                                    Case DemandType.DHW
                                        d_objDemand.DHW += (r_d.AnnualValue / 1000)
                                    Case DemandType.Lighting
                                        d_objDemand.Lighting += (r_d.AnnualValue / 1000)
                                    Case DemandType.Auxiliary
                                        Select Case r_d.ComponentType
                                            Case ResultComponentType.Pump
                                                If i <> 3 Then
                                                    If bPumpCalc Then
                                                        d_objDemand.Auxiliary += (r_d.AnnualValue / 1000)
                                                    End If
                                                End If
                                            Case ResultComponentType.Fan
                                                If i <> 3 Then
                                                    If bFanCalc Then
                                                        d_objDemand.Auxiliary += (r_d.AnnualValue / 1000)
                                                    End If
                                                End If
                                        End Select
                                    Case DemandType.Equipment
                                        d_objDemand.Equipment += (r_d.AnnualValue / 1000)
                                End Select
                            Next

                            For Each result As ResultItem In fs.ResultSet.Heating
                                ' Each end-use result adds its kWh to consumption and its weighted
                                ' CO2 to the CO2 table in the same step.
                                d_objConsumption.Heating += result.AnnualValue / 1000
                                factor = fs.ResultSet.GetFuelFactor(eco, result.FuelSource.Type = tpdxEnums.FuelType.GridSuppliedElectricity, result.HVACMonitoring, ecoPower)
                                d_objCO2.Heating += result.AnnualValue / 1000 * result.FuelSource.CO2Factor * factor
                            Next

                            For Each result As ResultItem In fs.ResultSet.Cooling
                                d_objConsumption.Cooling += result.AnnualValue / 1000
                                factor = fs.ResultSet.GetFuelFactor(eco, result.FuelSource.Type = tpdxEnums.FuelType.GridSuppliedElectricity, result.HVACMonitoring, ecoPower)
                                d_objCO2.Cooling += result.AnnualValue / 1000 * result.FuelSource.CO2Factor * factor
                            Next

                            For Each result As ResultItem In fs.ResultSet.DHW
                                d_objConsumption.DHW += result.AnnualValue / 1000
                                factor = fs.ResultSet.GetFuelFactor(eco, result.FuelSource.Type = tpdxEnums.FuelType.GridSuppliedElectricity, result.HVACMonitoring, ecoPower)
                                d_objCO2.DHW += result.AnnualValue / 1000 * result.FuelSource.CO2Factor * factor
                            Next

                            For Each result As ResultItem In fs.ResultSet.Lighting
                                d_objConsumption.Lighting += result.AnnualValue / 1000
                                d_objCO2.Lighting += result.AnnualValue / 1000 * result.FuelSource.CO2Factor * ecoElec
                            Next

                            For Each result As ResultItem In fs.ResultSet.Equipment
                                d_objConsumption.Equipment += result.AnnualValue / 1000
                                d_objCO2.Equipment += result.AnnualValue / 1000 * result.FuelSource.CO2Factor * ecoFossil
                            Next

                            ' For the actual building, displaced electricity is subtracted in all
                            ' three tables, so the three rows stay comparable.
                            If i = 1 Then
                                For Each result As ResultItem In fs.ResultSet.DisplacedElectricity
                                    ' Displaced electricity is subtracted from demand and
                                    ' consumption in kWh, and from CO2 after weighting.
                                    d_objDemand.DispElec -= result.AnnualValue / 1000
                                    d_objConsumption.DispElec -= result.AnnualValue / 1000
                                    If result.ComponentType = ResultComponentType.CHP Then
                                        factor = fs.ResultSet.GetFuelFactor(eco, False, result.HVACMonitoring, 1)
                                    Else
                                        factor = 1
                                    End If
                                    d_objCO2.DispElec -= result.AnnualValue / 1000 * result.FuelSource.CO2Factor * factor
                                Next
                            End If

                            d_objDemand.Heating /= d_objDemand.Area
                            d_objDemand.Cooling /= d_objDemand.Area
                            d_objDemand.DHW /= d_objDemand.Area
                            d_objDemand.Lighting /= d_objDemand.Area
                            d_objDemand.Auxiliary /= d_objDemand.Area
                            d_objDemand.Equipment /= d_objDemand.Area

                            d_objConsumption.Heating /= d_objConsumption.Area
                            d_objConsumption.Cooling /= d_objConsumption.Area
                            d_objConsumption.DHW /= d_objConsumption.Area
                            d_objConsumption.Lighting /= d_objConsumption.Area
                            d_objConsumption.Auxiliary /= d_objConsumption.Area
                            d_objConsumption.Equipment /= d_objConsumption.Area

                            d_objCO2.Heating /= d_objCO2.Area
                            d_objCO2.Cooling /= d_objCO2.Area
                            d_objCO2.DHW /= d_objCO2.Area
                            d_objCO2.Lighting /= d_objCO2.Area
                            d_objCO2.Auxiliary /= d_objCO2.Area
                            d_objCO2.Equipment /= d_objCO2.Area

                            ' Displaced electricity is divided by ShellAndCoreFloorArea, and only
                            ' for the actual building, which is the only one that has it.
                            If i = 1 Then
                                d_objDemand.DispElec /= fs.ResultSet.ShellAndCoreFloorArea
                                d_objConsumption.DispElec /= fs.ResultSet.ShellAndCoreFloorArea
                                d_objCO2.DispElec /= fs.ResultSet.ShellAndCoreFloorArea
                            End If

                            ' The demand, consumption and CO2 rows go to items 1, 2 and 3.
                            ReportView.AddDataSourceItem(1, d_objDemand)
                            ReportView.AddDataSourceItem(2, d_objConsumption)
                            ReportView.AddDataSourceItem(3, d_objCO2)
                        Next

                        ReportView.AddParameter("FileName", r.Parent.ProjectFile.FileName)
                        ReportView.AddParameter("FilePath", r.RunDirectory)
#End Region

#Region "Case Report"
                    ' The case report is one long table in a single data source: fixed header
                    ' rows, ratings, LZC figures per m², and then the demand and consumption
                    ' blocks for each set.
                    Case 101
                        ReportView.SetReportType(ReportEnums.ReportType.CaseReport)
                        ReportView.AddDataSource("CYDAFEN_ReportGenerator_objCaseReport")

                        ' The first 11 rows are fixed labels with empty value cells, and only the
                        ' three rating rows are filled. The LZC block adds 6 more rows, making 17
                        ' rows before the per-set tables.
                        ReportView.AddDataSourceItem(1, New objCaseReport("Case X", "", "", "", "", "", ""))
                        ' The label rows from Building Type to LZC Type carry no values.
                        ReportView.AddDataSourceItem(1, New objCaseReport("Building Type:", "", "", "", "", "", ""))
                        ReportView.AddDataSourceItem(1, New objCaseReport("HVAC System Type:", "", "", "", "", "", ""))
                        ReportView.AddDataSourceItem(1, New objCaseReport("HWS Type:", "", "", "", "", "", ""))
                        ReportView.AddDataSourceItem(1, New objCaseReport("LZC Type:", "", "", "", "", "", ""))
                        ReportView.AddDataSourceItem(1, New objCaseReport("", "", "", "", "", "", ""))
                        ReportView.AddDataSourceItem(1, New objCaseReport("", "kgCO2/m²", "", "", "", "", ""))
                        ' The ratings come from the project's EPC data, not from r's result sets.
                        ' The "0.00" format uses the current culture's decimal separator.
                        ReportView.AddDataSourceItem(1, New objCaseReport("BER", Format(r.Parent.EPCData.EPC.BER, "0.00"), "", "", "", "", ""))
                        ReportView.AddDataSourceItem(1, New objCaseReport("TER", Format(r.Parent.EPCData.EPC.TER, "0.00"), "", "", "", "", ""))
                        ReportView.AddDataSourceItem(1, New objCaseReport("SER", Format(r.Parent.EPCData.EPC.SER, "0.00"), "", "", "", "", ""))
                        ReportView.AddDataSourceItem(1, New objCaseReport("", "", "", "", "", "", ""))

                        Dim dTurbines As Double = 0
                        Dim dSHW As Double = 0
                        Dim dPV As Double = 0
                        Dim dCHP As Double = 0

                        Dim fsActual As FileSet = r.ActualFileSet
                        ' The LZC figures are divided by the actual FloorArea here, while the
                        ' renewables report divides by ShellAndCoreFloorArea. The two reports can
                        ' therefore differ for the same run.
                        Dim dActualArea As Double = fsActual.ResultSet.FloorArea

                        ' Displaced electricity is split by component type, and any other
                        ' component type is ignored.
                        For Each result As ResultItem In fsActual.ResultSet.DisplacedElectricity
                            Select Case result.ComponentType
                                Case ResultComponentType.CHP
                                    dCHP += result.AnnualValue / 1000
                                Case ResultComponentType.Turbine
                                    dTurbines += result.AnnualValue / 1000
                                Case ResultComponentType.PVPanel
                                    dPV += result.AnnualValue / 1000
                            End Select
                        Next

                        For Each result As ResultItem In fsActual.ResultSet.SolarPanel
                            dSHW += result.AnnualValue / 1000
                        Next

                        ' For example, 3,000 kWh of turbine output over 1,500 m² gives 2.00
                        ' kWh/m².
                        dTurbines /= dActualArea
                        dSHW /= dActualArea
                        dPV /= dActualArea
                        dCHP /= dActualArea

                        ReportView.AddDataSourceItem(1, New objCaseReport("LZC", "kWh/m²", "", "", "", "", ""))
                        ReportView.AddDataSourceItem(1, New objCaseReport("PV", Format(dPV, "0.00"), "", "", "", "", ""))
                        ReportView.AddDataSourceItem(1, New objCaseReport("Wind Turbines", Format(dTurbines, "0.00"), "", "", "", "", ""))
                        ReportView.AddDataSourceItem(1, New objCaseReport("CHP", Format(dCHP, "0.00"), "", "", "", "", ""))
                        ReportView.AddDataSourceItem(1, New objCaseReport("SHW", Format(dSHW, "0.00"), "", "", "", "", ""))
                        ReportView.AddDataSourceItem(1, New objCaseReport("", "", "", "", "", "", ""))

                        Dim iSets As Integer = 2
                        ' The reference set is used only when both the reference set and its
                        ' results exist. This report checks for Nothing where the comparison
                        ' reports above do not.
                        If r.ReferenceFileSet IsNot Nothing AndAlso r.ReferenceFileSet.ResultSet IsNot Nothing Then
                            iSets = 3
                        End If

                        ' Each set adds two blocks, demand and then consumption. Each block has a
                        ' header, an annual row, 12 monthly rows and a blank row, which is 15
                        ' rows. With three sets that is 90 rows, or 107 in total with the 17 fixed
                        ' rows.
                        For i As Integer = 1 To iSets
                            Dim sSet As String = ""
                            Dim fs As FileSet = Nothing
                            Select Case i
                                Case 1
                                    fs = r.ActualFileSet
                                    sSet = "Actual"
                                Case 2
                                    fs = r.NotionalFileSet
                                    sSet = "Notional"
                                Case 3
                                    fs = r.ReferenceFileSet
                                    sSet = "Reference"
                            End Select

                            ' Pass 1 builds demand and pass 2 builds consumption. Both add the
                            ' SBEM auxiliary totals in the same way, so only the source of the
                            ' other values differs.
                            For j As Integer = 1 To 2
                                Dim sValue As String = ""
                                Select Case j
                                    Case 1
                                        sValue = "Demand"
                                    Case 2
                                        sValue = "Consumption"
                                End Select

                                ' The title names the set and the value kind, for example
                                ' "Notional Consumption (kWh/m²)".
                                Dim sTitle As String = sSet & " " & sValue & " (kWh/m²)"
                                ' The header cells name the value columns in the order the annual
                                ' and monthly rows fill them: heating, DHW, cooling, auxiliary,
                                ' lighting, equipment. Cooling comes after DHW, unlike in the
                                ' other reports.
                                ReportView.AddDataSourceItem(1, New objCaseReport(sTitle, "Heating", "DHW", "Cooling", "Auxiliary", "Lighting", "Equipment"))

                                ' Each block divides by its own set's floor area.
                                Dim dArea As Double = fs.ResultSet.FloorArea
                                Dim dAux As Double = 0
                                Dim dHeating As Double = 0
                                Dim dCooling As Double = 0
                                Dim dDHW As Double = 0
                                Dim dEquipment As Double = 0
                                Dim dLighting As Double = 0

                                ' Demand reads Demand items and consumption reads the end-use
                                ' result lists, as in the separate annual reports.
                                If j = 1 Then
                                    If i = 3 Then
                                        dAux += fs.ResultSet.SBEMAuxRef / 1000
                                    Else
                                        Dim pumpCons As Double = (fs.ResultSet.SBEMAuxPumpMon + fs.ResultSet.SBEMAuxPumpNoMon) / 1000
                                        Dim fanCons As Double = (fs.ResultSet.SBEMAuxFanMon + fs.ResultSet.SBEMAuxFanNoMon) / 1000
                                        If Not bFanCalc Then
                                            dAux += fanCons
                                        End If
                                        If Not bPumpCalc Then
                                            dAux += pumpCons
                                        End If
                                    End If

                                    For Each r_d As DemandItem In fs.ResultSet.Demand
                                        Select Case r_d.type
                                            Case DemandType.Heating
                                                dHeating += r_d.AnnualValue / 1000
                                            Case DemandType.Cooling
                                                dCooling += r_d.AnnualValue / 1000
                                            Case DemandType.DHW
                                                dDHW += r_d.AnnualValue / 1000
                                            Case DemandType.Lighting
                                                dLighting += r_d.AnnualValue / 1000
                                            Case DemandType.Auxiliary
                                                Select Case r_d.ComponentType
                                                    Case ResultComponentType.Pump
                                                        If i <> 3 Then
                                                            If bPumpCalc Then
                                                                dAux += r_d.AnnualValue / 1000
                                                            End If
                                                        End If
                                                    Case ResultComponentType.Fan
                                                        If i <> 3 Then
                                                            If bFanCalc Then
                                                                dAux += r_d.AnnualValue / 1000
                                                            End If
                                                        End If
                                                End Select
                                            Case DemandType.Equipment
                                                dEquipment += r_d.AnnualValue / 1000
                                        End Select
                                    Next
                                Else
                                    If i = 3 Then
                                        dAux += fs.ResultSet.SBEMAuxRef / 1000
                                    Else
                                        If Not bPumpCalc Then
                                            dAux += (fs.ResultSet.SBEMAuxPumpMon + fs.ResultSet.SBEMAuxPumpNoMon) / 1000
                                        End If
                                        If Not bFanCalc Then
                                            dAux += (fs.ResultSet.SBEMAuxFanMon + fs.ResultSet.SBEMAuxFanNoMon) / 1000
                                        End If
                                    End If

                                    For Each result As ResultItem In fs.ResultSet.Heating
                                        dHeating += result.AnnualValue / 1000
                                    Next

                                    For Each result As ResultItem In fs.ResultSet.Cooling
                                        dCooling += result.AnnualValue / 1000
                                    Next

                                    For Each result As ResultItem In fs.ResultSet.DHW
                                        dDHW += result.AnnualValue / 1000
                                    Next

                                    For Each result As ResultItem In fs.ResultSet.Lighting
                                        dLighting += result.AnnualValue / 1000
                                    Next

                                    For Each result As ResultItem In fs.ResultSet.Auxiliary
                                        Select Case result.ComponentType
                                            Case ResultComponentType.Pump
                                                If i <> 3 Then
                                                    If bPumpCalc Then
                                                        dAux += result.AnnualValue / 1000
                                                    End If
                                                End If
                                            Case ResultComponentType.Fan
                                                If i <> 3 Then
                                                    If bFanCalc Then
                                                        dAux += result.AnnualValue / 1000
                                                    End If
                                                End If
                                        End Select
                                    Next

                                    For Each result As ResultItem In fs.ResultSet.Equipment
                                        dEquipment += result.AnnualValue / 1000
                                    Next
                                End If

                                ' Annual values are divided by the set's FloorArea and formatted
                                ' with two decimals. For example, 45,000 kWh over 1,500 m² shows
                                ' as "30.00".
                                dHeating /= dArea
                                dCooling /= dArea
                                dDHW /= dArea
                                dLighting /= dArea
                                dAux /= dArea
                                dEquipment /= dArea

                                ' The annual row fills the columns in the header's order: heating,
                                ' DHW, cooling, auxiliary, lighting and equipment.
                                ReportView.AddDataSourceItem(1, New objCaseReport("Annual", Format(dHeating, "0.00"), Format(dDHW, "0.00"), Format(dCooling, "0.00"), Format(dAux, "0.00"), Format(dLighting, "0.00"), Format(dEquipment, "0.00")))

                                ' The monthly rows repeat the annual rules for each month, reading
                                ' zero-based monthly arrays at iMonth − 1.
                                For iMonth As Integer = 1 To 12
                                    Dim sMonth As String
                                    Dim dMonthHeating As Double = 0
                                    Dim dMonthCooling As Double = 0
                                    Dim dMonthDHW As Double = 0
                                    Dim dMonthEquipment As Double = 0
                                    Dim dMonthLighting As Double = 0
                                    Dim dMonthAux As Double = 0

                                    ' The year 2000 only serves to produce the culture's
                                    ' abbreviated month name for the row label.
                                    sMonth = Format(New Date(2000, iMonth, 1), "MMM")

                                    ' The month's values follow the demand rules when j is 1 and
                                    ' the consumption rules when j is 2.
                                    If j = 1 Then
                                        If i = 3 Then
                                            dMonthAux += fs.ResultSet.SBEMMonthlyAuxRef(iMonth - 1) / 1000
                                        Else
                                            Dim pumpCons As Double = (fs.ResultSet.SBEMMonthlyAuxPumpMon(iMonth - 1) + fs.ResultSet.SBEMMonthlyAuxPumpNoMon(iMonth - 1)) / 1000
                                            Dim fanCons As Double = (fs.ResultSet.SBEMMonthlyAuxFanMon(iMonth - 1) + fs.ResultSet.SBEMMonthlyAuxFanNoMon(iMonth - 1)) / 1000
                                            If Not bFanCalc Then
                                                dMonthAux += fanCons
                                            End If
                                            If Not bPumpCalc Then
                                                dMonthAux += pumpCons
                                            End If
                                        End If

                                        For Each r_d As DemandItem In fs.ResultSet.Demand
                                            Select Case r_d.type
                                                Case DemandType.Heating
                                                    dMonthHeating += r_d.MonthlyValues(iMonth - 1) / 1000
                                                Case DemandType.Cooling
                                                    dMonthCooling += r_d.MonthlyValues(iMonth - 1) / 1000
                                                Case DemandType.DHW
                                                    dMonthDHW += r_d.MonthlyValues(iMonth - 1) / 1000
                                                Case DemandType.Lighting
                                                    dMonthLighting += r_d.MonthlyValues(iMonth - 1) / 1000
                                                Case DemandType.Auxiliary
                                                    Select Case r_d.ComponentType
                                                        Case ResultComponentType.Pump
                                                            If i <> 3 Then
                                                                If bPumpCalc Then
                                                                    dMonthAux += r_d.MonthlyValues(iMonth - 1) / 1000
                                                                End If
                                                            End If
                                                        Case ResultComponentType.Fan
                                                            If i <> 3 Then
                                                                If bFanCalc Then
                                                                    dMonthAux += r_d.MonthlyValues(iMonth - 1) / 1000
                                                                End If
                                                            End If
                                                    End Select
                                                Case DemandType.Equipment
                                                    dMonthEquipment += r_d.MonthlyValues(iMonth - 1) / 1000
                                            End Select
                                        Next
                                    Else
                                        If i = 3 Then
                                            dMonthAux += fs.ResultSet.SBEMMonthlyAuxRef(iMonth - 1) / 1000
                                        Else
                                            If Not bPumpCalc Then
                                                dMonthAux += (fs.ResultSet.SBEMMonthlyAuxPumpMon(iMonth - 1) + fs.ResultSet.SBEMMonthlyAuxPumpNoMon(iMonth - 1)) / 1000
                                            End If
                                            If Not bFanCalc Then
                                                dMonthAux += (fs.ResultSet.SBEMMonthlyAuxFanMon(iMonth - 1) + fs.ResultSet.SBEMMonthlyAuxFanNoMon(iMonth - 1)) / 1000
                                            End If
                                        End If

                                        For Each result As ResultItem In fs.ResultSet.Heating
                                            dMonthHeating += result.MonthlyValues(iMonth - 1) / 1000
                                        Next

                                        For Each result As ResultItem In fs.ResultSet.Cooling
                                            dMonthCooling += result.MonthlyValues(iMonth - 1) / 1000
                                        Next

                                        For Each result As ResultItem In fs.ResultSet.DHW
                                            dMonthDHW += result.MonthlyValues(iMonth - 1) / 1000
                                        Next

                                        For Each result As ResultItem In fs.ResultSet.Lighting
                                            dMonthLighting += result.MonthlyValues(iMonth - 1) / 1000
                                        Next

                                        For Each result As ResultItem In fs.ResultSet.Auxiliary
                                            Select Case result.ComponentType
                                                Case ResultComponentType.Pump
                                                    If i <> 3 Then
                                                        If bPumpCalc Then
                                                            dMonthAux += result.MonthlyValues(iMonth - 1) / 1000
                                                        End If
                                                    End If
                                                Case ResultComponentType.Fan
                                                    If i <> 3 Then
                                                        If bFanCalc Then
                                                            dMonthAux += result.MonthlyValues(iMonth - 1) / 1000
                                                        End If
                                                    End If
                                            End Select
                                        Next

                                        For Each result As ResultItem In fs.ResultSet.Equipment
                                            dMonthEquipment += result.MonthlyValues(iMonth - 1) / 1000
                                        Next
                                    End If

                                    ' Monthly values are divided by the whole floor area, so the
                                    ' 12 rows add up to the annual row above, apart from rounding.
                                    dMonthHeating /= dArea
                                    dMonthCooling /= dArea
                                    dMonthDHW /= dArea
                                    dMonthLighting /= dArea
                                    dMonthAux /= dArea
                                    dMonthEquipment /= dArea

                                    ' Each monthly row uses the abbreviated month name and the
                                    ' same column order as the annual row.
                                    ReportView.AddDataSourceItem(1, New objCaseReport(sMonth, Format(dMonthHeating, "0.00"), Format(dMonthDHW, "0.00"), Format(dMonthCooling, "0.00"), Format(dMonthAux, "0.00"), Format(dMonthLighting, "0.00"), Format(dMonthEquipment, "0.00")))
                                Next

                                ' A blank row closes each block before the next value kind or set
                                ' begins.
                                ReportView.AddDataSourceItem(1, New objCaseReport("", "", "", "", "", "", ""))
                            Next
                        Next
#End Region
                End Select
#End Region

        End Select


    End Sub

End Class
