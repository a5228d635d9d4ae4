' Drives a panel that lists the project's HVAC systems and their zones in a tree, shows the
' members of the selected systems or zones in a property grid, and draws a diagram for the
' selected system type. PopulateTree builds SystemNode rows from TheProject.Systems. Each tree
' row's Tag holds its SystemNode, and that node's own Tag holds either the HVACSystem or, for a
' zone row, the zone's GUID, so handlers reach the data through two Tag hops. Selection changes
' feed SelectSystem, SelectSystems or SelectGroups, and UpdateSystemImage then redraws the diagram
' from the first selected row's system type. The right-click menu runs AssignSystem, which
' replaces each selected system with a new object of the chosen type and carries over its zones
' and stored properties, while ValidatePage checks value ranges system by system and stops at the
' first failure with a message.
Imports EDSL.Controls.Tree


Imports EDSL.Controls.Tree.TreeModel
Imports EDSL.Controls.Tree.NodeControls

Imports System.Collections.ObjectModel
Imports System.IO
Imports System.Resources

''' <summary>
''' Keeps the tree, the property grid and the system diagram in step: the tree selection decides
''' what the grid edits, and the grid selection decides which diagram component is highlighted.
''' </summary>
Public Class pnlStageSystems

#Region "Private Variables"
    ''' <summary>
    ''' Tree row model shared by system rows and zone rows; IsSystem tells them apart, and the
    ''' inherited Tag holds the HVACSystem for a system row or the zone GUID string for a zone row.
    ''' </summary>
    Private Class SystemNode : Inherits Node

        ''' <summary>
        ''' Type string shown for system rows; zone rows also receive their system's type string in
        ''' the constructor, but the Type getter hides it from them.
        ''' </summary>
        Private TypeField As String
        Private IsSystemField As Boolean

        Public Sub New()

        End Sub

        ''' <summary>
        ''' The fields and Tag are set before Name because the Name setter reads IsSystem and, for a
        ''' system row, writes the new name through to Tag.Name; assigning Name first would find
        ''' IsSystem still False and skip that write-through.
        ''' </summary>
        Public Sub New(ByVal txt As String, ByVal type As String, ByVal isSys As Boolean, ByVal tagObj As Object, ByVal img As Image)
            TypeField = type
            IsSystemField = isSys
            Tag = tagObj
            Image = img
            Name = txt
        End Sub

        ''' <summary>
        ''' Backed by the node's Text; for a system row the setter also renames the underlying
        ''' HVACSystem through a late-bound Tag.Name call, so the row caption and the system's name
        ''' stay the same value.
        ''' </summary>
        Public Property Name() As Object
            Get
                Return MyBase.Text
            End Get
            Set(ByVal value As Object)
                MyBase.Text = value
                If IsSystem Then
                    MyBase.Tag.Name = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Zone rows return Nothing and ignore assignments, so only system rows carry a type;
        ''' AssignSystem relies on this when it refreshes a system row after a type change.
        ''' </summary>
        Public Property Type() As String
            Get
                If IsSystem Then
                    Return TypeField
                Else
                    Return Nothing
                End If
            End Get
            Set(ByVal value As String)
                If IsSystem Then
                    TypeField = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Set by the constructor in all shown code; changing it later would also change whether
        ''' Name writes through to Tag and whether Type is visible.
        ''' </summary>
        Public Property IsSystem() As Boolean
            Get
                Return IsSystemField
            End Get
            Set(ByVal value As Boolean)
                IsSystemField = value
            End Set
        End Property


    End Class
    ''' <summary>
    ''' A single model is reused for every rebuild: PopulateTree clears and refills it, then assigns
    ''' it to the tree view again.
    ''' </summary>
    Private WithEvents sysModel As New TreeModel
    ''' <summary>
    ''' Looks up the localised labels and messages; GetString without a culture argument uses the UI
    ''' culture set in the constructor.
    ''' </summary>
    Dim rm As ResourceManager = My.Resources.ResourceManager
#End Region

#Region "Public Functions"
    ''' <summary>
    ''' Rebuilds the tree only once the panel has a parent, then hides the menu entries the current
    ''' launch client must not offer, registers the grid as the active grid and always returns True.
    ''' </summary>
    Public Overrides Function Initialise() As Boolean
        If Me.Parent IsNot Nothing Then
            PopulateTree()
        End If
        Select Case LaunchClient
            Case LaunchClientType.UKBRStudio
                ' The UK studio client hides the baseline submenu, the PFP VAV item and the
                ' grouped-ventilation types, so those types cannot be assigned there.
                BaselineSystemsToolStripMenuItem.Visible = False
                PFPVAVToolStripMenuItem.Visible = False
                VRFWithGroupedMechanicalVentilationToolStripMenuItem.Visible = False
                ChilledBeamWithGroupedMechVentToolStripMenuItem.Visible = False
                FancoilWithGroupedMechVentToolStripMenuItem.Visible = False
            Case Else
                ' Every other client hides the active chilled beam item instead.
                ToolStripMenuItem3.Visible = False

        End Select
        ActiveGrid = pgComponents
        Return True
    End Function
    ''' <summary>
    ''' Rebuilds the rows from TheProject.Systems and skips unassigned systems entirely, so their
    ''' zones get no rows either. Each system row gets one child row per zone in sys.Zones, and a
    ''' zone row keeps only the zone GUID, which SelectionChanged later resolves through
    ''' FindMemberByGUID.
    ''' </summary>
    Public Sub PopulateTree()
        ' Clearing first stops repeated calls, such as those from ValidatePage through Initialise,
        ' from adding duplicate rows.
        sysModel.Nodes.Clear()
        For Each sys As HVACSystem In TheProject.Systems
            If sys.Type <> SystemType.sysUnassigned Then
                ' Passing the system itself as the tag lets the row's Name setter rename this
                ' HVACSystem.
                Dim sysNode As New SystemNode(sys.Name, sys.TypeStr, True, sys, imgs.Images.Item("system"))
                sysModel.Nodes.Add(sysNode)
                For Each zone As Zone In sys.Zones
                    ' Zone rows get the parent's type string, but their Type getter still returns
                    ' Nothing because isSys is False.
                    Dim zoneNode As New SystemNode(zone.Name, sys.TypeStr, False, zone.GUID, imgs.Images.Item("group"))
                    sysNode.Nodes.Add(zoneNode)
                Next zone
            End If
        Next sys

        ' Assigning the model to the view after filling it lets the view take up the rebuilt rows.
        tvwSystems.Model = sysModel

        ' Selects the first row when there is at least one system with an assigned type.
        If tvwSystems.Root.Children.Count > 0 Then
            tvwSystems.SelectedNode = tvwSystems.Root.Children(0)
        End If
    End Sub
#End Region

#Region "Event Handlers"
    ''' <summary>
    ''' Works out what the property grid should edit from the current multi-selection. The first
    ''' selected row decides the mode: a system row shows either that system or, when several rows
    ''' are selected and all are system rows, the members of all of them; a zone row shows the
    ''' member that matches each selected row's GUID.
    ''' </summary>
    Private Sub tvwSystems_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvwSystems.SelectionChanged
        If Not (Me.tvwSystems.SelectedNode Is Nothing) Then
            If Not (Me.tvwSystems.SelectedNode.Tag Is Nothing) Then
                ' SelectedNodes holds view rows; the SystemNode behind each row is reached through
                ' its Tag, and the data behind that through the SystemNode's Tag.
                Dim nodes As ReadOnlyCollection(Of EDSL.Controls.Tree.TreeNodeAdv) = Me.tvwSystems.SelectedNodes
                ' The first selected row decides the mode for the whole selection; if its
                ' SystemNode has no Tag, nothing is refreshed.
                Dim sysNode As SystemNode = CType(nodes(0).Tag, SystemNode)
                If sysNode.Tag IsNot Nothing Then
                    Dim list As New Collection(Of HVACSystemMember)
                    ' singleSystem ends True only when more than one row is selected and every row
                    ' is a system row. For example, three system rows give True and SelectSystems
                    ' receives three systems; one system row gives False; a system row plus a zone
                    ' row gives False as soon as the loop reaches the zone row.
                    Dim singleSystem As Boolean = True
                    Dim allSystems As New Collection(Of HVACSystem)
                    If nodes.Count > 1 Then
                        For Each n As TreeNodeAdv In nodes
                            Dim s As SystemNode = CType(n.Tag, SystemNode)
                            If Not (s.IsSystem) Then
                                singleSystem = False
                                Exit For
                            End If
                            ' allSystems may be left partly filled when the loop exits on a zone
                            ' row; it is read only when singleSystem stays True.
                            allSystems.Add(CType(s.Tag, HVACSystem))
                        Next n
                    Else
                        singleSystem = False
                    End If
                    If sysNode.IsSystem Then
                        If singleSystem Then
                            SelectSystems(allSystems)
                        Else
                            ' Reached for a single system row and for mixed selections led by a
                            ' system row; in both cases only the first row's system is shown.
                            Dim sys As HVACSystem = CType(sysNode.Tag, HVACSystem)
                            SelectSystem(sys)
                        End If
                    Else
                        Dim g As String = CType(sysNode.Tag, String)
                        ' Every selected row's GUID is looked up in the system that owns the first
                        ' selected zone row, and each result of FindMemberByGUID is added as it
                        ' is.
                        Dim sys As HVACSystem = CType(sysNode.Parent.Tag, HVACSystem)
                        For Each t As TreeNodeAdv In nodes
                            ' t.Tag.Tag is the zone GUID string that PopulateTree stored.
                            list.Add(sys.FindMemberByGUID(t.Tag.Tag))
                        Next t
                        SelectGroups(list)
                    End If
                    ' Redraws the diagram for the first row's system type, then expands the grid
                    ' so the nested properties of the new objects are visible.
                    UpdateSystemImage()
                    pgComponents.ExpandAllGridItems()
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Handles every system-type menu entry. For each selected row it builds a fresh object of the
    ''' chosen type and, when its type string differs from the current system's, moves the current
    ''' system's name, description, multiplicity, zones and transferable properties onto it and
    ''' swaps it into TheProject.Systems. A row whose type already matches is left untouched, so its
    ''' settings are kept.
    ''' </summary>
    Private Sub AssignSystem(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem1.Click, ToolStripMenuItem2.Click, ToolStripMenuItem3.Click, ToolStripMenuItem4.Click, ToolStripMenuItem5.Click, ToolStripMenuItem6.Click _
        , ToolStripMenuItem7.Click, ToolStripMenuItem8.Click, ToolStripMenuItem9.Click, ToolStripMenuItem10.Click, ToolStripMenuItem11.Click, ToolStripMenuItem12.Click, ToolStripMenuItem13.Click, ToolStripMenuItem14.Click, ToolStripMenuItem15.Click, ToolStripMenuItem16.Click _
        , ToolStripMenuItem18.Click, ToolStripMenuItem19.Click, ToolStripMenuItem20.Click, ToolStripMenuItem21.Click, FancoilHeatingOnlyToolStripMenuItem.Click, PFPVAVToolStripMenuItem.Click, PackagedVAVWithReheatToolStripMenuItem.Click, PackagedVAVWithPFPBoxesToolStripMenuItem.Click _
        , VAVWithReheatToolStripMenuItem.Click, VAVWithToolStripMenuItem.Click, VRFWithGroupedMechanicalVentilationToolStripMenuItem.Click, ChilledBeamWithGroupedMechVentToolStripMenuItem.Click, NPOSys9MenuItem.Click, NPOSys10MenuItem.Click, FancoilWithGroupedMechVentToolStripMenuItem.Click
        Dim node As TreeNodeAdv
        Dim newSys As HVACSystem
        ' A new instance is created on each pass, so no two rows end up sharing one system object.
        For Each node In tvwSystems.SelectedNodes
            'Check system is different, do nothing if same
            newSys = Nothing
            ' Select Case True runs the first branch whose expression is True; Equals on the
            ' sender compares menu item references, so the branch chosen is the one for the item
            ' that was clicked.
            Select Case True
                Case sender.Equals(ToolStripMenuItem1)
                    newSys = New sysCAVTerminal
                Case sender.Equals(ToolStripMenuItem2)
                    newSys = New sysCAVRooftop
                Case sender.Equals(ToolStripMenuItem3)
                    newSys = New sysChilledCeilingChilledBeam
                Case sender.Equals(ToolStripMenuItem4)
                    newSys = New sysDisplacementVent
                Case sender.Equals(ToolStripMenuItem5)
                    newSys = New sysFancoil
                Case sender.Equals(ToolStripMenuItem6)
                    newSys = New sysFATVAV
                Case sender.Equals(ToolStripMenuItem7)
                    newSys = New sysMechVent
                Case sender.Equals(ToolStripMenuItem8)
                    newSys = New sysExtractOnly
                Case sender.Equals(ToolStripMenuItem9)
                    newSys = New sysMechVentRecirc
                Case sender.Equals(ToolStripMenuItem10)
                    newSys = New sysMixedMode
                Case sender.Equals(ToolStripMenuItem11)
                    newSys = New sysNatVent
                Case sender.Equals(ToolStripMenuItem12)
                    newSys = New sysVAV
                Case sender.Equals(ToolStripMenuItem13)
                    newSys = New sysVRF
                Case sender.Equals(ToolStripMenuItem14)
                    newSys = New sysOccupiedUnheated
                Case sender.Equals(ToolStripMenuItem15)
                    newSys = New sysCAVReheat
                Case sender.Equals(ToolStripMenuItem16)
                    newSys = New sysVRFMechVent
                Case sender.Equals(FancoilHeatingOnlyToolStripMenuItem)
                    newSys = New sysFancoilHeatingOnly
                Case sender.Equals(PFPVAVToolStripMenuItem)
                    newSys = New sysPFPVAV
                Case sender.Equals(ToolStripMenuItem18)
                    ' These types take the project in their constructor, unlike the ones above.
                    newSys = New npoPTAC(TheProject)
                Case sender.Equals(ToolStripMenuItem19)
                    newSys = New npoPTHP(TheProject)
                Case sender.Equals(ToolStripMenuItem20)
                    newSys = New npoPSZAC(TheProject)
                Case sender.Equals(ToolStripMenuItem21)
                    newSys = New npoPSZHP(TheProject)
                Case sender.Equals(PackagedVAVWithReheatToolStripMenuItem)
                    newSys = New npoPackVAVReheat(TheProject)
                Case sender.Equals(PackagedVAVWithPFPBoxesToolStripMenuItem)
                    newSys = New npoPackVAVPFP(TheProject)
                Case sender.Equals(VAVWithReheatToolStripMenuItem)
                    newSys = New npoVAVReheat(TheProject)
                Case sender.Equals(VAVWithToolStripMenuItem)
                    newSys = New npoVAVPFP(TheProject)
                Case sender.Equals(VRFWithGroupedMechanicalVentilationToolStripMenuItem)
                    newSys = New sysVRFGrpMechVent()
                Case sender.Equals(ChilledBeamWithGroupedMechVentToolStripMenuItem)
                    newSys = New sysChilledBeamGrp()
                Case sender.Equals(NPOSys9MenuItem)
                    newSys = New npoSystem9(TheProject)
                Case sender.Equals(NPOSys10MenuItem)
                    newSys = New npoSystem10(TheProject)
                Case sender.Equals(FancoilWithGroupedMechVentToolStripMenuItem)
                    newSys = New sysFancoilGrp()
            End Select
            ' The second Tag hop gives the HVACSystem that PopulateTree stored on a system row.
            Dim currentSys As HVACSystem = node.tag.tag
            ' Comparing type strings means that choosing the type a system already has leaves the
            ' system as it is.
            If currentSys.TypeStr <> newSys.TypeStr Then
                ' The old system fills its transfer store before ClearSystem runs for the new
                ' type, so the carried values are captured first; the new system receives the
                ' zones before the store is applied to it.
                currentSys.UpdatePropertyTransferStore()
                currentSys.ClearSystem(newSys.Type)
                newSys.Name = currentSys.Name
                newSys.Description = currentSys.Description
                newSys.Multiplicity = currentSys.Multiplicity
                newSys.Zones = currentSys.Zones
                newSys.PropertyTransferStore = currentSys.PropertyTransferStore
                newSys.ApplyPropertyTransferStore()
                ' For the UK studio client, only the first member of the new system is set up with
                ' InitBRUKL here.
                If LaunchClient = LaunchClientType.UKBRStudio Then
                    newSys.Members.First.InitBRUKL()
                End If
                ' The old object leaves the project and the new one joins it, so the project does
                ' not hold both at once.
                TheProject.Systems.Remove(currentSys)
                TheProject.Systems.Add(newSys)
                ' The existing row is updated in place instead of rebuilding the tree, which keeps
                ' the current selection. Setting Type takes effect because this is a system row,
                ' and the new Tag makes later Name edits rename the new system.
                Dim newSysNode As SystemNode = CType(node.Tag, SystemNode)
                newSysNode.Type = newSys.TypeStr
                newSysNode.Tag = newSys
            End If
        Next node
        ' Once all rows are converted, the grid is pointed at the focused row's system, which is
        ' the new object if that row was converted.
        tvwSystems.Refresh()
        Dim s1 As HVACSystem = tvwSystems.SelectedNode.Tag.Tag
        SelectSystem(s1)
        UpdateSystemImage()
        pgComponents.ExpandAllGridItems()


    End Sub

    ''' <summary>
    ''' Opens the type menu at the cursor on a right-click, but only when the selected row is a
    ''' system row. The row is read from SelectedNode, not from the event's node, and zone rows
    ''' never open the menu.
    ''' </summary>
    Private Sub tvwSystems_NodeMouseClick(ByVal sender As Object, ByVal e As TreeNodeAdvMouseEventArgs) Handles tvwSystems.NodeMouseClick
        If e.Button = Windows.Forms.MouseButtons.Right Then
            If Not Me.tvwSystems.SelectedNode Is Nothing Then
                'Check we are right clicking below available members
                Dim sp As SystemNode = CType(Me.tvwSystems.SelectedNode.Tag, SystemNode)
                If sp.IsSystem Then
                    mnuSystems.Show(Cursor.Position.X, Cursor.Position.Y)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Expands every collapsed ancestor of a grid item, outermost first: the recursion climbs until
    ''' it meets an expanded parent, and each level sets its parent's Expanded only after the levels
    ''' above it are open. Each call reads gridItem.Parent, so the chain must reach an expanded
    ''' ancestor before it runs out.
    ''' </summary>
    Private Sub ExpandParents(ByVal gridItem As GridItem)
        If gridItem.Parent.Expanded Then
            'All expaned we can exit the sub
        Else
            'Not expanded so see whether parents who expand
            ExpandParents(gridItem.Parent)
            'Set parent explanded = true
            gridItem.Parent.Expanded = True
        End If
    End Sub

    ''' <summary>
    ''' Checks every system's numeric settings in project order and returns False on the first value
    ''' out of range, after showing a message that names the zone or system. Initialise runs first,
    ''' so the tree is rebuilt from the current project. At most one range message is shown, because
    ''' each failure leaves the systems loop either directly or through the If Not pass line after a
    ''' member loop.
    ''' </summary>
    Public Overrides Function ValidatePage() As Boolean
        Dim pass As Boolean = True
        Initialise()
        For Each s As HVACSystem In TheProject.Systems
            ' Types with no Case below fall through without any range check.
            Select Case s.Type
                ' For member-based types each member is checked on its own: sensible efficiency
                ' must lie between 0 and 1, the setpoint and both fan SFPs must be at least 0, and
                ' multiplicity must be at least 1. For example, a member with efficiency 1.2 shows
                ' the no-greater-than-1 message with its zone name and ends validation.
                Case SystemType.sysChilledCeilingChilledBeam
                    Dim s2 As sysChilledCeilingChilledBeam = CType(s, sysChilledCeilingChilledBeam)
                    For Each s3 As sysChilledCeilingChilledBeamMember In s2.Members
                        If s3.Exchanger.SensibleEfficiency < 0 Then
                            MsgBox(String.Format(rm.GetString("FMT_ExchangerSensEffForNameMustBeNoLessThan0"), s3.Zone.Name))
                            pass = False
                            Exit For
                        End If
                        If s3.Exchanger.SensibleEfficiency > 1.0 Then
                            MsgBox(String.Format(rm.GetString("FMT_ExchangerSensEffForNameMustBeNoGreaterThan1"), s3.Zone.Name))
                            pass = False
                            Exit For
                        End If
                        If s3.Exchanger.Setpoint < 0.0 Then
                            MsgBox(String.Format(rm.GetString("FMT_ExchangerSetpointForNameMustBeNoLessThan0"), s3.Zone.Name))
                            pass = False
                            Exit For
                        End If
                        If s3.ExtractFan.SFP < 0.0 Then
                            MsgBox(String.Format(rm.GetString("FMT_ExtractFanSFPForNameMustBeNoLessThan0"), s3.Zone.Name))
                            pass = False
                            Exit For
                        End If
                        If s3.FreshAirFan.SFP < 0.0 Then
                            MsgBox(String.Format(rm.GetString("FMT_FreshAirFanSFPForNameMustBeNoLessThan0"), s3.Zone.Name))
                            pass = False
                            Exit For
                        End If
                        ' The multiplicity messages name the system rather than the zone, unlike
                        ' the other member checks.
                        If s3.Multiplicity < 1 Then
                            MsgBox(String.Format(rm.GetString("FMT_MultiplicityForNameMustBeAWholeNumberNoLessThan1"), s2.Name))
                            pass = False
                            Exit For
                        End If
                    Next s3
                    ' Exit For inside the member loop leaves only that loop; this line carries the
                    ' failure out to the systems loop.
                    If Not pass Then Exit For
                ' Adds positive heating and cooling coil temperature differences to the member
                ' checks; a DeltaT of exactly 0 fails because the test is <= 0.
                Case SystemType.sysCAVRooftop
                    Dim s2 As sysCAVRooftop = CType(s, sysCAVRooftop)
                    For Each s3 As sysCAVRooftopMember In s2.Members
                        If s3.Exchanger.SensibleEfficiency < 0 Then
                            MsgBox(String.Format(rm.GetString("FMT_ExchangerSensEffForNameMustBeNoLessThan0"), s3.Zone.Name))
                            pass = False
                            Exit For
                        End If
                        If s3.Exchanger.SensibleEfficiency > 1.0 Then
                            MsgBox(String.Format(rm.GetString("FMT_ExchangerSensEffForNameMustBeNoGreaterThan1"), s3.Zone.Name))
                            pass = False
                            Exit For
                        End If
                        If s3.Exchanger.Setpoint < 0.0 Then
                            MsgBox(String.Format(rm.GetString("FMT_ExchangerSetpointForNameMustBeNoLessThan0"), s3.Zone.Name))
                            pass = False
                            Exit For
                        End If
                        If s3.ExtractFan.SFP < 0.0 Then
                            MsgBox(String.Format(rm.GetString("FMT_ExtractFanSFPForNameMustBeNoLessThan0"), s3.Zone.Name))
                            pass = False
                            Exit For
                        End If
                        If s3.FreshAirFan.SFP < 0.0 Then
                            MsgBox(String.Format(rm.GetString("FMT_FreshAirFanSFPForNameMustBeNoLessThan0"), s3.Zone.Name))
                            pass = False
                            Exit For
                        End If
                        If s3.HeatingCoil.DeltaT <= 0.0 Then
                            MsgBox(String.Format(rm.GetString("FMT_HeatingCoilDeltaTForNameMustBeGreaterThan0"), s3.Zone.Name))
                            pass = False
                            Exit For
                        End If
                        If s3.CoolingCoil.DeltaT <= 0.0 Then
                            MsgBox(String.Format(rm.GetString("FMT_CoolingCoilDeltaTForNameMustBeGreaterThan0"), s3.Zone.Name))
                            pass = False
                            Exit For
                        End If
                        If s3.Multiplicity < 1 Then
                            MsgBox(String.Format(rm.GetString("FMT_MultiplicityForNameMustBeAWholeNumberNoLessThan1"), s2.Name))
                            pass = False
                            Exit For
                        End If
                    Next s3
                    If Not pass Then Exit For

                ' System-level types hold the exchanger, fans and coils on the system itself, so
                ' the checks read s2 and the messages use the system name.
                Case SystemType.sysCAVReheat
                    Dim s2 As sysCAVReheat = CType(s, sysCAVReheat)

                    If s2.Exchanger.SensibleEfficiency < 0 Then
                        MsgBox(String.Format(rm.GetString("FMT_ExchangerSensEffForNameMustBeNoLessThan0"), s2.Name))
                        pass = False
                        ' Here Exit For sits directly in the systems loop, so the remaining
                        ' systems are not checked.
                        Exit For
                    End If
                    If s2.Exchanger.SensibleEfficiency > 1.0 Then
                        MsgBox(String.Format(rm.GetString("FMT_ExchangerSensEffForNameMustBeNoGreaterThan1"), s2.Name))
                        pass = False
                        Exit For
                    End If
                    If s2.Exchanger.Setpoint < 0.0 Then
                        MsgBox(String.Format(rm.GetString("FMT_ExchangerSetpointForNameMustBeNoLessThan0"), s2.Name))
                        pass = False
                        Exit For
                    End If
                    If s2.ExtractFan.SFP < 0.0 Then
                        MsgBox(String.Format(rm.GetString("FMT_ExtractFanSFPForNameMustBeNoLessThan0"), s2.Name))
                        pass = False
                        Exit For
                    End If
                    If s2.FreshAirFan.SFP < 0.0 Then
                        MsgBox(String.Format(rm.GetString("FMT_FreshAirFanSFPForNameMustBeNoLessThan0"), s2.Name))
                        pass = False
                        Exit For
                    End If
                    If s2.HeatingCoil.DeltaT <= 0.0 Then
                        MsgBox(String.Format(rm.GetString("FMT_HeatingCoilDeltaTForNameMustBeGreaterThan0"), s2.Name))
                        pass = False
                        Exit For
                    End If
                    If s2.CoolingCoil.DeltaT <= 0.0 Then
                        MsgBox(String.Format(rm.GetString("FMT_CoolingCoilDeltaTForNameMustBeGreaterThan0"), s2.Name))
                        pass = False
                        Exit For
                    End If
                    If s2.Multiplicity < 1 Then
                        MsgBox(String.Format(rm.GetString("FMT_MultiplicityForNameMustBeAWholeNumberNoLessThan1"), s2.Name))
                        pass = False
                        Exit For
                    End If

                ' Combines the system-level checks with per-member terminal fan checks, and each
                ' member's terminal fan flow rate must be strictly positive.
                Case SystemType.sysCAVTerminal
                    Dim s2 As sysCAVTerminal = CType(s, sysCAVTerminal)
                    If s2.Exchanger.SensibleEfficiency < 0 Then
                        MsgBox(String.Format(rm.GetString("FMT_ExchangerSensEffForNameMustBeNoLessThan0"), s2.Name))
                        pass = False
                        Exit For
                    End If
                    If s2.Exchanger.SensibleEfficiency > 1.0 Then
                        MsgBox(String.Format(rm.GetString("FMT_ExchangerSensEffForNameMustBeNoGreaterThan1"), s2.Name))
                        pass = False
                        Exit For
                    End If
                    If s2.Exchanger.Setpoint < 0.0 Then
                        MsgBox(String.Format(rm.GetString("FMT_ExchangerSetpointForNameMustBeNoLessThan0"), s2.Name))
                        pass = False
                        Exit For
                    End If
                    If s2.ExtractFan.SFP < 0.0 Then
                        MsgBox(String.Format(rm.GetString("FMT_ExtractFanSFPForNameMustBeNoLessThan0"), s2.Name))
                        pass = False
                        Exit For
                    End If
                    If s2.FreshAirFan.SFP < 0.0 Then
                        MsgBox(String.Format(rm.GetString("FMT_FreshAirFanSFPForNameMustBeNoLessThan0"), s2.Name))
                        pass = False
                        Exit For
                    End If
                    If s2.HeatingCoil.DeltaT <= 0.0 Then
                        MsgBox(String.Format(rm.GetString("FMT_HeatingCoilDeltaTForNameMustBeGreaterThan0"), s2.Name))
                        pass = False
                        Exit For
                    End If
                    If s2.CoolingCoil.DeltaT <= 0.0 Then
                        MsgBox(String.Format(rm.GetString("FMT_CoolingCoilDeltaTForNameMustBeGreaterThan0"), s2.Name))
                        pass = False
                        Exit For
                    End If
                    If s2.Multiplicity < 1 Then
                        MsgBox(String.Format(rm.GetString("FMT_MultiplicityForNameMustBeAWholeNumberNoLessThan1"), s2.Name))
                        pass = False
                        Exit For
                    End If

                    ' This member loop runs only when every system-level check above passed,
                    ' because each failure there has already left the systems loop.
                    For Each s3 As sysCAVTerminalMember In s2.Members
                        If s3.TerminalFan.SFP < 0.0 Then
                            MsgBox(String.Format(rm.GetString("FMT_TerminalFanSFPForNameMustBeNoLessThan0"), s3.Zone.Name))
                            pass = False
                            Exit For
                        End If
                        If s3.TerminalFan.FlowRate <= 0.0 Then
                            MsgBox(String.Format(rm.GetString("FMT_TerminalFanFlowRateForNameMustBeGreaterThan0"), s3.Zone.Name))
                            pass = False
                            Exit For
                        End If
                    Next s3
                    If Not pass Then Exit For
                Case SystemType.sysDisplacementVent
                    Dim s2 As sysDisplacementVent = CType(s, sysDisplacementVent)
                    For Each s3 As sysDisplacementVentMember In s2.Members
                        If s3.Exchanger.SensibleEfficiency < 0 Then
                            MsgBox(String.Format(rm.GetString("FMT_ExchangerSensEffForNameMustBeNoLessThan0"), s3.Zone.Name))
                            pass = False
                            Exit For
                        End If
                        If s3.Exchanger.SensibleEfficiency > 1.0 Then
                            MsgBox(String.Format(rm.GetString("FMT_ExchangerSensEffForNameMustBeNoGreaterThan1"), s3.Zone.Name))
                            pass = False
                            Exit For
                        End If
                        If s3.Exchanger.Setpoint < 0.0 Then
                            MsgBox(String.Format(rm.GetString("FMT_ExchangerSetpointForNameMustBeNoLessThan0"), s3.Zone.Name))
                            pass = False
                            Exit For
                        End If
                        If s3.ExtractFan.SFP < 0.0 Then
                            MsgBox(String.Format(rm.GetString("FMT_ExtractFanSFPForNameMustBeNoLessThan0"), s3.Zone.Name))
                            pass = False
                            Exit For
                        End If
                        If s3.FreshAirFan.SFP < 0.0 Then
                            MsgBox(String.Format(rm.GetString("FMT_FreshAirFanSFPForNameMustBeNoLessThan0"), s3.Zone.Name))
                            pass = False
                            Exit For
                        End If
                        If s3.Multiplicity < 1 Then
                            MsgBox(String.Format(rm.GetString("FMT_MultiplicityForNameMustBeAWholeNumberNoLessThan1"), s2.Name))
                            pass = False
                            Exit For
                        End If
                    Next s3
                    If Not pass Then Exit For
                ' Fancoil members must also have a non-negative terminal fan SFP.
                Case SystemType.sysFancoil
                    Dim s2 As sysFancoil = CType(s, sysFancoil)
                    For Each s3 As sysFancoilMember In s2.Members
                        If s3.Exchanger.SensibleEfficiency < 0 Then
                            MsgBox(String.Format(rm.GetString("FMT_ExchangerSensEffForNameMustBeNoLessThan0"), s3.Zone.Name))
                            pass = False
                            Exit For
                        End If
                        If s3.Exchanger.SensibleEfficiency > 1.0 Then
                            MsgBox(String.Format(rm.GetString("FMT_ExchangerSensEffForNameMustBeNoGreaterThan1"), s3.Zone.Name))
                            pass = False
                            Exit For
                        End If
                        If s3.Exchanger.Setpoint < 0.0 Then
                            MsgBox(String.Format(rm.GetString("FMT_ExchangerSetpointForNameMustBeNoLessThan0"), s3.Zone.Name))
                            pass = False
                            Exit For
                        End If
                        If s3.ExtractFan.SFP < 0.0 Then
                            MsgBox(String.Format(rm.GetString("FMT_ExtractFanSFPForNameMustBeNoLessThan0"), s3.Zone.Name))
                            pass = False
                            Exit For
                        End If
                        If s3.FreshAirFan.SFP < 0.0 Then
                            MsgBox(String.Format(rm.GetString("FMT_FreshAirFanSFPForNameMustBeNoLessThan0"), s3.Zone.Name))
                            pass = False
                            Exit For
                        End If
                        If s3.TerminalFan.SFP < 0.0 Then
                            MsgBox(String.Format(rm.GetString("FMT_TerminalFanSFPForNameMustBeNoLessThan0"), s3.Zone.Name))
                            pass = False
                            Exit For
                        End If
                        If s3.Multiplicity < 1 Then
                            MsgBox(String.Format(rm.GetString("FMT_MultiplicityForNameMustBeAWholeNumberNoLessThan1"), s2.Name))
                            pass = False
                            Exit For
                        End If
                    Next s3
                    If Not pass Then Exit For
                ' Checked in the same order as the CAV terminal case: system-level values first,
                ' then each member's terminal fan.
                Case SystemType.sysFATVAV
                    Dim s2 As sysFATVAV = CType(s, sysFATVAV)
                    If s2.Exchanger.SensibleEfficiency < 0 Then
                        MsgBox(String.Format(rm.GetString("FMT_ExchangerSensEffForNameMustBeNoLessThan0"), s2.Name))
                        pass = False
                        Exit For
                    End If
                    If s2.Exchanger.SensibleEfficiency > 1.0 Then
                        MsgBox(String.Format(rm.GetString("FMT_ExchangerSensEffForNameMustBeNoGreaterThan1"), s2.Name))
                        pass = False
                        Exit For
                    End If
                    If s2.Exchanger.Setpoint < 0.0 Then
                        MsgBox(String.Format(rm.GetString("FMT_ExchangerSetpointForNameMustBeNoLessThan0"), s2.Name))
                        pass = False
                        Exit For
                    End If
                    If s2.ExtractFan.SFP < 0.0 Then
                        MsgBox(String.Format(rm.GetString("FMT_ExtractFanSFPForNameMustBeNoLessThan0"), s2.Name))
                        pass = False
                        Exit For
                    End If
                    If s2.FreshAirFan.SFP < 0.0 Then
                        MsgBox(String.Format(rm.GetString("FMT_FreshAirFanSFPForNameMustBeNoLessThan0"), s2.Name))
                        pass = False
                        Exit For
                    End If
                    If s2.HeatingCoil.DeltaT <= 0.0 Then
                        MsgBox(String.Format(rm.GetString("FMT_HeatingCoilDeltaTForNameMustBeGreaterThan0"), s2.Name))
                        pass = False
                        Exit For
                    End If
                    If s2.CoolingCoil.DeltaT <= 0.0 Then
                        MsgBox(String.Format(rm.GetString("FMT_CoolingCoilDeltaTForNameMustBeGreaterThan0"), s2.Name))
                        pass = False
                        Exit For
                    End If
                    If s2.Multiplicity < 1 Then
                        MsgBox(String.Format(rm.GetString("FMT_MultiplicityForNameMustBeAWholeNumberNoLessThan1"), s2.Name))
                        pass = False
                        Exit For
                    End If
                    For Each s3 As sysFATVAVMember In s2.Members
                        If s3.TerminalFan.SFP < 0.0 Then
                            MsgBox(String.Format(rm.GetString("FMT_TerminalFanSFPForNameMustBeNoLessThan0"), s3.Zone.Name))
                            pass = False
                            Exit For
                        End If
                        If s3.TerminalFan.FlowRate <= 0.0 Then
                            MsgBox(String.Format(rm.GetString("FMT_TerminalFanFlowRateForNameMustBeGreaterThan0"), s3.Zone.Name))
                            pass = False
                            Exit For
                        End If
                    Next s3
                    If Not pass Then Exit For
                Case SystemType.sysFancoilHeatingOnly
                    Dim s2 As sysFancoilHeatingOnly = CType(s, sysFancoilHeatingOnly)
                    For Each s3 As sysFancoilHeatingOnlyMember In s2.Members
                        If s3.Exchanger.SensibleEfficiency < 0 Then
                            MsgBox(String.Format(rm.GetString("FMT_ExchangerSensEffForNameMustBeNoLessThan0"), s3.Zone.Name))
                            pass = False
                            Exit For
                        End If
                        If s3.Exchanger.SensibleEfficiency > 1.0 Then
                            MsgBox(String.Format(rm.GetString("FMT_ExchangerSensEffForNameMustBeNoGreaterThan1"), s3.Zone.Name))
                            pass = False
                            Exit For
                        End If
                        If s3.Exchanger.Setpoint < 0.0 Then
                            MsgBox(String.Format(rm.GetString("FMT_ExchangerSetpointForNameMustBeNoLessThan0"), s3.Zone.Name))
                            pass = False
                            Exit For
                        End If
                        If s3.ExtractFan.SFP < 0.0 Then
                            MsgBox(String.Format(rm.GetString("FMT_ExtractFanSFPForNameMustBeNoLessThan0"), s3.Zone.Name))
                            pass = False
                            Exit For
                        End If
                        If s3.FreshAirFan.SFP < 0.0 Then
                            MsgBox(String.Format(rm.GetString("FMT_FreshAirFanSFPForNameMustBeNoLessThan0"), s3.Zone.Name))
                            pass = False
                            Exit For
                        End If
                        If s3.TerminalFan.SFP < 0.0 Then
                            MsgBox(String.Format(rm.GetString("FMT_TerminalFanSFPForNameMustBeNoLessThan0"), s3.Zone.Name))
                            pass = False
                            Exit For
                        End If
                        If s3.Multiplicity < 1 Then
                            MsgBox(String.Format(rm.GetString("FMT_MultiplicityForNameMustBeAWholeNumberNoLessThan1"), s2.Name))
                            pass = False
                            Exit For
                        End If
                    Next s3
                    If Not pass Then Exit For

                Case SystemType.sysMechVent
                    Dim s2 As sysMechVent = CType(s, sysMechVent)
                    For Each s3 As sysMechVentMember In s2.Members
                        If s3.Exchanger.SensibleEfficiency < 0 Then
                            MsgBox(String.Format(rm.GetString("FMT_ExchangerSensEffForNameMustBeNoLessThan0"), s3.Zone.Name))
                            pass = False
                            Exit For
                        End If
                        If s3.Exchanger.SensibleEfficiency > 1.0 Then
                            MsgBox(String.Format(rm.GetString("FMT_ExchangerSensEffForNameMustBeNoGreaterThan1"), s3.Zone.Name))
                            pass = False
                            Exit For
                        End If
                        If s3.Exchanger.Setpoint < 0.0 Then
                            MsgBox(String.Format(rm.GetString("FMT_ExchangerSetpointForNameMustBeNoLessThan0"), s3.Zone.Name))
                            pass = False
                            Exit For
                        End If
                        If s3.ExtractFan.SFP < 0.0 Then
                            MsgBox(String.Format(rm.GetString("FMT_ExtractFanSFPForNameMustBeNoLessThan0"), s3.Zone.Name))
                            pass = False
                            Exit For
                        End If
                        If s3.FreshAirFan.SFP < 0.0 Then
                            MsgBox(String.Format(rm.GetString("FMT_FreshAirFanSFPForNameMustBeNoLessThan0"), s3.Zone.Name))
                            pass = False
                            Exit For
                        End If
                        If s3.Multiplicity < 1 Then
                            MsgBox(String.Format(rm.GetString("FMT_MultiplicityForNameMustBeAWholeNumberNoLessThan1"), s2.Name))
                            pass = False
                            Exit For
                        End If
                    Next s3
                    If Not pass Then Exit For
                ' Only the extract fan values and multiplicity are checked. A flow rate of exactly
                ' 0 passes because the test is < 0, and every message here names the system.
                Case SystemType.sysExtractOnly
                    Dim s2 As sysExtractOnly = CType(s, sysExtractOnly)
                    For Each s3 As sysExtractOnlyMember In s2.Members
                        If s3.ExtractFan.SFP < 0.0 Then
                            MsgBox(String.Format(rm.GetString("FMT_ExtractFanSFPForNameMustBeNoLessThan0"), s2.Name))
                            pass = False
                            Exit For
                        End If
                        If s3.ExtractFan.FlowRate < 0.0 Then
                            MsgBox(String.Format(rm.GetString("FMT_ExtractFanFlowRateForNameMustBeNoLessThan0"), s2.Name))
                            pass = False
                            Exit For
                        End If
                        If s3.Multiplicity < 1 Then
                            MsgBox(String.Format(rm.GetString("FMT_MultiplicityForNameMustBeAWholeNumberNoLessThan1"), s2.Name))
                            pass = False
                            Exit For
                        End If
                    Next s3
                    If Not pass Then Exit For
                ' Same system-level checks as VAV but without a cooling coil check.
                Case SystemType.sysMechVentRecirc
                    Dim s2 As sysMechVentRecirc = CType(s, sysMechVentRecirc)
                    If s2.Exchanger.SensibleEfficiency < 0 Then
                        MsgBox(String.Format(rm.GetString("FMT_ExchangerSensEffForNameMustBeNoLessThan0"), s2.Name))
                        pass = False
                        Exit For
                    End If
                    If s2.Exchanger.SensibleEfficiency > 1.0 Then
                        MsgBox(String.Format(rm.GetString("FMT_ExchangerSensEffForNameMustBeNoGreaterThan1"), s2.Name))
                        pass = False
                        Exit For
                    End If
                    If s2.Exchanger.Setpoint < 0.0 Then
                        MsgBox(String.Format(rm.GetString("FMT_ExchangerSetpointForNameMustBeNoLessThan0"), s2.Name))
                        pass = False
                        Exit For
                    End If
                    If s2.ExtractFan.SFP < 0.0 Then
                        MsgBox(String.Format(rm.GetString("FMT_ExtractFanSFPForNameMustBeNoLessThan0"), s2.Name))
                        pass = False
                        Exit For
                    End If
                    If s2.FreshAirFan.SFP < 0.0 Then
                        MsgBox(String.Format(rm.GetString("FMT_FreshAirFanSFPForNameMustBeNoLessThan0"), s2.Name))
                        pass = False
                        Exit For
                    End If
                    If s2.HeatingCoil.DeltaT <= 0.0 Then
                        MsgBox(String.Format(rm.GetString("FMT_HeatingCoilDeltaTForNameMustBeGreaterThan0"), s2.Name))
                        pass = False
                        Exit For
                    End If
                    If s2.Multiplicity < 1 Then
                        MsgBox(String.Format(rm.GetString("FMT_MultiplicityForNameMustBeAWholeNumberNoLessThan1"), s2.Name))
                        pass = False
                        Exit For
                    End If
                Case SystemType.sysMixedMode
                    Dim s2 As sysMixedMode = CType(s, sysMixedMode)
                    For Each s3 As sysMixedModeMember In s2.Members
                        If s3.Exchanger.SensibleEfficiency < 0 Then
                            MsgBox(String.Format(rm.GetString("FMT_ExchangerSensEffForNameMustBeNoLessThan0"), s3.Zone.Name))
                            pass = False
                            Exit For
                        End If
                        If s3.Exchanger.SensibleEfficiency > 1.0 Then
                            MsgBox(String.Format(rm.GetString("FMT_ExchangerSensEffForNameMustBeNoGreaterThan1"), s3.Zone.Name))
                            pass = False
                            Exit For
                        End If
                        If s3.Exchanger.Setpoint < 0.0 Then
                            MsgBox(String.Format(rm.GetString("FMT_ExchangerSetpointForNameMustBeNoLessThan0"), s3.Zone.Name))
                            pass = False
                            Exit For
                        End If
                        If s3.ExtractFan.SFP < 0.0 Then
                            MsgBox(String.Format(rm.GetString("FMT_ExtractFanSFPForNameMustBeNoLessThan0"), s3.Zone.Name))
                            pass = False
                            Exit For
                        End If
                        If s3.FreshAirFan.SFP < 0.0 Then
                            MsgBox(String.Format(rm.GetString("FMT_FreshAirFanSFPForNameMustBeNoLessThan0"), s3.Zone.Name))
                            pass = False
                            Exit For
                        End If
                        If s3.TerminalFan.SFP < 0.0 Then
                            MsgBox(String.Format(rm.GetString("FMT_TerminalFanSFPForNameMustBeNoLessThan0"), s3.Zone.Name))
                            pass = False
                            Exit For
                        End If
                        If s3.Multiplicity < 1 Then
                            MsgBox(String.Format(rm.GetString("FMT_MultiplicityForNameMustBeAWholeNumberNoLessThan1"), s2.Name))
                            pass = False
                            Exit For
                        End If
                    Next s3
                    If Not pass Then Exit For
                ' Natural ventilation is checked for multiplicity only, as is the
                ' occupied-unheated case further down.
                Case SystemType.sysNatVent
                    Dim s2 As sysNatVent = CType(s, sysNatVent)
                    For Each s3 As sysNatVentMember In s2.Members
                        If s3.Multiplicity < 1 Then
                            MsgBox(String.Format(rm.GetString("FMT_MultiplicityForNameMustBeAWholeNumberNoLessThan1"), s2.Name))
                            pass = False
                            Exit For
                        End If
                    Next s3
                    If Not pass Then Exit For
                Case SystemType.sysVAV
                    Dim s2 As sysVAV = CType(s, sysVAV)
                    If s2.Exchanger.SensibleEfficiency < 0 Then
                        MsgBox(String.Format(rm.GetString("FMT_ExchangerSensEffForNameMustBeNoLessThan0"), s2.Name))
                        pass = False
                        Exit For
                    End If
                    If s2.Exchanger.SensibleEfficiency > 1.0 Then
                        MsgBox(String.Format(rm.GetString("FMT_ExchangerSensEffForNameMustBeNoGreaterThan1"), s2.Name))
                        pass = False
                        Exit For
                    End If
                    If s2.Exchanger.Setpoint < 0.0 Then
                        MsgBox(String.Format(rm.GetString("FMT_ExchangerSetpointForNameMustBeNoLessThan0"), s2.Name))
                        pass = False
                        Exit For
                    End If
                    If s2.ExtractFan.SFP < 0.0 Then
                        MsgBox(String.Format(rm.GetString("FMT_ExtractFanSFPForNameMustBeNoLessThan0"), s2.Name))
                        pass = False
                        Exit For
                    End If
                    If s2.FreshAirFan.SFP < 0.0 Then
                        MsgBox(String.Format(rm.GetString("FMT_FreshAirFanSFPForNameMustBeNoLessThan0"), s2.Name))
                        pass = False
                        Exit For
                    End If
                    If s2.HeatingCoil.DeltaT <= 0.0 Then
                        MsgBox(String.Format(rm.GetString("FMT_HeatingCoilDeltaTForNameMustBeGreaterThan0"), s2.Name))
                        pass = False
                        Exit For
                    End If
                    If s2.CoolingCoil.DeltaT <= 0.0 Then
                        MsgBox(String.Format(rm.GetString("FMT_CoolingCoilDeltaTForNameMustBeGreaterThan0"), s2.Name))
                        pass = False
                        Exit For
                    End If
                    If s2.Multiplicity < 1 Then
                        MsgBox(String.Format(rm.GetString("FMT_MultiplicityForNameMustBeAWholeNumberNoLessThan1"), s2.Name))
                        pass = False
                        Exit For
                    End If

                ' VRF members need a positive heating coil DeltaT and a multiplicity of at least
                ' 1.
                Case SystemType.sysVRF
                    Dim s2 As sysVRF = CType(s, sysVRF)
                    For Each s3 As sysVRFMember In s2.Members
                        If s3.HeatingCoil.DeltaT <= 0.0 Then
                            MsgBox(String.Format(rm.GetString("FMT_HeatingCoilDeltaTForNameMustBeGreaterThan0"), s3.Zone.Name))
                            pass = False
                            Exit For
                        End If
                        If s3.Multiplicity < 1 Then
                            MsgBox(String.Format(rm.GetString("FMT_MultiplicityForNameMustBeAWholeNumberNoLessThan1"), s2.Name))
                            pass = False
                            Exit For
                        End If
                    Next s3
                    If Not pass Then Exit For
                Case SystemType.sysVRFMechVent
                    Dim s2 As sysVRFMechVent = CType(s, sysVRFMechVent)
                    For Each s3 As sysVRFMechVentMember In s2.Members
                        If s3.Exchanger.SensibleEfficiency < 0 Then
                            MsgBox(String.Format(rm.GetString("FMT_ExchangerSensEffForNameMustBeNoLessThan0"), s3.Zone.Name))
                            pass = False
                            Exit For
                        End If
                        If s3.Exchanger.SensibleEfficiency > 1.0 Then
                            MsgBox(String.Format(rm.GetString("FMT_ExchangerSensEffForNameMustBeNoGreaterThan1"), s3.Zone.Name))
                            pass = False
                            Exit For
                        End If
                        If s3.Exchanger.Setpoint < 0.0 Then
                            MsgBox(String.Format(rm.GetString("FMT_ExchangerSetpointForNameMustBeNoLessThan0"), s3.Zone.Name))
                            pass = False
                            Exit For
                        End If
                        If s3.ExtractFan.SFP < 0.0 Then
                            MsgBox(String.Format(rm.GetString("FMT_ExtractFanSFPForNameMustBeNoLessThan0"), s3.Zone.Name))
                            pass = False
                            Exit For
                        End If
                        If s3.FreshAirFan.SFP < 0.0 Then
                            MsgBox(String.Format(rm.GetString("FMT_FreshAirFanSFPForNameMustBeNoLessThan0"), s3.Zone.Name))
                            pass = False
                            Exit For
                        End If
                        If s3.Multiplicity < 1 Then
                            MsgBox(String.Format(rm.GetString("FMT_MultiplicityForNameMustBeAWholeNumberNoLessThan1"), s2.Name))
                            pass = False
                            Exit For
                        End If
                    Next s3
                    If Not pass Then Exit For
                Case SystemType.sysOccupiedAndUnheated
                    Dim s2 As sysOccupiedUnheated = CType(s, sysOccupiedUnheated)
                    For Each s3 As sysOccupiedUnheatedMember In s2.Members
                        If s3.Multiplicity < 1 Then
                            MsgBox(String.Format(rm.GetString("FMT_MultiplicityForNameMustBeAWholeNumberNoLessThan1"), s2.Name))
                            pass = False
                            Exit For
                        End If
                    Next s3
                    If Not pass Then Exit For
            End Select
        Next s
        ' Runs even after a range failure, so a second message can follow. allUnheated starts True
        ' and turns False at the first system of any other type, and with no systems at all it
        ' stays True. For example, two occupied-unheated systems, or an empty project, give the
        ' no-heating-or-cooling message and a False result.
        Dim allUnheated As Boolean = True
        For Each s As HVACSystem In TheProject.Systems
            If s.Type <> SystemType.sysOccupiedAndUnheated Then
                allUnheated = False
                Exit For
            End If
        Next s
        ' The empty first branch means nothing more happens when at least one system is of another
        ' type.
        If Not allUnheated Then
        Else
            pass = False
            MsgBox(rm.GetString("STR_ThereAreNoSystemsProvidingHeatingOrCooling"))
        End If
        Return pass
    End Function
#End Region

#Region "Private Sub Functions"
    ''' <summary>
    ''' Flattens the members of several systems into one array for the property grid, which then
    ''' shows and edits the properties they have in common. For example, systems with 3 and 2
    ''' members give memberCnt 5, an array indexed 0 to 4, and k running from 0 to 4 as members are
    ''' copied in system order.
    ''' </summary>
    Public Sub SelectSystems(ByVal syss As Collection(Of HVACSystem))
        'syss is a list of HVAC systems so flatten into list of members
        Dim memberCnt As Integer = 0
        For Each s As HVACSystem In syss
            memberCnt = memberCnt + s.Members.Count
        Next s
        ' Declaring the bound as memberCnt - 1 gives exactly memberCnt slots; with no members the
        ' bound is -1 and the array is empty.
        Dim allMembers(memberCnt - 1) As Object
        Dim k As Integer = 0
        For Each s As HVACSystem In syss
            If Not s.Members Is Nothing Then
                For i As Integer = 0 To s.Members.Count - 1
                    Dim m As Object = s.Members(i)
                    allMembers(k) = m
                    k = k + 1
                Next i
            End If
        Next s
        pgComponents.SelectedObjects = allMembers
    End Sub
    ''' <summary>
    ''' Shows one system's members in the grid; a system whose Members is Nothing leaves the grid
    ''' showing what it had before.
    ''' </summary>
    Public Sub SelectSystem(ByVal sys As HVACSystem)
        If Not (sys.Members Is Nothing) Then
            Dim mems(sys.Members.Count - 1) As Object
            For i As Integer = 0 To sys.Members.Count - 1
                Dim m As Object = sys.Members(i)
                ' All the LaunchClient branches are empty, so every client gets the same array.
                Select Case LaunchClient
                    Case LaunchClientType.Systems
                    Case LaunchClientType.UKBRStudio
                    Case LaunchClientType.NPOStudio
                End Select
                mems(i) = m
            Next i
            pgComponents.SelectedObjects = mems
        End If
    End Sub
    ''' <summary>
    ''' Shows the given zone members in the grid as one multi-object selection; an empty collection
    ''' yields an empty array.
    ''' </summary>
    Public Sub SelectGroups(ByVal grps As Collection(Of HVACSystemMember))
        Dim mems(grps.Count - 1) As Object
        For i As Integer = 0 To grps.Count - 1
            Dim m As Object = grps(i)
            Select Case LaunchClient
                Case LaunchClientType.Systems
                Case LaunchClientType.UKBRStudio
                Case LaunchClientType.NPOStudio
            End Select
            mems(i) = m
        Next i
        pgComponents.SelectedObjects = mems
    End Sub

    ''' <summary>
    ''' Finds a grid item by label anywhere in the grid by climbing from the selected item to the
    ''' top and searching down from there. It needs a selected grid item, since it reads
    ''' SelectedGridItem.Parent straight away.
    ''' </summary>
    Private Function FindGridItem(ByVal strName As String) As GridItem
        Dim rootGridItem As GridItem = pgComponents.SelectedGridItem
        Do While (rootGridItem.Parent IsNot Nothing)
            rootGridItem = rootGridItem.Parent
        Loop

        Return FindGridItem(strName, rootGridItem)
    End Function

    ''' <summary>
    ''' Searches depth-first, checking each parent before its children, and returns the first item
    ''' whose label equals strName; it returns Nothing when no item in the subtree matches.
    ''' </summary>
    Private Function FindGridItem(ByVal strName As String, ByVal root As GridItem) As GridItem
        If root.Label = strName Then
            Return root
        Else
            For Each gridItemCur As GridItem In root.GridItems
                Dim resultGrid As GridItem = FindGridItem(strName, gridItemCur)
                If resultGrid IsNot Nothing Then
                    Return resultGrid
                End If
            Next
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Highlights the diagram component whose name matches the chosen grid row's label. If none
    ''' matches, it tries the parent row's label one level up, so selecting a property nested under
    ''' a component still highlights that component. If neither matches, c stays Nothing and the
    ''' diagram's selection is cleared.
    ''' </summary>
    Private Sub pgComponents_SelectedGridItemChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.SelectedGridItemChangedEventArgs) Handles pgComponents.SelectedGridItemChanged
        Dim g As GridItem = e.NewSelection
        Dim s As String = g.Label
        Dim c As SystemPanel.Component = imgSystem.GetComponentByName(s)
        If c Is Nothing Then
            If e.NewSelection.Parent IsNot Nothing Then
                c = imgSystem.GetComponentByName(g.Parent.Label)
            End If
        End If
        imgSystem.SelectedComponent = c
    End Sub

    ''' <summary>
    ''' Redraws the diagram for the selected row's system type; a zone row uses its parent row, so
    ''' the system row and zone rows of one system show the same picture. A row must be selected.
    ''' </summary>
    Private Sub UpdateSystemImage()
        Dim sys As SystemNode = CType(tvwSystems.SelectedNode.Tag, SystemNode)
        ' Parent is a Node; the conversion to SystemNode holds because PopulateTree adds zone rows
        ' only under system rows.
        If Not sys.IsSystem Then sys = sys.Parent
        ' Late-bound read of the HVACSystem's Type, converted to the enum used to pick the image.
        Dim t As SystemType = CType(sys.Tag.Type, SystemType)
        ' An empty component collection replaces the previous components before Init runs on the
        ' new image.
        Dim c As Collection(Of SystemPanel.Component) = New Collection(Of SystemPanel.Component)
        imgSystem.SetSystemImage(GetSystemImage(t))
        imgSystem.Components = c
        imgSystem.Init()
        ' The size mode is worked out again because the new image may have different dimensions.
        FitImage()
    End Sub
#End Region

#Region "PublicFunctions"
    ''' <summary>
    ''' Maps a system type to an image embedded in the assembly. Several types share a picture:
    ''' baseline 1 and 3, baseline 2 and 4, baseline 7 and VAV, and FATVAV, PFPVAV and baseline 8.
    ''' Any type without a Case, including unassigned, keeps the occupied-unheated default.
    ''' </summary>
    Public Function GetSystemImage(ByVal _system As SystemType) As Image
        Dim imageName As String = "sys_occupied_unheated.png"

        Select Case _system
            Case SystemType.sysBaseline1
                imageName = "sys_baseline_1_3.png"
            Case SystemType.sysBaseline2
                imageName = "sys_baseline_2_4.png"
            Case SystemType.sysBaseline3
                imageName = "sys_baseline_1_3.png"
            Case SystemType.sysBaseline4
                imageName = "sys_baseline_2_4.png"
            Case SystemType.sysBaseline5
                imageName = "sys_baseline5.png"
            Case SystemType.sysBaseline6
                imageName = "sys_baseline6.png"
            Case SystemType.sysBaseline7
                imageName = "sys_vav.png"
            Case SystemType.sysBaseline8
                imageName = "sys_fatvav.png"
            Case SystemType.sysBaseline9, SystemType.sysBaseline10
                imageName = "sys_baseline910.png"
            Case SystemType.sysCAVTerminal
                imageName = "sys_cav_terminal.png"
            Case SystemType.sysCAVReheat
                imageName = "sys_cav_reheat.png"
            Case SystemType.sysCAVRooftop
                imageName = "sys_cav_rooftop.png"
            Case SystemType.sysChilledBeamGrp
                imageName = "sys_chilledbeamgrpmv.png"
            Case SystemType.sysChilledCeilingChilledBeam
                imageName = "sys_active_chilledbeam.png"
            Case SystemType.sysDisplacementVent
                imageName = "sys_dispvent.png"
            Case SystemType.sysFancoil
                imageName = "sys_fancoil.png"
            Case SystemType.sysFancoilGrp
                imageName = "sys_fancoil_group.png"
            Case SystemType.sysFancoilHeatingOnly
                imageName = "sys_fancoil_heatingonly.png"
            Case SystemType.sysFATVAV, SystemType.sysPFPVAV
                imageName = "sys_fatvav.png"
            Case SystemType.sysMechVent
                imageName = "sys_mechvent.png"
            Case SystemType.sysExtractOnly
                imageName = "sys_extractonly.png"
            Case SystemType.sysMechVentRecirc
                imageName = "sys_mechvent_recirc.png"
            Case SystemType.sysMixedMode
                imageName = "sys_mixedmode.png"
            Case SystemType.sysNatVent
                imageName = "sys_natvent.png"
            Case SystemType.sysVAV
                imageName = "sys_vav.png"
            Case SystemType.sysVRF
                imageName = "sys_vrf.png"
            Case SystemType.sysVRFMechVent
                imageName = "sys_vrf_mv.png"
            Case SystemType.sysVRFGrpMechVent
                imageName = "sys_vrf_mv_grp.png"
            Case SystemType.sysUnassigned
                'similar to occupied & unheated
        End Select
        ' Manifest resource names are the namespace, a dot and the file name, so each file must be
        ' embedded under this class's namespace. If the name matches no resource,
        ' GetManifestResourceStream returns Nothing and the Bitmap constructor throws.
        imageName = Me.GetType.Namespace & "." & imageName
        Dim strm As Stream = Me.GetType.Assembly.GetManifestResourceStream(imageName)
        Return New System.Drawing.Bitmap(strm)
    End Function

    ''' <summary>
    ''' Works out the size mode again whenever the diagram control is resized.
    ''' </summary>
    Private Sub imgSystem_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles imgSystem.SizeChanged
        FitImage()
    End Sub

    ''' <summary>
    ''' The image is never enlarged. For example, a 400 by 300 control with a 500 by 200 image zooms
    ''' because 400 &lt; 500, while a 600 by 400 control shows the same image centred at full size.
    ''' </summary>
    Private Sub FitImage()
        'If image available then sort out image display
        If Not imgSystem.Image Is Nothing Then

            'Check the panel size vs. the image size
            If imgSystem.Size.Width < imgSystem.Image.Size.Width Or imgSystem.Size.Height < imgSystem.Image.Size.Height Then
                'Image is too big for the panel so set to fit 
                'panel on while keeping aspect ratio
                imgSystem.SizeMode = PictureBoxSizeMode.Zoom
            Else
                'Display as large as possible
                imgSystem.SizeMode = PictureBoxSizeMode.CenterImage
            End If
        End If
    End Sub

    ''' <summary>
    ''' A released Delete key is matched, but no action runs for it, so rows cannot be removed from
    ''' the keyboard.
    ''' </summary>
    Private Sub tvwSystems_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tvwSystems.KeyUp
        Select Case e.KeyCode
            Case Keys.Delete
        End Select
    End Sub

#End Region

    ''' <summary>
    ''' The UI culture is set before InitializeComponent, so the designer's localised resources and
    ''' every rm.GetString call below resolve in the chosen language. The texts below then replace
    ''' the designer's captions for the columns and menu items.
    ''' </summary>
    Public Sub New()
        System.Threading.Thread.CurrentThread.CurrentUICulture = System.Globalization.CultureInfo.GetCultureInfo(tpdxGlobals.OurLanguage)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        tcName.Header = rm.GetString("LBL_System")
        tcType.Header = rm.GetString("LBL_Type")
        ToolStripMenuItem1.Text = rm.GetString("LBL_CAVTerminal")
        ToolStripMenuItem15.Text = rm.GetString("LBL_CAVWithReheat")
        ToolStripMenuItem2.Text = rm.GetString("LBL_CAV")
        ToolStripMenuItem3.Text = rm.GetString("LBL_ActiveChilledBeams")
        ToolStripMenuItem4.Text = rm.GetString("LBL_DisplacementVentilation")
        ToolStripMenuItem5.Text = rm.GetString("LBL_Fancoil")
        FancoilHeatingOnlyToolStripMenuItem.Text = rm.GetString("LBL_FancoilHeatingOnly")
        ToolStripMenuItem6.Text = rm.GetString("LBL_FATVAV")
        PFPVAVToolStripMenuItem.Text = rm.GetString("LBL_PFPVAV")
        ToolStripMenuItem7.Text = rm.GetString("LBL_MechanicalVentilation")
        ToolStripMenuItem8.Text = rm.GetString("LBL_ExtractOnly")
        ToolStripMenuItem9.Text = rm.GetString("LBL_MechanicalVentilationWithRecirc")
        ToolStripMenuItem10.Text = rm.GetString("LBL_MixedMode")
        ToolStripMenuItem11.Text = rm.GetString("LBL_NaturalVentilation")
        ToolStripMenuItem12.Text = rm.GetString("LBL_VAV")
        ToolStripMenuItem13.Text = rm.GetString("LBL_VRFWithNaturalVentilation")
        ToolStripMenuItem16.Text = rm.GetString("LBL_VRFWithMechanicalVentilation")
        ToolStripMenuItem14.Text = rm.GetString("LBL_OccupiedAndUnheated")
        ' The baseline submenu gets its caption here even though Initialise hides it for the UK
        ' studio client.
        BaselineSystemsToolStripMenuItem.Text = rm.GetString("LBL_901BaselineSystems")
        ToolStripMenuItem18.Text = rm.GetString("LBL_1PTAC")
        ToolStripMenuItem19.Text = rm.GetString("LBL_2PTHP")
        ToolStripMenuItem20.Text = rm.GetString("LBL_3PSZAC")
        ToolStripMenuItem21.Text = rm.GetString("LBL_4PSZHP")
        PackagedVAVWithReheatToolStripMenuItem.Text = rm.GetString("LBL_5PackagedVAVWithReheat")
        PackagedVAVWithPFPBoxesToolStripMenuItem.Text = rm.GetString("LBL_6PackagedVAVWithPFPBoxes")
        VAVWithReheatToolStripMenuItem.Text = rm.GetString("LBL_7VAVWithReheat")
        VAVWithToolStripMenuItem.Text = rm.GetString("LBL_8VAVWithPFPBoxes")
        VRFWithGroupedMechanicalVentilationToolStripMenuItem.Text = rm.GetString("LBL_VRFWithGroupedMechanicalVentilation")
        ChilledBeamWithGroupedMechVentToolStripMenuItem.Text = rm.GetString("LBL_ChilledBeamWithGroupedMechVent")
        NPOSys9MenuItem.Text = rm.GetString("LBL_9HeatingAndVentilation")
        NPOSys10MenuItem.Text = rm.GetString("LBL_10HeatingAndVentilation")
        FancoilWithGroupedMechVentToolStripMenuItem.Text = rm.GetString("LBL_FancoilWithGroupedMechVent")
        ' Add any initialization after the InitializeComponent() call.

    End Sub

End Class
