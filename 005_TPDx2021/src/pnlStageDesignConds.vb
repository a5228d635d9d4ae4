' Lets the user attach sized plant, PV and HVAC system components to design conditions by dragging
' nodes between two trees, and edit the selected condition's name, description and day range.
' InitTrees rebuilds both tree models from the project. One model lists every design condition
' with the components whose DesignCondition points at it. The other lists the remaining components
' under their energy groups or at its root. Drops, deletions, refresh buttons and the filter combo
' change the project objects first and then call InitTrees, so node placement follows the model;
' adding a condition and renaming one are the exceptions that edit nodes in place. Initialise must
' run first, since InitTrees reads TheProject.
Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports TPDx2021.tpdxEnums
Imports EDSL.Controls.Tree

Public Class pnlStageDesignConds
    ''' <summary>
    ''' Project whose plantroom and systems feed both trees. Initialise sets it; InitTrees, the add
    ''' and remove handlers, the drop handler and ValidatePage read it.
    ''' </summary>
    Dim TheProject As Model

    ''' <summary>
    ''' Stores the project, then resets the filter, clears the edit panel and builds the trees. The
    ''' project must be assigned before SelectedIndex is set, because changing the index raises
    ''' SelectedIndexChanged, whose handler calls InitTrees. When the index was already 0 no event
    ''' fires, so the explicit InitTrees call below is the one that builds.
    ''' </summary>
    Public Overrides Function Initialise(ByVal proj As Model) As Boolean
        TheProject = proj
        combFilter.SelectedIndex = 0
        ' Disables and blanks the edit fields; they fill again only when the selection handler
        ' picks a condition.
        SelectSource(Nothing)
        InitTrees()
        Try
            ' Selecting the first condition raises SelectionChanged, which fills the edit fields
            ' for it. With no conditions, indexing the first child throws and the empty Catch
            ' leaves nothing selected.
            If tvwCircuits.SelectedNode Is Nothing Then tvwCircuits.SelectedNode = tvwCircuits.Root.Children(0)
        Catch ex As Exception

        End Try

        ' Always reports success.
        Return True
    End Function

    ''' <summary>
    ''' Tree node used in both models, carrying in Tag the object it shows: a DesignCondition for
    ''' condition nodes, a group for group nodes, and a component or PV panel otherwise. IsCircuit
    ''' is true for condition nodes and also for group nodes. Because of this, a dropped group hands
    ''' all its children to a condition just as a dropped condition does.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(False)> _
    Private Class DesNode
        Inherits Node
        ''' <summary>
        ''' True for condition and group nodes, False for component and PV nodes. The drop,
        ''' selection and removal handlers use it to tell a container from a leaf.
        ''' </summary>
        Private isCircuitField As Boolean
        ''' <summary>
        ''' Set only by the five-argument constructor, which builds condition nodes; read only by
        ''' Type.
        ''' </summary>
        Private typeField As DesignConditionType
        ''' <summary>
        ''' Marks a component taken from a system whose type is sysUnassigned. A drop onto a
        ''' condition whose IsMulti is true moves only nodes with this flag.
        ''' </summary>
        Private isImportField As Boolean

        Sub New()

        End Sub

        Sub New(ByVal iscirc As Boolean)
            Me.New()
            isCircuitField = iscirc
        End Sub

        ''' <summary>
        ''' Used for group, component and PV nodes; typeField keeps its default value.
        ''' </summary>
        Sub New(ByVal iscirc As Boolean, ByVal nodeName As String, ByVal img As Image, ByVal obj As Object)
            Me.New()
            isCircuitField = iscirc
            Me.Text = nodeName
            Me.Image = img
            Me.Tag = obj
        End Sub

        ''' <summary>
        ''' Used for condition nodes, which also record the condition's type for the Type column.
        ''' </summary>
        Sub New(ByVal iscirc As Boolean, ByVal nodeName As String, ByVal img As Image, ByVal obj As Object, ByVal typ As DesignConditionType)
            Me.New()
            isCircuitField = iscirc
            Me.Text = nodeName
            Me.Image = img
            Me.Tag = obj
            typeField = typ
        End Sub

        ''' <summary>
        ''' Set by InitTrees and read by the condition tree's drop handler.
        ''' </summary>
        Public Property Imported() As Boolean
            Get
                Return isImportField
            End Get
            Set(ByVal value As Boolean)
                isImportField = value
            End Set
        End Property

        ''' <summary>
        ''' Alias for the node text. The condition tree sorts on it, and InitTrees rewrites it
        ''' through a format when filing coils under a refrigerant group.
        ''' </summary>
        Public Property Name() As String
            Get
                Return Me.Text
            End Get
            Set(ByVal value As String)
                Me.Text = value
            End Set
        End Property

        ''' <summary>
        ''' Text for the type column: the label for the stored type when IsCircuit is true, and an
        ''' empty string otherwise, so component rows show no type. A type outside the four cases
        ''' also yields an empty string.
        ''' </summary>
        Public ReadOnly Property Type() As String
            Get
                Dim str As String = ""
                If IsCircuit Then
                    Select Case typeField
                        Case DesignConditionType.Standard
                            str = RM.GetString("LBL_Standard")
                        Case DesignConditionType.CoolingDay
                            str = RM.GetString("LBL_CoolingDesignDay")
                        Case DesignConditionType.HeatingDay
                            str = RM.GetString("LBL_HeatingDesignDay")
                        Case DesignConditionType.Imported
                            str = RM.GetString("LBL_Imported")
                    End Select
                End If
                Return str
            End Get
        End Property

        Public ReadOnly Property IsCircuit() As Boolean
            Get
                Return isCircuitField
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Model for the unassigned tree: group nodes holding components without a valid design
    ''' condition, plus plant and PV nodes at the root.
    ''' </summary>
    Private componentModelField As New TreeModel
    ''' <summary>
    ''' Model for the condition tree: one top-level node per design condition, with its assigned
    ''' components as children.
    ''' </summary>
    Private circuitModelField As New TreeModel
    ''' <summary>
    ''' Tree where the current drag began. The components tree accepts a drop only when this is the
    ''' condition tree.
    ''' </summary>
    Private dragSource As TreeViewAdv

    ''' <summary>
    ''' Condition the edit boxes show. It is Nothing while SelectSource fills the boxes, so the
    ''' TextChanged handler doesn't write half-filled values back.
    ''' </summary>
    Private selectedSource As DesignCondition

    ''' <summary>
    ''' Rebuilds both models from the project, applying the filter combo. A component is listed only
    ''' when sized. It goes under its DesignCondition's node when that condition is in the project's
    ''' list. Otherwise its DesignCondition is cleared and it goes to the unassigned tree. A stale
    ''' reference, such as one left by removing a condition, is therefore cleared on the next
    ''' rebuild.
    ''' </summary>
    Private Sub InitTrees()
        ' Filter index, in the order the constructor adds the combo items: 0 no filter, 1 heating,
        ' 2 cooling, 3 electrical, 4 renewable. Each block below runs only for the indices in its
        ' test.
        Dim nof = combFilter.SelectedIndex

        componentModelField.Nodes.Clear()
        circuitModelField.Nodes.Clear()

        ' dcs maps each condition to its node so components can be attached through their
        ' DesignCondition reference. subs does the same for group nodes, which join the tree at
        ' the end only if they received children.
        Dim dcs As New Dictionary(Of DesignCondition, DesNode)
        Dim subs As New Dictionary(Of BaseGroup, DesNode)

        ' Every condition gets a node regardless of the filter, so conditions with no listed
        ' components still appear.
        For Each circ As DesignCondition In TheProject.Plantroom.DesignConditions
            Dim ndc As New DesNode(True, circ.Name, imgs.Images("dc"), circ, circ.TypeEnum)
            circuitModelField.Nodes.Add(ndc)
            dcs.Add(circ, ndc)
        Next

        ' Group nodes are built with IsCircuit True so they act as containers when dragged. Only
        ' group kinds relevant to the filter are collected. Under filter 2, for example, subs
        ' holds the cool and refrigerant groups, which are the groups cooling coils and chilled
        ' beams are filed under.
        If nof = 0 OrElse nof = 1 OrElse nof = 3 Then
            For Each bg As ElecGroup In TheProject.Plantroom.ElectricGroups
                Dim nsg = New DesNode(True, bg.Name, imgs.Images("grp"), bg)
                subs.Add(bg, nsg)
            Next
        End If

        If nof = 0 OrElse nof = 1 Then
            For Each bg As FuelGroup In TheProject.Plantroom.FuelGroups
                Dim nsg = New DesNode(True, bg.Name, imgs.Images("grp"), bg)
                subs.Add(bg, nsg)
            Next
        End If

        If nof = 0 OrElse nof = 1 Then
            For Each bg As HeatGroup In TheProject.Plantroom.HeatGroups
                Dim nsg = New DesNode(True, bg.Name, imgs.Images("grp"), bg)
                subs.Add(bg, nsg)
            Next
        End If

        If nof = 0 OrElse nof = 2 Then
            For Each bg As CoolGroup In TheProject.Plantroom.CoolGroups
                Dim nsg = New DesNode(True, bg.Name, imgs.Images("grp"), bg)
                subs.Add(bg, nsg)
            Next
        End If

        If nof = 0 OrElse nof = 1 OrElse nof = 2 Then
            For Each bg As RefGroup In TheProject.Plantroom.RefrigerantGroups
                Dim nsg = New DesNode(True, bg.Name, imgs.Images("grp"), bg)
                subs.Add(bg, nsg)
            Next
        End If

        ' PV panels are listed only for filters 0 and 4, and only when their AC inverter size text
        ' equals the LBL_Sized text.
        If nof = 0 OrElse nof = 4 Then
            For Each renn As Renewable In TheProject.Plantroom.Renewables
                If renn.Type = RenewableType.PV Then
                    Dim pvp As PVPanel = DirectCast(renn, PVPanel)
                    If pvp.ACInverterSizeConv = RM.GetString("LBL_Sized") Then
                        Dim nd As New DesNode(False, pvp.Name, imgs.Images("elec"), pvp)
                        Try
                            ' Tag is typed Object, so nd.Tag.DesignCondition is a late-bound
                            ' member access resolved at run time. A key missing from dcs throws,
                            ' and so does a Nothing key, since Dictionary rejects null keys.
                            ' Either way the Catch clears the reference and puts the panel at the
                            ' root of the unassigned tree.
                            dcs(nd.Tag.DesignCondition).Nodes.Add(nd)
                        Catch ex As Exception
                            nd.Tag.DesignCondition = Nothing
                            Me.componentModelField.Nodes.Add(nd)
                        End Try
                    End If
                End If
            Next
        End If

        ' Plant components on each circuit are labeled with the circuit name first: a boiler B on
        ' circuit C shows as "C: B". Boilers and CHP appear for filters 0 and 1, chillers for 0
        ' and 2, and heat pumps and dry coolers for 0, 1 and 2.
        For Each circ As BaseCircuit In TheProject.Plantroom.Circuits
            For Each comp As compBase In circ.Components
                Dim nod As DesNode = Nothing
                Select Case comp.ComponentType
                    Case ComponentType.CHP
                        If nof = 0 OrElse nof = 1 Then
                            Dim cpp As compCHP = DirectCast(comp, compCHP)
                            ' Five of the eight plant types qualify when Duty equals the LBL_Sized
                            ' text; heat pumps test Sized, and dry coolers test their flow-rate
                            ' text.
                            If cpp.Duty = RM.GetString("LBL_Sized") Then
                                nod = New DesNode(False, circ.Name & ": " & cpp.Name, imgs.Images("chp"), comp)
                            End If
                        End If
                    Case ComponentType.Boiler
                        If nof = 0 OrElse nof = 1 Then
                            Dim cpp As compBoiler = DirectCast(comp, compBoiler)
                            If cpp.Duty = RM.GetString("LBL_Sized") Then
                                nod = New DesNode(False, circ.Name & ": " & cpp.Name, imgs.Images("blr"), comp)
                            End If
                        End If
                    Case ComponentType.Chiller
                        If nof = 0 OrElse nof = 2 Then
                            Dim cpp As compChiller = DirectCast(comp, compChiller)
                            If cpp.Duty = RM.GetString("LBL_Sized") Then
                                nod = New DesNode(False, circ.Name & ": " & cpp.Name, imgs.Images("chlr"), comp)
                            End If
                        End If
                    Case ComponentType.WSChiller
                        If nof = 0 OrElse nof = 2 Then
                            Dim cpp As compWSChiller = DirectCast(comp, compWSChiller)
                            If cpp.Duty = RM.GetString("LBL_Sized") Then
                                nod = New DesNode(False, circ.Name & ": " & cpp.Name, imgs.Images("chlr"), comp)
                            End If
                        End If
                    Case ComponentType.AbsChiller
                        If nof = 0 OrElse nof = 2 Then
                            Dim cpp As compAbsChiller = DirectCast(comp, compAbsChiller)
                            If cpp.Duty = RM.GetString("LBL_Sized") Then
                                nod = New DesNode(False, circ.Name & ": " & cpp.Name, imgs.Images("chlr"), comp)
                            End If
                        End If
                    Case ComponentType.ASHP
                        If nof = 0 OrElse nof = 1 OrElse nof = 2 Then
                            Dim cpp As compAirSourceHeatPump
                            cpp = DirectCast(comp, compAirSourceHeatPump)
                            If cpp.Sized Then
                                nod = New DesNode(False, circ.Name & ": " & cpp.Name, imgs.Images("ashp"), cpp)
                            End If
                        End If
                    Case ComponentType.WSHP
                        If nof = 0 OrElse nof = 1 OrElse nof = 2 Then
                            Dim cpp As compWaterSourceHeatPump
                            cpp = DirectCast(comp, compWaterSourceHeatPump)
                            If cpp.Sized Then
                                nod = New DesNode(False, circ.Name & ": " & cpp.Name, imgs.Images("wshp"), cpp)
                            End If
                        End If
                    Case ComponentType.DryCooler
                        If nof = 0 OrElse nof = 1 OrElse nof = 2 Then
                            Dim cpp As compDryCooler = DirectCast(comp, compDryCooler)
                            If cpp.MaxFlowRateConv = RM.GetString("LBL_Sized") Then
                                nod = New DesNode(False, circ.Name & ": " & cpp.Name, imgs.Images("dryc"), cpp)
                            End If
                        End If
                End Select
                ' Placement works as for PV panels: a Nothing or unknown condition lands in the
                ' Catch, which clears it and puts the node at the root of the unassigned tree.
                ' Plant components are not filed under groups.
                If nod IsNot Nothing Then
                    Try
                        dcs(nod.Tag.DesignCondition).Nodes.Add(nod)
                    Catch ex As Exception
                        nod.Tag.DesignCondition = Nothing
                        Me.componentModelField.Nodes.Add(nod)
                    End Try
                End If
            Next
        Next


        ' System components come next. Systems with no zones are skipped. Central components are
        ' labeled with the system name, and zone members' components with the zone name.
        For Each sys As HVACSystem In TheProject.Systems
            If sys.Zones.Count <> 0 Then
                For Each comp As compBase In sys.Components ' Centrals
                    Select Case comp.ComponentType
                        Case ComponentType.CoolCoil
                            If nof = 0 OrElse nof = 2 Then
                                Dim dxcls As compCoolCoil = DirectCast(comp, compCoolCoil)
                                If dxcls.Duty = RM.GetString("LBL_Sized") Then
                                    Dim dxc As DesNode
                                    ' Cooling coils on a refrigerant group get the dx image;
                                    ' others get the cc image.
                                    If dxcls.RefrigerantGroup IsNot Nothing Then
                                        dxc = New DesNode(False, sys.Name & ": " & dxcls.Name, imgs.Images("dx"), dxcls)
                                    Else
                                        dxc = New DesNode(False, sys.Name & ": " & dxcls.Name, imgs.Images("cc"), dxcls)
                                    End If
                                    ' Components of sysUnassigned systems are flagged Imported,
                                    ' which limits drops onto multi conditions to them.
                                    If sys.Type = SystemType.sysUnassigned Then
                                        dxc.Imported = True
                                    End If
                                    ' Unlike plant components, a Nothing condition is tested first
                                    ' here, so only an unknown condition reaches the Catch. Both
                                    ' paths then file the coil under its refrigerant group, or
                                    ' else its cool group. A coil with neither group is built but
                                    ' added to no model, so it appears in neither tree.
                                    If dxcls.DesignCondition IsNot Nothing Then
                                        Try
                                            dcs(dxcls.DesignCondition).Nodes.Add(dxc)
                                        Catch ex As Exception
                                            dxcls.DesignCondition = Nothing
                                            If dxcls.RefrigerantGroup IsNot Nothing Then
                                                dxc.Image = imgs.Images("dx")
                                                ' The FMT_NameCooling format tells this coil apart
                                                ' from heating coils filed under the same
                                                ' refrigerant group, which use FMT_NameHeating.
                                                dxc.Name = FmtStr("FMT_NameCooling", dxc.Name)
                                                subs(dxcls.RefrigerantGroup).Nodes.Add(dxc)
                                            ElseIf dxcls.CoolGroup IsNot Nothing Then
                                                subs(dxcls.CoolGroup).Nodes.Add(dxc)
                                            End If
                                        End Try
                                    Else
                                        If dxcls.RefrigerantGroup IsNot Nothing Then
                                            dxc.Image = imgs.Images("dx")
                                            dxc.Name = FmtStr("FMT_NameCooling", dxc.Name)
                                            subs(dxcls.RefrigerantGroup).Nodes.Add(dxc)
                                        ElseIf dxcls.CoolGroup IsNot Nothing Then
                                            subs(dxcls.CoolGroup).Nodes.Add(dxc)
                                        End If
                                    End If
                                End If
                            End If
                        ' Radiators and direct electric heaters share the zone heating class. When
                        ' they lack a valid condition they are filed under its Group.
                        Case ComponentType.Radiator, ComponentType.DirectElectric
                            If nof = 0 OrElse nof = 1 Then
                                Dim htcls As compZoneHeating = DirectCast(comp, compZoneHeating)
                                If htcls.Duty = RM.GetString("LBL_Sized") Then
                                    Dim htc As New DesNode(False, sys.Name & ": " & htcls.Name, imgs.Images("zh"), htcls)
                                    If sys.Type = SystemType.sysUnassigned Then
                                        htc.Imported = True
                                    End If
                                    If htcls.DesignCondition IsNot Nothing Then
                                        Try
                                            dcs(htcls.DesignCondition).Nodes.Add(htc)
                                        Catch ex As Exception
                                            htcls.DesignCondition = Nothing
                                            If htcls.Group IsNot Nothing Then
                                                subs(htcls.Group).Nodes.Add(htc)
                                            End If
                                        End Try
                                    Else
                                        If htcls.Group IsNot Nothing Then
                                            subs(htcls.Group).Nodes.Add(htc)
                                        End If
                                    End If
                                End If
                            End If
                        Case ComponentType.HeatCoil
                            If nof = 0 OrElse nof = 1 Then
                                Dim htcls As compHeatCoil = DirectCast(comp, compHeatCoil)
                                ' A preheat coil is listed only when Enabled; any other heat coil
                                ' passes this test.
                                If TypeOf (comp) IsNot compPreHeat OrElse DirectCast(comp, compPreHeat).Enabled Then
                                    If htcls.Duty = RM.GetString("LBL_Sized") Then
                                        Dim htc As New DesNode(False, sys.Name & ": " & htcls.Name, imgs.Images("hc"), htcls)
                                        If sys.Type = SystemType.sysUnassigned Then
                                            htc.Imported = True
                                        End If
                                        If htcls.DesignCondition IsNot Nothing Then
                                            Try
                                                dcs(htcls.DesignCondition).Nodes.Add(htc)
                                            Catch ex As Exception
                                                htcls.DesignCondition = Nothing
                                                ' An unassigned central heat coil is filed under the
                                                ' first group set, checked in the order heating,
                                                ' electric, fuel.
                                                If htcls.HeatingGroup IsNot Nothing Then
                                                    subs(htcls.HeatingGroup).Nodes.Add(htc)
                                                ElseIf htcls.ElecGroup IsNot Nothing Then
                                                    subs(htcls.ElecGroup).Nodes.Add(htc)
                                                ElseIf htcls.FuelGroup IsNot Nothing Then
                                                    subs(htcls.FuelGroup).Nodes.Add(htc)
                                                End If
                                            End Try
                                        Else
                                            If htcls.HeatingGroup IsNot Nothing Then
                                                subs(htcls.HeatingGroup).Nodes.Add(htc)
                                            ElseIf htcls.ElecGroup IsNot Nothing Then
                                                subs(htcls.ElecGroup).Nodes.Add(htc)
                                            ElseIf htcls.FuelGroup IsNot Nothing Then
                                                subs(htcls.FuelGroup).Nodes.Add(htc)
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        ' Chilled beams use the cc image and are filed under their cool group.
                        Case ComponentType.ChilledBeam
                            If nof = 0 OrElse nof = 2 Then
                                Dim cbcls As compChilledBeam = DirectCast(comp, compChilledBeam)
                                If cbcls.Duty = RM.GetString("LBL_Sized") Then
                                    Dim cbc As New DesNode(False, sys.Name & ": " & cbcls.Name, imgs.Images("cc"), cbcls)
                                    If sys.Type = SystemType.sysUnassigned Then
                                        cbc.Imported = True
                                    End If
                                    If cbcls.DesignCondition IsNot Nothing Then
                                        Try
                                            dcs(cbcls.DesignCondition).Nodes.Add(cbc)
                                        Catch ex As Exception
                                            cbcls.DesignCondition = Nothing
                                            If cbcls.CoolGroup IsNot Nothing Then
                                                subs(cbcls.CoolGroup).Nodes.Add(cbc)
                                            End If
                                        End Try
                                    Else
                                        If cbcls.CoolGroup IsNot Nothing Then
                                            subs(cbcls.CoolGroup).Nodes.Add(cbc)
                                        End If
                                    End If
                                End If
                            End If
                    End Select
                Next

                ' Components on each zone member are handled like the central ones above, but
                ' labeled with the member's zone name.
                For Each memb As HVACSystemMember In sys.Members
                    For Each comp As compBase In memb.Components
                        Select Case comp.ComponentType
                            Case ComponentType.CoolCoil
                                If nof = 0 OrElse nof = 2 Then
                                    Dim dxcls As compCoolCoil = DirectCast(comp, compCoolCoil)
                                    If dxcls.Duty = RM.GetString("LBL_Sized") Then
                                        Dim dxc As DesNode
                                        If dxcls.RefrigerantGroup IsNot Nothing Then
                                            dxc = New DesNode(False, memb.Zone.Name & ": " & dxcls.Name, imgs.Images("dx"), dxcls)
                                        Else
                                            dxc = New DesNode(False, memb.Zone.Name & ": " & dxcls.Name, imgs.Images("cc"), dxcls)
                                        End If
                                        If sys.Type = SystemType.sysUnassigned Then
                                            dxc.Imported = True
                                        End If
                                        If dxcls.DesignCondition IsNot Nothing Then
                                            Try
                                                dcs(dxcls.DesignCondition).Nodes.Add(dxc)
                                            Catch ex As Exception
                                                dxcls.DesignCondition = Nothing
                                                If dxcls.RefrigerantGroup IsNot Nothing Then
                                                    dxc.Image = imgs.Images("dx")
                                                    dxc.Name = FmtStr("FMT_NameCooling", dxc.Name)
                                                    subs(dxcls.RefrigerantGroup).Nodes.Add(dxc)
                                                ElseIf dxcls.CoolGroup IsNot Nothing Then
                                                    subs(dxcls.CoolGroup).Nodes.Add(dxc)
                                                End If
                                            End Try
                                        Else
                                            If dxcls.RefrigerantGroup IsNot Nothing Then
                                                dxc.Image = imgs.Images("dx")
                                                dxc.Name = FmtStr("FMT_NameCooling", dxc.Name)
                                                subs(dxcls.RefrigerantGroup).Nodes.Add(dxc)
                                            ElseIf dxcls.CoolGroup IsNot Nothing Then
                                                subs(dxcls.CoolGroup).Nodes.Add(dxc)
                                            End If
                                        End If
                                    End If
                                End If
                            Case ComponentType.Radiator, ComponentType.DirectElectric
                                If nof = 0 OrElse nof = 1 Then
                                    Dim htcls As compZoneHeating = DirectCast(comp, compZoneHeating)
                                    If htcls.Duty = RM.GetString("LBL_Sized") Then
                                        Dim htc As New DesNode(False, memb.Zone.Name & ": " & htcls.Name, imgs.Images("zh"), htcls)
                                        If sys.Type = SystemType.sysUnassigned Then
                                            htc.Imported = True
                                        End If
                                        If htcls.DesignCondition IsNot Nothing Then
                                            Try
                                                dcs(htcls.DesignCondition).Nodes.Add(htc)
                                            Catch ex As Exception
                                                htcls.DesignCondition = Nothing
                                                If htcls.Group IsNot Nothing Then
                                                    subs(htcls.Group).Nodes.Add(htc)
                                                End If
                                            End Try
                                        Else
                                            If htcls.Group IsNot Nothing Then
                                                subs(htcls.Group).Nodes.Add(htc)
                                            End If
                                        End If
                                    End If
                                End If
                            Case ComponentType.HeatCoil
                                If nof = 0 OrElse nof = 1 Then
                                    Dim htcls As compHeatCoil = DirectCast(comp, compHeatCoil)
                                    If TypeOf (comp) IsNot compPreHeat OrElse DirectCast(comp, compPreHeat).Enabled Then
                                        If htcls.Duty = RM.GetString("LBL_Sized") Then
                                            Dim htc As DesNode
                                            ' Zone heat coils may sit on a refrigerant group. Such
                                            ' a coil gets the dx image and, when unassigned, is
                                            ' renamed with FMT_NameHeating and filed under that
                                            ' group before the other groups are tried. The fuel
                                            ' group is tried before the electric one here, the
                                            ' reverse of the central coils.
                                            If htcls.RefrigerantGroup IsNot Nothing Then
                                                htc = New DesNode(False, memb.Zone.Name & ": " & htcls.Name, imgs.Images("dx"), htcls)
                                            Else
                                                htc = New DesNode(False, memb.Zone.Name & ": " & htcls.Name, imgs.Images("hc"), htcls)
                                            End If
                                            If sys.Type = SystemType.sysUnassigned Then
                                                htc.Imported = True
                                            End If
                                            If htcls.DesignCondition IsNot Nothing Then
                                                Try
                                                    dcs(htcls.DesignCondition).Nodes.Add(htc)
                                                Catch ex As Exception
                                                    htcls.DesignCondition = Nothing
                                                    If htcls.RefrigerantGroup IsNot Nothing Then
                                                        htc.Name = FmtStr("FMT_NameHeating", htc.Name)
                                                        subs(htcls.RefrigerantGroup).Nodes.Add(htc)
                                                    ElseIf htcls.HeatingGroup IsNot Nothing Then
                                                        subs(htcls.HeatingGroup).Nodes.Add(htc)
                                                    ElseIf htcls.FuelGroup IsNot Nothing Then
                                                        subs(htcls.FuelGroup).Nodes.Add(htc)
                                                    ElseIf htcls.ElecGroup IsNot Nothing Then
                                                        subs(htcls.ElecGroup).Nodes.Add(htc)
                                                    End If
                                                End Try
                                            Else
                                                If htcls.RefrigerantGroup IsNot Nothing Then
                                                    htc.Name = FmtStr("FMT_NameHeating", htc.Name)
                                                    subs(htcls.RefrigerantGroup).Nodes.Add(htc)
                                                ElseIf htcls.HeatingGroup IsNot Nothing Then
                                                    subs(htcls.HeatingGroup).Nodes.Add(htc)
                                                ElseIf htcls.FuelGroup IsNot Nothing Then
                                                    subs(htcls.FuelGroup).Nodes.Add(htc)
                                                ElseIf htcls.ElecGroup IsNot Nothing Then
                                                    subs(htcls.ElecGroup).Nodes.Add(htc)
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            Case ComponentType.ChilledBeam
                                If nof = 0 OrElse nof = 2 Then
                                    Dim cbcls As compChilledBeam = DirectCast(comp, compChilledBeam)
                                    If cbcls.Duty = RM.GetString("LBL_Sized") Then
                                        Dim cbc As New DesNode(False, memb.Zone.Name & ": " & cbcls.Name, imgs.Images("cc"), cbcls)
                                        If sys.Type = SystemType.sysUnassigned Then
                                            cbc.Imported = True
                                        End If
                                        If cbcls.DesignCondition IsNot Nothing Then
                                            Try
                                                dcs(cbcls.DesignCondition).Nodes.Add(cbc)
                                            Catch ex As Exception
                                                cbcls.DesignCondition = Nothing
                                                If cbcls.CoolGroup IsNot Nothing Then
                                                    subs(cbcls.CoolGroup).Nodes.Add(cbc)
                                                End If
                                            End Try
                                        Else
                                            If cbcls.CoolGroup IsNot Nothing Then
                                                subs(cbcls.CoolGroup).Nodes.Add(cbc)
                                            End If
                                        End If
                                    End If
                                End If
                        End Select
                    Next
                Next
            End If
        Next

        ' Only groups that received at least one component are shown, so empty or filtered-out
        ' groups disappear.
        For Each ssg In subs
            If ssg.Value.Nodes.Count > 0 Then
                componentModelField.Nodes.Add(ssg.Value)
            End If
        Next

        ' Records on each condition whether any component was attached during this build. Nodes
        ' exist only for components passing the filter, so the flag follows the current filter: a
        ' condition holding only chillers gets False under filter 1.
        For Each nd As Node In circuitModelField.Nodes
            Dim ndc As DesNode = DirectCast(nd, DesNode)
            DirectCast(ndc.Tag, DesignCondition).HasAssignedComponents = (ndc.Nodes.Count > 0)
        Next

        ' SortOrder is reset to None on every column so the next header click sorts ascending, and
        ' both trees open collapsed.
        tvwComponents.Model = componentModelField
        For Each col As TreeColumn In tvwComponents.Columns
            col.SortOrder = SortOrder.None
        Next
        tvwCircuits.Model = circuitModelField
        For Each col As TreeColumn In tvwCircuits.Columns
            col.SortOrder = SortOrder.None
        Next
        tvwComponents.CollapseAll()
        tvwCircuits.CollapseAll()
    End Sub

    Private Sub btnExpandZones_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExpandComps.Click
        tvwComponents.ExpandAll()
    End Sub

    Private Sub btnCollapseZones_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCollapseComps.Click
        tvwComponents.CollapseAll()
    End Sub

    ''' <summary>
    ''' Rebuilds from the project, picking up any change made to it since the last build.
    ''' </summary>
    Private Sub btnRefreshZones_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefreshComps.Click
        InitTrees()
    End Sub

    ''' <summary>
    ''' Adds a standard condition covering hours 1 to 8760 (365 × 24). Its node is appended directly
    ''' instead of rebuilding, so the expansion state of both trees is kept.
    ''' </summary>
    Private Sub btnNewSys_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNewCirc.Click
        Dim cirs As DesNode
        Dim circ As New DesignCondition(DesignConditionType.Standard, RM.GetString("LBL_NewDesignCondition"), 1, 8760)
        TheProject.Plantroom.DesignConditions.Add(circ)
        cirs = New DesNode(True, circ.Name, imgs.Images("dc"), circ, circ.TypeEnum)
        circuitModelField.Nodes.Add(cirs)
        tvwCircuits.Refresh()
    End Sub

    Private Sub btnRemSys_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemCirc.Click
        RemoveSystems()
    End Sub

    Private Sub btnSysExpand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCircExpand.Click
        tvwCircuits.ExpandAll()
    End Sub

    Private Sub btnSysCollapse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCircCollapse.Click
        tvwCircuits.CollapseAll()
    End Sub

    Private Sub btnSysRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCircRefresh.Click
        InitTrees()
    End Sub

    ''' <summary>
    ''' Starts a drag of the selected nodes and records this tree as the source, which the
    ''' components tree's DragEnter checks.
    ''' </summary>
    Private Sub tvwZones_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles tvwComponents.ItemDrag
        dragSource = Me.tvwComponents
        tvwComponents.DoDragDrop(tvwComponents.SelectedNodes, DragDropEffects.All)
    End Sub

    ''' <summary>
    ''' Accepts a drag from either tree as a move, provided it carries the selected-node collection.
    ''' </summary>
    Private Sub tvwSystems_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvwCircuits.DragEnter
        If e.Data.GetDataPresent(GetType(ReadOnlyCollection(Of TreeNodeAdv))) Then
            e.Effect = DragDropEffects.Move
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    ''' <summary>
    ''' Assigns the dropped nodes to the condition under the drop point and rebuilds. Condition and
    ''' group nodes pass their direct children on, so dropping a group or a whole condition moves
    ''' the components beneath it.
    ''' </summary>
    Private Sub tvwSystems_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvwCircuits.DragDrop
        Dim sels As ReadOnlyCollection(Of TreeNodeAdv) = _
            CType(e.Data.GetData(GetType(ReadOnlyCollection(Of TreeNodeAdv))), ReadOnlyCollection(Of TreeNodeAdv))

        Dim doneSource As DesignCondition = Nothing
        Dim imported As Boolean

        ' Climbs from the node under the pointer to its condition. On empty space the node is
        ' Nothing and ndp?.IsCircuit is Nothing. Not Nothing is also Nothing, which While treats
        ' as False, so the loop ends with doneSource Nothing.
        Try
            Dim ndp As DesNode = CType(tvwCircuits.DropPosition.Node?.Tag, DesNode)
            While Not ndp?.IsCircuit
                ndp = CType(ndp.Parent, DesNode)
            End While
            doneSource = ndp?.Tag
        Catch ex As Exception

        End Try

        ' With no condition under the drop point, a new standard condition for hours 1 to 8760 is
        ' created and receives the components.
        If doneSource Is Nothing Then
            doneSource = New DesignCondition(DesignConditionType.Standard, RM.GetString("LBL_NewDesignCondition"), 1, 8760)
            TheProject.Plantroom.DesignConditions.Add(doneSource)
        End If

        ' A multi condition takes only components flagged Imported; the rest of the selection
        ' keeps its current condition.
        imported = doneSource.IsMulti

        For Each selCon As TreeNodeAdv In sels
            Dim selNode = CType(selCon.Tag, DesNode)
            ' IsCircuit is true for condition nodes dragged within this tree and for group nodes
            ' dragged from the components tree. Only their direct children are reassigned.
            If selNode.IsCircuit Then
                For Each componentNode As DesNode In selNode.Nodes
                    Try
                        If imported Then
                            If componentNode.Imported Then
                                ' The assignment is late-bound against the component in Tag. A
                                ' failure on one node is swallowed so the remaining nodes are
                                ' still processed.
                                componentNode.Tag.DesignCondition = doneSource
                            End If
                        Else
                            componentNode.Tag.DesignCondition = doneSource
                        End If
                    Catch ex As Exception
                        ' This should not occur!!
                    End Try
                Next
            Else
                Try
                    If imported Then
                        If selNode.Imported Then
                            selNode.Tag.DesignCondition = doneSource
                        End If
                    Else
                        selNode.Tag.DesignCondition = doneSource
                    End If
                Catch ex As Exception
                    ' This should not occur!!
                End Try
            End If
        Next

        ' Rebuilding moves each node to where its new condition places it.
        InitTrees()
    End Sub

    ''' <summary>
    ''' Drags from the condition tree record it as the source, which lets a drop onto the components
    ''' tree clear assignments.
    ''' </summary>
    Private Sub tvwSystems_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles tvwCircuits.ItemDrag
        dragSource = Me.tvwCircuits
        Me.tvwCircuits.DoDragDrop(tvwCircuits.SelectedNodes, DragDropEffects.All)
    End Sub

    Private Sub tvwZones_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvwComponents.DragEnter
        If e.Data.GetDataPresent(GetType(ReadOnlyCollection(Of TreeNodeAdv))) AndAlso dragSource Is tvwCircuits Then
            e.Effect = DragDropEffects.Move
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    ''' <summary>
    ''' Clears the design condition of each dragged node's object and rebuilds, which returns those
    ''' components to the unassigned tree. Only the selected nodes are visited, not their children.
    ''' </summary>
    Private Sub tvwZones_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvwComponents.DragDrop
        Dim sels As ReadOnlyCollection(Of TreeNodeAdv) = _
            CType(e.Data.GetData(GetType(ReadOnlyCollection(Of TreeNodeAdv))), ReadOnlyCollection(Of TreeNodeAdv))
        For Each selCon As TreeNodeAdv In sels
            Dim selNode = CType(selCon.Tag, DesNode)
            Try
                selNode.Tag.DesignCondition = Nothing
            Catch ex As Exception
                ' This should not occur!!
            End Try
        Next

        InitTrees()
    End Sub

    ''' <summary>
    ''' Reinitialises the page, which resets the filter to 0 and rebuilds from the project, then
    ''' always returns True.
    ''' </summary>
    Public Overrides Function ValidatePage() As Boolean
        Dim res As Boolean = True

        Initialise(TheProject)

        Return res
    End Function

    ''' <summary>
    ''' Shows the condition of the first selected node, mapping a component selection to its parent.
    ''' Any failure while resolving it clears the panel instead.
    ''' </summary>
    Private Sub tvwCircuits_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvwCircuits.SelectionChanged
        If tvwCircuits.SelectedNodes.Count = 0 Then
            SelectSource(Nothing)
        Else
            Try
                Dim circnode = CType(tvwCircuits.SelectedNodes(0).Tag, DesNode)
                If Not circnode.IsCircuit Then
                    circnode = circnode.Parent
                End If
                Dim circ As DesignCondition = CType(circnode.Tag, DesignCondition)
                SelectSource(circ)
            Catch ex As Exception
                SelectSource(Nothing)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Fills the edit panel from source, or blanks and disables it for Nothing. selectedSource is
    ''' cleared first and set only at the end, because each Text assignment raises TextChanged.
    ''' Without this, the handler would copy half-updated boxes into the condition.
    ''' </summary>
    Private Sub SelectSource(ByVal source As DesignCondition)

        selectedSource = Nothing
        If source IsNot Nothing Then
            grpSelected.Enabled = True
            Select Case source.TypeEnum
                Case DesignConditionType.Standard
                    txtName.Enabled = True
                    txtStart.Enabled = True
                    txtEnd.Enabled = True
                    txtDesc.Enabled = True
                    txtName.Text = source.Name
                    txtDesc.Text = source.Description
                    ' Hours count from 1, and day d spans hours (d-1)*24+1 to d*24. StartHour 1
                    ' shows as Floor(1/24 + 1) = 1, and EndHour 8760 shows as Floor(8760/24) =
                    ' 365.
                    txtStart.Text = Math.Floor(source.StartHour / 24 + 1)
                    txtEnd.Text = Math.Floor(source.EndHour / 24)

                ' Cooling day, heating day and imported conditions are read-only here and show no
                ' day range.
                Case DesignConditionType.CoolingDay, DesignConditionType.HeatingDay, DesignConditionType.Imported
                    txtName.Enabled = False
                    txtStart.Enabled = False
                    txtEnd.Enabled = False
                    txtDesc.Enabled = False
                    txtName.Text = source.Name
                    txtDesc.Text = source.Description
                    txtStart.Text = ""
                    txtEnd.Text = ""

            End Select

            Me.selectedSource = source
        Else
            txtName.Text = ""
            txtDesc.Text = ""
            txtStart.Text = ""
            txtEnd.Text = ""
            grpSelected.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Deletes the conditions behind the selected nodes, mapping component selections to their
    ''' parent and skipping duplicates. Selecting a condition and two of its components therefore
    ''' deletes it once. Non-standard conditions are kept, with a message. The rebuild then clears
    ''' components that still refer to a deleted condition and lists them as unassigned.
    ''' </summary>
    Private Sub RemoveSystems()

        Dim sels As ReadOnlyCollection(Of TreeNodeAdv) = tvwCircuits.SelectedNodes
        Dim cirs As New Collection(Of DesNode)

        For Each selCon As TreeNodeAdv In sels
            Dim selNode = CType(selCon.Tag, DesNode)
            If Not selNode.IsCircuit Then
                selNode = selNode.Parent
            End If
            If Not cirs.Contains(selNode) Then cirs.Add(selNode)
        Next

        For Each cirNod As DesNode In cirs
            Dim circ As DesignCondition = CType(cirNod.Tag, DesignCondition)
            If circ.TypeEnum = DesignConditionType.Standard Then
                TheProject.Plantroom.DesignConditions.Remove(circ)
            Else
                MsgBox(FmtStr("FMT_DCCannotBeDeleted", circ.Name))
            End If
        Next

        InitTrees()

    End Sub

    ''' <summary>
    ''' The Delete key does the same as the remove button.
    ''' </summary>
    Private Sub tvwCircuits_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tvwCircuits.KeyDown
        If e.KeyCode = Keys.Delete Then
            RemoveSystems()
        End If
    End Sub

#Region "Treeview Column Clicked"

    ''' <summary>
    ''' Sorts the top-level nodes of the components tree on a header click. Both columns sort by
    ''' node text, and children keep their order.
    ''' </summary>
    Private Sub tvwComponents_ColumnClicked(ByVal sender As Object, ByVal e As EDSL.Controls.Tree.TreeColumnEventArgs) Handles tvwComponents.ColumnClicked
        Try
            Dim tree As TreeViewAdv = DirectCast(sender, TreeViewAdv)
            Dim sortModel As TreeModel = DirectCast(tree.Model, TreeModel)
            Dim sortedNodes As IOrderedEnumerable(Of Node) = Nothing
            Select Case e.Column.SortOrder
                Case SortOrder.None, SortOrder.Ascending
                    Select Case e.Column.Index
                        Case 0
                            sortedNodes = sortModel.Nodes.OrderBy(Function(x) x.Text, New NaturalStringComparer)
                        Case 1
                            sortedNodes = sortModel.Nodes.OrderBy(Function(x) x.Text, New NaturalStringComparer)
                    End Select
                Case SortOrder.Descending
                    Select Case e.Column.Index
                        Case 0
                            sortedNodes = sortModel.Nodes.OrderByDescending(Function(x) x.Text, New NaturalStringComparer)
                        Case 1
                            sortedNodes = sortModel.Nodes.OrderByDescending(Function(x) x.Text, New NaturalStringComparer)
                    End Select
            End Select

            ' Removing and re-adding in sorted order moves each node to the end, leaving them in
            ' that order. OrderBy reads its whole source before yielding the first item, so
            ' changing the collection inside the loop doesn't disturb it.
            For Each sortedNode As Node In sortedNodes
                sortModel.Nodes.Remove(sortedNode)
                sortModel.Nodes.Add(sortedNode)
            Next

            ' The stored SortOrder is the direction the next click applies: a column that has just
            ' sorted ascending is marked Descending. A click on a column other than 0 or 1 leaves
            ' sortedNodes Nothing. The loop then throws, and the Catch skips this toggle.
            Select Case e.Column.SortOrder
                Case SortOrder.None, SortOrder.Ascending
                    e.Column.SortOrder = SortOrder.Descending
                Case SortOrder.Descending
                    e.Column.SortOrder = SortOrder.Ascending
            End Select

            tree.Update()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Uses the same scheme for the condition tree, with column 0 sorting by Name and column 1 by
    ''' the Type label. Components stay under their condition.
    ''' </summary>
    Private Sub tvwCircuits_ColumnClicked(sender As Object, e As EDSL.Controls.Tree.TreeColumnEventArgs) Handles tvwCircuits.ColumnClicked
        Try
            Dim tree As TreeViewAdv = DirectCast(sender, TreeViewAdv)
            Dim sortModel As TreeModel = DirectCast(tree.Model, TreeModel)
            Dim sortedNodes As IOrderedEnumerable(Of Node) = Nothing
            Select Case e.Column.SortOrder
                Case SortOrder.None, SortOrder.Ascending
                    Select Case e.Column.Index
                        Case 0
                            sortedNodes = sortModel.Nodes.OrderBy(Function(x) DirectCast(x, DesNode).Name, New NaturalStringComparer)
                        Case 1
                            sortedNodes = sortModel.Nodes.OrderBy(Function(x) DirectCast(x, DesNode).Type, New NaturalStringComparer)
                    End Select
                Case SortOrder.Descending
                    Select Case e.Column.Index
                        Case 0
                            sortedNodes = sortModel.Nodes.OrderByDescending(Function(x) DirectCast(x, DesNode).Name, New NaturalStringComparer)
                        Case 1
                            sortedNodes = sortModel.Nodes.OrderByDescending(Function(x) DirectCast(x, DesNode).Type, New NaturalStringComparer)
                    End Select
            End Select

            For Each sortedNode As DesNode In sortedNodes
                sortModel.Nodes.Remove(sortedNode)
                sortModel.Nodes.Add(sortedNode)
            Next

            Select Case e.Column.SortOrder
                Case SortOrder.None, SortOrder.Ascending
                    e.Column.SortOrder = SortOrder.Descending
                Case SortOrder.Descending
                    e.Column.SortOrder = SortOrder.Ascending
            End Select

            tree.Update()
        Catch ex As Exception

        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Writes the edit boxes back to the selected condition while one is set. Standard conditions
    ''' take name, description and day range; cooling and heating day conditions take only the
    ''' description; imported ones take nothing.
    ''' </summary>
    Private Sub txtName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtName.TextChanged, txtDesc.TextChanged, txtStart.TextChanged, txtEnd.TextChanged
        If selectedSource IsNot Nothing Then
            Select Case selectedSource.TypeEnum
                Case DesignConditionType.Standard
                    selectedSource.Name = txtName.Text
                    selectedSource.Description = txtDesc.Text
                    Try
                        Dim val As Integer = -1
                        ' TryParse leaves val at 0 on failure, and only days 1 to 365 are stored,
                        ' so an empty or out-of-range box keeps the previous hour. Day 32 gives
                        ' StartHour 31*24+1 = 745, which SelectSource shows as Floor(745/24 + 1) =
                        ' 32.
                        Integer.TryParse(txtStart.Text, val)
                        If val > 0 AndAlso val < 366 Then
                            ' Hour is one greater than last hour of previous day
                            selectedSource.StartHour = (val - 1) * 24 + 1
                        End If
                    Catch ex As Exception

                    End Try
                    Try
                        Dim val As Integer = -1
                        ' Day 32 gives EndHour 32*24 = 768, the last hour of that day, shown back
                        ' as 768/24 = 32.
                        Integer.TryParse(txtEnd.Text, val)
                        If val > 0 AndAlso val < 366 Then
                            ' Hour is last hour of day
                            selectedSource.EndHour = val * 24
                        End If
                    Catch ex As Exception

                    End Try

                Case DesignConditionType.CoolingDay, DesignConditionType.HeatingDay
                    selectedSource.Description = txtDesc.Text

            End Select

            ' Updates the condition's node text to the new name without a rebuild, stopping at the
            ' first node whose condition is the selected one.
            For Each node As TreeNodeAdv In tvwCircuits.AllNodes
                Dim cnode As DesNode = CType(node.Tag, DesNode)
                If Not cnode.IsCircuit Then
                    cnode = CType(cnode.Parent, DesNode)
                End If
                If cnode.Tag Is selectedSource Then
                    cnode.Text = selectedSource.Name
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Changing the filter rebuilds both trees with the new index.
    ''' </summary>
    Private Sub combFilter_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles combFilter.SelectedIndexChanged
        InitTrees()
    End Sub

    ''' <summary>
    ''' Sets the UI culture before InitializeComponent and the label setup so both run under the
    ''' chosen language.
    ''' </summary>
    Public Sub New()

        System.Threading.Thread.CurrentThread.CurrentUICulture = System.Globalization.CultureInfo.GetCultureInfo(OurLanguage())

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        grpSelected.Text = RM.GetString("LBL_SelectedCondition")
        lblName.Text = RM.GetString("LBL_Name")
        lblDesc.Text = RM.GetString("LBL_Description")
        lblStart.Text = RM.GetString("LBL_StartDay")
        lblEnd.Text = RM.GetString("LBL_EndDay")

        grpComponents.Text = RM.GetString("LBL_UnassignedComponents")
        tvwComponents.Text = RM.GetString("LBL_UnassignedComponents")
        tcComps.Header = RM.GetString("LBL_Components")
        btnExpandComps.Text = RM.GetString("LBL_Expand")
        btnCollapseComps.Text = RM.GetString("LBL_Collapse")
        btnRefreshComps.Text = RM.GetString("LBL_Refresh")

        grpCircuits.Text = RM.GetString("LBL_DesignConditions")
        btnNewCirc.ToolTipText = RM.GetString("LBL_AddADesignCondition")
        btnRemCirc.ToolTipText = RM.GetString("LBL_RemoveDesignCondition")

        btnCircExpand.ToolTipText = RM.GetString("LBL_Expand")
        btnCircCollapse.ToolTipText = RM.GetString("LBL_Collapse")
        btnCircRefresh.ToolTipText = RM.GetString("LBL_Refresh")

        tvwCircuits.Text = RM.GetString("LBL_Systems")
        tcCircName.Header = RM.GetString("LBL_ConditionName")
        tcCircType.Header = RM.GetString("LBL_Type")

        ' The order of these items fixes the filter indices that InitTrees tests.
        combFilter.Items.AddRange(New Object() {RM.GetString("LBL_NoFilter"), RM.GetString("LBL_HeatingOnly"), RM.GetString("LBL_CoolingOnly"), RM.GetString("LBL_ElectricalOnly"), RM.GetString("LBL_RenewableOnly")})
    End Sub

End Class
