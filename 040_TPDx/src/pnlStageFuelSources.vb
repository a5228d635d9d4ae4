' Lets the user link each plantroom item (electric groups, fuel groups, PV panels, turbines and
' the fuel-using parts of circuit components) to a project fuel source using two trees: one of
' unassigned items, and one of fuel sources with their linked items as children. InitTrees
' rebuilds both tree models from the project every time. Each drag-drop, menu or delete action
' first changes the FuelSource or ElecSource links on the project objects and then rebuilds, so
' the trees always mirror the project. When launched from UKBRStudio, unlinked items are given
' default sources automatically, and ValidatePage blocks leaving the page while links or source
' settings are incomplete.
Imports System.Runtime.InteropServices
Imports EDSL.Controls.Tree

<ComVisible(False)>
Partial Public Class pnlStageFuelSources
    Inherits pnlBase
    ''' <summary>
    ''' Model behind tvwComponents. InitTrees fills its root level with items that have no fuel
    ''' source, and ValidatePage counts those roots to detect unassigned items.
    ''' </summary>
    Private componentModelField As New TreeModel
    ''' <summary>
    ''' Model behind tvwCircuits. Root nodes are fuel sources (IsCircuit True, Tag is a FuelSource)
    ''' and their children are the items linked to that source.
    ''' </summary>
    Private circuitModelField As New TreeModel
    ''' <summary>
    ''' Set by the ItemDrag handlers and never cleared, so it always names the tree where the most
    ''' recent drag began; both drop paths read it.
    ''' </summary>
    Private dragSource As TreeViewAdv 'Use to determine where the drag and drop came from
    ''' <summary>
    ''' Fuel source owning the current tvwCircuits selection, kept up to date by SelectSource.
    ''' </summary>
    Private selectedSource As FuelSource
    ''' <summary>
    ''' GetString on this manager uses the thread UI culture, which the constructor sets before any
    ''' label is read.
    ''' </summary>
    Private rm As System.Resources.ResourceManager = My.Resources.Resources.ResourceManager

    ''' <summary>
    ''' Tree node used in both trees. IsCircuit marks a fuel-source root, and Tag holds the project
    ''' object behind the node (a FuelSource for roots, otherwise a group, renewable, component or
    ''' profile). The Type and CO2Factor columns are blank for non-circuit nodes.
    ''' </summary>
    <ComVisible(False)>
    Private Class FuelNode
        Inherits Node

        Private isCircuitField As Boolean
        ''' <summary>
        ''' Changed only through SetCircuitType; it chooses the label the Type column shows and
        ''' decides whether the CO2 factor can be edited.
        ''' </summary>
        Private typeField As tpdxEnums.FuelType
        ''' <summary>
        ''' Copy of the source's factor taken when SetCircuitType runs, and updated again by the
        ''' CO2Factor setter.
        ''' </summary>
        Private CO2FactorField As Double
        ''' <summary>
        ''' True only on the second node made for a CHP, which stands for its electricity output;
        ''' drops, unassigns and removals write ElecSource instead of FuelSource for such nodes.
        ''' </summary>
        Private chpElecField As Boolean
        Private rm As System.Resources.ResourceManager = My.Resources.Resources.ResourceManager

        Public Property CHPElec As Boolean
            Get
                Return chpElecField
            End Get
            Set(value As Boolean)
                chpElecField = value
            End Set
        End Property

        Public Sub New()
            MyBase.New
        End Sub
        ''' <summary>
        ''' Sets whether the node is a fuel-source root; text, image and tag stay at their defaults.
        ''' </summary>
        Public Sub New(iscirc As Boolean)
            MyBase.New
            isCircuitField = iscirc
        End Sub
        ''' <summary>
        ''' obj goes into Tag, and the panel later writes FuelSource or ElecSource on it through
        ''' late binding, so it must be the project object itself.
        ''' </summary>
        Public Sub New(iscirc As Boolean, nodeName As String, img As Image, obj As Object)
            MyBase.New
            isCircuitField = iscirc
            Me.Text = nodeName
            Me.Image = img
            Me.Tag = obj
        End Sub

        ''' <summary>
        ''' Another name for the node text. Setting it renames only the tree node, not the
        ''' FuelSource or item in Tag.
        ''' </summary>
        Public Property Name As String
            Get
                Return Text
            End Get
            Set(value As String)
                Me.Text = value
            End Set
        End Property

        Public Property CO2Factor As String
            Get
                ' ToString follows the current culture, which matches the culture-aware TryParse
                ' in the setter, so a displayed value can be parsed back.
                If IsCircuit Then
                    Return CO2FactorField.ToString
                Else
                    Return ""
                End If
            End Get
            Set(value As String)
                ' Only DistrictHeating and Custom accept an edited factor. For every other type the
                ' typed text is dropped and the column redisplays the stored factor. Text that
                ' does not parse as a Double under the current culture is also ignored.
                Select Case typeField
                    Case tpdxEnums.FuelType.DistrictHeating, tpdxEnums.FuelType.Custom
                        Dim result As Double = 0.0
                        If Double.TryParse(value, result) Then
                            CO2FactorField = result
                            ' Writes the value through to the tagged FuelSource so that the
                            ' project, and not only the column, keeps the edited factor.
                            DirectCast(Me.Tag, FuelSource).CO2Factor = result
                        End If
                    Case Else
                        'Cannot change
                End Select
            End Set
        End Property
        ''' <summary>
        ''' Turns the stored fuel type into its localized label. It returns an empty string for item
        ''' nodes and for any enum value not listed below.
        ''' </summary>
        Public ReadOnly Property Type As String
            Get
                Dim returnType As String = ""
                If IsCircuit Then
                    Select Case typeField
                        Case Is = tpdxEnums.FuelType.Anthracite
                            returnType = rm.GetString("LBL_Anthracite")
                        Case Is = tpdxEnums.FuelType.Biogas
                            returnType = rm.GetString("LBL_Biogas")
                        Case Is = tpdxEnums.FuelType.Biomass
                            returnType = rm.GetString("LBL_Biomass")
                        Case Is = tpdxEnums.FuelType.Coal
                            returnType = rm.GetString("LBL_Coal")
                        Case Is = tpdxEnums.FuelType.FuelOil
                            returnType = rm.GetString("LBL_FuelOil")
                        Case Is = tpdxEnums.FuelType.GridDisplacedElectricity
                            returnType = rm.GetString("LBL_GridDisplacedElectricity")
                        Case Is = tpdxEnums.FuelType.GridSuppliedElectricity
                            returnType = rm.GetString("LBL_GridSuppliedElectricity")
                        Case Is = tpdxEnums.FuelType.LPG
                            returnType = rm.GetString("LBL_LPG")
                        Case Is = tpdxEnums.FuelType.ManufacturedSmokelessFuel
                            returnType = rm.GetString("LBL_ManufacturedSmokelessFuelIncCoke")
                        Case Is = tpdxEnums.FuelType.MineralWood
                            returnType = rm.GetString("LBL_DualFuelAppliancesMineralAndWood")
                        Case Is = tpdxEnums.FuelType.NaturalGas
                            returnType = rm.GetString("LBL_NaturalGas")
                        Case Is = tpdxEnums.FuelType.WasteHeat
                            returnType = rm.GetString("LBL_WasteHeat")
                        Case Is = tpdxEnums.FuelType.DistrictHeating
                            returnType = rm.GetString("LBL_DistrictHeating")
                        Case Is = tpdxEnums.FuelType.Unassigned
                            returnType = rm.GetString("LBL_Unassigned")
                        Case Is = tpdxEnums.FuelType.Custom
                            returnType = rm.GetString("LBL_Custom")
                        Case Is = tpdxEnums.FuelType.Imported
                            returnType = rm.GetString("LBL_Imported")
                    End Select
                End If

                Return returnType
            End Get
        End Property
        ''' <summary>
        ''' Stores the type and factor, then sets the displayed name. For any type except Imported,
        ''' both the node text and the tagged source's Name become the type label: choosing Coal
        ''' renames the source to the Coal label. Imported keeps the source's own name. The Try
        ''' blocks swallow failures such as a Nothing Tag.
        ''' </summary>
        Public Sub SetCircuitType(ftype As tpdxEnums.FuelType, factor As Double)
            typeField = ftype
            CO2FactorField = factor
            If ftype <> tpdxEnums.FuelType.Imported Then
                'We are editing an existing type
                Try
                    Me.Text = Me.Type
                    ' Because the source is renamed to its type label, two sources of the same
                    ' type end up with identical names, which ValidatePage then rejects as
                    ' duplicates.
                    Me.Tag.Name = Me.Type
                Catch ex As Exception 'Catches any null references that might occur
                End Try
            Else
                Try
                    ' Imported sources come from library copies, so their own name is shown as it
                    ' is.
                    Me.Text = Me.Tag.Name
                Catch ex As Exception 'Catches any null references that might occur
                End Try
            End If
        End Sub
        ReadOnly Property IsCircuit As Boolean
            Get
                Return isCircuitField
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Prepares the page each time it is shown and each time ValidatePage runs. It picks the
    ''' context menu for the launch client, loads custom sources into that menu once, rebuilds both
    ''' trees and selects the first fuel source.
    ''' </summary>
    Public Overrides Function Initialise() As Boolean
        If LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Then
            tvwCircuits.ContextMenuStrip = mnuCustom
            If Not CustomPopulated Then
                ' Loops backwards because RemoveAt shifts later indexes. Only items with a Tag,
                ' the custom ones added below, are removed; designer items have no Tag and stay.
                For i As Integer = mnuCustom.Items.Count - 1 To 0 Step -1
                    If Not mnuCustom.Items(i).Tag Is Nothing Then 'Removes any custom added items as we are going to reload
                        mnuCustom.Items.RemoveAt(i)
                    End If
                Next

                ' Each custom menu item keeps its FuelSource in Tag; CustomContextMenu_Click
                ' copies that object when the item is chosen.
                For Each Item As TPD.FuelSource In CustomFuelSources
                    Dim contextMenuItem = New System.Windows.Forms.ToolStripMenuItem()
                    contextMenuItem.Name = Item.Name
                    contextMenuItem.Text = Item.Name
                    contextMenuItem.Tag = Item
                    AddHandler contextMenuItem.Click, AddressOf CustomContextMenu_Click
                    ' Each item is inserted at the separator's current index, which pushes the
                    ' separator down, so the custom entries keep the order of CustomFuelSources:
                    ' the first lands at index k, the second at k+1, and so on.
                    mnuCustom.Items.Insert(mnuCustom.Items.IndexOf(ToolStripSeparator2), contextMenuItem)
                Next
                ' Prevents the custom entries from being added again on later calls, since
                ' Initialise runs on every ValidatePage.
                CustomPopulated = True
            End If

        Else
            tvwCircuits.ContextMenuStrip = mnuCircuits
        End If
        Dim hideTypeList As Boolean = False
        If LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Then
            hideTypeList = True
        End If
        ' In UKBRStudio the Custom fuel type cannot be picked from the type menu.
        CustomToolStripMenuItem.Enabled = Not hideTypeList
        ' Clears the selected source before the trees are rebuilt, so no source from the old
        ' models is kept.
        SelectSource(Nothing)


        InitTrees()
        ' Children(0) throws when there are no fuel sources. The Catch lets the page open with
        ' nothing selected.
        Try
            If tvwCircuits.SelectedNode Is Nothing Then
                tvwCircuits.SelectedNode = tvwCircuits.Root.Children(0)
            End If
        Catch ex As Exception
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Rebuilds both models from the project. Fuel sources are added first, and the fuelnodes
    ''' dictionary maps each FuelSource object to its root node. Each item group is then hung under
    ''' its source's node or put in the unassigned model. In UKBRStudio, items without a source are
    ''' linked to a default source, which is found or created here and saved into the project. So
    ''' calling this changes project data as well as the view.
    ''' </summary>
    Private Sub InitTrees()
        ' Both models are cleared first, so the many callers can rebuild repeatedly without
        ' creating duplicate nodes.
        componentModelField.Nodes.Clear()
        circuitModelField.Nodes.Clear()
        Dim fuelnodes As New Dictionary(Of FuelSource, FuelNode)
        For Each ftype As FuelSource In TheProject.Plantroom.FuelSources
            Dim node As New FuelNode(True, ftype.Name, imgs.Images("fuelsrc"), ftype)
            ' This also renames every non-imported source to its type label on each rebuild.
            node.SetCircuitType(ftype.Type, ftype.CO2Factor)
            circuitModelField.Nodes.Add(node)
            fuelnodes.Add(ftype, node)
        Next

        For Each ele As ElecGroup In TheProject.Plantroom.ElectricGroups
            ' Already-exported groups are skipped, so they appear in neither tree and cannot be
            ' relinked here.
            If Not ele.AlreadyExported Then
                Dim node As New FuelNode(False, ele.Name, imgs.Images("elec"), ele)
                If ele.FuelSource Is Nothing Then
                    ' The loop does not exit early, so if several grid-supplied sources exist, the
                    ' last one in the list is used. A newly created source is also added to
                    ' fuelnodes, so later items in this pass reuse it instead of creating another.
                    If LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Then
                        'Find Grid Electricity
                        Dim SourceF As FuelSource = Nothing
                        For Each fsource As FuelSource In TheProject.Plantroom.FuelSources
                            If fsource.Type = tpdxEnums.FuelType.GridSuppliedElectricity Then SourceF = fsource
                        Next
                        If SourceF Is Nothing Then
                            SourceF = New FuelSource()
                            SourceF.Name = rm.GetString("LBL_GridSuppliedElectricity")
                            SourceF.Type = tpdxEnums.FuelType.GridSuppliedElectricity
                            TheProject.Plantroom.FuelSources.Add(SourceF)
                            Dim fnode As New FuelNode(True, SourceF.Name, imgs.Images("fuelsrc"), SourceF)
                            fnode.SetCircuitType(SourceF.Type, SourceF.CO2Factor)
                            circuitModelField.Nodes.Add(fnode)
                            fuelnodes.Add(SourceF, fnode)
                        End If
                        ele.FuelSource = SourceF
                        fuelnodes(ele.FuelSource).Nodes.Add(node)
                    Else
                        ' Outside UKBRStudio an unlinked electric group is simply listed as
                        ' unassigned.
                        componentModelField.Nodes.Add(node)
                    End If
                Else
                    fuelnodes(ele.FuelSource).Nodes.Add(node)
                End If
            End If
        Next

        ' Same pattern as the electric groups, but the UKBRStudio default for unlinked fuel groups
        ' is a natural-gas source.
        For Each fgroup As FuelGroup In TheProject.Plantroom.FuelGroups
            If Not fgroup.AlreadyExported Then
                Dim node As New FuelNode(False, fgroup.Name, imgs.Images("blr"), fgroup)
                If fgroup.FuelSource Is Nothing Then
                    If LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Then
                        'Find Natural Gas
                        Dim SourceF As FuelSource = Nothing
                        For Each fsource As FuelSource In TheProject.Plantroom.FuelSources
                            If fsource.Type = tpdxEnums.FuelType.NaturalGas Then SourceF = fsource
                        Next
                        If SourceF Is Nothing Then
                            SourceF = New FuelSource()
                            SourceF.Name = rm.GetString("LBL_NaturalGas")
                            SourceF.Type = tpdxEnums.FuelType.NaturalGas
                            TheProject.Plantroom.FuelSources.Add(SourceF)
                            Dim fnode As New FuelNode(True, SourceF.Name, imgs.Images("fuelsrc"), SourceF)
                            fnode.SetCircuitType(SourceF.Type, SourceF.CO2Factor)
                            circuitModelField.Nodes.Add(fnode)
                            fuelnodes.Add(SourceF, fnode)
                        End If
                        fgroup.FuelSource = SourceF
                        fuelnodes(fgroup.FuelSource).Nodes.Add(node)
                    Else
                        componentModelField.Nodes.Add(node)
                    End If
                Else
                    fuelnodes(fgroup.FuelSource).Nodes.Add(node)
                End If
            End If
        Next

        ' Only PV panels and turbines get nodes. For any other renewable type, node stays Nothing
        ' and the item is skipped.
        For Each ren As Renewable In TheProject.Plantroom.Renewables
            Dim node As FuelNode = Nothing
            Dim FuelSource As FuelSource = Nothing
            Select Case ren.Type
                Case Is = tpdxEnums.RenewableType.PV
                    FuelSource = DirectCast(ren, PVPanel).FuelSource
                    node = New FuelNode(False, String.Format(rm.GetString("FMT_PVPanelName"), ren.Name), imgs.Images("elec"), ren)
                Case Is = tpdxEnums.RenewableType.Turbine
                    FuelSource = DirectCast(ren, Turbine).FuelSource
                    node = New FuelNode(False, String.Format(rm.GetString("FMT_TurbineName"), ren.Name), imgs.Images("elec"), ren)
            End Select
            If Not node Is Nothing Then
                If FuelSource Is Nothing Then
                    ' In UKBRStudio an unlinked PV panel or turbine is linked to a grid-displaced
                    ' source, found or created as for the groups above.
                    If LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Then
                        'Find Grid Electricity
                        Dim SourceF As FuelSource = Nothing
                        For Each fsource As FuelSource In TheProject.Plantroom.FuelSources
                            If fsource.Type = tpdxEnums.FuelType.GridDisplacedElectricity Then SourceF = fsource
                        Next
                        If SourceF Is Nothing Then
                            SourceF = New FuelSource()
                            SourceF.Name = rm.GetString("LBL_GridDisplacedElectricity")
                            SourceF.Type = tpdxEnums.FuelType.GridDisplacedElectricity
                            TheProject.Plantroom.FuelSources.Add(SourceF)
                            Dim fnode As New FuelNode(True, SourceF.Name, imgs.Images("fuelsrc"), SourceF)
                            fnode.SetCircuitType(SourceF.Type, SourceF.CO2Factor)
                            circuitModelField.Nodes.Add(fnode)
                            fuelnodes.Add(SourceF, fnode)
                        End If
                        ' Tag is the renewable object; the FuelSource write is late bound.
                        node.Tag.FuelSource = SourceF
                        fuelnodes(SourceF).Nodes.Add(node)
                    Else
                        ' Other clients look for a project source whose lower-cased name contains
                        ' the localized Displaced label and take the first match. If none exists,
                        ' the first custom source whose name matches is copied into the project.
                        ' If neither is found, the item stays unassigned.
                        Dim DisplacedNew As FuelSource = Nothing
                        'Find Grid Electricity
                        For Each fsource As FuelSource In TheProject.Plantroom.FuelSources
                            If fsource.Name.ToLower.Contains(LCase(rm.GetString("LBL_Displaced"))) Then
                                DisplacedNew = fsource
                                Exit For
                            End If
                        Next
                        If DisplacedNew Is Nothing Then
                            For Each Item As TPD.FuelSource In CustomFuelSources
                                If Item.Name.ToLower.Contains(LCase(rm.GetString("LBL_Displaced"))) Then
                                    ' A copy is added rather than the shared custom object, so the
                                    ' menu's own instance is never linked to project items.
                                    DisplacedNew = New CustomFuelSource(Item)
                                    TheProject.Plantroom.FuelSources.Add(DisplacedNew)
                                    Exit For
                                End If
                            Next
                        End If
                        If Not DisplacedNew Is Nothing Then
                            ' An existing project source already has a node from the first loop,
                            ' but a freshly copied one does not, so a node is made only when it is
                            ' missing.
                            If Not fuelnodes.ContainsKey(DisplacedNew) Then
                                Dim fnode As New FuelNode(True, DisplacedNew.Name, imgs.Images("fuelsrc"), DisplacedNew)
                                fnode.SetCircuitType(DisplacedNew.Type, DisplacedNew.CO2Factor)
                                circuitModelField.Nodes.Add(fnode)
                                fuelnodes.Add(DisplacedNew, fnode)
                            End If
                            node.Tag.FuelSource = DisplacedNew
                            fuelnodes(DisplacedNew).Nodes.Add(node)
                        Else
                            componentModelField.Nodes.Add(node)
                        End If
                    End If
                Else
                    fuelnodes(FuelSource).Nodes.Add(node)
                End If
            End If
        Next

        ' Goes through every circuit's components. Each case below follows one pattern: no source
        ' means unassigned. A source that is not in fuelnodes (not in the project's list) makes
        ' the dictionary lookup throw; the Catch then clears the stale link and lists the item as
        ' unassigned.
        For Each circuit As BaseCircuit In TheProject.Plantroom.Circuits
            For Each comp As compBase In circuit.Components
                Select Case comp.ComponentType
                    Case tpdxEnums.ComponentType.CHP
                        Dim chp As compCHP = comp
                        ' First of two nodes for a CHP, standing for its fuel input; both nodes
                        ' share the same chp object in Tag.
                        Dim node As New FuelNode(False, circuit.Name & " - " & chp.Name, imgs.Images("blr"), chp)
                        If chp.FuelSource Is Nothing Then
                            componentModelField.Nodes.Add(node)
                        Else
                            Try
                                fuelnodes(chp.FuelSource).Nodes.Add(node)
                            Catch ex As Exception
                                chp.FuelSource = Nothing
                                componentModelField.Nodes.Add(node)
                            End Try

                        End If
                        ' Second CHP node with CHPElec set, so dropping or removing it edits
                        ' ElecSource rather than FuelSource.
                        Dim enode As New FuelNode(False, circuit.Name & " - " & chp.Name, imgs.Images("elec"), chp)
                        enode.CHPElec = True
                        If chp.ElecSource Is Nothing Then
                            ' In UKBRStudio an unlinked CHP electricity output gets the last
                            ' grid-displaced source in the list, or a new one created here and
                            ' registered in fuelnodes.
                            If LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Then
                                For Each fsource As FuelSource In TheProject.Plantroom.FuelSources
                                    If fsource.Type = tpdxEnums.FuelType.GridDisplacedElectricity Then chp.ElecSource = fsource
                                Next
                                If chp.ElecSource Is Nothing Then
                                    Dim SourceF As FuelSource = New FuelSource()
                                    SourceF.Name = rm.GetString("LBL_GridDisplacedElectricity")
                                    SourceF.Type = tpdxEnums.FuelType.GridDisplacedElectricity
                                    TheProject.Plantroom.FuelSources.Add(SourceF)
                                    Dim EleNode As New FuelNode(True, SourceF.Name, imgs.Images("fuelsrc"), SourceF)
                                    EleNode.SetCircuitType(SourceF.Type, SourceF.CO2Factor)
                                    chp.ElecSource = SourceF
                                    circuitModelField.Nodes.Add(EleNode)
                                    fuelnodes.Add(chp.ElecSource, EleNode)
                                End If
                            Else
                                componentModelField.Nodes.Add(enode)
                            End If
                        Else
                            fuelnodes(chp.ElecSource).Nodes.Add(enode)
                        End If
                    Case tpdxEnums.ComponentType.Boiler
                        Dim boiler As compBoiler = comp
                        ' Each boiler profile gets its own node tagged with the profile, so
                        ' profiles of one boiler can use different sources; the label joins
                        ' circuit, boiler and profile names.
                        For Each prof As compBoilerProfile In boiler.BoilerProfiles
                            Dim node As New FuelNode(False, circuit.Name & " - " & boiler.Name & ": " & prof.Name, imgs.Images("blr"), prof)
                            If prof.FuelSource Is Nothing Then
                                componentModelField.Nodes.Add(node)
                            Else
                                Try
                                    fuelnodes(prof.FuelSource).Nodes.Add(node)
                                Catch ex As Exception
                                    prof.FuelSource = Nothing
                                    componentModelField.Nodes.Add(node)
                                End Try
                            End If
                        Next
                    Case tpdxEnums.ComponentType.ASHP
                        Dim ashp As compAirSourceHeatPump = comp
                        Dim node As New FuelNode(False, circuit.Name & " - " & ashp.Name, imgs.Images("ashp"), ashp)
                        If ashp.FuelSource Is Nothing Then
                            componentModelField.Nodes.Add(node)
                        Else
                            Try
                                fuelnodes(ashp.FuelSource).Nodes.Add(node)
                            Catch ex As Exception
                                ashp.FuelSource = Nothing
                                componentModelField.Nodes.Add(node)
                            End Try

                        End If
                    Case tpdxEnums.ComponentType.WSHP
                        Dim wshp As compWaterSourceHeatPump = comp
                        Dim node As New FuelNode(False, circuit.Name & " - " & wshp.Name, imgs.Images("wshp"), wshp)
                        If wshp.FuelSource Is Nothing Then
                            componentModelField.Nodes.Add(node)
                        Else
                            Try
                                fuelnodes(wshp.FuelSource).Nodes.Add(node)
                            Catch ex As Exception
                                wshp.FuelSource = Nothing
                                componentModelField.Nodes.Add(node)
                            End Try
                        End If
                    Case tpdxEnums.ComponentType.DryCooler
                        Dim dc As compDryCooler = comp
                        Dim node As New FuelNode(False, circuit.Name & " - " & dc.Name, imgs.Images("dc"), dc)
                        If dc.FuelSource Is Nothing Then
                            componentModelField.Nodes.Add(node)
                        Else
                            Try
                                fuelnodes(dc.FuelSource).Nodes.Add(node)
                            Catch ex As Exception
                                dc.FuelSource = Nothing
                                componentModelField.Nodes.Add(node)
                            End Try

                        End If
                    Case tpdxEnums.ComponentType.CoolingTower
                        Dim ct As compCoolingTower = comp
                        Dim node As New FuelNode(False, circuit.Name & " - " & ct.Name, imgs.Images("ct"), ct)
                        If ct.FuelSource Is Nothing Then
                            componentModelField.Nodes.Add(node)
                        Else
                            Try
                                fuelnodes(ct.FuelSource).Nodes.Add(node)
                            Catch ex As Exception
                                ct.FuelSource = Nothing
                                componentModelField.Nodes.Add(node)
                            End Try
                        End If
                    Case tpdxEnums.ComponentType.Chiller
                        Dim chill As compChiller = comp
                        ' Chiller profiles are handled one by one like boiler profiles;
                        ' ValidatePage later limits which fuel types they may use.
                        For Each prof As compChillerProfile In chill.ChillerProfiles
                            Dim node As New FuelNode(False, circuit.Name & " - " & chill.Name & ": " & prof.Name, imgs.Images("chlr"), prof)
                            If prof.FuelSource Is Nothing Then
                                componentModelField.Nodes.Add(node)
                            Else
                                Try
                                    fuelnodes(prof.FuelSource).Nodes.Add(node)
                                Catch ex As Exception
                                    prof.FuelSource = Nothing
                                    componentModelField.Nodes.Add(node)
                                End Try

                            End If
                        Next
                    Case tpdxEnums.ComponentType.WSChiller
                        Dim chill As compWSChiller = comp
                        Dim node As New FuelNode(False, circuit.Name & " - " & chill.Name, imgs.Images("chlr"), chill)
                        If chill.FuelSource Is Nothing Then
                            componentModelField.Nodes.Add(node)
                        Else
                            Try
                                fuelnodes(chill.FuelSource).Nodes.Add(node)
                            Catch ex As Exception
                                chill.FuelSource = Nothing
                                componentModelField.Nodes.Add(node)
                            End Try

                        End If
                    Case tpdxEnums.ComponentType.Pump
                        Dim pump As compPump = comp
                        Dim node As New FuelNode(False, circuit.Name & " - " & pump.Name, imgs.Images("pump"), pump)
                        ' In UKBRStudio an unlinked pump is given the last grid-supplied source,
                        ' or a new one is created for it.
                        If pump.FuelSource Is Nothing And LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Then
                            Dim SourceF As FuelSource = Nothing
                            For Each fsource As FuelSource In TheProject.Plantroom.FuelSources
                                If fsource.Type = tpdxEnums.FuelType.GridSuppliedElectricity Then SourceF = fsource
                            Next
                            If SourceF Is Nothing Then
                                SourceF = New FuelSource()
                                SourceF.Name = rm.GetString("LBL_GridSuppliedElectricity")
                                SourceF.Type = tpdxEnums.FuelType.GridSuppliedElectricity
                                TheProject.Plantroom.FuelSources.Add(SourceF)
                                Dim fnode As New FuelNode(True, SourceF.Name, imgs.Images("fuelsrc"), SourceF)
                                fnode.SetCircuitType(SourceF.Type, SourceF.CO2Factor)
                                circuitModelField.Nodes.Add(fnode)
                                fuelnodes.Add(SourceF, fnode)
                            End If
                            pump.FuelSource = SourceF
                        End If
                        ' For a pump still without a source, the dictionary lookup with a Nothing
                        ' key throws, and the Catch lists the pump as unassigned. The same path
                        ' drops a stale link.
                        Try
                            fuelnodes(pump.FuelSource).Nodes.Add(node)
                        Catch ex As Exception
                            pump.FuelSource = Nothing
                            componentModelField.Nodes.Add(node)
                        End Try
                End Select
            Next
        Next

        ' Goes backwards because nodes are removed by index. Grid-displaced sources are taken off
        ' the circuit tree together with their children, so those sources and the items linked to
        ' them appear in neither tree while the project links remain.
        For i As Integer = circuitModelField.Nodes.Count - 1 To 0 Step -1
            Dim Cn As FuelNode = circuitModelField.Nodes(i)
            If DirectCast(Cn.Tag, FuelSource).Type = tpdxEnums.FuelType.GridDisplacedElectricity Then circuitModelField.Nodes.Remove(Cn)
        Next

        ' Models are assigned only after they are fully built, so the views never show a
        ' half-filled model.
        tvwComponents.Model = componentModelField
        tvwCircuits.Model = circuitModelField

        tvwComponents.ExpandAll()
        tvwCircuits.ExpandAll()

    End Sub
    ''' <summary>
    ''' For each selected source root that is not already exported, replaces the project source with
    ''' a CustomFuelSource copied from the clicked menu item's Tag. All its children are moved to
    ''' the copy, and the node is set to Imported so it shows the custom source's own name. Item
    ''' nodes in the selection are ignored.
    ''' </summary>
    Private Sub CustomContextMenu_Click(sender As Object, e As EventArgs)
        If tvwCircuits.SelectedNodes.Count > 0 Then
            For Each treeNode As TreeNodeAdv In tvwCircuits.SelectedNodes
                Dim fnode As FuelNode = treeNode.Tag
                If fnode.IsCircuit Then
                    If DirectCast(fnode.Tag, FuelSource).AlreadyExported = False Then 'Only saves it if not imported
                        ' Removing the old source and adding the new one moves this source to the
                        ' end of the project list, so its position changes on the next rebuild.
                        TheProject.Plantroom.FuelSources.Remove(fnode.Tag)
                        Dim fsource As New CustomFuelSource(sender.Tag) 'Replace with the custom source and add to project
                        TheProject.Plantroom.FuelSources.Add(fsource)
                        ' Children must be moved before Tag is replaced; otherwise they would stay
                        ' linked to the removed source, and the next rebuild would throw on a
                        ' stale source or send the item to the unassigned list.
                        For Each childNode As FuelNode In fnode.Nodes 'Converts the children to the new source
                            If childNode.CHPElec = True Then
                                childNode.Tag.ElecSource = fsource
                            Else
                                childNode.Tag.FuelSource = fsource
                            End If
                        Next
                        fnode.Tag = fsource
                        ' Imported makes SetCircuitType keep Tag.Name, so the node shows the
                        ' custom source's name rather than a type label.
                        fnode.SetCircuitType(tpdxEnums.FuelType.Imported, fnode.Tag.CO2Factor)
                    End If
                End If
            Next
        End If
        tvwCircuits.Refresh()
    End Sub

    Private Sub btnExpandZones_Click(sender As Object, e As EventArgs) Handles btnExpandComps.Click
        tvwComponents.ExpandAll()
    End Sub

    Private Sub btnCollapseZones_Click(sender As Object, e As EventArgs) Handles btnCollapseComps.Click
        tvwComponents.CollapseAll()
    End Sub

    ''' <summary>
    ''' Rebuilding takes in any project changes made elsewhere and collapses nothing, since
    ''' InitTrees ends with ExpandAll.
    ''' </summary>
    Private Sub btnRefreshZones_Click(sender As Object, e As EventArgs) Handles btnRefreshComps.Click
        InitTrees()
    End Sub

    ''' <summary>
    ''' Adds an Unassigned source straight to the model, without a full rebuild. ValidatePage
    ''' rejects the page until a real type is chosen.
    ''' </summary>
    Private Sub btnNewSys_Click(sender As Object, e As EventArgs) Handles btnNewCirc.Click
        Dim newSource As New FuelSource
        newSource.Name = rm.GetString("LBL_NewFuelSource")
        newSource.Type = tpdxEnums.FuelType.Unassigned
        TheProject.Plantroom.FuelSources.Add(newSource)


        Dim node As New FuelNode(True, newSource.Name, imgs.Images("fuelsrc"), newSource)
        ' For the Unassigned type, SetCircuitType renames both the node and the source to the
        ' Unassigned label, replacing the New Fuel Source name set just above.
        node.SetCircuitType(newSource.Type, newSource.CO2Factor)
        circuitModelField.Nodes.Add(node)
        tvwCircuits.Refresh()
    End Sub

    Private Sub btnRemSys_Click(sender As Object, e As EventArgs) Handles btnRemCirc.Click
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
    ''' Records the origin and sends the selected nodes; the DragEnter handlers check for the
    ''' read-only TreeNodeAdv collection this passes.
    ''' </summary>
    Private Sub tvwZones_ItemDrag(sender As Object, e As ItemDragEventArgs) Handles tvwComponents.ItemDrag
        dragSource = tvwComponents
        tvwComponents.DoDragDrop(tvwComponents.SelectedNodes, DragDropEffects.All)
    End Sub

    ''' <summary>
    ''' Accepts a node collection from either tree; dropping from the circuit tree onto itself moves
    ''' items between sources.
    ''' </summary>
    Private Sub tvwSystems_DragEnter(sender As Object, e As DragEventArgs) Handles tvwCircuits.DragEnter
        If (e.Data.GetDataPresent(GetType(System.Collections.ObjectModel.ReadOnlyCollection(Of TreeNodeAdv)))) Then
            e.Effect = DragDropEffects.Move
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    ''' <summary>
    ''' Links every dragged item to the fuel source under the drop point. If no source can be found
    ''' there, a new Unassigned source is created for them. The trees are then rebuilt from the
    ''' project.
    ''' </summary>
    Private Sub tvwSystems_DragDrop(sender As Object, e As DragEventArgs) Handles tvwCircuits.DragDrop
        Dim dragNodes As System.Collections.ObjectModel.ReadOnlyCollection(Of TreeNodeAdv) = e.Data.GetData(GetType(System.Collections.ObjectModel.ReadOnlyCollection(Of TreeNodeAdv)))

        Dim fsource As FuelSource = Nothing
        Try
            Dim dp As EDSL.Controls.Tree.DropPosition = tvwCircuits.DropPosition
            Dim fnode As FuelNode = DirectCast(dp.Node.Tag, FuelNode)
            ' A drop on an item node walks up to its owning root, so items can be dropped onto a
            ' source's child as well as onto the source itself.
            Do Until fnode.IsCircuit
                fnode = fnode.Parent
            Loop
            fsource = fnode.Tag
        Catch ex As Exception
        End Try
        If fsource Is Nothing Then
            fsource = New FuelSource
            fsource.Name = rm.GetString("LBL_NewFuelSource")
            fsource.Type = tpdxEnums.FuelType.Unassigned
            TheProject.Plantroom.FuelSources.Add(fsource)
        End If

        Dim dropped As New System.Collections.ObjectModel.Collection(Of Node)

        ' From the circuit tree, a dragged source contributes all its item children, and a dragged
        ' item contributes itself, so dragging a whole source moves all of its items to the
        ' target.
        If dragSource Is tvwCircuits Then
            For Each treeNode As TreeNodeAdv In dragNodes
                Dim Cnode As FuelNode = treeNode.Tag
                For Each chnode As FuelNode In Cnode.Nodes
                    If chnode.IsCircuit = False Then
                        dropped.Add(chnode)
                    End If
                Next
                If Not Cnode.IsCircuit Then dropped.Add(Cnode)
            Next
        Else 'Dragged from Components
            For Each treeNode As TreeNodeAdv In dragNodes
                Dim Cnode As Node = treeNode.Tag
                For Each compnode As Node In Cnode.Nodes
                    For Each spnode As Node In compnode.Nodes
                        If Not (spnode.Tag Is Nothing) Then dropped.Add(spnode)
                    Next
                    If Not compnode.Tag Is Nothing Then dropped.Add(compnode)
                Next
                If Not Cnode.Tag Is Nothing Then dropped.Add(Cnode)
            Next
        End If

        For Each fnode As FuelNode In dropped
            If fnode.CHPElec = True Then
                ' CHP electricity nodes change ElecSource, and every other node changes
                ' FuelSource; both writes are late bound on the tagged object.
                fnode.Tag.ElecSource = fsource
            Else
                fnode.Tag.FuelSource = fsource
            End If
        Next

        ' A source emptied by the move stays as an empty root; only its links to items changed.
        InitTrees() 'Regen the zone list

    End Sub

    Private Sub tvwSystems_ItemDrag(sender As Object, e As ItemDragEventArgs) Handles tvwCircuits.ItemDrag
        dragSource = tvwCircuits
        tvwCircuits.DoDragDrop(tvwCircuits.SelectedNodes, DragDropEffects.All)
    End Sub

    ''' <summary>
    ''' Only drags that started in the circuit tree are accepted, so dropping unassigned items back
    ''' onto their own tree does nothing.
    ''' </summary>
    Private Sub tvwZones_DragEnter(sender As Object, e As DragEventArgs) Handles tvwComponents.DragEnter
        If e.Data.GetDataPresent(GetType(System.Collections.ObjectModel.ReadOnlyCollection(Of TreeNodeAdv))) And dragSource Is tvwCircuits Then
            e.Effect = DragDropEffects.Move
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    ''' <summary>
    ''' Clears the source link of every dragged item, or of every child of a dragged source. The
    ''' sources themselves stay in the project, and the rebuild lists the items as unassigned.
    ''' </summary>
    Private Sub tvwZones_DragDrop(sender As Object, e As DragEventArgs) Handles tvwComponents.DragDrop
        Dim dragNodes As System.Collections.ObjectModel.ReadOnlyCollection(Of TreeNodeAdv) = e.Data.GetData(GetType(System.Collections.ObjectModel.ReadOnlyCollection(Of TreeNodeAdv)))
        Dim dropped As New System.Collections.ObjectModel.Collection(Of FuelNode)

        For Each treeNode As TreeNodeAdv In dragNodes
            Dim Cnode As FuelNode = treeNode.Tag
            For Each chnode As FuelNode In Cnode.Nodes
                If chnode.IsCircuit = False Then
                    dropped.Add(chnode)
                End If
            Next
            If Not Cnode.IsCircuit Then dropped.Add(Cnode)
        Next

        For Each fnode As FuelNode In dropped
            If fnode.CHPElec = True Then
                fnode.Tag.ElecSource = Nothing
            Else
                fnode.Tag.FuelSource = Nothing
            End If
        Next
        InitTrees() 'Regen the zone list
    End Sub

    ''' <summary>
    ''' Checks that all bits of kit have been assigned
    ''' </summary>
    Public Overrides Function ValidatePage() As Boolean
        ' Rebuilding first makes the checks see current data. In UKBRStudio it also auto-links
        ' items with no source, which can add default sources before the name checks below.
        Initialise()
        If LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Then
            ' Any root in the unassigned model is an item with no source.
            If componentModelField.Nodes.Count > 0 Then
                MsgBox(rm.GetString("STR_NotAllComponentsAppliedToAFuelSource"))
                Return False
            End If
            ' Every profile that still lacked a source would have been an unassigned root, and the
            ' check above would already have returned, so FuelSource is set on each profile
            ' reached here.
            For Each circuit As BaseCircuit In TheProject.Plantroom.Circuits
                For Each Comp As compBase In circuit.Components
                    Select Case Comp.ComponentType
                        Case tpdxEnums.ComponentType.Chiller
                            Dim chill As compChiller = Comp
                            For Each profile As compChillerProfile In chill.ChillerProfiles
                                Select Case profile.FuelSource.Type
                                    ' Chiller profiles may use only these five fuel types; for any
                                    ' other type the message lists the allowed ones and validation
                                    ' fails.
                                    Case tpdxEnums.FuelType.Biogas, tpdxEnums.FuelType.NaturalGas, tpdxEnums.FuelType.LPG, tpdxEnums.FuelType.FuelOil, tpdxEnums.FuelType.GridSuppliedElectricity
                                    Case Else
                                        MsgBox(rm.GetString("STR_ChillersMayOnlyBeAppliedTo") & vbCrLf & rm.GetString("LBL_Biogas") & vbCrLf & rm.GetString("LBL_GridSuppliedElectricity") & vbCrLf & rm.GetString("LBL_LPG") & vbCrLf & rm.GetString("LBL_NaturalGas") & vbCrLf & rm.GetString("LBL_Oil"))
                                        Return False
                                End Select
                            Next
                    End Select
                Next
            Next
        End If
        ' Names are compared exactly and case-sensitively, so "Coal" and "coal" pass, but two
        ' sources both renamed to the Coal label by SetCircuitType fail.
        Dim fuelNames As New List(Of String)

        For Each fuel As FuelSource In TheProject.Plantroom.FuelSources
            If fuelNames.Contains(fuel.Name) Then
                MsgBox(String.Format(rm.GetString("FMT_DuplicatedFuelSource"), fuel.Name))
                Return False
            Else
                fuelNames.Add(fuel.Name)
            End If
            ' Every source must have a type chosen, and an Imported source must also still be
            ' linked to its library object in TPDObject.
            If fuel.Type = tpdxEnums.FuelType.Unassigned Then
                MsgBox(rm.GetString("STR_FuelSourceDoesNotHaveATypeApplied"))
                Return False
            ElseIf fuel.Type = tpdxEnums.FuelType.Imported Then
                If fuel.TPDObject Is Nothing Then
                    MsgBox(rm.GetString("STR_FuelSourceNotFoundInLibraryCannotProceed"))
                    Return False
                End If
            End If
        Next

        Return True
    End Function

    Private Sub btnRemoveSystem_Click(sender As Object, e As EventArgs) Handles btnRemoveSystem.Click
        RemoveSystems()
    End Sub

    ''' <summary>
    ''' Shows mnuCircuits on right-click only when the selected node is a source. Any exception from
    ''' the check simply suppresses the menu.
    ''' </summary>
    Private Sub tvwCircuits_NodeMouseClick(sender As Object, e As TreeNodeAdvMouseEventArgs) Handles tvwCircuits.NodeMouseClick
        If e.Button = Windows.Forms.MouseButtons.Right Then
            If Not tvwCircuits.SelectedNode Is Nothing Then
                Try
                    If Not DirectCast(tvwCircuits.SelectedNode.Tag, CircuitNode).IsCircuit Then
                        Exit Sub
                    End If
                    mnuCircuits.Show(Cursor.Position.X, Cursor.Position.Y)
                Catch ex As Exception
                End Try

            End If
        End If
    End Sub

    ''' <summary>
    ''' Maps the first selected node to its owning source. With an empty selection, indexing throws
    ''' and the Catch clears the chosen source.
    ''' </summary>
    Private Sub tvwCircuits_SelectionChanged(sender As Object, e As EventArgs) Handles tvwCircuits.SelectionChanged
        Try
            Dim circNode As FuelNode = tvwCircuits.SelectedNodes(0).Tag
            If Not circNode.IsCircuit Then
                circNode = circNode.Parent
            End If
            Dim source As FuelSource = circNode.Tag
            SelectSource(source)
        Catch ex As Exception
            SelectSource(Nothing)
        End Try
    End Sub
    Private Sub SelectSource(source As FuelSource)
        selectedSource = Nothing
        If Not source Is Nothing Then selectedSource = source
    End Sub

    ''' <summary>
    ''' Detaches every item from each selected source, then removes each of those sources from the
    ''' project unless it is already exported. Exported sources stay in the project, but without
    ''' links to any item. The trees are then rebuilt.
    ''' </summary>
    Private Sub RemoveSystems()
        Dim selected = tvwCircuits.SelectedNodes
        Dim toremove As New System.Collections.ObjectModel.Collection(Of FuelNode)
        'Gets All Circuits in Selection
        For Each Item As TreeNodeAdv In selected
            Dim node As FuelNode = Item.Tag
            If Not node.IsCircuit Then
                ' A selected item stands for its parent source; the Contains check keeps a source
                ' listed once, even when both it and one of its children are selected.
                node = node.Parent
            End If
            If Not toremove.Contains(node) Then toremove.Add(node)
        Next

        For Each fnode As FuelNode In toremove
            Dim Current As FuelSource = fnode.Tag
            For Each Chnode As FuelNode In fnode.Nodes
                If Chnode.CHPElec = True Then
                    Chnode.Tag.ElecSource = Nothing
                Else
                    Chnode.Tag.FuelSource = Nothing
                End If
            Next
            If Not Current.AlreadyExported Then
                TheProject.Plantroom.FuelSources.Remove(Current)
            End If
        Next
        InitTrees()
    End Sub

    ''' <summary>
    ''' Shared handler for every fuel-type menu entry; it works out the chosen type from which item
    ''' raised the event. Items not listed fall back to Unassigned.
    ''' </summary>
    Private Sub BiomassToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles BiomassToolStripMenuItem.Click, BiogasToolStripMenuItem.Click, WasteHeatToolStripMenuItem.Click, NaturalGasToolStripMenuItem.Click, DualFuelAppliancesMineralWoodToolStripMenuItem.Click, LPGToolStripMenuItem.Click, FuelOilToolStripMenuItem.Click, AnthraciteToolStripMenuItem.Click, ManufacturedSmokelessFuelincCokeToolStripMenuItem.Click, CoalToolStripMenuItem.Click, GridSuppliedElectricityToolStripMenuItem.Click, GridDisplacedElectricityToolStripMenuItem.Click, CustomToolStripMenuItem.Click, UnassignToolStripMenuItem.Click, DistrictHeatingToolStripMenuItem.Click
        'Find fuel type selected
        Dim selectedType As tpdxEnums.FuelType = tpdxEnums.FuelType.Unassigned
        Select Case True
            Case sender Is WasteHeatToolStripMenuItem
                selectedType = tpdxEnums.FuelType.WasteHeat
            Case sender Is UnassignToolStripMenuItem
                selectedType = tpdxEnums.FuelType.Unassigned
            Case sender Is NaturalGasToolStripMenuItem
                selectedType = tpdxEnums.FuelType.NaturalGas
            Case sender Is ManufacturedSmokelessFuelincCokeToolStripMenuItem
                selectedType = tpdxEnums.FuelType.ManufacturedSmokelessFuel
            Case sender Is LPGToolStripMenuItem
                selectedType = tpdxEnums.FuelType.LPG
            Case sender Is GridSuppliedElectricityToolStripMenuItem
                selectedType = tpdxEnums.FuelType.GridSuppliedElectricity
            Case sender Is GridDisplacedElectricityToolStripMenuItem
                selectedType = tpdxEnums.FuelType.GridDisplacedElectricity
            Case sender Is FuelOilToolStripMenuItem
                selectedType = tpdxEnums.FuelType.FuelOil
            Case sender Is DualFuelAppliancesMineralWoodToolStripMenuItem
                selectedType = tpdxEnums.FuelType.MineralWood
            Case sender Is CustomToolStripMenuItem
                selectedType = tpdxEnums.FuelType.Custom
            Case sender Is CoalToolStripMenuItem
                selectedType = tpdxEnums.FuelType.Coal
            Case sender Is BiomassToolStripMenuItem
                selectedType = tpdxEnums.FuelType.Biomass
            Case sender Is BiogasToolStripMenuItem
                selectedType = tpdxEnums.FuelType.Biogas
            Case sender Is AnthraciteToolStripMenuItem
                selectedType = tpdxEnums.FuelType.Anthracite
            Case sender Is DistrictHeatingToolStripMenuItem
                selectedType = tpdxEnums.FuelType.DistrictHeating
            Case Else
                selectedType = tpdxEnums.FuelType.Unassigned
        End Select
        'Set all to this Fuel Type
        If tvwCircuits.SelectedNodes.Count > 0 Then
            For Each treeNode As TreeNodeAdv In tvwCircuits.SelectedNodes
                Dim fnode As FuelNode = treeNode.Tag
                If fnode.IsCircuit Then
                    ' Sets the type on the project source before SetCircuitType renames it. The
                    ' CO2 factor is passed through unchanged, so switching from Coal to LPG keeps
                    ' the old factor.
                    fnode.Tag.Type = selectedType
                    fnode.SetCircuitType(selectedType, fnode.Tag.CO2Factor)
                End If
            Next
        End If
        tvwCircuits.Refresh()

    End Sub

    Private Sub tvwCircuits_KeyDown(sender As Object, e As KeyEventArgs) Handles tvwCircuits.KeyDown
        ' Delete on the circuit tree removes the selected sources and detaches their items, the
        ' same as the Remove buttons and menu item.
        If e.KeyCode = Keys.Delete Then
            RemoveSystems()
        End If
    End Sub

    Private Sub RemoveToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RemoveToolStripMenuItem.Click
        RemoveSystems()
    End Sub

    ''' <summary>
    ''' Builds the panel and fills all localized captions, headers and menu texts.
    ''' </summary>
    Public Sub New()

        ' Sets the UI culture before InitializeComponent and the label assignments, since
        ' ResourceManager.GetString without a culture argument reads CurrentUICulture.
        Threading.Thread.CurrentThread.CurrentUICulture = Globalization.CultureInfo.GetCultureInfo(OurLanguage())

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        grpComponents.Text = rm.GetString("LBL_UnassignedComponents")
        ' Captions come from resources instead of designer text, so they follow the language
        ' chosen above.
        tvwComponents.Text = rm.GetString("LBL_UnassignedComponents")
        tcComps.Header = rm.GetString("LBL_Components")
        btnExpandComps.Text = rm.GetString("LBL_Expand")
        btnCollapseComps.Text = rm.GetString("LBL_Collapse")
        btnRefreshComps.Text = rm.GetString("LBL_Refresh")
        grpCircuits.Text = rm.GetString("LBL_FuelSources")
        btnNewCirc.ToolTipText = rm.GetString("LBL_AddAFuelSource")
        btnRemCirc.ToolTipText = rm.GetString("LBL_RemoveFuelSource")
        btnCircExpand.ToolTipText = rm.GetString("LBL_Expand")
        btnCircCollapse.ToolTipText = rm.GetString("LBL_Collapse")
        btnCircRefresh.ToolTipText = rm.GetString("LBL_Refresh")
        tvwCircuits.Text = rm.GetString("LBL_Systems")
        tcCircName.Header = rm.GetString("LBL_SourceName")
        tcCircType.Header = rm.GetString("LBL_Type")
        tcCO2.Header = rm.GetString("LBL_CO2FactorKGKWH")
        BiomassToolStripMenuItem.Text = rm.GetString("LBL_Biomass")
        BiogasToolStripMenuItem.Text = rm.GetString("LBL_Biogas")
        WasteHeatToolStripMenuItem.Text = rm.GetString("LBL_WasteHeat")
        NaturalGasToolStripMenuItem.Text = rm.GetString("LBL_NaturalGas")
        DualFuelAppliancesMineralWoodToolStripMenuItem.Text = rm.GetString("LBL_DualFuelAppliancesMineralAndWood")
        LPGToolStripMenuItem.Text = rm.GetString("LBL_LPG")
        FuelOilToolStripMenuItem.Text = rm.GetString("LBL_FuelOil")
        AnthraciteToolStripMenuItem.Text = rm.GetString("LBL_Anthracite")
        ManufacturedSmokelessFuelincCokeToolStripMenuItem.Text = rm.GetString("LBL_ManufacturedSmokelessFuelIncCoke")
        CoalToolStripMenuItem.Text = rm.GetString("LBL_Coal")
        GridSuppliedElectricityToolStripMenuItem.Text = rm.GetString("LBL_GridSuppliedElectricity")
        GridDisplacedElectricityToolStripMenuItem.Text = rm.GetString("LBL_GridDisplacedElectricity")
        DistrictHeatingToolStripMenuItem.Text = rm.GetString("LBL_DistrictHeating")
        CustomToolStripMenuItem.Text = rm.GetString("LBL_Custom")
        UnassignToolStripMenuItem.Text = rm.GetString("LBL_Unassign")
        btnRemoveSystem.Text = rm.GetString("LBL_Remove")
        RemoveToolStripMenuItem.Text = rm.GetString("LBL_Remove")
    End Sub

End Class
