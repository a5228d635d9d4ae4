' Lets the user turn the groups selected in the circuit tree into a chosen heating or refrigerant
' circuit type, and runs the panel's menu, image and property-grid behaviour. A "Set as" menu
' click passes a circuit type to SetCircuit. SetCircuit calls GetGroups, which gathers the
' distinct groups behind the selected nodes, saves each group's transferable settings and detaches
' its old circuit from the plantroom. SetCircuit then builds a new circuit for each group,
' reapplies the saved settings, registers the circuit and refreshes the node's Details text. The
' shared bInit flag stays raised during that rebuild, so the property-grid handler opens no editor
' dialogs. SetContextItems decides which circuit types the menu offers, and CircuitNode is the
' tree node type whose Tag carries a group or circuit.
Imports System.Collections.ObjectModel
Imports EDSL.Controls.Tree

Partial Public Class pnlStageHeatCircs
    Inherits pnlBase

    Private componentModelField As New TreeModel
    ''' <summary>
    ''' Model behind the circuits tree; SetCircuit scans its root nodes to find the node of each
    ''' group it changes.
    ''' </summary>
    Private circuitModelField As New TreeModel

#Region "Adding Components"

    ''' <summary>
    ''' Builds a fresh refrigerant group in the plantroom, constructs a slinky-coil heat pump
    ''' circuit bound to it, and hands both to NewCircuit; unlike the Set-as items below, no
    ''' existing group is touched.
    ''' </summary>
    Private Sub HeatPumpSlinkyCoilToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles HeatPumpSlinkyCoilToolStripMenuItem.Click
        Dim g As New RefGroup(TheProject.Plantroom)
        Dim c As New hcHeatPumpSlinky(TheProject.Plantroom, g)
        NewCircuit(c, g)
    End Sub

#End Region

#Region "Retrieving Groups for Processing"

    ''' <summary>
    ''' Collects each group behind the selected tree nodes once, in order of first appearance, and
    ''' as a side effect detaches each collected group's current circuit from the plantroom. Several
    ''' selected nodes in one group, such as the group and two of its circuits, give a single entry.
    ''' </summary>
    Private Function GetGroups() As Collection(Of BaseGroup)
        Dim gs As New Collection(Of BaseGroup)

        ' Add each distinct group to our collection

        For Each nd As TreeNodeAdv In tvwCircuits.SelectedNodes
            ' The walk relies on every circuit node sitting somewhere beneath a group node; a
            ' selected group node ends the loop at once.
            Dim c As CircuitNode = nd.Tag
            Do Until c.IsGroup ' Find the selected node's group, just in case we clicked somewhere else on the treenodeadv, don't want to use the circuit
                c = c.Parent
            Loop

            Dim g As BaseGroup = c.Tag
            ' Contains compares group references, so a group reached through a second selected
            ' node is skipped along with its side effects.
            If gs.Contains(g) = False Then

                Dim circ As BaseCircuit = g.Circuit

                ' The settings are saved before Clear below empties the old circuit, so SetCircuit
                ' can later copy them onto the replacement; Nothing marks a group that had no
                ' circuit to carry over.
                If g.Circuit IsNot Nothing Then
                    g.PropertyTransferStorePlant = g.Circuit.CreatePropertyTransferStorePlant
                Else
                    g.PropertyTransferStorePlant = Nothing
                End If

                ' A nested circuit is replaced by its parent, so the whole top-level entry held in
                ' Plantroom.Circuits is cleared and removed, not just the child.
                If circ IsNot Nothing Then
                    If circ.Parent IsNot Nothing Then circ = circ.Parent
                    circ.Clear()
                    TheProject.Plantroom.Circuits.Remove(circ)
                End If
                gs.Add(g)
            End If
        Next

        Return gs
    End Function

#End Region

#Region "Single Circuit Changing from Context Menu"

    ''' <summary>
    ''' Replaces the circuit of each selected group with a new circuit of the given type. At least
    ''' one node must be selected, because gs.First decides the kind. If the first group is exactly
    ''' a RefGroup, only refrigerant types are built; otherwise only heating types are. Groups of
    ''' the other kind leave c as Nothing and are skipped. For example, selecting a RefGroup and
    ''' then a HeatGroup with type HC_GSHP converts only the first. A type that does not belong to
    ''' the chosen kind also leaves c as Nothing.
    ''' </summary>
    Private Sub SetCircuit(ByVal type As tpdxEnums.CircuitType)

        Dim gs As Collection(Of BaseGroup) = GetGroups()

        ' Are these Heating or Refrigerant?

        Dim bIsRef As Boolean = False

        ' Decided once from the first group, not again for each group in the loop.
        If gs.First().GetType Is GetType(RefGroup) Then bIsRef = True

        ' Stays raised through the whole rebuild so pgCircuit_SelectedGridItemChanged returns
        ' early while groups and the grid are re-pointed, and no boiler or CHP editor pops up
        ' partway through.
        bInit = True

        ' Iterate through each group

        For Each g As BaseGroup In gs
            Dim c As BaseCircuit = Nothing
            If bIsRef = True Then
                ' Exact type comparisons, so a subclass of RefGroup or HeatGroup does not match.
                If g.GetType Is GetType(RefGroup) Then
                    Select Case type
                        Case tpdxEnums.CircuitType.HC_HP ' HeatPump
                            c = New hcHeatPump(TheProject.Plantroom, g)
                        Case tpdxEnums.CircuitType.HC_HPCoolTower ' HeatPumpCoolTower
                            c = New hcHeatPumpCT(TheProject.Plantroom, g)
                        Case tpdxEnums.CircuitType.HC_HPDryCooler ' HeatPumpDryCooler
                            c = New hcHeatPumpDC(TheProject.Plantroom, g)
                        Case tpdxEnums.CircuitType.HC_GSHP
                            c = New hcGSHeatPump(TheProject.Plantroom, g)
                        Case tpdxEnums.CircuitType.HC_HPSlinky
                            c = New hcHeatPumpSlinky(TheProject.Plantroom, g)
                    End Select
                End If
            Else
                If g.GetType Is GetType(HeatGroup) Then
                    Select Case type
                        Case tpdxEnums.CircuitType.H_OneBoiler ' Boiler
                            c = New hcircOneBoiler(TheProject.Plantroom, g)
                        Case tpdxEnums.CircuitType.HD_BoilerTank ' OneBoilerTank
                            ' Combination types also create fresh DHW, SHW or cooling groups,
                            ' which are passed in alongside the heating group.
                            c = New hdcircBoilerTank(TheProject.Plantroom, g, New DHWGroup(TheProject.Plantroom))
                        Case tpdxEnums.CircuitType.HD_BoilerTankSHW ' BoilerTankSHW
                            c = New hdcircBoiler1TankSHW(TheProject.Plantroom, g, New DHWGroup(TheProject.Plantroom), New SHWPanel(TheProject.Plantroom))
                        Case tpdxEnums.CircuitType.HD_Boiler2TankSHW ' Boiler2TankSHW
                            c = New hdcircBoiler2TankSHW(TheProject.Plantroom, g, New DHWGroup(TheProject.Plantroom), New SHWPanel(TheProject.Plantroom))
                        Case tpdxEnums.CircuitType.HD_BoilerCHP ' BoilerCHPBackup
                            c = New hdcircBoilerCHP(TheProject.Plantroom, g, New DHWGroup(TheProject.Plantroom))
                        Case tpdxEnums.CircuitType.HD_BoilerCHPTank ' BoilerCHPBackupTank
                            c = New hdcircBoilerCHPTank(TheProject.Plantroom, g, New DHWGroup(TheProject.Plantroom))
                        Case tpdxEnums.CircuitType.HDC_CHP ' Trigen
                            c = New trigenCHPAbs(TheProject.Plantroom, g, New DHWGroup(TheProject.Plantroom), New CoolGroup(TheProject.Plantroom))
                    End Select
                End If
            End If
            If c IsNot Nothing Then
                ' Reapplies the settings GetGroups saved from the previous circuit, so values the
                ' old and new circuit types share survive the change.
                If g.PropertyTransferStorePlant IsNot Nothing Then
                    c.ApplyPropertyTransferStorePlant(g.PropertyTransferStorePlant)
                End If
                ' Drops whatever the group still reports as its circuit from the plantroom list,
                ' unless it is flagged as exported, before the new circuit is added.
                RemoveCircuit(g.Circuit)
                TheProject.Plantroom.Circuits.Add(c)

                ' Only root nodes of the circuit model are searched, matched by reference on Tag.
                ' The Details text is read from the group's circuit after the new one is built, so
                ' it shows whatever type the group now reports.
                For Each nd As CircuitNode In circuitModelField.Nodes
                    If nd.Tag Is g Then
                        nd.Details = g.Circuit.TypeStr
                    End If
                Next
            End If
        Next

        ' Selection returns to the first processed group while bInit is still True, so any grid
        ' refresh this causes opens no editor.
        SetGroupSelected(gs.First)
        bInit = False
    End Sub

    ''' <summary>
    ''' Each Set-as handler sends one fixed circuit type to SetCircuit. The mapping is set by the
    ''' handler body, not the item name; for example, BoilerHeatingDHWWithTankToolStripMenuItem
    ''' sends HD_Boiler2TankSHW.
    ''' </summary>
    Private Sub SingleBoilerToolStripMenuItem_Click_1(sender As Object, e As EventArgs) Handles SingleBoilerToolStripMenuItem.Click
        SetCircuit(tpdxEnums.CircuitType.H_OneBoiler)
    End Sub

    Private Sub CombinationCircuitsGoHereToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles CombinationCircuitsGoHereToolStripMenuItem1.Click
        SetCircuit(tpdxEnums.CircuitType.HD_BoilerTank)
    End Sub

    Private Sub BoilerHeatingDHWSHWWithTankToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles BoilerHeatingDHWSHWWithTankToolStripMenuItem1.Click
        SetCircuit(tpdxEnums.CircuitType.HD_BoilerTankSHW)
    End Sub

    Private Sub BoilerHeatingDHWWithTankToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles BoilerHeatingDHWWithTankToolStripMenuItem.Click
        SetCircuit(tpdxEnums.CircuitType.HD_Boiler2TankSHW)
    End Sub

    Private Sub CHPHeatingDHWBackupBoilersToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles CHPHeatingDHWBackupBoilersToolStripMenuItem1.Click
        SetCircuit(tpdxEnums.CircuitType.HD_BoilerCHP)
    End Sub

    Private Sub CHPHeatingDHWTankToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles CHPHeatingDHWTankToolStripMenuItem1.Click
        SetCircuit(tpdxEnums.CircuitType.HD_BoilerCHPTank)
    End Sub

    Private Sub TriGenerationToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TriGenerationToolStripMenuItem1.Click
        SetCircuit(tpdxEnums.CircuitType.HDC_CHP)
    End Sub

    Private Sub BasicRefCircToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles BasicRefrigerantCircuitToolStripMenuItem1.Click
        SetCircuit(tpdxEnums.CircuitType.HC_HP)
    End Sub

    Private Sub GroundSourceHeatPumpToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles GroundSourceHeatPumpToolStripMenuItem1.Click
        SetCircuit(tpdxEnums.CircuitType.HC_GSHP)
    End Sub

    Private Sub HeatPumpDryCoolersToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles HeatPumpDryCoolersToolStripMenuItem1.Click
        SetCircuit(tpdxEnums.CircuitType.HC_HPDryCooler)
    End Sub

    Private Sub HeatPumpCoolingTowersToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles HeatPumpCoolingTowersToolStripMenuItem1.Click
        SetCircuit(tpdxEnums.CircuitType.HC_HPCoolTower)
    End Sub

    Private Sub HeatPumpSlinkyToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles HeatPumpSlinkyToolStripMenuItem.Click
        SetCircuit(tpdxEnums.CircuitType.HC_HPSlinky)
    End Sub

#End Region

#Region "Removing a Circuit on Change"

    ''' <summary>
    ''' Takes the circuit's parent when it has one and removes that top-level circuit from
    ''' Plantroom.Circuits. Circuits flagged AlreadyExported stay in place, and Nothing is ignored.
    ''' </summary>
    Private Sub RemoveCircuit(ByVal _circ As BaseCircuit)
        If _circ IsNot Nothing Then
            If _circ.Parent IsNot Nothing Then _circ = _circ.Parent
            If _circ.AlreadyExported = False Then
                TheProject.Plantroom.Circuits.Remove(_circ)
            End If
        End If
    End Sub

#End Region

#Region "Resizing the Image"

    ''' <summary>
    ''' Runs on every resize so the display mode follows the current panel size.
    ''' </summary>
    Private Sub circPanel_SizeChanged(sender As Object, e As EventArgs) Handles circPanel.SizeChanged
        FitImage()
    End Sub

    ''' <summary>
    ''' Scales the picture down only when it overflows. If the panel is smaller than the image in
    ''' either dimension, the image is zoomed; otherwise it is shown centred at natural size. For
    ''' example, a 300x400 panel with a 320x200 image is too narrow, giving Zoom, while a 500x500
    ''' panel with the same image gives CenterImage. With no image nothing changes.
    ''' </summary>
    Private Sub FitImage()
        If circPanel.Image IsNot Nothing Then

            If (circPanel.Size.Width < circPanel.Image.Size.Width OrElse
                circPanel.Size.Height < circPanel.Image.Size.Height) Then
                circPanel.SizeMode = PictureBoxSizeMode.Zoom
            Else
                circPanel.SizeMode = PictureBoxSizeMode.CenterImage
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens a modal editor when the user selects a grid row whose value is a boiler profiles
    ''' object or a CHP profile object. It reaches that value's Project and profiles members through
    ''' late binding, and does nothing while bInit is set.
    ''' </summary>
    Private Sub pgCircuit_SelectedGridItemChanged(sender As Object, e As SelectedGridItemChangedEventArgs) Handles pgCircuit.SelectedGridItemChanged
        If bInit = True Then Exit Sub

        ' The null-conditional turns an empty row value into Nothing, which fails the type
        ' comparison instead of throwing. The match is on exact type, and the two checks are
        ' independent.
        If pgCircuit.SelectedGridItem.Value?.GetType Is GetType(compBoiler.BoilerProfilesObject) Then
            Dim ofrm As New frmBoilerEditor(pgCircuit.SelectedGridItem.Value.Project, pgCircuit.SelectedGridItem.Value.profiles)
            ofrm.ShowDialog()
        End If

        If pgCircuit.SelectedGridItem.Value?.GetType Is GetType(compCHP.CHPProfileObject) Then
            Dim ofrm As New frmCHPEditor(pgCircuit.SelectedGridItem.Value.profiles)
            ofrm.ShowDialog()
        End If
    End Sub

    ''' <summary>
    ''' Shows only the circuit types that fit the selected kind. An iType of 1 shows the heating
    ''' items; 2 shows the air source, ground source and slinky heat pump items; any other value
    ''' hides them all. Header items, separators and the cooling tower and dry cooler items are
    ''' hidden in every case.
    ''' </summary>
    Public Sub SetContextItems(ByVal iType As Integer)
        HeatingCircuitsToolStripMenuItem.Visible = False
        ToolStripSeparator1.Visible = False
        SingleBoilerToolStripMenuItem.Visible = (iType = 1)
        CombinationCircuitsGoHereToolStripMenuItem1.Visible = (iType = 1)
        BoilerHeatingDHWSHWWithTankToolStripMenuItem1.Visible = (iType = 1)
        BoilerHeatingDHWWithTankToolStripMenuItem.Visible = (iType = 1)
        CHPHeatingDHWBackupBoilersToolStripMenuItem.Visible = (iType = 1)
        CHPHeatingDHWBackupBoilersToolStripMenuItem1.Visible = (iType = 1)
        TriGenerationToolStripMenuItem1.Visible = (iType = 1)

        ToolStripSeparator5.Visible = False
        RefrigerantCircuitsToolStripMenuItem1.Visible = False
        ToolStripSeparator6.Visible = False
        BasicRefrigerantCircuitToolStripMenuItem1.Visible = (iType = 2)
        HeatPumpCoolingTowersToolStripMenuItem1.Visible = False
        HeatPumpDryCoolersToolStripMenuItem1.Visible = False
        GroundSourceHeatPumpToolStripMenuItem1.Visible = (iType = 2)

        HeatPumpSlinkyToolStripMenuItem.Visible = (iType = 2)
        CHPHeatingDHWTankToolStripMenuItem1.Visible = (iType = 1)
    End Sub

    ''' <summary>
    ''' Set only by SetCircuit and read by pgCircuit_SelectedGridItemChanged to suppress editor
    ''' dialogs during a rebuild.
    ''' </summary>
    Private bInit As Boolean = False

#End Region

    ''' <summary>
    ''' The UI culture is set before InitializeComponent so the designer resources load in the
    ''' chosen language. The rest of the constructor then overwrites captions and tooltips with
    ''' strings from the tpdxGlobals.RM resource manager, one key per control.
    ''' </summary>
    Public Sub New()
        '' Run always part of import
        System.Threading.Thread.CurrentThread.CurrentUICulture = System.Globalization.CultureInfo.GetCultureInfo(tpdxGlobals.OurLanguage)
        '' Run always part of import

        InitializeComponent()

        '<Group, "grpComponents.Text",1,"LBL_UnassignedComponents">
        grpComponents.Text = tpdxGlobals.RM.GetString("LBL_UnassignedComponents")

        '<Tree, "tvwComponents.Text",1,"LBL_UnassignedZones">
        tvwComponents.Text = tpdxGlobals.RM.GetString("LBL_UnassignedZones")

        '<Tree, "tcComps.Header",1,"LBL_Components">
        tcComps.Header = tpdxGlobals.RM.GetString("LBL_Components")

        '<Tree, "tcCompDetails.Header",1,"LBL_Details">
        tcCompDetails.Header = tpdxGlobals.RM.GetString("LBL_Details")

        '<Button, "btnExpandComps.Text",1,"LBL_Expand">  
        btnExpandComps.Text = tpdxGlobals.RM.GetString("LBL_Expand")

        '<Button, "btnCollapseComps.Text",1,"LBL_Collapse">  
        btnCollapseComps.Text = tpdxGlobals.RM.GetString("LBL_Collapse")

        '<Button, "btnRefreshComps.Text",1,"LBL_Refresh">  
        btnRefreshComps.Text = tpdxGlobals.RM.GetString("LBL_Refresh")

        '<Group, "grpCircuits.Text",1,"LBL_HeatingCircuits">  
        grpCircuits.Text = tpdxGlobals.RM.GetString("LBL_HeatingCircuits")

        '<ContextMenuStrip1, "ToolStripDropDownButton1.Text",1,"LBL_AddHeatingCircuit">  
        ToolStripDropDownButton1.Text = tpdxGlobals.RM.GetString("LBL_AddHeatingCircuit")

        '<ContextMenuStrip1, "WaterCircuitsToolStripMenuItem.Text",1,"LBL_HotWaterCircuits">  
        WaterCircuitsToolStripMenuItem.Text = tpdxGlobals.RM.GetString("LBL_HotWaterCircuits")

        '<ContextMenuStrip1, "SingleBoilerToolStripMenuItem1.Text",1,"LBL_BasicHeatingCircuit">  
        SingleBoilerToolStripMenuItem1.Text = tpdxGlobals.RM.GetString("LBL_BasicHeatingCircuit")

        '<ContextMenuStrip1, "TriGenerationToolStripMenuItem.Text",1,"LBL_TriGeneration">  
        TriGenerationToolStripMenuItem.Text = tpdxGlobals.RM.GetString("LBL_TriGeneration")

        '<ContextMenuStrip1, "RefrigerantCircuitsToolStripMenuItem.Text",1,"LBL_RefrigerantCircuits">  
        RefrigerantCircuitsToolStripMenuItem.Text = tpdxGlobals.RM.GetString("LBL_RefrigerantCircuits")

        '<ContextMenuStrip1, "BasicRefrigerantCircuitToolStripMenuItem.Text",1,"LBL_AirSourceHeatPump">  
        BasicRefrigerantCircuitToolStripMenuItem.Text = tpdxGlobals.RM.GetString("LBL_AirSourceHeatPump")

        '<ContextMenuStrip1, "HeatPumpCoolingTowersToolStripMenuItem.Text",1,"LBL_HeatPumpCoolingTowers">  
        HeatPumpCoolingTowersToolStripMenuItem.Text = tpdxGlobals.RM.GetString("LBL_HeatPumpCoolingTowers")

        '<ContextMenuStrip1, "HeatPumpDryCoolersToolStripMenuItem.Text",1,"LBL_HeatPumpDryCoolers">  
        HeatPumpDryCoolersToolStripMenuItem.Text = tpdxGlobals.RM.GetString("LBL_HeatPumpDryCoolers")

        '<ContextMenuStrip1, "GroundSourceHeatPumpToolStripMenuItem.Text",1,"LBL_HeatPumpWithVerticalBoreholes">  
        GroundSourceHeatPumpToolStripMenuItem.Text = tpdxGlobals.RM.GetString("LBL_HeatPumpWithVerticalBoreholes")

        '<ContextMenuStrip1, "HeatPumpSlinkyCoilToolStripMenuItem.Text",1,"LBL_HeatPumpSlinkyCoil">  
        HeatPumpSlinkyCoilToolStripMenuItem.Text = tpdxGlobals.RM.GetString("LBL_HeatPumpSlinkyCoil")


        '<ToolTip, "btnRemCirc.ToolTipText",1,"LBL_RemoveHeatingCircuit">  
        btnRemCirc.ToolTipText = tpdxGlobals.RM.GetString("LBL_RemoveHeatingCircuit")

        '<ToolTip, "btnCircExpand.ToolTipText",1,"LBL_Expand">  
        btnCircExpand.ToolTipText = tpdxGlobals.RM.GetString("LBL_Expand")

        '<ToolTip, "btnCircCollapse.ToolTipText",1,"LBL_Collapse">  
        btnCircCollapse.ToolTipText = tpdxGlobals.RM.GetString("LBL_Collapse")

        '<ToolTip, "btnCircRefresh.ToolTipText",1,"LBL_Refresh">  
        btnCircRefresh.ToolTipText = tpdxGlobals.RM.GetString("LBL_Refresh")

        '<Tree, "tvwCircuits.Text",1,"LBL_Systems">  
        tvwCircuits.Text = tpdxGlobals.RM.GetString("LBL_Systems")

        '<Tree, "tcCircName.Header",1,"LBL_CircuitName">  
        tcCircName.Header = tpdxGlobals.RM.GetString("LBL_CircuitName")

        '<Tree, "tcDetails.Header",1,"LBL_Details">  
        tcDetails.Header = tpdxGlobals.RM.GetString("LBL_Details")

        '<ContextMenuStrip1, "AddCircuitToolStripMenuItem.Text",1,"LBL_SetAs">  
        AddCircuitToolStripMenuItem.Text = tpdxGlobals.RM.GetString("LBL_SetAs")
        '<ContextMenuStrip1, "HeatingCircuitsToolStripMenuItem.Text",1,"LBL_HeatingCircuits">  
        HeatingCircuitsToolStripMenuItem.Text = tpdxGlobals.RM.GetString("LBL_HeatingCircuits")
        '<ContextMenuStrip1, "SingleBoilerToolStripMenuItem.Text",1,"LBL_BasicHeatingCircuit">  
        SingleBoilerToolStripMenuItem.Text = tpdxGlobals.RM.GetString("LBL_BasicHeatingCircuit")
        '<ContextMenuStrip1, "TriGenerationToolStripMenuItem1.Text",1,"LBL_TriGeneration">  
        TriGenerationToolStripMenuItem1.Text = tpdxGlobals.RM.GetString("LBL_TriGeneration")
        '<ContextMenuStrip1, "RefrigerantCircuitsToolStripMenuItem1.Text",1,"LBL_RefrigerantCircuits">  
        RefrigerantCircuitsToolStripMenuItem1.Text = tpdxGlobals.RM.GetString("LBL_RefrigerantCircuits")
        '<ContextMenuStrip1, "BasicRefrigerantCircuitToolStripMenuItem1.Text",1,"LBL_AirSourceHeatPump">  
        BasicRefrigerantCircuitToolStripMenuItem1.Text = tpdxGlobals.RM.GetString("LBL_AirSourceHeatPump")
        '<ContextMenuStrip1, "HeatPumpCoolingTowersToolStripMenuItem1.Text",1,"LBL_HeatPumpCoolingTowers">  
        HeatPumpCoolingTowersToolStripMenuItem1.Text = tpdxGlobals.RM.GetString("LBL_HeatPumpCoolingTowers")
        '<ContextMenuStrip1, "HeatPumpDryCoolersToolStripMenuItem1.Text",1,"LBL_HeatPumpDryCoolers">  
        HeatPumpDryCoolersToolStripMenuItem1.Text = tpdxGlobals.RM.GetString("LBL_HeatPumpDryCoolers")
        '<ContextMenuStrip1, "GroundSourceHeatPumpToolStripMenuItem1.Text",1,"LBL_HeatPumpWithVerticalBoreholes">  
        GroundSourceHeatPumpToolStripMenuItem1.Text = tpdxGlobals.RM.GetString("LBL_HeatPumpWithVerticalBoreholes")
        '<ContextMenuStrip1, "HeatPumpSlinkyToolStripMenuItem.Text",1,"LBL_HeatPumpSlinkyCoil">  
        HeatPumpSlinkyToolStripMenuItem.Text = tpdxGlobals.RM.GetString("LBL_HeatPumpSlinkyCoil")

        '<ContextMenuStrip2, "btnRemoveSystem.Text",1,"LBL_Remove">  
        btnRemoveSystem.Text = tpdxGlobals.RM.GetString("LBL_Remove")

        ' tpdxMisc.LCUKBR selects between two label sets for the combination and CHP items; within
        ' a branch, each toolbar item and its context-menu twin (suffix 1) get the same key. The
        ' tank CHP items use the same key in both branches.
        If tpdxMisc.LCUKBR() Then
            '<ContextMenuStrip1, "CombinationCircuitsGoHereToolStripMenuItem.Text",1,"LBL_HSHeatingHWSWithTank">  
            CombinationCircuitsGoHereToolStripMenuItem.Text = tpdxGlobals.RM.GetString("LBL_HSHeatingHWSWithTank")
            '<ContextMenuStrip1, "CombinationCircuitsGoHereToolStripMenuItem1.Text",1,"LBL_HSHeatingHWSWithTank">  
            CombinationCircuitsGoHereToolStripMenuItem1.Text = tpdxGlobals.RM.GetString("LBL_HSHeatingHWSWithTank")
            '<ContextMenuStrip1, "BoilerHeatingDHWSHWWithTankToolStripMenuItem1.Text",1,"LBL_HSHeatingHWSSHWWithTank">  
            BoilerHeatingDHWSHWWithTankToolStripMenuItem1.Text = tpdxGlobals.RM.GetString("LBL_HSHeatingHWSSHWWithTank")
            '<ContextMenuStrip1, "BoilerHeatingDHWWithTankToolStripMenuItem.Text",1,"LBL_HSHeatingHWSSHWWithTwoTanks">  
            BoilerHeatingDHWWithTankToolStripMenuItem.Text = tpdxGlobals.RM.GetString("LBL_HSHeatingHWSSHWWithTwoTanks")
            '<ContextMenuStrip1, "BoilerHeatingDHWSHWWithTankToolStripMenuItem.Text",1,"LBL_HSHeatingHWSSHWWithTank">  
            BoilerHeatingDHWSHWWithTankToolStripMenuItem.Text = tpdxGlobals.RM.GetString("LBL_HSHeatingHWSSHWWithTank")
            '<ContextMenuStrip1, "BoilerHeatingDHWSHWWithTwoTanksToolStripMenuItem.Text",1,"LBL_HSHeatingHWSSHWWithTwoTanks">  
            BoilerHeatingDHWSHWWithTwoTanksToolStripMenuItem.Text = tpdxGlobals.RM.GetString("LBL_HSHeatingHWSSHWWithTwoTanks")
            '<ContextMenuStrip1, "CHPHeatingDHWBackupBoilersToolStripMenuItem.Text",1,"LBL_CHPHeatingHWSBackupHS">  
            CHPHeatingDHWBackupBoilersToolStripMenuItem.Text = tpdxGlobals.RM.GetString("LBL_CHPHeatingHWSBackupHS")
            '<ContextMenuStrip1, "CHPHeatingDHWBackupBoilersToolStripMenuItem1.Text",1,"LBL_CHPHeatingHWSBackupHS">  
            CHPHeatingDHWBackupBoilersToolStripMenuItem1.Text = tpdxGlobals.RM.GetString("LBL_CHPHeatingHWSBackupHS")
            '<ContextMenuStrip1, "CHPHeatingDHWTankToolStripMenuItem.Text",1,"LBL_CHPHeatingHWSBackupHSTank">  
            CHPHeatingDHWTankToolStripMenuItem.Text = tpdxGlobals.RM.GetString("LBL_CHPHeatingHWSBackupHSTank")
            '<ContextMenuStrip1, "CHPHeatingDHWTankToolStripMenuItem1.Text",1,"LBL_CHPHeatingHWSBackupHSTank">  
            CHPHeatingDHWTankToolStripMenuItem1.Text = tpdxGlobals.RM.GetString("LBL_CHPHeatingHWSBackupHSTank")
        Else

            '<ContextMenuStrip1, "CombinationCircuitsGoHereToolStripMenuItem.Text",1,"LBL_BoilerHeatingDHWWithTank">  
            CombinationCircuitsGoHereToolStripMenuItem.Text = tpdxGlobals.RM.GetString("LBL_BoilerHeatingDHWWithTank")
            '<ContextMenuStrip1, "CombinationCircuitsGoHereToolStripMenuItem1.Text",1,"LBL_BoilerHeatingDHWWithTank">  
            CombinationCircuitsGoHereToolStripMenuItem1.Text = tpdxGlobals.RM.GetString("LBL_BoilerHeatingDHWWithTank")
            '<ContextMenuStrip1, "BoilerHeatingDHWSHWWithTankToolStripMenuItem1.Text",1,"LBL_BoilerHeatingDHWSHWWithTank">  
            BoilerHeatingDHWSHWWithTankToolStripMenuItem1.Text = tpdxGlobals.RM.GetString("LBL_BoilerHeatingDHWSHWWithTank")
            '<ContextMenuStrip1, "BoilerHeatingDHWWithTankToolStripMenuItem.Text",1,"LBL_BoilerHeatingDHWSHWWithTwoTanks">  
            BoilerHeatingDHWWithTankToolStripMenuItem.Text = tpdxGlobals.RM.GetString("LBL_BoilerHeatingDHWSHWWithTwoTanks")
            '<ContextMenuStrip1, "BoilerHeatingDHWSHWWithTankToolStripMenuItem.Text",1,"LBL_BoilerHeatingDHWSHWWithTank">  
            BoilerHeatingDHWSHWWithTankToolStripMenuItem.Text = tpdxGlobals.RM.GetString("LBL_BoilerHeatingDHWSHWWithTank")
            '<ContextMenuStrip1, "BoilerHeatingDHWSHWWithTwoTanksToolStripMenuItem.Text",1,"LBL_BoilerHeatingDHWSHWWithTwoTanks">  
            BoilerHeatingDHWSHWWithTwoTanksToolStripMenuItem.Text = tpdxGlobals.RM.GetString("LBL_BoilerHeatingDHWSHWWithTwoTanks")
            '<ContextMenuStrip1, "CHPHeatingDHWBackupBoilersToolStripMenuItem.Text",1,"LBL_CHPHeatingDHWBackupBoilers">  
            CHPHeatingDHWBackupBoilersToolStripMenuItem.Text = tpdxGlobals.RM.GetString("LBL_CHPHeatingDHWBackupBoilers")
            '<ContextMenuStrip1, "CHPHeatingDHWBackupBoilersToolStripMenuItem1.Text",1,"LBL_CHPHeatingDHWBackupBoilers">  
            CHPHeatingDHWBackupBoilersToolStripMenuItem1.Text = tpdxGlobals.RM.GetString("LBL_CHPHeatingDHWBackupBoilers")
            '<ContextMenuStrip1, "CHPHeatingDHWTankToolStripMenuItem.Text",1,"LBL_CHPHeatingHWSBackupHSTank">  
            CHPHeatingDHWTankToolStripMenuItem.Text = tpdxGlobals.RM.GetString("LBL_CHPHeatingHWSBackupHSTank")
            '<ContextMenuStrip1, "CHPHeatingDHWTankToolStripMenuItem1.Text",1,"LBL_CHPHeatingHWSBackupHSTank">  
            CHPHeatingDHWTankToolStripMenuItem1.Text = tpdxGlobals.RM.GetString("LBL_CHPHeatingHWSBackupHSTank")
        End If


    End Sub

End Class

#Region "Node Type"

''' <summary>
''' Tree node for the circuits view. Its Tag holds the group or circuit it shows, and three flags
''' fixed at construction say whether it is a circuit, a group or refrigerant.
''' </summary>
Public Class CircuitNode
    Inherits Node

    '' Straightforward Some Spare entries for the Grid Reporting

    Private isCircuitField As Boolean
    Private isGroupField As Boolean
    Private isRefField As Boolean

    ''' <summary>
    ''' The flags are only set here; the read-only properties below expose them, so callers can tell
    ''' groups from circuits without inspecting Tag.
    ''' </summary>
    Public Sub New(ByVal txt As String, ByVal iscirc As Boolean, ByVal isgrp As Boolean, ByVal isref As Boolean)
        Text = txt
        isCircuitField = iscirc
        isGroupField = isgrp
        isRefField = isref
    End Sub

    ''' <summary>
    ''' Reading returns the node text. An assignment takes effect only when the node is neither a
    ''' circuit nor a group: it then updates the text and, through late binding, the Name of the Tag
    ''' object. For circuit and group nodes the value is dropped.
    ''' </summary>
    Public Property Name() As String ' Directly map through to the C or G Name field where applicable
        Set(ByVal value As String)
            If IsCircuit = False AndAlso IsGroup = False Then
                Text = value ' Change the Tree Node
                Tag.Name = value ' This should change the C or G Name
            End If
        End Set
        Get
            Return Text
        End Get
    End Property

    Private detailsField As String
    ''' <summary>
    ''' Free text held on the node; SetCircuit fills it for group nodes with the new circuit's
    ''' TypeStr.
    ''' </summary>
    Public Property Details() As String
        Get
            Return detailsField
        End Get
        Set(ByVal value As String)
            detailsField = value
        End Set
    End Property


    ReadOnly Property IsCircuit() As Boolean
        Get
            Return isCircuitField
        End Get
    End Property

    ''' <summary>
    ''' GetGroups climbs parents until this is True, so group nodes end its upward search.
    ''' </summary>
    ReadOnly Property IsGroup() As Boolean
        Get
            Return isGroupField
        End Get
    End Property

    ReadOnly Property IsRefrigerant() As Boolean
        Get
            Return isRefField
        End Get
    End Property
End Class

#End Region
