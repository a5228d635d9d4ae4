' Lets the user browse recovery ventilator units stored in a SQLite database and assign one to
' exchanger components of the current model. The left tree (tvaExchangers, backed by mdlCompField)
' shows each component group with its exchanger components. The right tree (tvaDatabase, backed by
' mdlExchangerField) lists database units filtered by manufacturer, catalog, model name and design
' flow rate. Selection, filter and combo changes rebuild the unit list, and GetLimits must run
' before InitDBList so the flow threshold matches the current selection. Dragging a unit onto
' component nodes writes its name into AppliedUnit, and the context menu clears it again.
Imports System.Collections.ObjectModel
Imports System.Data.SQLite
Imports System.Resources
Imports System.Text
Imports EDSL.Controls.Tree

Public Class pnlExchangers
    Inherits pnlBase

    ''' <summary>
    ''' Source of every localised label, column header and message text shown by this panel.
    ''' </summary>
    Private rm As ResourceManager = My.Resources.ResourceManager

    Sub New()
        InitializeComponent()
    End Sub

#Region "Values"

    ''' <summary>
    ''' Backs tvaDatabase as a flat list with one node per unit. InitDBList rebuilds it and
    ''' SortDatabaseColumn reorders it in place.
    ''' </summary>
    Dim mdlExchangerField As TreeModel = New TreeModel()
    ''' <summary>
    ''' Backs tvaExchangers, with group nodes at the top and exchanger component nodes beneath them.
    ''' </summary>
    Dim mdlCompField As TreeModel = New TreeModel()

    ''' <summary>
    ''' Largest DesignFlowRate among the exchangers in scope, set by GetLimits. InitDBList reads it
    ''' when the flow-rate filter is checked.
    ''' </summary>
    Private sDesignFlowRate As Single

    ''' <summary>
    ''' Caches of scaled icons keyed by ImageID, kept across rebuilds so each image is read and
    ''' decoded once per panel. Nothing is cached for absent images so they are not queried again.
    ''' </summary>
    Dim dictManuImg As New Dictionary(Of Integer, Bitmap)
    Dim dictUnitImg As New Dictionary(Of Integer, Bitmap)

#End Region

#Region "Initialise panel"

    Public Overrides Function Initialise() As Boolean
        grpDatabase.Text = rm.GetString("LBL_Database")
        tcManu.Header = rm.GetString("LBL_Manufacturer") : tcManu.TooltipText = rm.GetString("LBL_Manufacturer")
        tcCatalog.Header = rm.GetString("LBL_Catalog") : tcCatalog.TooltipText = rm.GetString("LBL_Catalog")
        tcImage.Header = rm.GetString("LBL_Image") : tcImage.TooltipText = rm.GetString("LBL_Image")
        tcModel.Header = rm.GetString("LBL_Model") : tcModel.TooltipText = rm.GetString("LBL_Model")
        tcFlowRate.Header = rm.GetString("LBL_DesignFlowRate") : tcFlowRate.TooltipText = rm.GetString("LBL_DesignFlowRate")
        chkFilterBySize.Text = rm.GetString("LBL_FilterByDesignFlowRate")
        lblFilterByModel.Text = rm.GetString("LBL_FilterByModelName")
        lblFilterByManufacturer.Text = rm.GetString("LBL_FilterByManufacturer")
        lblFilterByCatalog.Text = rm.GetString("LBL_FilterByCatalog")
        grpExchangers.Text = rm.GetString("LBL_RecoveryVentilators")
        tcName.Header = rm.GetString("LBL_Name") : tcName.TooltipText = rm.GetString("LBL_Name")
        tcDesignFlowRate.Header = rm.GetString("LBL_DesignFlowRate") : tcDesignFlowRate.TooltipText = rm.GetString("LBL_DesignFlowRate")
        tcAppliedUnit.Header = rm.GetString("LBL_AppliedUnit") : tcAppliedUnit.TooltipText = rm.GetString("LBL_AppliedUnit")
        cmiDeapply.Text = rm.GetString("LBL_RemoveUnitDefinition")
        ' InitCompList and InitDBList only do work while bInitialised is set, so they depend on
        ' its value once the base initialisation has run.
        MyBase.Initialise()

        ' Order matters here: the component tree is built first, GetLimits then reads it for the
        ' flow threshold, and the combos are filled before the unit list that filters on them.
        Me.Cursor = Cursors.WaitCursor
        InitCompList()
        GetLimits()
        InitCombos()
        InitDBList()
        Me.Cursor = Cursors.Default
    End Function

#End Region

    ''' <summary>
    ''' Runs only once the panel is initialised; bInitialised is lowered while both combos are
    ''' filled and raised again afterwards.
    ''' </summary>
    Private Sub InitCombos()
        If bInitialised Then
            bInitialised = False
            InitManufacturerCombo()
            InitCatalogCombo()
            bInitialised = True
        End If
    End Sub

    Private Sub InitManufacturerCombo()
        ' Each database method opens its own connection from tpdiGlobals.dbPath and closes it
        ' before returning.
        Dim dbConString As String = "Uri=file:" & tpdiGlobals.dbPath
        Dim sConnection As New SQLiteConnection(dbConString)
        sConnection.Open()

        cmbFilterByManufacturer.Items.Clear()
        cmbFilterByManufacturer.Items.Add(rm.GetString("LBL_AllManufacturers"))
        ' The join with GROUP BY lists each manufacturer once, and only manufacturers that have at
        ' least one unit.
        Dim sqlcmd As String = "SELECT m.Name FROM RecoveryVentilator rv JOIN Manufacturer m ON rv.Manufacturer_ManufacturerID = m.ManufacturerID GROUP BY m.Name"
        Dim cmd As SQLiteCommand = New SQLiteCommand(sqlcmd, sConnection)
        Dim reader As SQLiteDataReader = cmd.ExecuteReader
        While reader.Read
            cmbFilterByManufacturer.Items.Add(reader.GetString(0))
        End While
        reader.Close()
        sConnection.Close()
        ' Index 0 is the "all manufacturers" entry. Setting it raises SelectedIndexChanged, whose
        ' handler refills the catalog combo; its InitDBList call does nothing while InitCombos
        ' holds bInitialised low.
        cmbFilterByManufacturer.SelectedIndex = 0
    End Sub

    Private Sub InitCatalogCombo()
        Dim dbConString As String = "Uri=file:" & tpdiGlobals.dbPath
        Dim sConnection As New SQLiteConnection(dbConString)
        sConnection.Open()

        cmbFilterByCatalog.Items.Clear()
        cmbFilterByCatalog.Items.Add(rm.GetString("LBL_AllCatalogs"))

        Dim sqlcmd As String = "SELECT c.Name " &
                                               "FROM RecoveryVentilator rv " &
                                               "JOIN Catalog c ON rv.Catalog_CatalogID = c.CatalogID " &
                                               "JOIN Manufacturer m ON rv.Manufacturer_ManufacturerID = m.ManufacturerID"
        ' Index 0 (all) and -1 (nothing selected) leave the catalogs unrestricted. Only a real
        ' manufacturer adds the WHERE clause, and its parameter is bound below under the same
        ' test.
        If cmbFilterByManufacturer.SelectedIndex > 0 Then
            sqlcmd &= " WHERE m.Name = @MN"
        End If
        sqlcmd &= " GROUP BY c.Name"
        Dim cmd As SQLiteCommand = New SQLiteCommand(sqlcmd, sConnection)
        If cmbFilterByManufacturer.SelectedIndex > 0 Then
            cmd.Parameters.AddWithValue("@MN", cmbFilterByManufacturer.Text)
        End If
        Dim reader As SQLiteDataReader = cmd.ExecuteReader

        Dim lCatalogNames As New List(Of String)
        Dim ct As String

        While reader.Read
            ct = reader.GetString(0)
            If Not lCatalogNames.Contains(ct) Then
                lCatalogNames.Add(ct)
            End If
        End While

        Dim lNewNames As New List(Of String)

        ' Walks up the parent links of each catalog so that ancestor catalogs also appear. This
        ' lets the user filter by a parent that has no units of its own, matching the ancestry
        ' lists built in InitDBList.
        For Each catalogName As String In lCatalogNames
            Dim bParentOK As Boolean = False
            Dim ctParent As String = catalogName

            While Not bParentOK ''Test has a parent
                Dim cmdParent As SQLiteCommand = New SQLiteCommand("SELECT c0.Name " &
                                                                   "FROM Catalog c0 " &
                                                                   "JOIN Catalog c1 ON c1.Catalog_CatalogID = c0.CatalogID " &
                                                                   "WHERE c1.Name = @CN", sConnection)
                cmdParent.Parameters.AddWithValue("@CN", ctParent)
                Dim rdrParent As SQLiteDataReader = cmdParent.ExecuteReader
                If rdrParent.Read Then
                    ctParent = rdrParent.GetString(0)
                    ' Climbing stops at a name already listed. Such a name either gets its own
                    ' walk in this loop or was added by an earlier walk that went past it, and the
                    ' stop also ends any loop in the parent links.
                    If lCatalogNames.Contains(ctParent) OrElse lNewNames.Contains(ctParent) Then
                        Exit While
                    Else
                        lNewNames.Add(ctParent)
                    End If
                Else
                    bParentOK = True
                End If
            End While
        Next
        ' Ancestors are merged in and sorted alphabetically. The "all catalogs" entry was added
        ' before this and stays at index 0.
        lCatalogNames.AddRange(lNewNames)
        lCatalogNames.Sort()
        For Each catalogName As String In lCatalogNames
            cmbFilterByCatalog.Items.Add(catalogName)
        Next

        ' Selecting index 0 raises SelectedIndexChanged on the catalog combo, which rebuilds the
        ' unit list once bInitialised is set.
        cmbFilterByCatalog.SelectedIndex = 0
        sConnection.Close()
    End Sub

    Private Sub InitDBList()
        If bInitialised Then
            tvaDatabase.SuspendLayout()
            ' The model is detached while nodes are rebuilt and reattached after the reader loop.
            tvaDatabase.Model = Nothing
            Dim dbConString As String = "Uri=file:" & tpdiGlobals.dbPath

            Dim sConnection As New SQLiteConnection(dbConString)
            sConnection.Open()

            mdlExchangerField.Nodes.Clear()

            'Make dictionary of catalogues
            Dim sqlcmd As String = "SELECT c.CatalogID, c.Name " &
                                   "FROM RecoveryVentilator rv " &
                                   "JOIN Catalog c ON rv.Catalog_CatalogID = c.CatalogID " &
                                   "JOIN Manufacturer m ON rv.Manufacturer_ManufacturerID = m.ManufacturerID"
            ' Only catalogs holding units of the selected manufacturer are collected, because only
            ' those units can pass the manufacturer filter below.
            If cmbFilterByManufacturer.SelectedIndex > 0 Then
                sqlcmd &= " WHERE m.Name = @MN"
            End If
            sqlcmd &= " GROUP BY c.CatalogID"
            Dim cmd As SQLiteCommand = New SQLiteCommand(sqlcmd, sConnection)
            If cmbFilterByManufacturer.SelectedIndex > 0 Then
                cmd.Parameters.AddWithValue("@MN", cmbFilterByManufacturer.Text)
            End If
            Dim reader As SQLiteDataReader = cmd.ExecuteReader

            Dim dictCatalogs As New Dictionary(Of Integer, List(Of String))

            While reader.Read
                ' Each catalog ID maps to a list whose first entry is the catalog's own name. Its
                ' ancestors' names are appended below.
                Dim ct As Integer = reader.GetValue(0)
                dictCatalogs(ct) = New List(Of String)
                dictCatalogs(ct).Add(reader.GetString(1))
            End While

            ''Add parent catalog names
            For Each kvp As KeyValuePair(Of Integer, List(Of String)) In dictCatalogs
                ' Appends ancestor names nearest first. For example, catalog C under B under A
                ' gives [C, B, A]. This list becomes the unit node's catalog value and is what the
                ' catalog filter searches.
                Dim bParentOK As Boolean = False
                Dim ctParent As Integer = kvp.Key

                While Not bParentOK ''Test has a parent
                    Dim cmdParent As SQLiteCommand = New SQLiteCommand("SELECT c0.CatalogID, c0.Name " & "FROM Catalog c0 " & "JOIN Catalog c1 ON c1.Catalog_CatalogID = c0.CatalogID " & "WHERE c1.CatalogID = @C", sConnection)
                    cmdParent.Parameters.AddWithValue("@C", ctParent)
                    Dim rdrParent As SQLiteDataReader = cmdParent.ExecuteReader
                    If rdrParent.Read Then
                        ctParent = rdrParent.GetValue(0)
                        Dim sc = rdrParent.GetString(1)
                        ' A name already in the list means the parent chain has come round again,
                        ' so the walk stops there.
                        If kvp.Value.Contains(sc) Then
                            Exit While
                        Else
                            kvp.Value.Add(sc)
                        End If
                    Else
                        bParentOK = True
                    End If
                End While
            Next

            ''
            '' Build table
            sqlcmd = "SELECT m.Name, 0, c.CatalogID, rv.Name, 0, mi.ImageID, rvi.ImageID, MAX(rvp.FlowRate) FROM Manufacturer m JOIN RecoveryVentilator rv " &
                     "ON m.ManufacturerID = rv.Manufacturer_ManufacturerID JOIN Catalog c ON c.CatalogID = rv.Catalog_CatalogID JOIN Images mi " &
                     "ON m.Images_ImageID = mi.ImageID JOIN Images rvi ON rv.Images_ImageID = rvi.ImageID JOIN RV_Parameters rvp " &
                     "ON rv.RecoveryVentilatorID = rvp.RecoveryVentilator_RecoveryVentilatorID"

            ' Filter clauses are collected and joined with AND. Their parameters are bound further
            ' down under the same three conditions, so the two places must stay in step.
            Dim lFilters As New Collection
            If chkFilterBySize.Checked Then
                lFilters.Add("rvp.FlowRate >= @DFR")
            End If
            If cmbFilterByManufacturer.SelectedIndex > 0 Then
                lFilters.Add("m.Name = @MN")
            End If
            If Not String.IsNullOrEmpty(txtFilterByModel.Text) Then
                lFilters.Add("LOWER(rv.Name) LIKE @BN")
            End If

            If lFilters.Count > 0 Then
                sqlcmd &= " WHERE "
                Dim bFirstFilter As Boolean = True
                For Each filter As String In lFilters
                    If bFirstFilter Then
                        bFirstFilter = False
                    Else
                        sqlcmd &= " AND "
                    End If
                    sqlcmd &= filter
                Next
            End If
            ' Grouping per unit makes MAX(rvp.FlowRate) the largest parameter row that passed the
            ' WHERE filters, not the largest row overall.
            sqlcmd &= " GROUP BY rv.RecoveryVentilatorID"

            cmd = New SQLiteCommand(sqlcmd, sConnection)
            If chkFilterBySize.Checked Then
                ' The threshold is 95% of the design flow. For example, a design flow of 1200
                ' gives 1140, and a unit is kept if any of its parameter rows reaches that.
                cmd.Parameters.AddWithValue("@DFR", sDesignFlowRate * 0.95)
            End If
            If cmbFilterByManufacturer.SelectedIndex > 0 Then
                cmd.Parameters.AddWithValue("@MN", cmbFilterByManufacturer.Text)
            End If
            If Not String.IsNullOrEmpty(txtFilterByModel.Text) Then
                ' Case-insensitive substring match. Typing "Ab" binds "%ab%", which is compared
                ' against LOWER(rv.Name).
                cmd.Parameters.AddWithValue("@BN", "%" & txtFilterByModel.Text.ToLower & "%")
            End If

            reader = cmd.ExecuteReader
            While reader.Read
                ' Rows whose manufacturer name is null are skipped.
                If Not reader.IsDBNull(0) Then
                    ' The catalog filter is applied here rather than in SQL. A unit is kept when
                    ' the selected name is its own catalog or any of its ancestors, so choosing a
                    ' parent catalog shows every unit below it.
                    If cmbFilterByCatalog.SelectedIndex <= 0 OrElse dictCatalogs(reader.GetValue(2)).Contains(cmbFilterByCatalog.Text) Then
                        'Create image for manufacturer
                        Dim iManuImage As Integer = reader.GetValue(5)
                        ' ImageIDs of 1 or below are cached as Nothing without a query. Every
                        ' branch adds the key, so the dictionary lookups at the node creation
                        ' always succeed.
                        If iManuImage > 1 Then
                            If Not dictManuImg.ContainsKey(iManuImage) Then
                                Dim cmdImg As SQLiteCommand = New SQLiteCommand("SELECT Images.Image FROM Images WHERE Images.ImageID = @I", sConnection)
                                cmdImg.Parameters.AddWithValue("@I", iManuImage)
                                Dim rdrImg As SQLiteDataReader = cmdImg.ExecuteReader
                                If rdrImg.Read Then
                                    If rdrImg.IsDBNull(0) Then
                                        dictManuImg.Add(iManuImage, Nothing)
                                    Else
                                        Dim img As Bitmap = Nothing
                                        Dim b As Byte() = rdrImg.GetValue(0)
                                        Dim ms As New System.IO.MemoryStream(b)
                                        Dim im As New Bitmap(ms)
                                        im.SetResolution(96, 96)
                                        ' Fits the image into a 16-pixel square while keeping its
                                        ' aspect. For example, 100 wide by 200 tall gives 8x16,
                                        ' and 200 wide by 100 tall gives 16x8.
                                        If im.Height / im.Width > 1 Then
                                            img = New Bitmap(CInt(16 * (im.Width / im.Height)), 16)
                                        Else
                                            img = New Bitmap(16, CInt(16 * (im.Height / im.Width)))
                                        End If
                                        Dim grImg As Graphics = Graphics.FromImage(img)
                                        grImg.DrawImage(im, 0, 0, img.Width + 1, img.Height + 1)
                                        grImg.Dispose()
                                        im.Dispose()
                                        ms.Dispose()

                                        dictManuImg.Add(iManuImage, img)
                                    End If
                                Else
                                    dictManuImg.Add(iManuImage, Nothing)
                                End If
                            End If
                        ElseIf Not dictManuImg.ContainsKey(iManuImage) Then
                            dictManuImg.Add(iManuImage, Nothing)
                        End If

                        'Create image for recovery ventilator
                        Dim iUnitImage As Integer = reader.GetValue(6)
                        ' The unit image uses the same caching rules as the manufacturer image,
                        ' with a larger box.
                        If iUnitImage > 1 Then
                            If Not dictUnitImg.ContainsKey(iUnitImage) Then
                                Dim cmdImg As SQLiteCommand = New SQLiteCommand("SELECT Images.Image FROM Images WHERE Images.ImageID = @I", sConnection)
                                cmdImg.Parameters.AddWithValue("@I", iUnitImage)
                                Dim rdrImg As SQLiteDataReader = cmdImg.ExecuteReader
                                If rdrImg.Read Then
                                    If rdrImg.IsDBNull(0) Then
                                        dictUnitImg.Add(iUnitImage, Nothing)
                                    Else
                                        Dim img As Bitmap = Nothing
                                        Dim b As Byte() = rdrImg.GetValue(0)
                                        Dim ms As New System.IO.MemoryStream(b)
                                        Dim im As New Bitmap(ms)
                                        im.SetResolution(96, 96)
                                        ' 0.625 is 30/48, the shape of a 48x30 box. Images taller
                                        ' than that shape get height 30, the rest get width 48.
                                        ' For example, 300x150 (ratio 0.5) gives 48x24, and
                                        ' 100x100 gives 30x30.
                                        If im.Height / im.Width > 0.625 Then
                                            img = New Bitmap(CInt(30 * (im.Width / im.Height)), 30)
                                        Else
                                            img = New Bitmap(48, CInt(48 * (im.Height / im.Width)))
                                        End If
                                        Dim grImg As Graphics = Graphics.FromImage(img)
                                        grImg.DrawImage(im, 0, 0, img.Width + 1, img.Height + 1)
                                        grImg.Dispose()
                                        im.Dispose()
                                        ms.Dispose()

                                        dictUnitImg.Add(iUnitImage, img)
                                    End If
                                Else
                                    dictUnitImg.Add(iUnitImage, Nothing)
                                End If
                            End If
                        ElseIf Not dictUnitImg.ContainsKey(iUnitImage) Then
                            dictUnitImg.Add(iUnitImage, Nothing)
                        End If

                        ' The node receives the manufacturer name, the catalog ancestry list, the
                        ' model name, the maximum flow rate and the two cached icons.
                        Dim VentilatorUnit As New ExchangerUnitNode(reader.GetValue(0), dictCatalogs(reader.GetValue(2)), reader.GetValue(3), reader.GetValue(7), dictManuImg(iManuImage), dictUnitImg(iUnitImage))
                        ' The tag holds the model name.
                        VentilatorUnit.Tag = reader.GetValue(3)
                        mdlExchangerField.Nodes.Add(VentilatorUnit)
                    End If
                End If
            End While
            tvaDatabase.Model = mdlExchangerField

            sConnection.Close()

            ' Reapplies the first sorted column after a rebuild. A column's SortOrder holds the
            ' order its next click will apply (see tvaDatabase_ColumnClicked), so the opposite
            ' order, the one currently shown, is used here.
            For Each c As TreeColumn In tvaDatabase.Columns
                If CBool(c.SortOrder) Then
                    If c.SortOrder = SortOrder.Ascending Then
                        SortDatabaseColumn(c.Index, SortOrder.Descending)
                    Else
                        SortDatabaseColumn(c.Index, SortOrder.Ascending)
                    End If
                    Exit For
                End If
            Next
            tvaDatabase.ResumeLayout()
        End If
    End Sub

    ''' <summary>
    ''' Builds one node per component group, with a child node for each system-side component whose
    ''' Type is exchanger. Each distinct AppliedUnit is then looked up by name in RecoveryVentilator. A
    ''' missing name is reported once and cleared on every component that used it.
    ''' </summary>
    Private Sub InitCompList()
        If bInitialised Then
            Dim colManuRVComps As New Dictionary(Of String, List(Of Comp))
            mdlCompField.Nodes.Clear()
            For Each _grp As CompGroup In tpdiGlobals.tpdiModel.ComponentGroups
                Dim _group As New CompGroupNode(_grp)
                _group.Tag = _grp
                _group.Image = imgTreeIcons.Images("plantroom")
                mdlCompField.Nodes.Add(_group)
                For Each _bse As CompBase In _grp.SystemSide
                    If _bse.Type = tpdiEnums.ComponentType.exchanger Then
                        ' The cast depends on Type being exchanger for every ExchangerComp.
                        Dim _rv As ExchangerComp = _bse
                        Dim _rvNode As New ExchangerCompNode(_rv)
                        _rvNode.Tag = _rv
                        _rvNode.Image = imgTreeIcons.Images("exchanger")
                        _group.Nodes.Add(_rvNode)
                        ' Components with an empty AppliedUnit are not checked against the
                        ' database.
                        If Not String.IsNullOrEmpty(_rv.AppliedUnit) Then
                            If Not colManuRVComps.ContainsKey(_rv.AppliedUnit) Then colManuRVComps(_rv.AppliedUnit) = New List(Of Comp)
                            colManuRVComps(_rv.AppliedUnit).Add(_rv)
                        End If
                    End If
                Next
            Next

            Dim dbConString As String = "Uri=file:" & tpdiGlobals.dbPath

            Dim sConnection As New SQLiteConnection(dbConString)
            sConnection.Open()
            For Each rv As KeyValuePair(Of String, List(Of Comp)) In colManuRVComps
                Dim cmd As SQLiteCommand = New SQLiteCommand("SELECT rv.Name FROM RecoveryVentilator rv WHERE rv.Name = @RVName", sConnection)
                cmd.Parameters.AddWithValue("@RVName", rv.Key)
                If Not cmd.ExecuteReader.Read Then
                    MsgBox(String.Format(rm.GetString("FMT_NoRecordsFoundUnitSettingDisregarded"), rv.Key))
                    For Each _comp As Comp In rv.Value
                        _comp.AppliedUnit = ""
                    Next
                End If
            Next

            sConnection.Close()
            ' The model is attached only after every group is built, and ExpandAll keeps the
            ' exchangers visible beneath their groups.
            tvaExchangers.Model = mdlCompField
            tvaExchangers.ExpandAll()
        End If
    End Sub

    Private Sub tvaDatabase_ItemDrag(sender As Object, e As ItemDragEventArgs) Handles tvaDatabase.ItemDrag
        ' The drag data is the tree's selected-node collection. DragOver and DragDrop read it back
        ' as ReadOnlyCollection(Of TreeNodeAdv) and use only its first node's tag.
        tvaDatabase.DoDragDrop(tvaDatabase.SelectedNodes, DragDropEffects.All)
    End Sub

    Private Sub tvaExchangers_DragOver(sender As Object, e As DragEventArgs) Handles tvaExchangers.DragOver
        Dim v As ExchangerUnitNode = CType(CType(e.Data.GetData(GetType(ReadOnlyCollection(Of TreeNodeAdv))), ReadOnlyCollection(Of TreeNodeAdv))(0).Tag, ExchangerUnitNode)
        Dim items As List(Of TreeNodeAdv)
        ' With no node under the cursor, the drop is refused.
        If tvaExchangers.DropPosition.Node Is Nothing Then
            e.Effect = DragDropEffects.None
            Return
        End If
        ' Dropping onto a selected node targets the whole selection. Dropping onto an unselected
        ' node targets only that node and, through MakeFlatList, its descendants.
        If tvaExchangers.DropPosition.Node.IsSelected Then
            items = tvaExchangers.SelectedNodes.ToList
        Else
            items = New List(Of TreeNodeAdv)
            items.Add(tvaExchangers.DropPosition.Node)
        End If
        Dim fitems As List(Of TreeNodeAdv) = MakeFlatList(items)

        Dim bCanDrop As Boolean = True
        For Each tna As TreeNodeAdv In fitems
            Dim c As CompBaseNode = CType(tna.Tag, CompBaseNode)
            If c.Type = tpdiEnums.ComponentType.exchanger Then
                Dim o As ExchangerCompNode = CType(c, ExchangerCompNode)
            End If
        Next
        If bCanDrop Then
            e.Effect = DragDropEffects.Move
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub tvaExchangers_DragDrop(sender As Object, e As DragEventArgs) Handles tvaExchangers.DragDrop
        Dim ex As ExchangerUnitNode = CType(CType(e.Data.GetData(GetType(ReadOnlyCollection(Of TreeNodeAdv))), ReadOnlyCollection(Of TreeNodeAdv))(0).Tag, ExchangerUnitNode)
        Dim items As List(Of TreeNodeAdv)
        ' Group nodes are expanded by MakeFlatList, so dropping onto a group gives the unit to
        ' every exchanger beneath it. Nodes of other types are skipped.
        If tvaExchangers.DropPosition.Node.IsSelected Then
            items = tvaExchangers.SelectedNodes.ToList
        Else
            items = New List(Of TreeNodeAdv)
            items.Add(tvaExchangers.DropPosition.Node)
        End If
        Dim fitems As List(Of TreeNodeAdv) = MakeFlatList(items)

        For Each tna As TreeNodeAdv In fitems
            Dim c As CompBaseNode = CType(tna.Tag, CompBaseNode)
            If c.Type = tpdiEnums.ComponentType.exchanger Then
                Dim cc As ExchangerCompNode = CType(c, ExchangerCompNode)
                ' Every target exchanger gets the name of the first dragged unit, even when
                ' several units were dragged.
                cc.AppliedUnit = ex.ExchangerName
            End If
        Next
        ' Redraws the tree so the applied-unit column shows the new values.
        tvaExchangers.Refresh()
    End Sub

    ''' <summary>
    ''' Returns each given node followed by its descendants, depth first, with no duplicates. For
    ''' example, selecting group G and its child X yields G, X and G's other children once each.
    ''' </summary>
    Public Function MakeFlatList(items As List(Of TreeNodeAdv)) As List(Of TreeNodeAdv)
        Dim flat As New List(Of TreeNodeAdv)
        For Each item As TreeNodeAdv In items
            GetFlatItems(item, flat)
        Next
        Return flat
    End Function

    Private Sub GetFlatItems(ByVal root As TreeNodeAdv, ByVal items As List(Of TreeNodeAdv))
        ' The Contains test drops repeats and also skips the subtree of a node that is already
        ' listed.
        If items.Contains(root) = False Then
            items.Add(root)
            For Each child As TreeNodeAdv In root.Children
                GetFlatItems(child, items)
            Next
        End If
    End Sub

    Private Sub tvaExchangers_NodeMouseClick(sender As Object, e As TreeNodeAdvMouseEventArgs) Handles tvaExchangers.NodeMouseClick
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' The context menu opens at the screen cursor position for a right click on any node.
            cmsExchangers.Show(Cursor.Position.X, Cursor.Position.Y)
        End If
    End Sub

    Private Sub cmiDeapply_Click(sender As Object, e As EventArgs) Handles cmiDeapply.Click
        ' Uses the same expansion as a drop, so clearing a selected group clears all its
        ' exchangers.
        Dim items As List(Of TreeNodeAdv) = tvaExchangers.SelectedNodes.ToList
        Dim fitems As List(Of TreeNodeAdv) = MakeFlatList(items)

        For Each tna As TreeNodeAdv In fitems
            Dim c As CompBaseNode = CType(tna.Tag, CompBaseNode)
            If c.Type = tpdiEnums.ComponentType.exchanger Then
                Dim cc As ExchangerCompNode = CType(c, ExchangerCompNode)
                cc.AppliedUnit = ""
            End If
        Next
        tvaExchangers.Refresh()
    End Sub

    ''' <summary>
    ''' With nothing selected, every node is in scope. The result starts at 0, so with no exchanger
    ''' in scope the threshold stays 0. For example, exchangers at 800 and 1200 give 1200.
    ''' </summary>
    Private Sub GetLimits()
        Dim items As List(Of TreeNodeAdv)
        If tvaExchangers.SelectedNodes.Count = 0 Then
            items = tvaExchangers.AllNodes.ToList
        Else
            items = tvaExchangers.SelectedNodes.ToList
        End If
        sDesignFlowRate = 0
        Dim fitems As List(Of TreeNodeAdv) = MakeFlatList(items)
        For Each tna As TreeNodeAdv In fitems
            Dim c As CompBaseNode = CType(tna.Tag, CompBaseNode)
            If c.Type = tpdiEnums.ComponentType.exchanger Then
                Dim o As ExchangerCompNode = CType(c, ExchangerCompNode)
                If o.DesignFlowRate > sDesignFlowRate Then sDesignFlowRate = o.DesignFlowRate
            End If
        Next
    End Sub

    Private Sub tvaExchangers_SelectionChanged(sender As Object, e As EventArgs) Handles tvaExchangers.SelectionChanged
        ' GetLimits must run first because InitDBList reads sDesignFlowRate for the flow filter.
        GetLimits()
        InitDBList()
    End Sub

    Private Sub cmbFilterByManufacturer_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbFilterByManufacturer.SelectedIndexChanged
        ' The catalog list is refilled first because the manufacturer narrows the catalogs.
        ' Resetting the catalog combo to index 0 also raises its own rebuild.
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
    ''' Returns False, leaving the nodes untouched, for columns other than 0, 1, 3 and 4 or for
    ''' SortOrder.None. Each node is removed and re-added in sorted order, which leaves the
    ''' collection in that order; OrderBy buffers its source when enumeration starts, so changing
    ''' Nodes inside the loop does not disturb it.
    ''' </summary>
    Private Function SortDatabaseColumn(_c As Integer, _O As Windows.Forms.SortOrder) As Boolean
        Select Case _O
            Case SortOrder.Ascending
                Dim _new As IOrderedEnumerable(Of Node) = Nothing
                Select Case _c
                    Case 0
                        _new = mdlExchangerField.Nodes.OrderBy(Function(x As ExchangerUnitNode) x.Manufacturer)
                    Case 1
                        _new = mdlExchangerField.Nodes.OrderBy(Function(x As ExchangerUnitNode) x.Catalog)
                    Case 3
                        _new = mdlExchangerField.Nodes.OrderBy(Function(x As ExchangerUnitNode) x.ExchangerName)
                    Case 4
                        ' The flow rate is compared in its text form through DecimalComparer.
                        _new = mdlExchangerField.Nodes.OrderBy(Function(x As ExchangerUnitNode) CStr(x.DesignFlowRate), New DecimalComparer(SortOrder.Ascending))
                    Case Else
                        Return False
                End Select
                For Each _n As ExchangerUnitNode In _new
                    mdlExchangerField.Nodes.Remove(_n)
                    mdlExchangerField.Nodes.Add(_n)
                Next
            Case SortOrder.Descending
                Dim _new As IOrderedEnumerable(Of Node) = Nothing
                Select Case _c
                    Case 0
                        _new = mdlExchangerField.Nodes.OrderByDescending(Function(x As ExchangerUnitNode) x.Manufacturer)
                    Case 1
                        _new = mdlExchangerField.Nodes.OrderByDescending(Function(x As ExchangerUnitNode) x.Catalog)
                    Case 3
                        _new = mdlExchangerField.Nodes.OrderByDescending(Function(x As ExchangerUnitNode) x.ExchangerName)
                    Case 4
                        _new = mdlExchangerField.Nodes.OrderByDescending(Function(x As ExchangerUnitNode) CStr(x.DesignFlowRate), New DecimalComparer(SortOrder.Ascending))
                    Case Else
                        Return False
                End Select
                For Each _n As ExchangerUnitNode In _new
                    mdlExchangerField.Nodes.Remove(_n)
                    mdlExchangerField.Nodes.Add(_n)
                Next

            Case Else
                Return False
        End Select
        tvaDatabase.Update()
        Return True
    End Function

    Private Sub tvaDatabase_ColumnClicked(sender As Object, e As TreeColumnEventArgs) Handles tvaDatabase.ColumnClicked
        ' The column's SortOrder holds the order the next click applies. A click on a None column
        ' sorts ascending and stores Descending, and the following click sorts descending and
        ' stores Ascending.
        Dim prevOrder As SortOrder = e.Column.SortOrder
        Select Case e.Column.SortOrder
            Case SortOrder.None, SortOrder.Ascending
                If SortDatabaseColumn(e.Column.Index, SortOrder.Ascending) Then e.Column.SortOrder = SortOrder.Descending
            Case SortOrder.Descending
                If SortDatabaseColumn(e.Column.Index, SortOrder.Descending) Then e.Column.SortOrder = SortOrder.Ascending
        End Select

        ' Other columns are reset only when the sort succeeded, so clicking an unsortable column
        ' keeps the existing indicator.
        If e.Column.SortOrder <> prevOrder Then
            For Each col As TreeColumn In tvaDatabase.Columns
                If col IsNot e.Column Then col.SortOrder = SortOrder.None
            Next
        End If
    End Sub

    Private Sub chkFilterBySize_CheckedChanged(sender As Object, e As EventArgs) Handles chkFilterBySize.CheckedChanged
        ' Turning the flow-rate filter on or off rebuilds the list using the last value from
        ' GetLimits.
        InitDBList()
    End Sub
End Class
