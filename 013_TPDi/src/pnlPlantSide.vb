' Lets the user assign outdoor units from an SQLite database to the heat pumps of the model. One
' tree lists the component groups with the heat pumps of their refrigerant groups, and the other
' lists the database outdoor units that pass the current filters. GetLimits scans the selected
' heat pumps, or all of them when none are selected, into the shared fields for type, method,
' largest capacities and attached-unit count. InitDBList turns those fields, the checkboxes, the
' combos and the model-name box into a parameterised query, and every filter control and selection
' change reruns it. Dragging a unit onto the component tree writes its name into AppliedUnit of
' the matching heat pumps, and the context menu clears it again.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Data.SQLite
Imports EDSL.Controls.Tree
Imports EDSL.Controls.Tree.NodeControls

''' <summary>
''' The limit fields are assigned only in GetLimits and read by InitDBList and its filters. The two
''' image dictionaries live as long as the panel, so each database image ID is loaded and scaled at
''' most once and is reused on every rebuild.
''' </summary>
Public Class pnlPlantSide

#Region "Variables"

    ''' <summary>
    ''' Resource manager
    ''' </summary>
    Private rm As Resources.ResourceManager = My.Resources.ResourceManager

    ''' <summary>
    ''' Treemodel for outdoor unit field
    ''' </summary>
    Private mdlOutdoorUnitField As New TreeModel

    ''' <summary>
    ''' Treemodel for component field
    ''' </summary>
    Private mdlCompField As New TreeModel

    ''' <summary>
    ''' Maximum cooling capacity of attached indoor units
    ''' </summary>
    Private MaxCoolCap As Single

    ''' <summary>
    ''' Maximum heating capacity of attached indoor units
    ''' </summary>
    Private MaxHeatCap As Single

    ''' <summary>
    ''' Unit type (AC, WSHP) of selected units
    ''' </summary>
    Private UnitType As tpdiEnums.ComponentType

    ''' <summary>
    ''' Operation method of selected units
    ''' </summary>
    Private Method As TPD.tpdHeatPumpType

    ''' <summary>
    ''' Maximum number of indoor units of selected units
    ''' </summary>
    Private NumUnits As Integer

    ''' <summary>
    ''' Dictionary for storing scaled images of manufacturers
    ''' </summary>
    Private dictManuImg As New Dictionary(Of Integer, Drawing.Bitmap)

    ''' <summary>
    ''' Dictionary for storing scaled images of units
    ''' </summary>
    Private dictUnitImg As New Dictionary(Of Integer, Drawing.Bitmap)

#End Region

#Region "Properties/initialisation"

    ''' <summary>
    ''' Initialize panel
    ''' </summary>
    ''' <returns>Stays False</returns>
    Public Overrides Function Initialise() As Boolean
        ' Set labels
        grpPlantComponents.Text = rm.GetString("LBL_PlantComponents")
        ' Headers and tooltips come from the resource manager, so the shown texts follow the
        ' resource culture. The component columns reuse the database columns' keys where both show
        ' the same quantity.
        tcName.Header = rm.GetString("LBL_Name")
        tcName.TooltipText = rm.GetString("LBL_Name")
        tcCompCoolCap.Header = rm.GetString("LBL_CoolingCapacity")
        tcCompCoolCap.TooltipText = rm.GetString("LBL_CoolingCapacity")
        tcCompHeatCap.Header = rm.GetString("LBL_HeatingCapacity")
        tcCompHeatCap.TooltipText = rm.GetString("LBL_HeatingCapacity")
        tcMethod.Header = rm.GetString("LBL_OperationMethod")
        tcMethod.TooltipText = rm.GetString("LBL_OperationMethod")
        tcIndoorUnits.Header = rm.GetString("LBL_NoOfAttachedUnits")
        tcAppliedUnit.Header = rm.GetString("LBL_AppliedUnit")
        tcAppliedUnit.TooltipText = rm.GetString("LBL_AppliedUnit")

        grpOutdoorUnits.Text = rm.GetString("LBL_Database")
        tcManu.Header = rm.GetString("LBL_Manufacturer")
        tcManu.TooltipText = rm.GetString("LBL_Manufacturer")
        tcCatalog.Header = rm.GetString("LBL_Catalog")
        tcCatalog.TooltipText = rm.GetString("LBL_Catalog")
        tcImage.Header = rm.GetString("LBL_Image")
        tcImage.TooltipText = rm.GetString("LBL_Image")
        tcCode.Header = rm.GetString("LBL_Model")
        tcCode.TooltipText = rm.GetString("LBL_Model")
        tcCoolCap.Header = rm.GetString("LBL_CoolingCapacity")
        tcCoolCap.TooltipText = rm.GetString("LBL_CoolingCapacity")
        tcCoolInput.Header = rm.GetString("LBL_CoolingPowerInput")
        tcCoolInput.TooltipText = rm.GetString("LBL_CoolingPowerInput")
        tcHeatCap.Header = rm.GetString("LBL_HeatingCapacity")
        tcHeatCap.TooltipText = rm.GetString("LBL_HeatingCapacity")
        tcHeatInput.Header = rm.GetString("LBL_HeatingPowerInput")
        tcHeatInput.TooltipText = rm.GetString("LBL_HeatingPowerInput")
        tcMaxUnits.Header = rm.GetString("LBL_MaxIndoorUnits")
        tcUnitType.Header = rm.GetString("LBL_UnitType")
        tcUnitType.TooltipText = rm.GetString("LBL_UnitType")
        tcOpMeth.Header = rm.GetString("LBL_OperationMethod")
        tcOpMeth.TooltipText = rm.GetString("LBL_OperationMethod")
        ' These labels and checkboxes belong to the filter controls, whose values become WHERE
        ' clauses or code-side checks in InitDBList.
        lblFilterByModel.Text = rm.GetString("LBL_FilterByModelName")
        chkFilterByType.Text = rm.GetString("LBL_FilterByUnitType")
        lblFilterByManufacturer.Text = rm.GetString("LBL_FilterByManufacturer")
        chkFilterByMethod.Text = rm.GetString("LBL_FilterByOperationMethod")
        lblFilterByCatalog.Text = rm.GetString("LBL_FilterByCatalog")
        chkFilterBySize.Text = rm.GetString("LBL_FilterByCapacity")
        chkFilterByMaxUnits.Text = rm.GetString("LBL_FilterByMaxAttachedUnits")

        cmiDeapply.Text = rm.GetString("LBL_RemoveUnitDefinition")

        ' The base initialisation runs after the labels are set and before any list is built.
        ' InitCompList, InitCombos and InitDBList each check bInitialised and do nothing while it
        ' is False.
        MyBase.Initialise()

        ' The wait cursor covers the database queries and image scaling of the four calls below.
        Me.Cursor = Cursors.WaitCursor

        ' The order matters: GetLimits reads the component tree that InitCompList fills,
        ' InitCombos sets the combo selections, and InitDBList reads both the limits and the
        ' combos.
        InitCompList()
        GetLimits()
        InitCombos()
        InitDBList()

        ' Column 3 sorts by outdoor unit name.
        SortOutdoorUnitsColumn(3, SortOrder.Ascending)
        ' A column's SortOrder holds the direction the next click will apply, not the one shown.
        ' Setting Descending here therefore makes InitDBList, which reapplies the opposite of the
        ' stored order, sort ascending again on later rebuilds.
        tcCode.SortOrder = SortOrder.Descending

        Me.Cursor = Cursors.Default
    End Function

    ''' <summary>
    ''' Initialize combos
    ''' </summary>
    Private Sub InitCombos()
        ' Setting SelectedIndex in the combo builders raises SelectedIndexChanged. With the flag
        ' cleared, the InitDBList calls from those handlers return at once, and the flag is
        ' restored afterwards.
        If bInitialised Then
            bInitialised = False
            ' The manufacturer combo is filled first because InitCatalogCombo filters catalogs by
            ' the selected manufacturer.
            InitManufacturerCombo()
            InitCatalogCombo()
            bInitialised = True
        End If
    End Sub

    ''' <summary>
    ''' Initialize manufacturer combo
    ''' </summary>
    Private Sub InitManufacturerCombo()
        Dim connectionString As String
        Dim databaseConnection As SQLiteConnection

        ' Each database method opens its own connection to the file at tpdiGlobals.dbPath and
        ' closes it before returning.
        connectionString = "Uri=file:" & tpdiGlobals.dbPath
        databaseConnection = New SQLiteConnection(connectionString)
        databaseConnection.Open()

        ' Index 0 is the 'all manufacturers' entry. Elsewhere, SelectedIndex > 0 means a
        ' manufacturer filter is active, and the name is read from Text.
        cmbFilterByManufacturer.Items.Clear()
        cmbFilterByManufacturer.Items.Add(rm.GetString("LBL_AllManufacturers"))
        ' Because of the inner join, only manufacturers that own at least one outdoor unit are
        ' listed, and GROUP BY gives each name once.
        Dim sqlCommand As New SQLiteCommand("SELECT m.Name FROM OutdoorUnit ou JOIN Manufacturer m ON ou.Manufacturer_ManufacturerID = m.ManufacturerID GROUP BY m.Name", databaseConnection)
        Dim sqlReader As SQLiteDataReader

        sqlReader = sqlCommand.ExecuteReader()

        'add manufacturers found to combobox
        While sqlReader.Read()
            cmbFilterByManufacturer.Items.Add(sqlReader.GetString(0))
        End While

        sqlReader.Close()
        databaseConnection.Close()

        ' After Items.Clear the index is -1, so selecting 0 resets the filter and raises
        ' SelectedIndexChanged.
        cmbFilterByManufacturer.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Initialize catalog combo adapted to selected manufacturer
    ''' </summary>
    Private Sub InitCatalogCombo()
        Dim connectionString As String
        Dim databaseConnection As SQLiteConnection

        connectionString = "Uri=file:" & tpdiGlobals.dbPath
        databaseConnection = New SQLiteConnection(connectionString)
        databaseConnection.Open()

        ' The catalog list is rebuilt from scratch on every manufacturer change; index 0 is the
        ' 'all catalogs' entry.
        cmbFilterByCatalog.Items.Clear()
        cmbFilterByCatalog.Items.Add(rm.GetString("LBL_AllCatalogs"))

        Dim strSQL As String
        strSQL = "SELECT c.Name FROM OutdoorUnit ou JOIN Catalog c ON ou.Catalog_CatalogID = c.CatalogID JOIN Manufacturer m ON ou.Manufacturer_ManufacturerID = m.ManufacturerID"

        ' The WHERE clause and its @MN parameter are added under the same condition, so the query
        ' and its parameters stay in step.
        If cmbFilterByManufacturer.SelectedIndex > 0 Then
            strSQL = strSQL & " WHERE m.Name = @MN"
        End If

        ' GROUP BY yields each catalog name once, and the Contains check below also guards against
        ' repeats.
        strSQL = strSQL & " GROUP BY c.Name"

        Dim sqlCommand As New SQLiteCommand(strSQL, databaseConnection)
        Dim sqlReader As SQLiteDataReader

        '' add selected manufacturer as parameter
        If cmbFilterByManufacturer.SelectedIndex > 0 Then
            sqlCommand.Parameters.AddWithValue("@MN", cmbFilterByManufacturer.Text)
        End If

        sqlReader = sqlCommand.ExecuteReader()

        Dim catalogStringList As New List(Of String)

        While sqlReader.Read()
            Dim catName As String

            catName = sqlReader.GetString(0)

            If Not catalogStringList.Contains(catName) Then
                catalogStringList.Add(catName)
            End If
        End While

        ' Ancestors are collected in a separate list because adding to catalogStringList inside
        ' its own For Each would break the enumeration.
        Dim catalogStringListSub As New List(Of String)

        'check for parent catalogs
        For Each c As String In catalogStringList
            ' For each catalog, the loop climbs one parent per query through Catalog_CatalogID
            ' until a catalog has no parent or the parent is already listed. Example: if units
            ' exist only in catalog C, whose parent is B, whose parent is A, the combo lists A, B
            ' and C. Choosing A or B then still finds the units of C.
            Dim bFinished As Boolean = False
            Dim sbString As String = c

            While Not bFinished

                ' check parent catalogs
                Dim sqlCommand1 As New SQLiteCommand("SELECT c0.Name FROM Catalog c0 JOIN Catalog c1 ON c1.Catalog_CatalogID = c0.CatalogID WHERE c1.Name = @CN", databaseConnection)
                sqlCommand1.Parameters.AddWithValue("@CN", sbString)
                Dim sqlReader1 As SQLiteDataReader

                sqlReader1 = sqlCommand1.ExecuteReader()

                If sqlReader1.Read() Then
                    sbString = sqlReader1.GetString(0)

                    ' Every visited name ends up in one of the two lists. Stopping at a listed
                    ' parent therefore skips a chain already walked and also ends any loop back to
                    ' a visited catalog.
                    If catalogStringList.Contains(sbString) OrElse catalogStringListSub.Contains(sbString) Then
                        Exit While
                    Else
                        catalogStringListSub.Add(sbString)
                    End If
                Else
                    bFinished = True
                End If

            End While

        Next

        ' Direct and ancestor catalogs are merged and sorted alphabetically, so parents appear in
        ' name order rather than next to their children.
        catalogStringList.AddRange(catalogStringListSub)
        catalogStringList.Sort()

        For Each catalog As String In catalogStringList
            cmbFilterByCatalog.Items.Add(catalog)
        Next

        ' Every rebuild resets the catalog filter to 'all' and raises the catalog combo's change
        ' handler.
        cmbFilterByCatalog.SelectedIndex = 0

        databaseConnection.Close()

    End Sub

    ''' <summary>
    ''' Sort outdoor units treeview by column test
    ''' </summary>
    ''' <param name="cn"></param>
    ''' <param name="co"></param>
    ''' <returns></returns>
    Private Function SortOutdoorUnitsColumn(ByVal cn As Integer, ByVal co As SortOrder) As Boolean
        ' Stays Nothing only on paths that return False before the sort loop.
        Dim orderedItems As IOrderedEnumerable(Of Node) = Nothing

        ' Column indices map to OutdoorUnitNode properties, and numeric columns use
        ' DecimalComparer. Index 2 and any index above 10 have no case, so the method returns
        ' False and the caller leaves the header's marker alone.
        Select Case co
            Case SortOrder.Ascending
                Select Case cn
                    Case 0
                        orderedItems = mdlOutdoorUnitField.Nodes.OrderBy(Function(x) CType(x, OutdoorUnitNode).Manufacturer)
                    Case 1
                        orderedItems = mdlOutdoorUnitField.Nodes.OrderBy(Function(x) CType(x, OutdoorUnitNode).Catalog)
                    Case 3
                        orderedItems = mdlOutdoorUnitField.Nodes.OrderBy(Function(x) CType(x, OutdoorUnitNode).OutdoorUnitName)
                    Case 4
                        orderedItems = mdlOutdoorUnitField.Nodes.OrderBy(Function(x) CType(x, OutdoorUnitNode).CoolingCapacity, New DecimalComparer(SortOrder.Ascending))
                    Case 5
                        orderedItems = mdlOutdoorUnitField.Nodes.OrderBy(Function(x) CType(x, OutdoorUnitNode).CoolingInput, New DecimalComparer(SortOrder.Ascending))
                    Case 6
                        orderedItems = mdlOutdoorUnitField.Nodes.OrderBy(Function(x) CType(x, OutdoorUnitNode).HeatingCapacity, New DecimalComparer(SortOrder.Ascending))
                    Case 7
                        orderedItems = mdlOutdoorUnitField.Nodes.OrderBy(Function(x) CType(x, OutdoorUnitNode).HeatingInput, New DecimalComparer(SortOrder.Ascending))
                    Case 8
                        orderedItems = mdlOutdoorUnitField.Nodes.OrderBy(Function(x) CType(x, OutdoorUnitNode).MaxUnits, New DecimalComparer(SortOrder.Ascending))
                    Case 9
                        orderedItems = mdlOutdoorUnitField.Nodes.OrderBy(Function(x) CType(x, OutdoorUnitNode).TypeString)
                    Case 10
                        orderedItems = mdlOutdoorUnitField.Nodes.OrderBy(Function(x) CType(x, OutdoorUnitNode).MethodString)
                    Case Else
                        Return False
                End Select
            Case SortOrder.Descending
                Select Case cn
                    Case 0
                        orderedItems = mdlOutdoorUnitField.Nodes.OrderByDescending(Function(x) CType(x, OutdoorUnitNode).Manufacturer)
                    Case 1
                        orderedItems = mdlOutdoorUnitField.Nodes.OrderByDescending(Function(x) CType(x, OutdoorUnitNode).Catalog)
                    Case 3
                        orderedItems = mdlOutdoorUnitField.Nodes.OrderByDescending(Function(x) CType(x, OutdoorUnitNode).OutdoorUnitName)
                    Case 4
                        orderedItems = mdlOutdoorUnitField.Nodes.OrderByDescending(Function(x) CType(x, OutdoorUnitNode).CoolingCapacity, New DecimalComparer(SortOrder.Ascending))
                    Case 5
                        orderedItems = mdlOutdoorUnitField.Nodes.OrderByDescending(Function(x) CType(x, OutdoorUnitNode).CoolingInput, New DecimalComparer(SortOrder.Ascending))
                    Case 6
                        orderedItems = mdlOutdoorUnitField.Nodes.OrderByDescending(Function(x) CType(x, OutdoorUnitNode).HeatingCapacity, New DecimalComparer(SortOrder.Ascending))
                    Case 7
                        orderedItems = mdlOutdoorUnitField.Nodes.OrderByDescending(Function(x) CType(x, OutdoorUnitNode).HeatingInput, New DecimalComparer(SortOrder.Ascending))
                    Case 8
                        orderedItems = mdlOutdoorUnitField.Nodes.OrderByDescending(Function(x) CType(x, OutdoorUnitNode).MaxUnits, New DecimalComparer(SortOrder.Ascending))
                    Case 9
                        orderedItems = mdlOutdoorUnitField.Nodes.OrderByDescending(Function(x) CType(x, OutdoorUnitNode).TypeString)
                    Case 10
                        orderedItems = mdlOutdoorUnitField.Nodes.OrderByDescending(Function(x) CType(x, OutdoorUnitNode).MethodString)
                    Case Else
                        Return False
                End Select

            Case Else
                Return False

        End Select

        'perform sort
        For Each p As OutdoorUnitNode In orderedItems
            ' The sorted sequence is taken from a snapshot of Nodes when the loop starts. Removing
            ' each node and appending it again moves the nodes to the end one by one in that
            ' order, so after the last pass the model holds exactly the sorted sequence.
            mdlOutdoorUnitField.Nodes.Remove(p)
            mdlOutdoorUnitField.Nodes.Add(p)
        Next

        'refresh tree
        tvaDBOutdoorUnits.Update()

        ' True tells the column click handler that a sort took place, so it may flip the column's
        ' marker.
        Return True
    End Function

    ''' <summary>
    ''' Initialize component field
    ''' </summary>
    ''' <remarks>
    ''' Also takes care of removing invalid outdoor unit applications, f.i. in case outdoor unit is deleted or changed
    ''' </remarks>
    Private Sub InitCompList()
        ' Rebuilds the component tree from tpdiGlobals.tpdiModel. It also clears applied units
        ' whose outdoor unit no longer exists in the database.
        If bInitialised Then
            ' Maps each applied outdoor unit name to every heat pump using it, so each distinct
            ' name is looked up in the database only once.
            Dim dictManuallyAppliedModels As New Dictionary(Of String, List(Of Comp))

            ' Clearing first keeps repeated calls from duplicating group nodes.
            mdlCompField.Nodes.Clear()

            '' add component groups to tree
            For Each cg As CompGroup In tpdiGlobals.tpdiModel.ComponentGroups
                Dim cgNode As New CompGroupNode(cg)

                cgNode.Tag = cg
                cgNode.Image = imgTreeIcons.Images("plantroom")

                mdlCompField.Nodes.Add(cgNode)

                ' walk through plant side
                For Each p As CompBase In cg.PlantSide
                    ' check if refrigerant group
                    If p.Type = tpdiEnums.ComponentType.refrigerantGroup Then
                        ' Only refrigerant groups inside a group's plant side are walked, and
                        ' other plant components get no node. Their heat pumps are added straight
                        ' under the component group node, with no node for the refrigerant group
                        ' itself.
                        Dim pr As CompGroup = p

                        ' walk through refrigerant group
                        For Each prc As HeatPumpComp In pr.PlantSide

                            ' Every entry of a refrigerant group's plant side is taken as a
                            ' HeatPumpComp through the loop variable's type. Types other than air
                            ' and water source heat pumps get no image.
                            Dim prcNode As New HeatPumpCompNode(prc)
                            prcNode.Tag = prc

                            'add images for heat pumps in tree and general list
                            Select Case prc.Type
                                Case tpdiEnums.ComponentType.airSourceHeatPump
                                    prcNode.Image = imgTreeIcons.Images("airsourceheatpump")
                                Case tpdiEnums.ComponentType.waterSourceHeatPump
                                    prcNode.Image = imgTreeIcons.Images("watersourceheatpump")
                            End Select

                            cgNode.Nodes.Add(prcNode)

                            ' check if applied manually and add to specific list
                            If Not String.IsNullOrEmpty(prc.AppliedUnit) Then
                                ' A blank AppliedUnit means no unit is applied, so such heat pumps
                                ' are not collected.
                                If Not dictManuallyAppliedModels.ContainsKey(prc.AppliedUnit) Then
                                    dictManuallyAppliedModels(prc.AppliedUnit) = New List(Of Comp)
                                End If
                                dictManuallyAppliedModels(prc.AppliedUnit).Add(prc)
                            End If
                        Next

                    End If

                Next

            Next

            ' check if applied units are present
            Dim connectionString As String
            Dim databaseConnection As SQLiteConnection

            connectionString = "Uri=file:" & tpdiGlobals.dbPath
            databaseConnection = New SQLiteConnection(connectionString)
            databaseConnection.Open()

            ' Each applied name must match an OutdoorUnit.Name exactly; the reader only shows
            ' whether such a row exists.
            For Each oup As KeyValuePair(Of String, List(Of Comp)) In dictManuallyAppliedModels
                Dim sqlCommand As New SQLiteCommand("SELECT ou.Name FROM OutdoorUnit ou WHERE ou.Name = @OUName", databaseConnection)

                sqlCommand.Parameters.AddWithValue("@OUName", oup.Key)
                Dim sqlReader As SQLiteDataReader = sqlCommand.ExecuteReader()

                ' When no row is found, the user gets one message per name. The name is then
                ' cleared on all heat pumps that carried it, which changes the model objects and
                ' not just the tree.
                If Not sqlReader.Read() Then
                    ' Outdoor unit not found, delete application
                    MsgBox(String.Format(rm.GetString("FMT_NoRecordsFoundUnitSettingDisregarded"), oup.Key))

                    For Each ct As Comp In oup.Value
                        ct.AppliedUnit = ""
                    Next
                End If
            Next

            databaseConnection.Close()

            ' The model is attached only after it is fully built, and ExpandAll shows every heat
            ' pump under its group.
            tvaPlantComponents.Model = mdlCompField
            tvaPlantComponents.ExpandAll()
        End If

    End Sub

    ''' <summary>
    ''' Get outdoor unit limitations from component list
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Private Sub GetLimits()
        ' Fills the shared limit fields from the selected heat pumps, including those under
        ' selected group nodes through MakeFlatList. Example: selecting a group whose two heat
        ' pumps have cooling capacities 8 and 12 and attached units 3 and 5 gives MaxCoolCap 12
        ' and NumUnits 5.
        Dim flag As Boolean
        Dim nodes As List(Of TreeNodeAdv)
        Dim flatNodes As List(Of TreeNodeAdv)

        ' if none selected, act as if all selected
        If tvaPlantComponents.SelectedNodes.Count = 0 Then
            ' With nothing selected, AllNodes stands for the whole tree; MakeFlatList drops the
            ' duplicates a node and its listed children would add.
            nodes = tvaPlantComponents.AllNodes.ToList
        Else
            nodes = tvaPlantComponents.SelectedNodes.ToList
        End If

        ' flag means no heat pump has been seen yet; the first heat pump seeds UnitType and
        ' Method.
        flag = True
        ' The reset means a selection without heat pumps leaves zero capacities, zero units, an
        ' unassigned type and method -1.
        MaxCoolCap = 0
        MaxHeatCap = 0
        UnitType = tpdiEnums.ComponentType.unassigned
        Method = -1
        NumUnits = 0

        flatNodes = MakeFlatList(nodes)

        For Each p As TreeNodeAdv In flatNodes
            Dim node As CompBaseNode

            ' check if we're dealing with heat pumps here
            node = p.Tag

            ' p.Tag is read as the CompBaseNode behind the tree row, and group nodes are skipped
            ' by the type test.
            If node.Type = tpdiEnums.ComponentType.airSourceHeatPump Or node.Type = tpdiEnums.ComponentType.waterSourceHeatPump Then
                ' get needed information from each heat pump
                Dim n As HeatPumpCompNode = node

                ' Once two heat pumps differ, UnitType becomes unassigned or Method becomes -1.
                ' Later heat pumps compare against that value, so a mixed selection stays mixed.
                If flag Then
                    UnitType = n.Type
                    Method = n.Method
                    flag = False
                Else
                    ' are they all the same type?
                    If UnitType <> n.Type Then
                        UnitType = tpdiEnums.ComponentType.unassigned
                    End If
                    ' are they all the same method?
                    If Method <> n.Method Then
                        Method = -1
                    End If
                End If

                ' The capacity and max-units filters in InitDBList compare outdoor units against
                ' these maxima.
                If n.CoolingCapacity > MaxCoolCap Then
                    MaxCoolCap = n.CoolingCapacity
                End If
                If n.HeatingCapacity > MaxHeatCap Then
                    MaxHeatCap = n.HeatingCapacity
                End If
                If n.AttachedUnits > NumUnits Then
                    NumUnits = n.AttachedUnits
                End If
            End If
        Next

    End Sub


    ''' <summary>
    ''' Initialize the outdoor units database
    ''' </summary>
    Private Sub InitDBList()
        ' The rebuild is skipped before initialisation and while InitCombos has the flag cleared.
        If bInitialised Then
            ' Layout is suspended and the model detached while the node list is rebuilt; the model
            ' is reattached and layout resumed at the end.
            tvaDBOutdoorUnits.SuspendLayout()

            tvaDBOutdoorUnits.Model = Nothing

            ' open connection with database
            Dim connectionString As String
            Dim databaseConnection As SQLiteConnection

            connectionString = "Uri=file:" & tpdiGlobals.dbPath
            databaseConnection = New SQLiteConnection(connectionString)
            databaseConnection.Open()

            mdlOutdoorUnitField.Nodes.Clear()

            ' SQLite command for retrieving catalogs
            Dim strSQL As String
            ' The first pass finds the catalogs that hold outdoor units, limited to the selected
            ' manufacturer as in the unit query below, so every catalog ID met there is a key of
            ' catalogList.
            strSQL = "SELECT c.CatalogID, c.Name FROM OutdoorUnit ou JOIN Catalog c ON ou.Catalog_CatalogID = c.CatalogID JOIN Manufacturer m ON ou.Manufacturer_ManufacturerID = m.ManufacturerID"

            If cmbFilterByManufacturer.SelectedIndex > 0 Then
                strSQL = strSQL & " WHERE m.Name = @MN"
            End If

            strSQL = strSQL & " GROUP BY c.CatalogID"

            Dim sqlCommand As New SQLiteCommand(strSQL, databaseConnection)
            Dim sqlReader As SQLiteDataReader

            '' add selected manufacturer as parameter
            If cmbFilterByManufacturer.SelectedIndex > 0 Then
                sqlCommand.Parameters.AddWithValue("@MN", cmbFilterByManufacturer.Text)
            End If

            ' read all catalogs
            sqlReader = sqlCommand.ExecuteReader()

            ' Maps each catalog ID to its own name followed by the names of all its ancestors. The
            ' catalog filter accepts a unit if the chosen name appears anywhere in that unit's
            ' list.
            Dim catalogList As New Dictionary(Of Integer, List(Of String))

            While sqlReader.Read()
                Dim id As Integer
                Dim catName As String

                id = sqlReader.GetValue(0)
                catName = sqlReader.GetString(1)

                catalogList(id) = New List(Of String)
                catalogList(id).Add(catName)
            End While

            ' check for parent catalogs
            For Each catalogItem As KeyValuePair(Of Integer, List(Of String)) In catalogList

                ' Climbs the parent chain by ID. Example: catalog 7 named C, whose parent is B
                ' with parent A, ends as 7 → [C, B, A], so choosing B in the catalog combo keeps
                ' the units of catalog 7.
                Dim bFinished As Boolean = False
                Dim sbString As Integer = catalogItem.Key

                While Not bFinished

                    ' check parent catalogs
                    Dim parentCommand As New SQLiteCommand("SELECT c0.CatalogID, c0.Name FROM Catalog c0 JOIN Catalog c1 ON c1.Catalog_CatalogID = c0.CatalogID WHERE c1.CatalogID = @C", databaseConnection)
                    parentCommand.Parameters.AddWithValue("@C", sbString)
                    Dim parentReader As SQLiteDataReader

                    parentReader = parentCommand.ExecuteReader()

                    If parentReader.Read() Then
                        Dim sbString1 As String

                        sbString = parentReader.GetValue(0)
                        sbString1 = parentReader.GetString(1)

                        ' check if catalog exists
                        If catalogItem.Value.Contains(sbString1) Then
                            Exit While
                        Else
                            catalogItem.Value.Add(sbString1)
                        End If
                    Else
                        bFinished = True
                    End If

                End While

            Next

            ' add models to tree
            strSQL = "SELECT m.Name, 0, c.CatalogID, ou.Name, ou.OutdoorUnitType_OutdoorUnitTypeID, 0, ou.NominalCoolingCapacity, ou.NominalCoolingPowerInput, ou.NominalHeatingCapacity, ou.NominalHeatingPowerInput, iM.ImageID, iU.ImageID, ou.MaxNoIndoorUnits, ou.HeatRecovery FROM Manufacturer m JOIN OutdoorUnit ou ON m.ManufacturerID = ou.Manufacturer_ManufacturerID JOIN Catalog c ON c.CatalogID = ou.Catalog_CatalogID JOIN Images iM ON m.Images_ImageID = iM.ImageID JOIN Images iU ON ou.Images_ImageID = iU.ImageID"

            '' add criteria
            Dim whereClauses As New Collection

            ' The unit query is read by index: 0 manufacturer, 2 catalog ID, 3 unit name, 4 type
            ' ID, 6 to 9 nominal capacities and inputs, 10 and 11 manufacturer and unit image IDs,
            ' 12 max indoor units, 13 heat recovery. Columns 1 and 5 are constant zeros. Each
            ' active filter adds one condition, and the conditions are joined with AND after a
            ' single WHERE.
            If chkFilterBySize.Checked Then
                ' Keeps units whose nominal cooling and heating capacities both reach 95 % of the
                ' selection's maxima.
                whereClauses.Add("ou.NominalCoolingCapacity >= @CC AND ou.NominalHeatingCapacity >= @HC")
            End If
            ' Units taking exactly one indoor unit always pass, and others need room for the
            ' largest attached count. Method <> Nothing compares with the enum's zero value, so
            ' the clause is left out when Method is zero.
            If chkFilterByMaxUnits.Checked And Method <> Nothing Then
                whereClauses.Add("(ou.MaxNoIndoorUnits = 1 OR ou.MaxNoIndoorUnits >= @MIU)")
            End If
            ' UnitType <> Nothing also compares with the enum's zero value.
            If chkFilterByType.Checked And UnitType <> Nothing Then
                whereClauses.Add("ou.OutdoorUnitType_OutdoorUnitTypeID = @OUT")
            End If
            If cmbFilterByManufacturer.SelectedIndex > 0 Then
                whereClauses.Add("m.Name = @MN")
            End If
            ' The model-name match is case-insensitive: the column is lowered here and the text is
            ' lowered in the parameter, wrapped in % for a substring match. Example: typing 'Ab1'
            ' matches any name containing 'ab1'.
            If Not String.IsNullOrEmpty(txtFilterByModel.Text) Then
                whereClauses.Add("LOWER(ou.Name) LIKE @OUN")
            End If

            If whereClauses.Count > 0 Then
                strSQL = strSQL & " WHERE "
            End If
            ' isFirst puts AND between the conditions but not before the first.
            Dim isFirst As Boolean = True
            For Each cl As String In whereClauses
                If isFirst Then
                    isFirst = False
                Else
                    strSQL = strSQL & " AND "
                End If
                strSQL = strSQL & cl
            Next

            ' Filter values are bound as parameters, so user text is never spliced into the SQL
            ' string.
            Dim sqlCommand1 As New SQLiteCommand(strSQL, databaseConnection)

            ' add criteria parameters
            If chkFilterBySize.Checked Then
                ' Example: MaxCoolCap 10 and MaxHeatCap 12 give @CC 9.5 and @HC 11.4, so a unit
                ' rated slightly below the largest selected heat pump is still offered.
                sqlCommand1.Parameters.AddWithValue("@CC", MaxCoolCap * 0.95)
                sqlCommand1.Parameters.AddWithValue("@HC", MaxHeatCap * 0.95)
            End If
            If chkFilterByMaxUnits.Checked And Method <> Nothing Then
                sqlCommand1.Parameters.AddWithValue("@MIU", NumUnits)
            End If
            If chkFilterByType.Checked Then
                ' Type IDs in the database are 1 for air source and 2 for water source; any other
                ' unit type binds 0.
                Select Case UnitType
                    Case tpdiEnums.ComponentType.airSourceHeatPump
                        sqlCommand1.Parameters.AddWithValue("@OUT", 1)
                    Case tpdiEnums.ComponentType.waterSourceHeatPump
                        sqlCommand1.Parameters.AddWithValue("@OUT", 2)
                    Case Else
                        sqlCommand1.Parameters.AddWithValue("@OUT", 0)
                End Select
            End If
            If cmbFilterByManufacturer.SelectedIndex > 0 Then
                sqlCommand1.Parameters.AddWithValue("@MN", cmbFilterByManufacturer.Text)
            End If
            If Not String.IsNullOrEmpty(txtFilterByModel.Text) Then
                sqlCommand1.Parameters.AddWithValue("@OUN", "%" & txtFilterByModel.Text.ToLower & "%")
            End If

            ' read units
            Dim sqlReader1 As SQLiteDataReader = sqlCommand1.ExecuteReader()

            ' Rows with a null manufacturer name are skipped entirely.
            While sqlReader1.Read()
                ' add only if catalog allowed
                If Not sqlReader1.IsDBNull(0) Then
                    ' The catalog filter runs in code: the unit's catalog ID picks its ancestor
                    ' list from catalogList, and the row is skipped unless the selected catalog
                    ' name is in that list.
                    If cmbFilterByCatalog.SelectedIndex > 0 Then
                        If Not catalogList(sqlReader1.GetValue(2)).Contains(cmbFilterByCatalog.Text) Then
                            Continue While
                        End If
                    End If

                    ' IDs above 1 are loaded once from Images and scaled. IDs of 1 or less, and
                    ' missing or null blobs, are cached as Nothing, so later rows with the same ID
                    ' skip the query.
                    Dim imageID As Integer = sqlReader1.GetValue(10)

                    ' add image to manufacturer list if not already present
                    If imageID > 1 Then
                        If Not dictManuImg.ContainsKey(imageID) Then
                            Dim sqlCommand2 As New SQLiteCommand("SELECT Images.Image FROM Images WHERE Images.ImageID = @I", databaseConnection)

                            sqlCommand2.Parameters.AddWithValue("@I", imageID)
                            Dim sqlReader2 As SQLiteDataReader

                            ' read images
                            sqlReader2 = sqlCommand2.ExecuteReader()

                            If sqlReader2.Read() Then
                                If sqlReader2.IsDBNull(0) Then
                                    dictManuImg.Add(imageID, Nothing)
                                Else
                                    Dim bitmapObject As Drawing.Bitmap = Nothing

                                    'get image from database
                                    Dim blob() As Byte = sqlReader2.GetValue(0)
                                    Dim stream = New IO.MemoryStream(blob)
                                    Dim imageObject As Drawing.Bitmap = New Drawing.Bitmap(stream)

                                    ' SetResolution only changes the DPI metadata. The branch
                                    ' below then fits the image into a 16×16 box by aspect ratio.
                                    ' Example: 40 wide by 80 high becomes 8×16, and 100 wide by 50
                                    ' high becomes 16×8.
                                    imageObject.SetResolution(96, 96)

                                    'get aspect ratio
                                    If imageObject.Height / imageObject.Width > 1 Then
                                        'resize image preserving aspect ratio
                                        bitmapObject = New Drawing.Bitmap(CInt(16 * (imageObject.Width / imageObject.Height)), 16)

                                    Else
                                        'resize image preserving aspect ratio
                                        bitmapObject = New Drawing.Bitmap(16, CInt(16 * (imageObject.Height / imageObject.Width)))

                                    End If

                                    ' transfer image to bmp
                                    Using g As Drawing.Graphics = Drawing.Graphics.FromImage(bitmapObject)
                                        ' The source is drawn stretched over the new bitmap. The
                                        ' decoded bitmap and its stream are then disposed, and
                                        ' only the scaled copy is cached.
                                        g.DrawImage(imageObject, 0, 0, bitmapObject.Width + 1, bitmapObject.Height + 1)
                                    End Using
                                    imageObject.Dispose()
                                    stream.Dispose()

                                    dictManuImg.Add(imageID, bitmapObject)
                                End If
                            Else
                                dictManuImg.Add(imageID, Nothing)
                            End If
                        End If
                    Else
                        If Not dictManuImg.ContainsKey(imageID) Then
                            dictManuImg.Add(imageID, Nothing)
                        End If
                    End If

                    ' The unit image uses the same caching scheme in dictUnitImg, keyed by the
                    ' unit's own image ID.
                    imageID = sqlReader1.GetValue(11)

                    ' add image to unit list if not already present
                    If imageID > 1 Then
                        If Not dictUnitImg.ContainsKey(imageID) Then
                            Dim sqlCommand2 As New SQLiteCommand("SELECT Images.Image FROM Images WHERE Images.ImageID = @I", databaseConnection)

                            sqlCommand2.Parameters.AddWithValue("@I", imageID)
                            Dim sqlReader2 As SQLiteDataReader

                            ' read images
                            sqlReader2 = sqlCommand2.ExecuteReader()

                            If sqlReader2.Read() Then
                                If sqlReader2.IsDBNull(0) Then
                                    dictUnitImg.Add(imageID, Nothing)
                                Else
                                    Dim bitmapObject As Drawing.Bitmap = Nothing

                                    'get image

                                    Dim blob() As Byte = sqlReader2.GetValue(0)
                                    Dim stream = New IO.MemoryStream(blob)
                                    Dim imageObject As Drawing.Bitmap = New Drawing.Bitmap(stream)
                                    ' Fits the image into a box 48 wide and 30 high. Because 0.625
                                    ' is 30/48, taller shapes get height 30 and wider ones width
                                    ' 48. Example: 60×60 becomes 30×30, and 100 wide by 50 high
                                    ' (ratio 0.5) becomes 48×24.
                                    imageObject.SetResolution(96, 96)

                                    'get aspect ratio
                                    If imageObject.Height / imageObject.Width > 0.625 Then
                                        'resize image preserving aspect ratio
                                        bitmapObject = New Drawing.Bitmap(CInt(30 * (imageObject.Width / imageObject.Height)), 30)
                                    Else
                                        'resize image preserving aspect ratio
                                        bitmapObject = New Drawing.Bitmap(48, CInt(48 * (imageObject.Height / imageObject.Width)))
                                    End If

                                    ' transfer image to bmp
                                    Using g As Drawing.Graphics = Drawing.Graphics.FromImage(bitmapObject)
                                        g.DrawImage(imageObject, 0, 0, bitmapObject.Width + 1, bitmapObject.Height + 1)
                                    End Using
                                    imageObject.Dispose()
                                    stream.Dispose()

                                    dictUnitImg.Add(imageID, bitmapObject)

                                End If

                            Else
                                dictUnitImg.Add(imageID, Nothing)
                            End If

                        End If
                    Else
                        If Not dictUnitImg.ContainsKey(imageID) Then
                            dictUnitImg.Add(imageID, Nothing)

                        End If
                    End If
                    ' Type IDs 1 and 2 map to air and water source heat pumps; any other ID leaves
                    ' ouType at its default value.
                    Dim ouType As tpdiEnums.ComponentType

                    Select Case sqlReader1.GetValue(4)
                        Case 1
                            ouType = tpdiEnums.ComponentType.airSourceHeatPump
                        Case 2
                            ouType = tpdiEnums.ComponentType.waterSourceHeatPump
                    End Select
                    ' get available methods
                    Dim outdoorUnitMethod As TPD.tpdHeatPumpType = 1
                    ' The method starts at 1. It becomes 0 when the unit takes one indoor unit,
                    ' and otherwise 2 when HeatRecovery reads 'true' in any letter case. Example:
                    ' MaxNoIndoorUnits 8 with HeatRecovery 'TRUE' gives 2, and a null HeatRecovery
                    ' counts as 'FALSE'.
                    Dim maxUnits As Integer = sqlReader1.GetValue(12)
                    Dim heatRecovery As String = "FALSE"

                    If Not sqlReader1.IsDBNull(13) Then
                        heatRecovery = sqlReader1.GetString(13)
                    End If

                    ' check operation methods
                    If maxUnits = 1 Then
                        outdoorUnitMethod = 0
                    Else
                        If LCase(heatRecovery) = "true" Then
                            outdoorUnitMethod = 2
                        End If
                    End If

                    ' check method if necessary
                    If Not chkFilterByMethod.Checked OrElse outdoorUnitMethod = Method Then
                        ' With the method filter on, a unit's method must equal the selection's
                        ' Method, so a mixed selection (-1) matches no unit. The node gets the
                        ' catalog's whole ancestor list, and both image caches hold a key for this
                        ' row's IDs by now.
                        Dim node As New OutdoorUnitNode(sqlReader1.GetValue(0), catalogList(sqlReader1.GetValue(2)), sqlReader1.GetValue(3), ouType, sqlReader1.GetValue(6), sqlReader1.GetValue(7), sqlReader1.GetValue(8), sqlReader1.GetValue(9), outdoorUnitMethod, sqlReader1.GetValue(12), dictManuImg(sqlReader1.GetValue(10)), dictUnitImg(sqlReader1.GetValue(11)))

                        ' record original name in tag
                        node.Tag = sqlReader1.GetValue(3)
                        mdlOutdoorUnitField.Nodes.Add(node)
                    End If
                End If

            End While

            ' Reattaching the model shows the rebuilt list. The connection is closed only after
            ' every image query has run.
            tvaDBOutdoorUnits.Model = mdlOutdoorUnitField
            databaseConnection.Close()

            ' sort database list
            For Each tc As TreeColumn In tvaDBOutdoorUnits.Columns
                ' Reapplies the active sort by sorting the first marked column opposite to its
                ' stored order, since that order is the next click's direction. Example: a column
                ' marked Descending was last sorted ascending, so it is sorted ascending again.
                If tc.SortOrder <> SortOrder.None Then
                    If tc.SortOrder = SortOrder.Ascending Then
                        SortOutdoorUnitsColumn(tc.Index, SortOrder.Descending)
                    Else
                        SortOutdoorUnitsColumn(tc.Index, SortOrder.Ascending)
                    End If
                    Exit For
                End If
            Next

            tvaDBOutdoorUnits.ResumeLayout()
        End If
    End Sub

#End Region

#Region "Eventhandler treeDBOutdoorUnits"

    ''' <summary>
    ''' React on DrapDrop
    ''' </summary>
    Private Sub tvaDBOutdoorUnits_ItemDrag(sender As Object, e As ItemDragEventArgs) Handles tvaDBOutdoorUnits.ItemDrag
        ' Starts a drag of the whole selection; the drop handlers read only the first dragged
        ' node.
        tvaDBOutdoorUnits.DoDragDrop(tvaDBOutdoorUnits.SelectedNodes, DragDropEffects.All)
    End Sub

#End Region

#Region "Eventhandlers tree"

    ''' <summary>
    ''' React on drag and drop situation
    ''' </summary>
    Private Sub tvaPlantComponents_DragOver(sender As Object, e As DragEventArgs) Handles tvaPlantComponents.DragOver
        ' get App info from model string
        Dim appinfo As OutdoorUnitNode = CType(e.Data.GetData(GetType(ReadOnlyCollection(Of TreeNodeAdv))), ReadOnlyCollection(Of TreeNodeAdv))(0).Tag
        ' appinfo is the first dragged outdoor unit, and its type decides which heat pumps may
        ' receive it.
        Dim sourceNodesList As List(Of TreeNodeAdv)
        Dim targetNodeList As List(Of TreeNodeAdv)

        ' get list of target nodes (selected nodes it they are selected, target node if target node is not selected)
        If tvaPlantComponents.DropPosition.Node Is Nothing Then
            ' Hovering where no node lies refuses the drop.
            e.Effect = DragDropEffects.None
            Return
        End If

        ' If the node under the pointer is selected, the drop targets the whole selection;
        ' otherwise it targets only that node. MakeFlatList then adds every descendant, so
        ' dropping on a group targets all of its heat pumps.
        If tvaPlantComponents.DropPosition.Node.IsSelected Then
            sourceNodesList = tvaPlantComponents.SelectedNodes.ToList
        Else
            sourceNodesList = New List(Of TreeNodeAdv)
            sourceNodesList.Add(tvaPlantComponents.DropPosition.Node)
        End If

        targetNodeList = MakeFlatList(sourceNodesList)

        Dim flag As Boolean = True

        ' check if all items that are plant components are heat pumps of correct type
        For Each tna As TreeNodeAdv In targetNodeList
            ' Group nodes are ignored, and a single heat pump of another type refuses the whole
            ' drop. Example: an air source unit over a selection holding one water source heat
            ' pump shows no drop effect.
            Dim app As CompBaseNode = tna.Tag

            ' check if we're dealing with heat pumps here
            If app.Type = tpdiEnums.ComponentType.airSourceHeatPump Or app.Type = tpdiEnums.ComponentType.waterSourceHeatPump Then
                ' get type
                Dim hp As HeatPumpCompNode = app

                If (hp.Type <> appinfo.Type) Then
                    flag = False
                    Exit For
                End If
            End If
        Next

        If flag Then
            e.Effect = DragDropEffects.Move
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub


    ''' <summary>
    ''' Drop selected list
    ''' </summary>
    ''' <param name="e"></param>
    Private Sub tvaPlantComponents_DragDrop(sender As Object, e As DragEventArgs) Handles tvaPlantComponents.DragDrop
        ' get App info from model string
        Dim appinfo As OutdoorUnitNode = CType(e.Data.GetData(GetType(ReadOnlyCollection(Of TreeNodeAdv))), ReadOnlyCollection(Of TreeNodeAdv))(0).Tag
        Dim sourceNodesList As List(Of TreeNodeAdv)
        Dim targetNodeList As List(Of TreeNodeAdv)

        ' get list of target nodes (selected nodes it they are selected, target node if target node is not selected)
        If tvaPlantComponents.DropPosition.Node.IsSelected Then
            ' Uses the same target rule as DragOver: the selection when the drop node is selected,
            ' else the drop node alone, then flattened.
            sourceNodesList = tvaPlantComponents.SelectedNodes.ToList
        Else
            sourceNodesList = New List(Of TreeNodeAdv)
            sourceNodesList.Add(tvaPlantComponents.DropPosition.Node)
        End If

        targetNodeList = MakeFlatList(sourceNodesList)

        ' Iterates a copy because heat pumps the user declines are removed from targetNodeList
        ' inside the loop.
        For Each tna As TreeNodeAdv In targetNodeList.ToList()
            Dim app As CompBaseNode = tna.Tag

            ' check if we're dealing with heat pumps here
            If app.Type = tpdiEnums.ComponentType.airSourceHeatPump Or app.Type = tpdiEnums.ComponentType.waterSourceHeatPump Then
                ' get type
                Dim hp As HeatPumpCompNode = app

                ' Keep methods constant
                If hp.Method <> appinfo.Method Then
                    ' Warn user
                    If MsgBox(rm.GetString("STR_ChangeOperationModeMatchOutdoor"), MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
                        ' Confirming gives the heat pump the unit's method; cancelling takes this
                        ' heat pump out of the drop.
                        hp.Method = appinfo.Method
                    Else
                        targetNodeList.Remove(tna)
                    End If
                End If

                ' check if units equal to heat pump method
                If hp.AttachedUnits > appinfo.MaxUnits And hp.Method <> Nothing Then
                    ' This prompt appears when the heat pump has more attached units than the unit
                    ' allows, unless its method is the enum's zero value. Cancelling takes the
                    ' heat pump out of the drop.
                    If MsgBox(String.Format(rm.GetString("FMT_UnitMoreAttachedUnitsContinueAnyway"), hp.Name), MsgBoxStyle.OkCancel) <> MsgBoxResult.Ok Then
                        targetNodeList.Remove(tna)
                    End If
                End If
            End If
        Next

        'perform actual drop
        For Each tna As TreeNodeAdv In targetNodeList
            ' Only heat pumps receive the unit name, and group nodes in the flat list are passed
            ' over. InitCompList checks AppliedUnit against OutdoorUnit.Name on its next rebuild.
            Dim compNode As CompBaseNode = tna.Tag

            'perform actual drop unless it's another outdoor unit
            If (compNode.Type = tpdiEnums.ComponentType.airSourceHeatPump) Or (compNode.Type = tpdiEnums.ComponentType.waterSourceHeatPump) Then
                Dim hp As HeatPumpCompNode = compNode

                hp.AppliedUnit = appinfo.OutdoorUnitName
            End If
        Next

        ' Refresh redraws the tree so the applied unit column shows the new names.
        tvaPlantComponents.Refresh()

    End Sub

    ''' <summary>
    ''' Handle mouseclick on plant components side
    ''' </summary>
    ''' <param name="sender">Tree</param>
    ''' <param name="e">Click</param>
    Private Sub tvaPlantComponents_NodeMouseClick(sender As Object, e As TreeNodeAdvMouseEventArgs) Handles tvaPlantComponents.NodeMouseClick
        ' The context menu opens at the cursor and acts on the current selection, not only on the
        ' clicked node.
        If e.Button = MouseButtons.Right Then
            cmsOutdoorUnits.Show(Cursor.Position.X, Cursor.Position.Y)
        End If
    End Sub

    ''' <summary>
    ''' Delete custom application by right-clickling and clicking "Delete"
    ''' </summary>
    ''' <param name="sender">Context menu strip</param>
    ''' <param name="e">Click</param>
    Private Sub cmiDeapply_Click(sender As Object, e As EventArgs) Handles cmiDeapply.Click
        ' Clears AppliedUnit on every selected heat pump and on the heat pumps under any selected
        ' group; with nothing selected, nothing changes.
        Dim nodeList As List(Of TreeNodeAdv)
        Dim nodeListflat As List(Of TreeNodeAdv)

        ' get selected nodes
        nodeList = tvaPlantComponents.SelectedNodes.ToList

        ' get applied nodes
        nodeListflat = MakeFlatList(nodeList)

        ' remove application
        For Each tna As TreeNodeAdv In nodeListflat
            Dim app As CompBaseNode = tna.Tag

            ' check if we're dealing with heat pumps here
            If app.Type = tpdiEnums.ComponentType.airSourceHeatPump Or app.Type = tpdiEnums.ComponentType.waterSourceHeatPump Then
                Dim hp As HeatPumpCompNode = app

                hp.AppliedUnit = ""
            End If
        Next
        ' Redraws the tree so the cleared names disappear.
        tvaPlantComponents.Refresh()
    End Sub

#End Region

#Region "Aux. functions"

    ''' <summary>
    ''' Loop list of nodes and add any children of those nodes to list
    ''' </summary>
    ''' <param name="items">List of current items</param>
    ''' <returns>List including all children</returns>
    Public Function MakeFlatList(ByVal items As List(Of TreeNodeAdv)) As List(Of TreeNodeAdv)
        ' Each node is followed depth-first by its descendants, in input order, and a node reached
        ' twice is kept only once. Example: [group G, its child H] gives [G, H], not [G, H, H].
        Dim flatItems As New List(Of TreeNodeAdv)

        For Each i As TreeNodeAdv In items
            GetFlatItems(i, flatItems)
        Next

        Return flatItems
    End Function

    ''' <summary>
    ''' Recursive function to add node to list
    ''' </summary>
    ''' <param name="root">(parent) node to add along with its children</param>
    ''' <param name="items">List to which root and children should be added</param>
    Private Sub GetFlatItems(ByVal root As TreeNodeAdv, ByVal items As List(Of TreeNodeAdv))
        ' The Contains check drops duplicates and also stops a subtree from being walked twice.
        ' Because it scans the list, the cost grows with the square of the node count.
        If Not items.Contains(root) Then
            items.Add(root)

            For Each child As TreeNodeAdv In root.Children
                GetFlatItems(child, items)
            Next
        End If
    End Sub

#End Region

#Region "Eventhandlers filter"

    ''' <summary>
    ''' Changes in component selection
    ''' </summary>
    Private Sub tvaPlantComponents_SelectionChanged(sender As Object, e As EventArgs) Handles tvaPlantComponents.SelectionChanged
        ' The limits are recomputed before the unit list is rebuilt, because InitDBList filters on
        ' them.
        GetLimits()
        InitDBList()
    End Sub

    ''' <summary>
    ''' User toggles filter by type checkbox
    ''' </summary>
    Private Sub chkFilterByType_CheckedChanged(sender As Object, e As EventArgs) Handles chkFilterByType.CheckedChanged
        ' Toggling a filter reruns the unit query with the current limits; the limits themselves
        ' stay unchanged.
        InitDBList()
    End Sub

    ''' <summary>
    ''' User toggles filter by size checkbox
    ''' </summary>
    Private Sub chkFilterBySize_CheckedChanged(sender As Object, e As EventArgs) Handles chkFilterBySize.CheckedChanged
        ' The capacity filter uses 95 % of the maxima from the last GetLimits.
        InitDBList()
    End Sub

    ''' <summary>
    ''' User toggles filter by method checkbox
    ''' </summary>
    Private Sub chkFilterByMethod_CheckedChanged(sender As Object, e As EventArgs) Handles chkFilterByMethod.CheckedChanged
        ' The method filter is checked in code per row, after the query.
        InitDBList()
    End Sub

    ''' <summary>
    ''' User toggles filter by max units checkbox
    ''' </summary>
    Private Sub chkFilterByMaxUnits_CheckedChanged(sender As Object, e As EventArgs) Handles chkFilterByMaxUnits.CheckedChanged
        ' The max-units clause also depends on Method being non-zero.
        InitDBList()
    End Sub

    ''' <summary>
    ''' User changes manufacturer selection
    ''' </summary>
    Private Sub cmbFilterByManufacturer_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbFilterByManufacturer.SelectedIndexChanged
        ' The catalog list depends on the manufacturer, so it is rebuilt first. Its reset to 'all
        ' catalogs' raises the catalog handler, which rebuilds the unit list as well.
        InitCatalogCombo()
        InitDBList()
    End Sub

    ''' <summary>
    ''' User changes catalog selection
    ''' </summary>
    Private Sub cmbFilterByCatalog_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbFilterByCatalog.SelectedIndexChanged
        ' The catalog choice is matched in InitDBList against each unit's ancestor list.
        InitDBList()
    End Sub

    ''' <summary>
    ''' User changes text in model name filter box
    ''' </summary>
    Private Sub txtFilterByModel_TextChanged(sender As Object, e As EventArgs) Handles txtFilterByModel.TextChanged
        ' Every text change reruns the full database query.
        InitDBList()
    End Sub

    ''' <summary>
    ''' User clickes on (sortable) column
    ''' </summary>
    ''' <param name="sender">Treeview</param>
    ''' <param name="e">TreeColumn</param>
    Private Sub tvaDBOutdoorUnits_ColumnClicked(sender As Object, e As TreeColumnEventArgs) Handles tvaDBOutdoorUnits.ColumnClicked
        ' prevOrder shows whether the click changed anything, so the other columns' markers are
        ' cleared only after a real sort.
        Dim prevOrder As SortOrder = e.Column.SortOrder
        Select Case e.Column.SortOrder
            'activate ascending
            Case SortOrder.None, SortOrder.Ascending
                ' None and Ascending both sort ascending and store Descending, while Descending
                ' sorts descending and stores Ascending. Example: clicking a fresh column sorts
                ' A–Z, and the next click sorts Z–A.
                If SortOutdoorUnitsColumn(e.Column.Index, SortOrder.Ascending) Then
                    e.Column.SortOrder = SortOrder.Descending
                End If

                'activate descending
            Case SortOrder.Descending
                If SortOutdoorUnitsColumn(e.Column.Index, SortOrder.Descending) Then
                    e.Column.SortOrder = SortOrder.Ascending
                End If
        End Select

        If e.Column.SortOrder <> prevOrder Then
            For Each col As TreeColumn In tvaDBOutdoorUnits.Columns
                ' Only one column keeps a marker, which InitDBList relies on when it reapplies the
                ' first marked column.
                If col IsNot e.Column Then col.SortOrder = SortOrder.None
            Next
        End If
    End Sub

#End Region

End Class
