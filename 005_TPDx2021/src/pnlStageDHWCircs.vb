' Runs a page on which the zones of the project's HVAC systems are assigned to domestic hot water
' circuit groups, and on which each group's circuit is chosen, edited and checked. InitTrees
' rebuilds two tree models from the project. The zone tree lists the systems that still hold zones
' with no group. The circuit tree lists one node per DHW group that has a circuit, with its
' assigned zones beneath. Drag and drop and the add, change-type and remove commands write zone
' links, Plantroom.Circuits and Plantroom.DHWGroups, then rebuild the trees or patch node details.
' Selecting a node loads its group's circuit into pgCircuit and an embedded diagram, while
' ValidatePage reruns Initialise and stops at the first unassigned zone, empty circuit or
' out-of-range value.
Imports EDSL.Controls.Tree
Imports EDSL.Controls.Tree.Selection

''' <summary>
''' Keeps the project and both tree models as fields; InitTrees empties and refills the same model
''' objects, so the tree views are always pointed back at them.
''' </summary>
Public Class pnlStageDHWCircs
    Inherits pnlBase

    ''' <summary>
    ''' Set only by Initialise; every handler reaches Plantroom and Systems through it, so none of
    ''' them can run usefully before Initialise has been called.
    ''' </summary>
    Private TheProject As Model
    ''' <summary>
    ''' Model behind tvwComponents: root nodes are plain Node objects tagged with an HVACSystem, and
    ''' their children are CircuitNode objects tagged with a Zone whose DHWGroup is Nothing.
    ''' </summary>
    Private componentModelField As New TreeModel
    ''' <summary>
    ''' Model behind tvwCircuits: root nodes are CircuitNode objects tagged with a DHWGroup that has
    ''' a circuit, and their children are CircuitNode objects tagged with the zones assigned to that
    ''' group.
    ''' </summary>
    Private circuitModelField As New TreeModel

    ''' <summary>
    ''' Stores the project, purges it and rebuilds both trees; when the circuit tree has no
    ''' selection it selects the first root so a circuit is selected from the start. It always
    ''' returns True, because problems are reported only by ValidatePage.
    ''' </summary>
    Public Overrides Function Initialise(proj As Model) As Boolean
        TheProject = proj
        ' PurgeBadData runs before InitTrees so that the trees are built from the purged project.
        TheProject.PurgeBadData()
        InitTrees()

        If tvwCircuits.SelectedNode Is Nothing Then
            ' bInit makes pgCircuit_SelectedGridItemChanged ignore grid changes caused by this
            ' programmatic selection, so no profile editor opens during set-up.
            bInit = True
            ' When the project has no DHW group with a circuit, the root has no children and
            ' nothing is selected.
            If tvwCircuits.Root IsNot Nothing Then
                If tvwCircuits.Root.Children.Count > 0 Then
                    tvwCircuits.SelectedNode = tvwCircuits.Root.Children(0)
                End If
            End If
            bInit = False
        End If

        ' The circuit menu is enabled only while the circuit tree has a selection;
        ' tvwCircuits_SelectionChanged keeps it in step after this.
        If tvwCircuits.SelectedNodes.Count = 0 Then
            mnuCircuits.Enabled = False
        Else
            mnuCircuits.Enabled = True
        End If

        ActiveGrid = pgCircuit

        Initialise = True
    End Function

    ''' <summary>
    ''' Shows one message for the first problem found and returns False. The checks run in this
    ''' order: an unassigned zone (only when LCUKBR() is True), then a circuit node with no zones,
    ''' then each circuit's settings in Plantroom.Circuits order. True means every check passed.
    ''' </summary>
    Public Overrides Function ValidatePage() As Boolean
        ' Initialise is run again so that the checks below read trees rebuilt from the current,
        ' purged project rather than the nodes as the user last moved them.
        Initialise(TheProject)
        ' All zones must be assigned to a circuit
        If LCUKBR() Then
            ' componentModelField holds only system nodes that still have at least one unassigned
            ' zone, so any root node here proves that an unassigned zone exists.
            If componentModelField.Nodes.Count > 0 Then
                MsgBox(RM.GetString("STR_NotAllZonesAppliedToADHWCircuit"))
                Return False
            End If
        End If

        ' Iterate through all circuits, are they all attached to zones?
        For Each N As Node In Me.circuitModelField.Nodes
            ' A root circuit node with no child nodes is a DHW group to which no zone is assigned.
            If N.Nodes.Count = 0 Then
                ' The cast holds because InitTrees tags every root of the circuit model with a
                ' DHWGroup and makes nodes only for groups whose Circuit is set, so circ is not
                ' Nothing here.
                Dim circ As BaseCircuit = DirectCast(N.Tag, DHWGroup).Circuit
                ' Imported circuits without zones are not reported
                If Not circ.AlreadyExported Then
                    MsgBox(FmtStr("FMT_NameDoesNotServeAnyZones", N.Text))
                    Return False
                End If
            End If
        Next


        ' Check the circuit, pump, exchanger and tank settings
        For Each circ As BaseCircuit In TheProject.Plantroom.Circuits
            ' Exported circuits are skipped entirely; only circuits that are not yet exported have
            ' their values checked.
            If Not circ.AlreadyExported Then

                ' Circuit types without a Case here, such as HDC_CHP or D_BoilerExch, pass with no
                ' checks. Inside a Case the checks run top to bottom, and the first failing one
                ' returns False.
                Select Case circ.Type

                    Case CircuitType.D_OneBoiler
                        Dim N As dcircBoilerNoTank = DirectCast(circ, dcircBoilerNoTank)
                        ' A length of exactly 0 is accepted; only negative lengths fail.
                        If N.CircuitLength < 0 Then
                            MsgBox(FmtStr("FMT_CircuitLengthForNameShouldBeNoLessThan0", circ.Name))
                            Return False
                        End If
                        ' Distribution efficiency is held as a percentage and must lie in (0,
                        ' 100]. For example, 85 passes, 0 fails here and 120 fails at the next
                        ' check.
                        If N.DHWGroup.DistributionEfficiency <= 0 Then
                            MsgBox(FmtStr("FMT_DistributionEfficiencyForNameShouldBeGreaterThan0", circ.Name))
                            Return False
                        End If
                        If N.DHWGroup.DistributionEfficiency > 100 Then
                            MsgBox(FmtStr("FMT_DistributionEfficiencyForNameShouldBeNoGreaterThan100", circ.Name))
                            Return False
                        End If
                        ' Pump efficiency is a fraction, not a percentage, and must lie in (0, 1].
                        ' For example, 0.7 passes while 70, typed as a percent, fails the upper
                        ' bound below.
                        If N.Pump.Efficiency <= 0 Then
                            MsgBox(FmtStr("FMT_PumpEfficiencyForNameShouldBeGreaterThan0", circ.Name))
                            Return False
                        End If
                        If N.Pump.Efficiency > 1 Then
                            MsgBox(FmtStr("FMT_PumpEfficiencyForNameShouldBeNoGreaterThan1", circ.Name))
                            Return False
                        End If

                    ' Adds a second pump and a tank to the one-boiler checks: BoilerPump and
                    ' GroupPump must both lie in (0, 1]. Both pumps fail with the same message
                    ' text, so the user is not told which pump is at fault.
                    Case CircuitType.D_BoilerTank
                        Dim N As dcircBoilerTank = DirectCast(circ, dcircBoilerTank)
                        If N.CircuitLength < 0 Then
                            MsgBox(FmtStr("FMT_CircuitLengthForNameShouldBeNoLessThan0", circ.Name))
                            Return False
                        End If
                        If N.DHWGroup.DistributionEfficiency <= 0 Then
                            MsgBox(FmtStr("FMT_DistributionEfficiencyForNameShouldBeGreaterThan0", circ.Name))
                            Return False
                        End If
                        If N.DHWGroup.DistributionEfficiency > 100 Then
                            MsgBox(FmtStr("FMT_DistributionEfficiencyForNameShouldBeNoGreaterThan100", circ.Name))
                            Return False
                        End If
                        If N.BoilerPump.Efficiency <= 0 Then
                            MsgBox(FmtStr("FMT_PumpEfficiencyForNameShouldBeGreaterThan0", circ.Name))
                            Return False
                        End If
                        If N.BoilerPump.Efficiency > 1 Then
                            MsgBox(FmtStr("FMT_PumpEfficiencyForNameShouldBeNoGreaterThan1", circ.Name))
                            Return False
                        End If
                        If N.GroupPump.Efficiency <= 0 Then
                            MsgBox(FmtStr("FMT_PumpEfficiencyForNameShouldBeGreaterThan0", circ.Name))
                            Return False
                        End If
                        If N.GroupPump.Efficiency > 1 Then
                            MsgBox(FmtStr("FMT_PumpEfficiencyForNameShouldBeNoGreaterThan1", circ.Name))
                            Return False
                        End If
                        ' Tank height must be above 0, so zero fails as well as negative values.
                        If N.Tank.Height <= 0 Then
                            MsgBox(FmtStr("FMT_TankHeightForNameShouldBeGreaterThan0", circ.Name))
                            Return False
                        End If
                        ' When insulation is Sized, only the heat loss figure must be
                        ' positive. Otherwise both conductivity and thickness must be positive,
                        ' and the heat loss is not checked.
                        If N.Tank.InsulationSizeType = tpdxEnums.TankInsulationSizeType.Sized Then
                            If N.Tank.HeatLossForInsulationSizing <= 0 Then
                                MsgBox(FmtStr("FMT_TankHeatLossForNameShouldBeGreaterThan0", circ.Name))
                                Return False
                            End If
                        Else
                            If N.Tank.InsulationConductivity <= 0.0 Then
                                MsgBox(FmtStr("FMT_TankInsCondForNameShouldBeGreaterThan0", circ.Name))
                                Return False
                            End If

                            If N.Tank.InsulationThickness <= 0.0 Then
                                MsgBox(FmtStr("FMT_TankInsThicknessForNameShouldBeGreaterThan0", circ.Name))
                                Return False
                            End If
                        End If
                        ' Volume is checked last, after the insulation branch, and zero fails.
                        If N.Tank.Volume <= 0 Then
                            MsgBox(FmtStr("FMT_TankVolumeForNameShouldBeGreaterThan0", circ.Name))
                            Return False
                        End If

                    ' Checks the same fields in the same order as D_BoilerTank, on the
                    ' dcircBoiler1TankSHW type.
                    Case CircuitType.D_BoilerTankSHW
                        Dim N As dcircBoiler1TankSHW = DirectCast(circ, dcircBoiler1TankSHW)
                        If N.CircuitLength < 0 Then
                            MsgBox(FmtStr("FMT_CircuitLengthForNameShouldBeNoLessThan0", circ.Name))
                            Return False
                        End If
                        If N.DHWGroup.DistributionEfficiency <= 0 Then
                            MsgBox(FmtStr("FMT_DistributionEfficiencyForNameShouldBeGreaterThan0", circ.Name))
                            Return False
                        End If
                        If N.DHWGroup.DistributionEfficiency > 100 Then
                            MsgBox(FmtStr("FMT_DistributionEfficiencyForNameShouldBeNoGreaterThan100", circ.Name))
                            Return False
                        End If
                        If N.BoilerPump.Efficiency <= 0 Then
                            MsgBox(FmtStr("FMT_PumpEfficiencyForNameShouldBeGreaterThan0", circ.Name))
                            Return False
                        End If
                        If N.BoilerPump.Efficiency > 1 Then
                            MsgBox(FmtStr("FMT_PumpEfficiencyForNameShouldBeNoGreaterThan1", circ.Name))
                            Return False
                        End If
                        If N.GroupPump.Efficiency <= 0 Then
                            MsgBox(FmtStr("FMT_PumpEfficiencyForNameShouldBeGreaterThan0", circ.Name))
                            Return False
                        End If
                        If N.GroupPump.Efficiency > 1 Then
                            MsgBox(FmtStr("FMT_PumpEfficiencyForNameShouldBeNoGreaterThan1", circ.Name))
                            Return False
                        End If
                        If N.Tank.Height <= 0 Then
                            MsgBox(FmtStr("FMT_TankHeightForNameShouldBeGreaterThan0", circ.Name))
                            Return False
                        End If
                        If N.Tank.InsulationSizeType = tpdxEnums.TankInsulationSizeType.Sized Then
                            If N.Tank.HeatLossForInsulationSizing <= 0 Then
                                MsgBox(FmtStr("FMT_TankHeatLossForNameShouldBeGreaterThan0", circ.Name))
                                Return False
                            End If
                        Else
                            If N.Tank.InsulationConductivity <= 0.0 Then
                                MsgBox(FmtStr("FMT_TankInsCondForNameShouldBeGreaterThan0", circ.Name))
                                Return False
                            End If

                            If N.Tank.InsulationThickness <= 0.0 Then
                                MsgBox(FmtStr("FMT_TankInsThicknessForNameShouldBeGreaterThan0", circ.Name))
                                Return False
                            End If
                        End If
                        If N.Tank.Volume <= 0 Then
                            MsgBox(FmtStr("FMT_TankVolumeForNameShouldBeGreaterThan0", circ.Name))
                            Return False
                        End If

                    ' BoilerTank and shwTank each go through the full tank checks, BoilerTank
                    ' first. The tank messages are shared, so the message names the circuit but
                    ' not the tank.
                    Case CircuitType.D_Boiler2TankSHW
                        Dim N As dcircBoiler2TankSHW = DirectCast(circ, dcircBoiler2TankSHW)
                        If N.CircuitLength < 0 Then
                            MsgBox(FmtStr("FMT_CircuitLengthForNameShouldBeNoLessThan0", circ.Name))
                            Return False
                        End If
                        If N.DHWGroup.DistributionEfficiency <= 0 Then
                            MsgBox(FmtStr("FMT_DistributionEfficiencyForNameShouldBeGreaterThan0", circ.Name))
                            Return False
                        End If
                        If N.DHWGroup.DistributionEfficiency > 100 Then
                            MsgBox(FmtStr("FMT_DistributionEfficiencyForNameShouldBeNoGreaterThan100", circ.Name))
                            Return False
                        End If
                        If N.BoilerPump.Efficiency <= 0 Then
                            MsgBox(FmtStr("FMT_PumpEfficiencyForNameShouldBeGreaterThan0", circ.Name))
                            Return False
                        End If
                        If N.BoilerPump.Efficiency > 1 Then
                            MsgBox(FmtStr("FMT_PumpEfficiencyForNameShouldBeNoGreaterThan1", circ.Name))
                            Return False
                        End If
                        If N.GroupPump.Efficiency <= 0 Then
                            MsgBox(FmtStr("FMT_PumpEfficiencyForNameShouldBeGreaterThan0", circ.Name))
                            Return False
                        End If
                        If N.GroupPump.Efficiency > 1 Then
                            MsgBox(FmtStr("FMT_PumpEfficiencyForNameShouldBeNoGreaterThan1", circ.Name))
                            Return False
                        End If
                        If N.BoilerTank.Height <= 0 Then
                            MsgBox(FmtStr("FMT_TankHeightForNameShouldBeGreaterThan0", circ.Name))
                            Return False
                        End If
                        If N.BoilerTank.InsulationSizeType = tpdxEnums.TankInsulationSizeType.Sized Then
                            If N.BoilerTank.HeatLossForInsulationSizing <= 0 Then
                                MsgBox(FmtStr("FMT_TankHeatLossForNameShouldBeGreaterThan0", circ.Name))
                                Return False
                            End If
                        Else
                            If N.BoilerTank.InsulationConductivity <= 0.0 Then
                                MsgBox(FmtStr("FMT_TankInsCondForNameShouldBeGreaterThan0", circ.Name))
                                Return False
                            End If

                            If N.BoilerTank.InsulationThickness <= 0.0 Then
                                MsgBox(FmtStr("FMT_TankInsThicknessForNameShouldBeGreaterThan0", circ.Name))
                                Return False
                            End If
                        End If
                        If N.BoilerTank.Volume <= 0 Then
                            MsgBox(FmtStr("FMT_TankVolumeForNameShouldBeGreaterThan0", circ.Name))
                            Return False
                        End If
                        If N.shwTank.Height <= 0 Then
                            MsgBox(FmtStr("FMT_TankHeightForNameShouldBeGreaterThan0", circ.Name))
                            Return False
                        End If
                        If N.shwTank.InsulationSizeType = tpdxEnums.TankInsulationSizeType.Sized Then
                            If N.shwTank.HeatLossForInsulationSizing <= 0 Then
                                MsgBox(FmtStr("FMT_TankHeatLossForNameShouldBeGreaterThan0", circ.Name))
                                Return False
                            End If
                        Else
                            If N.shwTank.InsulationConductivity <= 0.0 Then
                                MsgBox(FmtStr("FMT_TankInsCondForNameShouldBeGreaterThan0", circ.Name))
                                Return False
                            End If

                            If N.shwTank.InsulationThickness <= 0.0 Then
                                MsgBox(FmtStr("FMT_TankInsThicknessForNameShouldBeGreaterThan0", circ.Name))
                                Return False
                            End If
                        End If
                        If N.shwTank.Volume <= 0 Then
                            MsgBox(FmtStr("FMT_TankVolumeForNameShouldBeGreaterThan0", circ.Name))
                            Return False
                        End If

                    ' For the HD types the checks run on the DHWCircuit part of the combined
                    ' circuit, while the messages still use the outer circuit's name. Only
                    ' GroupPump is checked; there is no boiler pump check here.
                    Case CircuitType.HD_BoilerTank
                        Dim N As dcircTank = DirectCast(circ, hdcircBoilerTank).DHWCircuit
                        If N.CircuitLength < 0 Then
                            MsgBox(FmtStr("FMT_CircuitLengthForNameShouldBeNoLessThan0", circ.Name))
                            Return False
                        End If
                        If N.DHWGroup.DistributionEfficiency <= 0 Then
                            MsgBox(FmtStr("FMT_DistributionEfficiencyForNameShouldBeGreaterThan0", circ.Name))
                            Return False
                        End If
                        If N.DHWGroup.DistributionEfficiency > 100 Then
                            MsgBox(FmtStr("FMT_DistributionEfficiencyForNameShouldBeNoGreaterThan100", circ.Name))
                            Return False
                        End If
                        If N.GroupPump.Efficiency <= 0 Then
                            MsgBox(FmtStr("FMT_PumpEfficiencyForNameShouldBeGreaterThan0", circ.Name))
                            Return False
                        End If
                        If N.GroupPump.Efficiency > 1 Then
                            MsgBox(FmtStr("FMT_PumpEfficiencyForNameShouldBeNoGreaterThan1", circ.Name))
                            Return False
                        End If
                        If N.Tank.Height <= 0 Then
                            MsgBox(FmtStr("FMT_TankHeightForNameShouldBeGreaterThan0", circ.Name))
                            Return False
                        End If
                        If N.Tank.InsulationSizeType = tpdxEnums.TankInsulationSizeType.Sized Then
                            If N.Tank.HeatLossForInsulationSizing <= 0 Then
                                MsgBox(FmtStr("FMT_TankHeatLossForNameShouldBeGreaterThan0", circ.Name))
                                Return False
                            End If
                        Else
                            If N.Tank.InsulationConductivity <= 0.0 Then
                                MsgBox(FmtStr("FMT_TankInsCondForNameShouldBeGreaterThan0", circ.Name))
                                Return False
                            End If

                            If N.Tank.InsulationThickness <= 0.0 Then
                                MsgBox(FmtStr("FMT_TankInsThicknessForNameShouldBeGreaterThan0", circ.Name))
                                Return False
                            End If
                        End If
                        If N.Tank.Volume <= 0 Then
                            MsgBox(FmtStr("FMT_TankVolumeForNameShouldBeGreaterThan0", circ.Name))
                            Return False
                        End If

                    Case CircuitType.HD_BoilerTankSHW
                        ' Same checks as HD_BoilerTank, taken from the DHWCircuit of an
                        ' hdcircBoiler1TankSHW.
                        Dim N As dcircTank = DirectCast(circ, hdcircBoiler1TankSHW).DHWCircuit
                        If N.CircuitLength < 0 Then
                            MsgBox(FmtStr("FMT_CircuitLengthForNameShouldBeNoLessThan0", circ.Name))
                            Return False
                        End If
                        If N.DHWGroup.DistributionEfficiency <= 0 Then
                            MsgBox(FmtStr("FMT_DistributionEfficiencyForNameShouldBeGreaterThan0", circ.Name))
                            Return False
                        End If
                        If N.DHWGroup.DistributionEfficiency > 100 Then
                            MsgBox(FmtStr("FMT_DistributionEfficiencyForNameShouldBeNoGreaterThan100", circ.Name))
                            Return False
                        End If
                        If N.GroupPump.Efficiency <= 0 Then
                            MsgBox(FmtStr("FMT_PumpEfficiencyForNameShouldBeGreaterThan0", circ.Name))
                            Return False
                        End If
                        If N.GroupPump.Efficiency > 1 Then
                            MsgBox(FmtStr("FMT_PumpEfficiencyForNameShouldBeNoGreaterThan1", circ.Name))
                            Return False
                        End If
                        If N.Tank.Height <= 0 Then
                            MsgBox(FmtStr("FMT_TankHeightForNameShouldBeGreaterThan0", circ.Name))
                            Return False
                        End If
                        If N.Tank.InsulationSizeType = tpdxEnums.TankInsulationSizeType.Sized Then
                            If N.Tank.HeatLossForInsulationSizing <= 0 Then
                                MsgBox(FmtStr("FMT_TankHeatLossForNameShouldBeGreaterThan0", circ.Name))
                                Return False
                            End If
                        Else
                            If N.Tank.InsulationConductivity <= 0.0 Then
                                MsgBox(FmtStr("FMT_TankInsCondForNameShouldBeGreaterThan0", circ.Name))
                                Return False
                            End If

                            If N.Tank.InsulationThickness <= 0.0 Then
                                MsgBox(FmtStr("FMT_TankInsThicknessForNameShouldBeGreaterThan0", circ.Name))
                                Return False
                            End If
                        End If
                        If N.Tank.Volume <= 0 Then
                            MsgBox(FmtStr("FMT_TankVolumeForNameShouldBeGreaterThan0", circ.Name))
                            Return False
                        End If

                    Case CircuitType.HD_Boiler2TankSHW
                        ' Height and volume failures use separate primary and secondary message
                        ' keys, but insulation failures use the shared tank keys for both tanks.
                        Dim N As dcirc2Tank = DirectCast(circ, hdcircBoiler2TankSHW).DHWCircuit
                        If N.CircuitLength < 0 Then
                            MsgBox(FmtStr("FMT_CircuitLengthForNameShouldBeNoLessThan0", circ.Name))
                            Return False
                        End If
                        If N.DHWGroup.DistributionEfficiency <= 0 Then
                            MsgBox(FmtStr("FMT_DistributionEfficiencyForNameShouldBeGreaterThan0", circ.Name))
                            Return False
                        End If
                        If N.DHWGroup.DistributionEfficiency > 100 Then
                            MsgBox(FmtStr("FMT_DistributionEfficiencyForNameShouldBeNoGreaterThan100", circ.Name))
                            Return False
                        End If
                        If N.GroupPump.Efficiency <= 0 Then
                            MsgBox(FmtStr("FMT_PumpEfficiencyForNameShouldBeGreaterThan0", circ.Name))
                            Return False
                        End If
                        If N.GroupPump.Efficiency > 1 Then
                            MsgBox(FmtStr("FMT_PumpEfficiencyForNameShouldBeNoGreaterThan1", circ.Name))
                            Return False
                        End If
                        If N.PrimaryTank.Height <= 0 Then
                            MsgBox(FmtStr("FMT_PrimaryTankHeightForNameShouldBeGreaterThan0", circ.Name))
                            Return False
                        End If
                        If N.PrimaryTank.InsulationSizeType = tpdxEnums.TankInsulationSizeType.Sized Then
                            If N.PrimaryTank.HeatLossForInsulationSizing <= 0 Then
                                MsgBox(FmtStr("FMT_TankHeatLossForNameShouldBeGreaterThan0", circ.Name))
                                Return False
                            End If
                        Else
                            If N.PrimaryTank.InsulationConductivity <= 0.0 Then
                                MsgBox(FmtStr("FMT_TankInsCondForNameShouldBeGreaterThan0", circ.Name))
                                Return False
                            End If

                            If N.PrimaryTank.InsulationThickness <= 0.0 Then
                                MsgBox(FmtStr("FMT_TankInsThicknessForNameShouldBeGreaterThan0", circ.Name))
                                Return False
                            End If
                        End If
                        If N.PrimaryTank.Volume <= 0 Then
                            MsgBox(FmtStr("FMT_PrimaryTankVolumeForNameShouldBeGreaterThan0", circ.Name))
                            Return False
                        End If
                        If N.SecondaryTank.Height <= 0 Then
                            MsgBox(FmtStr("FMT_SecondaryTankHeightForNameShouldBeGreaterThan0", circ.Name))
                            Return False
                        End If
                        If N.SecondaryTank.InsulationSizeType = tpdxEnums.TankInsulationSizeType.Sized Then
                            If N.SecondaryTank.HeatLossForInsulationSizing <= 0 Then
                                MsgBox(FmtStr("FMT_TankHeatLossForNameShouldBeGreaterThan0", circ.Name))
                                Return False
                            End If
                        Else
                            If N.SecondaryTank.InsulationConductivity <= 0.0 Then
                                MsgBox(FmtStr("FMT_TankInsCondForNameShouldBeGreaterThan0", circ.Name))
                                Return False
                            End If

                            If N.SecondaryTank.InsulationThickness <= 0.0 Then
                                MsgBox(FmtStr("FMT_TankInsThicknessForNameShouldBeGreaterThan0", circ.Name))
                                Return False
                            End If
                        End If
                        If N.SecondaryTank.Volume <= 0 Then
                            MsgBox(FmtStr("FMT_SecondaryTankVolumeForNameShouldBeGreaterThan0", circ.Name))
                            Return False
                        End If

                    Case CircuitType.HD_BoilerCHP
                        ' The DHW side here has a single Pump and an Exchanger instead of a tank,
                        ' so no tank checks apply.
                        Dim N As dcircBoilerExch = DirectCast(circ, hdcircBoilerCHP).DHWCircuit
                        If N.CircuitLength < 0 Then
                            MsgBox(FmtStr("FMT_CircuitLengthForNameShouldBeNoLessThan0", circ.Name))
                            Return False
                        End If
                        If N.DHWGroup.DistributionEfficiency <= 0 Then
                            MsgBox(FmtStr("FMT_DistributionEfficiencyForNameShouldBeGreaterThan0", circ.Name))
                            Return False
                        End If
                        If N.DHWGroup.DistributionEfficiency > 100 Then
                            MsgBox(FmtStr("FMT_DistributionEfficiencyForNameShouldBeNoGreaterThan100", circ.Name))
                            Return False
                        End If
                        If N.Pump.Efficiency <= 0 Then
                            MsgBox(FmtStr("FMT_PumpEfficiencyForNameShouldBeGreaterThan0", circ.Name))
                            Return False
                        End If
                        If N.Pump.Efficiency > 1 Then
                            MsgBox(FmtStr("FMT_PumpEfficiencyForNameShouldBeNoGreaterThan1", circ.Name))
                            Return False
                        End If
                        ' The setpoint is checked only when the exchanger has a bypass; without
                        ' one any setpoint passes.
                        If N.Exchanger.Bypass <> tpdxEnums.HeatExchangerBypassType.None Then
                            If N.Exchanger.Setpoint <= 0 Then
                                MsgBox(FmtStr("FMT_ExchangerSetpointForNameShouldBeGreaterThan0", circ.Name))
                                Return False
                            End If
                        End If

                    Case CircuitType.HD_BoilerCHPTank
                        ' Combines both kinds of check: PrimaryPump and SecondaryPump must lie in
                        ' (0, 1], then the bypass-dependent setpoint is checked, then the full
                        ' tank checks run.
                        Dim N As dcircBoilerExchTank = DirectCast(circ, hdcircBoilerCHPTank).DHWCircuit
                        If N.CircuitLength < 0 Then
                            MsgBox(FmtStr("FMT_CircuitLengthForNameShouldBeNoLessThan0", circ.Name))
                            Return False
                        End If
                        If N.DHWGroup.DistributionEfficiency <= 0 Then
                            MsgBox(FmtStr("FMT_DistributionEfficiencyForNameShouldBeGreaterThan0", circ.Name))
                            Return False
                        End If
                        If N.DHWGroup.DistributionEfficiency > 100 Then
                            MsgBox(FmtStr("FMT_DistributionEfficiencyForNameShouldBeNoGreaterThan100", circ.Name))
                            Return False
                        End If
                        If N.PrimaryPump.Efficiency <= 0 Then
                            MsgBox(FmtStr("FMT_PumpEfficiencyForNameShouldBeGreaterThan0", circ.Name))
                            Return False
                        End If
                        If N.PrimaryPump.Efficiency > 1 Then
                            MsgBox(FmtStr("FMT_PumpEfficiencyForNameShouldBeNoGreaterThan1", circ.Name))
                            Return False
                        End If
                        If N.SecondaryPump.Efficiency <= 0 Then
                            MsgBox(FmtStr("FMT_PumpEfficiencyForNameShouldBeGreaterThan0", circ.Name))
                            Return False
                        End If
                        If N.SecondaryPump.Efficiency > 1 Then
                            MsgBox(FmtStr("FMT_PumpEfficiencyForNameShouldBeNoGreaterThan1", circ.Name))
                            Return False
                        End If
                        If N.Exchanger.Bypass <> tpdxEnums.HeatExchangerBypassType.None Then
                            If N.Exchanger.Setpoint <= 0 Then
                                MsgBox(FmtStr("FMT_ExchangerSetpointForNameShouldBeGreaterThan0", circ.Name))
                                Return False
                            End If
                        End If
                        If N.Tank.Height <= 0 Then
                            MsgBox(FmtStr("FMT_TankHeightForNameShouldBeGreaterThan0", circ.Name))
                            Return False
                        End If
                        If N.Tank.InsulationSizeType = tpdxEnums.TankInsulationSizeType.Sized Then
                            If N.Tank.HeatLossForInsulationSizing <= 0 Then
                                MsgBox(FmtStr("FMT_TankHeatLossForNameShouldBeGreaterThan0", circ.Name))
                                Return False
                            End If
                        Else
                            If N.Tank.InsulationConductivity <= 0.0 Then
                                MsgBox(FmtStr("FMT_TankInsCondForNameShouldBeGreaterThan0", circ.Name))
                                Return False
                            End If

                            If N.Tank.InsulationThickness <= 0.0 Then
                                MsgBox(FmtStr("FMT_TankInsThicknessForNameShouldBeGreaterThan0", circ.Name))
                                Return False
                            End If
                        End If
                        If N.Tank.Volume <= 0 Then
                            MsgBox(FmtStr("FMT_TankVolumeForNameShouldBeGreaterThan0", circ.Name))
                            Return False
                        End If

                End Select
            End If
        Next

        ' Reached only when no check above returned False, including the case where the project
        ' has no circuits at all.
        Return True
    End Function

    ' Build both trees from the model
    Private Sub InitTrees()


        ' Both models are emptied and refilled rather than replaced, so each tree view is pointed
        ' again at the same model object at the end.
        circuitModelField.Nodes.Clear()
        componentModelField.Nodes.Clear()

        ' Maps each group to its root node so that, while the systems are walked below, a zone can
        ' be hung under its group's node with one lookup.
        Dim Gmapping As New Dictionary(Of BaseGroup, CircuitNode)

        ' Get circuit groups in model
        Dim deadGrps As New ObjectModel.Collection(Of BaseGroup)
        For Each G As DHWGroup In TheProject.Plantroom.DHWGroups
            ' A group whose Circuit is Nothing gets no node and is collected for removal.
            If G.Circuit Is Nothing Then
                deadGrps.Add(G)
            Else
                Dim N As New CircuitNode(G.Circuit.Name, False, True, False)
                N.Image = imgs.Images("dhwcirc")
                N.Tag = G
                N.Details = G.Circuit.TypeStr
                Gmapping.Add(G, N)
                Me.circuitModelField.Nodes.Add(N)
            End If
        Next
        ' Groups are removed only after the loop over DHWGroups has ended, because changing the
        ' collection inside the loop that walks it would disturb the enumeration. Afterwards the
        ' project holds no DHW group without a circuit.
        For i As Integer = deadGrps.Count - 1 To 0 Step -1
            TheProject.Plantroom.DHWGroups.Remove(deadGrps(i))
        Next

        ' Each system gets a plain Node. Its zones become CircuitNode children either of that
        ' system node, when unassigned, or of their group's node in the circuit tree.
        For Each S As HVACSystem In TheProject.Systems
            Dim N1 As New Node
            ' The label joins name and type; for example, a system named Sys1 whose TypeStr is
            ' TypeA shows as Sys1 [TypeA].
            N1.Text = S.Name & " [" & S.TypeStr & "]"
            N1.Image = imgs.Images("system")
            N1.Tag = S
            For Each Z As Zone In S.Zones
                Dim N2 As New CircuitNode(Z.Name, False, False, False)
                ' Details holds the system name, so an assigned zone in the circuit tree still
                ' shows which system it belongs to.
                N2.Details = S.Name
                N2.Tag = Z
                N2.Image = imgs.Images("zload")
                If Z.DHWGroup Is Nothing Then
                    N1.Nodes.Add(N2)
                Else
                    Try
                        ' If the zone points at a group with no node, such as one just removed for
                        ' lacking a circuit, the dictionary lookup throws. The zone's link is then
                        ' cleared and it is listed as unassigned, which writes the change back to
                        ' the project.
                        Gmapping(Z.DHWGroup).Nodes.Add(N2)
                    Catch ex As Exception
                        Z.DHWGroup = Nothing
                        N1.Nodes.Add(N2)
                    End Try
                End If
            Next


            ' A system is listed only while it has at least one unassigned zone, so a system whose
            ' zones are all assigned drops out of the zone tree.
            If N1.Nodes.Count > 0 Then
                componentModelField.Nodes.Add(N1)
            End If
        Next

        tvwComponents.Model = componentModelField
        ' Column sort orders are reset to None so that the next header click in either
        ' ColumnClicked handler starts with an ascending sort of the freshly built, unsorted
        ' roots.
        For Each C As EDSL.Controls.Tree.TreeColumn In tvwComponents.Columns
            C.SortOrder = SortOrder.None
        Next
        ' Both trees start collapsed after every rebuild, so the expansion state is not kept
        ' across refreshes.
        tvwComponents.CollapseAll()

        tvwCircuits.Model = circuitModelField
        For Each C As EDSL.Controls.Tree.TreeColumn In tvwCircuits.Columns
            C.SortOrder = SortOrder.None
        Next
        tvwCircuits.CollapseAll()
    End Sub


    ' Stage 3
    ' Component Trees
    Private Sub btnExpandZones_Click(sender As Object, e As EventArgs) Handles btnExpandComps.Click
        tvwComponents.ExpandAll()
    End Sub

    Private Sub btnCollapseZones_Click(sender As Object, e As EventArgs) Handles btnCollapseComps.Click
        tvwComponents.CollapseAll()
    End Sub

    Private Sub btnRefreshZones_Click(sender As Object, e As EventArgs) Handles btnRefreshComps.Click
        ' InitTrees reads zone and group links from the project, so a refresh shows whatever the
        ' drags and commands have written there.
        InitTrees()
    End Sub

    ' Circuit Trees
    Private Sub btnRemSys_Click(sender As Object, e As EventArgs) Handles btnRemCirc.Click
        ' Same action as btnRemoveSystem and the Delete key in the circuit tree.
        RemoveSystems()
    End Sub

    Private Sub btnSysExpand_Click(sender As Object, e As EventArgs) Handles btnCircExpand.Click
        tvwCircuits.ExpandAll()
    End Sub

    Private Sub btnSysCollapse_Click(sender As Object, e As EventArgs) Handles btnCircCollapse.Click
        tvwCircuits.CollapseAll()
    End Sub

    Private Sub btnSysRefresh_Click(sender As Object, e As EventArgs) Handles btnCircRefresh.Click
        InitTrees()
    End Sub


    ''' <summary>
    ''' Records which tree last started a drag. It is set in both ItemDrag handlers and never
    ''' cleared, and the drop-side handlers compare against it to tell where dragged nodes came
    ''' from.
    ''' </summary>
    Private dragSource As TreeViewAdv

    Private Sub tvwZones_ItemDrag(sender As Object, e As ItemDragEventArgs) Handles tvwComponents.ItemDrag
        dragSource = tvwComponents
        ' The payload is the tree's SelectedNodes, a ReadOnlyCollection of TreeNodeAdv whose Tag
        ' properties hold the model nodes. Both DragEnter handlers test for exactly this type.
        tvwComponents.DoDragDrop(tvwComponents.SelectedNodes, DragDropEffects.All)
    End Sub

    Private Sub tvwSystems_DragEnter(sender As Object, e As DragEventArgs) Handles tvwCircuits.DragEnter
        ' The circuit tree accepts a drop from either tree as long as the payload type matches;
        ' the drop handler works out the source later.
        If Not e.Data.GetDataPresent(GetType(Collections.ObjectModel.ReadOnlyCollection(Of TreeNodeAdv))) Then
            e.Effect = DragDropEffects.None
        Else
            e.Effect = DragDropEffects.Move
        End If
    End Sub

    ''' <summary>
    ''' Finds or creates the target group, collects the zone nodes from the dragged selection, then
    ''' links each zone to the group and moves its node under the group node.
    ''' </summary>
    Private Sub tvwSystems_DragDrop(sender As Object, e As DragEventArgs) Handles tvwCircuits.DragDrop

        Dim DHWG As DHWGroup = Nothing
        Dim _CircNode As CircuitNode = Nothing

        Try

            Dim _DroppPos As DropPosition = tvwCircuits.DropPosition
            ' The cast fails when the drop lands where there is no CircuitNode, such as empty
            ' space. The exception is swallowed, _CircNode stays Nothing, and that selects the
            ' new-circuit branch below.
            _CircNode = DirectCast(_DroppPos.Node.Tag, CircuitNode)

        Catch ex As Exception

        End Try

        If _CircNode IsNot Nothing Then ' Check if new system created or existing system is dragged on.

            ' A node flagged IsCircuit is replaced by its first child, so it must have at least
            ' one child.
            If _CircNode.IsCircuit = True Then

                _CircNode = _CircNode.Nodes(0)

            End If

            ' A zone node, flagged neither circuit nor group, is replaced by its parent, which in
            ' the circuit tree is the group node whose Tag is the DHWGroup.
            If Not _CircNode.IsCircuit AndAlso Not _CircNode.IsGroup Then

                _CircNode = _CircNode.Parent

            End If

            DHWG = DirectCast(_CircNode.Tag, DHWGroup)

        Else

            ' With no target node, a new DHW group with a dcircBoilerNoTank circuit is made, so
            ' dropping zones on empty space gives them a boiler-only circuit of their own.
            DHWG = New DHWGroup(TheProject.Plantroom)

            Dim SysCirc As New dcircBoilerNoTank(TheProject.Plantroom, DHWG)

            ' The circuit is added to Plantroom.Circuits and its root node is added directly,
            ' without InitTrees. DHWG.Circuit must already be set once the circuit has been built,
            ' because its Name and TypeStr are read next.
            TheProject.Plantroom.Circuits.Add(SysCirc)

            _CircNode = New CircuitNode(DHWG.Circuit.Name, False, True, False)
            _CircNode.Image = imgs.Images("dhwcirc")
            _CircNode.Tag = DHWG
            _CircNode.Details = DHWG.Circuit.TypeStr
            circuitModelField.Nodes.Add(_CircNode)

        End If

        ' Which model is doing the dragging ?

        Dim _list As ObjectModel.Collection(Of Node) = Nothing
        ' sender is always tvwCircuits here, so this branch runs only when the drag began in the
        ' circuit tree, that is, when zones are moved between groups. Otherwise the nodes come
        ' from the zone tree.
        If sender Is dragSource Then
            _list = GetNodesFromRight(e.Data.GetData(GetType(Collections.ObjectModel.ReadOnlyCollection(Of TreeNodeAdv))))
        Else
            _list = GetNodesFromLeft(e.Data.GetData(GetType(Collections.ObjectModel.ReadOnlyCollection(Of TreeNodeAdv))))
        End If

        ' Layout of both trees is suspended while nodes move, since a drag from the zone tree
        ' changes both models.
        tvwCircuits.SuspendLayout()
        tvwComponents.SuspendLayout()
        For Each N As Node In _list
            Dim oldCircuit As Node = N.Parent
            ' Each zone's DHWGroup is set before its node is moved, so the project carries the
            ' same link that InitTrees would rebuild from.
            DirectCast(N.Tag, Zone).DHWGroup = DHWG
            _CircNode.Nodes.Add(N)
            ' An old parent left with no children that is a plain Node, meaning a system node of
            ' the zone tree, is removed so the zone tree keeps only systems with unassigned zones.
            ' An emptied group node is kept, and ValidatePage later reports it.
            If oldCircuit.Nodes.Count = 0 AndAlso oldCircuit.GetType IsNot GetType(CircuitNode) Then
                oldCircuit.Parent.Nodes.Remove(oldCircuit)
            End If
        Next

        tvwCircuits.ResumeLayout()
        tvwComponents.ResumeLayout()

    End Sub

    ''' <summary>
    ''' Collects zone nodes from a selection in the circuit tree. For each selected node it looks at
    ''' grandchildren, then children, then the node itself, and keeps those flagged neither circuit
    ''' nor group. Selecting a group yields all its zones, and every node met is cast to
    ''' CircuitNode. Duplicates are kept, so selecting a group and one of its zones returns that
    ''' zone twice.
    ''' </summary>
    Private Function GetNodesFromRight(data As ObjectModel.ReadOnlyCollection(Of TreeNodeAdv)) As ObjectModel.Collection(Of Node)
        Dim res As New ObjectModel.Collection(Of Node)
        For Each N As TreeNodeAdv In data
            Dim D As CircuitNode = DirectCast(N.Tag, CircuitNode)
            For Each cN As Node In D.Nodes
                Dim CN2 As CircuitNode = DirectCast(cN, CircuitNode)
                For Each cN3 As Node In CN2.Nodes
                    Dim CN4 As CircuitNode = DirectCast(cN3, CircuitNode)
                    If Not CN4.IsCircuit AndAlso Not CN4.IsGroup Then
                        res.Add(CN4)
                    End If
                Next
                If Not CN2.IsCircuit AndAlso Not CN2.IsGroup Then
                    res.Add(CN2)
                End If
            Next
            If Not D.IsCircuit AndAlso Not D.IsGroup Then
                res.Add(D)
            End If
        Next
        GetNodesFromRight = res
    End Function

    ''' <summary>
    ''' Collects zone nodes from a selection in the zone tree, down to two levels below each
    ''' selected node. It keeps only nodes whose exact type is CircuitNode and whose Tag is set,
    ''' which leaves out the plain system nodes, so selecting a system yields all its listed zones.
    ''' </summary>
    Private Function GetNodesFromLeft(data As ObjectModel.ReadOnlyCollection(Of TreeNodeAdv)) As ObjectModel.Collection(Of Node)
        Dim res As New ObjectModel.Collection(Of Node)
        For Each N As TreeNodeAdv In data
            Dim D As Node = DirectCast(N.Tag, Node)
            For Each cN As Node In D.Nodes
                For Each cN3 As Node In cN.Nodes
                    If cN3.Tag IsNot Nothing AndAlso cN3.GetType Is GetType(CircuitNode) Then
                        res.Add(cN3)
                    End If
                Next
                If cN.Tag IsNot Nothing AndAlso cN.GetType Is GetType(CircuitNode) Then
                    res.Add(cN)
                End If
            Next
            If D.Tag IsNot Nothing AndAlso D.GetType Is GetType(CircuitNode) Then
                res.Add(D)
            End If
        Next
        Return res
    End Function

    Private Sub tvwSystems_ItemDrag(sender As Object, e As ItemDragEventArgs) Handles tvwCircuits.ItemDrag
        ' Marks the circuit tree as the drag source; both the zone tree's DragEnter and the
        ' circuit tree's DragDrop check this.
        dragSource = tvwCircuits
        tvwCircuits.DoDragDrop(tvwCircuits.SelectedNodes, DragDropEffects.All)
    End Sub

    Private Sub tvwZones_DragEnter(sender As Object, e As DragEventArgs) Handles tvwComponents.DragEnter
        ' The zone tree accepts only drags that began in the circuit tree, so dragging within the
        ' zone tree shows no drop effect.
        If e.Data.GetDataPresent(GetType(Collections.ObjectModel.ReadOnlyCollection(Of TreeNodeAdv))) AndAlso (dragSource Is tvwCircuits) Then
            e.Effect = DragDropEffects.Move
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub tvwZones_DragDrop(sender As Object, e As DragEventArgs) Handles tvwComponents.DragDrop
        ' Runs only for drags from the circuit tree, so GetNodesFromRight is the matching
        ' collector for this payload.
        Dim sdat As Collections.ObjectModel.ReadOnlyCollection(Of TreeNodeAdv) = e.Data.GetData(GetType(Collections.ObjectModel.ReadOnlyCollection(Of TreeNodeAdv)))
        Dim _list As ObjectModel.Collection(Of Node) = GetNodesFromRight(sdat)
        ' unassign zones and move them back to zone page
        For Each N As CircuitNode In _list
            ' An exception skips only the current zone; steps already done for it, such as
            ' clearing its DHWGroup or removing its node, are not undone.
            Try
                ' The zone is unlinked first, then its node is taken off its group node; the group
                ' node stays even when it is left empty.
                Dim Z As Zone = DirectCast(N.Tag, Zone)
                Z.DHWGroup = Nothing
                N.Parent.Nodes.Remove(N)
                Dim comp As HVACSystem = Nothing
                ' Takes the first system whose FindMemberByGUID returns a member for the zone's
                ' GUID.
                For Each s As HVACSystem In TheProject.Systems
                    If s.FindMemberByGUID(Z.GUID) IsNot Nothing Then
                        comp = s
                    End If
                    If comp IsNot Nothing Then Exit For
                Next

                Dim N1 As Node = Nothing
                ' Reuses the system's node when the zone tree still lists it, matched by reference
                ' on Tag; otherwise it builds one labelled the same way as in InitTrees.
                For Each X As Node In componentModelField.Nodes
                    If X.Tag Is comp Then N1 = X : Exit For
                Next
                If N1 Is Nothing Then
                    N1 = New Node
                    N1.Text = comp.Name & " [" & comp.TypeStr & "]"
                    N1.Image = imgs.Images("system")
                    N1.Tag = comp
                    componentModelField.Nodes.Add(N1)
                End If
                N1.Nodes.Add(N)
            Catch ex As Exception
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Shows the diagram for the selected node's circuit. It walks up to the group node and takes
    ''' the group's circuit, using the outer circuit's type when the circuit is part of a combined
    ''' one. It then loads a PNG embedded in the assembly for that type.
    ''' </summary>
    Private Sub UpdateImage()
        Dim _circNode As CircuitNode = Nothing
        Dim _circBase As BaseCircuit = Nothing
        Dim _bm As Bitmap = Nothing
        Dim _imgFilePath As String = ""

        ' With nothing selected, both the diagram and the property grid are cleared.
        If tvwCircuits.SelectedNode Is Nothing Then

            circPanel.Image = Nothing
            circPanel.Refresh()
            pgCircuit.SelectedObject = Nothing
            Exit Sub

        End If

        Try

            ' A selected node whose Tag is not a CircuitNode is handled the same way as no
            ' selection.
            _circNode = DirectCast(tvwCircuits.SelectedNode.Tag, CircuitNode)

        Catch ex As Exception

            circPanel.Image = Nothing
            circPanel.Refresh()
            pgCircuit.SelectedObject = Nothing
            Exit Sub

        End Try

        ' Climbs parent by parent until it reaches a group node, so every circuit-tree node must
        ' be a group or lie under one.
        Do Until _circNode.IsGroup

            _circNode = DirectCast(_circNode.Parent, CircuitNode)

        Loop

        ' Tag is read late-bound; it holds the DHWGroup set by InitTrees or by the drop handler.
        _circBase = _circNode.Tag.Circuit

        If _circBase IsNot Nothing Then

            Dim hwsh2t As BaseCircuit = Nothing

            ' A circuit with a Parent is the DHW part of a combined circuit, so the parent's type
            ' picks the diagram; for example, the DHW part of an HD_BoilerTank circuit shows
            ' hdcirc_boilertank_d.
            If _circBase.Parent IsNot Nothing Then

                hwsh2t = _circBase.Parent

            Else

                hwsh2t = _circBase

            End If

            ' Only the types listed here have a diagram base name; any other type keeps the
            ' initial value.
            Select Case hwsh2t.Type

                Case CircuitType.D_OneBoiler

                    _imgFilePath = "dhwcirc_boilernotank"

                Case CircuitType.HD_Boiler2TankSHW

                    _imgFilePath = "hdcirc_boiler2tankshw_d"

                Case CircuitType.HD_BoilerCHP

                    _imgFilePath = "hdcirc_chp_d"

                Case CircuitType.HD_BoilerCHPTank

                    _imgFilePath = "hdcirc_chptank_d"

                Case CircuitType.HD_BoilerTank

                    _imgFilePath = "hdcirc_boilertank_d"

                Case CircuitType.HD_BoilerTankSHW

                    _imgFilePath = "hdcirc_boilertankshw_d"

                Case CircuitType.HDC_CHP

                    _imgFilePath = "trigen_d"

                Case CircuitType.D_BoilerTank

                    _imgFilePath = "dhwcirc_boilerwithtank"

                Case CircuitType.D_BoilerTankSHW

                    _imgFilePath = "dhwcirc_shw1tank"

                Case CircuitType.D_Boiler2TankSHW

                    _imgFilePath = "dhwcirc_shw2tank"

            End Select

        Else

            ' A group without a circuit clears the grid, and no base name is chosen.
            pgCircuit.SelectedObject = Nothing

        End If

        Try

            ' The resource name is the class's namespace, a dot, the base name and .png; for a
            ' namespace Ns and D_BoilerTank this gives Ns.dhwcirc_boilerwithtank.png.
            _imgFilePath = Me.GetType.Namespace & "." & _imgFilePath & ".png"
            Dim aStr As System.IO.Stream = Me.GetType().Assembly.GetManifestResourceStream(_imgFilePath)

            ' GetManifestResourceStream returns Nothing for a name not embedded in the assembly,
            ' and errors while building the Bitmap are swallowed; in either case _bm stays
            ' Nothing.
            If aStr IsNot Nothing Then

                _bm = New Bitmap(aStr)

            End If

        Catch ex As Exception

        End Try

        ' SetSystemImage and Init are called on circPanel only when a bitmap was built; otherwise
        ' the panel's image is cleared and it is repainted.
        If _bm IsNot Nothing Then

            circPanel.SetSystemImage(_bm)
            circPanel.Init()

        Else

            circPanel.Image = Nothing
            circPanel.Refresh()

        End If

        ' FitImage runs after every image change, since the size mode depends on the new image's
        ' size.
        FitImage()

    End Sub

    Private Sub btnRemoveSystem_Click(sender As Object, e As EventArgs) Handles btnRemoveSystem.Click
        RemoveSystems()
    End Sub

    Private Sub tvwCircuits_NodeMouseClick(sender As Object, e As TreeNodeAdvMouseEventArgs) Handles tvwCircuits.NodeMouseClick
        ' The context menu appears only on a right click while the selected node is flagged
        ' IsCircuit; the test uses the current selection, not the node under the cursor.
        If e.Button = MouseButtons.Right AndAlso tvwCircuits.SelectedNode IsNot Nothing Then
            Dim N As CircuitNode = DirectCast(tvwCircuits.SelectedNode.Tag, CircuitNode)
            If N.IsCircuit Then
                mnuCircuits.Show(Cursor.Position.X, Cursor.Position.Y)
            End If
        End If
    End Sub


    ''' <summary>
    ''' True while this page itself changes the selection or the circuit objects.
    ''' pgCircuit_SelectedGridItemChanged returns at once while it is set, so reloading the grid
    ''' does not open the boiler or CHP profile editors.
    ''' </summary>
    Private bInit As Boolean = False
    ''' <summary>
    ''' Enables the circuit menu to match the selection, loads the first selected node's group
    ''' circuit into pgCircuit, then refreshes the diagram. bInit ends False whatever its value was
    ''' on entry.
    ''' </summary>
    Private Sub tvwCircuits_SelectionChanged(sender As Object, e As EventArgs) Handles tvwCircuits.SelectionChanged
        bInit = True

        If tvwCircuits.SelectedNodes.Count = 0 Then
            mnuCircuits.Enabled = False
        Else
            mnuCircuits.Enabled = True
        End If

        Try
            If tvwCircuits.SelectedNodes.Count > 0 Then
                Dim _circNode As CircuitNode = DirectCast(tvwCircuits.SelectedNodes(0).Tag, CircuitNode)
                ' A non-group node is moved up one level only, which reaches the group for a zone
                ' directly under it. Any error, such as a Tag of another type, is swallowed, and
                ' the grid keeps its previous object.
                If _circNode.IsGroup = False Then
                    _circNode = _circNode.Parent
                End If
                Dim circBase As BaseCircuit = _circNode.Tag.Circuit
                pgCircuit.SelectedObject = circBase
            End If
        Catch ex As Exception
        End Try

        ' The diagram is refreshed even when the grid step failed, and UpdateImage does its own
        ' checks on the selection.
        UpdateImage()
        pgCircuit.ExpandAllGridItems()

        bInit = False
    End Sub

    ''' <summary>
    ''' Works on each selected node. A group node has its zones unlinked and its circuit cleared,
    ''' and unless the circuit is exported the group and circuit are dropped from the project. A
    ''' zone node only has its link cleared. The trees are rebuilt once, after every selected node
    ''' has been handled.
    ''' </summary>
    Private Sub RemoveSystems()
        For Each S As TreeNodeAdv In tvwCircuits.SelectedNodes
            Dim _circNode As CircuitNode = S.Tag
            If _circNode.IsGroup = True Then
                Dim cg As BaseGroup = _circNode.Tag
                Dim cb As BaseCircuit = cg.Circuit
                ' Don't remove if part of bigger circuit
                If cb.Parent Is Nothing Then
                    ' Zones are unlinked before the circuit is cleared, so no zone keeps pointing
                    ' at a group that is about to leave the project.
                    For Each N As Node In _circNode.Nodes
                        DirectCast(N.Tag, Zone).DHWGroup = Nothing
                    Next
                    cb.Clear()
                    ' An exported circuit and its group stay in the project after Clear, so the
                    ' rebuild shows the group again with no zones, which ValidatePage does not
                    ' report for exported circuits.
                    If Not cb.AlreadyExported Then
                        TheProject.Plantroom.DHWGroups.Remove(cg)
                        TheProject.Plantroom.Circuits.Remove(cb)
                    End If
                End If
            Else
                ' Deleting a zone node only unassigns it; the rebuild then lists the zone under
                ' its system in the zone tree.
                DirectCast(_circNode.Tag, Zone).DHWGroup = Nothing
            End If
        Next
        InitTrees()
    End Sub

    Private Sub tvwCircuits_KeyDown(sender As Object, e As KeyEventArgs) Handles tvwCircuits.KeyDown
        If e.KeyCode = Keys.Delete Then
            RemoveSystems()
        End If
    End Sub

    ''' <summary>
    ''' Reorders only the root system nodes of the zone tree, by their Text. Both columns sort the
    ''' same way, and child zones keep their order.
    ''' </summary>
    Private Sub tvwComponents_ColumnClicked(ByVal sender As Object, ByVal e As EDSL.Controls.Tree.TreeColumnEventArgs) Handles tvwComponents.ColumnClicked
        Try

            Dim _tree As EDSL.Controls.Tree.TreeViewAdv = sender
            Dim _TM As EDSL.Controls.Tree.TreeModel = _tree.Model
            Dim _lstSorted As IOrderedEnumerable(Of EDSL.Controls.Tree.Node) = Nothing

            ' SortOrder holds the direction for this click: None or Ascending sorts ascending, and
            ' Descending sorts descending. It is then flipped, so clicks alternate, starting with
            ' ascending.
            Select Case e.Column.SortOrder

                Case SortOrder.None, SortOrder.Ascending

                    Select Case e.Column.Index

                        Case 0

                            _lstSorted = _TM.Nodes.OrderBy(Function(x As EDSL.Controls.Tree.Node) x.Text, New EDSL.Controls.Tree.NaturalStringComparer())

                        Case 1

                            _lstSorted = _TM.Nodes.OrderBy(Function(x As EDSL.Controls.Tree.Node) x.Text, New EDSL.Controls.Tree.NaturalStringComparer())

                    End Select

                Case SortOrder.Descending

                    Select Case e.Column.Index

                        Case 0

                            _lstSorted = _TM.Nodes.OrderByDescending(Function(x As EDSL.Controls.Tree.Node) x.Text, New EDSL.Controls.Tree.NaturalStringComparer())

                        Case 1

                            _lstSorted = _TM.Nodes.OrderByDescending(Function(x As EDSL.Controls.Tree.Node) x.Text, New EDSL.Controls.Tree.NaturalStringComparer())

                    End Select

            End Select

            ' OrderBy reads and sorts the whole source on first enumeration, so removing and
            ' re-adding each root here does not disturb the loop and leaves the roots in sorted
            ' order. A column index other than 0 or 1 leaves _lstSorted Nothing; the resulting
            ' exception is swallowed and the sort order is not flipped.
            For Each _rootNode As EDSL.Controls.Tree.Node In _lstSorted

                _TM.Nodes.Remove(_rootNode)
                _TM.Nodes.Add(_rootNode)

            Next

            Select Case e.Column.SortOrder

                Case SortOrder.None, SortOrder.Ascending

                    e.Column.SortOrder = SortOrder.Descending

                Case SortOrder.Descending

                    e.Column.SortOrder = SortOrder.Ascending

            End Select

            _tree.Update()

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Uses the same reorder-and-flip scheme as the zone tree, but column 0 sorts the root circuit
    ''' nodes by Name and column 1 by Details, the circuit type text.
    ''' </summary>
    Private Sub tvwCircuits_ColumnClicked(ByVal sender As Object, ByVal e As EDSL.Controls.Tree.TreeColumnEventArgs) Handles tvwCircuits.ColumnClicked
        Try

            Dim _tree As EDSL.Controls.Tree.TreeViewAdv = sender
            Dim _TM As EDSL.Controls.Tree.TreeModel = _tree.Model
            Dim _lstSorted As IOrderedEnumerable(Of EDSL.Controls.Tree.Node) = Nothing

            Select Case e.Column.SortOrder

                Case SortOrder.None, SortOrder.Ascending

                    Select Case e.Column.Index

                        Case 0

                            ' The lambda takes CircuitNode, so every root of the circuit model
                            ' must be a CircuitNode, which holds for the roots that InitTrees and
                            ' the drop handler add.
                            _lstSorted = _TM.Nodes.OrderBy(Function(x As CircuitNode) x.Name, New EDSL.Controls.Tree.NaturalStringComparer())

                        Case 1

                            _lstSorted = _TM.Nodes.OrderBy(Function(x As CircuitNode) x.Details, New EDSL.Controls.Tree.NaturalStringComparer())

                    End Select

                Case SortOrder.Descending

                    Select Case e.Column.Index

                        Case 0

                            _lstSorted = _TM.Nodes.OrderByDescending(Function(x As CircuitNode) x.Name, New EDSL.Controls.Tree.NaturalStringComparer())

                        Case 1

                            _lstSorted = _TM.Nodes.OrderByDescending(Function(x As CircuitNode) x.Details, New EDSL.Controls.Tree.NaturalStringComparer())

                    End Select

            End Select

            For Each _rootNode As CircuitNode In _lstSorted

                _TM.Nodes.Remove(_rootNode)
                _TM.Nodes.Add(_rootNode)

            Next

            Select Case e.Column.SortOrder

                Case SortOrder.None, SortOrder.Ascending

                    e.Column.SortOrder = SortOrder.Descending

                Case SortOrder.Descending

                    e.Column.SortOrder = SortOrder.Ascending

            End Select

            _tree.Update()

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Adds the circuit to Plantroom.Circuits and rebuilds. The circuit shows in the tree only if
    ''' its group is in Plantroom.DHWGroups, which InitTrees walks.
    ''' </summary>
    Private Sub NewCircuit(newCirc As BaseCircuit)
        TheProject.Plantroom.Circuits.Add(newCirc)
        InitTrees()
    End Sub

    ''' <summary>
    ''' Prepares the selected groups for a change of circuit type. A first pass returns Nothing,
    ''' with nothing changed, if any selected group's circuit is D_OneBoiler, D_BoilerTank or
    ''' D_BoilerExch. Only when all pass, a second pass collects each group once, saves its
    ''' settings, and clears and removes its outermost circuit from Plantroom.Circuits. With no
    ''' selection it returns an empty collection.
    ''' </summary>
    Private Function GetGroups() As ObjectModel.Collection(Of BaseGroup)
        Dim grps As New ObjectModel.Collection(Of BaseGroup)
        For Each nd As TreeNodeAdv In tvwCircuits.SelectedNodes
            Dim gN As CircuitNode = nd.Tag
            Do Until gN.IsGroup
                gN = gN.Parent
            Loop
            If DirectCast(gN.Tag, DHWGroup).Circuit.Type = CircuitType.D_OneBoiler _
                      OrElse DirectCast(gN.Tag, DHWGroup).Circuit.Type = CircuitType.D_BoilerTank _
                      OrElse DirectCast(gN.Tag, DHWGroup).Circuit.Type = CircuitType.D_BoilerExch Then
                ' Cannot change assignment of immersion heaters here
                Return Nothing
            End If
        Next
        For Each nd As TreeNodeAdv In tvwCircuits.SelectedNodes
            Dim N As CircuitNode = nd.Tag
            Do Until N.IsGroup
                N = N.Parent
            Loop
            Dim grp As BaseGroup = N.Tag
            ' Several selected zones of one group yield that group only once, thanks to the
            ' Contains test.
            If grps.Contains(grp) = False Then
                Dim B As BaseCircuit = grp.Circuit
                ' Settings are saved from the group's own circuit before anything is cleared, so
                ' SetCircuit can copy them onto the replacement circuit.
                grp.PropertyTransferStorePlant = grp.Circuit.CreatePropertyTransferStorePlant()
                ' For the DHW part of a combined circuit, the whole parent circuit is cleared and
                ' removed.
                If B.Parent IsNot Nothing Then
                    B = B.Parent
                End If
                B.Clear()
                TheProject.Plantroom.Circuits.Remove(B)
                grps.Add(grp)
            End If
        Next

        Return grps
    End Function

    Private Sub BoilerNoTankToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles BoilerNoTankToolStripMenuItem.Click
        ' Adds a boiler-only circuit with a fresh DHW group that has no zones yet.
        NewCircuit(New dcircBoilerNoTank(TheProject.Plantroom, New DHWGroup(TheProject.Plantroom)))
    End Sub

    ''' <summary>
    ''' Removes the outermost circuit of _circ from the project unless it is exported; a Nothing
    ''' argument is ignored.
    ''' </summary>
    Private Sub RemoveCircuit(_circ As BaseCircuit)
        If _circ Is Nothing Then
            Exit Sub
        End If
        If _circ.Parent IsNot Nothing Then
            _circ = _circ.Parent
        End If
        If _circ.AlreadyExported = False Then
            TheProject.Plantroom.Circuits.Remove(_circ)
        End If
    End Sub

    Private Sub circPanel_SizeChanged(sender As Object, e As EventArgs) Handles circPanel.SizeChanged
        FitImage()
    End Sub

    ''' <summary>
    ''' Zooms when the panel is smaller than the image in either dimension, otherwise centres the
    ''' image at full size. For example, a 500x200 image in a 400x300 panel is zoomed, while in a
    ''' 600x400 panel it is centred. With no image the size mode is left unchanged.
    ''' </summary>
    Private Sub FitImage()
        If circPanel.Image IsNot Nothing Then
            If circPanel.Size.Width < circPanel.Image.Size.Width OrElse
                    circPanel.Size.Height < circPanel.Image.Size.Height Then
                circPanel.SizeMode = PictureBoxSizeMode.Zoom
            Else
                circPanel.SizeMode = PictureBoxSizeMode.CenterImage
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens a modal editor when the selected grid item's value is exactly a boiler profile object
    ''' or a CHP profile object, passing its profiles (and, for boilers, its Project), read
    ''' late-bound. Nothing happens while bInit is set.
    ''' </summary>
    Private Sub pgCircuit_SelectedGridItemChanged(sender As Object, e As SelectedGridItemChangedEventArgs) Handles pgCircuit.SelectedGridItemChanged
        If bInit Then Exit Sub
        If pgCircuit.SelectedGridItem.Value IsNot Nothing AndAlso pgCircuit.SelectedGridItem.Value.GetType Is GetType(compBoiler.BoilerProfilesObject) Then
            Dim boilerEdit As New frmBoilerEditor(pgCircuit.SelectedGridItem.Value.Project, pgCircuit.SelectedGridItem.Value.profiles)
            boilerEdit.ShowDialog()
            ' The dialog is disposed as soon as it closes, since ShowDialog leaves the form
            ' undisposed.
            boilerEdit.Dispose()
        End If
        If pgCircuit.SelectedGridItem.Value IsNot Nothing AndAlso pgCircuit.SelectedGridItem.Value.GetType Is GetType(compCHP.CHPProfileObject) Then
            Dim chpEdit As New frmCHPEditor(pgCircuit.SelectedGridItem.Value.profiles)
            chpEdit.ShowDialog()
            chpEdit.Dispose()
        End If
    End Sub

    Public Sub New()
        ' The UI culture is set from OurLanguage() before InitializeComponent, so the component
        ' set-up and the text lookups below run under it. The setting is on the current thread and
        ' stays in force after the constructor returns.
        Threading.Thread.CurrentThread.CurrentUICulture = Globalization.CultureInfo.GetCultureInfo(OurLanguage())

        Me.InitializeComponent()

        Me.grpComponents.Text = RM.GetString("LBL_UnassignedZones")
        Me.tvwComponents.Text = RM.GetString("LBL_UnassignedZones")
        Me.tcComps.Header = RM.GetString("LBL_Zones")

        Me.btnExpandComps.Text = RM.GetString("LBL_Expand")
        Me.btnCollapseComps.Text = RM.GetString("LBL_Collapse")
        Me.btnRefreshComps.Text = RM.GetString("LBL_Refresh")

        Me.ToolStripDropDownButton1.Text = RM.GetString("LBL_AddDHWCircuit")
        Me.BoilerNoTankToolStripMenuItem.Text = RM.GetString("LBL_BoilerNoTank")
        Me.BoilerWithTankToolStripMenuItem.Text = RM.GetString("LBL_BoilerWithTank")
        Me.btnRemCirc.ToolTipText = RM.GetString("LBL_RemoveDHWCircuit")
        Me.btnCircExpand.ToolTipText = RM.GetString("LBL_Expand")
        Me.btnCircCollapse.ToolTipText = RM.GetString("LBL_Collapse")
        Me.btnCircRefresh.ToolTipText = RM.GetString("LBL_Refresh")

        Me.tvwCircuits.Text = RM.GetString("LBL_Systems")
        Me.tcCircName.Header = RM.GetString("LBL_CircuitName")
        Me.tcDetails.Header = RM.GetString("LBL_Details")
        Me.SetAsToolStripMenuItem.Text = RM.GetString("LBL_SetAs")
        Me.btnRemoveSystem.Text = RM.GetString("LBL_Remove")
        Me.BoilerSHWTankToolStripMenuItem.Text = RM.GetString("LBL_BoilerANDSHW1Tank")
        Me.BoilerSHWWithTwoTanksToolStripMenuItem.Text = RM.GetString("LBL_BoilerANDSHW2Tanks")
        Me.BoilerNoTankToolStripMenuItem1.Text = RM.GetString("LBL_BoilerNoTank")
        Me.BoilerWithTankToolStripMenuItem1.Text = RM.GetString("LBL_BoilerWithTank")
        Me.BoilerSHWTankToolStripMenuItem1.Text = RM.GetString("LBL_BoilerANDSHW1Tank")
        Me.BoilerSHWWithTwoTanksToolStripMenuItem1.Text = RM.GetString("LBL_BoilerANDSHW2Tanks")
        ' The circuit group caption depends on LCUKBR(), the same test that ValidatePage uses to
        ' require every zone to be assigned.
        If LCUKBR() = True Then
            Me.grpCircuits.Text = RM.GetString("LBL_HWSCircuits")
        Else
            Me.grpCircuits.Text = RM.GetString("LBL_DomesticHotWaterCircuits")
        End If

    End Sub

    Private Sub BoilerWithTankToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles BoilerWithTankToolStripMenuItem.Click
        NewCircuit(New dcircBoilerTank(TheProject.Plantroom, New DHWGroup(TheProject.Plantroom)))
    End Sub

    Private Sub BoilerSHWTankToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles BoilerSHWTankToolStripMenuItem.Click
        ' The SHW types also get a new SHWPanel on the plantroom.
        NewCircuit(New dcircBoiler1TankSHW(TheProject.Plantroom, New DHWGroup(TheProject.Plantroom), New SHWPanel(TheProject.Plantroom)))
    End Sub

    Private Sub BoilerSHWWithTwoTanksToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles BoilerSHWWithTwoTanksToolStripMenuItem.Click
        NewCircuit(New dcircBoiler2TankSHW(TheProject.Plantroom, New DHWGroup(TheProject.Plantroom), New SHWPanel(TheProject.Plantroom)))
    End Sub

    ''' <summary>
    ''' Replaces the circuit of each selected group with a new one of the given type. GetGroups has
    ''' already removed the old circuits and stored their settings. Each new circuit takes those
    ''' settings and is added to the project, and the matching root node's Details text is updated
    ''' in place instead of rebuilding the trees.
    ''' </summary>
    Private Sub SetCircuit(type As CircuitType)
        Dim grps As ObjectModel.Collection(Of BaseGroup) = GetGroups()
        ' Nothing from GetGroups means the selection holds a circuit type that cannot be changed
        ' here, so nothing is done.
        If grps Is Nothing Then Exit Sub
        ' bInit stays True while circuits are swapped and the selection moves, so grid changes do
        ' not open profile editors.
        bInit = True
        For Each g As BaseGroup In grps
            Dim circ As BaseCircuit = Nothing
            ' Only groups whose exact type is DHWGroup get a new circuit, and only for the four D
            ' types listed.
            If g.GetType Is GetType(DHWGroup) Then
                Select Case type
                    Case CircuitType.D_OneBoiler
                        circ = New dcircBoilerNoTank(TheProject.Plantroom, CType(g, DHWGroup))
                    Case CircuitType.D_BoilerTank
                        circ = New dcircBoilerTank(TheProject.Plantroom, CType(g, DHWGroup))
                    Case CircuitType.D_BoilerTankSHW
                        circ = New dcircBoiler1TankSHW(TheProject.Plantroom, CType(g, DHWGroup), New SHWPanel(TheProject.Plantroom))
                    Case CircuitType.D_Boiler2TankSHW
                        circ = New dcircBoiler2TankSHW(TheProject.Plantroom, CType(g, DHWGroup), New SHWPanel(TheProject.Plantroom))
                End Select
            End If

            If circ IsNot Nothing Then
                circ.ApplyPropertyTransferStorePlant(g.PropertyTransferStorePlant)
                RemoveCircuit(g.Circuit)
                TheProject.Plantroom.Circuits.Add(circ)
                ' Only root nodes are searched, since InitTrees places every group node at the
                ' root of the circuit model.
                For Each n As CircuitNode In circuitModelField.Nodes
                    If n.Tag Is g Then
                        n.Details = g.Circuit.TypeStr
                    End If
                Next
            End If
        Next
        ' grps.First throws on an empty collection, which GetGroups returns when no node is
        ' selected.
        Me.SetGroupSelected(grps.First)
        bInit = False
    End Sub

    ''' <summary>
    ''' Clears the selection, then selects the root circuit node whose model node's Tag is the given
    ''' group; if none matches, the tree is left with no selection.
    ''' </summary>
    Public Sub SetGroupSelected(dhwg As BaseGroup)
        tvwCircuits.SelectedNode = Nothing
        For Each N As TreeNodeAdv In Me.tvwCircuits.Root.Children
            ' N.Tag is the model CircuitNode and its Tag is the group, both read late-bound.
            If N.Tag.Tag Is dhwg Then
                tvwCircuits.SelectedNode = N
                Exit Sub
            End If
        Next
    End Sub

    Private Sub BoilerNoTankToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles BoilerNoTankToolStripMenuItem1.Click
        ' The four numbered menu items change the type of the selected circuits through
        ' SetCircuit, while the unnumbered ones add new circuits through NewCircuit.
        SetCircuit(CircuitType.D_OneBoiler)
    End Sub

    Private Sub BoilerWithTankToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles BoilerWithTankToolStripMenuItem1.Click
        SetCircuit(CircuitType.D_BoilerTank)
    End Sub

    Private Sub BoilerSHWTankToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles BoilerSHWTankToolStripMenuItem1.Click
        SetCircuit(CircuitType.D_BoilerTankSHW)
    End Sub

    Private Sub BoilerSHWWithTwoTanksToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles BoilerSHWWithTwoTanksToolStripMenuItem1.Click
        SetCircuit(CircuitType.D_Boiler2TankSHW)
    End Sub
End Class
