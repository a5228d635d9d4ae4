' Builds the row data for a plant summary report in two passes, one over HVAC systems and one over
' plantroom circuits and renewables, and finishes by setting the report parameters. The first pass
' registers the system data source. It then writes a header row and system-level component rows
' for each system. It checks whether every zone member carries identical component values, and if
' so collapses them into one set of rows; otherwise it lists each zone. The second pass registers
' the plant data source and gives every circuit a group number, with the two numbers after the
' last circuit reserved for wind turbines and PV panels. Profile and renewable names are made
' unique with numbered suffixes before any row uses them.
Imports TPDx2021

''' <summary>
''' Declares no fields of its own; every row and parameter is written through the inherited
''' ReportView, so the panel given to the constructor receives all output.
''' </summary>
Public Class SystemSummaryReportGenerator
    Inherits ReportGenBase

    ''' <summary>
    ''' The panel is passed ByRef straight to MyBase.New. Nothing else happens here, so the panel
    ''' must be ready before GenerateSystemSummaryReport is called.
    ''' </summary>
    Public Sub New(ByRef rptView As CYDAFEN.ReportGenerator.pnlMain)
        MyBase.New(rptView)

    End Sub

    ''' <summary>
    ''' Reads proj.Building.TPDxSource for systems, plantroom circuits and renewables, and reads
    ''' proj.ProjectFile for the parameters. Rows are written in a fixed order: system source,
    ''' system rows, plant source, circuit rows, renewable rows, then parameters. Each row's index
    ''' argument selects its data source: 1 for every system row and 2 for every plant row, matching
    ''' the order the two sources are registered.
    ''' </summary>
    Public Sub GenerateSystemSummaryReport(proj As UKBRData2021.Project)

        ' Sets the panel's report type before any data source is added, so the sources and rows
        ' below are attached to that report definition.
        ReportView.SetReportType(CYDAFEN.ReportGenerator.reportEnums.ReportType.ZoneSum)
        ReportView.ReportViewer.LocalReport.DisplayName = "UK Building Regulations Studio Plant Summary"

        ' Registers the first data source. The AddDataSourceItem calls with index 1 that follow
        ' all fill it with system objects.
        ReportView.AddDataSource("CYDAFEN_ReportGenerator_objSysData")

        ' Produces, for each system in turn, one header row, then its system-level component rows,
        ' then either a collapsed or a per-zone block for its members.
        For Each tpdxSys As TPDx2021.HVACSystem In proj.Building.TPDxSource.Systems
            ' Writes the header row with no member and three empty strings, so a system appears in
            ' the report even when none of its components match the types handled below.
            ReportView.AddDataSourceItem(1, New CYDAFEN.ReportGenerator.objSysData(tpdxSys, Nothing, "", "", ""))

            ' Handles system-level components only; any ComponentType not listed in the Select
            ' Case adds no row.
            For Each tpdxComponent As TPDx2021.compBase In tpdxSys.Components

                Select Case tpdxComponent.ComponentType
                    Case tpdxEnums.ComponentType.CoolCoil
                        ' The implicit narrowing assignment depends on ComponentType matching the
                        ' object's runtime class; a mismatch raises InvalidCastException at run
                        ' time.
                        Dim coolcoil As compCoolCoil = tpdxComponent
                        ReportView.AddDataSourceItem(1, New CYDAFEN.ReportGenerator.objSysData(tpdxSys, Nothing, tpdxComponent.Name, "Bypass Factor", coolcoil.BypassFactorConv))
                        ReportView.AddDataSourceItem(1, New CYDAFEN.ReportGenerator.objSysData(tpdxSys, Nothing, tpdxComponent.Name, "Duty", coolcoil.Duty))
                    ' Unitary heaters and zone heating share one case and are both read through
                    ' compZoneHeating. Each gives a Duty row and a Type row with the enum name as
                    ' text.
                    Case tpdxEnums.ComponentType.UnitaryHeater_Type, tpdxEnums.ComponentType.ZoneHeating_Type
                        Dim heater As compZoneHeating = tpdxComponent
                        ReportView.AddDataSourceItem(1, New CYDAFEN.ReportGenerator.objSysData(tpdxSys, Nothing, tpdxComponent.Name, "Duty", heater.Duty))
                        ReportView.AddDataSourceItem(1, New CYDAFEN.ReportGenerator.objSysData(tpdxSys, Nothing, tpdxComponent.Name, "Type", heater.Type.ToString))
                    ' At system level an exchanger reports only sensible efficiency; the
                    ' per-member comparison below also uses its setpoint.
                    Case tpdxEnums.ComponentType.Exchanger
                        Dim ex As compExchanger = tpdxComponent
                        ReportView.AddDataSourceItem(1, New CYDAFEN.ReportGenerator.objSysData(tpdxSys, Nothing, tpdxComponent.Name, "Sensible Efficiency", ex.SensibleEfficiencyConv))
                    Case tpdxEnums.ComponentType.Fan
                        Dim fan As compFan = tpdxComponent
                        ' A fan gives two rows, design flow rate and SFP, each taken from the
                        ' converted properties.
                        ReportView.AddDataSourceItem(1, New CYDAFEN.ReportGenerator.objSysData(tpdxSys, Nothing, tpdxComponent.Name, "Design Flow Rate", fan.FlowRateConv))
                        ReportView.AddDataSourceItem(1, New CYDAFEN.ReportGenerator.objSysData(tpdxSys, Nothing, tpdxComponent.Name, "SFP", fan.SFPConv))
                    Case tpdxEnums.ComponentType.HeatCoil
                        Dim heating As compHeatCoil = tpdxComponent
                        ReportView.AddDataSourceItem(1, New CYDAFEN.ReportGenerator.objSysData(tpdxSys, Nothing, tpdxComponent.Name, "Duty", heating.Duty))

                End Select
            Next
            'Logic to decide whether to display the system per zone, or as a single entry if it is the same for each zone.
            'Should be the case for SEER and 62.
            Dim UseSingleRow As Boolean = True
            ' Declared with an initializer inside the system loop, so it and UseSingleRow are
            ' reset for every system. Nothing here means no member has been read yet. Keys join
            ' the component name, a space and a property label; for example, a cool coil named CC1
            ' gives "CC1 Bypass Factor" and "CC1 Duty".
            Dim dicComponentProperties As Dictionary(Of String, String) = Nothing
            ' Walks the members to decide UseSingleRow. The first member fills the dictionary, and
            ' each later member is compared against it.
            For Each tpdxSysMem As TPDx2021.HVACSystemMember In tpdxSys.Members
                ' Only the first member reaches this block, because the dictionary is non-Nothing
                ' from then on.
                If dicComponentProperties Is Nothing Then
                    dicComponentProperties = New Dictionary(Of String, String)

                    ' Dictionary.Add rejects duplicate keys, so within the first member two
                    ' components with the same name must not produce the same property label. For
                    ' example, two heat coils both named H would each add "H Duty".
                    For Each tpdxComponent As TPDx2021.compBase In tpdxSysMem.Components

                        Select Case tpdxComponent.ComponentType
                            Case tpdxEnums.ComponentType.CoolCoil
                                Dim coolcoil As compCoolCoil = tpdxComponent
                                dicComponentProperties.Add(tpdxComponent.Name & " Bypass Factor", coolcoil.BypassFactorConv)
                                dicComponentProperties.Add(tpdxComponent.Name & " Duty", coolcoil.Duty)
                            Case tpdxEnums.ComponentType.UnitaryHeater_Type, tpdxEnums.ComponentType.ZoneHeating_Type
                                Dim heater As compZoneHeating = tpdxComponent
                                dicComponentProperties.Add(tpdxComponent.Name & " Duty", heater.Duty)
                                dicComponentProperties.Add(tpdxComponent.Name & " Type", heater.Type.ToString)
                            Case tpdxEnums.ComponentType.Exchanger
                                Dim ex As compExchanger = tpdxComponent
                                dicComponentProperties.Add(tpdxComponent.Name & " Sensible Efficiency", ex.SensibleEfficiencyConv)
                                ' Stored only for comparison: the exchanger setpoint never appears
                                ' in the collapsed or per-zone rows. Two members that differ only
                                ' in setpoint are still listed zone by zone.
                                dicComponentProperties.Add(tpdxComponent.Name & " Setpoint", ex.SetpointConv)
                            Case tpdxEnums.ComponentType.Fan
                                Dim fan As compFan = tpdxComponent
                                dicComponentProperties.Add(tpdxComponent.Name & " Design Flow Rate", fan.FlowRateConv)
                                dicComponentProperties.Add(tpdxComponent.Name & " SFP", fan.SFPConv)
                            Case tpdxEnums.ComponentType.HeatCoil
                                Dim heating As compHeatCoil = tpdxComponent
                                dicComponentProperties.Add(tpdxComponent.Name & " Duty", heating.Duty)
                        End Select
                    Next

                    'first zone, so continue testing with other zones
                    Continue For
                End If

                ' Looks up each later member's values by the same keys. The indexer raises
                ' KeyNotFoundException for a component name the first member lacked, so members
                ' are expected to share component names with the first member.
                For Each tpdxComponent As TPDx2021.compBase In tpdxSysMem.Components

                    Select Case tpdxComponent.ComponentType
                        Case tpdxEnums.ComponentType.CoolCoil
                            Dim coolcoil As compCoolCoil = tpdxComponent
                            ' The values are compared through implicit conversion against the
                            ' stored text. Any single mismatch clears UseSingleRow, and nothing
                            ' later sets it back to True.
                            If dicComponentProperties(tpdxComponent.Name & " Bypass Factor") <> coolcoil.BypassFactorConv Then
                                UseSingleRow = False
                            End If
                            If dicComponentProperties(tpdxComponent.Name & " Duty") <> coolcoil.Duty Then
                                UseSingleRow = False
                            End If
                        Case tpdxEnums.ComponentType.UnitaryHeater_Type, tpdxEnums.ComponentType.ZoneHeating_Type
                            Dim heater As compZoneHeating = tpdxComponent
                            If dicComponentProperties(tpdxComponent.Name & " Duty") <> heater.Duty Then
                                UseSingleRow = False
                            End If
                            If dicComponentProperties(tpdxComponent.Name & " Type") <> heater.Type.ToString Then
                                UseSingleRow = False
                            End If
                        Case tpdxEnums.ComponentType.Exchanger
                            Dim ex As compExchanger = tpdxComponent
                            If dicComponentProperties(tpdxComponent.Name & " Sensible Efficiency") <> ex.SensibleEfficiencyConv Then
                                UseSingleRow = False
                            End If
                            If dicComponentProperties(tpdxComponent.Name & " Setpoint") <> ex.SetpointConv Then
                                UseSingleRow = False
                            End If
                        Case tpdxEnums.ComponentType.Fan
                            Dim fan As compFan = tpdxComponent
                            If dicComponentProperties(tpdxComponent.Name & " Design Flow Rate") <> fan.FlowRateConv Then
                                UseSingleRow = False
                            End If
                            If dicComponentProperties(tpdxComponent.Name & " SFP") <> fan.SFPConv Then
                                UseSingleRow = False
                            End If
                        Case tpdxEnums.ComponentType.HeatCoil
                            Dim heating As compHeatCoil = tpdxComponent
                            If dicComponentProperties(tpdxComponent.Name & " Duty") <> heating.Duty Then
                                UseSingleRow = False
                            End If
                    End Select
                Next

                ' Stops scanning members as soon as one differs; further comparisons cannot
                ' restore the flag, and the per-zone branch lists every member anyway.
                If Not UseSingleRow Then Exit For
            Next

            ' And evaluates both sides; both are cheap. A single-member system falls to the Else
            ' branch and gets full zone rows. A system with no members also falls there, and its
            ' loop adds nothing.
            If UseSingleRow And tpdxSys.Members.Count > 1 Then
                'Use a single row
                If tpdxSys.Type = tpdxEnums.SystemType.sysVRF Then
                    ReportView.AddDataSourceItem(1, New CYDAFEN.ReportGenerator.objSysData(tpdxSys, tpdxSys.Members.First, "Zone", "Count", tpdxSys.Members.Count.ToString, "System"))
                Else
                    ' Uses the first member as the representative, which holds because every
                    ' member matched it on all compared values.
                    For Each tpdxComponent As TPDx2021.compBase In tpdxSys.Members.First.Components

                        Select Case tpdxComponent.ComponentType
                            Case tpdxEnums.ComponentType.CoolCoil
                                Dim coolcoil As compCoolCoil = tpdxComponent
                                ' The sixth argument labels the row with the system's zone count.
                                ' For example, four zones give "4 Zones". This count comes from
                                ' Zones, not Members.
                                ReportView.AddDataSourceItem(1, New CYDAFEN.ReportGenerator.objSysData(tpdxSys, tpdxSys.Members.First, tpdxComponent.Name, "Bypass Factor", coolcoil.BypassFactorConv, tpdxSys.Zones.Count.ToString & " Zones"))
                                ReportView.AddDataSourceItem(1, New CYDAFEN.ReportGenerator.objSysData(tpdxSys, tpdxSys.Members.First, tpdxComponent.Name, "Duty", coolcoil.Duty, tpdxSys.Zones.Count.ToString & " Zones"))
                            Case tpdxEnums.ComponentType.UnitaryHeater_Type, tpdxEnums.ComponentType.ZoneHeating_Type
                                Dim heater As compZoneHeating = tpdxComponent
                                ReportView.AddDataSourceItem(1, New CYDAFEN.ReportGenerator.objSysData(tpdxSys, tpdxSys.Members.First, tpdxComponent.Name, "Duty", heater.Duty, tpdxSys.Zones.Count.ToString & " Zones"))
                                ReportView.AddDataSourceItem(1, New CYDAFEN.ReportGenerator.objSysData(tpdxSys, tpdxSys.Members.First, tpdxComponent.Name, "Type", heater.Type.ToString, tpdxSys.Zones.Count.ToString & " Zones"))
                            Case tpdxEnums.ComponentType.Exchanger
                                Dim ex As compExchanger = tpdxComponent
                                ' As in the system-level rows, only sensible efficiency is written
                                ' for an exchanger here.
                                ReportView.AddDataSourceItem(1, New CYDAFEN.ReportGenerator.objSysData(tpdxSys, tpdxSys.Members.First, tpdxComponent.Name, "Sensible Efficiency", ex.SensibleEfficiencyConv, tpdxSys.Zones.Count.ToString & " Zones"))
                            Case tpdxEnums.ComponentType.Fan
                                Dim fan As compFan = tpdxComponent
                                ReportView.AddDataSourceItem(1, New CYDAFEN.ReportGenerator.objSysData(tpdxSys, tpdxSys.Members.First, tpdxComponent.Name, "Design Flow Rate", fan.FlowRateConv, tpdxSys.Zones.Count.ToString & " Zones"))
                                ReportView.AddDataSourceItem(1, New CYDAFEN.ReportGenerator.objSysData(tpdxSys, tpdxSys.Members.First, tpdxComponent.Name, "SFP", fan.SFPConv, tpdxSys.Zones.Count.ToString & " Zones"))
                            Case tpdxEnums.ComponentType.HeatCoil
                                Dim heating As compHeatCoil = tpdxComponent
                                ReportView.AddDataSourceItem(1, New CYDAFEN.ReportGenerator.objSysData(tpdxSys, tpdxSys.Members.First, tpdxComponent.Name, "Duty", heating.Duty, tpdxSys.Zones.Count.ToString & " Zones"))
                        End Select
                    Next
                End If

            Else
                ' Reached when members differ, when there is only one member, or when there are
                ' none. Every member is listed here, not only those that differ.
                For Each tpdxSysMem As TPDx2021.HVACSystemMember In tpdxSys.Members
                    ' Each member block starts with three zone rows (name, area and volume),
                    ' followed by its component rows.
                    ReportView.AddDataSourceItem(1, New CYDAFEN.ReportGenerator.objSysData(tpdxSys, tpdxSysMem, "Zone", "Name", tpdxSysMem.Zone.Name))
                    ReportView.AddDataSourceItem(1, New CYDAFEN.ReportGenerator.objSysData(tpdxSys, tpdxSysMem, "Zone", "Area", tpdxSysMem.Zone.AreaConv))
                    ReportView.AddDataSourceItem(1, New CYDAFEN.ReportGenerator.objSysData(tpdxSys, tpdxSysMem, "Zone", "Volume", tpdxSysMem.Zone.VolumeConv))

                    ' Uses the same case mapping as the system-level rows, but each row carries
                    ' this member, so the report can group rows by zone.
                    For Each tpdxComponent As TPDx2021.compBase In tpdxSysMem.Components

                        Select Case tpdxComponent.ComponentType
                            Case tpdxEnums.ComponentType.CoolCoil
                                Dim coolcoil As compCoolCoil = tpdxComponent
                                ReportView.AddDataSourceItem(1, New CYDAFEN.ReportGenerator.objSysData(tpdxSys, tpdxSysMem, tpdxComponent.Name, "Bypass Factor", coolcoil.BypassFactorConv))
                                ReportView.AddDataSourceItem(1, New CYDAFEN.ReportGenerator.objSysData(tpdxSys, tpdxSysMem, tpdxComponent.Name, "Duty", coolcoil.Duty))
                            Case tpdxEnums.ComponentType.UnitaryHeater_Type, tpdxEnums.ComponentType.ZoneHeating_Type
                                Dim heater As compZoneHeating = tpdxComponent
                                ReportView.AddDataSourceItem(1, New CYDAFEN.ReportGenerator.objSysData(tpdxSys, tpdxSysMem, tpdxComponent.Name, "Duty", heater.Duty))
                                ReportView.AddDataSourceItem(1, New CYDAFEN.ReportGenerator.objSysData(tpdxSys, tpdxSysMem, tpdxComponent.Name, "Type", heater.Type.ToString))
                            Case tpdxEnums.ComponentType.Exchanger
                                Dim ex As compExchanger = tpdxComponent
                                ReportView.AddDataSourceItem(1, New CYDAFEN.ReportGenerator.objSysData(tpdxSys, tpdxSysMem, tpdxComponent.Name, "Sensible Efficiency", ex.SensibleEfficiencyConv))
                            Case tpdxEnums.ComponentType.Fan
                                Dim fan As compFan = tpdxComponent
                                ReportView.AddDataSourceItem(1, New CYDAFEN.ReportGenerator.objSysData(tpdxSys, tpdxSysMem, tpdxComponent.Name, "Design Flow Rate", fan.FlowRateConv))
                                ReportView.AddDataSourceItem(1, New CYDAFEN.ReportGenerator.objSysData(tpdxSys, tpdxSysMem, tpdxComponent.Name, "SFP", fan.SFPConv))
                            Case tpdxEnums.ComponentType.HeatCoil
                                Dim heating As compHeatCoil = tpdxComponent
                                ReportView.AddDataSourceItem(1, New CYDAFEN.ReportGenerator.objSysData(tpdxSys, tpdxSysMem, tpdxComponent.Name, "Duty", heating.Duty))
                        End Select
                    Next
                Next
            End If


        Next

        ' Registers the second data source. Every index-2 row from here on is a plant object, for
        ' circuits and renewables alike.
        ReportView.AddDataSource("CYDAFEN_ReportGenerator_objPlantData")

        ' iCircuit is a group number for each circuit. It goes up once per circuit at the end of
        ' the loop, so circuits are numbered 0, 1, 2 and so on, whether or not a circuit had
        ' reportable components. Profile point rows use the same number to attach their series to
        ' the right circuit.
        Dim iCircuit As Integer = 0
        ' Writes each circuit's component rows first, then its distribution or solar rows, all
        ' tagged with the current iCircuit.
        For Each tpdxCircuit As TPDx2021.BaseCircuit In proj.Building.TPDxSource.Plantroom.Circuits

            ' Component types not handled below, such as pumps if present, add no rows.
            For Each tpdxComp As TPDx2021.compBase In tpdxCircuit.Components
                Select Case tpdxComp.ComponentType
                    Case tpdxEnums.ComponentType.Boiler
                        Dim boiler As compBoiler = tpdxComp
                        Dim dataSuffix As String = ""
                        Select Case True
                            ' Select Case True takes the first case whose condition holds, so the
                            ' combined test must precede the single-flag tests. For example,
                            ' GroupType with both bits set gives " (Heating & DHW)"; with neither
                            ' bit set the suffix stays empty.
                            Case (boiler.GroupType And tpdxEnums.GroupType.Heating) <> 0 And (boiler.GroupType And tpdxEnums.GroupType.DHW) <> 0
                                dataSuffix = " (Heating & DHW)"
                            Case (boiler.GroupType And tpdxEnums.GroupType.Heating) <> 0
                                dataSuffix = " (Heating)"
                            Case (boiler.GroupType And tpdxEnums.GroupType.DHW) <> 0
                                dataSuffix = " (DHW)"
                        End Select

                        ' The suffix becomes part of the component label, so a boiler named B1
                        ' serving heating appears as "B1 (Heating)" on all its rows and profile
                        ' series.
                        ReportView.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objPlantData(tpdxCircuit.Name, iCircuit.ToString, tpdxCircuit.Type, boiler.Name & dataSuffix, "Duty", boiler.Duty))
                        ReportView.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objPlantData(tpdxCircuit.Name, iCircuit.ToString, tpdxCircuit.Type, boiler.Name & dataSuffix, "Control Strategy", boiler.ControlStrategy.ToString))

                        ' A new collection is created for each boiler, so the same profile name on
                        ' two different boilers is not renamed.
                        Dim AddedNames As New Collections.ObjectModel.Collection(Of String)

                        For Each profile As TPDx2021.compBoilerProfile In boiler.BoilerProfiles
                            'Make sure there are not two profiles with the same name, to avoid Reporting Services errors
                            Dim profileTestName As String = profile.Name
                            Dim counter As Integer = 1
                            ' Tries suffixes from (1) upward until one is free. For example, three
                            ' profiles named A become A, A (1) and A (2): for the third, "A" and
                            ' then "A (1)" are taken, so the loop stops at "A (2)".
                            While AddedNames.Contains(profileTestName)
                                profileTestName = profile.Name & " (" & counter.ToString & ")"
                                counter += 1
                            End While
                            AddedNames.Add(profileTestName)

                            ' The fuel source row is skipped when no fuel source is set. The
                            ' capacity and heat pump rows are always written.
                            If profile.FuelSource IsNot Nothing Then
                                ReportView.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objPlantData(tpdxCircuit.Name, iCircuit.ToString, tpdxCircuit.Type, boiler.Name & dataSuffix, profileTestName & ": Fuel Source", profile.FuelSource.Name))
                            End If


                            ReportView.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objPlantData(tpdxCircuit.Name, iCircuit.ToString, tpdxCircuit.Type, boiler.Name & dataSuffix, profileTestName & ": Capacity", profile.Capacity.ToString))
                            ReportView.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objPlantData(tpdxCircuit.Name, iCircuit.ToString, tpdxCircuit.Type, boiler.Name & dataSuffix, profileTestName & ": Heat Pump", profile.IsHeatPump.ToString))

                            For Each point As TPDx2021.ProfilePoint In profile.EfficiencyProfile
                                ' Uses the six-argument shape for curve points: group number,
                                ' series name, X label and value, Y label and value. Because the
                                ' series name joins the suffixed boiler name with the deduplicated
                                ' profile name, each curve in a boiler gets its own series.
                                ReportView.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objPlantData(iCircuit.ToString, boiler.Name & dataSuffix & ": " & profileTestName, "Part Load (%)", point.X, "Efficiency (%)", point.Y))
                            Next
                        Next


                    ' For a chiller, the Control Strategy row is filled from Sequence, not from a
                    ' ControlStrategy property.
                    Case tpdxEnums.ComponentType.Chiller
                        Dim chiller As compChiller = tpdxComp

                        ReportView.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objPlantData(tpdxCircuit.Name, iCircuit.ToString, tpdxCircuit.Type, chiller.Name, "Duty", chiller.Duty))
                        ReportView.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objPlantData(tpdxCircuit.Name, iCircuit.ToString, tpdxCircuit.Type, chiller.Name, "Control Strategy", chiller.Sequence.ToString))
                        'Make sure there are not two profiles with the same name, to avoid Reporting Services errors
                        Dim AddedNames As New Collections.ObjectModel.Collection(Of String)
                        ' The chiller profile names are deduplicated per chiller in the same way
                        ' as boiler profiles.
                        For Each profile As TPDx2021.compChillerProfile In chiller.ChillerProfiles
                            'Make sure there are not two profiles with the same name, to avoid Reporting Services errors
                            Dim profileTestName As String = profile.Name
                            Dim counter As Integer = 1
                            While AddedNames.Contains(profileTestName)
                                profileTestName = profile.Name & " (" & counter.ToString & ")"
                                counter += 1
                            End While
                            AddedNames.Add(profileTestName)


                            ReportView.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objPlantData(tpdxCircuit.Name, iCircuit.ToString, tpdxCircuit.Type, chiller.Name, profileTestName & ": Capacity", profile.Capacity.ToString))

                            For Each point As TPDx2021.ProfilePoint In profile.EfficiencyProfile
                                ' The series name is the chiller name followed by the profile
                                ' name, with the Y axis labelled COP (%).
                                ReportView.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objPlantData(iCircuit.ToString, chiller.Name & ": " & profileTestName, "Part Load (%)", point.X, "COP (%)", point.Y))
                            Next
                        Next

                    ' An absorption chiller has one efficiency profile read directly from the
                    ' component, so no name deduplication is needed. Its series name is just the
                    ' component name.
                    Case tpdxEnums.ComponentType.AbsChiller
                        Dim achiller As compAbsChiller = tpdxComp

                        ReportView.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objPlantData(tpdxCircuit.Name, iCircuit.ToString, tpdxCircuit.Type, achiller.Name, "Duty", achiller.Duty))
                        ReportView.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objPlantData(tpdxCircuit.Name, iCircuit.ToString, tpdxCircuit.Type, achiller.Name, "Size Fraction", achiller.SizeFraction.ToString))
                        For Each point As TPDx2021.ProfilePoint In achiller.EfficiencyProfile
                            ReportView.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objPlantData(iCircuit.ToString, achiller.Name, "Part Load", point.X, "COP", point.Y))
                        Next

                    Case tpdxEnums.ComponentType.CHP
                        Dim chp As compCHP = tpdxComp
                        ' The fuel source row is written only when a fuel source exists. The duty,
                        ' ratio, size fraction, size method and priority rows follow regardless.
                        If chp.FuelSource IsNot Nothing Then
                            ReportView.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objPlantData(tpdxCircuit.Name, iCircuit.ToString, tpdxCircuit.Type, chp.Name, "Fuel Source", chp.FuelSource.Name))
                        End If
                        ReportView.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objPlantData(tpdxCircuit.Name, iCircuit.ToString, tpdxCircuit.Type, chp.Name, "Duty", chp.Duty))
                        ReportView.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objPlantData(tpdxCircuit.Name, iCircuit.ToString, tpdxCircuit.Type, chp.Name, "Heat:Power Ratio", chp.HeatPowerRatio.ToString))
                        ReportView.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objPlantData(tpdxCircuit.Name, iCircuit.ToString, tpdxCircuit.Type, chp.Name, "Size Fraction", chp.SizeFractionConv))
                        ReportView.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objPlantData(tpdxCircuit.Name, iCircuit.ToString, tpdxCircuit.Type, chp.Name, "Size Based Upon", chp.SizeMethod.ToString))

                        ' Starts empty and stays empty unless the circuit is one of the three CHP
                        ' types below and its heating circuit is one of the two port types. The
                        ' Priority row at 371 is written in every case.
                        Dim priority As String = ""
                        ' The three outer cases differ only in the class used to reach
                        ' HeatingCircuit; the inner mapping from priority enum to display text is
                        ' the same in each.
                        Select Case tpdxCircuit.Type
                            Case tpdxEnums.CircuitType.HD_BoilerCHP
                                ' CType to hdcircBoilerCHP depends on the circuit's Type agreeing
                                ' with its runtime class; otherwise InvalidCastException is
                                ' raised.
                                Dim heatCircuit As TPDx2021.BaseCircuit = CType(tpdxCircuit, hdcircBoilerCHP).HeatingCircuit
                                Select Case heatCircuit.Type
                                    Case tpdxEnums.CircuitType.H_BoilerCHPPort
                                        ' The single-port type uses the two-value PriorityType.
                                        ' Any other value leaves the text empty.
                                        Select Case CType(heatCircuit, hcircBoilerCHPPort).Priority
                                            Case tpdxEnums.PriorityType.Heating
                                                priority = "Heating"
                                            Case tpdxEnums.PriorityType.DHW
                                                priority = "DHW"
                                        End Select
                                    Case tpdxEnums.CircuitType.H_BoilerCHP2Port
                                        ' The two-port type uses TrigenPriorityType, whose six
                                        ' values each map to the three services in the order the
                                        ' value names them.
                                        Select Case CType(heatCircuit, hcircBoilerCHP2Port).Priority
                                            Case tpdxEnums.TrigenPriorityType.CoolingDHWHeating
                                                priority = "Cooling, DHW, Heating"
                                            Case tpdxEnums.TrigenPriorityType.CoolingHeatingDHW
                                                priority = "Cooling, Heating, DHW"
                                            Case tpdxEnums.TrigenPriorityType.DHWCoolingHeating
                                                priority = "DHW, Cooling, Heating"
                                            Case tpdxEnums.TrigenPriorityType.DHWHeatingCooling
                                                priority = "DHW, Heating, Cooling"
                                            Case tpdxEnums.TrigenPriorityType.HeatingCoolingDHW
                                                priority = "Heating, Cooling, DHW"
                                            Case tpdxEnums.TrigenPriorityType.HeatingDHWCooling
                                                priority = "Heating, DHW, Cooling"
                                        End Select
                                End Select
                            ' Same mapping as above, but the heating circuit is reached through
                            ' hdcircBoilerCHPTank.
                            Case tpdxEnums.CircuitType.HD_BoilerCHPTank
                                Dim heatCircuit As TPDx2021.BaseCircuit = CType(tpdxCircuit, hdcircBoilerCHPTank).HeatingCircuit
                                Select Case heatCircuit.Type
                                    Case tpdxEnums.CircuitType.H_BoilerCHPPort
                                        Select Case CType(heatCircuit, hcircBoilerCHPPort).Priority
                                            Case tpdxEnums.PriorityType.Heating
                                                priority = "Heating"
                                            Case tpdxEnums.PriorityType.DHW
                                                priority = "DHW"
                                        End Select
                                    Case tpdxEnums.CircuitType.H_BoilerCHP2Port
                                        Select Case CType(heatCircuit, hcircBoilerCHP2Port).Priority
                                            Case tpdxEnums.TrigenPriorityType.CoolingDHWHeating
                                                priority = "Cooling, DHW, Heating"
                                            Case tpdxEnums.TrigenPriorityType.CoolingHeatingDHW
                                                priority = "Cooling, Heating, DHW"
                                            Case tpdxEnums.TrigenPriorityType.DHWCoolingHeating
                                                priority = "DHW, Cooling, Heating"
                                            Case tpdxEnums.TrigenPriorityType.DHWHeatingCooling
                                                priority = "DHW, Heating, Cooling"
                                            Case tpdxEnums.TrigenPriorityType.HeatingCoolingDHW
                                                priority = "Heating, Cooling, DHW"
                                            Case tpdxEnums.TrigenPriorityType.HeatingDHWCooling
                                                priority = "Heating, DHW, Cooling"
                                        End Select
                                End Select
                            ' Same mapping again, with the heating circuit reached through
                            ' trigenCHPAbs.
                            Case tpdxEnums.CircuitType.HDC_CHP
                                Dim heatCircuit As TPDx2021.BaseCircuit = CType(tpdxCircuit, trigenCHPAbs).HeatingCircuit
                                Select Case heatCircuit.Type
                                    Case tpdxEnums.CircuitType.H_BoilerCHPPort
                                        Select Case CType(heatCircuit, hcircBoilerCHPPort).Priority
                                            Case tpdxEnums.PriorityType.Heating
                                                priority = "Heating"
                                            Case tpdxEnums.PriorityType.DHW
                                                priority = "DHW"
                                        End Select
                                    Case tpdxEnums.CircuitType.H_BoilerCHP2Port
                                        Select Case CType(heatCircuit, hcircBoilerCHP2Port).Priority
                                            Case tpdxEnums.TrigenPriorityType.CoolingDHWHeating
                                                priority = "Cooling, DHW, Heating"
                                            Case tpdxEnums.TrigenPriorityType.CoolingHeatingDHW
                                                priority = "Cooling, Heating, DHW"
                                            Case tpdxEnums.TrigenPriorityType.DHWCoolingHeating
                                                priority = "DHW, Cooling, Heating"
                                            Case tpdxEnums.TrigenPriorityType.DHWHeatingCooling
                                                priority = "DHW, Heating, Cooling"
                                            Case tpdxEnums.TrigenPriorityType.HeatingCoolingDHW
                                                priority = "Heating, Cooling, DHW"
                                            Case tpdxEnums.TrigenPriorityType.HeatingDHWCooling
                                                priority = "Heating, DHW, Cooling"
                                        End Select
                                End Select
                        End Select
                        ' Written after all the size and fuel rows so that priority appears last
                        ' among the CHP's scalar properties, followed by its curve points.
                        ReportView.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objPlantData(tpdxCircuit.Name, iCircuit.ToString, tpdxCircuit.Type, chp.Name, "Priority", priority))

                        ' The CHP curve series is named by the component alone, with part load on
                        ' X and efficiency on Y.
                        For Each point As TPDx2021.ProfilePoint In chp.EfficiencyProfile
                            ReportView.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objPlantData(iCircuit.ToString, chp.Name, "Part Load (%)", point.X, "Efficiency (%)", point.Y))
                        Next

                    ' A tank gives four rows from converted properties and has no profile.
                    Case tpdxEnums.ComponentType.Tank
                        Dim tank As compTank = tpdxComp
                        ReportView.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objPlantData(tpdxCircuit.Name, iCircuit.ToString, tpdxCircuit.Type, tank.Name, "Height", tank.HeightConv))
                        ReportView.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objPlantData(tpdxCircuit.Name, iCircuit.ToString, tpdxCircuit.Type, tank.Name, "Insulation Conductivity", tank.InsulationConductivityConv))
                        ReportView.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objPlantData(tpdxCircuit.Name, iCircuit.ToString, tpdxCircuit.Type, tank.Name, "Insulation Thickness", tank.InsulationThicknessConv))
                        ReportView.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objPlantData(tpdxCircuit.Name, iCircuit.ToString, tpdxCircuit.Type, tank.Name, "Volume", tank.VolumeConv))

                End Select
            Next

            ' Adds rows about the circuit itself after its components. Circuit types not listed
            ' here get only component rows.
            Select Case tpdxCircuit.Type

                Case tpdxEnums.CircuitType.C_OneChiller
                    ' The circuit is cast implicitly to its concrete class by the same
                    ' Type-to-class agreement; only the cooling group's distribution efficiency is
                    ' read.
                    Dim ctest As ccircOneChiller = tpdxCircuit
                    ReportView.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objPlantData(tpdxCircuit.Name, iCircuit.ToString, tpdxCircuit.Type, "Cooling Group", "Distribution Efficiency", ctest.CoolGroup.DistributionEfficiencyConv))
                Case tpdxEnums.CircuitType.D_OneBoiler
                    Dim dtest As dcircBoilerNoTank = tpdxCircuit
                    ReportView.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objPlantData(tpdxCircuit.Name, iCircuit.ToString, tpdxCircuit.Type, "DHW Group", "Distribution Efficiency", dtest.DHWGroup.DistributionEfficiencyConv))
                Case tpdxEnums.CircuitType.H_OneBoiler
                    Dim htest As hcircOneBoiler = tpdxCircuit
                    ReportView.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objPlantData(tpdxCircuit.Name, iCircuit.ToString, tpdxCircuit.Type, "Heating Group", "Distribution Efficiency", htest.HeatGroup.DistributionEfficiencyConv))
                ' Combined heating and DHW circuits reach each group through their sub-circuits,
                ' giving one distribution row per group.
                Case tpdxEnums.CircuitType.HD_BoilerTank
                    Dim htest As hdcircBoilerTank = tpdxCircuit
                    ReportView.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objPlantData(tpdxCircuit.Name, iCircuit.ToString, tpdxCircuit.Type, "Heating Group", "Distribution Efficiency", htest.HeatingCircuit.HeatGroup.DistributionEfficiencyConv))
                    ReportView.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objPlantData(tpdxCircuit.Name, iCircuit.ToString, tpdxCircuit.Type, "DHW Group", "Distribution Efficiency", htest.DHWCircuit.DHWGroup.DistributionEfficiencyConv))
                Case tpdxEnums.CircuitType.D_BoilerTank
                    Dim dtest As dcircBoilerTank = tpdxCircuit
                    ReportView.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objPlantData(tpdxCircuit.Name, iCircuit.ToString, tpdxCircuit.Type, "DHW Group", "Distribution Efficiency", dtest.DHWGroup.DistributionEfficiencyConv))
                ' Solar DHW circuits add four panel rows through SHWCircuit before the DHW
                ' distribution row. Multiplicity is written as plain text, not a converted value.
                Case tpdxEnums.CircuitType.D_BoilerTankSHW
                    Dim dtest As dcircBoiler1TankSHW = tpdxCircuit
                    ReportView.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objPlantData(tpdxCircuit.Name, iCircuit.ToString, tpdxCircuit.Type, "Solar Panel", "Alpha-1", dtest.SHWCircuit.SHWPanel.AlphaOneConv))
                    ReportView.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objPlantData(tpdxCircuit.Name, iCircuit.ToString, tpdxCircuit.Type, "Solar Panel", "Alpha-2", dtest.SHWCircuit.SHWPanel.AlphaTwoConv))
                    ReportView.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objPlantData(tpdxCircuit.Name, iCircuit.ToString, tpdxCircuit.Type, "Solar Panel", "Maximum Efficiency", dtest.SHWCircuit.SHWPanel.MaximumEfficiencyConv))
                    ReportView.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objPlantData(tpdxCircuit.Name, iCircuit.ToString, tpdxCircuit.Type, "Solar Panel", "Multiplication Factor", dtest.SHWCircuit.SHWPanel.Multiplicity.ToString))
                    ReportView.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objPlantData(tpdxCircuit.Name, iCircuit.ToString, tpdxCircuit.Type, "DHW Group", "Distribution Efficiency", dtest.DHWGroup.DistributionEfficiencyConv))
                Case tpdxEnums.CircuitType.D_Boiler2TankSHW
                    Dim dtest As dcircBoiler2TankSHW = tpdxCircuit
                    ReportView.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objPlantData(tpdxCircuit.Name, iCircuit.ToString, tpdxCircuit.Type, "Solar Panel", "Alpha-1", dtest.SHWCircuit.SHWPanel.AlphaOneConv))
                    ReportView.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objPlantData(tpdxCircuit.Name, iCircuit.ToString, tpdxCircuit.Type, "Solar Panel", "Alpha-2", dtest.SHWCircuit.SHWPanel.AlphaTwoConv))
                    ReportView.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objPlantData(tpdxCircuit.Name, iCircuit.ToString, tpdxCircuit.Type, "Solar Panel", "Maximum Efficiency", dtest.SHWCircuit.SHWPanel.MaximumEfficiencyConv))
                    ReportView.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objPlantData(tpdxCircuit.Name, iCircuit.ToString, tpdxCircuit.Type, "Solar Panel", "Multiplication Factor", dtest.SHWCircuit.SHWPanel.Multiplicity.ToString))
                    ReportView.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objPlantData(tpdxCircuit.Name, iCircuit.ToString, tpdxCircuit.Type, "DHW Group", "Distribution Efficiency", dtest.DHWGroup.DistributionEfficiencyConv))
                ' The heating, DHW and solar types report the panel plus both the heating and DHW
                ' groups, six rows in all.
                Case tpdxEnums.CircuitType.HD_BoilerTankSHW
                    Dim htest As hdcircBoiler1TankSHW = tpdxCircuit
                    ReportView.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objPlantData(tpdxCircuit.Name, iCircuit.ToString, tpdxCircuit.Type, "Solar Panel", "Alpha-1", htest.SHWCircuit.SHWPanel.AlphaOneConv))
                    ReportView.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objPlantData(tpdxCircuit.Name, iCircuit.ToString, tpdxCircuit.Type, "Solar Panel", "Alpha-2", htest.SHWCircuit.SHWPanel.AlphaTwoConv))
                    ReportView.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objPlantData(tpdxCircuit.Name, iCircuit.ToString, tpdxCircuit.Type, "Solar Panel", "Maximum Efficiency", htest.SHWCircuit.SHWPanel.MaximumEfficiencyConv))
                    ReportView.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objPlantData(tpdxCircuit.Name, iCircuit.ToString, tpdxCircuit.Type, "Solar Panel", "Multiplication Factor", htest.SHWCircuit.SHWPanel.Multiplicity.ToString))
                    ReportView.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objPlantData(tpdxCircuit.Name, iCircuit.ToString, tpdxCircuit.Type, "Heating Group", "Distribution Efficiency", htest.HeatingCircuit.HeatGroup.DistributionEfficiencyConv))
                    ReportView.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objPlantData(tpdxCircuit.Name, iCircuit.ToString, tpdxCircuit.Type, "DHW Group", "Distribution Efficiency", htest.DHWCircuit.DHWGroup.DistributionEfficiencyConv))
                Case tpdxEnums.CircuitType.HD_Boiler2TankSHW
                    Dim htest As hdcircBoiler2TankSHW = tpdxCircuit
                    ReportView.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objPlantData(tpdxCircuit.Name, iCircuit.ToString, tpdxCircuit.Type, "Solar Panel", "Alpha-1", htest.SHWCircuit.SHWPanel.AlphaOneConv))
                    ReportView.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objPlantData(tpdxCircuit.Name, iCircuit.ToString, tpdxCircuit.Type, "Solar Panel", "Alpha-2", htest.SHWCircuit.SHWPanel.AlphaTwoConv))
                    ReportView.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objPlantData(tpdxCircuit.Name, iCircuit.ToString, tpdxCircuit.Type, "Solar Panel", "Maximum Efficiency", htest.SHWCircuit.SHWPanel.MaximumEfficiencyConv))
                    ReportView.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objPlantData(tpdxCircuit.Name, iCircuit.ToString, tpdxCircuit.Type, "Solar Panel", "Multiplication Factor", htest.SHWCircuit.SHWPanel.Multiplicity.ToString))
                    ReportView.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objPlantData(tpdxCircuit.Name, iCircuit.ToString, tpdxCircuit.Type, "Heating Group", "Distribution Efficiency", htest.HeatingCircuit.HeatGroup.DistributionEfficiencyConv))
                    ReportView.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objPlantData(tpdxCircuit.Name, iCircuit.ToString, tpdxCircuit.Type, "DHW Group", "Distribution Efficiency", htest.DHWCircuit.DHWGroup.DistributionEfficiencyConv))
                ' CHP circuits without a tank or with one report the heating and DHW groups in the
                ' same way.
                Case tpdxEnums.CircuitType.HD_BoilerCHP
                    Dim CHPTest As hdcircBoilerCHP = tpdxCircuit
                    ReportView.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objPlantData(tpdxCircuit.Name, iCircuit.ToString, tpdxCircuit.Type, "Heating Group", "Distribution Efficiency", CHPTest.HeatingCircuit.HeatGroup.DistributionEfficiencyConv))
                    ReportView.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objPlantData(tpdxCircuit.Name, iCircuit.ToString, tpdxCircuit.Type, "DHW Group", "Distribution Efficiency", CHPTest.DHWCircuit.DHWGroup.DistributionEfficiencyConv))
                Case tpdxEnums.CircuitType.HD_BoilerCHPTank
                    Dim CHPTest As hdcircBoilerCHPTank = tpdxCircuit
                    ReportView.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objPlantData(tpdxCircuit.Name, iCircuit.ToString, tpdxCircuit.Type, "Heating Group", "Distribution Efficiency", CHPTest.HeatingCircuit.HeatGroup.DistributionEfficiencyConv))
                    ReportView.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objPlantData(tpdxCircuit.Name, iCircuit.ToString, tpdxCircuit.Type, "DHW Group", "Distribution Efficiency", CHPTest.DHWCircuit.DHWGroup.DistributionEfficiencyConv))
                ' The trigeneration circuit is the only case listing three groups: heating,
                ' cooling and DHW.
                Case tpdxEnums.CircuitType.HDC_CHP
                    Dim trigenTest As trigenCHPAbs = tpdxCircuit
                    ReportView.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objPlantData(tpdxCircuit.Name, iCircuit.ToString, tpdxCircuit.Type, "Heating Group", "Distribution Efficiency", trigenTest.HeatingCircuit.HeatGroup.DistributionEfficiencyConv))
                    ReportView.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objPlantData(tpdxCircuit.Name, iCircuit.ToString, tpdxCircuit.Type, "Cooling Group", "Distribution Efficiency", trigenTest.CoolingCircuit.CoolGroup.DistributionEfficiencyConv))
                    ReportView.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objPlantData(tpdxCircuit.Name, iCircuit.ToString, tpdxCircuit.Type, "DHW Group", "Distribution Efficiency", trigenTest.DHWCircuit.DHWGroup.DistributionEfficiencyConv))
            End Select
            ' Runs after the distribution rows, so every row of one circuit shares one group
            ' number.
            iCircuit += 1
        Next

        ' After the loop, iCircuit equals the number of circuits. Wind turbines use this value
        ' and PV panels use the next one. For example, with 3 circuits numbered 0 to 2, turbines
        ' are group 3 and PV panels are group 4.
        Dim lastNum As Integer = iCircuit
        iCircuit += 1

        ' One collection covers PV panels and turbines together. A PV panel named R and a turbine
        ' named R become R and R (1).
        Dim dicRenewableNames As New Collections.ObjectModel.Collection(Of String)

        For Each renewable As TPDx2021.Renewable In proj.Building.TPDxSource.Plantroom.Renewables
            'Make sure there are not two profiles with the same name, to avoid Reporting Services errors
            Dim renewableTestName As String = renewable.Name
            Dim counter As Integer = 1
            ' The suffixes count up from (1) as for boiler profiles. The name is reserved even for
            ' renewable types that produce no rows below.
            While dicRenewableNames.Contains(renewableTestName)
                renewableTestName = renewable.Name & " (" & counter.ToString & ")"
                counter += 1
            End While
            dicRenewableNames.Add(renewableTestName)

            ' Renewable types other than PV and Turbine reserve a name but add no rows.
            Select Case renewable.Type
                Case tpdxEnums.RenewableType.PV
                    Dim panel As TPDx2021.PVPanel = renewable
                    ' Uses the pseudo circuit name "Renewables" with type -1; turbines use -2. The
                    ' inverter row always holds the fixed text "Sized".
                    ReportView.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objPlantData("Renewables", iCircuit.ToString, -1, renewableTestName, "AC Inverter Size", "Sized"))

                    ReportView.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objPlantData("Renewables", iCircuit.ToString, -1, renewableTestName, "Solar Conversion Efficiency", panel.SolarConversionEfficiencyConv))
                    ReportView.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objPlantData("Renewables", iCircuit.ToString, -1, renewableTestName, "Multiplication Factor", panel.Multiplicity.ToString))

                    ' Stays 0 when the calculation type is neither case below, so the Area row
                    ' then reports 0.
                    Dim SumAreas As Single = 0
                    Select Case panel.PanelCalcType
                        Case tpdxEnums.PanelCalcType.UseZoneSurface
                            ' The area is derived from zone surfaces by a helper, then rounded to
                            ' two decimals; for example, 12.3456 gives 12.35.
                            SumAreas = UKBRData2021.RenewableSurfaceAreaCalculator.GetPVPanelAreaWhenUsingUseZoneSurface(panel, proj.Building.TPDxSource)
                            SumAreas = Math.Round(SumAreas, 2)
                        Case tpdxEnums.PanelCalcType.SpecifyValues
                            ' Rounds the entered surface area to two decimals in the same way.
                            SumAreas = Math.Round(panel.SurfaceArea, 2)
                    End Select
                    ' Single.ToString uses the current culture, so the decimal separator follows
                    ' the machine's settings.
                    ReportView.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objPlantData("Renewables", iCircuit.ToString, -1, renewableTestName, "Area (m²)", SumAreas.ToString))

                    ' PV curve points use irradiance on X and efficiency on Y, with the
                    ' deduplicated panel name as the series.
                    For Each point As TPDx2021.ProfilePoint In panel.EfficiencyProfile
                        ReportView.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objPlantData(iCircuit.ToString, renewableTestName, "Irradiance (W/m²)", point.X, "Efficiency (%)", point.Y))
                    Next

                Case tpdxEnums.RenewableType.Turbine
                    Dim turbine As TPDx2021.Turbine = renewable
                    ' Turbines use lastNum, not iCircuit, which places them in a different
                    ' group from PV panels.
                    ReportView.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objPlantData("Renewables", lastNum.ToString, -2, renewableTestName, "Hub Height", turbine.HubHeightConv))
                    ReportView.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objPlantData("Renewables", lastNum.ToString, -2, renewableTestName, "Swept Area", turbine.SweptAreaConv))
                    ReportView.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objPlantData("Renewables", lastNum.ToString, -2, renewableTestName, "Minimum Wind Speed", turbine.MinWindSpeedConv))
                    ReportView.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objPlantData("Renewables", lastNum.ToString, -2, renewableTestName, "Cut-off Wind Speed", turbine.CutoffWindSpeedConv))
                    ReportView.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objPlantData("Renewables", lastNum.ToString, -2, renewableTestName, "Multiplication Factor", turbine.Multiplicity.ToString))
                    ' Turbine curves plot wind speed against efficiency, with one series per
                    ' deduplicated turbine name.
                    For Each point As TPDx2021.ProfilePoint In turbine.EfficiencyProfile
                        ReportView.AddDataSourceItem(2, New CYDAFEN.ReportGenerator.objPlantData(lastNum.ToString, renewableTestName, "Wind Speed (m/s)", point.X, "Efficiency (%)", point.Y))
                    Next
            End Select

        Next


        ' Parameters are added after all rows. FileName and FilePath come from the project file
        ' object.
        ReportView.AddParameter("FileName", proj.ProjectFile.FileName)
        ReportView.AddParameter("FilePath", proj.ProjectFile.FilePath)
        ' CStr on the current date uses the current culture's date and time format, so the text
        ' differs between locales.
        ReportView.AddParameter("Timestamp", CStr(Date.Now))

    End Sub

End Class
