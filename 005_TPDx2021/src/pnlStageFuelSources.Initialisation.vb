' Builds and edits two tree views on a fuel-source panel. The circuit tree has one top-level node
' per fuel source, with the plant items fed by that source as children. The component tree holds
' the plant items that have no fuel source. Initialise sets TheProject, links imported fuel
' sources to custom ones, picks the context menu and then calls InitTrees, so it must run before
' any other member here. InitTrees rebuilds both models from the project's plantroom, using a
' dictionary from fuel source to node to find each item's parent, and it may create default fuel
' sources in the project. The custom-menu handler swaps a selected source for an imported one and
' repoints its children.
Imports EDSL.Controls.Tree

Partial Public Class pnlStageFuelSources
    Inherits pnlBase

#Region "Internal Variables"

#End Region

#Region "Form Functions"

    ''' <summary>
    ''' In UKBRStudio launch, re-links imported fuel sources to the custom fuel sources by GUID, then
    ''' builds the custom menu. Otherwise the fixed fuel source menu is used. Always returns True.
    ''' </summary>
    Public Overrides Function Initialise(ByVal proj As Model) As Boolean
        ' This is set first because InitTrees and every handler below read TheProject.
        TheProject = proj
        ' Only the UKBRStudio launch re-links imported sources and uses the custom menu. Every
        ' other launch uses the fixed menu.
        If LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Then
            'Check all fuel sources are  defined custom fuelsources or not 
            For Each fs In TheProject.Plantroom.FuelSources
                ' Candidates are imported sources that have a GUID but no TPDObject. Sources that
                ' already have a TPDObject are never touched.
                If fs.Type = tpdxEnums.FuelType.Imported AndAlso fs.TPDObject Is Nothing AndAlso
                    fs.GUID IsNot Nothing Then
                    ' The first custom source with an equal GUID wins, because Exit For stops the
                    ' search. A GUID with no match leaves TPDObject as Nothing.
                    For Each customFuel In CustomFuelSources
                        If customFuel.GUID = fs.GUID Then
                            fs.TPDObject = customFuel
                            Exit For
                        End If
                    Next
                End If
            Next
            ' The custom menu is attached on every call, even when its items were built on an
            ' earlier call.
            tvwCircuits.ContextMenuStrip = mnuCustom
            'Update the CustomFuelSources only once 
            If CustomPopulated = False Then
                'Redisplaying clear any old menuitems 
                For i = mnuCustom.Items.Count - 1 To 0 Step -1
                    ' Only items this code adds carry a Tag (set to their fuel source below), so
                    ' untagged static items survive. The loop runs backwards so that RemoveAt does
                    ' not shift items not yet visited.
                    If mnuCustom.Items.Item(i).Tag IsNot Nothing Then
                        mnuCustom.Items.RemoveAt(i)
                    End If
                Next

                'Add any buttons for defined custom components 
                For Each fs In CustomFuelSources
                    Dim newButton As New ToolStripMenuItem()
                    newButton.Name = fs.Name
                    newButton.Text = fs.Name
                    newButton.Tag = fs
                    AddHandler newButton.Click, AddressOf CustomContextMenu_Click
                    ' Each item goes in at the separator's current index, which pushes the
                    ' separator down. With the separator at index 3, the first item takes index 3
                    ' and the second takes index 4, so the items keep CustomFuelSources order
                    ' above the separator.
                    mnuCustom.Items.Insert(mnuCustom.Items.IndexOf(ToolStripSeparator2), newButton)
                Next

                ' Nothing in this code clears the flag. Custom sources added after the first call
                ' therefore get no menu item from Initialise.
                CustomPopulated = True
            End If
        Else
            tvwCircuits.ContextMenuStrip = mnuFuelSources
        End If

        Dim highECUKBRT As Boolean = False
        If LCUKBR() Then highECUKBRT = True
        ' The custom menu item is disabled whenever LCUKBR() returns True.
        CustomToolStripMenuItem.Enabled = Not highECUKBRT

        InitTrees()

        'Select the first system
        Try
            ' The first top-level source is selected only when nothing is selected yet. Any
            ' exception is swallowed, which leaves the selection as it was, and the method still
            ' returns True.
            If tvwCircuits.SelectedNode Is Nothing AndAlso tvwCircuits.Root.Children.Count > 0 Then
                tvwCircuits.SelectedNode = tvwCircuits.Root.Children(0)
            End If
        Catch ex As Exception

        End Try

        Return True
    End Function

#End Region

    Private Sub InitTrees()

        ' Both models are cleared so that the refresh buttons, which call this again, do not
        ' duplicate nodes.
        componentModelField.Nodes.Clear()
        circuitModelField.Nodes.Clear()

        'A dictionary to find systems by name quickly
        Dim dict As New Dictionary(Of IFuelSource, FuelNode)

        'First add the systems to the RHS tree
        For Each fs In TheProject.Plantroom.FuelSources

            ' Every project fuel source gets a top-level node and a dictionary entry. dict.Add
            ' throws if the same object appears twice in FuelSources.
            Dim newCTNode As New FuelNode(fs.Name, imgs.Images("fuelsrc"), fs)
            circuitModelField.Nodes.Add(newCTNode)
            dict.Add(fs, newCTNode)
        Next


        'Add the electric groups to the LHS component tree
        For Each elb In TheProject.Plantroom.ElectricGroups

            ' Groups marked AlreadyExported are skipped entirely and appear in neither tree.
            If Not elb.AlreadyExported Then

                Dim newCPNode As New FuelNode(elb.Name, imgs.Images("elec"), elb)

                'First we need to make a default system 
                If elb.FuelSource Is Nothing Then
                    ' Under LCUKBR, an unassigned electric group is given grid-supplied
                    ' electricity and is stored on the model, instead of waiting in the component
                    ' tree.
                    If LCUKBR() Then
                        'Assign existing default electricity source

                        Dim defaultElecSource As IFuelSource = Nothing

                        ' The loop has no early exit, so when several grid-supplied sources exist
                        ' the last one is used.
                        For Each fltmp In TheProject.Plantroom.FuelSources
                            If fltmp.Type = tpdxEnums.FuelType.GridSuppliedElectricity Then
                                defaultElecSource = fltmp
                            End If
                        Next

                        If defaultElecSource Is Nothing Then
                            ' If no such source exists, a default is created, added to the project
                            ' and given its own node and dictionary entry. The next group's search
                            ' then finds it rather than making another one.
                            Dim defaultElecFuelSource As New FuelSourceDefaults(tpdxEnums.FuelType.GridSuppliedElectricity)
                            TheProject.Plantroom.FuelSources.Add(defaultElecFuelSource)
                            'Add to circuit treeview
                            Dim newCTNodeElecSrc As New FuelNode(defaultElecFuelSource.Name, imgs.Images(tpdxEnums.FuelType.GridSuppliedElectricity.ToString), defaultElecFuelSource)
                            circuitModelField.Nodes.Add(newCTNodeElecSrc)
                            dict.Add(defaultElecFuelSource, newCTNodeElecSrc)

                            defaultElecSource = defaultElecFuelSource
                        End If

                        elb.FuelSource = defaultElecSource
                        ' This lookup succeeds because the source either came from FuelSources,
                        ' which all have entries, or was just added to the dictionary.
                        dict(elb.FuelSource).Nodes.Add(newCPNode)
                    Else
                        ' Outside LCUKBR, an unassigned group stays in the component tree for the
                        ' user to drag.
                        componentModelField.Nodes.Add(newCPNode)
                    End If
                Else
                    'Already got a fuel source, just add it
                    dict(elb.FuelSource).Nodes.Add(newCPNode)
                End If

            End If

        Next

        'Add the fuel groups to the LHS component tree
        For Each blrp In TheProject.Plantroom.FuelGroups
            ' Fuel groups follow the same rules as electric groups, but their default source is
            ' natural gas.
            If Not blrp.AlreadyExported Then
                Dim newCPNode As New FuelNode(blrp.Name, imgs.Images("blr"), blrp)

                'First we need to make a default system 
                If blrp.FuelSource Is Nothing Then
                    If LCUKBR() Then
                        'Assign existing default natural gas source

                        Dim defaultNGSource As IFuelSource = Nothing

                        ' As above, the last natural-gas source in the list is used when several
                        ' exist.
                        For Each fltmp In TheProject.Plantroom.FuelSources
                            If fltmp.Type = tpdxEnums.FuelType.NaturalGas Then
                                defaultNGSource = fltmp
                            End If
                        Next

                        If defaultNGSource Is Nothing Then
                            ' When no natural-gas source exists, the same create-add-register
                            ' steps run as for electricity.
                            Dim defaultNGFuelSource As New FuelSourceDefaults(tpdxEnums.FuelType.NaturalGas)
                            TheProject.Plantroom.FuelSources.Add(defaultNGFuelSource)
                            'Add to circuit treeview 
                            Dim newCTNodeNGSrc As New FuelNode(defaultNGFuelSource.Name, imgs.Images("fuelsrc"), defaultNGFuelSource)
                            circuitModelField.Nodes.Add(newCTNodeNGSrc)
                            dict.Add(defaultNGFuelSource, newCTNodeNGSrc)

                            defaultNGSource = defaultNGFuelSource
                        End If

                        ' The default is written onto the fuel group itself, so it persists in the
                        ' project.
                        blrp.FuelSource = defaultNGSource
                        dict(blrp.FuelSource).Nodes.Add(newCPNode)

                    Else
                        componentModelField.Nodes.Add(newCPNode)
                    End If
                Else
                    'Already got a fuel source, just add it
                    dict(blrp.FuelSource).Nodes.Add(newCPNode)
                End If
            End If
        Next

        'Add the renewables to the LHS component tree
        For Each ren In TheProject.Plantroom.Renewables

            Dim newCPNode As FuelNode = Nothing
            Dim currentSystem As IFuelSource = Nothing

            ' Only PV panels and turbines get a node. Any other renewable leaves newCPNode as
            ' Nothing and is skipped.
            If TypeOf (ren) Is PVPanel Then
                currentSystem = CType(ren, PVPanel).FuelSource
                Dim elecFuel = "elec"
                ' The display name comes from a formatted resource string that includes the
                ' renewable's name.
                newCPNode = New FuelNode(FmtStr("FMT_PVPanelName", ren.Name), imgs.Images(elecFuel), ren)

            ElseIf TypeOf (ren) Is Turbine Then
                currentSystem = CType(ren, Turbine).FuelSource
                Dim elecFuel = "elec"
                newCPNode = New FuelNode(FmtStr("FMT_TurbineName", ren.Name), imgs.Images(elecFuel), ren)
            End If

            If newCPNode IsNot Nothing Then

                'First we need to make a default system 
                If currentSystem Is Nothing Then
                    ' Under LCUKBR, an unassigned PV panel or turbine is tied to grid-displaced
                    ' electricity, using the last such source or creating one.
                    If LCUKBR() Then
                        'Assign existing pv/turbine displaced fuel 

                        For Each systmp In TheProject.Plantroom.FuelSources
                            If systmp.Type = tpdxEnums.FuelType.GridDisplacedElectricity Then
                                currentSystem = systmp
                            End If
                        Next

                        If (currentSystem Is Nothing) Then
                            Dim gridFuel As New FuelSourceDefaults(tpdxEnums.FuelType.GridDisplacedElectricity)
                            TheProject.Plantroom.FuelSources.Add(gridFuel)
                            'Add to circuit treeview 
                            Dim newCTNodeDSysSrc As New FuelNode(gridFuel.Name, imgs.Images("fuelsrc"), gridFuel)
                            circuitModelField.Nodes.Add(newCTNodeDSysSrc)
                            dict.Add(gridFuel, newCTNodeDSysSrc)
                            currentSystem = gridFuel
                        End If

                        ' Tag holds the renewable itself, so setting FuelSource through it,
                        ' resolved at run time, updates the model object.
                        newCPNode.Tag.FuelSource = currentSystem
                        dict(currentSystem).Nodes.Add(newCPNode)
                    Else
                        'Interrogate displaced fuel 

                        For Each systmp In TheProject.Plantroom.FuelSources
                            ' Outside LCUKBR, the search is by name: the first source whose
                            ' lower-cased name contains the lower-cased localised "Displaced"
                            ' label. Unlike the type searches, the first match wins here.
                            If systmp.Name.ToLower.Contains(LCase(RM.GetString("LBL_Displaced"))) Then
                                currentSystem = systmp
                                Exit For
                            End If
                        Next

                        ' If no project source matches, the first matching custom fuel source is
                        ' wrapped as an import and added to the project.
                        If currentSystem Is Nothing Then
                            For Each custfuel In CustomFuelSources
                                If custfuel.Name.ToLower.Contains(LCase(RM.GetString("LBL_Displaced"))) Then
                                    currentSystem = New FuelSourceTPDImport(custfuel, False)
                                    TheProject.Plantroom.FuelSources.Add(currentSystem)
                                    Exit For
                                End If
                            Next
                        End If

                        If currentSystem IsNot Nothing Then
                            'Check if the displaced fuel group is already added to the dictionary 
                            If Not dict.ContainsKey(currentSystem) Then
                                Dim newCTNodeDSysSrc As New FuelNode(currentSystem.Name, imgs.Images("fuelsrc"), currentSystem)
                                circuitModelField.Nodes.Add(newCTNodeDSysSrc)
                                dict.Add(currentSystem, newCTNodeDSysSrc)
                            End If

                            newCPNode.Tag.FuelSource = currentSystem
                            dict(currentSystem).Nodes.Add(newCPNode)
                        Else
                            ' When no displaced source can be found or imported, the item stays in
                            ' the component tree.
                            componentModelField.Nodes.Add(newCPNode)
                        End If

                    End If
                Else
                    'Already got a fuel  system, just add it
                    dict(currentSystem).Nodes.Add(newCPNode)
                End If
            End If


        Next


        ' Plant items inside circuits are placed by component type. Types not listed in the Select
        ' Case get no node at all.
        For Each circuit In TheProject.Plantroom.Circuits
            For Each component In circuit.Components
                Select Case component.ComponentType
                    Case tpdxEnums.ComponentType.CHP
                        Dim thisComponent = CType(component, compCHP)

                        ' A CHP gets two nodes. This one is for its fuel input. The second,
                        ' flagged CHPElec, is for its electricity output, and the custom-menu
                        ' handler uses that flag to choose which property to repoint.
                        Dim newCPNode As New FuelNode(circuit.Name & " - " & thisComponent.Name, imgs.Images("blr"), thisComponent)
                        If thisComponent.FuelSource Is Nothing Then
                            componentModelField.Nodes.Add(newCPNode)
                        Else
                            Try
                                ' If the CHP's source is not a key, for example because it is
                                ' absent from the project's list, the lookup throws. The catch
                                ' then clears the link on the model and moves the node to the
                                ' component tree.
                                dict(thisComponent.FuelSource).Nodes.Add(newCPNode)
                            Catch ex As Exception
                                thisComponent.FuelSource = Nothing
                                componentModelField.Nodes.Add(newCPNode)
                            End Try
                        End If

                        'Add elec line 
                        Dim newElecNode As New FuelNode(circuit.Name & " - " & thisComponent.Name, imgs.Images("elec"), thisComponent)
                        newElecNode.CHPElec = True
                        If thisComponent.ElecSource Is Nothing Then
                            If LCUKBR() Then
                                'Assign existing pv/turbine displaced fuel

                                For Each systmp In TheProject.Plantroom.FuelSources
                                    If systmp.Type = tpdxEnums.FuelType.GridDisplacedElectricity Then
                                        ' As with the other type searches, the last grid-displaced
                                        ' source is used.
                                        thisComponent.ElecSource = systmp
                                    End If
                                Next

                                ' With no grid-displaced source in the project, one is created and
                                ' registered and becomes the CHP's electricity source.
                                If thisComponent.ElecSource Is Nothing Then
                                    Dim gridFuel As New FuelSourceDefaults(tpdxEnums.FuelType.GridDisplacedElectricity)
                                    TheProject.Plantroom.FuelSources.Add(gridFuel)
                                    'Add to circuit treeview 
                                    Dim newCTNodeDSysSrc As New FuelNode(gridFuel.Name, imgs.Images("fuelsrc"), gridFuel)
                                    thisComponent.ElecSource = gridFuel
                                    circuitModelField.Nodes.Add(newCTNodeDSysSrc)
                                    dict.Add(thisComponent.ElecSource, newCTNodeDSysSrc)
                                End If

                            Else
                                ' Outside LCUKBR, a CHP with no electricity source shows its
                                ' electricity node in the component tree.
                                componentModelField.Nodes.Add(newElecNode)
                            End If
                        Else
                            dict(thisComponent.ElecSource).Nodes.Add(newElecNode)
                        End If


                    Case tpdxEnums.ComponentType.Boiler
                        Dim thisComponent = CType(component, compBoiler)

                        'Add one for each profile
                        For Each thisProfile In thisComponent.BoilerProfiles

                            ' A boiler gets one node per profile. Each node is tagged with the
                            ' profile, so a drag or menu action sets that profile's own
                            ' FuelSource.
                            Dim newCPNode As New FuelNode(circuit.Name & " - " & thisComponent.Name & ": " & thisProfile.Name, imgs.Images("blr"), thisProfile)
                            If thisProfile.FuelSource Is Nothing Then
                                componentModelField.Nodes.Add(newCPNode)
                            Else
                                Try
                                    dict(thisProfile.FuelSource).Nodes.Add(newCPNode)
                                Catch ex As Exception
                                    thisProfile.FuelSource = Nothing
                                    componentModelField.Nodes.Add(newCPNode)
                                End Try
                            End If

                        Next

                    Case tpdxEnums.ComponentType.ASHP
                        Dim thisComponent = CType(component, compAirSourceHeatPump)
                        ' Air-source heat pumps use the same lookup-or-fallback pattern, with one
                        ' node per component.
                        Dim newCPNode As New FuelNode(circuit.Name & " - " & thisComponent.Name, imgs.Images("ashp"), thisComponent)
                        If thisComponent.FuelSource Is Nothing Then
                            componentModelField.Nodes.Add(newCPNode)
                        Else
                            Try
                                dict(thisComponent.FuelSource).Nodes.Add(newCPNode)
                            Catch ex As Exception
                                thisComponent.FuelSource = Nothing
                                componentModelField.Nodes.Add(newCPNode)
                            End Try
                        End If


                    Case tpdxEnums.ComponentType.WSHP
                        Dim thisComponent = CType(component, compWaterSourceHeatPump)
                        ' Water-source heat pumps follow the same pattern.
                        Dim newCPNode As New FuelNode(circuit.Name & " - " & thisComponent.Name, imgs.Images("wshp"), thisComponent)
                        If thisComponent.FuelSource Is Nothing Then
                            componentModelField.Nodes.Add(newCPNode)
                        Else
                            Try
                                dict(thisComponent.FuelSource).Nodes.Add(newCPNode)
                            Catch ex As Exception
                                thisComponent.FuelSource = Nothing
                                componentModelField.Nodes.Add(newCPNode)
                            End Try
                        End If


                    Case tpdxEnums.ComponentType.DryCooler
                        Dim thisComponent = CType(component, compDryCooler)
                        ' Dry coolers follow the same pattern.
                        Dim newCPNode As New FuelNode(circuit.Name & " - " & thisComponent.Name, imgs.Images("dc"), thisComponent)
                        If thisComponent.FuelSource Is Nothing Then
                            componentModelField.Nodes.Add(newCPNode)
                        Else
                            Try
                                dict(thisComponent.FuelSource).Nodes.Add(newCPNode)
                            Catch ex As Exception
                                thisComponent.FuelSource = Nothing
                                componentModelField.Nodes.Add(newCPNode)
                            End Try
                        End If


                    Case tpdxEnums.ComponentType.CoolingTower
                        Dim thisComponent = CType(component, compCoolingTower)
                        ' Cooling towers follow the same pattern.
                        Dim newCPNode As New FuelNode(circuit.Name & " - " & thisComponent.Name, imgs.Images("ct"), thisComponent)
                        If thisComponent.FuelSource Is Nothing Then
                            componentModelField.Nodes.Add(newCPNode)
                        Else
                            Try
                                dict(thisComponent.FuelSource).Nodes.Add(newCPNode)
                            Catch ex As Exception
                                thisComponent.FuelSource = Nothing
                                componentModelField.Nodes.Add(newCPNode)
                            End Try
                        End If


                    Case tpdxEnums.ComponentType.Chiller
                        Dim thisComponent = CType(component, compChiller)

                        'Add one for each profile
                        For Each thisProfile In thisComponent.ChillerProfiles

                            ' Chillers mirror boilers, with one node per profile tagged with that
                            ' profile.
                            Dim newCPNode As New FuelNode(circuit.Name & " - " & thisComponent.Name & ": " & thisProfile.Name, imgs.Images("chlr"), thisProfile)
                            If thisProfile.FuelSource Is Nothing Then
                                componentModelField.Nodes.Add(newCPNode)
                            Else
                                Try
                                    dict(thisProfile.FuelSource).Nodes.Add(newCPNode)
                                Catch ex As Exception
                                    thisProfile.FuelSource = Nothing
                                    componentModelField.Nodes.Add(newCPNode)
                                End Try
                            End If

                        Next

                    Case tpdxEnums.ComponentType.WSChiller
                        Dim thisComponent = CType(component, compWSChiller)
                        ' Water-source chillers get one node per component, like heat pumps.
                        Dim newCPNode As New FuelNode(circuit.Name & " - " & thisComponent.Name, imgs.Images("chlr"), thisComponent)
                        If thisComponent.FuelSource Is Nothing Then
                            componentModelField.Nodes.Add(newCPNode)
                        Else
                            Try
                                dict(thisComponent.FuelSource).Nodes.Add(newCPNode)
                            Catch ex As Exception
                                thisComponent.FuelSource = Nothing
                                componentModelField.Nodes.Add(newCPNode)
                            End Try
                        End If


                    Case tpdxEnums.ComponentType.Pump
                        Dim thisComponent = CType(component, compPump)
                        Dim newCPNode As New FuelNode(circuit.Name & " - " & thisComponent.Name, imgs.Images("pump"), thisComponent)
                        If thisComponent.FuelSource Is Nothing Then
                            ' Under LCUKBR, a pump with no source is given grid-supplied
                            ' electricity, using the last one found or creating one.
                            If LCUKBR() Then
                                'Assign existing default electricity source

                                Dim defaultElecSource As IFuelSource = Nothing

                                For Each fltmp In TheProject.Plantroom.FuelSources
                                    If fltmp.Type = tpdxEnums.FuelType.GridSuppliedElectricity Then
                                        defaultElecSource = fltmp
                                    End If
                                Next

                                If defaultElecSource Is Nothing Then
                                    Dim defaultElecFuelSource As New FuelSourceDefaults(tpdxEnums.FuelType.GridSuppliedElectricity)
                                    TheProject.Plantroom.FuelSources.Add(defaultElecFuelSource)
                                    'Add to circuit treeview
                                    Dim newCTNodeElecSrc As New FuelNode(defaultElecFuelSource.Name, imgs.Images(tpdxEnums.FuelType.GridSuppliedElectricity.ToString), defaultElecFuelSource)
                                    circuitModelField.Nodes.Add(newCTNodeElecSrc)
                                    dict.Add(defaultElecFuelSource, newCTNodeElecSrc)

                                    defaultElecSource = defaultElecFuelSource
                                End If
                                thisComponent.FuelSource = defaultElecSource
                            End If
                        End If

                        Try
                            ' This Try also covers pumps still without a source outside LCUKBR. A
                            ' Nothing key makes the dictionary lookup throw, so the catch sends
                            ' the pump to the component tree.
                            dict(thisComponent.FuelSource).Nodes.Add(newCPNode)
                        Catch ex As Exception
                            thisComponent.FuelSource = Nothing
                            componentModelField.Nodes.Add(newCPNode)
                        End Try
                End Select
            Next
        Next

        'Loop backwards as removing as we go

        For i As Integer = circuitModelField.Nodes.Count - 1 To 0 Step -1

            Dim trN As FuelNode = CType(circuitModelField.Nodes(i), FuelNode)
            ' Every top-level grid-displaced source is removed together with its children. PV,
            ' turbine and CHP electricity nodes under it then show in neither tree, although their
            ' model links remain.
            If CType(trN.Tag, IFuelSource).Type = tpdxEnums.FuelType.GridDisplacedElectricity Then
                circuitModelField.Nodes.Remove(trN)
            End If
        Next

        ' The models are attached only after they are fully built.
        tvwComponents.Model = componentModelField
        tvwCircuits.Model = circuitModelField

        For Each col In tvwComponents.Columns
            ' Sorting is turned off on every column so that nodes keep the order in which they
            ' were added.
            col.SortOrder = SortOrder.None
        Next
        For Each col In tvwCircuits.Columns
            col.SortOrder = SortOrder.None
        Next

        ' Both trees start collapsed after each rebuild.
        tvwComponents.CollapseAll()
        tvwCircuits.CollapseAll()

    End Sub

    ''' <summary>
    ''' Handles each custom fuel-source menu item. The sender's Tag is the custom source set when
    ''' the item was built.
    ''' </summary>
    Private Sub CustomContextMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        ' With nothing selected, nothing changes apart from the refresh.
        If tvwCircuits.SelectedNodes.Count > 0 Then

            For Each n In tvwCircuits.SelectedNodes

                ' Each selected tree node carries its FuelNode in Tag, and the FuelNode in turn
                ' carries the model object.
                Dim pn As FuelNode = CType(n.Tag, FuelNode)
                ' Only top-level fuel-source nodes whose source is not already exported are
                ' replaced. Other selected nodes are ignored.
                If pn.IsFuelSourceParentNode Then
                    If Not CType(pn.Tag, IFuelSource).AlreadyExported Then
                        'Replace with new system 
                        'Remove existing 
                        TheProject.Plantroom.FuelSources.Remove(CType(pn.Tag, IFuelSource))
                        'Add new 
                        Dim newfs As New FuelSourceTPDImport(sender.Tag, False)
                        ' The old source is removed and a new import built from the custom source
                        ' takes its place in the project list.
                        TheProject.Plantroom.FuelSources.Add(newfs)
                        'Assign children to new FS objects 
                        For Each cn As FuelNode In pn.Nodes
                            ' A CHP electricity node repoints ElecSource. Every other child
                            ' repoints FuelSource.
                            If cn.CHPElec Then
                                cn.Tag.ElecSource = newfs
                            Else
                                cn.Tag.FuelSource = newfs
                            End If
                        Next
                        ' The node is updated in place with the new source and the imported icon,
                        ' so the trees do not need a rebuild.
                        pn.Tag = newfs
                        pn.SetFuelType(tpdxEnums.FuelType.Imported)
                    End If
                End If


            Next
        End If

        ' The refresh shows the renamed and re-iconed nodes.
        tvwCircuits.Refresh()
    End Sub



    Private Sub btnExpandZones_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExpandComps.Click
        ' Expands every node in the component tree.
        tvwComponents.ExpandAll()
    End Sub

    Private Sub btnCollapseZones_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCollapseComps.Click
        ' Collapses every node in the component tree.
        tvwComponents.CollapseAll()
    End Sub

    Private Sub btnRefreshZones_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefreshComps.Click
        ' Rebuilds both trees from the project, re-applying the defaulting and fallback rules.
        InitTrees()
    End Sub

    Private Sub btnNewSys_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNewCirc.Click

        ' A new unassigned source is added to the project and to the circuit tree directly,
        ' without a full rebuild.
        Dim newsys As New FuelSourceDefaults(tpdxEnums.FuelType.Unassigned)
        TheProject.Plantroom.FuelSources.Add(newsys)
        Dim newCTNode As New FuelNode(newsys.Name, imgs.Images("fuelsrc"), newsys)
        ' No dictionary entry is needed here, because the dictionary exists only while InitTrees
        ' runs.
        circuitModelField.Nodes.Add(newCTNode)

        tvwCircuits.Refresh()
    End Sub

    Private Sub btnRemSys_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemCirc.Click

        ' Removal of sources is delegated to RemoveSystems.
        RemoveSystems()

    End Sub

    Private Sub btnSysExpand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCircExpand.Click
        ' Expands every node in the circuit tree.
        tvwCircuits.ExpandAll()
    End Sub

    Private Sub btnSysCollapse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCircCollapse.Click
        ' Collapses every node in the circuit tree.
        tvwCircuits.CollapseAll()
    End Sub

    Private Sub btnSysRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCircRefresh.Click
        ' Rebuilds both trees from the project, the same as the component-tree refresh.
        InitTrees()
    End Sub

    Private Sub tvwZones_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles tvwComponents.ItemDrag
        ' dragSource is set to the component tree and the drag payload is its current selection,
        ' offered with every effect allowed.
        dragSource = tvwComponents
        tvwComponents.DoDragDrop(tvwComponents.SelectedNodes, DragDropEffects.All)

    End Sub

    Private Sub tvwSystems_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvwCircuits.DragEnter

        ' Only a read-only collection of tree nodes is accepted, as a move. Any other payload is
        ' refused.
        If e.Data.GetDataPresent(GetType(System.Collections.ObjectModel.ReadOnlyCollection(Of EDSL.Controls.Tree.TreeNodeAdv))) Then
            e.Effect = DragDropEffects.Move
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

End Class
