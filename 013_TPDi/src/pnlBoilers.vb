' Lets the user link the project's boiler components to heat pump boiler units stored in the
' SQLite database. Initialise fills the project tree (tvaBoilers) from the component groups. It
' then finds the largest heating capacity among the chosen boilers, fills the manufacturer and
' catalog filter combos, and builds the database tree (tvaDatabase). Each filter change and each
' selection change in the project tree rebuilds the database list; the capacity filter reads
' MaxHeatCap, so GetLimits must run before InitDBList. Dragging a unit onto project nodes sets the
' AppliedUnit name of every boiler under them, the context menu clears it, and scaled images stay
' cached by image ID across rebuilds.
Imports EDSL.Controls.Tree
Imports EDSL.Controls.Tree.NodeControls
Imports System.Data.SQLite
Imports System.IO
Imports System.Collections.ObjectModel

Public Class pnlBoilers
    Inherits pnlBase
    Dim rm As System.Resources.ResourceManager = My.Resources.Resources.ResourceManager
    ''' <summary>
    ''' Model behind tvaDatabase, holding one BoilerUnitNode per database unit that passes the
    ''' filters; it is cleared and refilled by InitDBList and reordered in place by
    ''' SortDatabaseColumn.
    ''' </summary>
    Dim mdlBoilerField As New TreeModel
    ''' <summary>
    ''' Model behind tvaBoilers: one CompGroupNode per component group, with a BoilerCompNode child
    ''' for each single or multi boiler on its plant side.
    ''' </summary>
    Dim mdlCompField As New TreeModel
    ''' <summary>
    ''' Largest HeatingCapacity among the selected project boilers, or among all of them when
    ''' nothing is selected; stays 0 when there are no boilers, which makes the capacity filter pass
    ''' every unit.
    ''' </summary>
    Dim MaxHeatCap As Single

    ''' <summary>
    ''' Scaled manufacturer logos keyed by ImageID. Nothing is stored for IDs of 1 or less and for
    ''' missing or null images, so each ID is queried at most once while the panel exists.
    ''' </summary>
    Dim dictManuImg As New Dictionary(Of Integer, Bitmap)
    ''' <summary>
    ''' Scaled unit pictures keyed by ImageID, cached the same way as the logos but fitted into a 48
    ''' by 30 box instead of 16 by 16.
    ''' </summary>
    Dim dictUnitImg As New Dictionary(Of Integer, Bitmap)

    ' Initialise
    Public Overrides Function Initialise() As Boolean
        ' Set label strings
        grpDatabase.Text = rm.GetString("LBL_Database")
        tcManu.Header = rm.GetString("LBL_Manufacturer")
        tcManu.TooltipText = rm.GetString("LBL_Manufacturer")
        tcCatalog.Header = rm.GetString("LBL_Catalog")
        tcCatalog.TooltipText = rm.GetString("LBL_Catalog")
        tcImage.Header = rm.GetString("LBL_Image")
        tcImage.TooltipText = rm.GetString("LBL_Image")
        tcModel.Header = rm.GetString("LBL_Model")
        tcModel.TooltipText = rm.GetString("LBL_Model")
        tcHeatCap.Header = rm.GetString("LBL_HeatingCapacity")
        tcHeatCap.TooltipText = rm.GetString("LBL_HeatingCapacity")
        chkFilterBySize.Text = rm.GetString("LBL_FilterByCapacity")
        lblFilterByModel.Text = rm.GetString("LBL_FilterByModelName")
        lblFilterByManufacturer.Text = rm.GetString("LBL_FilterByManufacturer")
        lblFilterByCatalog.Text = rm.GetString("LBL_FilterByCatalog")
        grpBoilers.Text = rm.GetString("LBL_Boilers")
        tcName.Header = rm.GetString("LBL_Name")
        tcName.TooltipText = rm.GetString("LBL_Name")
        tcCompHeatCap.Header = rm.GetString("LBL_HeatingCapacity")
        tcCompHeatCap.TooltipText = rm.GetString("LBL_HeatingCapacity")
        tcAppliedUnit.Header = rm.GetString("LBL_AppliedUnit")
        tcAppliedUnit.TooltipText = rm.GetString("LBL_AppliedUnit")
        cmiDeapply.Text = rm.GetString("LBL_RemoveUnitDefinition")

        ' The steps below run in a fixed order: the project tree must exist before GetLimits reads
        ' its nodes, and MaxHeatCap and the combos must be set before InitDBList reads them as
        ' filters.
        MyBase.Initialise()

        ' Set wait cursor
        Me.Cursor = Cursors.WaitCursor

        ' initialise component list 
        InitCompList()

        GetLimits()

        InitCombos()

        ' initialise database list
        InitDBList()

        ' Reset cursor
        Me.Cursor = Cursors.Default

    End Function

    ''' <summary>
    ''' bInitialised is lowered while the combos are filled, so their SelectedIndexChanged handlers
    ''' skip the InitDBList rebuild meanwhile; it is raised again once both combos are filled.
    ''' </summary>
    Private Sub InitCombos()
        ' InitCombos only acts when the panel is already initialised, and it restores that state
        ' once both combos are filled.
        If bInitialised Then
            bInitialised = False
            InitManufacturerCombo()
            InitCatalogCombo()
            bInitialised = True
        End If
    End Sub

    Private Sub InitManufacturerCombo()
        Dim sDBPath As String = "Uri=file:" & tpdiGlobals.dbPath
        Dim SQLConn As SQLiteConnection = New SQLiteConnection(sDBPath)
        SQLConn.Open()
        cmbFilterByManufacturer.Items.Clear()
        cmbFilterByManufacturer.Items.Add(rm.GetString("LBL_AllManufacturers"))
        ' Lists only manufacturers that have at least one heat pump boiler, one name per group;
        ' index 0 stays the "all manufacturers" entry, which the filters treat as no filter.
        Dim SQLCmmd As New SQLiteCommand("SELECT m.Name FROM HeatPumpBoiler b JOIN Manufacturer m ON b.Manufacturer_ManufacturerID = m.ManufacturerID GROUP BY m.Name", SQLConn)
        Dim reader As SQLiteDataReader = SQLCmmd.ExecuteReader()
        While (reader.Read())
            cmbFilterByManufacturer.Items.Add(reader.GetString(0))
        End While
        reader.Close()
        SQLConn.Close()
        ' Changing SelectedIndex can raise the combo's SelectedIndexChanged handler, which refills
        ' the catalog combo and the database list.
        cmbFilterByManufacturer.SelectedIndex = 0
    End Sub

    Private Sub InitCatalogCombo()
        Dim sDBPath As String = "Uri=file:" & tpdiGlobals.dbPath
        Dim SQLConn As SQLiteConnection = New SQLiteConnection(sDBPath)
        SQLConn.Open()
        cmbFilterByCatalog.Items.Clear()
        cmbFilterByCatalog.Items.Add(rm.GetString("LBL_AllCatalogs"))
        ' Catalog names used by units, restricted to the chosen manufacturer when one other than
        ' the "all" entry is selected; the parameter is added under the same condition so query
        ' and parameters stay in step.
        Dim sSQL = "SELECT c.Name FROM HeatPumpBoiler b JOIN Catalog c ON b.Catalog_CatalogID = c.CatalogID JOIN Manufacturer m ON b.Manufacturer_ManufacturerID = m.ManufacturerID"
        If cmbFilterByManufacturer.SelectedIndex > 0 Then
            sSQL &= " WHERE m.Name = @MN"
        End If
        sSQL &= " GROUP BY c.Name"
        Dim SQLCmmd As New SQLiteCommand(sSQL, SQLConn)
        If cmbFilterByManufacturer.SelectedIndex > 0 Then
            SQLCmmd.Parameters.AddWithValue("@MN", cmbFilterByManufacturer.Text)
        End If
        Dim reader As SQLiteDataReader = SQLCmmd.ExecuteReader()
        Dim cnames As New List(Of String)

        While (reader.Read())
            Dim CatalogName = reader.GetString(0)
            If Not cnames.Contains(CatalogName) Then
                cnames.Add(CatalogName)
            End If
        End While
        ' Adds every ancestor catalog of each used catalog, so a parent catalog can be picked to
        ' filter on all its subcatalogs at once.
        Dim subcats As New List(Of String)
        For Each s As String In cnames
            Dim bHasParent As Boolean = False
            Dim opts As String = s
            ' Walks up the Catalog_CatalogID parent links by name until a catalog has no parent;
            ' reaching a name already collected also ends the walk, which keeps a cycle or a
            ' shared ancestor from looping or being added twice.
            While Not bHasParent
                Dim cmd = New SQLiteCommand("SELECT c0.Name FROM Catalog c0 JOIN Catalog c1 ON c1.Catalog_CatalogID = c0.CatalogID WHERE c1.Name = @CN", SQLConn)
                cmd.Parameters.AddWithValue("@CN", opts)
                Dim rdr = cmd.ExecuteReader
                If rdr.Read Then
                    opts = rdr.GetString(0)
                    If cnames.Contains(opts) OrElse subcats.Contains(opts) Then Exit While
                    subcats.Add(opts)
                Else
                    bHasParent = True
                End If
            End While
        Next
        ' Used catalogs and their ancestors are shown together in alphabetical order after the
        ' "all catalogs" entry at index 0.
        cnames.AddRange(subcats)
        cnames.Sort()
        For Each s As String In cnames
            cmbFilterByCatalog.Items.Add(s)
        Next
        cmbFilterByCatalog.SelectedIndex = 0
        SQLConn.Close()
    End Sub

    Private Sub InitDBList()
        ' Does nothing until the panel is initialised; InitCombos lowers the flag while it fills
        ' the combos so their change handlers skip this rebuild.
        If bInitialised Then
            tvaDatabase.SuspendLayout()

            ' The tree is detached from its model while the nodes are rebuilt and reattached after
            ' the last node is added.
            tvaDatabase.Model = Nothing
            Dim sDBPath As String = "Uri=file:" & tpdiGlobals.dbPath
            Dim SQLConn As SQLiteConnection = New SQLiteConnection(sDBPath)
            SQLConn.Open()
            mdlBoilerField.Nodes.Clear()
            Dim sSQL = "SELECT c.CatalogID, c.Name FROM HeatPumpBoiler b JOIN Catalog c ON b.Catalog_CatalogID = c.CatalogID JOIN Manufacturer m ON b.Manufacturer_ManufacturerID = m.ManufacturerID"
            If cmbFilterByManufacturer.SelectedIndex > 0 Then
                sSQL &= " WHERE m.Name = @MN"
            End If
            sSQL &= " GROUP BY c.CatalogID"
            Dim SQLCmmd As New SQLiteCommand(sSQL, SQLConn)
            If cmbFilterByManufacturer.SelectedIndex > 0 Then
                SQLCmmd.Parameters.AddWithValue("@MN", cmbFilterByManufacturer.Text)
            End If
            Dim reader As SQLiteDataReader = SQLCmmd.ExecuteReader()
            ' Maps each catalog ID used by a unit to a list holding its own name first and then
            ' its ancestors' names, nearest first; the catalog filter later checks the selected
            ' name against this list.
            Dim catparents As New Dictionary(Of Integer, List(Of String))

            While (reader.Read())
                Dim CatalogID As Integer = reader.GetValue(0)
                catparents(CatalogID) = New List(Of String)
                catparents(CatalogID).Add(reader.GetString(1))
            End While

            ' Same upward walk as InitCatalogCombo but by ID; it stops at a catalog with no parent
            ' or when an ancestor name is already in the list.
            For Each d As KeyValuePair(Of Integer, List(Of String)) In catparents
                Dim bHasParent As Boolean = False
                Dim opts As Integer = d.Key
                While Not bHasParent
                    Dim cmd = New SQLiteCommand("SELECT c0.CatalogID, c0.Name FROM Catalog c0 JOIN Catalog c1 ON c1.Catalog_CatalogID = c0.CatalogID WHERE c1.CatalogID = @C", SQLConn)
                    cmd.Parameters.AddWithValue("@C", opts)
                    Dim rdr = cmd.ExecuteReader
                    If rdr.Read Then
                        opts = rdr.GetValue(0)
                        Dim parent As String = rdr.GetString(1)
                        If d.Value.Contains(parent) Then Exit While
                        d.Value.Add(parent)
                    Else
                        bHasParent = True
                    End If
                End While
            Next
            ' One row per unit after GROUP BY: manufacturer name, a literal 0, catalog ID, unit
            ' name, a literal 0, logo ImageID, unit ImageID and the largest capacity among the
            ' capacity rows that passed the WHERE. Inner joins leave out units with no matching
            ' image or capacity row.
            sSQL = "SELECT m.Name, 0, c.CatalogID, b.Name, 0, mi.ImageID, bi.ImageID, MAX(bc.Capacity) FROM Manufacturer m JOIN HeatPumpBoiler b ON m.ManufacturerID = b.Manufacturer_ManufacturerID JOIN Catalog c ON c.CatalogID = b.Catalog_CatalogID JOIN Images mi ON m.Images_ImageID = mi.ImageID JOIN Images bi ON b.Images_ImageID = bi.ImageID JOIN HPB_Capacity bc ON b.HeatPumpBoilerID = bc.HeatPumpBoiler_HeatPumpBoilerID"
            ' Each active filter adds one condition, joined with AND; the matching parameters are
            ' added below under exactly the same tests.
            Dim colWheres As New Collection
            If chkFilterBySize.Checked Then
                colWheres.Add("bc.Capacity >= @HC")
            End If
            If cmbFilterByManufacturer.SelectedIndex > 0 Then
                colWheres.Add("m.Name = @MN")
            End If
            If Not String.IsNullOrEmpty(txtFilterByModel.Text) Then
                colWheres.Add("LOWER(b.Name) LIKE @BN")
            End If
            If colWheres.Count > 0 Then
                sSQL &= " WHERE "
                Dim bFirst As Boolean = True
                For Each s As String In colWheres
                    If bFirst Then
                        bFirst = False
                    Else
                        sSQL &= " AND "
                    End If
                    sSQL &= s
                Next
            End If

            sSQL &= " GROUP BY  b.HeatPumpBoilerID"

            SQLCmmd = New SQLiteCommand(sSQL, SQLConn)
            If chkFilterBySize.Checked Then
                ' Keeps units with at least one capacity row within 5% below the target or higher:
                ' with MaxHeatCap 20, @HC is 19, so a unit whose rows are 15 and 21 is kept and
                ' shows 21.
                SQLCmmd.Parameters.AddWithValue("@HC", MaxHeatCap * 0.95)
            End If
            If cmbFilterByManufacturer.SelectedIndex > 0 Then
                SQLCmmd.Parameters.AddWithValue("@MN", cmbFilterByManufacturer.Text)
            End If
            If Not String.IsNullOrEmpty(txtFilterByModel.Text) Then
                ' Case-insensitive substring match: typing "Abc" binds "%abc%" and compares it to
                ' the lowered unit name.
                SQLCmmd.Parameters.AddWithValue("@BN", "%" & txtFilterByModel.Text.ToLower & "%")
            End If

            reader = SQLCmmd.ExecuteReader()
            While (reader.Read())
                ' ignore blank manu entries - if manu name is empty then skip
                If Not reader.IsDBNull(0) Then
                    ' The catalog filter is applied here in code rather than in SQL, so a unit
                    ' passes when the selected catalog is its own catalog or any ancestor. Every
                    ' catalog ID returned here was also returned by the first query, which used
                    ' the same manufacturer filter, so the lookup finds a key.
                    If cmbFilterByCatalog.SelectedIndex <= 0 OrElse catparents(reader.GetValue(2)).Contains(cmbFilterByCatalog.Text) Then
                        Dim iManuLogo As Integer = reader.GetValue(5)
                        ' Logos with ImageID of 1 or less get no picture; any other ID is loaded
                        ' from Images once and cached.
                        If iManuLogo > 1 Then
                            If Not dictManuImg.ContainsKey(iManuLogo) Then
                                Dim cmdLogoDetails = New SQLiteCommand("SELECT Images.Image FROM Images WHERE Images.ImageID = @I", SQLConn)
                                cmdLogoDetails.Parameters.AddWithValue("@I", iManuLogo)
                                Dim rdrLogoDetails = cmdLogoDetails.ExecuteReader
                                If rdrLogoDetails.Read Then
                                    If rdrLogoDetails.IsDBNull(0) Then
                                        dictManuImg.Add(iManuLogo, Nothing)
                                    Else
                                        Dim img As Bitmap = Nothing
                                        Dim blob As Byte() = DirectCast(rdrLogoDetails.GetValue(0), Byte())
                                        Dim stream As New MemoryStream(blob)
                                        Dim btm As New Bitmap(stream)
                                        btm.SetResolution(96, 96)
                                        ' Fits the logo into 16 by 16 keeping its aspect ratio: a
                                        ' 64 wide, 32 high image has ratio 0.5, so it becomes 16
                                        ' by CInt(16 * 0.5) = 8; a 32 wide, 64 high one becomes 8
                                        ' by 16.
                                        If btm.Height / btm.Width > 16 / 16 Then
                                            img = New Bitmap(CInt(16 * (btm.Width / btm.Height)), 16)
                                        Else
                                            img = New Bitmap(16, CInt(16 * (btm.Height / btm.Width)))
                                        End If
                                        Dim g = Graphics.FromImage(img)
                                        g.DrawImage(btm, 0, 0, img.Width + 1, img.Height + 1)
                                        g.Dispose()
                                        btm.Dispose()
                                        stream.Dispose()
                                        dictManuImg.Add(iManuLogo, img)
                                    End If
                                Else
                                    dictManuImg.Add(iManuLogo, Nothing)
                                End If
                            End If
                        Else
                            If Not dictManuImg.ContainsKey(iManuLogo) Then dictManuImg.Add(iManuLogo, Nothing)
                        End If

                        Dim iUnitImage As Integer = reader.GetValue(6)
                        If iUnitImage > 1 Then
                            If Not dictUnitImg.ContainsKey(iUnitImage) Then
                                Dim cmdLogoDetails = New SQLiteCommand("SELECT Images.Image FROM Images WHERE Images.ImageID = @I", SQLConn)
                                cmdLogoDetails.Parameters.AddWithValue("@I", iUnitImage)
                                Dim rdrLogoDetails = cmdLogoDetails.ExecuteReader
                                If rdrLogoDetails.Read Then
                                    If rdrLogoDetails.IsDBNull(0) Then
                                        dictUnitImg.Add(iUnitImage, Nothing)
                                    Else
                                        Dim img As Bitmap = Nothing
                                        Dim blob As Byte() = DirectCast(rdrLogoDetails.GetValue(0), Byte())
                                        Dim stream As New MemoryStream(blob)
                                        Dim btm As New Bitmap(stream)
                                        btm.SetResolution(96, 96)
                                        ' Fits the unit picture into 48 wide by 30 high keeping
                                        ' its aspect ratio: a 100 by 100 image has ratio 1, above
                                        ' 30/48 = 0.625, so it becomes 30 by 30; a 200 wide, 50
                                        ' high image becomes 48 by CInt(48 * 0.25) = 12.
                                        If btm.Height / btm.Width > 30 / 48 Then
                                            img = New Bitmap(CInt(30 * (btm.Width / btm.Height)), 30)
                                        Else
                                            img = New Bitmap(48, CInt(48 * (btm.Height / btm.Width)))
                                        End If
                                        Dim g = Graphics.FromImage(img)
                                        g.DrawImage(btm, 0, 0, img.Width + 1, img.Height + 1)
                                        g.Dispose()
                                        btm.Dispose()
                                        stream.Dispose()
                                        dictUnitImg.Add(iUnitImage, img)
                                    End If
                                Else
                                    dictUnitImg.Add(iUnitImage, Nothing)
                                End If
                            End If
                        Else
                            If Not dictUnitImg.ContainsKey(iUnitImage) Then dictUnitImg.Add(iUnitImage, Nothing)
                        End If

                        ' The node's catalog value is the whole name list from catparents, own
                        ' catalog first; the Tag holds the unit name.
                        Dim BUN As New BoilerUnitNode(reader.GetValue(0), catparents(reader.GetValue(2)), reader.GetValue(3), reader.GetValue(7), dictManuImg(iManuLogo), dictUnitImg(iUnitImage)) With {.Tag = reader.GetValue(3)}
                        mdlBoilerField.Nodes.Add(BUN)
                    End If
                End If
            End While
            tvaDatabase.Model = mdlBoilerField
            SQLConn.Close()
            ' Reapplies the last sort after a rebuild. A column's SortOrder holds the direction
            ' its next click will apply, so Ascending means the list was last sorted Descending
            ' and the reverse. Only the first marked column is used; the column click handler
            ' leaves at most one marked.
            For Each t As TreeColumn In tvaDatabase.Columns
                If t.SortOrder <> SortOrder.None Then
                    If t.SortOrder = SortOrder.Ascending Then
                        SortDatabaseColumn(t.Index, SortOrder.Descending)
                    Else
                        SortDatabaseColumn(t.Index, SortOrder.Ascending)
                    End If
                    Exit For
                End If
            Next
            tvaDatabase.ResumeLayout()
        End If
    End Sub

    Private Sub InitCompList()
        ' Groups boilers by the unit name applied to them, so each distinct name is looked up in
        ' the database only once.
        If bInitialised Then
            Dim boilerlist As New Dictionary(Of String, List(Of Comp))
            mdlCompField.Nodes.Clear()
            For Each gp As CompGroup In tpdiGlobals.tpdiModel.ComponentGroups
                Dim compgroupnode As New CompGroupNode(gp) With {.Tag = gp, .Image = imgTreeIcons.Images("plantroom")}
                mdlCompField.Nodes.Add(compgroupnode)
                'Add component items
                For Each c As CompBase In gp.PlantSide
                    ' Only single and multi boilers appear under a group node; other plant side
                    ' components are skipped.
                    If c.Type = ComponentType.singleBoiler Or c.Type = ComponentType.multiBoiler Then
                        Dim boiler As BoilerComp = DirectCast(c, BoilerComp)
                        Dim compnodeitem As New BoilerCompNode(boiler) With {.Tag = boiler, .Image = imgTreeIcons.Images("boiler")}
                        compgroupnode.Nodes.Add(compnodeitem)
                        If Not String.IsNullOrEmpty(boiler.AppliedUnit) Then
                            If Not boilerlist.ContainsKey(boiler.AppliedUnit) Then
                                boilerlist(boiler.AppliedUnit) = New List(Of Comp)
                            End If
                            boilerlist(boiler.AppliedUnit).Add(boiler)
                        End If
                    End If
                Next
            Next

            ' Check whether the target boilers exist in database...
            Dim sDBPath As String = "Uri=file:" & tpdiGlobals.dbPath
            Dim SQLConn As SQLiteConnection = New SQLiteConnection(sDBPath)
            SQLConn.Open()

            For Each d As KeyValuePair(Of String, List(Of Comp)) In boilerlist
                Dim SQLCmmd As New SQLiteCommand("SELECT b.Name FROM HeatPumpBoiler b WHERE b.Name = @BName", SQLConn)
                SQLCmmd.Parameters.AddWithValue("@BName", d.Key)
                Dim reader As SQLiteDataReader = SQLCmmd.ExecuteReader()
                ' An applied unit name with no matching HeatPumpBoiler row is reported and cleared
                ' on every boiler that carries it.
                If Not reader.Read Then
                    MsgBox(String.Format(rm.GetString("FMT_NoRecordsFoundUnitSettingDisregarded"), d.Key))
                    For Each u As Comp In d.Value
                        u.AppliedUnit = ""
                    Next
                End If
            Next
            SQLConn.Close()

            tvaBoilers.Model = mdlCompField
            ' The tree is expanded so every boiler is visible under its group.
            tvaBoilers.ExpandAll()
        End If
    End Sub

    Private Sub tvaDatabase_ItemDrag(sender As Object, e As ItemDragEventArgs) Handles tvaDatabase.ItemDrag
        ' Drags the whole selection collection; the drop handlers cast it back as a
        ' ReadOnlyCollection of TreeNodeAdv and use only its first node's Tag as the unit.
        tvaDatabase.DoDragDrop(tvaDatabase.SelectedNodes, DragDropEffects.All)
    End Sub
    Private Sub tvaBoilers_DragOver(sender As Object, e As DragEventArgs) Handles tvaBoilers.DragOver
        'a unit should be selected in the database
        Dim bui As BoilerUnitNode = DirectCast(DirectCast(e.Data.GetData(GetType(ReadOnlyCollection(Of TreeNodeAdv))), ReadOnlyCollection(Of TreeNodeAdv))(0).Tag, BoilerUnitNode)
        'Get nodes
        Dim nodes As List(Of TreeNodeAdv)
        ' Dropping on empty space between or below nodes is refused.
        If tvaBoilers.DropPosition.Node Is Nothing Then
            e.Effect = DragDropEffects.None
            Return
        End If
        ' Dropping on a selected node targets the whole selection; dropping on an unselected node
        ' targets only that node.
        If tvaBoilers.DropPosition.Node.IsSelected Then
            nodes = tvaBoilers.SelectedNodes.ToList
        Else
            nodes = New List(Of TreeNodeAdv)
            nodes.Add(tvaBoilers.DropPosition.Node)
        End If
        'Make a flat list
        Dim flatNodes As List(Of TreeNodeAdv) = MakeFlatList(nodes)
        Dim CanAssign As Boolean = True
        For Each tnode As TreeNodeAdv In flatNodes
            Dim n As CompBaseNode = DirectCast(tnode.Tag, CompBaseNode)
            Dim bcn As BoilerCompNode
            ' node type should be SINGLEBOILER or MULTIBOILER
            If n.Type = ComponentType.multiBoiler Or n.Type = ComponentType.singleBoiler Then
                bcn = DirectCast(n, BoilerCompNode)
            End If
        Next
        If CanAssign Then
            e.Effect = DragDropEffects.Move
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub
    Private Sub tvaBoilers_DragDrop(sender As Object, e As DragEventArgs) Handles tvaBoilers.DragDrop
        Dim bui As BoilerUnitNode = DirectCast(DirectCast(e.Data.GetData(GetType(ReadOnlyCollection(Of TreeNodeAdv))), ReadOnlyCollection(Of TreeNodeAdv))(0).Tag, BoilerUnitNode)

        'Get nodes
        Dim nodes As List(Of TreeNodeAdv)
        ' Same target rule as DragOver: the whole selection when the drop node is selected,
        ' otherwise just that node. Flattening then adds every descendant, so dropping on a group
        ' node reaches all its boilers.
        If tvaBoilers.DropPosition.Node.IsSelected Then
            nodes = tvaBoilers.SelectedNodes.ToList
        Else
            nodes = New List(Of TreeNodeAdv)
            nodes.Add(tvaBoilers.DropPosition.Node)
        End If

        'Make a flat list
        Dim flatNodes As List(Of TreeNodeAdv) = MakeFlatList(nodes)
        ' Loops over a copy so that nodes the user declines can be removed from flatNodes during
        ' the loop. A multi boiler asks for confirmation once per node, and answering No leaves
        ' that boiler unchanged.
        For Each tnode As TreeNodeAdv In flatNodes.ToList
            Dim n As CompBaseNode = DirectCast(tnode.Tag, CompBaseNode)
            Dim bcn As BoilerCompNode
            ' node type should be SINGLEBOILER or MULTIBOILER
            If n.Type = ComponentType.multiBoiler Or n.Type = ComponentType.singleBoiler Then
                bcn = DirectCast(n, BoilerCompNode)
                If bcn.Type = ComponentType.multiBoiler Then
                    Dim bn = DirectCast(bcn.Tag, BoilerComp)
                    If MsgBox(rm.GetString("STR_ImportingUnitOntoMultiBoilerOverwriteContinue"), MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                        flatNodes.Remove(tnode)
                    End If
                End If
            End If
        Next
        ' Add Unit to unitname
        For Each tNode In flatNodes
            Dim n As CompBaseNode = tNode.Tag
            If n.Type = ComponentType.multiBoiler Or n.Type = ComponentType.singleBoiler Then
                ' Only the unit's name is stored on the boiler; InitCompList later checks each
                ' stored name against the database.
                DirectCast(n, BoilerCompNode).AppliedUnit = bui.BoilerName
            End If
        Next
        Me.tvaBoilers.Refresh()
    End Sub
    ''' <summary>
    ''' Expands the given nodes into a list holding each node and all its descendants, in
    ''' depth-first pre-order.
    ''' </summary>
    Public Function MakeFlatList(ByVal items As List(Of TreeNodeAdv)) As List(Of TreeNodeAdv)
        Dim result As New List(Of TreeNodeAdv)
        For Each item As TreeNodeAdv In items
            GetFlatItems(item, result)
        Next
        Return result
    End Function

    Private Sub GetFlatItems(ByVal root As TreeNodeAdv, ByVal items As List(Of TreeNodeAdv))
        ' Skips a node already collected, so overlapping input gives each node once: with a group
        ' and one of its boilers both selected, the boiler appears only once. Contains is a linear
        ' scan, so cost grows with the square of the list size.
        If items.Contains(root) Then Return
        items.Add(root)
        For Each child As TreeNodeAdv In root.Children
            GetFlatItems(child, items)
        Next
    End Sub

    Private Sub tvaBoilers_NodeMouseClick(sender As Object, e As TreeNodeAdvMouseEventArgs) Handles tvaBoilers.NodeMouseClick
        If e.Button = MouseButtons.Right Then
            ' Opens the context menu at the screen cursor position, whatever node was clicked; the
            ' menu acts on the current selection.
            cmsBoilers.Show(System.Windows.Forms.Cursor.Position.X, System.Windows.Forms.Cursor.Position.Y)
        End If
    End Sub

    Private Sub cmiDeapply_Click(sender As Object, e As EventArgs) Handles cmiDeapply.Click
        Dim nodes As List(Of TreeNodeAdv) = tvaBoilers.SelectedNodes.ToList
        ' Clears the applied unit on every selected boiler and on every boiler under a selected
        ' group.
        Dim flatNodes As List(Of TreeNodeAdv) = MakeFlatList(nodes)
        For Each tNode In flatNodes
            Dim n As CompBaseNode = tNode.Tag
            If n.Type = ComponentType.multiBoiler Or n.Type = ComponentType.singleBoiler Then
                DirectCast(n, BoilerCompNode).AppliedUnit = ""
            End If
        Next
        Me.tvaBoilers.Refresh()
    End Sub

    Private Sub GetLimits()
        Dim treenodes As List(Of TreeNodeAdv)
        ' Without a selection, all nodes are scanned, so MaxHeatCap becomes the largest capacity
        ' in the whole project.
        If tvaBoilers.SelectedNodes.Count = 0 Then
            treenodes = tvaBoilers.AllNodes.ToList
        Else
            treenodes = tvaBoilers.SelectedNodes.ToList
        End If
        MaxHeatCap = 0
        Dim flatNodes As List(Of TreeNodeAdv) = MakeFlatList(treenodes)
        For Each tnode As TreeNodeAdv In flatNodes
            Dim cn As CompBaseNode = tnode.Tag
            If cn.Type = ComponentType.singleBoiler Or cn.Type = ComponentType.multiBoiler Then
                Dim bn As BoilerCompNode = DirectCast(cn, BoilerCompNode)
                If bn.HeatingCapacity > MaxHeatCap Then MaxHeatCap = bn.HeatingCapacity
            End If
        Next
    End Sub

    Private Sub tvaBoilers_SelectionChanged(sender As Object, e As EventArgs) Handles tvaBoilers.SelectionChanged
        ' The capacity filter follows the selection: selecting a boiler of capacity 40 recomputes
        ' MaxHeatCap as 40 and rebuilds the list with a threshold of 38.
        GetLimits()
        InitDBList()
    End Sub

    Private Sub cmbFilterByManufacturer_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbFilterByManufacturer.SelectedIndexChanged
        InitCatalogCombo()
        InitDBList()
    End Sub

    Private Sub cmbFilterByCatalog_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbFilterByCatalog.SelectedIndexChanged
        InitDBList()
    End Sub

    Private Sub txtFilterByModel_TextChanged(sender As Object, e As EventArgs) Handles txtFilterByModel.TextChanged
        InitDBList()
    End Sub

    ''' <summary>
    ''' Reorders the database model by column index: 0 manufacturer, 1 catalog, 3 unit name and 4
    ''' heating capacity, which is passed as text to DecimalComparer. Column 2, the image, and any
    ''' other index return False without changing anything.
    ''' </summary>
    Private Function SortDatabaseColumn(ByVal _c As Integer, ByVal _o As SortOrder) As Boolean
        Dim sortednodes As System.Linq.IOrderedEnumerable(Of Node) = Nothing
        Select Case _o
            Case SortOrder.Ascending
                Select Case _c
                    Case 0 : sortednodes = mdlBoilerField.Nodes.OrderBy(Function(a) CType(a, BoilerUnitNode).Manufacturer)
                    Case 1 : sortednodes = mdlBoilerField.Nodes.OrderBy(Function(a) CType(a, BoilerUnitNode).Catalog)
                    Case 3 : sortednodes = mdlBoilerField.Nodes.OrderBy(Function(a) CType(a, BoilerUnitNode).BoilerName)
                    Case 4 : sortednodes = mdlBoilerField.Nodes.OrderBy(Function(a) CStr(CType(a, BoilerUnitNode).HeatingCapacity), New DecimalComparer(SortOrder.Ascending))
                    Case Else : Return False
                End Select
            Case SortOrder.Descending
                Select Case _c
                    Case 0 : sortednodes = mdlBoilerField.Nodes.OrderByDescending(Function(a) CType(a, BoilerUnitNode).Manufacturer)
                    Case 1 : sortednodes = mdlBoilerField.Nodes.OrderByDescending(Function(a) CType(a, BoilerUnitNode).Catalog)
                    Case 3 : sortednodes = mdlBoilerField.Nodes.OrderByDescending(Function(a) CType(a, BoilerUnitNode).BoilerName)
                    Case 4 : sortednodes = mdlBoilerField.Nodes.OrderByDescending(Function(a) CStr(CType(a, BoilerUnitNode).HeatingCapacity), New DecimalComparer(SortOrder.Ascending))
                    Case Else : Return False
                End Select
            Case Else : Return False
        End Select
        ' Removing and re-adding each node in sorted order moves them to the end one by one, so
        ' the model ends up in exactly the sorted order.
        For Each bui In sortednodes
            Dim bun As BoilerUnitNode = DirectCast(bui, BoilerUnitNode)
            mdlBoilerField.Nodes.Remove(bun)
            mdlBoilerField.Nodes.Add(bun)
        Next
        tvaDatabase.Update()
        Return True
    End Function

    Private Sub tvaDatabase_ColumnClicked(sender As Object, e As TreeColumnEventArgs) Handles tvaDatabase.ColumnClicked
        ' A column's SortOrder stores the direction of its next click: None or Ascending sorts
        ' ascending and stores Descending; Descending sorts descending and stores Ascending. A
        ' failed sort leaves the stored order unchanged.
        Dim prevOrder As SortOrder = e.Column.SortOrder
        Select Case e.Column.SortOrder
            Case SortOrder.None, SortOrder.Ascending
                If SortDatabaseColumn(e.Column.Index, SortOrder.Ascending) Then
                    e.Column.SortOrder = SortOrder.Descending
                End If
            Case SortOrder.Descending
                If SortDatabaseColumn(e.Column.Index, SortOrder.Descending) Then
                    e.Column.SortOrder = SortOrder.Ascending
                End If
        End Select

        ' After a successful sort every other column is reset to None, so at most one column stays
        ' marked, which the re-sort at the end of InitDBList relies on.
        If e.Column.SortOrder <> prevOrder Then
            For Each col As TreeColumn In tvaDatabase.Columns
                If col IsNot e.Column Then col.SortOrder = SortOrder.None
            Next
        End If
    End Sub

    Private Sub chkFilterBySize_CheckedChanged(sender As Object, e As EventArgs) Handles chkFilterBySize.CheckedChanged
        ' Toggling the capacity filter rebuilds the list; the threshold uses the MaxHeatCap
        ' already computed for the current selection.
        InitDBList()
    End Sub
End Class
