' Lets the user pick indoor air units from a SQLite catalogue and assign them to the DX coils of
' the project's refrigerant groups by dragging units onto a component tree. InitCompList builds
' the component tree from tpdiModel and loads each heat pump's list of compatible indoor units.
' GetLimits then turns the current tree selection into a peak coil capacity and the set of indoor
' units compatible with every selected coil. InitDBList uses those values and the filter controls
' to rebuild the database list. Filter changes, selection changes and column clicks all end in a
' rebuild or re-sort of that list, while drag-drop and the context menu only write AppliedUnit on
' coil nodes.
Imports EDSL.Controls.Tree
Imports EDSL.Controls.Tree.NodeControls
Imports System.Data.SQLite

Public Class pnlAirSide
    Inherits pnlBase

    ''' <summary>
    ''' Supplies every caption and message text, so the panel follows the application's resource
    ''' language.
    ''' </summary>
    Private rm As Resources.ResourceManager = My.Resources.ResourceManager

    ''' <summary>
    ''' Model behind tvaDBIndoorUnits; InitDBList refills it on each rebuild and
    ''' SortIndoorUnitsColumn reorders its nodes in place.
    ''' </summary>
    Private mdlIndoorUnitField As New TreeModel

    ''' <summary>
    ''' Model behind tvaSystemComponents, holding plant room groups, then heat pumps, then DX coils.
    ''' </summary>
    Private mdlCompField As New TreeModel

    ''' <summary>
    ''' Largest cooling and heating capacity among the coils that GetLimits finds; the size filter
    ''' compares database units against these.
    ''' </summary>
    Private MaxCoolCap As Single
    Private MaxHeatCap As Single
    ''' <summary>
    ''' Indoor unit names compatible with every coil GetLimits looked at; GetLimits may replace this
    ''' list with a new instance rather than clearing it.
    ''' </summary>
    Private CommonCompatibilityList As New List(Of String)

    ''' <summary>
    ''' Caches the scaled manufacturer icon per ImageID across rebuilds, so each image is read and
    ''' scaled once; a cached Nothing means no picture.
    ''' </summary>
    Private dictManuImg As New Dictionary(Of Integer, Bitmap)

    ''' <summary>
    ''' Same cache for the indoor unit pictures, scaled to a larger box than the manufacturer icons.
    ''' </summary>
    Private dictUnitImg As New Dictionary(Of Integer, Bitmap)

    ''' <summary>
    ''' Sets localised captions, then builds the data in order: components first, then limits from
    ''' them, then filter combos, then the database list that depends on all three.
    ''' </summary>
    Public Overrides Function Initialise() As Boolean
        tcManu.Header = rm.GetString("LBL_Manufacturer")
        tcCatalog.Header = rm.GetString("LBL_Catalog")
        tcCode.Header = rm.GetString("LBL_Model")
        tcCoolCap.Header = rm.GetString("LBL_CoolingCapacity")
        tcCoolCap.TooltipText = tcCoolCap.Header
        tcCoolInput.Header = rm.GetString("LBL_CoolingPowerInput")
        tcCoolInput.TooltipText = tcCoolInput.Header
        tcHeatCap.Header = rm.GetString("LBL_HeatingCapacity")
        tcHeatCap.TooltipText = tcHeatCap.Header
        tcHeatInput.Header = rm.GetString("LBL_HeatingPowerInput")
        tcHeatInput.TooltipText = tcHeatInput.Header
        tcImage.Header = rm.GetString("LBL_Image")

        chkFilterBySize.Text = rm.GetString("LBL_FilterByCapacity")
        lblFilterByModel.Text = rm.GetString("LBL_FilterByModelName")
        lblFilterByCatalog.Text = rm.GetString("LBL_FilterByCatalog")
        lblFilterByManufacturer.Text = rm.GetString("LBL_FilterByManufacturer")
        chkFilterByCompat.Text = rm.GetString("LBL_FilterByCompatibility")

        grpIndoorUnits.Text = rm.GetString("LBL_Database")
        grpSystemComponents.Text = rm.GetString("LBL_SystemComponents")

        tcName.Header = rm.GetString("LBL_Name")
        tcName.TooltipText = rm.GetString("LBL_Name")
        tcCompCoolCap.Header = rm.GetString("LBL_CoolingCapacity")
        tcCompCoolCap.TooltipText = rm.GetString("LBL_CoolingCapacity")
        tcCompHeatCap.Header = rm.GetString("LBL_HeatingCapacity")
        tcCompHeatCap.TooltipText = rm.GetString("LBL_HeatingCapacity")
        tcAppliedUnit.Header = rm.GetString("LBL_AppliedUnit")
        tcAppliedUnit.TooltipText = rm.GetString("LBL_AppliedUnit")

        cmiDeapply.Text = rm.GetString("LBL_RemoveUnitDefinition")

        MyBase.Initialise()

        ' The database queries below can be slow, so a wait cursor is shown until they finish.
        Cursor = Cursors.WaitCursor

        InitCompList()
        GetLimits()
        InitCombos()
        InitDBList()

        Cursor = Cursors.Default
    End Function

#Region "Init lists"

    ''' <summary>
    ''' Only runs once bInitialised is already True, and clears it while the combos fill so the
    ''' SelectedIndexChanged handlers that reach InitDBList return early instead of rebuilding for
    ''' each item.
    ''' </summary>
    Private Sub InitCombos()
        If Not bInitialised Then Exit Sub

        bInitialised = False

        InitManufacturerCombo()
        InitCatalogCombo()

        bInitialised = True
    End Sub

    ''' <summary>
    ''' Fills the manufacturer combo with an "all" entry at index 0 followed by each manufacturer
    ''' that has at least one indoor unit, grouped so each name appears once.
    ''' </summary>
    Private Sub InitManufacturerCombo()
        Dim dbc As New SQLiteConnection("Uri=file:" & dbPath)
        dbc.Open()

        cmbFilterByManufacturer.Items.Clear()
        cmbFilterByManufacturer.Items.Add(rm.GetString("LBL_AllManufacturers"))

        Dim cmd0 As New SQLiteCommand("SELECT m.Name " & _
                                   "FROM IndoorUnit iu " & _
                                   "JOIN Manufacturer m ON iu.Manufacturer_ManufacturerID = m.ManufacturerID " & _
                                   "GROUP BY m.Name", dbc)
        Dim rdr0 As SQLiteDataReader = cmd0.ExecuteReader()

        Do While rdr0.Read()
            cmbFilterByManufacturer.Items.Add(rdr0.GetString(0))
        Loop

        rdr0.Close()
        dbc.Close()

        ' Selecting index 0 raises SelectedIndexChanged, which reloads the catalog combo for the
        ' "all manufacturers" case.
        cmbFilterByManufacturer.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Fills the catalog combo with the catalogs that hold indoor units, narrowed to the chosen
    ''' manufacturer, plus every parent catalog above them, sorted by name after an "all" entry.
    ''' </summary>
    Private Sub InitCatalogCombo()
        Dim dbc As New SQLiteConnection("Uri=file:" & dbPath)
        dbc.Open()

        cmbFilterByCatalog.Items.Clear()
        cmbFilterByCatalog.Items.Add(rm.GetString("LBL_AllCatalogs"))

        Dim sqlString As String = "SELECT c.Name " & _
                                   "FROM IndoorUnit iu " & _
                                   "JOIN Catalog c ON iu.Catalog_CatalogID = c.CatalogID " & _
                                   "JOIN Manufacturer m ON iu.Manufacturer_ManufacturerID = m.ManufacturerID"

        ' Index 0 is the "all manufacturers" entry and -1 is no selection; either leaves the query
        ' unfiltered.
        If Not cmbFilterByManufacturer.SelectedIndex <= 0 Then

            sqlString += " WHERE m.Name = @MN"

        End If

        sqlString += " GROUP BY c.Name"

        Dim cmd0 As New SQLiteCommand(sqlString, dbc)
        If Not cmbFilterByManufacturer.SelectedIndex <= 0 Then
            cmd0.Parameters.AddWithValue("@MN", cmbFilterByManufacturer.Text)
        End If
        Dim rdr0 As SQLiteDataReader = cmd0.ExecuteReader()

        ' Catalogs that directly contain a matching indoor unit.
        Dim lstTopCatalog As New List(Of String)
        Do While rdr0.Read()
            Dim s0 As String = rdr0.GetString(0)
            If Not lstTopCatalog.Contains(s0) Then lstTopCatalog.Add(s0)
        Loop

        ' Parent catalogs found by walking up from each direct catalog through Catalog_CatalogID.
        Dim lstBottomCatalog As New List(Of String)
        For Each s2 In lstTopCatalog
            Dim b3 As Boolean = False
            Dim ss As String = s2
            ' Climbs one parent per query until a catalog has no parent; example: a unit in "B"
            ' whose parent is "A" adds "A" here, then stops when "A" has no parent.
            Do Until b3
                Dim cmd1 As New SQLiteCommand("SELECT c0.Name " & _
                                            "FROM Catalog c0 " & _
                                            "JOIN Catalog c1 ON c1.Catalog_CatalogID = c0.CatalogID " & _
                                            "WHERE c1.Name = @CN", dbc)
                cmd1.Parameters.AddWithValue("@CN", ss)
                Dim rdr1 As SQLiteDataReader = cmd1.ExecuteReader()
                If rdr1.Read() Then
                    ss = rdr1.GetString(0)
                    ' Stopping at a name already listed keeps each name once and ends the walk if
                    ' the parent links form a loop.
                    If lstTopCatalog.Contains(ss) OrElse lstBottomCatalog.Contains(ss) Then
                        Exit Do
                    Else
                        lstBottomCatalog.Add(ss)
                    End If
                Else
                    b3 = True
                End If
            Loop
        Next

        ' Direct and parent catalogs are merged and sorted alphabetically, so the combo order does
        ' not show which is which.
        lstTopCatalog.AddRange(lstBottomCatalog)
        lstTopCatalog.Sort()

        For Each s2 In lstTopCatalog
            cmbFilterByCatalog.Items.Add(s2)
        Next

        ' Resets the catalog filter to "all"; the change event triggers a list rebuild.
        cmbFilterByCatalog.SelectedIndex = 0

        dbc.Close()
    End Sub

    ''' <summary>
    ''' Rebuilds the database list from scratch using every active filter, then re-applies the
    ''' column sort that was last used.
    ''' </summary>
    Private Sub InitDBList()
        If Not bInitialised Then Exit Sub

        tvaDBIndoorUnits.SuspendLayout()

        ' The model is detached while nodes are cleared and added, then reattached once filled.
        tvaDBIndoorUnits.Model = Nothing

        Dim dbc As New SQLiteConnection("Uri=file:" & dbPath)
        dbc.Open()

        mdlIndoorUnitField.Nodes.Clear()

        ' Collects the catalog IDs that hold indoor units, limited by the manufacturer filter like
        ' the combo.
        Dim sqlString As String = _
            "SELECT c.CatalogID, c.Name " & _
            "FROM IndoorUnit iu " & _
            "JOIN Catalog c ON iu.Catalog_CatalogID = c.CatalogID " & _
            "JOIN Manufacturer m ON iu.Manufacturer_ManufacturerID = m.ManufacturerID"

        If Not cmbFilterByManufacturer.SelectedIndex <= 0 Then

            sqlString += " WHERE m.Name = @MN"

        End If

        sqlString += " GROUP BY c.CatalogID"

        Dim cmd0 As New SQLiteCommand(sqlString, dbc)
        If Not cmbFilterByManufacturer.SelectedIndex <= 0 Then
            cmd0.Parameters.AddWithValue("@MN", cmbFilterByManufacturer.Text)
        End If
        Dim rdr0 As SQLiteDataReader = cmd0.ExecuteReader()

        ' Maps each catalog ID to its own name followed by the names of all its parent catalogs,
        ' nearest first.
        Dim dictAllCatalog As New Dictionary(Of Integer, List(Of String))

        Do While rdr0.Read()
            Dim cid As Integer = rdr0.GetValue(0)
            dictAllCatalog.Item(cid) = New List(Of String)
            dictAllCatalog.Item(cid).Add(rdr0.GetString(1))
        Loop

        ' Walks up by ID just as InitCatalogCombo does by name; a name already in the chain ends
        ' the walk so a loop cannot run forever.
        For Each ck2 In dictAllCatalog
            Dim b3 As Boolean = False
            Dim cc3 As Integer = ck2.Key
            Do Until b3
                Dim cmd1 As New SQLiteCommand("SELECT c0.CatalogID, c0.Name " & _
                                            "FROM Catalog c0 " & _
                                            "JOIN Catalog c1 ON c1.Catalog_CatalogID = c0.CatalogID " & _
                                            "WHERE c1.CatalogID = @C", dbc)
                cmd1.Parameters.AddWithValue("@C", cc3)
                Dim rdr1 As SQLiteDataReader = cmd1.ExecuteReader()
                If rdr1.Read() Then
                    cc3 = rdr1.GetValue(0)
                    Dim ss As String = rdr1.GetString(1)
                    If ck2.Value.Contains(ss) Then
                        Exit Do
                    Else
                        ck2.Value.Add(ss)
                    End If
                Else
                    b3 = True
                End If
            Loop
        Next

        ' Fetches every candidate unit with its manufacturer, catalog ID, name, four nominal
        ' ratings and both image IDs; columns 1 and 5 are constant zeros and are not read below.
        Dim sqlString1 = "SELECT m.Name, 0, c.CatalogID, iu.IndoorUnitID, iu.Name, 0, " & _
            "iu.NominalCoolingCapacity, " & _
            "iu.NominalCoolingPowerInput, " & _
            "iu.NominalHeatingCapacity, " & _
            "iu.NominalHeatingPowerInput, " & _
            "mi.ImageID, " & _
            "ui.ImageID " & _
            "FROM Manufacturer m " & _
            "JOIN IndoorUnit iu ON m.ManufacturerID = iu.Manufacturer_ManufacturerID " & _
            "JOIN Catalog c ON c.CatalogID = iu.Catalog_CatalogID " & _
            "JOIN Images mi ON m.Images_ImageID = mi.ImageID " & _
            "JOIN Images ui ON iu.Images_ImageID = ui.ImageID"

        ' Holds the WHERE conditions for the active filters; they are joined with AND, and the
        ' parameters below are added under the same tests.
        Dim sc5 As New Collection

        If chkFilterBySize.Checked Then
            ' The size filter requires both nominal capacities to reach the selected coils' peaks.
            sc5.Add("iu.NominalCoolingCapacity >= @CC AND iu.NominalHeatingCapacity >= @HC")
        End If

        If Not cmbFilterByManufacturer.SelectedIndex <= 0 Then
            sc5.Add("m.Name = @MN")
        End If
        If Not String.IsNullOrEmpty(txtFilterByModel.Text) Then
            sc5.Add("LOWER(iu.Name) LIKE @IUN")
        End If

        If sc5.Count > 0 Then
            sqlString1 += " WHERE "
            Dim b As Boolean = True
            For Each v As String In sc5
                If b Then
                    b = False
                Else
                    sqlString1 += " AND "
                End If
                sqlString1 += v
            Next
        End If

        Dim cmd2 As New SQLiteCommand(sqlString1, dbc)
        If chkFilterBySize.Checked Then
            ' A unit passes at 95% of the peak; example: a largest selected coil of 10 kW cooling
            ' lets units of 9.5 kW and up through.
            cmd2.Parameters.AddWithValue("@CC", MaxCoolCap * 0.95)
            cmd2.Parameters.AddWithValue("@HC", MaxHeatCap * 0.95)
        End If
        If Not cmbFilterByManufacturer.SelectedIndex <= 0 Then
            cmd2.Parameters.AddWithValue("@MN", cmbFilterByManufacturer.Text)
        End If
        If Not String.IsNullOrEmpty(txtFilterByModel.Text) Then
            ' Lower-casing both sides and wrapping the text in % makes this a case-insensitive
            ' substring match; example: "fx" matches "ABC-FX20".
            cmd2.Parameters.AddWithValue("@IUN", "%" & txtFilterByModel.Text.ToLower & "%")
        End If
        Dim rdr2 As SQLiteDataReader = cmd2.ExecuteReader()

        Do While rdr2.Read()
            ' Rows without a manufacturer name are skipped.
            If Not rdr2.IsDBNull(0) Then
                ' The catalog filter runs here rather than in SQL so a unit matches when the
                ' chosen catalog is its own catalog or any parent; example: chain ["B","A"]
                ' matches a selection of "A".
                If cmbFilterByCatalog.SelectedIndex <= 0 OrElse dictAllCatalog.Item(rdr2.GetValue(2)).Contains(cmbFilterByCatalog.Text) Then
                    Dim q As Object = rdr2.GetValue(4)
                    ' The compatibility filter keeps only units whose name is in
                    ' CommonCompatibilityList, so an empty list shows no units while the box is
                    ' checked.
                    If Not chkFilterByCompat.Checked OrElse CommonCompatibilityList.Contains(q) Then
                        Dim imgFirstChoiceID As Integer = rdr2.GetValue(10)
                        ' Image IDs of 1 or below are not read from the database and are cached as
                        ' Nothing.
                        If imgFirstChoiceID > 1 Then
                            If Not dictManuImg.ContainsKey(imgFirstChoiceID) Then
                                Dim cmd4 As New SQLiteCommand("SELECT Images.Image FROM Images WHERE Images.ImageID = @I", dbc)
                                cmd4.Parameters.AddWithValue("@I", imgFirstChoiceID)
                                Dim rdr4 As SQLiteDataReader = cmd4.ExecuteReader
                                If rdr4.Read() Then
                                    If rdr4.IsDBNull(0) Then
                                        dictManuImg.Add(imgFirstChoiceID, Nothing)
                                    Else
                                        Dim b As Bitmap = Nothing
                                        Dim pic As Byte() = rdr4.GetValue(0)
                                        Dim ms As New IO.MemoryStream(pic)
                                        Dim img As New Bitmap(ms)
                                        'FORCE the image regardless of dpi settings.
                                        img.SetResolution(96, 96)
                                        ' Scales the manufacturer icon to fit a 16-pixel square
                                        ' keeping its aspect; example: a 40 wide by 20 high image
                                        ' becomes 16 by 8, and 20 by 40 becomes 8 by 16.
                                        If img.Height / img.Width > 1 Then
                                            b = New Bitmap(CInt(16 * (img.Width / img.Height)), 16)
                                        Else
                                            b = New Bitmap(16, CInt(16 * (img.Height / img.Width)))
                                        End If
                                        Dim g As Graphics = Graphics.FromImage(b)
                                        g.DrawImage(img, 0, 0, b.Width + 1, b.Height + 1)
                                        g.Dispose()
                                        img.Dispose()
                                        ms.Dispose()
                                        dictManuImg.Add(imgFirstChoiceID, b)
                                    End If
                                Else
                                    dictManuImg.Add(imgFirstChoiceID, Nothing)
                                End If
                            End If
                        Else
                            ' Caching Nothing here lets the node constructor below read the
                            ' dictionary without a missing key.
                            If Not dictManuImg.ContainsKey(imgFirstChoiceID) Then dictManuImg.Add(imgFirstChoiceID, Nothing)
                        End If
                        Dim imgSecondChoiceID As Integer = rdr2.GetValue(11)
                        If imgSecondChoiceID > 1 Then
                            If Not dictUnitImg.ContainsKey(imgSecondChoiceID) Then
                                Dim cmd3 As New SQLiteCommand("SELECT Images.Image FROM Images WHERE Images.ImageID = @I", dbc)
                                cmd3.Parameters.AddWithValue("@I", imgSecondChoiceID)
                                Dim rdr3 As SQLiteDataReader = cmd3.ExecuteReader
                                If rdr3.Read() Then
                                    If rdr3.IsDBNull(0) Then
                                        dictUnitImg.Add(imgSecondChoiceID, Nothing)
                                    Else
                                        Dim b As Bitmap = Nothing
                                        Dim pic As Byte() = rdr3.GetValue(0)
                                        Dim ms As New IO.MemoryStream(pic)
                                        Dim img As New Bitmap(ms)
                                        'FORCE the image regardless of dpi settings.
                                        img.SetResolution(96, 96)
                                        ' Fits the unit picture into a 48 by 30 box; 0.625 is
                                        ' 30/48, so taller shapes are capped at 30 high and wider
                                        ' ones at 48 wide; example: 96 by 40 becomes 48 by 20, 60
                                        ' by 60 becomes 30 by 30.
                                        If img.Height / img.Width > 0.625 Then
                                            b = New Bitmap(CInt(30 * (img.Width / img.Height)), 30)
                                        Else
                                            b = New Bitmap(48, CInt(48 * (img.Height / img.Width)))
                                        End If
                                        Dim g As Graphics = Graphics.FromImage(b)
                                        g.DrawImage(img, 0, 0, b.Width + 1, b.Height + 1)
                                        g.Dispose()
                                        img.Dispose()
                                        ms.Dispose()
                                        dictUnitImg.Add(imgSecondChoiceID, b)
                                    End If
                                Else
                                    dictUnitImg.Add(imgSecondChoiceID, Nothing)
                                End If
                            End If
                        Else
                            If Not dictUnitImg.ContainsKey(imgSecondChoiceID) Then dictUnitImg.Add(imgSecondChoiceID, Nothing)
                        End If

                        ' Each node gets the manufacturer, the whole catalog chain, the unit name,
                        ' the four ratings and the two cached images.
                        Dim n As New IndoorUnitNode(rdr2.GetValue(0), dictAllCatalog.Item(rdr2.GetValue(2)), rdr2.GetValue(4), _
                                                    rdr2.GetValue(6), _
                                                    rdr2.GetValue(7), _
                                                    rdr2.GetValue(8), _
                                                    rdr2.GetValue(9), _
                                                    dictManuImg.Item(imgFirstChoiceID), _
                                                    dictUnitImg.Item(imgSecondChoiceID))
                        ' The database IndoorUnitID is kept in Tag.
                        n.Tag = rdr2.GetValue(3)
                        mdlIndoorUnitField.Nodes.Add(n)
                    End If
                End If
            End If
        Loop

        tvaDBIndoorUnits.Model = mdlIndoorUnitField

        dbc.Close()

        ' A column's SortOrder holds the direction its next click will use, so the opposite of it
        ' reproduces the last sort; only the first sorted column is applied.
        For Each c As TreeColumn In tvaDBIndoorUnits.Columns
            If c.SortOrder <> Windows.Forms.SortOrder.None Then
                If c.SortOrder = Windows.Forms.SortOrder.Ascending Then
                    SortIndoorUnitsColumn(c.Index, Windows.Forms.SortOrder.Descending)
                Else
                    SortIndoorUnitsColumn(c.Index, Windows.Forms.SortOrder.Ascending)
                End If
                Exit For
            End If
        Next

        tvaDBIndoorUnits.ResumeLayout()
    End Sub

    ''' <summary>
    ''' Builds the component tree as plant room groups, then the heat pumps of each refrigerant
    ''' group, then every coil on that group's system side under each heat pump, and clears any
    ''' applied unit that the database cannot confirm.
    ''' </summary>
    Private Sub InitCompList()
        If Not bInitialised Then Exit Sub

        tvaSystemComponents.SuspendLayout()

        ' Coils grouped by the indoor unit name applied to them.
        Dim dictOU As New Dictionary(Of String, List(Of Comp))
        ' Coils grouped by the pair of applied indoor unit name and the applied outdoor unit name
        ' of the heat pump they sit under.
        Dim dictOUIU As New Dictionary(Of KeyValuePair(Of String, String), List(Of Comp))

        mdlCompField.Nodes.Clear()

        For Each rg In tpdiModel.ComponentGroups
            Dim cgn As New CompGroupNode(rg)
            cgn.Tag = rg
            cgn.Image = imgTreeIcons.Images.Item("plantroom")
            mdlCompField.Nodes.Add(cgn)

            For Each bc In rg.PlantSide
                ' Only refrigerant groups are shown; other plant side components are skipped.
                If bc.Type <> ComponentType.refrigerantGroup Then Continue For
                Dim oc As CompGroup = bc
                For Each ic As Comp In oc.PlantSide
                    Dim hpn As New HeatPumpCompNode(ic)
                    hpn.Tag = ic
                    Select Case ic.Type
                        Case ComponentType.airSourceHeatPump
                            hpn.Image = imgTreeIcons.Images.Item("airsourceheatpump")
                        Case ComponentType.waterSourceHeatPump
                            hpn.Image = imgTreeIcons.Images.Item("watersourceheatpump")
                    End Select
                    cgn.Nodes.Add(hpn)
                    ' A heat pump with no applied outdoor unit keeps an empty compatibility list,
                    ' which later blocks drops on its coils.
                    If Not String.IsNullOrEmpty(ic.AppliedUnit) Then
                        PopulateOutdoorCompatibilityList(hpn)
                    End If
                    For Each c As Comp In oc.SystemSide
                        Dim rhn As New DXCoilCompNode(c)
                        rhn.Tag = c

                        Select Case c.Type
                            Case ComponentType.DXCoil
                                rhn.Image = imgTreeIcons.Images("dxcoil")
                            Case ComponentType.DXCoilUnit
                                rhn.Image = imgTreeIcons.Images.Item("dxcoilunit")
                        End Select

                        hpn.Nodes.Add(rhn)
                        If Not String.IsNullOrEmpty(c.AppliedUnit) Then
                            If Not dictOU.ContainsKey(c.AppliedUnit) Then dictOU.Item(c.AppliedUnit) = New List(Of Comp)
                            dictOU.Item(c.AppliedUnit).Add(c)
                            ' The pair key is indoor name first, outdoor name second; the outdoor
                            ' name may be empty.
                            Dim n As New KeyValuePair(Of String, String)(c.AppliedUnit, ic.AppliedUnit)
                            If Not dictOUIU.ContainsKey(n) Then dictOUIU.Item(n) = New List(Of Comp)
                            dictOUIU.Item(n).Add(c)
                        End If
                    Next
                Next
            Next
        Next

        ' verify matches exist in DB
        Dim dbPath As String = "Uri=file:" & tpdiGlobals.dbPath

        Dim dbc As New SQLiteConnection(dbPath)

        dbc.Open()

        ' Any applied indoor unit name not found in IndoorUnit is reported once and removed from
        ' every coil that carried it.
        For Each ai In dictOU
            Dim cmd1 As New SQLiteCommand("SELECT iu.Name FROM IndoorUnit iu WHERE iu.Name = @IUName", dbc)
            cmd1.Parameters.AddWithValue("@IUName", ai.Key)
            Dim rdr1 = cmd1.ExecuteReader
            If Not rdr1.Read Then
                MsgBox(String.Format(rm.GetString("FMT_NoRecordsFoundUnitSettingDisregarded"), ai.Key))
                For Each n In ai.Value
                    n.AppliedUnit = ""
                Next
            End If
        Next

        ' Each indoor and outdoor combination must exist in OU_IU_Pair; if not, it is reported and
        ' cleared from its coils.
        For Each di In dictOUIU
            Dim cmd2 As New SQLiteCommand("SELECT iu.Name, ou.Name FROM IndoorUnit iu " & _
                                          "JOIN OU_IU_Pair p ON iu.IndoorUnitID = p.IndoorUnit_IndoorUnitID " & _
                                          "JOIN OutdoorUnit ou ON ou.OutdoorUnitID = p.OutdoorUnit_OutdoorUnitID " & _
                                          "WHERE iu.Name = @IUName AND ou.Name = @OUName", dbc)
            cmd2.Parameters.AddWithValue("@IUName", di.Key.Key)
            cmd2.Parameters.AddWithValue("@OUName", di.Key.Value)
            Dim rdr2 = cmd2.ExecuteReader
            If Not rdr2.Read Then
                ' An empty outdoor name uses its own message, since there is no outdoor unit to
                ' name.
                If String.IsNullOrEmpty(di.Key.Value) Then
                    MsgBox(String.Format(rm.GetString("FMT_NoRecordsFoundNoOutdoorSettingDisregarded"), di.Key.Key))
                Else
                    MsgBox(String.Format(rm.GetString("FMT_NoRecordsFoundPairSettingDisregarded"), di.Key.Key, di.Key.Value))
                End If
                For Each n In di.Value
                    n.AppliedUnit = ""
                Next
            End If
        Next

        dbc.Close()

        tvaSystemComponents.Model = mdlCompField
        tvaSystemComponents.ExpandAll()

        tvaSystemComponents.ResumeLayout()
    End Sub

    ''' <summary>
    ''' Adds to the heat pump node's compatibility list the names of every indoor unit paired in
    ''' OU_IU_Pair with its applied outdoor unit; the result is always True.
    ''' </summary>
    Private Function PopulateOutdoorCompatibilityList(c As HeatPumpCompNode)
        Dim dbc As New SQLiteConnection("Uri=file:" & dbPath)

        dbc.Open()

        Dim cmd As New SQLiteCommand( _
           "SELECT p.OU_IU_PairID, iu.Name " & _
           "FROM OutdoorUnit ou " & _
           "JOIN OU_IU_Pair p ON ou.OutdoorUnitID = p.OutdoorUnit_OutdoorUnitID " & _
           "JOIN IndoorUnit iu ON iu.IndoorUnitID = p.IndoorUnit_IndoorUnitID " & _
           "WHERE ou.Name = @OUName", dbc)

        cmd.Parameters.AddWithValue("@OUName", c.AppliedUnit)

        Dim rdr As SQLiteDataReader = cmd.ExecuteReader

        Do While rdr.Read()
            ' Column 1 is the indoor unit name, which is what the compatibility checks compare
            ' against.
            c.CompatibilityList.Add(rdr.GetValue(1))
        Loop

        rdr.Close()
        dbc.Close()

        Return True
    End Function

#End Region

#Region "Drag Drop"

    ''' <summary>
    ''' Starts a drag carrying the whole selection of database nodes; the targets only read the
    ''' first of them.
    ''' </summary>
    Private Sub tvaDBIndoorUnits_ItemDrag(sender As Object, e As Windows.Forms.ItemDragEventArgs) Handles tvaDBIndoorUnits.ItemDrag
        tvaDBIndoorUnits.DoDragDrop(tvaDBIndoorUnits.SelectedNodes, DragDropEffects.All)
    End Sub

    Private Sub tvaSystemComponents_DragOver(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles tvaSystemComponents.DragOver
        ' The indoor unit is the Tag of the first dragged node.
        Dim indoorUnit As IndoorUnitNode = CType(CType(e.Data.GetData(GetType(System.Collections.ObjectModel.ReadOnlyCollection(Of TreeNodeAdv))), System.Collections.ObjectModel.ReadOnlyCollection(Of Global.EDSL.Controls.Tree.TreeNodeAdv))(0).Tag, IndoorUnitNode)

        Dim iList, fList As List(Of TreeNodeAdv)

        ' Dropping is refused when the pointer is not over a node.
        If tvaSystemComponents.DropPosition.Node Is Nothing Then
            e.Effect = DragDropEffects.None
            Exit Sub
        End If

        ' Dropping onto a selected node targets the whole selection; dropping onto an unselected
        ' node targets only that node, and descendants are added either way.
        If tvaSystemComponents.DropPosition.Node.IsSelected Then
            iList = tvaSystemComponents.SelectedNodes.ToList
        Else
            iList = New List(Of TreeNodeAdv)
            iList.Add(tvaSystemComponents.DropPosition.Node)
        End If

        fList = MakeFlatList(iList)

        Dim bCanDrop As Boolean = True

        ' Only coils are checked; groups and heat pumps in the target set never block the drop.
        For Each nn As TreeNodeAdv In fList
            Dim pn As CompBaseNode = nn.Tag

            If pn.Type = ComponentType.DXCoilUnit Or pn.Type = ComponentType.DXCoil Then
                Dim cn As HeatPumpCompNode = pn.Parent
                ' A coil whose heat pump has no outdoor unit, or whose heat pump's compatibility
                ' list lacks the dragged unit, blocks the whole drop.
                If cn.AppliedUnit = "" Then
                    bCanDrop = False
                    Exit For
                Else
                    If Not cn.CompatibilityList.Contains(indoorUnit.IndoorUnitName) Then
                        bCanDrop = False
                        Exit For
                    End If
                End If
            End If
        Next

        ' Move is the only effect offered, and DragDrop is raised only when this is not None.
        If bCanDrop Then
            e.Effect = DragDropEffects.Move
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub tvaSystemComponents_DragDrop(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles tvaSystemComponents.DragDrop
        ' Uses the same target set as DragOver, so every coil in it was already checked as
        ' compatible.
        Dim indoorUnit As IndoorUnitNode = CType(CType(e.Data.GetData(GetType(System.Collections.ObjectModel.ReadOnlyCollection(Of TreeNodeAdv))), System.Collections.ObjectModel.ReadOnlyCollection(Of Global.EDSL.Controls.Tree.TreeNodeAdv))(0).Tag, IndoorUnitNode)

        ' must work out selected nodes + nodes beneath selected nodes
        Dim iList As List(Of TreeNodeAdv)
        If tvaSystemComponents.DropPosition.Node.IsSelected Then
            iList = tvaSystemComponents.SelectedNodes.ToList
        Else
            iList = New List(Of TreeNodeAdv)
            iList.Add(tvaSystemComponents.DropPosition.Node)
        End If

        Dim fList As List(Of TreeNodeAdv) = MakeFlatList(iList)

        ' Every coil in the target set is given the unit's name; other node types are left
        ' untouched.
        For Each nn As TreeNodeAdv In fList
            Dim pn As CompBaseNode = nn.Tag
            If pn.Type = ComponentType.DXCoilUnit Or pn.Type = ComponentType.DXCoil Then
                DirectCast(pn, DXCoilCompNode).AppliedUnit = indoorUnit.IndoorUnitName
            End If
        Next

        tvaSystemComponents.Refresh()
    End Sub

    ''' <summary>
    ''' A right click on any component node opens the menu whose item removes unit definitions.
    ''' </summary>
    Private Sub tvaPlantComponents_NodeMouseClick(sender As Object, e As Global.EDSL.Controls.Tree.TreeNodeAdvMouseEventArgs) Handles tvaSystemComponents.NodeMouseClick
        If e.Button = Windows.Forms.MouseButtons.Right Then
            cmsOutdoorUnits.Show(Cursor.Position.X, Cursor.Position.Y)
        End If
    End Sub

    ''' <summary>
    ''' Clears the applied indoor unit from every coil in the selection and beneath it.
    ''' </summary>
    Private Sub cmiDeapply_Click(sender As Object, e As EventArgs) Handles cmiDeapply.Click
        Dim items As List(Of TreeNodeAdv) = tvaSystemComponents.SelectedNodes.ToList
        Dim flatItems As List(Of TreeNodeAdv) = MakeFlatList(items)

        For Each nn As TreeNodeAdv In flatItems
            Dim pn As CompBaseNode = nn.Tag
            If pn.Type = ComponentType.DXCoilUnit Or pn.Type = ComponentType.DXCoil Then
                DirectCast(pn, DXCoilCompNode).AppliedUnit = ""
            End If
        Next

        tvaSystemComponents.Refresh()
    End Sub

#End Region

#Region "Selection Information"

    ''' <summary>
    ''' Computes the peak coil capacities and the compatibility intersection for the selected
    ''' component nodes and their descendants, or for the whole tree when nothing is selected.
    ''' </summary>
    Private Sub GetLimits()
        Dim vn As List(Of TreeNodeAdv)
        If tvaSystemComponents.SelectedNodes.Count = 0 Then
            vn = tvaSystemComponents.AllNodes.ToList
        Else
            vn = tvaSystemComponents.SelectedNodes.ToList
        End If

        Dim bIsFirst As Boolean = True

        ' Starts from zero, so with no coils in the set both peaks stay 0 and the size filter
        ' admits any unit with non-negative capacities.
        MaxCoolCap = 0
        MaxHeatCap = 0
        CommonCompatibilityList.Clear()

        Dim fList As List(Of TreeNodeAdv) = MakeFlatList(vn)

        For Each nn As TreeNodeAdv In fList
            Dim pn As CompBaseNode = nn.Tag
            If pn.Type = ComponentType.DXCoilUnit Or pn.Type = ComponentType.DXCoil Then
                Dim dc As DXCoilCompNode = pn
                Dim cc As Single = dc.CoolingCapacity
                Dim hc As Single = dc.HeatingCapacity
                If cc > MaxCoolCap Then MaxCoolCap = cc
                If hc > MaxHeatCap Then MaxHeatCap = hc

                Dim coilParent As HeatPumpCompNode = pn.Parent
                ' The first coil seeds the list from its heat pump; each later coil narrows it.
                If bIsFirst Then
                    CommonCompatibilityList.AddRange(coilParent.CompatibilityList)
                    bIsFirst = False
                Else
                    ' Intersect keeps only names present in both lists; example: {A,B,C} and
                    ' {B,C,D} give {B,C}.
                    CommonCompatibilityList = CommonCompatibilityList.Intersect(coilParent.CompatibilityList).ToList
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Expands the given nodes into a list of them and all their descendants in depth-first order,
    ''' each node at most once.
    ''' </summary>
    Public Function MakeFlatList(ByVal items As List(Of TreeNodeAdv)) As List(Of TreeNodeAdv)
        Dim flatItems As List(Of TreeNodeAdv) = New List(Of TreeNodeAdv)
        For Each ta As TreeNodeAdv In items
            GetFlatItems(ta, flatItems)
        Next
        Return flatItems
    End Function

    Private Sub GetFlatItems(ByVal root As TreeNodeAdv, ByVal items As List(Of TreeNodeAdv))
        ' Skipping nodes already present means a selected child of a selected parent is not added
        ' twice.
        If Not items.Contains(root) Then
            items.Add(root)
            For Each node As TreeNodeAdv In root.Children
                GetFlatItems(node, items)
            Next
        End If
    End Sub

#End Region

#Region "Filters"

    ''' <summary>
    ''' A new component selection changes the limits, so both are recalculated before the list is
    ''' rebuilt.
    ''' </summary>
    Private Sub tvaSystemComponents_SelectionChanged(sender As Object, e As EventArgs) Handles tvaSystemComponents.SelectionChanged
        GetLimits()
        InitDBList()
    End Sub

    ''' <summary>
    ''' Handles the size checkbox; either checkbox change just rebuilds the database list.
    ''' </summary>
    Private Sub chkFilterByCompat_CheckedChanged(sender As Object, e As EventArgs) Handles chkFilterBySize.CheckedChanged
        InitDBList()
    End Sub

    ''' <summary>
    ''' Handles the compatibility checkbox, also by rebuilding the list.
    ''' </summary>
    Private Sub chkFilterBySize_CheckedChanged(sender As Object, e As EventArgs) Handles chkFilterByCompat.CheckedChanged
        InitDBList()
    End Sub

    ''' <summary>
    ''' The catalog combo is reloaded first so it lists only this manufacturer's catalogs.
    ''' </summary>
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

#End Region

#Region "DB Sort"

    ''' <summary>
    ''' Reorders the database list by column _c (0 to 6 for manufacturer, catalog, model and the
    ''' four ratings) in direction _o, returning False for any other column or direction.
    ''' </summary>
    Private Function SortIndoorUnitsColumn(ByVal _c As Integer, ByVal _o As Windows.Forms.SortOrder) As Boolean
        Dim nn As IOrderedEnumerable(Of Node) = Nothing
        Select Case _o
            Case Windows.Forms.SortOrder.Ascending
                Select Case _c
                    Case 0
                        nn = mdlIndoorUnitField.Nodes.OrderBy(Function(a) CType(a, IndoorUnitNode).Manufacturer)
                    Case 1
                        nn = mdlIndoorUnitField.Nodes.OrderBy(Function(a) CType(a, IndoorUnitNode).Catalog)
                    Case 2
                        nn = mdlIndoorUnitField.Nodes.OrderBy(Function(a) CType(a, IndoorUnitNode).IndoorUnitName)
                    Case 3
                        ' Numeric ratings are turned into strings and compared by DecimalComparer.
                        nn = mdlIndoorUnitField.Nodes.OrderBy(Function(a) CStr(CType(a, IndoorUnitNode).CoolingCapacity), New DecimalComparer(Windows.Forms.SortOrder.Ascending))
                    Case 4
                        nn = mdlIndoorUnitField.Nodes.OrderBy(Function(a) CStr(CType(a, IndoorUnitNode).CoolingInput), New DecimalComparer(Windows.Forms.SortOrder.Ascending))
                    Case 5
                        nn = mdlIndoorUnitField.Nodes.OrderBy(Function(a) CStr(CType(a, IndoorUnitNode).HeatingCapacity), New DecimalComparer(Windows.Forms.SortOrder.Ascending))
                    Case 6
                        nn = mdlIndoorUnitField.Nodes.OrderBy(Function(a) CStr(CType(a, IndoorUnitNode).HeatingInput), New DecimalComparer(Windows.Forms.SortOrder.Ascending))
                    Case Else : Return False
                End Select
            Case Windows.Forms.SortOrder.Descending
                Select Case _c
                    Case 0
                        nn = mdlIndoorUnitField.Nodes.OrderByDescending(Function(a) CType(a, IndoorUnitNode).Manufacturer)
                    Case 1
                        nn = mdlIndoorUnitField.Nodes.OrderByDescending(Function(a) CType(a, IndoorUnitNode).Catalog)
                    Case 2
                        nn = mdlIndoorUnitField.Nodes.OrderByDescending(Function(a) CType(a, IndoorUnitNode).IndoorUnitName)
                    Case 3
                        ' OrderByDescending with the ascending comparer gives the reverse order.
                        nn = mdlIndoorUnitField.Nodes.OrderByDescending(Function(a) CStr(CType(a, IndoorUnitNode).CoolingCapacity), New DecimalComparer(Windows.Forms.SortOrder.Ascending))
                    Case 4
                        nn = mdlIndoorUnitField.Nodes.OrderByDescending(Function(a) CStr(CType(a, IndoorUnitNode).CoolingInput), New DecimalComparer(Windows.Forms.SortOrder.Ascending))
                    Case 5
                        nn = mdlIndoorUnitField.Nodes.OrderByDescending(Function(a) CStr(CType(a, IndoorUnitNode).HeatingCapacity), New DecimalComparer(Windows.Forms.SortOrder.Ascending))
                    Case 6
                        nn = mdlIndoorUnitField.Nodes.OrderByDescending(Function(a) CStr(CType(a, IndoorUnitNode).HeatingInput), New DecimalComparer(Windows.Forms.SortOrder.Ascending))
                    Case Else : Return False
                End Select
            ' SortOrder.None falls through to here and sorts nothing.
            Case Else : Return False
        End Select

        ' OrderBy reads the whole source into a buffer on the first step, so removing and
        ' re-adding each node while looping is safe and leaves the nodes in sorted order.
        For Each vf As IndoorUnitNode In nn
            mdlIndoorUnitField.Nodes.Remove(vf)
            mdlIndoorUnitField.Nodes.Add(vf)
        Next

        tvaDBIndoorUnits.Update()
        Return True
    End Function

    ''' <summary>
    ''' Column SortOrder stores the direction of the next click: first click on a column sorts
    ''' ascending and marks it Descending, the next sorts descending and marks it Ascending.
    ''' </summary>
    Private Sub tvaDBIndoorUnits_ColumnClicked(sender As Object, e As TreeColumnEventArgs) Handles tvaDBIndoorUnits.ColumnClicked
        Dim prevOrder As Windows.Forms.SortOrder = e.Column.SortOrder
        Select Case e.Column.SortOrder
            ' None is treated like Ascending, so an unsorted column always starts ascending.
            Case Windows.Forms.SortOrder.None, Windows.Forms.SortOrder.Ascending
                If SortIndoorUnitsColumn(e.Column.Index, Windows.Forms.SortOrder.Ascending) Then
                    e.Column.SortOrder = Windows.Forms.SortOrder.Descending
                End If
            Case Windows.Forms.SortOrder.Descending
                If SortIndoorUnitsColumn(e.Column.Index, Windows.Forms.SortOrder.Descending) Then
                    e.Column.SortOrder = Windows.Forms.SortOrder.Ascending
                End If
        End Select

        ' When the column's marker changed, every other column is reset to None so only one column
        ' drives the re-sort in InitDBList.
        If e.Column.SortOrder <> prevOrder Then
            For Each col As TreeColumn In tvaDBIndoorUnits.Columns
                If col IsNot e.Column Then col.SortOrder = Windows.Forms.SortOrder.None
            Next
        End If
    End Sub

#End Region

End Class
