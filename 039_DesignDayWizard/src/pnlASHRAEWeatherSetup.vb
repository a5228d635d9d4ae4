' Drives a wizard page where the user picks a weather station near the building's location from a
' design-condition database, shown both in a combo box and as clickable markers on a SharpMap map,
' and then picks heating and cooling design conditions for that station. Initialise reads the
' building's latitude and longitude, builds the map from shapefiles unpacked into a temporary
' directory, and opens the database path kept in the current user's registry.
' ObtainWeatherLocations fills the station list. Choosing a station, by combo box or map click,
' rebuilds the heating and cooling trees, and selecting tree rows fills two dictionaries of
' generated weather days. ValidatePage publishes those dictionaries and the station number for
' saving, and saved selections from a loaded file are reapplied at the end of each initialisation.
Imports DesignDayWizard.Data.ASHRAE
Imports EDSL.Controls.Tree
Imports EDSL.Controls.Tree.NodeControls
Imports GeoAPI.Geometries
Imports Microsoft.Win32
Imports System.IO.Compression

Public Class pnlASHRAEWeatherSetup
    Inherits pnlBase

#Region "Attributes"

    ''' <summary>
    ''' Open wrapper over the chosen database file. It is replaced when the user picks another file
    ''' and is passed to each station to generate its design conditions.
    ''' </summary>
    Private db As ASHRAEWeatherDatabaseWrapper = Nothing
    ''' <summary>
    ''' Stations returned by the last radius search around the building, keyed by integer; rebuilt
    ''' on each ObtainWeatherLocations call.
    ''' </summary>
    Private locations As Dictionary(Of Integer, ASHRAEWeatherLocation) = Nothing

    ''' <summary>
    ''' Backing models for the two trees. Each is Nothing while its kind of design day is not being
    ''' created, and every handler checks for that before touching it.
    ''' </summary>
    Private heatingTreeModel As TreeModel
    Private coolingTreeModel As TreeModel

    ''' <summary>
    ''' Unit converters used only to put unit strings into the column headers; the same formatted
    ''' strings are built again when a column header is clicked, so they must stay identical.
    ''' </summary>
    Private TuTemp As TasConv.TasUnit = New TasConv.TasUnit
    Private TuRad As TasConv.TasUnit = New TasConv.TasUnit
    Private TuWind As TasConv.TasUnit = New TasConv.TasUnit
    Private TuTempDiff As TasConv.TasUnit = New TasConv.TasUnit

    ''' <summary>
    ''' Snapshots of a tree's row order, taken on the first header click after rows are loaded so
    ''' that a third click can restore it. They are cleared whenever a new station is chosen because
    ''' the rows they hold are discarded.
    ''' </summary>
    Private coolingColDefaultOrder As List(Of ASHRAECoolingDCNode) = Nothing
    Private heatingColDefaultOrder As List(Of ASHRAEHeatingDCNode) = Nothing

    ''' <summary>
    ''' Design conditions currently selected in each tree, mapped to their generated weather day.
    ''' ValidatePage hands on these same dictionary objects, not copies, so later selection changes
    ''' also change what was handed on.
    ''' </summary>
    Private currentCoolingDesignWeatherDict As Dictionary(Of ASHRAEEnums.DesignConditionType, WeatherDayForGraphs) = New Dictionary(Of ASHRAEEnums.DesignConditionType, WeatherDayForGraphs)
    Private currentHeatingDesignWeatherDict As Dictionary(Of ASHRAEEnums.DesignConditionType, WeatherDayForGraphs) = New Dictionary(Of ASHRAEEnums.DesignConditionType, WeatherDayForGraphs)

    ''' <summary>
    ''' Tool to return to when a Ctrl or Shift shortcut key is released.
    ''' </summary>
    Dim toolBeforeShortcut As SharpMap.Forms.MapBox.Tools = SharpMap.Forms.MapBox.Tools.QueryPoint
    ''' <summary>
    ''' Set while a shortcut key is held so that auto-repeated KeyDown events do not overwrite the
    ''' remembered tool with the shortcut tool itself.
    ''' </summary>
    Dim keyStillDown As Boolean = False

    ' center of tbd lat and long
    Private TBDLat As Double = 0
    Private TBDLon As Double = 0
    ''' <summary>
    ''' Set only at the end of a successful Initialise, so a first call that fails on missing
    ''' coordinates runs the full setup again next time.
    ''' </summary>
    Private pageAlreadyInit As Boolean = False
    ''' <summary>
    ''' Unique directory the map shapefiles are unpacked into; removed by DeleteTempDirectory.
    ''' </summary>
    Private tempFileDirectory As String = Nothing

#End Region

#Region "Class Init"

    ' from base class
    Public Overrides Function Initialise(ByRef panelArgs As frmMainPanelArgs) As Boolean

        ' Tab pages and tree models are set up on every call because the heating and cooling
        ' choices may change between visits; a fresh model also drops rows left from an earlier
        ' visit.
        If DesignDayGlobals.createHDD = False Then
            ' remove hdd tab page
            TabControl1.TabPages.Remove(tpgHeatingConditions)
            heatingTreeModel = Nothing
            tvwHeatingConditions.Model = Nothing

        Else ' if should create hdd
            ' Guards against adding the page twice when the page is shown again with heating still
            ' enabled.
            If Not TabControl1.TabPages.Contains(tpgHeatingConditions) Then
                TabControl1.TabPages.Add(tpgHeatingConditions)
            End If

            heatingTreeModel = New TreeModel()
            tvwHeatingConditions.Model = heatingTreeModel

        End If

        If DesignDayGlobals.createCDD = False Then
            ' remove cdd tab page
            TabControl1.TabPages.Remove(tpgCoolingConditions)
            coolingTreeModel = Nothing
            tvwCoolingConditions.Model = Nothing

        Else ' if should create cdd
            If Not TabControl1.TabPages.Contains(tpgCoolingConditions) Then
                TabControl1.TabPages.Add(tpgCoolingConditions)
            End If

            coolingTreeModel = New TreeModel()
            tvwCoolingConditions.Model = coolingTreeModel

        End If

        ' The first visit does the one-time setup; later visits only refill the new, empty tree
        ' models from the station already chosen.
        If Not pageAlreadyInit Then

            Try
                ' Get Latitude and longitude
                Dim WY As TBD.WeatherYear = theTBD.Building.GetWeatherYear()
                ' If the weather year or its coordinates cannot be read, the page refuses to
                ' initialise and returns False without setting pageAlreadyInit.
                TBDLat = WY.latitude
                TBDLon = WY.longitude

                ' The boxes show two decimals while TBDLat and TBDLon keep full precision for the
                ' station search and map centre.
                ntxtLat.Text = Math.Round(TBDLat, 2)
                ntxtLong.Text = Math.Round(TBDLon, 2)

            Catch e As Exception
                MessageBox.Show(RM.GetString("pnlASHRAEWeatherSetup_ErrorNoLatOrLongInTBD"),
                                RM.GetString("Error1"), MessageBoxButtons.OK, MessageBoxIcon.Error)

                Return False
            End Try


            ' A map failure is reported but not fatal; the station combo box can still be used
            ' without the map.
            Try

                SetupSharpMapControl()

            Catch ex As Exception
                MessageBox.Show(FmtStr("pnlASHRAEWeatherSetup_SharpmapCouldnotLoadMap", ex.Message),
                                RM.GetString("Error1"),
                                MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

            ' units unction
            TuTemp.Init(0.0, UnitTypes.Temparature)
            TuRad.Init(0.0, UnitTypes.Radiation)
            TuWind.Init(0.0, 32)
            TuTempDiff.Init(0.0, UnitTypes.Temperature_Difference)

            tpgWeatherStation.Text = RM.GetString("pnlASHRAEWeatherSetup_tpgWeatherSelection")
            tpgHeatingConditions.Text = RM.GetString("pnlASHRAEWeatherSetup_tpgHeatingConditions")
            tpgCoolingConditions.Text = RM.GetString("pnlASHRAEWeatherSetup_tpgCoolingConditions")

            'tab 1
            grpSelectLocation.Text = RM.GetString("pnlASHRAEWeatherSetup_tpgWeatherSelection")
            lblDatabaseFilepath.Text = RM.GetString("pnlASHRAEWeatherSetup_lblDatabaseFilepath")
            lblLatitude.Text = RM.GetString("pnlASHRAEWeatherSetup_lblLatitude")
            lblLongitude.Text = RM.GetString("pnlASHRAEWeatherSetup_lblLongitude")
            lblWeatherStation.Text = RM.GetString("pnlASHRAEWeatherSetup_lblWeatherStation")


            'tab 2
            grpHeatingData.Text = RM.GetString("pnlASHRAEWeatherSetup_grpHeatingData")

            ' Header text here must match the Case strings in tvwHeatingConditions_ColumnClicked,
            ' which identifies the clicked column by its header rather than by its index.
            tvwHeatingConditions.Columns(0).Header = RM.GetString("pnlASHRAEWeatherSetup_clnDesingCondition")
            tvwHeatingConditions.Columns(1).Header = String.Format(RM.GetString("pnlASHRAEWeatherSetup_clnDrybulb"), TuTemp.GetUnitString)
            tvwHeatingConditions.Columns(2).Header = String.Format(RM.GetString("pnlASHRAEWeatherSetup_clnWindSpeed"), TuWind.GetUnitString)
            tvwHeatingConditions.Columns(3).Header = RM.GetString("pnlASHRAEWeatherSetup_clnWindDirection")

            ' Cooling
            grpCoolingData.Text = RM.GetString("pnlASHRAEWeatherSetup_grpCoolingData")

            ' Same rule for the nine cooling columns and tvwCoolingConditions_ColumnClicked.
            tvwCoolingConditions.Columns(0).Header = RM.GetString("pnlASHRAEWeatherSetup_clnDesingCondition")
            tvwCoolingConditions.Columns(1).Header = String.Format(RM.GetString("pnlASHRAEWeatherSetup_clnDrybulb"), TuTemp.GetUnitString)
            tvwCoolingConditions.Columns(2).Header = String.Format(RM.GetString("pnlASHRAEWeatherSetup_clnWetbulb"), TuTemp.GetUnitString)
            tvwCoolingConditions.Columns(3).Header = String.Format(RM.GetString("pnlASHRAEWeatherSetup_clnDrybulbRange"), TuTempDiff.GetUnitString)
            tvwCoolingConditions.Columns(4).Header = String.Format(RM.GetString("pnlASHRAEWeatherSetup_clnWetbulbRange"), TuTempDiff.GetUnitString)
            tvwCoolingConditions.Columns(5).Header = RM.GetString("pnlASHRAEWeatherSetup_clnTauB")
            tvwCoolingConditions.Columns(6).Header = RM.GetString("pnlASHRAEWeatherSetup_clnTauD")
            tvwCoolingConditions.Columns(7).Header = String.Format(RM.GetString("pnlASHRAEWeatherSetup_clnWindSpeed"), TuWind.GetUnitString)
            tvwCoolingConditions.Columns(8).Header = RM.GetString("pnlASHRAEWeatherSetup_clnWindDirection")

            Try
                Dim registryKey As RegistryKey
                ' CreateSubKey opens the key, creating it if absent, so the lookup also works on
                ' first run; a missing value falls back to the placeholder default, which the
                ' wrapper constructor must then accept or reject.
                registryKey = Registry.CurrentUser.CreateSubKey("Software\EDSL\TBD\Paths")
                Dim databaseFilepath As String = registryKey.GetValue("ASHRAEFundermentalsDatabase", " ")
                registryKey.Close()
                ' Any failure from here on, in opening the database or in finding stations, leaves
                ' the page with the station controls disabled and an empty path box.
                db = New ASHRAEWeatherDatabaseWrapper(databaseFilepath)

                txtDatabaseFilepath.Text = databaseFilepath

                ObtainWeatherLocations()

            Catch ex As Exception
                DisableUIAfterDatabaseSetFails()
            End Try

        Else
            ' Re-raising the selection handler refills the freshly created tree models for the
            ' station already chosen; with no stations listed there is nothing to refill.
            If cbxWeatherStations.Items.Count > 0 Then
                cbxWeatherStations_SelectedIndexChanged(cbxWeatherStations, New EventArgs())
            End If
        End If

        pageAlreadyInit = True

        ' Saved selections are applied last, after stations and trees exist. Files below version
        ' 1.3 store one heating and one cooling condition; later files store lists.
        If savedDataFromXML?.ASHRAEData IsNot Nothing Then
            If savedDataFromXML.VersionNumber < 1.3 Then
                ImportAndSetupSavedDataVer1p2AndBefore()
            Else
                ImportAndSetupSavedData()
            End If
        End If

        Return True
    End Function
#End Region

#Region "Class Validate"
    ' from base class
    Public Overrides Function ValidatePage() As Boolean

        ' Heating is checked only when heating design days are being created; an empty selection
        ' blocks leaving the page.
        If createHDD Then
            If currentHeatingDesignWeatherDict.Count = 0 Then
                MessageBox.Show(RM.GetString("pnlASHRAEWeatherSetup_ErrorNoHeatingDesignCondition"),
                                RM.GetString("Error1"),
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Error)
                Return False
            End If

            ' Publishes the dictionary object itself, not a copy.
            SelectedHeatingDesignWeatherDict = currentHeatingDesignWeatherDict

        End If

        If createCDD Then
            If currentCoolingDesignWeatherDict.Count = 0 Then
                MessageBox.Show(RM.GetString("pnlASHRAEWeatherSetup_ErrorNoCoolingDesignCondition"),
                                RM.GetString("Error1"),
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Error)
                Return False
            End If

            SelectedCoolingDesignWeatherDict = currentCoolingDesignWeatherDict

        End If

        ' The XML item is replaced before the station is checked, so a failure below leaves a
        ' fresh item without a station number.
        ashraeXMLData = New ASHRAEXMLItem()
        Dim weatherStation As ASHRAEWeatherLocation = Nothing
        Try
            weatherStation = TryCast(cbxWeatherStations.SelectedItem, ASHRAEWeatherLocation)
            ' Turns an empty or non-location selection into the same error path as any other
            ' failure to read the station.
            If weatherStation Is Nothing Then Throw New Exception("Weather is still null")

            ashraeXMLData.WeatherStationNumber = weatherStation.WMONumber
            ashraeWeatherDataName = weatherStation.StationName

        Catch ex As Exception
            MessageBox.Show(RM.GetString("pnlASHRAEWeatherSetup_CannotObtainWeatherStation"),
                            RM.GetString("Error1"), MessageBoxButtons.OK, MessageBoxIcon.Error)

            Return False
        End Try

        ' Only the design-condition keys are saved; they are enough for ImportAndSetupSavedData to
        ' reselect the same tree rows later.
        ashraeXMLData.HeatingDesignConditionList = currentHeatingDesignWeatherDict.Keys.ToList()
        ashraeXMLData.CoolingDesignConditionList = currentCoolingDesignWeatherDict.Keys.ToList()

        Return True
    End Function
#End Region

#Region "Database Query/Set"

    Private Sub btnOpenDatabase_Click(sender As Object, e As EventArgs) Handles btnOpenDatabase.Click
        Dim registryKey As RegistryKey
        registryKey = Registry.CurrentUser.CreateSubKey("Software\EDSL\TBD\Paths")
        ' The stored path seeds the dialog's starting folder; the key stays open until each exit
        ' path below closes it.
        Dim databaseFilepath As String = registryKey.GetValue("ASHRAEFundermentalsDatabase", " ")

        With Me.OpenFileDialogDB
            .FileName = Nothing
            .InitialDirectory = databaseFilepath
            .Filter = "Database files (*.db)|*.db"
            .Multiselect = False
            .Title = RM.GetString("WzdPgCDDWeatherMethod_GALDAVIAOpenFileDialog_Title")
        End With

        If OpenFileDialogDB.ShowDialog() <> DialogResult.Cancel Then

            Try
                ' The new wrapper is built before the old one is touched, so a file that cannot be
                ' opened leaves db unchanged while the page disables its station controls.
                Dim newDb As New ASHRAEWeatherDatabaseWrapper(OpenFileDialogDB.FileName)
                ' The replaced wrapper's connection is closed, so its database file is not held open.
                db?.Dispose()
                db = newDb
                txtDatabaseFilepath.Text = OpenFileDialogDB.FileName
                ' Only a file that opened successfully is remembered for the next session.
                registryKey.SetValue("ASHRAEFundermentalsDatabase", OpenFileDialogDB.FileName)
            Catch ex As Exception
                MessageBox.Show(RM.GetString("pnlASHRAEWeatherSetup_IncorrectDatabaseError"),
                    RM.GetString("Error1"), MessageBoxButtons.OK, MessageBoxIcon.Error)

                txtDatabaseFilepath.Text = ""
                ntxtLat.Enabled = False
                ntxtLong.Enabled = False
                cbxWeatherStations.Enabled = False

                registryKey.Close()
                Return
            End Try

            Try
                ' Errors from the station search are reported here as well as inside
                ' ObtainWeatherLocations.
                ObtainWeatherLocations()
            Catch ex As Exception
                MessageBox.Show(RM.GetString("pnlASHRAEWeatherSetup_ObtainingWeatherStationsError"),
                    RM.GetString("Error1"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

        End If

        registryKey.Close()

    End Sub

    ''' <summary>
    ''' Rebuilds the station combo box and the three station-related map layers around the
    ''' building's location. It returns False after disabling the UI if the database search fails;
    ''' otherwise it selects the nearest station, which triggers the design-condition load.
    ''' </summary>
    Public Function ObtainWeatherLocations() As Boolean

        cbxWeatherStations.Items.Clear()

        ' Old marker, label and current-location layers are removed first so repeated calls do not
        ' stack duplicate layers.
        If MapBox1.Map.Layers.Contains(MapBox1.Map.Layers("Markers")) Then
            MapBox1.Map.Layers.Remove(MapBox1.Map.Layers("Markers"))
        End If

        If MapBox1.Map.Layers.Contains(MapBox1.Map.Layers("LABELS")) Then
            MapBox1.Map.Layers.Remove(MapBox1.Map.Layers("LABELS"))
        End If

        If MapBox1.Map.Layers.Contains(MapBox1.Map.Layers("CurrentLoc")) Then
            MapBox1.Map.Layers.Remove(MapBox1.Map.Layers("CurrentLoc"))
        End If


        ' The search radius widens geometrically until at least five stations are returned or six
        ' queries have run. With a factor of 1.75 the radii are 1, 1.75, 3.06, 5.36, 9.38 and
        ' 16.41; if even the last returns fewer than five, whatever it found is used, possibly
        ' nothing.
        Const expandNumberOfResultsFactor As Double = 1.75

        Dim count As Integer = 0
        Dim outOf10Ctr As Integer = 0
        Dim radiusSelection As Double = 1

        ' get center of tbd
        ' Increment radius by "expandNumberOfResultsFactor" each time until 5 locations returned

        Try
            ' count goes from 1 to 6 inside the loop, so the "count <= 5" test allows six queries
            ' in all.
            While outOf10Ctr < 5 AndAlso count <= 5
                ' increment counter
                count += 1

                locations = db.GetNearestDataLocations(TBDLat, TBDLon, radiusSelection)

                outOf10Ctr = locations.Count

                If outOf10Ctr < 5 Then
                    radiusSelection = radiusSelection * expandNumberOfResultsFactor
                End If

            End While
        Catch ex As Exception
            MessageBox.Show(RM.GetString("pnlASHRAEWeatherSetup_ObtainingWeatherStationsError"),
                            RM.GetString("Error1"), MessageBoxButtons.OK, MessageBoxIcon.Error)

            DisableUIAfterDatabaseSetFails()
            Return False
        End Try

        ' Sharpmap stuff
        Dim geoCollection As New List(Of IGeometry)
        Dim markerTable As New SharpMap.Data.FeatureDataTable()
        markerTable.Columns.Add("LABELS", GetType(String)) ' is used by the LabelLayer below

        'init geometry factory
        Dim geofact As IGeometryFactory = GeoAPI.GeometryServiceProvider.Instance.CreateGeometryFactory()

        ' Nearest-first order decides both the combo box order and which station
        ' EnableUIAfterDatabaseSet selects at index 0.
        Dim TupleList As List(Of KeyValuePair(Of Integer, ASHRAEWeatherLocation)) =
            locations.OrderBy(Function(x) x.Value.DistanceFromLocation(TBDLat, TBDLon)).ToList

        Dim dictOfWMOLabelLocation As New Dictionary(Of String, Integer)

        For Each kvp As KeyValuePair(Of Integer, ASHRAEWeatherLocation) In TupleList

            Dim distanceRounded As Double = Math.Round(kvp.Value.LastCalculatedDistanceFromLocation.Value, 2)

            ' A station that fails here is skipped for the map without stopping the rest of the
            ' list.
            Try

                cbxWeatherStations.Items.Add(kvp.Value)

                ' Coordinates are given longitude first because the map's x axis is longitude.
                Dim newCoord As New Coordinate(kvp.Value.Longitude, kvp.Value.Latitude)

                'create new geometry from coordinate
                Dim newPoint As GeoAPI.Geometries.IGeometry = (geofact.CreatePoint(newCoord))

                'add new geometry to array of geometries
                geoCollection.Add(newPoint)

                'give the marker layer information from the couresp
                Dim newRow As SharpMap.Data.FeatureDataRow = markerTable.NewRow()
                ' The point also carries the station's WMONumber in its SRID field, which
                ' MapBox1_MapQueried reads back to find the matching combo box entry.
                newRow.Geometry = newPoint

                ' this allow the user to select the point
                newPoint.SRID = kvp.Value.WMONumber

                ' The label text lives in the LABELS column, which the label layer below reads
                ' through LabelColumn.
                newRow("LABELS") = kvp.Value.StationName & "."

                markerTable.Rows.Add(newRow)
            Catch ex As Exception
            End Try

        Next

        ' The marker layer is built from the bare geometries, while the labels come from the
        ' feature table; both hold the same point objects.
        Dim vectorLayerFromMarkers2 As New SharpMap.Layers.VectorLayer("Markers")
        vectorLayerFromMarkers2.DataSource = New SharpMap.Data.Providers.GeometryFeatureProvider(geoCollection)
        vectorLayerFromMarkers2.Style.PointSize = 10

        ' create provider for labels and use it!
        Dim markerProvider As New SharpMap.Data.Providers.GeometryFeatureProvider(markerTable)

        ' create label layer
        Dim labelLayer As New SharpMap.Layers.LabelLayer("LABELS")
        labelLayer.DataSource = markerProvider
        labelLayer.LabelColumn = "LABELS"
        labelLayer.Style = CreateLabelStyle()
        labelLayer.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
        labelLayer.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        labelLayer.MaxVisible = 300
        ' Together with CollisionDetection in the label style, this hides labels that would
        ' overlap neighbouring ones.
        labelLayer.LabelFilter = New SharpMap.Rendering.LabelCollisionDetection.LabelFilterMethod(AddressOf _
            SharpMap.Rendering.LabelCollisionDetection.ThoroughCollisionDetection)


        ' Adding Marker for original location
        Dim geoCollectionCurrentPoint As New List(Of IGeometry)
        ' The building's own location is drawn as a separate green point in its own layer.
        Dim currentlocpoint As GeoAPI.Geometries.IGeometry = (geofact.CreatePoint(New Coordinate(TBDLon, TBDLat)))
        geoCollectionCurrentPoint.Add(currentlocpoint)

        Dim vectorLayerFromMarkers3 As New SharpMap.Layers.VectorLayer("CurrentLoc")
        vectorLayerFromMarkers3.DataSource = New SharpMap.Data.Providers.GeometryFeatureProvider(geoCollectionCurrentPoint)
        vectorLayerFromMarkers3.Style.PointColor = New SolidBrush(Color.Green)
        vectorLayerFromMarkers3.Style.PointSize = 10


        ' Layers are added in this order so the station markers and labels are drawn over the
        ' green building marker.
        MapBox1.Map.Layers.Add(vectorLayerFromMarkers3)
        MapBox1.Map.Layers.Add(vectorLayerFromMarkers2)
        MapBox1.Map.Layers.Add(labelLayer)


        ' The dropdown shows between 4 and 20 rows whatever the station count: 2 stations give 4
        ' rows and 30 give 20. With an item height of 15 and 7 stations, the height is 15 × 7 + 2
        ' = 107.
        Dim dropdownCtr As Double = Math.Min(Math.Max(TupleList.Count, 4), 20) ' make sure it is at least 4 but less than 20+
        cbxWeatherStations.DropDownHeight = cbxWeatherStations.ItemHeight * dropdownCtr + 2

        EnableUIAfterDatabaseSet()

        MapBox1.Refresh()
        Return True
    End Function

    ''' <summary>
    ''' Setting SelectedIndex raises SelectedIndexChanged, which loads the nearest station's design
    ''' conditions; it needs at least one listed station.
    ''' </summary>
    Public Sub EnableUIAfterDatabaseSet()
        ntxtLat.Enabled = True
        ntxtLong.Enabled = True
        cbxWeatherStations.Enabled = True
        cbxWeatherStations.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Used when the database or search fails; leaves db as it is.
    ''' </summary>
    Public Sub DisableUIAfterDatabaseSetFails()

        txtDatabaseFilepath.Text = ""

        ntxtLat.Enabled = False
        ntxtLong.Enabled = False

        cbxWeatherStations.Items.Clear()
        cbxWeatherStations.Enabled = False

    End Sub

#End Region

#Region "Event Listeners"

    ''' <summary>
    ''' Rebuilds both trees for the newly chosen station. Design conditions are generated from the
    ''' database only when the location has none yet and are then kept on the location object, so
    ''' switching back to a station reuses them.
    ''' </summary>
    Private Sub cbxWeatherStations_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbxWeatherStations.SelectedIndexChanged

        If heatingTreeModel IsNot Nothing Then
            heatingTreeModel.Nodes.Clear()
        End If

        If coolingTreeModel IsNot Nothing Then
            coolingTreeModel.Nodes.Clear()
        End If

        ' The default-order snapshots point at the rows being discarded, so they are reset and
        ' retaken on the next header click.
        coolingColDefaultOrder = Nothing
        heatingColDefaultOrder = Nothing

        Dim weatherLocation As ASHRAEWeatherLocation = Nothing

        Try
            weatherLocation = TryCast(cbxWeatherStations.SelectedItem, ASHRAEWeatherLocation)
            If weatherLocation Is Nothing Then Throw New Exception("Weather is still null")
        Catch ex As Exception
            MessageBox.Show(RM.GetString("pnlASHRAEWeatherSetup_CannotObtainWeatherStation"),
                            RM.GetString("Error1"), MessageBoxButtons.OK, MessageBoxIcon.Error)

            Return
        End Try

        Try
            If weatherLocation.DesignConditions Is Nothing Then
                weatherLocation.GenerateDesignConditions(db)
            End If

        Catch ex As Exception
            MessageBox.Show(RM.GetString("pnlASHRAEWeatherSetup_ObtainingDesignConditionsError"),
                RM.GetString("Error1"), MessageBoxButtons.OK, MessageBoxIcon.Error)

            Return
        End Try

        ' Only the two annual heating dry-bulb types go to the heating tree; every other type is
        ' cast to a cooling condition and shown in the cooling tree. A disabled tree's model is
        ' Nothing, so its conditions are dropped.
        For Each dcKVP In weatherLocation.DesignConditions

            Select Case dcKVP.Value.DesignConditionType
                Case ASHRAEEnums.DesignConditionType.AnnualHeatingDB99, ASHRAEEnums.DesignConditionType.AnnualHeatingDB99p6
                    If heatingTreeModel IsNot Nothing Then
                        heatingTreeModel.Nodes.Add(New ASHRAEHeatingDCNode(CType(dcKVP.Value, ASHRAEHeatingDesignCondition)))
                    End If
                    Exit Select

                Case Else
                    If coolingTreeModel IsNot Nothing Then
                        coolingTreeModel.Nodes.Add(New ASHRAECoolingDCNode(CType(dcKVP.Value, ASHRAECoolingDesignCondition)))
                    End If
            End Select

        Next

        ' Selecting the first row raises SelectionChanged, which fills the current design-weather
        ' dictionary, so a station change leaves one condition selected in each enabled tree that
        ' has rows.
        If heatingTreeModel IsNot Nothing AndAlso tvwHeatingConditions.AllNodes.Count > 0 Then
            tvwHeatingConditions.SelectedNode = tvwHeatingConditions.AllNodes.First
        End If

        If coolingTreeModel IsNot Nothing AndAlso tvwCoolingConditions.AllNodes.Count > 0 Then
            tvwCoolingConditions.SelectedNode = tvwCoolingConditions.AllNodes.First
        End If

    End Sub

    ''' <summary>
    ''' Each click on a header cycles that column through ascending, descending and the original
    ''' order. The current SortOrder picks the ordering, and only then is SortOrder advanced: None
    ''' sorts ascending and shows Ascending, Ascending sorts descending and shows Descending, and
    ''' Descending restores the snapshot order and shows None.
    ''' </summary>
    Private Sub tvwCoolingConditions_ColumnClicked(sender As Object, e As TreeColumnEventArgs) Handles tvwCoolingConditions.ColumnClicked

        If coolingTreeModel Is Nothing Then Return

        ' remove previous sorted nodes
        Dim linqSortedNodes As IOrderedEnumerable(Of ASHRAECoolingDCNode) = Nothing

        Dim naturalComparer As IComparer(Of String) = New NaturalStringComparer()
        Dim decimalComparer As IComparer(Of String) = New DecimalComparer()
        Dim currentNodes As List(Of ASHRAECoolingDCNode) = New List(Of ASHRAECoolingDCNode)

        ' Copies the rows into a separate list so the sort does not read from the model collection
        ' that is cleared below.
        For Each node In coolingTreeModel.Nodes
            Dim newNode = CType(node, ASHRAECoolingDCNode)
            currentNodes.Add(newNode)
        Next

        ' define default order
        If coolingColDefaultOrder Is Nothing Then
            ' The snapshot is taken only once per station, before any reordering, so it keeps the
            ' order in which rows were loaded.
            coolingColDefaultOrder = New List(Of ASHRAECoolingDCNode)
            For ctr As Integer = 0 To coolingTreeModel.Nodes.Count - 1
                coolingColDefaultOrder.Add(CType(coolingTreeModel.Nodes.ElementAt(ctr), ASHRAECoolingDCNode))
            Next
        End If

        ' A header that matches none of these strings leaves linqSortedNodes Nothing and the tree
        ' unchanged.
        Select Case e.Column.Header

            Case RM.GetString("pnlASHRAEWeatherSetup_clnDesingCondition") ' string
                ' Condition names use natural text ordering; the numeric columns compare their
                ' values' string forms with DecimalComparer.
                SortColumnDecimalComparer(e, linqSortedNodes, currentNodes, Function(x) x.DesignCondition, naturalComparer)

            Case String.Format(RM.GetString("pnlASHRAEWeatherSetup_clnDrybulb"), TuTemp.GetUnitString) ' TEMP
                SortColumnDecimalComparer(e, linqSortedNodes, currentNodes, Function(x) x.DryBulb, decimalComparer)

            Case String.Format(RM.GetString("pnlASHRAEWeatherSetup_clnWetbulb"), TuTemp.GetUnitString) ' TEMP
                SortColumnDecimalComparer(e, linqSortedNodes, currentNodes, Function(x) x.Wetbulb, decimalComparer)

            Case String.Format(RM.GetString("pnlASHRAEWeatherSetup_clnDrybulbRange"), TuTempDiff.GetUnitString) ' tempdiff
                SortColumnDecimalComparer(e, linqSortedNodes, currentNodes, Function(x) x.MeanCoincidentDryBulbRange, decimalComparer)

            Case String.Format(RM.GetString("pnlASHRAEWeatherSetup_clnWetbulbRange"), TuTempDiff.GetUnitString) ' tempdiff
                SortColumnDecimalComparer(e, linqSortedNodes, currentNodes, Function(x) x.MeanCoincidentWetBulbRange, decimalComparer)

            Case RM.GetString("pnlASHRAEWeatherSetup_clnTauB") ' no tempus
                SortColumnDecimalComparer(e, linqSortedNodes, currentNodes, Function(x) x.TauB, decimalComparer)

            Case RM.GetString("pnlASHRAEWeatherSetup_clnTauD") ' no tempus
                SortColumnDecimalComparer(e, linqSortedNodes, currentNodes, Function(x) x.TauD, decimalComparer)

            Case String.Format(RM.GetString("pnlASHRAEWeatherSetup_clnWindSpeed"), TuWind.GetUnitString) ' Wind
                SortColumnDecimalComparer(e, linqSortedNodes, currentNodes, Function(x) x.WindSpeed, decimalComparer)

            Case RM.GetString("pnlASHRAEWeatherSetup_clnWindDirection") ' no tempus
                SortColumnDecimalComparer(e, linqSortedNodes, currentNodes, Function(x) x.WindDirection, decimalComparer)
        End Select

        If linqSortedNodes Is Nothing Then Return

        ' The sorted sequence is evaluated lazily while rows are re-added, and it reads from
        ' currentNodes or the snapshot, neither of which is the collection being cleared here.
        coolingTreeModel.Nodes.Clear()

        For Each dcnode In linqSortedNodes
            coolingTreeModel.Nodes.Add(dcnode)
        Next

        ' update icons
        Select Case e.Column.SortOrder
            Case Windows.Forms.SortOrder.Ascending
                e.Column.SortOrder = Windows.Forms.SortOrder.Descending

            Case Windows.Forms.SortOrder.Descending
                e.Column.SortOrder = Windows.Forms.SortOrder.None

            Case Windows.Forms.SortOrder.None
                e.Column.SortOrder = Windows.Forms.SortOrder.Ascending
        End Select

        tvwCoolingConditions.Update()

    End Sub
    ''' <summary>
    ''' Sets sortedNodes from the column's current SortOrder before the caller advances it. The key
    ''' selector returns strings, so the comparer passed in decides whether ordering is natural text
    ''' or decimal.
    ''' </summary>
    Private Sub SortColumnDecimalComparer(e As TreeColumnEventArgs,
                                          ByRef sortedNodes As IOrderedEnumerable(Of ASHRAECoolingDCNode),
                                          currentNodes As List(Of ASHRAECoolingDCNode),
                                          ByRef task As Func(Of ASHRAECoolingDCNode, String),
                                          comparer As IComparer(Of String))

        Select Case e.Column.SortOrder
            Case Windows.Forms.SortOrder.Ascending
                sortedNodes = currentNodes.OrderByDescending(task, comparer)

            Case Windows.Forms.SortOrder.Descending ' notes will be sorted in default
                ' Orders the snapshot list by the rows' Index values instead of by the clicked
                ' column.
                sortedNodes = coolingColDefaultOrder.OrderBy(Function(x) x.Index)

            Case Windows.Forms.SortOrder.None
                sortedNodes = currentNodes.OrderBy(task, comparer)
        End Select

    End Sub
    ''' <summary>
    ''' Heating overload, using heatingColDefaultOrder for the restore step.
    ''' </summary>
    Private Sub SortColumnDecimalComparer(e As TreeColumnEventArgs,
                                          ByRef sortedNodes As IOrderedEnumerable(Of ASHRAEHeatingDCNode),
                                          currentNodes As List(Of ASHRAEHeatingDCNode),
                                          ByRef task As Func(Of ASHRAEHeatingDCNode, String),
                                          comparer As IComparer(Of String))

        Select Case e.Column.SortOrder
            Case Windows.Forms.SortOrder.Ascending
                sortedNodes = currentNodes.OrderByDescending(task, comparer)

            Case Windows.Forms.SortOrder.Descending ' notes will be sorted in default
                sortedNodes = heatingColDefaultOrder.OrderBy(Function(x) x.Index)

            Case Windows.Forms.SortOrder.None
                sortedNodes = currentNodes.OrderBy(task, comparer)
        End Select

    End Sub
    ''' <summary>
    ''' Heating version of the cooling header click, covering the four heating columns.
    ''' </summary>
    Private Sub tvwHeatingConditions_ColumnClicked(sender As Object, e As TreeColumnEventArgs) Handles tvwHeatingConditions.ColumnClicked

        If heatingTreeModel Is Nothing Then Return

        ' remove previous sorted nodes
        Dim linqSortedNodes As IOrderedEnumerable(Of ASHRAEHeatingDCNode) = Nothing

        Dim naturalComparer As IComparer(Of String) = New NaturalStringComparer()
        Dim decimalComparer As IComparer(Of String) = New DecimalComparer()
        Dim currentNodes As List(Of ASHRAEHeatingDCNode) = New List(Of ASHRAEHeatingDCNode)

        For Each node In heatingTreeModel.Nodes
            Dim newNode = CType(node, ASHRAEHeatingDCNode)
            currentNodes.Add(newNode)
        Next

        ' define default order
        If heatingColDefaultOrder Is Nothing Then
            heatingColDefaultOrder = New List(Of ASHRAEHeatingDCNode)
            For ctr As Integer = 0 To heatingTreeModel.Nodes.Count - 1
                heatingColDefaultOrder.Add(CType(heatingTreeModel.Nodes.ElementAt(ctr), ASHRAEHeatingDCNode))
            Next
        End If

        Select Case e.Column.Header

            Case RM.GetString("pnlASHRAEWeatherSetup_clnDesingCondition") ' string
                SortColumnDecimalComparer(e, linqSortedNodes, currentNodes, Function(x) x.DesignCondition, naturalComparer)

            Case String.Format(RM.GetString("pnlASHRAEWeatherSetup_clnDrybulb"), TuTemp.GetUnitString) ' TEMP
                SortColumnDecimalComparer(e, linqSortedNodes, currentNodes, Function(x) x.DryBulb, decimalComparer)

            Case String.Format(RM.GetString("pnlASHRAEWeatherSetup_clnWindSpeed"), TuWind.GetUnitString) ' Wind
                SortColumnDecimalComparer(e, linqSortedNodes, currentNodes, Function(x) x.WindSpeed, decimalComparer)

            Case RM.GetString("pnlASHRAEWeatherSetup_clnWindDirection") ' no tempus
                SortColumnDecimalComparer(e, linqSortedNodes, currentNodes, Function(x) x.WindDirection, decimalComparer)
        End Select

        If linqSortedNodes Is Nothing Then Return

        heatingTreeModel.Nodes.Clear()

        For Each dcnode In linqSortedNodes
            heatingTreeModel.Nodes.Add(dcnode)
        Next

        ' update icons
        Select Case e.Column.SortOrder
            Case Windows.Forms.SortOrder.Ascending
                e.Column.SortOrder = Windows.Forms.SortOrder.Descending

            Case Windows.Forms.SortOrder.Descending
                e.Column.SortOrder = Windows.Forms.SortOrder.None

            Case Windows.Forms.SortOrder.None
                e.Column.SortOrder = Windows.Forms.SortOrder.Ascending
        End Select

        tvwHeatingConditions.Update()

    End Sub

    ''' <summary>
    ''' Rebuilds the cooling selection dictionary from every selected row and graphs the first one.
    ''' A row without a cooling node tag, or two selected rows of the same condition type (Add
    ''' rejects duplicate keys), ends in the error message with the dictionary only partly refilled.
    ''' </summary>
    Private Sub tvwCoolingConditions_SelectionChanged(sender As Object, e As EventArgs) Handles tvwCoolingConditions.SelectionChanged
        Try
            If tvwCoolingConditions.SelectedNodes Is Nothing Then Return

            currentCoolingDesignWeatherDict.Clear()
            Dim ashraeDC As ASHRAECoolingDCNode
            Dim firstItemLabel As String = Nothing

            For Each selectedNode In tvwCoolingConditions.SelectedNodes

                ashraeDC = TryCast(selectedNode.Tag, ASHRAECoolingDCNode)

                If ashraeDC Is Nothing Then Throw New Exception("Node is null")

                ' GenerateWeatherData runs on every selection change, so the dictionary holds days
                ' made from the currently selected rows.
                currentCoolingDesignWeatherDict.Add(ashraeDC.DesignConditionEnum, ashraeDC.GenerateWeatherData())

                If firstItemLabel Is Nothing Then
                    firstItemLabel = ashraeDC.DesignCondition
                End If

            Next

            ' outside loop
            If currentCoolingDesignWeatherDict.Count > 0 Then

                ' Only the first entry in the dictionary is graphed, labelled with the first
                ' selected row's condition name.
                GraphMethods.createGraph(
                                           PegoASHARECDDWeather,
                                           currentCoolingDesignWeatherDict.First.Value,
                                           firstItemLabel & " " & RM.GetString("pnlASHRAEWeatherSetup_clnDesingCondition")
                                        )

            End If

        Catch ex As Exception
            MessageBox.Show(RM.GetString("pnlASHRAEWeatherSetup_DesignConditionError"),
                            RM.GetString("Error1"),
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Heating counterpart; it fills the dictionary the same way but draws no graph.
    ''' </summary>
    Private Sub tvwHeatingConditions_SelectionChanged(sender As Object, e As EventArgs) Handles tvwHeatingConditions.SelectionChanged
        Try
            If tvwHeatingConditions.SelectedNodes Is Nothing Then Return

            currentHeatingDesignWeatherDict.Clear()
            Dim ashraeDC As ASHRAEHeatingDCNode

            For Each selectedNode In tvwHeatingConditions.SelectedNodes

                ashraeDC = TryCast(selectedNode.Tag, ASHRAEHeatingDCNode)

                If ashraeDC Is Nothing Then Throw New Exception("Node is null")

                currentHeatingDesignWeatherDict.Add(ashraeDC.DesignConditionEnum, ashraeDC.GenerateWeatherData())

            Next

        Catch ex As Exception
            MessageBox.Show(RM.GetString("pnlASHRAEWeatherSetup_DesignConditionError"),
                            RM.GetString("Error1"),
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Error)
        End Try
    End Sub
#End Region

#Region "Sharpmap Code"
    ''' <summary>
    ''' Unpacks the embedded map archive and builds the base map with country and lake layers,
    ''' centred on the building, along with tool handlers and an attribution label. Any exception
    ''' propagates to Initialise, which reports it.
    ''' </summary>
    Private Sub SetupSharpMapControl()

        ' Creates temp directory
        ' https://stackoverflow.com/questions/5657061/creating-a-unique-temporary-directory
        ' https://stackoverflow.com/questions/21406872/how-to-extract-a-zip-file-fast-from-a-resource-bundle
        tempFileDirectory = IO.Path.GetTempFileName() ' gets unnique filename
        ' GetTempFileName creates an empty file with a unique name; deleting it and creating a
        ' directory under that name gives a unique directory.
        IO.File.Delete(tempFileDirectory)
        IO.Directory.CreateDirectory(tempFileDirectory)

        ' The archive is read from the embedded resource in memory, so only the extracted files
        ' are written to disk.
        Dim stream = New IO.MemoryStream(My.Resources.Sharpmap_Maps)
        Using archive As New IO.Compression.ZipArchive(stream)
            archive.ExtractToDirectory(tempFileDirectory)
        End Using

        ' country maps
        Dim layerCountry As New SharpMap.Layers.VectorLayer("Countries")
        ' These paths depend on the archive containing these folder and shapefile names.
        Dim shapeFilePath As String = IO.Path.Combine(tempFileDirectory, "CountriesMap", "ne_10m_admin_0_countries.shp")
        layerCountry.DataSource = New SharpMap.Data.Providers.ShapeFile(shapeFilePath, False)
        layerCountry.Style = CreateStyle(Color.LightYellow, True)

        'WaterLakes
        Dim layerLakes As New SharpMap.Layers.VectorLayer("Lakes")
        shapeFilePath = IO.Path.Combine(tempFileDirectory, "LakesMap", "ne_10m_lakes.shp")
        layerLakes.DataSource = New SharpMap.Data.Providers.ShapeFile(shapeFilePath, False)
        layerLakes.Style = CreateStyle(Color.White, True)

        MapBox1.Map.Layers.Add(layerCountry)
        MapBox1.Map.Layers.Add(layerLakes)
        MapBox1.Map.ZoomToExtents()
        ' Maximum extents are recorded from the whole-map view but not enforced, so panning can go
        ' beyond them.
        MapBox1.Map.EnforceMaximumExtents = False
        MapBox1.Map.MaximumExtents = MapBox1.Map.Envelope
        MapBox1.Map.MaximumZoom = 400
        ' Zoom and centre are set after ZoomToExtents, which would otherwise override them.
        MapBox1.Map.Zoom = 20
        MapBox1.ZoomToPointer = True
        MapBox1.Map.Center = New Coordinate(TBDLon, TBDLat)


        MapBox1.TakeFocusOnHover = True
        ' TopMostLayer query mode with QueryPoint as the starting tool makes a click report
        ' features from a single layer, which MapBox1_MapQueried then filters by name.
        MapBox1.MapQueryMode = SharpMap.Forms.MapBox.MapQueryType.TopMostLayer
        btnSelect.Checked = True
        ' Handlers are attached in code, so this method must run only once; pageAlreadyInit keeps
        ' it from being called again and firing each handler twice.
        AddHandler MapBox1.MapQueried, AddressOf MapBox1_MapQueried
        MapBox1.ActiveTool = SharpMap.Forms.MapBox.Tools.QueryPoint

        AddHandler MapBox1.KeyDown, AddressOf MapBox1_KeyDown
        AddHandler MapBox1.KeyUp, AddressOf MapBox1_KeyUp

        ' adding disclaimer
        Dim copyright As New SharpMap.Rendering.Decoration.Disclaimer()
        copyright.Text = "Map: Made with Natural Earth. Free vector and raster map data @ naturalearthdata.com." & vbCrLf &
                         "MapControl: ©2019 Sharpmap "
        copyright.BorderColor = System.Drawing.Color.Transparent
        copyright.Anchor = SharpMap.Rendering.Decoration.MapDecorationAnchor.LeftBottom
        MapBox1.Map.Decorations.Add(copyright)

        MapBox1.Refresh()

    End Sub
    ''' <summary>
    ''' The fill colour varies per layer; the outline is always a black pen, drawn only when
    ''' displayOutline is True.
    ''' </summary>
    Private Function CreateStyle(fillColour As Color, displayOutline As Boolean) As SharpMap.Styles.VectorStyle
        Return New SharpMap.Styles.VectorStyle() With {.Fill = New SolidBrush(fillColour),
                                                       .Outline = New System.Drawing.Pen(Color.Black),
                                                       .EnableOutline = displayOutline}
    End Function
    ''' <summary>
    ''' Label style with collision detection and a 2 by 2 buffer so neighbouring station names do
    ''' not overlap.
    ''' </summary>
    Private Function CreateLabelStyle() As SharpMap.Styles.LabelStyle
        Return New SharpMap.Styles.LabelStyle() With {.ForeColor = Color.Black,
                                              .Font = New Font(FontFamily.GenericSansSerif, 10),
                                              .HorizontalAlignment = SharpMap.Styles.LabelStyle.HorizontalAlignmentEnum.Center,
                                              .VerticalAlignment = SharpMap.Styles.LabelStyle.VerticalAlignmentEnum.Middle,
                                              .Offset = New System.Drawing.PointF(2, 2),
                                              .CollisionDetection = True,
                                              .CollisionBuffer = New SizeF(2, 2)}
    End Function

    ''' <summary>
    ''' Holding Ctrl switches to Pan and holding Shift switches to QueryPoint, remembering the
    ''' previous tool so KeyUp can restore it.
    ''' </summary>
    Private Sub MapBox1_KeyDown(sender As Object, e As KeyEventArgs)
        ' KEY DOWN
        If Not keyStillDown Then

            If (e.KeyCode = Keys.ControlKey) Then
                toolBeforeShortcut = MapBox1.ActiveTool
                MapBox1.ActiveTool = SharpMap.Forms.MapBox.Tools.Pan

            ElseIf (e.KeyCode = Keys.ShiftKey) Then
                toolBeforeShortcut = MapBox1.ActiveTool
                MapBox1.ActiveTool = SharpMap.Forms.MapBox.Tools.QueryPoint
            End If

            ToolStripCheckedIconSetter()

            keyStillDown = True
        End If
    End Sub
    ''' <summary>
    ''' Restores the remembered tool when either shortcut key is released; any key release clears
    ''' keyStillDown.
    ''' </summary>
    Private Sub MapBox1_KeyUp(sender As Object, e As KeyEventArgs)
        If (e.KeyCode = Keys.ControlKey Or e.KeyCode = Keys.ShiftKey) Then
            MapBox1.ActiveTool = toolBeforeShortcut
            ToolStripCheckedIconSetter()
        End If
        keyStillDown = False

    End Sub
    ''' <summary>
    ''' Handles a map click. If the clicked feature came from the Markers layer, the station whose
    ''' WMONumber equals the point's SRID is selected in the combo box, which raises
    ''' SelectedIndexChanged and reloads the trees.
    ''' </summary>
    Private Sub MapBox1_MapQueried(data As SharpMap.Data.FeatureDataTable)

        If cbxWeatherStations.Items.Count = 0 Then Return

        If data.TableName <> "Markers" Then
            Return
        End If

        ' Only the first feature returned is used when the click hits several points.
        If data(0) Is Nothing Then Return

        Dim srid As Integer = data(0).Geometry.SRID

        For Each location As ASHRAEWeatherLocation In cbxWeatherStations.Items

            Try
                If location.WMONumber = srid Then
                    cbxWeatherStations.SelectedItem = location
                    Return
                End If

            Catch ex As Exception
                MessageBox.Show(RM.GetString("pnlASHRAEWeatherSetup_SharpmapQueryError"),
                                RM.GetString("Error1"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        Next
    End Sub
    Private Sub btnPan_Click(sender As Object, e As EventArgs) Handles btnPan.Click
        MapBox1.ActiveTool = SharpMap.Forms.MapBox.Tools.Pan
        ToolStripCheckedIconSetter()
    End Sub
    Private Sub btnSelect_Click(sender As Object, e As EventArgs) Handles btnSelect.Click
        MapBox1.ActiveTool = SharpMap.Forms.MapBox.Tools.QueryPoint
        ToolStripCheckedIconSetter()
    End Sub
    Private Sub btnZoomIn_Click(sender As Object, e As EventArgs) Handles btnZoomIn.Click
        MapBox1.ActiveTool = SharpMap.Forms.MapBox.Tools.ZoomIn
        ToolStripCheckedIconSetter()
    End Sub
    Private Sub btnZoomOut_Click(sender As Object, e As EventArgs) Handles btnZoomOut.Click
        MapBox1.ActiveTool = SharpMap.Forms.MapBox.Tools.ZoomOut
        ToolStripCheckedIconSetter()
    End Sub
    ''' <summary>
    ''' Keeps the toolbar buttons in step with the active tool; only the button for that tool is
    ''' checked.
    ''' </summary>
    Private Sub ToolStripCheckedIconSetter()

        btnZoomIn.Checked = (SharpMap.Forms.MapBox.Tools.ZoomIn = MapBox1.ActiveTool)
        btnZoomOut.Checked = (SharpMap.Forms.MapBox.Tools.ZoomOut = MapBox1.ActiveTool)
        btnPan.Checked = (MapBox1.ActiveTool = SharpMap.Forms.MapBox.Tools.Pan)
        btnSelect.Checked = (SharpMap.Forms.MapBox.Tools.QueryPoint = MapBox1.ActiveTool)

    End Sub
#End Region

#Region "Public Method"
    ''' <summary>
    ''' Recursively removes the unpacked map files. Returns True when there is nothing to delete,
    ''' and False instead of throwing if deletion fails.
    ''' </summary>
    Public Function DeleteTempDirectory() As Boolean
        Try

            If tempFileDirectory IsNot Nothing AndAlso IO.Directory.Exists(tempFileDirectory) Then
                IO.Directory.Delete(tempFileDirectory, True)
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function
#End Region

#Region "File Import/Export"

    ''' <summary>
    ''' Restores a saved station and design conditions from the current file format. Selecting the
    ''' station rebuilds the trees first; if the saved station is not listed, the current selection
    ''' stays.
    ''' </summary>
    Private Sub ImportAndSetupSavedData()
        ' set weather location
        For Each existingWeatherLoc As ASHRAEWeatherLocation In cbxWeatherStations.Items
            If existingWeatherLoc.WMONumber = savedDataFromXML.ASHRAEData.WeatherStationNumber Then
                ' if it is in the database
                cbxWeatherStations.SelectedItem = existingWeatherLoc
                Exit For
            End If
        Next

        If createHDD Then
            ' Clearing the automatic first-row selection before marking saved rows keeps only the
            ' saved conditions selected.
            tvwHeatingConditions.SelectedNode = Nothing
            ' set weather data
            For Each treeNode As TreeNodeAdv In tvwHeatingConditions.AllNodes
                ' get design condition in node
                Dim dcnode As ASHRAEHeatingDCNode = TryCast(treeNode.Tag, ASHRAEHeatingDCNode)

                ' Each matching row is added to the selection, so several saved conditions can be
                ' restored per tree; rows whose condition is not in the saved list stay
                ' unselected.
                If savedDataFromXML.ASHRAEData.HeatingDesignConditionList.Contains(dcnode.DesignConditionEnum) Then
                    treeNode.IsSelected = True
                End If
            Next
        End If

        If createCDD Then
            tvwCoolingConditions.SelectedNode = Nothing
            For Each treeNode As TreeNodeAdv In tvwCoolingConditions.AllNodes
                ' get design condition in node
                Dim dcnode As ASHRAECoolingDCNode = TryCast(treeNode.Tag, ASHRAECoolingDCNode)

                If savedDataFromXML.ASHRAEData.CoolingDesignConditionList.Contains(dcnode.DesignConditionEnum) Then
                    treeNode.IsSelected = True
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' The older file format stores a single heating and a single cooling condition. The matching
    ''' row replaces the current selection, and the search stops at the first match.
    ''' </summary>
    Private Sub ImportAndSetupSavedDataVer1p2AndBefore()
        ' set weather location
        For Each existingWeatherLoc As ASHRAEWeatherLocation In cbxWeatherStations.Items
            If existingWeatherLoc.WMONumber = savedDataFromXML.ASHRAEData.WeatherStationNumber Then
                ' if it is in the database
                cbxWeatherStations.SelectedItem = existingWeatherLoc
                Exit For
            End If
        Next

        If createHDD Then
            ' set weather data
            For Each treeNode As TreeNodeAdv In tvwHeatingConditions.AllNodes
                ' get design condition in node
                Dim dcnode As ASHRAEHeatingDCNode = TryCast(treeNode.Tag, ASHRAEHeatingDCNode)

                ' If no row matches, the first row selected by the station change stays selected.
                If dcnode.DesignConditionEnum = savedDataFromXML.ASHRAEData.HeatingDesignCondition Then
                    tvwHeatingConditions.SelectedNode = treeNode
                    Exit For
                End If
            Next
        End If

        If createCDD Then
            For Each treeNode As TreeNodeAdv In tvwCoolingConditions.AllNodes
                ' get design condition in node
                Dim dcnode As ASHRAECoolingDCNode = TryCast(treeNode.Tag, ASHRAECoolingDCNode)

                If dcnode.DesignConditionEnum = savedDataFromXML.ASHRAEData.CoolingDesignCondition Then
                    tvwCoolingConditions.SelectedNode = treeNode
                    Exit For
                End If
            Next
        End If

    End Sub

#End Region
End Class
