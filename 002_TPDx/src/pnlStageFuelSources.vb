' Builds and edits the link between a plant room's energy consumers and its fuel sources through
' two trees. One tree holds the fuel sources with their consumers as children; the other holds the
' consumers that have no source. InitTrees reads the project, makes a FuelNode for each source and
' each consumer, and files each consumer under its source's node through a local dictionary,
' filling in default sources when LCUKBR holds. Drag and drop and removal write FuelSource or
' ElecSource on the model objects held in node tags and then rebuild both trees. The type menu and
' custom menu instead change the selected source nodes in place and only refresh. ValidatePage
' rebuilds once more and checks assignments and sources before the page may be left.
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Collections.ObjectModel
Imports EDSL.Controls.Tree.NodeControls
Imports EDSL.Controls.Tree

Partial Public Class pnlStageFuelSources

    ''' <summary>
    ''' Tree node used in both trees. IsCircuit is True for fuel source nodes, whose Tag is a
    ''' FuelSource, and False for consumer nodes, whose Tag is the model object that carries
    ''' FuelSource or ElecSource. The panel sets those members late bound through Tag, so every
    ''' consumer tag must expose them.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(False)> _
    Private Class FuelNode
        Inherits Node
        ''' <summary>
        ''' A node built this way counts as a consumer node, since isCircuitField keeps its default
        ''' of False.
        ''' </summary>
        Public Sub New()

        End Sub
        ''' <summary>
        ''' The flag chosen here cannot change later, because IsCircuit is read only and no other
        ''' member writes isCircuitField.
        ''' </summary>
        Public Sub New(ByVal iscirc As Boolean)
            isCircuitField = iscirc
        End Sub
        ''' <summary>
        ''' True only on the electricity-side node of a CHP component. That node shares its Tag with
        ''' the fuel-side node, so drop, remove and custom-menu handlers use this flag to write
        ''' ElecSource instead of FuelSource.
        ''' </summary>
        Private chpElecField As Boolean
        Public Property CHPElec As Boolean
            Get
                Return chpElecField
            End Get
            Set(ByVal value As Boolean)
                chpElecField = value
            End Set
        End Property
        ''' <summary>
        ''' Constructor used throughout the panel: the name becomes the displayed text, and obj
        ''' becomes the Tag that handlers later write source references into.
        ''' </summary>
        Public Sub New(ByVal iscirc As Boolean, ByVal name As String, ByVal img As Drawing.Image, ByVal obj As Object)
            isCircuitField = iscirc
            Me.Text = name
            Me.Image = img
            Me.Tag = obj
        End Sub

        ''' <summary>
        ''' Alias of Text, used as the key when the first column of the source tree is sorted.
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
        ''' The getter gives the stored factor as text for source nodes and an empty string for
        ''' consumer nodes, so consumer rows show no factor.
        ''' </summary>
        Public Property CO2Factor As String
            Get
                If IsCircuit Then
                    Return CO2FactorField.ToString
                End If
                Return ""
            End Get
            Set(value As String)
                ' Edits are kept only for grid supplied and grid displaced electricity. For any
                ' other type, or for text that does not parse as a Double in the current culture,
                ' the value is silently dropped. For example, "0.5" on a grid supplied source sets
                ' both the node and its FuelSource to 0.5.
                Select Case typeField
                    Case tpdxEnums.FuelType.GridDisplacedElectricity, tpdxEnums.FuelType.GridSuppliedElectricity
                        Dim dvalue As Double = 0
                        If (Double.TryParse(value, dvalue)) Then
                            Me.CO2FactorField = dvalue
                            ' Writing to the FuelSource in Tag keeps the model in step with what
                            ' the cell shows; the cast means this only works on source nodes.
                            CType(Me.Tag, FuelSource).CO2Factor = dvalue
                        End If
                    Case Else

                End Select
            End Set
        End Property

        ''' <summary>
        ''' Localised label for the stored fuel type, looked up only for source nodes. Consumer
        ''' nodes, and any type without a case, give an empty string. SetCircuitType and the Type
        ''' column sort both read this.
        ''' </summary>
        Public ReadOnly Property Type As String
            Get
                Dim t As String = ""
                If IsCircuit Then

                    Select Case typeField
                        Case tpdxEnums.FuelType.Anthracite
                            t = tpdxGlobals.RM.GetString("LBL_Anthracite")
                        Case tpdxEnums.FuelType.Biogas
                            t = tpdxGlobals.RM.GetString("LBL_Biogas")
                        Case tpdxEnums.FuelType.Biomass
                            t = tpdxGlobals.RM.GetString("LBL_Biomass")
                        Case tpdxEnums.FuelType.Coal
                            t = tpdxGlobals.RM.GetString("LBL_Coal")
                        Case tpdxEnums.FuelType.FuelOil
                            t = tpdxGlobals.RM.GetString("LBL_FuelOil")
                        Case tpdxEnums.FuelType.GridDisplacedElectricity
                            t = tpdxGlobals.RM.GetString("LBL_GridDisplacedElectricity")
                        Case tpdxEnums.FuelType.GridSuppliedElectricity
                            t = tpdxGlobals.RM.GetString("LBL_GridSuppliedElectricity")
                        Case tpdxEnums.FuelType.LPG
                            t = tpdxGlobals.RM.GetString("LBL_LPG")
                        Case tpdxEnums.FuelType.ManufacturedSmokelessFuel
                            t = tpdxGlobals.RM.GetString("LBL_ManufacturedSmokelessFuelIncCoke")
                        Case tpdxEnums.FuelType.MineralWood
                            t = tpdxGlobals.RM.GetString("LBL_DualFuelAppliancesMineralAndWood")
                        Case tpdxEnums.FuelType.NaturalGas
                            t = tpdxGlobals.RM.GetString("LBL_NaturalGas")
                        Case tpdxEnums.FuelType.WasteHeat
                            t = tpdxGlobals.RM.GetString("LBL_WasteHeat")
                        Case tpdxEnums.FuelType.DistrictHeating
                            t = tpdxGlobals.RM.GetString("LBL_DistrictHeating")
                        Case tpdxEnums.FuelType.Unassigned
                            t = tpdxGlobals.RM.GetString("LBL_Unassigned")

                        Case tpdxEnums.FuelType.Custom
                            t = tpdxGlobals.RM.GetString("LBL_Custom")
                        Case tpdxEnums.FuelType.Imported
                            t = tpdxGlobals.RM.GetString("LBL_Imported")
                        Case Else

                    End Select
                End If
                Return t
            End Get
        End Property
        ''' <summary>
        ''' Stores the type and factor shown by the columns, then renames both the node and its
        ''' FuelSource. For every type except Imported, the name becomes the type's label. So a
        ''' source named by the user, once given type Coal, carries the LBL_Coal text, and two
        ''' sources of the same type end up with equal names. An Imported source instead keeps the
        ''' name of its FuelSource.
        ''' </summary>
        Public Sub SetCircuitType(ftype As tpdxEnums.FuelType, factor As Double)
            typeField = ftype
            CO2FactorField = factor
            If ftype <> tpdxEnums.FuelType.Imported Then

                ' Tag.Name is reached late bound. Any failure there, such as a Tag of Nothing, is
                ' swallowed, and by then Text may already hold the new label.
                Try
                    Me.Text = Type
                    Me.Tag.Name = Type
                Catch ex As Exception

                End Try
            Else
                ' Imported sources show the name of the FuelSource in Tag rather than a type
                ' label.
                Try
                    Me.Text = Me.Tag.Name
                Catch ex As Exception

                End Try
            End If
        End Sub
        ''' <summary>
        ''' Fuel type behind the Type column and the CO2Factor edit rule; only SetCircuitType sets
        ''' it.
        ''' </summary>
        Private typeField As tpdxEnums.FuelType
        ''' <summary>
        ''' Factor shown in the third column. SetCircuitType sets it, and the CO2Factor setter
        ''' updates it for grid electricity sources.
        ''' </summary>
        Private CO2FactorField As Double
        Private isCircuitField As Boolean
        Public ReadOnly Property IsCircuit() As Boolean
            Get
                Return isCircuitField
            End Get
        End Property
    End Class
    ''' <summary>
    ''' Project whose plant room this panel reads and edits. Initialise sets it, and InitTrees and
    ''' every handler depend on it being set.
    ''' </summary>
    Private TheProject As Model
    ''' <summary>
    ''' Model behind tvwComponents: consumers with no fuel source. Under LCUKBR, ValidatePage fails
    ''' while any node remains here.
    ''' </summary>
    Private componentModelField As TreeModel = New TreeModel
    ''' <summary>
    ''' Model behind tvwCircuits: one root node per visible fuel source, with that source's
    ''' consumers as children.
    ''' </summary>
    Private circuitModelField As TreeModel = New TreeModel
    ''' <summary>
    ''' Chooses the context menu, enables or disables the Custom type, rebuilds both trees and
    ''' selects the first source if nothing is selected. Returns True whenever it runs to the end.
    ''' </summary>
    Public Overrides Function Initialise(ByVal proj As Model) As Boolean
        TheProject = proj

        ' The custom client gets mnuCustom, whose entries are library fuel sources; other clients
        ' get mnuCircuits, which lists the fixed fuel types.
        If tpdxGlobals.LaunchClient = TPDCORE.Client.CustomBELDAVIA Then
            tvwCircuits.ContextMenuStrip = mnuCustom
            ' CustomPopulated is a global flag, so the library entries are built once per process
            ' rather than on every call.
            If Not tpdxGlobals.CustomPopulated Then
                Dim it As Integer

                ' Earlier library entries are recognised by a non-Nothing Tag. The loop walks
                ' backwards so RemoveAt does not shift indexes that are still to be visited.
                For it = mnuCustom.Items.Count - 1 To 0 Step -1
                    If mnuCustom.Items.Item(it).Tag IsNot Nothing Then
                        mnuCustom.Items.RemoveAt(it)
                    End If
                Next
                For Each fuelsrc As TPD.FuelSource In tpdxGlobals.CustomFuelSources

                    Dim menuItem As New ToolStripMenuItem()
                    menuItem.Name = fuelsrc.Name
                    menuItem.Text = fuelsrc.Name
                    menuItem.Tag = fuelsrc
                    ' All library entries share CustomContextMenu_Click, which reads the chosen
                    ' library source back from sender.Tag.
                    AddHandler menuItem.Click, AddressOf CustomContextMenu_Click

                    ' Each entry goes just before ToolStripSeparator2, so the entries keep the
                    ' order of CustomFuelSources and stay above the separator.
                    mnuCustom.Items.Insert(mnuCustom.Items.IndexOf(ToolStripSeparator2), menuItem)
                Next
                tpdxGlobals.CustomPopulated = True
            End If

        Else
            tvwCircuits.ContextMenuStrip = mnuCircuits
        End If
        Dim isuk As Boolean = False
        If tpdxMisc.LCUKBR Then
            isuk = True
        End If
        ' The Custom fuel type is offered only when LCUKBR is False.
        CustomToolStripMenuItem.Enabled = Not isuk
        InitTrees()
        Try

        ' If the tree has no sources, Children(0) throws and the selection is left empty.
        If tvwCircuits.SelectedNode Is Nothing Then
            tvwCircuits.SelectedNode = tvwCircuits.Root.Children(0)
        End If
        Catch ex As Exception

        End Try
        Return True
    End Function
    ''' <summary>
    ''' Rebuilds both models from the project in a fixed order. Fuel sources come first, so dict can
    ''' find each consumer's source node; then come electric groups, fuel groups, renewables and
    ''' circuit components. Under LCUKBR, unassigned consumers get default sources here. Any source
    ''' that has to be created is added to the project as well as to the tree, so a rebuild can
    ''' change the model.
    ''' </summary>
    Private Sub InitTrees()
        ' Maps each FuelSource placed in the tree to its node. A consumer whose source is not a
        ' key here cannot be placed, and the component branches then treat it as unassigned.
        Dim dict As New Dictionary(Of FuelSource, FuelNode)
        componentModelField.Nodes.Clear()
        circuitModelField.Nodes.Clear()
        'All fuel sources
        For Each fs As FuelSource In TheProject.Plantroom.FuelSources
            ' SetCircuitType renames every non-Imported source to its type label, so each rebuild
            ' overwrites such names in the model.
            Dim fsNode As New FuelNode(True, fs.Name, imgs.Images("fuelsrc"), fs)
            fsNode.SetCircuitType(fs.Type, fs.CO2Factor)
            circuitModelField.Nodes.Add(fsNode)
            dict.Add(fs, fsNode)
        Next


        'All elec groups        
        For Each ap As ElecGroup In TheProject.Plantroom.ElectricGroups
            ' Groups flagged AlreadyExported are left out of both trees.
            If Not ap.AlreadyExported Then
                Dim apNode As New FuelNode(False, ap.Name, imgs.Images("elec"), ap)
                If ap.FuelSource Is Nothing Then
                    ' Under LCUKBR, an electric group with no source gets the last grid supplied
                    ' electricity source in the list, because the loop does not stop at the first
                    ' match. A new one is created and added to the project only when none exists.
                    If LCUKBR() Then
                        Dim f As FuelSource = Nothing
                        For Each fs As FuelSource In TheProject.Plantroom.FuelSources
                            If fs.Type = tpdxEnums.FuelType.GridSuppliedElectricity Then
                                f = fs
                            End If
                        Next
                        If f Is Nothing Then
                            f = New FuelSource
                            f.Name = RM.GetString("LBL_GridSuppliedElectricity")
                            f.Type = tpdxEnums.FuelType.GridSuppliedElectricity
                            TheProject.Plantroom.FuelSources.Add(f)
                            Dim ffNode As New FuelNode(True, f.Name, imgs.Images("fuelsrc"), f)
                            ffNode.SetCircuitType(f.Type, f.CO2Factor)
                            circuitModelField.Nodes.Add(ffNode)
                            dict.Add(f, ffNode)
                        End If
                        ' Written to the model, not only to the tree, so the group stays assigned
                        ' after this rebuild and in later checks.
                        ap.FuelSource = f
                        dict(ap.FuelSource).Nodes.Add(apNode)
                    Else
                        ' Outside LCUKBR, the group stays in the unassigned tree.
                        componentModelField.Nodes.Add(apNode)
                    End If
                Else
                    dict(ap.FuelSource).Nodes.Add(apNode)
                End If

            End If
        Next
        'All fuel groups
        For Each fg As FuelGroup In TheProject.Plantroom.FuelGroups
            If Not fg.AlreadyExported Then
                Dim fgNode As New FuelNode(False, fg.Name, imgs.Images("blr"), fg)
                If fg.FuelSource Is Nothing Then
                    ' Under LCUKBR an unassigned fuel group takes the last fuel source in the
                    ' list that is not grid electricity. A natural gas source is created only when
                    ' there is no such source.
                    If LCUKBR Then
                        Dim f As FuelSource = Nothing
                        For Each fs As FuelSource In TheProject.Plantroom.FuelSources
                            If fs.Type <> tpdxEnums.FuelType.GridSuppliedElectricity AndAlso fs.Type <> tpdxEnums.FuelType.GridDisplacedElectricity Then
                                f = fs
                            End If
                        Next
                        If f Is Nothing Then
                            f = New FuelSource
                            f.Name = RM.GetString("LBL_NaturalGas")
                            f.Type = tpdxEnums.FuelType.NaturalGas
                            TheProject.Plantroom.FuelSources.Add(f)
                            Dim ffNode As New FuelNode(True, f.Name, imgs.Images("fuelsrc"), f)
                            ffNode.SetCircuitType(f.Type, f.CO2Factor)
                            circuitModelField.Nodes.Add(ffNode)
                            dict.Add(f, ffNode)
                        End If
                        ' The chosen default is stored on the group itself, so it persists beyond
                        ' this rebuild.
                        fg.FuelSource = f
                        dict(fg.FuelSource).Nodes.Add(fgNode)
                    Else
                        componentModelField.Nodes.Add(fgNode)
                    End If
                Else
                    dict(fg.FuelSource).Nodes.Add(fgNode)
                End If
            End If
        Next
        'All renewables
        For Each ren As Renewable In TheProject.Plantroom.Renewables
            ' Only PV panels and turbines are shown. For any other renewable type, apNode stays
            ' Nothing and the renewable is skipped. Unlike the groups, renewables are not filtered
            ' by AlreadyExported.
            Dim apNode As FuelNode = Nothing
            Dim f As FuelSource = Nothing
            Select Case ren.Type
                Case tpdxEnums.RenewableType.PV
                    f = CType(ren, PVPanel).FuelSource
                    apNode = New FuelNode(False, tpdxMisc.FmtStr("FMT_PVPanelName", ren.Name), imgs.Images("elec"), ren)
                Case tpdxEnums.RenewableType.Turbine
                    f = CType(ren, Turbine).FuelSource
                    apNode = New FuelNode(False, tpdxMisc.FmtStr("FMT_TurbineName", ren.Name), imgs.Images("elec"), ren)

            End Select
            If apNode IsNot Nothing Then
                If f Is Nothing Then
                    ' Under LCUKBR, the default is the last grid displaced electricity source,
                    ' created when missing. Such sources and their consumers are later dropped
                    ' from view by the pass after the component loop.
                    If LCUKBR() Then
                        For Each fs As FuelSource In TheProject.Plantroom.FuelSources
                            If fs.Type = tpdxEnums.FuelType.GridDisplacedElectricity Then
                                f = fs
                            End If
                        Next
                        If f Is Nothing Then
                            f = New FuelSource
                            f.Name = RM.GetString("LBL_GridDisplacedElectricity")
                            f.Type = tpdxEnums.FuelType.GridDisplacedElectricity
                            TheProject.Plantroom.FuelSources.Add(f)
                            Dim ffNode As New FuelNode(True, f.Name, imgs.Images("fuelsrc"), f)
                            ffNode.SetCircuitType(f.Type, f.CO2Factor)
                            circuitModelField.Nodes.Add(ffNode)
                            dict.Add(f, ffNode)
                        End If
                        ' FuelSource is set late bound on the PVPanel or Turbine held in Tag.
                        apNode.Tag.FuelSource = f
                        dict(f).Nodes.Add(apNode)
                    Else
                        'Old mode, only create "new" displaced in UK/BR
                        For Each fs As FuelSource In TheProject.Plantroom.FuelSources
                            ' Outside LCUKBR, the project is searched for the first source whose
                            ' name contains the LBL_Displaced text, with both sides compared in
                            ' lower case.
                            If fs.Name.ToLower.Contains(LCase(RM.GetString("LBL_Displaced"))) Then
                                f = fs
                                Exit For
                            End If
                        Next
                        ' If no project source matches, a new FuelSource is built from the first
                        ' library source whose name matches and is added to the project. If none
                        ' matches either, the renewable stays unassigned.
                        If f Is Nothing Then
                            For Each fs As TPD.FuelSource In tpdxGlobals.CustomFuelSources
                                If (fs.Name.ToLower.Contains(LCase(RM.GetString("LBL_Displaced")))) Then
                                    f = New FuelSource(fs, True)
                                    TheProject.Plantroom.FuelSources.Add(f)
                                    Exit For
                                End If
                            Next
                        End If
                        If f IsNot Nothing Then
                            ' A source taken from the library is new to this rebuild, so it has no
                            ' node yet and gets one here.
                            If Not dict.ContainsKey(f) Then
                                Dim ffNode As New FuelNode(True, f.Name, imgs.Images("fuelsrc"), f)
                                ffNode.SetCircuitType(f.Type, f.CO2Factor)
                                circuitModelField.Nodes.Add(ffNode)
                                dict.Add(f, ffNode)
                            End If
                            apNode.Tag.FuelSource = f
                            dict(f).Nodes.Add(apNode)
                        Else
                            componentModelField.Nodes.Add(apNode)
                        End If


                    End If
                Else

                    dict(f).Nodes.Add(apNode)
                End If
            End If
        Next
        'All components        
        For Each circ As BaseCircuit In TheProject.Plantroom.Circuits
            For Each comp As compBase In circ.Components
                Select Case comp.ComponentType
                    Case tpdxEnums.ComponentType.CHP
                        ' A CHP gives two nodes that share its Tag: compChpNode for its fuel
                        ' input, placed by FuelSource, and compElecNode with CHPElec set, placed
                        ' by ElecSource.
                        Dim c As compCHP = comp
                        Dim compChpNode As New FuelNode(False, circ.Name & " - " & c.Name, imgs.Images("blr"), c)
                        Dim compElecNode As New FuelNode(False, circ.Name & " - " & c.Name, imgs.Images("elec"), c)
                        compElecNode.CHPElec = True
                        If c.FuelSource Is Nothing Then
                            componentModelField.Nodes.Add(compChpNode)
                        Else
                            ' If FuelSource is not a key of dict, the indexer throws. The
                            ' reference is then cleared and the component goes to the unassigned
                            ' tree.
                            Try
                                dict(c.FuelSource).Nodes.Add(compChpNode)
                            Catch ex As Exception
                                c.FuelSource = Nothing
                                componentModelField.Nodes.Add(compChpNode)
                            End Try

                        End If

                        If c.ElecSource Is Nothing Then

                            ' Under LCUKBR, the electricity side is linked to the last grid
                            ' displaced source, which is created when missing. In that branch
                            ' compElecNode is added to neither tree.
                            If LCUKBR() Then
                                For Each fs As FuelSource In TheProject.Plantroom.FuelSources
                                    If fs.Type = tpdxEnums.FuelType.GridDisplacedElectricity Then
                                        c.ElecSource = fs
                                    End If
                                Next
                                If c.ElecSource Is Nothing Then
                                    Dim f As New FuelSource
                                    f.Name = RM.GetString("LBL_GridDisplacedElectricity")
                                    f.Type = tpdxEnums.FuelType.GridDisplacedElectricity
                                    TheProject.Plantroom.FuelSources.Add(f)
                                    Dim ffNode As New FuelNode(True, f.Name, imgs.Images("fuelsrc"), f)
                                    ffNode.SetCircuitType(f.Type, f.CO2Factor)
                                    c.ElecSource = f
                                    circuitModelField.Nodes.Add(ffNode)
                                    dict.Add(c.ElecSource, ffNode)
                                End If

                            Else
                                ' Outside LCUKBR, the electricity side stays in the unassigned
                                ' tree.
                                componentModelField.Nodes.Add(compElecNode)
                            End If
                        Else
                            dict(c.ElecSource).Nodes.Add(compElecNode)
                        End If
                    Case tpdxEnums.ComponentType.Boiler
                        Dim c As compBoiler = comp
                        ' Boilers are assigned per profile: one node per boiler profile, each with
                        ' its own FuelSource.
                        For Each cb As compBoilerProfile In c.BoilerProfiles
                            Dim boilNode As New FuelNode(False, circ.Name & " - " & c.Name & ": " & cb.Name, imgs.Images("blr"), cb)
                            If cb.FuelSource Is Nothing Then
                                componentModelField.Nodes.Add(boilNode)
                            Else
                                Try
                                    dict(cb.FuelSource).Nodes.Add(boilNode)
                                Catch ex As Exception
                                    cb.FuelSource = Nothing
                                    componentModelField.Nodes.Add(boilNode)
                                End Try
                            End If

                        Next
                    Case tpdxEnums.ComponentType.ASHP
                        Dim c As compAirSourceHeatPump = comp
                        Dim compNode As New FuelNode(False, circ.Name & " - " & c.Name, imgs.Images("ashp"), c)
                        If c.FuelSource Is Nothing Then
                            componentModelField.Nodes.Add(compNode)
                        Else
                            Try
                                dict(c.FuelSource).Nodes.Add(compNode)
                            Catch ex As Exception
                                c.FuelSource = Nothing
                                componentModelField.Nodes.Add(compNode)
                            End Try

                        End If
                    Case tpdxEnums.ComponentType.WSHP
                        Dim c As compWaterSourceHeatPump = comp
                        Dim compNode As New FuelNode(False, circ.Name & " - " & c.Name, imgs.Images("wshp"), c)
                        If c.FuelSource Is Nothing Then
                            componentModelField.Nodes.Add(compNode)
                        Else
                            Try
                                dict(c.FuelSource).Nodes.Add(compNode)
                            Catch ex As Exception
                                c.FuelSource = Nothing
                                componentModelField.Nodes.Add(compNode)
                            End Try

                        End If
                    Case tpdxEnums.ComponentType.DryCooler
                        Dim c As compDryCooler = comp
                        Dim compNode As New FuelNode(False, circ.Name & " - " & c.Name, imgs.Images("dc"), c)
                        If c.FuelSource Is Nothing Then
                            componentModelField.Nodes.Add(compNode)
                        Else
                            Try
                                dict(c.FuelSource).Nodes.Add(compNode)
                            Catch ex As Exception
                                c.FuelSource = Nothing
                                componentModelField.Nodes.Add(compNode)
                            End Try

                        End If
                    Case tpdxEnums.ComponentType.CoolingTower
                        Dim c As compCoolingTower = comp
                        Dim compNode As New FuelNode(False, circ.Name & " - " & c.Name, imgs.Images("ct"), c)
                        If c.FuelSource Is Nothing Then
                            componentModelField.Nodes.Add(compNode)
                        Else
                            Try
                                dict(c.FuelSource).Nodes.Add(compNode)
                            Catch ex As Exception
                                c.FuelSource = Nothing
                                componentModelField.Nodes.Add(compNode)
                            End Try

                        End If

                    Case tpdxEnums.ComponentType.Chiller
                        Dim c As compChiller = comp
                        ' Chillers are also assigned per profile, with one node per chiller
                        ' profile.
                        For Each cc As compChillerProfile In c.ChillerProfiles
                            Dim compNode As New FuelNode(False, circ.Name & " - " & c.Name & ": " & cc.Name, imgs.Images("chlr"), cc)
                            If cc.FuelSource Is Nothing Then
                                componentModelField.Nodes.Add(compNode)
                            Else
                                Try
                                    dict(cc.FuelSource).Nodes.Add(compNode)
                                Catch ex As Exception
                                    cc.FuelSource = Nothing
                                    componentModelField.Nodes.Add(compNode)
                                End Try

                            End If
                        Next
                    Case tpdxEnums.ComponentType.WSChiller
                        Dim c As compWSChiller = comp
                        Dim compNode As New FuelNode(False, circ.Name & " - " & c.Name, imgs.Images("chlr"), c)
                        If c.FuelSource Is Nothing Then
                            componentModelField.Nodes.Add(compNode)
                        Else
                            Try
                                dict(c.FuelSource).Nodes.Add(compNode)
                            Catch ex As Exception
                                c.FuelSource = Nothing
                                componentModelField.Nodes.Add(compNode)
                            End Try

                        End If
                    Case tpdxEnums.ComponentType.Pump
                        Dim c As compPump = comp
                        Dim compNode As New FuelNode(False, circ.Name & " - " & c.Name, imgs.Images("pump"), c)
                        If c.FuelSource Is Nothing Then
                            ' Under LCUKBR, an unassigned pump gets the last grid supplied
                            ' electricity source, which is created when missing.
                            If LCUKBR() Then
                                Dim f As FuelSource = Nothing
                                For Each fs As FuelSource In TheProject.Plantroom.FuelSources
                                    If fs.Type = tpdxEnums.FuelType.GridSuppliedElectricity Then
                                        f = fs
                                    End If
                                Next
                                If f Is Nothing Then
                                    f = New FuelSource
                                    f.Name = RM.GetString("LBL_GridSuppliedElectricity")
                                    f.Type = tpdxEnums.FuelType.GridSuppliedElectricity
                                    TheProject.Plantroom.FuelSources.Add(f)
                                    Dim ffNode As New FuelNode(True, f.Name, imgs.Images("fuelsrc"), f)
                                    ffNode.SetCircuitType(f.Type, f.CO2Factor)
                                    circuitModelField.Nodes.Add(ffNode)
                                    dict.Add(f, ffNode)
                                End If
                                c.FuelSource = f
                            End If

                        End If

                        ' Outside LCUKBR this can run with FuelSource still Nothing. Indexing a
                        ' Dictionary with Nothing throws, so that case and an unknown source both
                        ' end in the unassigned tree with the reference cleared.
                        Try
                            dict(c.FuelSource).Nodes.Add(compNode)
                        Catch ex As Exception
                            c.FuelSource = Nothing
                            componentModelField.Nodes.Add(compNode)
                        End Try

                End Select

            Next
        Next

        ' Grid displaced electricity sources are removed from view together with their children,
        ' so consumers linked to them appear in neither tree. The walk runs backwards so removals
        ' do not skip nodes.
        For i As Integer = circuitModelField.Nodes.Count - 1 To 0 Step -1
            Dim fsnode As FuelNode = circuitModelField.Nodes.Item(i)
            If CType(fsnode.Tag, FuelSource).Type = tpdxEnums.FuelType.GridDisplacedElectricity Then
                circuitModelField.Nodes.Remove(fsnode)
            End If
        Next

        tvwComponents.Model = componentModelField
        tvwCircuits.Model = circuitModelField
        ' Sort markers return to None because the rebuilt trees are in model order, not sorted
        ' order. The next column click therefore starts with an ascending sort.
        For Each col As TreeColumn In tvwComponents.Columns
            col.SortOrder = SortOrder.None
        Next
        For Each col As TreeColumn In tvwCircuits.Columns
            col.SortOrder = SortOrder.None
        Next

        tvwComponents.CollapseAll()
        tvwCircuits.CollapseAll()

    End Sub

    ''' <summary>
    ''' Replaces each selected source that is not AlreadyExported with a new FuelSource built from
    ''' the library source in the clicked item's Tag. The old source leaves the project and the new
    ''' one joins it. Every child's consumer is pointed at the new source, using ElecSource for CHP
    ''' electricity nodes, and the node is retyped as Imported. Selected consumer nodes are skipped.
    ''' The tree is only refreshed, not rebuilt.
    ''' </summary>
    Private Sub CustomContextMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If tvwCircuits.SelectedNodes.Count > 0 Then
            For Each tn As TreeNodeAdv In tvwCircuits.SelectedNodes
                Dim targFSNode As FuelNode = tn.Tag
                If targFSNode.IsCircuit AndAlso Not CType(targFSNode.Tag, FuelSource).AlreadyExported Then
                    TheProject.Plantroom.FuelSources.Remove(CType(targFSNode.Tag, FuelSource))
                    Dim newObj As New FuelSource(sender.Tag, True)
                    TheProject.Plantroom.FuelSources.Add(newObj)
                    For Each nd As pnlStageFuelSources.FuelNode In targFSNode.Nodes
                        If nd.CHPElec Then
                            nd.Tag.ElecSource = newObj
                        Else
                            nd.Tag.FuelSource = newObj
                        End If
                    Next
                    ' Tag must change before SetCircuitType, because for Imported it takes the
                    ' node text from Tag.Name.
                    targFSNode.Tag = newObj
                    targFSNode.SetCircuitType(tpdxEnums.FuelType.Imported, targFSNode.Tag.CO2Factor)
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
    ''' Discards the current tree state and rebuilds it from the project; under LCUKBR this also
    ''' fills in default sources.
    ''' </summary>
    Private Sub btnRefreshZones_Click(sender As Object, e As EventArgs) Handles btnRefreshComps.Click
        InitTrees()
    End Sub

    ''' <summary>
    ''' Adds a source of type Unassigned. Because SetCircuitType renames non-Imported sources, the
    ''' LBL_NewFuelSource name set here is replaced at once by the Unassigned label. ValidatePage
    ''' rejects the source until a type is chosen.
    ''' </summary>
    Private Sub btnNewSys_Click(sender As Object, e As EventArgs) Handles btnNewCirc.Click
        Dim newFuelSource As New FuelSource
        newFuelSource.Name = RM.GetString("LBL_NewFuelSource")
        newFuelSource.Type = tpdxEnums.FuelType.Unassigned
        TheProject.Plantroom.FuelSources.Add(newFuelSource)
        Dim fsNode As New FuelNode(True, newFuelSource.Name, imgs.Images("fuelsrc"), newFuelSource)
        fsNode.SetCircuitType(newFuelSource.Type, newFuelSource.CO2Factor)
        ' Only this tree changes now; the source becomes a dict key for placing consumers at the
        ' next rebuild.
        circuitModelField.Nodes.Add(fsNode)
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
    ''' Tree that started the current drag, set by each ItemDrag handler. tvwZones_DragEnter reads
    ''' it so that tvwComponents accepts drops from tvwCircuits only.
    ''' </summary>
    Private dragSource As TreeViewAdv

    ''' <summary>
    ''' The payload is the ReadOnlyCollection of TreeNodeAdv that both DragEnter handlers test for.
    ''' </summary>
    Private Sub tvwZones_ItemDrag(sender As Object, e As ItemDragEventArgs) Handles tvwComponents.ItemDrag
        dragSource = tvwComponents
        tvwComponents.DoDragDrop(tvwComponents.SelectedNodes, DragDropEffects.All)
    End Sub

    ''' <summary>
    ''' Drops are accepted from either tree, including from tvwCircuits onto itself.
    ''' </summary>
    Private Sub tvwSystems_DragEnter(sender As Object, e As DragEventArgs) Handles tvwCircuits.DragEnter
        ''Check for the appearance of the draged element on the target element
        If e.Data.GetDataPresent(GetType(ReadOnlyCollection(Of TreeNodeAdv))) Then
            e.Effect = DragDropEffects.Move
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    ''' <summary>
    ''' Assigns the dragged consumers to the source under the drop point, or to a new Unassigned
    ''' source when there is none, then rebuilds.
    ''' </summary>
    Private Sub tvwSystems_DragDrop(sender As Object, e As DragEventArgs) Handles tvwCircuits.DragDrop
        Dim draggedNodes As ReadOnlyCollection(Of TreeNodeAdv) = DirectCast(e.Data.GetData(GetType(ReadOnlyCollection(Of TreeNodeAdv))), ReadOnlyCollection(Of TreeNodeAdv))
        Dim newFuelSource As FuelSource = Nothing
        Try

            ' A drop on a consumer node climbs to its parent source. A drop on empty space leaves
            ' newFuelSource as Nothing, so a new source is made below. Any exception during this
            ' lookup is swallowed with the same result.
            If tvwCircuits.DropPosition.Node IsNot Nothing Then
                Dim fsnode As FuelNode = tvwCircuits.DropPosition.Node.Tag
                Do Until fsnode.IsCircuit
                    fsnode = fsnode.Parent
                Loop
                newFuelSource = fsnode.Tag
            End If
        Catch ex As Exception

        End Try
        ' The new source gets no node here; the rebuild at the end adds one and renames the source
        ' to the Unassigned label.
        If newFuelSource Is Nothing Then
            newFuelSource = New FuelSource
            newFuelSource.Name = RM.GetString("LBL_NewFuelSource")
            newFuelSource.Type = tpdxEnums.FuelType.Unassigned
            TheProject.Plantroom.FuelSources.Add(newFuelSource)
        End If
        Dim elList As New Collection(Of Node)
        ' From tvwCircuits, a dragged source contributes all its consumer children and a dragged
        ' consumer contributes itself, so dragging a source moves its whole group.
        If dragSource Is tvwCircuits Then
            For Each item As TreeNodeAdv In draggedNodes
                Dim fsnode As FuelNode = item.Tag
                For Each elNode As FuelNode In fsnode.Nodes
                    If elNode.IsCircuit = False Then elList.Add(elNode)
                Next
                If fsnode.IsCircuit = False Then elList.Add(fsnode)
            Next
        Else
            ' From tvwComponents, the dragged node and up to two levels of its children are taken,
            ' each only when it has a Tag.
            For Each item As TreeNodeAdv In draggedNodes
                Dim fsnode As Node = item.Tag
                For Each comp As Node In fsnode.Nodes
                    For Each elNode As Node In comp.Nodes
                        If elNode.Tag IsNot Nothing Then elList.Add(elNode)
                    Next
                    If comp.Tag IsNot Nothing Then elList.Add(comp)

                Next
                If fsnode.Tag IsNot Nothing Then elList.Add(fsnode)
            Next

        End If

        ' CHP electricity nodes take the target as ElecSource, and every other node takes it as
        ' FuelSource; both are set late bound on the Tag.
        For Each bushd As FuelNode In elList
            If bushd.CHPElec Then
                bushd.Tag.ElecSource = newFuelSource
            Else
                bushd.Tag.FuelSource = newFuelSource

            End If
        Next

        InitTrees()
    End Sub

    ''' <summary>
    ''' Marks tvwCircuits as the drag source, which is the only case tvwComponents accepts.
    ''' </summary>
    Private Sub tvwSystems_ItemDrag(sender As Object, e As ItemDragEventArgs) Handles tvwCircuits.ItemDrag
        dragSource = tvwCircuits
        tvwCircuits.DoDragDrop(tvwCircuits.SelectedNodes, DragDropEffects.All)

    End Sub

    ''' <summary>
    ''' tvwZones_DragDrop does not check where the drag came from, so this test is the only thing
    ''' that keeps unassigned nodes from being dropped onto their own tree.
    ''' </summary>
    Private Sub tvwZones_DragEnter(sender As Object, e As DragEventArgs) Handles tvwComponents.DragEnter
        ''Check for the appearance of the draged element on the target element
        If e.Data.GetDataPresent(GetType(ReadOnlyCollection(Of TreeNodeAdv))) AndAlso dragSource Is tvwCircuits Then
            e.Effect = DragDropEffects.Move
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    ''' <summary>
    ''' Clears the source of the dragged consumers, or of every consumer under a dragged source,
    ''' then rebuilds. Under LCUKBR the rebuild gives electric groups, fuel groups, PV panels,
    ''' turbines, pumps and CHP electricity sides their default source again. Those consumers end up
    ''' on the default rather than unassigned.
    ''' </summary>
    Private Sub tvwZones_DragDrop(sender As Object, e As DragEventArgs) Handles tvwComponents.DragDrop
        Dim draggedNodes As ReadOnlyCollection(Of TreeNodeAdv) = CType(e.Data.GetData(GetType(ReadOnlyCollection(Of TreeNodeAdv))), ReadOnlyCollection(Of TreeNodeAdv))

        Dim elList As New Collection(Of FuelNode)
        For Each item As TreeNodeAdv In draggedNodes
            Dim fsnode As FuelNode = item.Tag
            For Each elNode As FuelNode In fsnode.Nodes
                If elNode.IsCircuit = False Then elList.Add(elNode)
            Next
            If fsnode.IsCircuit = False Then elList.Add(fsnode)
        Next
        For Each bushd As FuelNode In elList
            If bushd.CHPElec Then
                bushd.Tag.ElecSource = Nothing
            Else
                bushd.Tag.FuelSource = Nothing
            End If
        Next
        InitTrees()
    End Sub

    ''' <summary>
    ''' Rebuilds through Initialise so the checks see the current model, including any LCUKBR
    ''' defaults. It then shows the first problem found in a message box and returns False, or
    ''' returns True when there is none.
    ''' </summary>
    Public Overrides Function ValidatePage() As Boolean
        Initialise(TheProject)
        ' Under LCUKBR every shown component must have a source. Once the unassigned tree is
        ' empty, each chiller profile has a non-Nothing FuelSource, which the type check below
        ' depends on.
        If LCUKBR() Then
            If componentModelField.Nodes.Count > 0 Then
                MsgBox(tpdxGlobals.RM.GetString("STR_NotAllComponentsAppliedToAFuelSource"))
                Return False
            End If
            For Each circ As BaseCircuit In TheProject.Plantroom.Circuits
                For Each comp As compBase In circ.Components
                    Select Case comp.ComponentType
                        Case tpdxEnums.ComponentType.Chiller
                            Dim c As compChiller = comp
                            For Each ch As compChillerProfile In c.ChillerProfiles
                                ' Chiller profiles may use only natural gas, biogas, LPG, fuel oil
                                ' or grid supplied electricity; any other type fails the page.
                                Select Case ch.FuelSource.Type
                                    Case tpdxEnums.FuelType.NaturalGas, tpdxEnums.FuelType.Biogas, tpdxEnums.FuelType.LPG, tpdxEnums.FuelType.FuelOil, tpdxEnums.FuelType.GridSuppliedElectricity

                                    Case Else
                                        MsgBox(tpdxGlobals.RM.GetString("STR_ChillersMayOnlyBeAppliedTo") & ControlChars.CrLf &
                                        tpdxGlobals.RM.GetString("LBL_Biogas") & ControlChars.CrLf &
                                        tpdxGlobals.RM.GetString("LBL_GridSuppliedElectricity") & ControlChars.CrLf &
                                            tpdxGlobals.RM.GetString("LBL_LPG") & ControlChars.CrLf &
                                            tpdxGlobals.RM.GetString("LBL_NaturalGas") & ControlChars.CrLf &
                                            tpdxGlobals.RM.GetString("LBL_Oil"))
                                        Return False
                                End Select
                            Next
                    End Select
                Next
            Next


        End If
        ' Names are compared with List.Contains, so only an exact, case-sensitive match counts.
        ' Because non-Imported sources are named after their type, two sources of the same such
        ' type fail here.
        Dim nl As New List(Of String)
        For Each fs As FuelSource In TheProject.Plantroom.FuelSources
            If nl.Contains(fs.Name) Then
                MsgBox(tpdxMisc.FmtStr("FMT_DuplicatedFuelSource", fs.Name))
                Return False
            End If
            nl.Add(fs.Name)
            ' Checks run per source in list order: name first, then a missing type, then an
            ' Imported source whose TPDObject is Nothing.
            If fs.Type = tpdxEnums.FuelType.Unassigned Then
                MsgBox(tpdxGlobals.RM.GetString("STR_FuelSourceDoesNotHaveATypeApplied"))
                Return False
            End If
            If fs.Type = tpdxEnums.FuelType.Imported Then
                If fs.TPDObject Is Nothing Then
                    MsgBox(tpdxGlobals.RM.GetString("STR_FuelSourceNotFoundInLibraryCannotProceed"))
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
    ''' On a right click, shows mnuCircuits when the selected node's Tag converts to CircuitNode and
    ''' reports IsCircuit. Any failure during that conversion is swallowed, and no menu appears.
    ''' </summary>
    Private Sub tvwCircuits_NodeMouseClick(sender As Object, e As TreeNodeAdvMouseEventArgs) Handles tvwCircuits.NodeMouseClick
        'Handle context-menu for right clicking

        If e.Button = MouseButtons.Right Then
            If tvwCircuits.SelectedNode IsNot Nothing Then
                Dim temp As CircuitNode
                Try
                    temp = tvwCircuits.SelectedNode.Tag
                    If Not temp.IsCircuit Then Exit Sub
                    mnuCircuits.Show(Cursor.Position.X, Cursor.Position.Y)
                Catch ex As Exception

                End Try
            End If
        End If
    End Sub

    Private Sub tvwCircuits_SelectionChanged(sender As Object, e As EventArgs) Handles tvwCircuits.SelectionChanged
        If tvwCircuits.SelectedNodes.Count > 0 Then
            If TypeOf tvwCircuits.SelectedNodes(0).Tag Is CircuitNode Then
                Try
                    Dim cn As CircuitNode = tvwCircuits.SelectedNodes(0).Tag
                    If Not cn.IsCircuit Then cn = cn.Parent
                    Dim fs As FuelSource = cn.Tag
                Catch ex As Exception

                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Removes the selected sources. All consumers of each chosen source are unassigned, using
    ''' ElecSource for CHP electricity nodes. The source is then removed from the project unless it
    ''' is AlreadyExported, in which case it stays with no consumers. The rebuild then reapplies
    ''' LCUKBR defaults where they hold.
    ''' </summary>
    Private Sub RemoveSystems()
        Dim l As ReadOnlyCollection(Of TreeNodeAdv) = tvwCircuits.SelectedNodes
        Dim sysList As New Collection(Of FuelNode)
        For Each item As TreeNodeAdv In l
            Dim r As FuelNode = item.Tag
            ' A selected consumer stands for its parent source. Contains compares node references,
            ' so a source reached through several selected nodes is handled once.
            If Not r.IsCircuit Then r = r.Parent
            If Not sysList.Contains(r) Then
                sysList.Add(r)
            End If
        Next
        For Each s As FuelNode In sysList
            Dim fs As FuelSource = s.Tag
            For Each nd As pnlStageFuelSources.FuelNode In s.Nodes
                If nd.CHPElec Then
                    nd.Tag.ElecSource = Nothing
                Else
                    nd.Tag.FuelSource = Nothing
                End If
            Next
            If Not fs.AlreadyExported Then
                TheProject.Plantroom.FuelSources.Remove(fs)
            End If
        Next
        InitTrees()
    End Sub
    ''' <summary>
    ''' Shared handler for every fixed fuel type item. It maps the clicked item to its FuelType;
    ''' Unassign and any unknown sender both give Unassigned. It then sets that type on each
    ''' selected source node and its FuelSource, keeping the source's CO2 factor, and SetCircuitType
    ''' renames the source to the type label. Consumer nodes in the selection are skipped. Only a
    ''' refresh follows, so a source switched to grid displaced electricity stays visible until the
    ''' next rebuild.
    ''' </summary>
    Private Sub BiomassToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles GridDisplacedElectricityToolStripMenuItem.Click, AnthraciteToolStripMenuItem.Click, CoalToolStripMenuItem.Click, CustomToolStripMenuItem.Click, DualFuelAppliancesMineralWoodToolStripMenuItem.Click, FuelOilToolStripMenuItem.Click, GridSuppliedElectricityToolStripMenuItem.Click, LPGToolStripMenuItem.Click, ManufacturedSmokelessFuelincCokeToolStripMenuItem.Click, NaturalGasToolStripMenuItem.Click, BiogasToolStripMenuItem.Click, BiomassToolStripMenuItem.Click, WasteHeatToolStripMenuItem.Click, DistrictHeatingToolStripMenuItem.Click, UnassignToolStripMenuItem.Click
        Dim fType As tpdxEnums.FuelType = tpdxEnums.FuelType.Unassigned
        Select Case True
            Case sender Is WasteHeatToolStripMenuItem
                fType = tpdxEnums.FuelType.WasteHeat
            Case sender Is UnassignToolStripMenuItem
                fType = tpdxEnums.FuelType.Unassigned
            Case sender Is NaturalGasToolStripMenuItem
                fType = tpdxEnums.FuelType.NaturalGas
            Case sender Is ManufacturedSmokelessFuelincCokeToolStripMenuItem
                fType = tpdxEnums.FuelType.ManufacturedSmokelessFuel
            Case sender Is LPGToolStripMenuItem
                fType = tpdxEnums.FuelType.LPG
            Case sender Is GridSuppliedElectricityToolStripMenuItem
                fType = tpdxEnums.FuelType.GridSuppliedElectricity
            Case sender Is GridDisplacedElectricityToolStripMenuItem
                fType = tpdxEnums.FuelType.GridDisplacedElectricity
            Case sender Is FuelOilToolStripMenuItem
                fType = tpdxEnums.FuelType.FuelOil
            Case sender Is DualFuelAppliancesMineralWoodToolStripMenuItem
                fType = tpdxEnums.FuelType.MineralWood
            Case sender Is CustomToolStripMenuItem
                fType = tpdxEnums.FuelType.Custom
            Case sender Is CoalToolStripMenuItem
                fType = tpdxEnums.FuelType.Coal
            Case sender Is BiomassToolStripMenuItem
                fType = tpdxEnums.FuelType.Biomass
            Case sender Is BiogasToolStripMenuItem
                fType = tpdxEnums.FuelType.Biogas
            Case sender Is AnthraciteToolStripMenuItem
                fType = tpdxEnums.FuelType.Anthracite
            Case sender Is DistrictHeatingToolStripMenuItem
                fType = tpdxEnums.FuelType.DistrictHeating
            Case Else
                fType = tpdxEnums.FuelType.Unassigned
        End Select
        If tvwCircuits.SelectedNodes.Count > 0 Then
            For Each tn As TreeNodeAdv In tvwCircuits.SelectedNodes
                Dim fs As FuelNode = tn.Tag
                If fs.IsCircuit Then
                    fs.Tag.Type = fType
                    fs.SetCircuitType(fType, fs.Tag.CO2Factor)
                End If
            Next
        End If

        tvwCircuits.Refresh()
    End Sub

    ''' <summary>
    ''' The Delete key removes the selected sources, as the Remove buttons and menu item do.
    ''' </summary>
    Private Sub tvwCircuits_KeyDown(sender As Object, e As KeyEventArgs) Handles tvwCircuits.KeyDown
        If e.KeyCode = Keys.Delete Then
            RemoveSystems()
        End If
    End Sub

    ''' <summary>
    ''' Sorts only the top-level nodes of the unassigned tree, by Text with NaturalStringComparer,
    ''' in either column. The sort follows the column's SortOrder, with None counting as ascending,
    ''' and then the marker flips. So a click on a None column sorts ascending and leaves Descending
    ''' for the next click.
    ''' </summary>
    Private Sub tvwComponents_ColumnClicked(sender As Object, e As TreeColumnEventArgs) Handles tvwComponents.ColumnClicked
        Try
            Dim t As TreeViewAdv = CType(sender, TreeViewAdv)
            Dim m As TreeModel = t.Model

            Dim enumerable As IOrderedEnumerable(Of Node) = Nothing
            Select Case e.Column.SortOrder
                Case SortOrder.None, SortOrder.Ascending
                    Select Case e.Column.Index
                        Case 0
                            enumerable = m.Nodes.OrderBy(Function(x) x.Text, New NaturalStringComparer)
                        Case 1
                            enumerable = m.Nodes.OrderBy(Function(x) x.Text, New NaturalStringComparer)
                    End Select
                Case SortOrder.Descending
                    Select Case e.Column.Index
                        Case 0
                            enumerable = m.Nodes.OrderByDescending(Function(x) x.Text, New NaturalStringComparer)
                        Case 1
                            enumerable = m.Nodes.OrderByDescending(Function(x) x.Text, New NaturalStringComparer)
                    End Select
            End Select

            ' OrderBy buffers every node before yielding the first, so removing and re-adding
            ' nodes inside the loop is allowed, and the re-adds leave them in sorted order. A
            ' column index without a case leaves enumerable as Nothing; the loop then throws, and
            ' the catch leaves both the order and the marker unchanged.
            For Each n As Node In enumerable
                m.Nodes.Remove(n)
                m.Nodes.Add(n)
            Next

            Select Case e.Column.SortOrder
                Case SortOrder.None, SortOrder.Ascending
                    e.Column.SortOrder = SortOrder.Descending
                Case SortOrder.Descending
                    e.Column.SortOrder = SortOrder.Ascending
            End Select
            t.Update()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Uses the same sort and marker scheme for the source tree: column 0 sorts by Name, column 1
    ''' by the Type label, and column 2 by CO2Factor as a number.
    ''' </summary>
    Private Sub tvwCircuits_ColumnClicked(sender As Object, e As TreeColumnEventArgs) Handles tvwCircuits.ColumnClicked
        Try
            Dim t As TreeViewAdv = CType(sender, TreeViewAdv)
            Dim m As TreeModel = t.Model

            Dim enumerable As IOrderedEnumerable(Of Node) = Nothing
            Select Case e.Column.SortOrder
                Case SortOrder.None, SortOrder.Ascending
                    Select Case e.Column.Index
                        Case 0
                            enumerable = m.Nodes.OrderBy(Function(x) CType(x, FuelNode).Name, New NaturalStringComparer)
                        Case 1
                            enumerable = m.Nodes.OrderBy(Function(x) CType(x, FuelNode).Type, New NaturalStringComparer)
                        Case 2
                            ' The factor is sorted on its value.
                            enumerable = m.Nodes.OrderBy(Function(x) CDbl(CType(x, FuelNode).CO2Factor))
                    End Select
                Case SortOrder.Descending
                    Select Case e.Column.Index
                        Case 0
                            enumerable = m.Nodes.OrderByDescending(Function(x) CType(x, FuelNode).Name, New NaturalStringComparer)
                        Case 1
                            enumerable = m.Nodes.OrderByDescending(Function(x) CType(x, FuelNode).Type, New NaturalStringComparer)
                        Case 2
                            enumerable = m.Nodes.OrderByDescending(Function(x) CDbl(CType(x, FuelNode).CO2Factor))
                    End Select
            End Select

            ' CDbl on an empty or non-numeric factor throws during sorting, and the catch turns
            ' that into no change at all.
            For Each n As FuelNode In enumerable
                m.Nodes.Remove(n)
                m.Nodes.Add(n)
            Next

            Select Case e.Column.SortOrder
                Case SortOrder.None, SortOrder.Ascending
                    e.Column.SortOrder = SortOrder.Descending
                Case SortOrder.Descending
                    e.Column.SortOrder = SortOrder.Ascending
            End Select
            t.Update()
        Catch ex As Exception

        End Try

    End Sub

    Private Sub RemoveToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RemoveToolStripMenuItem.Click
        RemoveSystems()
    End Sub

    ''' <summary>
    ''' Sets the thread's UI culture from OurLanguage before InitializeComponent, so
    ''' culture-dependent work from here on, on this thread, uses that language.
    ''' </summary>
    Public Sub New()

        Threading.Thread.CurrentThread.CurrentUICulture = Globalization.CultureInfo.GetCultureInfo(tpdxGlobals.OurLanguage)
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        grpComponents.Text = RM.GetString("LBL_UnassignedComponents")
        ' Every visible caption is set from resources after InitializeComponent, replacing the
        ' text assigned by the designer.
        tvwComponents.Text = RM.GetString("LBL_UnassignedComponents")
        tcComps.Header = RM.GetString("LBL_Components")
        btnExpandComps.Text = RM.GetString("LBL_Expand")
        btnCollapseComps.Text = RM.GetString("LBL_Collapse")
        btnRefreshComps.Text = RM.GetString("LBL_Refresh")
        grpCircuits.Text = RM.GetString("LBL_FuelSources")
        btnNewCirc.ToolTipText = RM.GetString("LBL_AddAFuelSource")
        btnRemCirc.ToolTipText = RM.GetString("LBL_RemoveFuelSource")
        btnCircExpand.ToolTipText = RM.GetString("LBL_Expand")
        btnCircCollapse.ToolTipText = RM.GetString("LBL_Collapse")
        btnCircRefresh.ToolTipText = RM.GetString("LBL_Refresh")
        tvwCircuits.Text = RM.GetString("LBL_Systems")
        tcCircName.Header = RM.GetString("LBL_SourceName")
        tcCircType.Header = RM.GetString("LBL_Type")
        tcCO2.Header = RM.GetString("LBL_CO2FactorKGKWH")
        BiomassToolStripMenuItem.Text = RM.GetString("LBL_Biomass")
        BiogasToolStripMenuItem.Text = RM.GetString("LBL_Biogas")
        WasteHeatToolStripMenuItem.Text = RM.GetString("LBL_WasteHeat")
        NaturalGasToolStripMenuItem.Text = RM.GetString("LBL_NaturalGas")
        DualFuelAppliancesMineralWoodToolStripMenuItem.Text = RM.GetString("LBL_DualFuelAppliancesMineralAndWood")
        LPGToolStripMenuItem.Text = RM.GetString("LBL_LPG")
        FuelOilToolStripMenuItem.Text = RM.GetString("LBL_FuelOil")
        AnthraciteToolStripMenuItem.Text = RM.GetString("LBL_Anthracite")
        ManufacturedSmokelessFuelincCokeToolStripMenuItem.Text = RM.GetString("LBL_ManufacturedSmokelessFuelIncCoke")
        CoalToolStripMenuItem.Text = RM.GetString("LBL_Coal")
        GridSuppliedElectricityToolStripMenuItem.Text = RM.GetString("LBL_GridSuppliedElectricity")
        GridDisplacedElectricityToolStripMenuItem.Text = RM.GetString("LBL_GridDisplacedElectricity")
        DistrictHeatingToolStripMenuItem.Text = RM.GetString("LBL_DistrictHeating")

        CustomToolStripMenuItem.Text = RM.GetString("LBL_Custom")
        UnassignToolStripMenuItem.Text = RM.GetString("LBL_Unassign")
        btnRemoveSystem.Text = RM.GetString("LBL_Remove")
        RemoveToolStripMenuItem.Text = RM.GetString("LBL_Remove")
    End Sub

End Class
