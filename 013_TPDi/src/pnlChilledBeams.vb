' Lets the user pick chilled beam products from a SQLite database and assign them to the model's
' chilled beam components. tvaChilledBeams shows each component group, with its cooling and
' heating groups and the chilled beam components under them. tvaDatabase lists the database beams,
' filtered by manufacturer, by catalog (a parent catalog also matches) and by model name.
' GetLimits combines the design conditions of the chosen components into the public design fields,
' pushes them into every database beam and has each one recalculate. Dragging a database beam onto
' components sets their AppliedUnit, and the context menu clears it; the rebuild methods only run
' while bInitialised is True.
Imports System.ComponentModel
Imports EDSL.Controls.Tree
Imports EDSL.Controls.Tree.NodeControls

Public Class pnlChilledBeams
    Inherits pnlBase

    ''' <summary>
    ''' Resource manager that supplies every localized caption, tooltip, combo entry and message the
    ''' panel shows.
    ''' </summary>
    Dim rm As Resources.ResourceManager = My.Resources.ResourceManager

    ''' <summary>
    ''' Model behind tvaDatabase, with one ChilledBeamNode per database beam that passes the current
    ''' filters; InitDBList clears and refills it, and SortDatabaseColumn reorders it in place.
    ''' </summary>
    Private mdlChilledBeamField As TreeModel = New TreeModel()
    ''' <summary>
    ''' Model behind tvaChilledBeams, holding the group hierarchy built by InitCompList; its chilled
    ''' beam nodes carry the ChilledBeamComp they were built from.
    ''' </summary>
    Private mdlCompField As TreeModel = New TreeModel()
    ''' <summary>
    ''' Design conditions combined by GetLimits and copied into every database beam. Cooling and
    ''' heating loads, lower limit and hot water temperatures keep the largest value seen. Supply
    ''' air volume, upper limit, chilled water temperatures and both fluid Cp values keep the
    ''' smallest.
    ''' </summary>
    Public designZoneCoolingLoad As Single
    Public designZoneHeatingLoad As Single
    Public designZoneSupplyAirVolume As Single
    Public designZoneUpperLimit As Single
    Public designZoneLowerLimit As Single
    Public designChilledWaterFlowTemp As Single
    Public designChilledWaterReturnTemp As Single
    Public designHotWaterFlowTemp As Single
    Public designHotWaterReturnTemp As Single
    Public designCoolingfluidCp As Single
    Public designHeatingfluidCp As Single
    ''' <summary>
    ''' True when at least one component considered by GetLimits is active.
    ''' </summary>
    Public designIsActive As Boolean
    ''' <summary>
    ''' Cache of manufacturer logos keyed by ImageID, already scaled to fit 65 x 20 pixels. It lives
    ''' as long as the panel, so each logo is read and decoded once across list rebuilds. A Nothing
    ''' entry means there is no image.
    ''' </summary>
    Private dictManuImg As New Dictionary(Of Integer, System.Drawing.Bitmap)
    ''' <summary>
    ''' Same cache for beam unit pictures, scaled to fit 32 x 40 pixels.
    ''' </summary>
    Private dictUnitImg As New Dictionary(Of Integer, System.Drawing.Bitmap)

    ''' <summary>
    ''' Sets every caption before the base initialisation, then loads the data in a fixed order.
    ''' InitCompList must come before GetLimits, because GetLimits reads the component tree it
    ''' builds. InitCombos must come before InitDBList, because the database query reads the combo
    ''' selections.
    ''' </summary>
    Public Overrides Function Initialise() As Boolean

        'Localization
        grpDatabase.Text = rm.GetString("LBL_Database")
        tcManu.Header = rm.GetString("LBL_Manufacturer")
        tcManu.TooltipText = rm.GetString("LBL_Manufacturer")
        tcCatalog.Header = rm.GetString("LBL_Catalog")
        tcCatalog.TooltipText = rm.GetString("LBL_Catalog")
        tcImage.Header = rm.GetString("LBL_Image")
        tcImage.TooltipText = rm.GetString("LBL_Image")
        tcModel.Header = rm.GetString("LBL_Model")
        tcModel.TooltipText = rm.GetString("LBL_Model")

        tcDescription.Header = rm.GetString("LBL_ModelDescription")
        tcDescription.TooltipText = rm.GetString("LBL_ModelDescription")
        tcRadiantProportion.Header = rm.GetString("LBL_RadiantProportion")
        tcRadiantProportion.TooltipText = rm.GetString("LBL_RadiantProportionTooltip")

        tcStatus.Header = rm.GetString("LBL_Status")
        tcStatus.TooltipText = rm.GetString("LBL_Status")
        tcNumber.Header = rm.GetString("LBL_Number")
        tcNumber.TooltipText = rm.GetString("LBL_Number")
        tcLength.Header = rm.GetString("LBL_Length")
        tcLength.TooltipText = rm.GetString("LBL_Length")
        ' Result columns: cooling capacity, mass flow and pressure drop, then the same three
        ' quantities for heating.
        tcQc.Header = rm.GetString("LBL_ChilledBeamCapacityCooling")
        tcQc.TooltipText = rm.GetString("LBL_ChilledBeamCapacityCoolingTooltip")
        tcmc.Header = rm.GetString("LBL_ChilledBeamMassFlowCooling")
        tcmc.TooltipText = rm.GetString("LBL_ChilledBeamMassFlowCoolingTooltip")
        tcdPc.Header = rm.GetString("LBL_ChilledBeamPressureDropCooling")
        tcdPc.TooltipText = rm.GetString("LBL_ChilledBeamPressureDropCoolingTooltip")
        tcQh.Header = rm.GetString("LBL_ChilledBeamCapacityHeating")
        tcQh.TooltipText = rm.GetString("LBL_ChilledBeamCapacityHeatingTooltip")
        tcmh.Header = rm.GetString("LBL_ChilledBeamMassFlowHeating")
        tcmh.TooltipText = rm.GetString("LBL_ChilledBeamMassFlowHeatingTooltip")
        tcdPh.Header = rm.GetString("LBL_ChilledBeamPressureDropHeating")
        tcdPh.TooltipText = rm.GetString("LBL_ChilledBeamPressureDropHeatingTooltip")

        lblFilterByModel.Text = rm.GetString("LBL_FilterByModelName")
        lblFilterByManufacturer.Text = rm.GetString("LBL_FilterByManufacturer")
        lblFilterByCatalog.Text = rm.GetString("LBL_FilterByCatalog")
        grpChilledBeams.Text = rm.GetString("LBL_ChilledBeams")
        ' Columns of the component tree: name, cooling and heating capacity with their radiant
        ' proportions, fresh air rate and the applied database unit.
        tcName.Header = rm.GetString("LBL_Name")
        tcName.TooltipText = rm.GetString("LBL_Name")
        tcCoolCap.Header = rm.GetString("LBL_CoolingCapacity")
        tcCoolCap.TooltipText = rm.GetString("LBL_CoolingCapacity")
        tcRPc.Header = rm.GetString("LBL_RadiantProportionCooling")
        tcRPc.TooltipText = rm.GetString("LBL_RadiantProportionCoolingTooltip")
        tcHeatCap.Header = rm.GetString("LBL_HeatingCapacity")
        tcHeatCap.TooltipText = rm.GetString("LBL_HeatingCapacity")
        tcRPh.Header = rm.GetString("LBL_RadiantProportionHeating")
        tcRPh.TooltipText = rm.GetString("LBL_RadiantProportionHeatingTooltip")
        tcFreshAirRate.Header = rm.GetString("LBL_FreshAirRate")
        tcFreshAirRate.TooltipText = rm.GetString("LBL_FreshAirRate")
        tcAppliedUnit.Header = rm.GetString("LBL_AppliedUnit")
        tcAppliedUnit.TooltipText = rm.GetString("LBL_AppliedUnit")
        ' Menu entry handled by cmiDeapply_Click.
        cmiDeapply.Text = rm.GetString("LBL_RemoveUnitDefinition")

        MyBase.Initialise()

        ' The wait cursor covers the database reads and tree building below.
        Cursor = Cursors.WaitCursor

        InitCompList()

        ' Fills the design fields from the component tree just built. InitDBList calls GetLimits
        ' again once the database nodes exist, because the database tree may still be empty here.
        GetLimits()

        InitCombos()
        InitDBList()

        Cursor = Cursors.Default

    End Function

#Region "Initialise Database stuff"

    Private Sub InitCombos()

        ' This test is simply bInitialised being True. The flag is cleared while the combos fill,
        ' so change events raised by the filling reach InitDBList while it is False and InitDBList
        ' skips its work. The flag is set again afterwards.
        If Not CBool(Not bInitialised) Then
            bInitialised = False
            InitManufacturerCombo()
            InitCatalogCombo()
            bInitialised = True
        End If
    End Sub

    ''' <summary>
    ''' Refills the manufacturer filter with the all-manufacturers entry at index 0, followed by
    ''' each manufacturer that owns at least one chilled beam, listed once thanks to GROUP BY. Other
    ''' methods read SelectedIndex &gt; 0 as "filter by this name", so index 0 must remain the
    ''' all-entry.
    ''' </summary>
    Private Sub InitManufacturerCombo()

        Dim dbName As String = "Uri=file:" & tpdiGlobals.dbPath
        Dim conn As System.Data.SQLite.SQLiteConnection
        conn = New System.Data.SQLite.SQLiteConnection(dbName)
        conn.Open()

        cmbFilterByManufacturer.Items.Clear()
        cmbFilterByManufacturer.Items.Add(rm.GetString("LBL_AllManufacturers"))
        Dim cmd0 As System.Data.SQLite.SQLiteCommand = New System.Data.SQLite.SQLiteCommand("SELECT m.Name FROM ChilledBeam cb JOIN Manufacturer m ON cb.Manufacturer_ManufacturerID = m.ManufacturerID GROUP BY m.Name", conn)
        Dim reader0 As System.Data.SQLite.SQLiteDataReader = cmd0.ExecuteReader()

        While (reader0.Read())
            cmbFilterByManufacturer.Items.Add(reader0.GetString(0))
        End While
        reader0.Close()
        conn.Close()

        ' Resetting to the all-entry raises the combo's change event whenever the index actually
        ' changes. Its handler rebuilds the catalog combo and, if bInitialised is True, the
        ' database list.
        cmbFilterByManufacturer.SelectedIndex = 0

    End Sub

    ''' <summary>
    ''' Refills the catalog filter with the all-catalogs entry at index 0, followed alphabetically
    ''' by every catalog that directly holds a chilled beam (of the chosen manufacturer, if one is
    ''' chosen). Every ancestor of those catalogs is added too, so choosing a parent catalog can
    ''' show beams filed in its sub-catalogs.
    ''' </summary>
    Private Sub InitCatalogCombo()

        Dim dbName As String = "Uri=file:" & tpdiGlobals.dbPath
        Dim conn As System.Data.SQLite.SQLiteConnection
        conn = New System.Data.SQLite.SQLiteConnection(dbName)
        conn.Open()

        cmbFilterByCatalog.Items.Clear()
        cmbFilterByCatalog.Items.Add(rm.GetString("LBL_AllCatalogs"))

        Dim catalogString As String = "SELECT c.Name FROM ChilledBeam cb JOIN Catalog c ON cb.Catalog_CatalogID = c.CatalogID JOIN Manufacturer m ON cb.Manufacturer_ManufacturerID = m.ManufacturerID"

        ' The WHERE clause and its @MN parameter are added under the same condition, so the two
        ' must stay in step.
        If (cmbFilterByManufacturer.SelectedIndex > 0) Then
            catalogString &= " WHERE m.Name = " & "@MN"
        End If

        catalogString &= " GROUP BY c.Name"

        Dim cmd0 As System.Data.SQLite.SQLiteCommand = New System.Data.SQLite.SQLiteCommand(catalogString, conn)

        If (cmbFilterByManufacturer.SelectedIndex > 0) Then
            cmd0.Parameters.AddWithValue("@MN", cmbFilterByManufacturer.Text)
        End If

        Dim reader0 As System.Data.SQLite.SQLiteDataReader = cmd0.ExecuteReader()
        Dim arrayList As New List(Of String)

        While (reader0.Read())
            Dim catalogName As String = reader0.GetString(0)
            If Not arrayList.Contains(catalogName) Then
                arrayList.Add(catalogName)
            End If
        End While

        'comparing to catalogUnits in database and adding parent catalogUnits to arraylist at its sublist
        Dim arrList As New List(Of String)
        ' Walks up the parent chain of each catalog, where c1 is the child and c0 its parent
        ' through Catalog_CatalogID. Example: A and B both hold beams and both have parent P. A's
        ' walk adds P; B's walk finds P already listed and stops. The result is A, B, P.
        For Each catN As String In arrayList
            Dim f As Boolean = False
            Dim c As String = catN
            Do Until f = True
                Dim cmd1 As System.Data.SQLite.SQLiteCommand = New System.Data.SQLite.SQLiteCommand("SELECT c0.Name FROM Catalog c0 JOIN Catalog c1 ON c1.Catalog_CatalogID = c0.CatalogID WHERE c1.Name = @CN", conn)
                cmd1.Parameters.AddWithValue("@CN", c)
                Dim reader1 As System.Data.SQLite.SQLiteDataReader = cmd1.ExecuteReader()
                If (reader1.Read()) Then
                    c = reader1.GetString(0)
                    ' A name already collected ends the walk. That catalog's own ancestors are
                    ' covered by its own walk, and the stop also ends the loop if parent links
                    ' ever form a cycle.
                    If arrayList.Contains(c) OrElse arrList.Contains(c) Then
                        Exit Do
                    Else
                        arrList.Add(c)
                    End If
                Else
                    ' No parent row means the top of the chain has been reached.
                    f = True
                End If
            Loop
        Next

        arrayList.AddRange(arrList)
        arrayList.Sort()

        For Each entry As String In arrayList
            cmbFilterByCatalog.Items.Add(entry)
        Next

        ' Reselecting the all-entry after a refill drops any previous catalog choice, which may
        ' not exist under the new manufacturer.
        cmbFilterByCatalog.SelectedIndex = 0
        conn.Close()
    End Sub

    ''' <summary>
    ''' Rebuilds the database tree from the current filters, and does nothing unless bInitialised is
    ''' True. Manufacturer and model name are filtered in SQL; the catalog filter is applied in code
    ''' against each catalog's ancestor list. Afterwards it reapplies the design conditions and the
    ''' last column sort, because the new nodes start without either.
    ''' </summary>
    Private Sub InitDBList()

        If Not CBool(Not bInitialised) Then

            ' The view is detached from its model while nodes are cleared and added, and
            ' reattached once the model is complete.
            tvaDatabase.SuspendLayout()
            tvaDatabase.Model = Nothing

            ' Maps each CatalogID that holds a matching beam to its own name, followed by the
            ' names of its ancestors, nearest first. Example: catalog C under B under A gets [C,
            ' B, A].
            Dim topLevelCatalogForCatalogUnit As New Dictionary(Of Integer, List(Of String))
            Dim dbName As String = "Uri=file:" & tpdiGlobals.dbPath
            Dim conn As System.Data.SQLite.SQLiteConnection
            conn = New System.Data.SQLite.SQLiteConnection(dbName)
            conn.Open()
            mdlChilledBeamField.Nodes.Clear()


            'filtering for catalogUnit Combo
            Dim catalogString As String = "SELECT c.CatalogID, c.Name FROM ChilledBeam cb JOIN Catalog c ON cb.Catalog_CatalogID = c.CatalogID JOIN Manufacturer m ON cb.Manufacturer_ManufacturerID = m.ManufacturerID"

            If (cmbFilterByManufacturer.SelectedIndex > 0) Then
                catalogString &= " WHERE m.Name = " & "@MN"
            End If

            catalogString &= " GROUP BY c.CatalogID"
            Dim cmd0 As System.Data.SQLite.SQLiteCommand = New System.Data.SQLite.SQLiteCommand(catalogString, conn)

            If (cmbFilterByManufacturer.SelectedIndex > 0) Then
                cmd0.Parameters.AddWithValue("@MN", cmbFilterByManufacturer.Text)
            End If

            Dim reader0 As System.Data.SQLite.SQLiteDataReader = cmd0.ExecuteReader()


            'comparing to catalogUnits in database and adding parent catalogUnits to catalogslist at its sublist 
            While (reader0.Read())
                Dim catalogId As Integer = CType(reader0.GetValue(0), Integer)
                ' The first entry of each list is always the catalog's own name; ancestors are
                ' appended below.
                topLevelCatalogForCatalogUnit(catalogId) = New List(Of String)
                topLevelCatalogForCatalogUnit(catalogId).Add(reader0.GetString(1))
            End While

            For Each kvp As KeyValuePair(Of Integer, List(Of String)) In topLevelCatalogForCatalogUnit
                Dim finished As Boolean = False
                Dim searchCatalog As Integer = kvp.Key

                Do Until finished = True
                    ' Same parent walk as in InitCatalogCombo, but keyed by CatalogID. It appends
                    ' parent names to this catalog's list until a catalog without a parent is
                    ' reached, or until a name repeats.
                    Dim cmd2 As System.Data.SQLite.SQLiteCommand = New System.Data.SQLite.SQLiteCommand("SELECT c0.CatalogID, c0.Name FROM Catalog c0 JOIN Catalog c1 ON c1.Catalog_CatalogID = c0.CatalogID WHERE c1.CatalogID = @C", conn)
                    cmd2.Parameters.AddWithValue("@C", searchCatalog)
                    Dim reader As System.Data.SQLite.SQLiteDataReader = cmd2.ExecuteReader()

                    If (reader.Read()) Then
                        searchCatalog = reader.GetValue(0)
                        Dim catalogStr As String = reader.GetString(1)

                        If (kvp.Value.Contains(catalogStr)) Then
                            Exit Do
                        Else
                            kvp.Value.Add(catalogStr)
                        End If
                    Else
                        finished = True
                    End If
                Loop
            Next

            ' Now create a filtered list
            Dim chilledBeamString As String = "SELECT m.Name, 0, c.CatalogID, cb.Name, 0, mi.ImageID, cbi.ImageID, cb.Description, cb.IsActive, cb.MinMassFlowRate, cb.MaxMassFlowRate, cb.MinMassFlowRateHeating, cb.MaxMassFlowRateHeating, cb.MinBeamLength, cb.MaxBeamLength, cb.BeamLengthIncrement, cb.ConstantA, cb.ConstantB, cb.ConstantC, cb.MinVOverL, cb.MaxVOverL, cb.CoolingQEquation, cb.HeatingQEquation, cb.CoolingdPEquation, cb.HeatingdPEquation, cb.RadiantProportion FROM Manufacturer m JOIN ChilledBeam cb ON m.ManufacturerID = cb.Manufacturer_ManufacturerID JOIN Catalog c ON c.CatalogID = cb.Catalog_CatalogID JOIN Images mi ON m.Images_ImageID = mi.ImageID JOIN Images cbi ON cb.Images_ImageID = cbi.ImageID"
            ' Clauses are collected here and joined with AND, so either filter can apply alone or
            ' both together.
            Dim chilledBeamWhereClauses As New Collection

            If (cmbFilterByManufacturer.SelectedIndex > 0) Then
                chilledBeamWhereClauses.Add("m.Name = @MN")
            End If

            If (Not String.IsNullOrEmpty(txtFilterByModel.Text)) Then
                chilledBeamWhereClauses.Add("LOWER(cb.Name) LIKE @BN")
            End If

            If (chilledBeamWhereClauses.Count > 0) Then
                chilledBeamString &= " WHERE "
                Dim firstOne As Boolean = True

                For Each clause As String In chilledBeamWhereClauses
                    If (firstOne) Then
                        firstOne = False
                    Else
                        chilledBeamString &= " AND "
                    End If
                    chilledBeamString &= clause
                Next
            End If

            chilledBeamString &= " GROUP BY cb.ChilledBeamID"

            Dim cmd1 As System.Data.SQLite.SQLiteCommand = New System.Data.SQLite.SQLiteCommand(chilledBeamString, conn)


            If (cmbFilterByManufacturer.SelectedIndex > 0) Then
                cmd1.Parameters.AddWithValue("@MN", cmbFilterByManufacturer.Text)
            End If

            If (Not String.IsNullOrEmpty(txtFilterByModel.Text)) Then
                ' Lowercasing both sides and wrapping the text in % makes a substring match that
                ' ignores letter case (SQLite's LOWER folds ASCII letters). Example: "ab" matches
                ' a name containing "xAby".
                cmd1.Parameters.AddWithValue("@BN", "%" & txtFilterByModel.Text.ToLower() & "%")
            End If

            Dim reader1 As System.Data.SQLite.SQLiteDataReader = cmd1.ExecuteReader()

            While (reader1.Read())
                'do not read if first entry is null

                If (Not reader1.IsDBNull(0)) Then

                    Dim catalogContainsCatalogUnit As Boolean = False
                    ' The catalog filter passes when the chosen name is the beam's own catalog or
                    ' any of its ancestors, using the lists built above. Index 0 (all catalogs)
                    ' lets every row through.
                    If (cmbFilterByCatalog.SelectedIndex > 0) Then
                        catalogContainsCatalogUnit = topLevelCatalogForCatalogUnit(CType(reader1.GetValue(2), Integer)).Contains(cmbFilterByCatalog.Text)
                    End If

                    If (cmbFilterByCatalog.SelectedIndex <= 0 OrElse catalogContainsCatalogUnit) Then
                        Dim manuImageIndex As Integer = CType(reader1.GetValue(5), Integer)
                        ' Image IDs of 1 or less are treated as having no image and are not
                        ' loaded. A Nothing entry is still stored, so the dictionary lookup when
                        ' the node is built finds the key.
                        If (manuImageIndex > 1) Then
                            If (Not dictManuImg.ContainsKey(manuImageIndex)) Then
                                Dim cmd6 As System.Data.SQLite.SQLiteCommand = New System.Data.SQLite.SQLiteCommand("SELECT Images.Image FROM Images WHERE Images.ImageID = @I", conn)
                                cmd6.Parameters.AddWithValue("@I", manuImageIndex)
                                Dim reader6 As System.Data.SQLite.SQLiteDataReader = cmd6.ExecuteReader()

                                If (reader6.Read()) Then
                                    If (reader6.IsDBNull(0)) Then
                                        dictManuImg.Add(manuImageIndex, Nothing)
                                    Else
                                        Dim img As System.Drawing.Bitmap = Nothing
                                        Dim mcBytes As Byte() = reader6.GetValue(0)
                                        Dim mcStream As New System.IO.MemoryStream(mcBytes)
                                        Dim mcbmp As New System.Drawing.Bitmap(mcStream)
                                        mcbmp.SetResolution(96.0F, 96.0F)
                                        Dim targetHeight As Integer = 20
                                        Dim targetWidth As Integer = 65

                                        ' Fits the logo inside 65 x 20 while keeping its aspect
                                        ' ratio: an image taller than the box shape is limited by
                                        ' height, otherwise by width. Example: a 200 x 100 logo
                                        ' has ratio 0.5, above 20/65 ≈ 0.31, so it becomes 40 x
                                        ' 20. A 300 x 60 logo (ratio 0.2) becomes 65 x 13.
                                        If (mcbmp.Height / mcbmp.Width > targetHeight / targetWidth) Then
                                            img = New System.Drawing.Bitmap(CInt(targetHeight * (mcbmp.Width / mcbmp.Height)), targetHeight)
                                        Else
                                            img = New System.Drawing.Bitmap(targetWidth, CInt(targetWidth * (mcbmp.Height / mcbmp.Width)))
                                        End If

                                        Using g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(img)
                                            g.DrawImage(mcbmp, 0, 0, img.Width + 1, img.Height + 1)
                                        End Using
                                        ' The source bitmap and its stream are released once the
                                        ' scaled copy exists; only the copy is kept in the cache.
                                        mcbmp.Dispose()
                                        mcStream.Dispose()
                                        dictManuImg.Add(manuImageIndex, img)
                                    End If
                                Else
                                    dictManuImg.Add(manuImageIndex, Nothing)
                                End If
                            End If
                        Else
                            dictManuImg(manuImageIndex) = Nothing
                        End If

                        Dim unitImageIndex As Integer = CType(reader1.GetValue(6), Integer)
                        If (unitImageIndex > 1) Then
                            If (Not dictUnitImg.ContainsKey(unitImageIndex)) Then
                                Dim cmd7 As System.Data.SQLite.SQLiteCommand = New System.Data.SQLite.SQLiteCommand("SELECT Images.Image FROM Images WHERE Images.ImageID = @I", conn)
                                cmd7.Parameters.AddWithValue("@I", unitImageIndex)
                                Dim reader7 As System.Data.SQLite.SQLiteDataReader = cmd7.ExecuteReader()

                                If (reader7.Read()) Then
                                    If (reader7.IsDBNull(0)) Then
                                        dictUnitImg.Add(unitImageIndex, Nothing)
                                    Else
                                        Dim img As System.Drawing.Bitmap = Nothing
                                        Dim unitBytes As Byte() = reader7.GetValue(0)
                                        Dim unitStream As New System.IO.MemoryStream(unitBytes)
                                        Dim unitbmp As New System.Drawing.Bitmap(unitStream)
                                        unitbmp.SetResolution(96.0F, 96.0F)
                                        Dim targetHeight As Integer = 40
                                        Dim targetWidth As Integer = 32

                                        ' Same fit for unit pictures inside 32 x 40. Example: a
                                        ' 100 x 100 picture has ratio 1, below 40/32 = 1.25, so it
                                        ' is limited by width and becomes 32 x 32.
                                        If (unitbmp.Height / unitbmp.Width > targetHeight / targetWidth) Then
                                            img = New System.Drawing.Bitmap(CInt(targetHeight * (unitbmp.Width / unitbmp.Height)), targetHeight)
                                        Else
                                            img = New System.Drawing.Bitmap(targetWidth, CInt(targetWidth * (unitbmp.Height / unitbmp.Width)))
                                        End If

                                        Using g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(img)
                                            g.DrawImage(unitbmp, 0, 0, img.Width + 1, img.Height + 1)
                                        End Using
                                        unitbmp.Dispose()
                                        unitStream.Dispose()
                                        dictUnitImg.Add(unitImageIndex, img)
                                    End If
                                Else
                                    dictUnitImg.Add(unitImageIndex, Nothing)
                                End If
                            End If
                        Else
                            dictUnitImg(unitImageIndex) = Nothing
                        End If

                        ' The node receives its catalog's whole name chain (own name plus
                        ' ancestors) and the cached images for both IDs. The beam's Name from
                        ' column 3 is also stored as Tag and in strName. InitCompList checks
                        ' applied unit names against this same ChilledBeam.Name column.
                        Dim newChilledBeamNode As New ChilledBeamNode(CType(reader1.GetValue(0), String), topLevelCatalogForCatalogUnit(reader1.GetValue(2)), CType(reader1.GetValue(3), String), dictManuImg(manuImageIndex), dictUnitImg(unitImageIndex))
                        newChilledBeamNode.Tag = reader1.GetValue(3)
                        newChilledBeamNode.ChilledBeamData.strName = reader1.GetValue(3)
                        ' The remaining fields copy, by column position, the following into the
                        ' node's sizer data: the description, the active flag, the flow ranges,
                        ' the length range and increment, the three constants, the V/L range, the
                        ' four equations and the radiant proportion.
                        newChilledBeamNode.ChilledBeamData.strDescription = reader1.GetValue(7)
                        newChilledBeamNode.ChilledBeamData.bActive = reader1.GetString(8)
                        newChilledBeamNode.ChilledBeamData.minMassFlowRate = reader1.GetValue(9)
                        newChilledBeamNode.ChilledBeamData.maxMassFlowRate = reader1.GetValue(10)
                        newChilledBeamNode.ChilledBeamData.minMassFlowRateHeating = reader1.GetValue(11)
                        newChilledBeamNode.ChilledBeamData.maxMassFlowRateHeating = reader1.GetValue(12)
                        newChilledBeamNode.ChilledBeamData.minBeamLength = reader1.GetValue(13)
                        newChilledBeamNode.ChilledBeamData.maxBeamLength = reader1.GetValue(14)
                        newChilledBeamNode.ChilledBeamData.beamLengthIncrement = reader1.GetValue(15)
                        newChilledBeamNode.ChilledBeamData.constanta = reader1.GetValue(16)
                        newChilledBeamNode.ChilledBeamData.constantb = reader1.GetValue(17)
                        newChilledBeamNode.ChilledBeamData.constantc = reader1.GetValue(18)
                        newChilledBeamNode.ChilledBeamData.minVdividedbyL = reader1.GetValue(19)
                        newChilledBeamNode.ChilledBeamData.maxVdividedbyL = reader1.GetValue(20)
                        newChilledBeamNode.ChilledBeamData.coolingQEquation = reader1.GetValue(21)
                        newChilledBeamNode.ChilledBeamData.heatingQEquation = reader1.GetValue(22)
                        newChilledBeamNode.ChilledBeamData.coolingdPEquation = reader1.GetValue(23)
                        newChilledBeamNode.ChilledBeamData.heatingdPEquation = reader1.GetValue(24)
                        newChilledBeamNode.ChilledBeamData.RadiantProportion = reader1.GetValue(25)
                        mdlChilledBeamField.Nodes.Add(newChilledBeamNode)
                    End If
                End If
            End While

            tvaDatabase.Model = mdlChilledBeamField
            conn.Close()
            ' Pushes the current design conditions into the new nodes and has each recalculate
            ' before the view is laid out again.
            GetLimits()

            ' Restores the last sort. ColumnClicked stores in each column the direction its next
            ' click will use, so the sort last applied is the opposite of the stored value. A
            ' column holding Descending was last sorted Ascending, and that is what gets
            ' reapplied. Only the first column with an order is used.
            For Each col As TreeColumn In tvaDatabase.Columns
                If Not col.SortOrder = 0 Then
                    If col.SortOrder = SortOrder.Ascending Then
                        SortDatabaseColumn(col.Index, SortOrder.Descending)
                    Else
                        SortDatabaseColumn(col.Index, SortOrder.Ascending)
                    End If
                    Exit For
                End If
            Next

            tvaDatabase.ResumeLayout()
        End If
    End Sub

#End Region

#Region "Initialise Components field stuff and Limits Stuff"

    ''' <summary>
    ''' Rebuilds the component tree, only when bInitialised is True. Each top-level group gets its
    ''' cooling groups and then its heating groups, and under those the chilled beam components from
    ''' each group's SystemSide. Applied unit names that are no longer in the ChilledBeam table are
    ''' cleared from every component using them, with one message per missing name.
    ''' </summary>
    Private Sub InitCompList()

        If Not CBool(Not bInitialised) Then

            Dim compDict As New Dictionary(Of String, List(Of Comp))
            Dim dbName As String
            Dim conn As System.Data.SQLite.SQLiteConnection
            mdlCompField.Nodes.Clear()

            For Each pr As CompGroup In tpdiGlobals.tpdiModel.ComponentGroups

                Dim prNode As New CompGroupNode(pr)
                prNode.Tag = pr
                prNode.Image = imgTreeIcons.Images.Item("plantroom")
                mdlCompField.Nodes.Add(prNode)

                For Each br As CompGroup In pr.Group

                    ' Cooling groups are added in this first pass and heating groups in a second.
                    ' Cooling groups therefore always come first under their parent, whatever
                    ' their order in Group.
                    If br.Type = tpdiEnums.ComponentType.coolinggroup Then
                        Dim brNode As New CompGroupNode(br)
                        brNode.Tag = br
                        brNode.Image = imgTreeIcons.Images.Item("coolinggroup")
                        prNode.Nodes.Add(brNode)

                        For Each cop As CompBase In br.SystemSide
                            If cop.Type = tpdiEnums.ComponentType.chilledbeam Then
                                Dim copChilledBeam As ChilledBeamComp = CType(cop, ChilledBeamComp)
                                Dim pcChilledBeamNode As New ChilledBeamCompNode(copChilledBeam)
                                pcChilledBeamNode.Tag = copChilledBeam
                                pcChilledBeamNode.Image = imgTreeIcons.Images.Item("chilledbeam")
                                pcChilledBeamNode.ChilledBeamComp = copChilledBeam
                                brNode.Nodes.Add(pcChilledBeamNode)

                                If Not String.IsNullOrEmpty(copChilledBeam.AppliedUnit) Then
                                    ' Components are grouped by applied unit name so each name
                                    ' needs only one database lookup.
                                    If compDict.ContainsKey(copChilledBeam.AppliedUnit) = False Then
                                        compDict(copChilledBeam.AppliedUnit) = New List(Of Comp)
                                    End If

                                    compDict(copChilledBeam.AppliedUnit).Add(copChilledBeam)
                                End If
                            End If
                        Next
                    End If
                Next

                For Each br As CompGroup In pr.Group

                    If br.Type = tpdiEnums.ComponentType.heatinggroup Then
                        Dim brNode As New CompGroupNode(br)
                        brNode.Tag = br
                        brNode.Image = imgTreeIcons.Images.Item("heatinggroup")
                        prNode.Nodes.Add(brNode)

                        For Each cop As CompBase In br.SystemSide
                            If cop.Type = tpdiEnums.ComponentType.chilledbeam Then
                                Dim copChilledBeam As ChilledBeamComp = CType(cop, ChilledBeamComp)
                                Dim pcChilledBeamNode As New ChilledBeamCompNode(copChilledBeam)
                                pcChilledBeamNode.Tag = copChilledBeam
                                pcChilledBeamNode.Image = imgTreeIcons.Images.Item("chilledbeam")
                                pcChilledBeamNode.ChilledBeamComp = copChilledBeam
                                brNode.Nodes.Add(pcChilledBeamNode)

                                If Not String.IsNullOrEmpty(copChilledBeam.AppliedUnit) Then
                                    If compDict.ContainsKey(copChilledBeam.AppliedUnit) = False Then
                                        compDict(copChilledBeam.AppliedUnit) = New List(Of Comp)
                                    End If

                                    compDict(copChilledBeam.AppliedUnit).Add(copChilledBeam)
                                End If
                            End If
                        Next
                    End If
                Next
            Next

            dbName = "Uri=file:" & tpdiGlobals.dbPath
            conn = New System.Data.SQLite.SQLiteConnection(dbName)
            conn.Open()

            For Each kvp As KeyValuePair(Of String, List(Of Comp)) In compDict
                Dim cmd3 As System.Data.SQLite.SQLiteCommand = New System.Data.SQLite.SQLiteCommand("SELECT cb.Name FROM ChilledBeam cb WHERE cb.Name = @CBName", conn)
                cmd3.Parameters.AddWithValue("@CBName", kvp.Key)
                Dim reader3 As System.Data.SQLite.SQLiteDataReader = cmd3.ExecuteReader()

                ' No matching ChilledBeam row: the user is told once, and the unit is removed from
                ' every component that named it.
                If (Not reader3.Read()) Then
                    MsgBox(String.Format(rm.GetString("FMT_NoRecordsFoundUnitSettingDisregarded"), kvp.Key))

                    For Each cop As Comp In kvp.Value
                        cop.AppliedUnit = ""
                    Next
                End If
            Next

            conn.Close()
            tvaChilledBeams.Model = mdlCompField
            tvaChilledBeams.ExpandAll()

        End If

    End Sub

    ''' <summary>
    ''' The drag data is the collection of selected database view nodes; DragOver and DragDrop read
    ''' it back by that same type.
    ''' </summary>
    Private Sub tvaDatabase_ItemDrag(sender As Object, e As ItemDragEventArgs) Handles tvaDatabase.ItemDrag
        tvaDatabase.DoDragDrop(tvaDatabase.SelectedNodes(), DragDropEffects.All)
    End Sub

    ''' <summary>
    ''' Refuses the drop unless the drag data is that node collection and the pointer is over a node
    ''' of the component tree. The target set is the whole selection if the hovered node is
    ''' selected, otherwise just that node.
    ''' </summary>
    Private Sub tvaChilledBeams_DragOver(sender As Object, e As DragEventArgs) Handles tvaChilledBeams.DragOver

        Dim dragNodes As System.Collections.ObjectModel.ReadOnlyCollection(Of TreeNodeAdv) = TryCast(e.Data.GetData(GetType(Global.System.Collections.ObjectModel.ReadOnlyCollection(Of TreeNodeAdv))), System.Collections.ObjectModel.ReadOnlyCollection(Of TreeNodeAdv))
        If dragNodes Is Nothing OrElse tvaChilledBeams.DropPosition.Node Is Nothing Then
            e.Effect = DragDropEffects.None
            Return
        End If
        Dim dragBeamNode As ChilledBeamNode = dragNodes(0).Tag

        Dim dropNodes As List(Of TreeNodeAdv)

        If tvaChilledBeams.DropPosition.Node.IsSelected Then
            dropNodes = tvaChilledBeams.SelectedNodes.ToList
        Else
            dropNodes = New List(Of TreeNodeAdv)
            dropNodes.Add(tvaChilledBeams.DropPosition.Node)
        End If

        Dim flatList As List(Of TreeNodeAdv) = MakeFlatList(dropNodes)
        Dim allNodesValid As Boolean = True

        For Each n As TreeNodeAdv In flatList
            Dim nc As CompBaseNode = CType(n.Tag, CompBaseNode)
            If nc.Type = tpdiEnums.ComponentType.chilledbeam Then
                Dim ccn As ChilledBeamCompNode = CType(nc, ChilledBeamCompNode)
            End If
        Next

        If allNodesValid Then
            e.Effect = DragDropEffects.Move
        Else
            e.Effect = DragDropEffects.None
        End If

    End Sub

    Private Sub tvaChilledBeams_DragDrop(sender As Object, e As DragEventArgs) Handles tvaChilledBeams.DragDrop
        ' Only the first dragged database beam is used. Its name becomes the AppliedUnit of every
        ' chilled beam component in the flattened target set. Dropping on a group therefore
        ' applies the unit to every beam below it; group nodes themselves are skipped by the type
        ' check.
        Dim dropBeamNode As ChilledBeamNode = DirectCast(e.Data.GetData(GetType(Global.System.Collections.ObjectModel.ReadOnlyCollection(Of TreeNodeAdv))), System.Collections.ObjectModel.ReadOnlyCollection(Of TreeNodeAdv))(0).Tag

        Dim dropNodes As List(Of TreeNodeAdv)

        If tvaChilledBeams.DropPosition.Node.IsSelected Then
            dropNodes = tvaChilledBeams.SelectedNodes.ToList
        Else
            dropNodes = New List(Of TreeNodeAdv)
            dropNodes.Add(tvaChilledBeams.DropPosition.Node)
        End If

        Dim flatList As List(Of TreeNodeAdv) = MakeFlatList(dropNodes)

        For Each n As TreeNodeAdv In flatList

            Dim nc As CompBaseNode = CType(n.Tag, CompBaseNode)
            If nc.Type = tpdiEnums.ComponentType.chilledbeam Then
                Dim ccn As ChilledBeamCompNode = CType(nc, ChilledBeamCompNode)

                ccn.AppliedUnit = dropBeamNode.Name
            End If
        Next

        ' Redraws the tree so the applied unit column shows the new names.
        tvaChilledBeams.Refresh()

    End Sub

    ''' <summary>
    ''' Returns the given nodes and all their descendants, depth first, each parent before its
    ''' children. Each node appears only once, even when a node and one of its ancestors are both
    ''' passed. Example: passing group G (children B1, B2) and B1 gives [G, B1, B2].
    ''' </summary>
    Public Function MakeFlatList(items As List(Of TreeNodeAdv)) As List(Of TreeNodeAdv)

        Dim flatlist As New List(Of TreeNodeAdv)

        For Each item As TreeNodeAdv In items
            GetFlatItems(item, flatlist)
        Next

        Return flatlist
    End Function

    Private Sub GetFlatItems(root As TreeNodeAdv, items As List(Of TreeNodeAdv))

        ' This check removes repeats, and it also skips the subtree of a node that is already
        ' listed.
        If Not items.Contains(root) Then
            items.Add(root)

            For Each child As TreeNodeAdv In root.Children
                GetFlatItems(child, items)
            Next
        End If
    End Sub

    Private Sub tvaChilledBeams_NodeMouseClick(sender As Object, e As TreeNodeAdvMouseEventArgs) Handles tvaChilledBeams.NodeMouseClick
        ' A right click opens the context menu at the mouse position; its entry acts on the
        ' current selection.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            cmsChilledBeams.Show(Cursor.Position.X, Cursor.Position.Y)
        End If
    End Sub

    ''' <summary>
    ''' Clears the applied unit of every chilled beam component in the current selection, including
    ''' every beam below a selected group.
    ''' </summary>
    Private Sub cmiDeapply_Click(sender As Object, e As EventArgs) Handles cmiDeapply.Click

        Dim dropNodes As List(Of TreeNodeAdv)

        'Current selected nodes in the cooling group tree
        dropNodes = tvaChilledBeams.SelectedNodes.ToList
        Dim flatList As List(Of TreeNodeAdv) = MakeFlatList(dropNodes)

        For Each n As TreeNodeAdv In flatList
            Dim nc As CompBaseNode = CType(n.Tag, CompBaseNode)
            If nc.Type = tpdiEnums.ComponentType.chilledbeam Then
                Dim cbn As ChilledBeamCompNode = CType(nc, ChilledBeamCompNode)
                cbn.AppliedUnit = ""
            End If
        Next

        tvaChilledBeams.Refresh()
    End Sub

#End Region

    ''' <summary>
    ''' Combines the design conditions of the chilled beam components in the selection, or of the
    ''' whole component tree when nothing is selected. Each design field keeps the bound described
    ''' on those fields. The results are then copied into every database beam, which recalculates.
    ''' With no chilled beam component in scope, the fields keep their previous values.
    ''' </summary>
    Private Sub GetLimits()

        Dim dropNodes As List(Of TreeNodeAdv)

        'Current selected nodes in the cooling group tree
        If tvaChilledBeams.SelectedNodes.Count = 0 Then
            dropNodes = tvaChilledBeams.AllNodes.ToList
        Else
            dropNodes = tvaChilledBeams.SelectedNodes.ToList
        End If

        Dim flatList As List(Of TreeNodeAdv) = MakeFlatList(dropNodes)
        Dim firstNode As Boolean = True

        For Each n As TreeNodeAdv In flatList
            Dim nc As CompBaseNode = CType(n.Tag, CompBaseNode)

            If (nc.Type = tpdiEnums.ComponentType.chilledbeam) Then
                Dim lm As ChilledBeamSizer
                lm = CType(nc, ChilledBeamCompNode).ChilledBeamComp.ChilledBeamData

                ' The first chilled beam found seeds every field, so the comparisons below start
                ' from real values rather than from zero.
                If (firstNode) Then
                    designZoneCoolingLoad = lm.tpdZoneCoolingLoad
                    designZoneHeatingLoad = lm.tpdZoneHeatingLoad
                    designZoneSupplyAirVolume = lm.tpdZoneSupplyAirVolume
                    designZoneUpperLimit = lm.tpdZoneUpperLimit
                    designZoneLowerLimit = lm.tpdZoneLowerLimit
                    designChilledWaterFlowTemp = lm.tpdChilledWaterFlowTemp
                    designChilledWaterReturnTemp = lm.tpdChilledWaterReturnTemp
                    designHotWaterFlowTemp = lm.tpdHotWaterFlowTemp
                    designHotWaterReturnTemp = lm.tpdHotWaterReturnTemp
                    designCoolingfluidCp = lm.tpdCoolingfluidCp
                    designHeatingfluidCp = lm.tpdHeatingfluidCp
                    designIsActive = lm.tpdIsActive
                    firstNode = False
                Else

                    ' Adjust the extents of the range
                    If (lm.tpdZoneCoolingLoad > designZoneCoolingLoad) Then designZoneCoolingLoad = lm.tpdZoneCoolingLoad
                    ' Example for two components: cooling loads 800 and 500 keep 800; supply air
                    ' volumes 0.10 and 0.05 keep 0.05; chilled water flow temperatures 14 and 16
                    ' keep 14; hot water flow temperatures 70 and 80 keep 80.
                    If (lm.tpdZoneHeatingLoad > designZoneHeatingLoad) Then designZoneHeatingLoad = lm.tpdZoneHeatingLoad
                    If (lm.tpdZoneSupplyAirVolume < designZoneSupplyAirVolume) Then designZoneSupplyAirVolume = lm.tpdZoneSupplyAirVolume
                    If (lm.tpdZoneUpperLimit < designZoneUpperLimit) Then designZoneUpperLimit = lm.tpdZoneUpperLimit
                    If (lm.tpdZoneLowerLimit > designZoneLowerLimit) Then designZoneLowerLimit = lm.tpdZoneLowerLimit
                    If (lm.tpdChilledWaterFlowTemp < designChilledWaterFlowTemp) Then designChilledWaterFlowTemp = lm.tpdChilledWaterFlowTemp
                    If (lm.tpdChilledWaterReturnTemp < designChilledWaterReturnTemp) Then designChilledWaterReturnTemp = lm.tpdChilledWaterReturnTemp
                    If (lm.tpdHotWaterFlowTemp > designHotWaterFlowTemp) Then designHotWaterFlowTemp = lm.tpdHotWaterFlowTemp
                    If (lm.tpdHotWaterReturnTemp > designHotWaterReturnTemp) Then designHotWaterReturnTemp = lm.tpdHotWaterReturnTemp
                    If (lm.tpdCoolingfluidCp < designCoolingfluidCp) Then designCoolingfluidCp = lm.tpdCoolingfluidCp
                    If (lm.tpdHeatingfluidCp < designHeatingfluidCp) Then designHeatingfluidCp = lm.tpdHeatingfluidCp

                    ' Becomes True if any component considered is active, and never goes back to
                    ' False within the loop.
                    If (lm.tpdIsActive) Then
                        designIsActive = True
                    End If

                    firstNode = False
                End If
            End If
        Next

        ' The database model only has top-level nodes, so this list is every database beam. All of
        ' them receive the same combined conditions.
        Dim flatList2 As List(Of TreeNodeAdv) = MakeFlatList(tvaDatabase.AllNodes.ToList)

        For Each n As TreeNodeAdv In flatList2
            Dim nc As ChilledBeamNode = CType(n.Tag, ChilledBeamNode)
            Dim dataNode As ChilledBeamSizer = nc.ChilledBeamData
            dataNode.tpdZoneCoolingLoad = designZoneCoolingLoad
            dataNode.tpdZoneHeatingLoad = designZoneHeatingLoad
            dataNode.tpdZoneSupplyAirVolume = designZoneSupplyAirVolume
            dataNode.tpdZoneUpperLimit = designZoneUpperLimit
            dataNode.tpdZoneLowerLimit = designZoneLowerLimit
            dataNode.tpdChilledWaterFlowTemp = designChilledWaterFlowTemp
            dataNode.tpdChilledWaterReturnTemp = designChilledWaterReturnTemp
            dataNode.tpdHotWaterFlowTemp = designHotWaterFlowTemp
            dataNode.tpdHotWaterReturnTemp = designHotWaterReturnTemp
            dataNode.tpdCoolingfluidCp = designCoolingfluidCp
            dataNode.tpdHeatingfluidCp = designHeatingfluidCp
            dataNode.tpdIsActive = designIsActive
            ' Recalculates this beam's design values from the conditions just set.
            dataNode.CalcBeamDesignValues()
        Next

        ' Repaints the database tree so the recalculated values appear.
        tvaDatabase.Invalidate()
    End Sub

    ''' <summary>
    ''' A new selection changes which components are combined, so the database beams are
    ''' recalculated.
    ''' </summary>
    Private Sub tvaChilledBeams_SelectionChanged(sender As Object, e As EventArgs) Handles tvaChilledBeams.SelectionChanged
        GetLimits()
    End Sub

    ''' <summary>
    ''' A new manufacturer narrows the catalog list to that manufacturer's catalogs before the beam
    ''' list is rebuilt. Resetting the catalog combo can itself raise the catalog change event,
    ''' which also rebuilds the list.
    ''' </summary>
    Private Sub cmbFilterByManufacturer_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbFilterByManufacturer.SelectedIndexChanged
        InitCatalogCombo()
        InitDBList()
    End Sub

    Private Sub cmbFilterByCatalog_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbFilterByCatalog.SelectedIndexChanged

        InitDBList()
    End Sub

    ''' <summary>
    ''' The list is rebuilt on every change of the filter text.
    ''' </summary>
    Private Sub txtFilterByModel_TextChanged(sender As Object, e As EventArgs) Handles txtFilterByModel.TextChanged
        InitDBList()
    End Sub

    ''' <summary>
    ''' Reorders the database model by column index. It returns False and changes nothing for an
    ''' unknown direction or an index with no case, such as 2. Text columns use the default
    ''' comparison; numeric columns use DecimalComparer, whose ascending order OrderByDescending
    ''' reverses.
    ''' </summary>
    Private Function SortDatabaseColumn(_c As Integer, _o As SortOrder) As Boolean

        Dim sortedNodes As IOrderedEnumerable(Of Node) = Nothing

        Select Case _o
            Case SortOrder.Ascending
                Select Case _c
                    Case 0
                        sortedNodes = mdlChilledBeamField.Nodes.OrderBy(Function(a As ChilledBeamNode) a.Manufacturer)
                    Case 1
                        sortedNodes = mdlChilledBeamField.Nodes.OrderBy(Function(a As ChilledBeamNode) a.Catalog)
                    Case 3
                        sortedNodes = mdlChilledBeamField.Nodes.OrderBy(Function(a As ChilledBeamNode) a.Name)
                    Case 4
                        sortedNodes = mdlChilledBeamField.Nodes.OrderBy(Function(a As ChilledBeamNode) a.Description)
                    Case 5
                        sortedNodes = mdlChilledBeamField.Nodes.OrderBy(Function(a As ChilledBeamNode) a.RadiantProportion, New DecimalComparer(SortOrder.Ascending))
                    Case 6
                        sortedNodes = mdlChilledBeamField.Nodes.OrderBy(Function(a As ChilledBeamNode) a.Status)
                    Case 7
                        sortedNodes = mdlChilledBeamField.Nodes.OrderBy(Function(a As ChilledBeamNode) a.Number, New DecimalComparer(SortOrder.Ascending))
                    Case 8
                        sortedNodes = mdlChilledBeamField.Nodes.OrderBy(Function(a As ChilledBeamNode) a.Length, New DecimalComparer(SortOrder.Ascending))
                    Case 9
                        sortedNodes = mdlChilledBeamField.Nodes.OrderBy(Function(a As ChilledBeamNode) a.Qc, New DecimalComparer(SortOrder.Ascending))
                    Case 10
                        sortedNodes = mdlChilledBeamField.Nodes.OrderBy(Function(a As ChilledBeamNode) a.mc, New DecimalComparer(SortOrder.Ascending))
                    Case 11
                        sortedNodes = mdlChilledBeamField.Nodes.OrderBy(Function(a As ChilledBeamNode) a.dPc, New DecimalComparer(SortOrder.Ascending))
                    Case 12
                        sortedNodes = mdlChilledBeamField.Nodes.OrderBy(Function(a As ChilledBeamNode) a.Qh, New DecimalComparer(SortOrder.Ascending))
                    Case 13
                        sortedNodes = mdlChilledBeamField.Nodes.OrderBy(Function(a As ChilledBeamNode) a.mh, New DecimalComparer(SortOrder.Ascending))
                    Case 14
                        sortedNodes = mdlChilledBeamField.Nodes.OrderBy(Function(a As ChilledBeamNode) a.dPh, New DecimalComparer(SortOrder.Ascending))
                    Case Else
                        Return False
                End Select
            Case SortOrder.Descending
                Select Case _c
                    Case 0
                        sortedNodes = mdlChilledBeamField.Nodes.OrderByDescending(Function(a As ChilledBeamNode) a.Manufacturer)
                    Case 1
                        sortedNodes = mdlChilledBeamField.Nodes.OrderByDescending(Function(a As ChilledBeamNode) a.Catalog)
                    Case 3
                        sortedNodes = mdlChilledBeamField.Nodes.OrderByDescending(Function(a As ChilledBeamNode) a.Name)
                    Case 4
                        sortedNodes = mdlChilledBeamField.Nodes.OrderByDescending(Function(a As ChilledBeamNode) a.Description)
                    Case 5
                        sortedNodes = mdlChilledBeamField.Nodes.OrderByDescending(Function(a As ChilledBeamNode) a.RadiantProportion, New DecimalComparer(SortOrder.Ascending))
                    Case 6
                        sortedNodes = mdlChilledBeamField.Nodes.OrderByDescending(Function(a As ChilledBeamNode) a.Status)
                    Case 7
                        sortedNodes = mdlChilledBeamField.Nodes.OrderByDescending(Function(a As ChilledBeamNode) a.Number, New DecimalComparer(SortOrder.Ascending))
                    Case 8
                        sortedNodes = mdlChilledBeamField.Nodes.OrderByDescending(Function(a As ChilledBeamNode) a.Length, New DecimalComparer(SortOrder.Ascending))
                    Case 9
                        sortedNodes = mdlChilledBeamField.Nodes.OrderByDescending(Function(a As ChilledBeamNode) a.Qc, New DecimalComparer(SortOrder.Ascending))
                    Case 10
                        sortedNodes = mdlChilledBeamField.Nodes.OrderByDescending(Function(a As ChilledBeamNode) a.mc, New DecimalComparer(SortOrder.Ascending))
                    Case 11
                        sortedNodes = mdlChilledBeamField.Nodes.OrderByDescending(Function(a As ChilledBeamNode) a.dPc, New DecimalComparer(SortOrder.Ascending))
                    Case 12
                        sortedNodes = mdlChilledBeamField.Nodes.OrderByDescending(Function(a As ChilledBeamNode) a.Qh, New DecimalComparer(SortOrder.Ascending))
                    Case 13
                        sortedNodes = mdlChilledBeamField.Nodes.OrderByDescending(Function(a As ChilledBeamNode) a.mh, New DecimalComparer(SortOrder.Ascending))
                    Case 14
                        sortedNodes = mdlChilledBeamField.Nodes.OrderByDescending(Function(a As ChilledBeamNode) a.dPh, New DecimalComparer(SortOrder.Ascending))
                    Case Else
                        Return False
                End Select
            Case Else
                Return False
        End Select

        ' OrderBy reads its whole source before yielding the first item, so removing and re-adding
        ' nodes during this loop does not disturb it. Moving each node to the end in sorted order
        ' leaves the collection fully sorted.
        For Each n As ChilledBeamNode In sortedNodes
            mdlChilledBeamField.Nodes.Remove(n)
            mdlChilledBeamField.Nodes.Add(n)
        Next

        tvaDatabase.Update()

        Return True

    End Function

    ''' <summary>
    ''' Sorts in the direction stored in the column, then stores the opposite for the next click.
    ''' None or Ascending sorts ascending and stores Descending; Descending sorts descending and
    ''' stores Ascending. A failed sort leaves everything unchanged.
    ''' </summary>
    Private Sub tvaDatabase_ColumnClicked(sender As Object, e As TreeColumnEventArgs) Handles tvaDatabase.ColumnClicked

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

        ' Every other column is reset to None, so only one column holds an order; InitDBList
        ' relies on this when it reapplies the sort.
        If e.Column.SortOrder <> prevOrder Then
            For Each col As TreeColumn In tvaDatabase.Columns
                If col IsNot e.Column Then col.SortOrder = SortOrder.None
            Next
        End If
    End Sub

    Private Sub chkFilterBySize_CheckedChanged(sender As Object, e As EventArgs)
        InitDBList()
    End Sub


End Class
