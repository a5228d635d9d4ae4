' Wizard page that lets the user pick a weather year from a GALDAVIA file, copies its location and
' radiation series into theApp.WzdData and T3dActiveDoc.Building, and charts sky-model against
' mapped lux on two 8760-hour graphs. btnSelectWeather_Click drives the load: it lists the file's
' years in the shared selection form, looks up the chosen year, builds sky arrays on a background
' delegate in LoadCalibrationArrays, runs WeatherCalibrator and rejects years that fail
' CheckWeatherIsSuitable. The two efficiency boxes feed SetDirectMapped and SetDiffuseMapped, and
' each change redraws through FillGraphs, which always resets a graph with PrepareGraph before
' PlotData fills it. ValidatePage fails until finishedLoadingWeather has been set by a completed,
' suitable load.
Imports EDSL.Controls

Imports System.IO
Imports Gigasoft.ProEssentials
Imports System.Collections.ObjectModel
Public Class pnlStageWeather
    Inherits TasUserPeer.pnlBase

    ''' <summary>
    ''' Starts as Nothing, so File.Exists returns False for it and ValidatePage fails until a file
    ''' has been chosen; it is set as soon as the open dialog returns, before the file is known to
    ''' open.
    ''' </summary>
    Dim GALDAVIAPath As String
    ''' <summary>
    ''' One selection form is reused for every click; its list is cleared before each fill so years
    ''' from an earlier file do not remain.
    ''' </summary>
    Dim frmWeather As New frmSelectWeatherFile
    Private galdaviaWeatherYear As GALDAVIA.WeatherYear = Nothing
    ''' <summary>
    ''' Guards the one-time setup in Initialise and keeps the ValueChanged handlers idle while
    ''' Initialise first writes the efficiency boxes.
    ''' </summary>
    Private bInitialised As Boolean = False
    ''' <summary>
    ''' Becomes True only at the end of a load that found the year and passed the quality check; a
    ''' new selection or a rejected year sets it back to False.
    ''' </summary>
    Private finishedLoadingWeather As Boolean = False

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Always returns True; the efficiency boxes are reloaded from WzdData on every call, but the
    ''' layout collapse and the first empty graphs happen only once.
    ''' </summary>
    Public Overrides Function Initialise() As Boolean
        Initialise = True
        ' On calls after the first, bInitialised is already True, so if weather has been imported
        ' these assignments also go through the ValueChanged handlers and redraw the graphs.
        txtMapDirectEff.Text = theApp.WzdData.MapDirectEff
        txtMapDiffuseEff.Text = theApp.WzdData.MapDiffuseEff

        If Not bInitialised Then
            setCalibrtationVisibility(False)
            FillGraphs()
            bInitialised = True
        End If

    End Function

    ''' <summary>
    ''' Each check only clears success, so all failures are gathered into one result; only the
    ''' missing-weather case shows a message, the other failures are silent.
    ''' </summary>
    Public Overrides Function ValidatePage() As Boolean
        Dim success As Boolean = True

        If txtWeatherYear.Text = "" Or Not finishedLoadingWeather Then 'check if weatheryear text is stil its default value 
            MessageBox.Show("Please select a weather file before continuing.", "No weather selected.", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            success = False
        End If

        If Not System.IO.File.Exists(GALDAVIAPath) = True Then ' check that file exists
            success = False
        End If

        If txtMapDirectEff.Text = "" Then
            success = False
        End If

        If txtMapDiffuseEff.Text = "" Then
            success = False
        End If

        'do silent weather load to put all values in their relevent variables

        theApp.WzdData.Weather.Name = txtWeatherYear.Text
        theApp.WzdData.GALDAVIAPath = GALDAVIAPath
        ' TryParse writes straight into WzdData and leaves 0 there when the text does not parse.
        ' Name and GALDAVIAPath above are also stored even when success is already False.
        If Not Double.TryParse(txtMapDirectEff.Text, theApp.WzdData.MapDirectEff) Then
            success = False
        End If

        If Not Double.TryParse(txtMapDiffuseEff.Text, theApp.WzdData.MapDiffuseEff) Then
            success = False
        End If

        ValidatePage = success

    End Function
    ''' <summary>
    ''' The parameter has no declared type, so folder members are reached late bound. Years and
    ''' child folders are indexed from 1 and read until an index returns Nothing; each folder's own
    ''' years are added before recursing into its children, giving a depth-first list.
    ''' </summary>
    Public Sub InsertWeatherYears(ByVal curFolder)

        Dim i, ifolders As Integer
        Dim curWeather
        Dim curChildFolders
        i = 1
        While Not (curFolder.weatherYears(i)) Is Nothing
            curWeather = curFolder.weatherYears(i)
            frmWeather.lstWeatherYears.Items.Add(curWeather.Name)
            i += 1
        End While

        ifolders = 1

        While Not (curFolder.childFolders(ifolders) Is Nothing)
            curChildFolders = curFolder.childFolders(ifolders)
            InsertWeatherYears(curChildFolders)
            ifolders += 1
        End While
    End Sub

    ''' <summary>
    ''' A direct map value from 100 to 140 is accepted without looking at the year; for example 120
    ''' returns True at once, while 99 or 141 falls through to IsCIBSEWeather on the year itself.
    ''' IsCIBSEWeather is called on the form class, not on the frmWeather instance.
    ''' </summary>
    Private Function CheckWeatherIsSuitable(ByVal map As Integer, ByVal weather As GALDAVIA.WeatherYear) As Boolean

        If map >= 100 And map <= 140 Then ' A CIBSE map , i.e a former UCL weather file - so it is ok
            CheckWeatherIsSuitable = True
        ElseIf CBool(frmSelectWeatherFile.IsCIBSEWeather(weather)) Then ' So a current CBSE map - so it is ok
            CheckWeatherIsSuitable = True
        Else
            CheckWeatherIsSuitable = False
        End If
    End Function
    Private Sub btnSelectWeather_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectWeather.Click
        '*****************************************************************************
        '* NAME: btnSelectWeather_Click                                              *
        '* DESC: Presents a dialog allowing the user to select a GALDAVIA weather file.   *
        '*       Having been chosen, a form is created and filled with the           *
        '*       weather years held within the GALDAVIA file, and the user can then       *
        '*       select the one of interest. This name is entered into the field.   *
        '*       Dependent on what can be found in the GALDAVIA file, various other      *
        '*       fields within the form automatically fill themselves with          *
        '*       additional information.                                            *
        '*****************************************************************************

        Dim strOpenDirectory As String = ""
        Dim strOpenFilename As String = ""

        ' Preselects the previously chosen file, but a saved last directory that still exists
        ' takes priority as the starting folder.
        If System.IO.File.Exists(GALDAVIAPath) Then
            strOpenDirectory = System.IO.Path.GetDirectoryName(GALDAVIAPath)
            strOpenFilename = System.IO.Path.GetFileName(GALDAVIAPath)
        End If

        If System.IO.Directory.Exists(My.Settings.strLastGALDAVIADirectory) Then
            OpenFileDialog1.InitialDirectory = My.Settings.strLastGALDAVIADirectory
        Else
            OpenFileDialog1.InitialDirectory = strOpenDirectory
        End If
        OpenFileDialog1.FileName = strOpenFilename

        OpenFileDialog1.Filter = "galdavia files (*.galdavia)|*.galdavia"
        OpenFileDialog1.FilterIndex = 1
        ' RestoreDirectory puts the process's current directory back after the dialog, so browsing
        ' does not change relative paths elsewhere.
        OpenFileDialog1.RestoreDirectory = True
        If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            If OpenFileDialog1.FileName <> "" Then
                GALDAVIAPath = OpenFileDialog1.FileName

                Dim doc As GALDAVIA.Document = New GALDAVIA.Document

                ' If the file cannot be opened, nothing is changed apart from GALDAVIAPath, and
                ' the wizard buttons, which have not been hidden yet, stay as they were.
                If doc.openReadOnly(GALDAVIAPath) Then
                    Dim weatherRoot As GALDAVIA.WeatherFolder = doc.weatherRoot

                    frmWeather.lstWeatherYears.Items.Clear()
                    InsertWeatherYears(weatherRoot)
                    frmWeather.StartPosition = FormStartPosition.CenterParent
                    Dim successfulLoad As Boolean = False
                    finishedLoadingWeather = False

                    ' hide the wizard buttons until we are finished loading, to prvent scrren flipping
                    frmMain.wzdDaylight.WizardButtons = Wizard.WizardForm.TWizardsButtons.None

                    btnSelectWeather.Enabled = False
                    Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

                    If frmWeather.ShowDialog() = Windows.Forms.DialogResult.OK Then

                        galdaviaWeatherYear = Nothing
                        ' The lookup is keyed on theApp.WzdData.Weather.Name, which this method
                        ' does not set itself; if no year matches, the block below is skipped,
                        ' successfulLoad stays False and the graphs are not redrawn.
                        galdaviaWeatherYear = GALDAVIA_Helper.FindWeatherYear(weatherRoot, theApp.WzdData.Weather.Name)


                        If Not galdaviaWeatherYear Is Nothing Then
                            txtWeatherYear.Text = galdaviaWeatherYear.name
                            theApp.WzdData.Weather.Latitude = galdaviaWeatherYear.latitude
                            theApp.WzdData.Weather.Longitude = galdaviaWeatherYear.longitude
                            theApp.WzdData.Weather.TimeZone = galdaviaWeatherYear.timeZone
                            theApp.WzdData.Weather.Year = galdaviaWeatherYear.year

                            T3dActiveDoc.Building.latitude = theApp.WzdData.Weather.Latitude
                            T3dActiveDoc.Building.longitude = galdaviaWeatherYear.longitude
                            T3dActiveDoc.Building.timeZone = galdaviaWeatherYear.timeZone
                            T3dActiveDoc.Building.year = galdaviaWeatherYear.year

                            ' Annual series are converted to zero-based arrays before storing;
                            ' GlobalRadiation being non-Nothing is what the ValueChanged handlers
                            ' later test to see whether weather has been imported.
                            theApp.WzdData.Weather.GlobalRadiation = ArrayConvert.ConvertToZeroBasedArray(galdaviaWeatherYear.GetAnnualParameter(2))
                            theApp.WzdData.Weather.DiffuseRadiation = ArrayConvert.ConvertToZeroBasedArray(galdaviaWeatherYear.GetAnnualParameter(3))
                            theApp.WzdData.Weather.CloudCover = ArrayConvert.ConvertToZeroBasedArray(galdaviaWeatherYear.GetAnnualParameter(4))
                            successfulLoad = True

                            ' The last directory is saved before the quality check, so it is
                            ' remembered even when the year is then rejected.
                            My.Settings.strLastGALDAVIADirectory = System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName)

                            My.Settings.Save()

                            ' Must run before the calibrator is created, because CreateInstance
                            ' reads DirectSky and DiffuseSky, and LoadCalibrationArrays is where
                            ' SetSkyArrays is run for the newly loaded weather.
                            LoadCalibrationArrays()

                            Dim diffDirCalibrations As WeatherCalibrator = WeatherCalibrator.CreateInstance(theApp.WzdData.Weather.DirectSky.ToArray, theApp.WzdData.Weather.DiffuseSky.ToArray, theApp.WzdData.Weather.GlobalRadiation, theApp.WzdData.Weather.DiffuseRadiation)
                            ' The allowed direct-to-diffuse ratio range is taken from the weather
                            ' data before CalculateCalibration, so the resulting maps depend on
                            ' both limits.
                            diffDirCalibrations.MinDirDiffRatio = theApp.WzdData.Weather.MinSunSkyRatio
                            diffDirCalibrations.MaxDirDiffRatio = theApp.WzdData.Weather.MaxSunSkyRatio
                            Dim weatherMaps As WeatherMaps = diffDirCalibrations.CalculateCalibration

                            ' Check that the weatherfiles not an autograph one if it is make user vchoose another weather file, otherwise dont let the weather be used

                            If Not CheckWeatherIsSuitable(weatherMaps.Direct, galdaviaWeatherYear) Then

                                MessageBox.Show("This weather file cannot be used for CBDM calculations, as it failed the quality check.", "Unsuitable Weather", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                ' The rejected year is dropped and the buttons are restored here
                                ' because Exit Sub skips the restore at the end of the method.
                                galdaviaWeatherYear = Nothing
                                txtWeatherYear.Text = ""
                                finishedLoadingWeather = False ' so ValidatePage refuses the page until a suitable year is loaded
                                frmMain.wzdDaylight.WizardButtons = Wizard.WizardForm.TWizardsButtons.Cancel Or Wizard.WizardForm.TWizardsButtons.Next Or Wizard.WizardForm.TWizardsButtons.Finish
                                btnSelectWeather.Enabled = True
                                Exit Sub ' the weather file is unuseable so go ttop start
                            End If
                            ' When the box was ticked, unticking it runs
                            ' chkbxShowCalibrationChanged, which collapses the calibration row
                            ' again.
                            chkbxShowCalibration.Checked = False
                            ' Mapped series use the calibrated numbers directly; the values
                            ' written to the text boxes afterwards only show them to the user.
                            theApp.WzdData.Weather.SetDirectMapped(weatherMaps.Direct)
                            theApp.WzdData.Weather.SetDiffuseMapped(weatherMaps.Diffuse)
                            txtMapDirectEff.Value = weatherMaps.Direct.ToString
                            txtMapDiffuseEff.Value = weatherMaps.Diffuse.ToString

                        End If

                    End If
                    ' The document is released explicitly rather than left for garbage collection.
                    EDSL.Controls.FileAccess.ClearCOMObject(doc)
                    doc = Nothing
                    If successfulLoad Then
                        FillGraphs()
                        finishedLoadingWeather = True
                    End If
                    ' Reinstate the buttons
                    frmMain.wzdDaylight.WizardButtons = Wizard.WizardForm.TWizardsButtons.Cancel Or Wizard.WizardForm.TWizardsButtons.Next Or Wizard.WizardForm.TWizardsButtons.Finish
                    btnSelectWeather.Enabled = True
                End If

            End If

        End If

    End Sub

    Private Sub chkbxShowCalibrationChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkbxShowCalibration.CheckedChanged

        ' Set Enabled to False to avoid unwanted recursive calls (if user clicks quickly)
        chkbxShowCalibration.Enabled = False

        If chkbxShowCalibration.Checked Then
            'show the 4 calibration arrays
            setCalibrtationVisibility(True)
            ' Sky arrays are rebuilt only when diffuse radiation has been imported; before that
            ' the graphs are redrawn from whatever the sky collections hold.
            If theApp.WzdData.Weather.DiffuseRadiation IsNot Nothing Then
                LoadCalibrationArrays()
            End If
            FillGraphs()

        Else ' only one array is shown so 
            setCalibrtationVisibility(False)
        End If


        chkbxShowCalibration.Enabled = True

    End Sub

    ''' <summary>
    ''' Direct and diffuse graphs are built the same way; each is fully reset first, so hours no
    ''' longer included disappear instead of keeping old values.
    ''' </summary>
    Public Sub FillGraphs()

        PrepareGraph(PegoDirect)
        PlotData(PegoDirect, theApp.WzdData.Weather.DirectSky, theApp.WzdData.Weather.DirectMapped)

        PrepareGraph(PegoDiffuse)
        PlotData(PegoDiffuse, theApp.WzdData.Weather.DiffuseSky, theApp.WzdData.Weather.DiffuseMapped)


    End Sub

    ''' <summary>
    ''' Both subsets hold 8760 hourly points (one year) and every point starts at the null value
    ''' -9999; with NullDataGaps on, hours that PlotData does not fill are drawn as gaps rather than
    ''' as points at -9999.
    ''' </summary>
    Private Sub PrepareGraph(ByVal graph As Gigasoft.ProEssentials.Pego)
        Dim i, j As Integer

        With graph
            .PeUserInterface.Scrollbar.MouseDraggingX = False
            .PeUserInterface.Scrollbar.MouseDraggingY = False
            .PeConfigure.PrepareImages = True
            .PeData.Subsets = 2
            .PeData.Points = 8760
            .PeData.NullDataValue = -9999
            .PePlot.Option.NullDataGaps = True
            For i = 0 To 1
                For j = 0 To 8759
                    .PeData.Y(i, j) = -9999
                Next j
            Next i

            .PePlot.DataShadows = Gigasoft.ProEssentials.Enums.DataShadows.None ' 3D effect

            .PeUserInterface.Allow.FocalRect = False

            .PePlot.Method = Gigasoft.ProEssentials.Enums.GraphPlottingMethod.Point
            .PeGrid.LineControl = Gigasoft.ProEssentials.Enums.GridLineControl.None
            .PeGrid.Style = Gigasoft.ProEssentials.Enums.GridStyle.Dot
            .PePlot.Allow.Ribbon = False
            .PeUserInterface.Allow.Zooming = Gigasoft.ProEssentials.Enums.AllowZooming.HorzAndVert

            .PeUserInterface.Allow.ZoomStyle = Gigasoft.ProEssentials.Enums.ZoomStyle.FramedRect

            ' Set graph titles and labels
            .PeString.MainTitle = ""
            .PeString.SubTitle = ""

            .PeString.YAxisLabel = "Lux"
            .PeString.XAxisLabel = "Hour"

            ' Set subset labels
            .PeString.SubsetLabels(0) = "Sky Model"
            .PeString.SubsetLabels(1) = "Mapped"

            ' Alpha 128 makes both series half transparent, so overlapping sky and mapped points
            ' stay visible.
            .PeColor.SubsetColors(0) = Color.FromArgb(128, 198, 0, 0)
            .PeColor.SubsetColors(1) = Color.FromArgb(128, 0, 198, 198)
            .PeFont.Fixed = True
            .PeColor.BitmapGradientMode = False
            .PeColor.QuickStyle = Gigasoft.ProEssentials.Enums.QuickStyle.None
            .PeFont.MainTitle.Bold = False
            .PeFont.FontSize = Gigasoft.ProEssentials.Enums.FontSize.Medium
            .PeData.Precision = Gigasoft.ProEssentials.Enums.DataPrecision.OneDecimal
            .PeTable.Show = Gigasoft.ProEssentials.Enums.GraphPlusTable.Graph

            .PePlot.MarkDataPoints = True

            .PeSpecial.DpiX = 600
            .PeSpecial.DpiY = 600

            ' Applies the configuration set above before the graph is shown; PlotData later writes
            ' values and only refreshes.
            .PeFunction.ReinitializeResetImage()
            .Refresh()

        End With

    End Sub

    ''' <summary>
    ''' Subset 0 takes the sky-model points and subset 1 the mapped points. Hours are 1-based and
    ''' shifted to the 0-based point index, so hour 1 goes to point 0 and hour 8760 to point 8759;
    ''' excluded items are skipped and stay as gaps. A Nothing collection leaves its subset empty.
    ''' </summary>
    Private Sub PlotData(ByVal graph As Gigasoft.ProEssentials.Pego, ByVal weather_points As Collection(Of CaliItem), ByVal cali_points As Collection(Of CaliItem))

        If weather_points IsNot Nothing Then

            For Each Item In weather_points

                If Item.IsIncluded = True Then
                    graph.PeData.Y(0, Item.Hour - 1) = Item.luxValue
                End If
            Next

        End If
        If cali_points IsNot Nothing Then

            For Each Item In cali_points

                If Item.IsIncluded = True Then
                    graph.PeData.Y(1, Item.Hour - 1) = Item.luxValue
                End If
            Next
        End If

        graph.Refresh()

    End Sub

    Private Sub txtMapDirectEff_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMapDirectEff.ValueChanged

        ' Skipped during the first Initialise, and skipped until weather is imported, since
        ' SetDirectMapped needs the radiation data.
        If bInitialised Then
            If Not theApp.WzdData.Weather.GlobalRadiation Is Nothing Then ' if weather has not yet been imported do nothing
                theApp.WzdData.Weather.SetDirectMapped(txtMapDirectEff.Text)
                FillGraphs()
            End If
        End If

    End Sub

    Private Sub txtMapDiffuseEff_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMapDiffuseEff.ValueChanged

        If bInitialised Then
            If Not theApp.WzdData.Weather.GlobalRadiation Is Nothing Then 'if weather has not been imported yet do nothing
                theApp.WzdData.Weather.SetDiffuseMapped(txtMapDiffuseEff.Text)
                FillGraphs()
            End If
        End If

    End Sub

    Private Delegate Sub setSkyArrayDelgate()

    ''' <summary>
    ''' The delegate's BeginInvoke runs SetSkyArrays on a pool thread while this thread polls every
    ''' 150 ms with DoEvents, so the window keeps repainting; EndInvoke rethrows any exception from
    ''' the worker, which is then shown in a message box. The HourGlass is disposed when the Using
    ''' block ends, even on error.
    ''' </summary>
    Private Sub LoadCalibrationArrays()

        'run LoadArrayDelgate, asynchronously
        'This needs to be done asynchronously to allow the GDI to properly release the 
        'hourglass cursor. The application.doevents is the key part that allows this to work, being in the loop
        'that continues while the asynchronous process is busy.
        Dim worker As New setSkyArrayDelgate(AddressOf theApp.WzdData.Weather.SetSkyArrays)
        Using hg As New HourGlass
            Application.DoEvents()
            Dim result As IAsyncResult = worker.BeginInvoke(Nothing, Nothing)
            While result.IsCompleted = False
                Application.DoEvents()
                System.Threading.Thread.Sleep(150)
            End While
            Try
                worker.EndInvoke(result)
            Catch ex As Exception
                MessageBox.Show(ex.ToString)
            End Try
        End Using
        'fill map data from effect data
        theApp.WzdData.Weather.SetDirectMapped(txtMapDirectEff.Text)
        theApp.WzdData.Weather.SetDiffuseMapped(txtMapDiffuseEff.Text)

    End Sub

    ''' <summary>
    ''' Both rows are sized by percent, so the row given 100 takes all the space and the one given 0
    ''' collapses; show=True expands row 1 and hides row 2, show=False does the opposite.
    ''' </summary>
    Private Sub setCalibrtationVisibility(ByVal show As Boolean)

        If show Then
            tlp.RowStyles(1).SizeType = SizeType.Percent
            tlp.RowStyles(1).Height = 100
            tlp.RowStyles(2).SizeType = SizeType.Percent
            tlp.RowStyles(2).Height = 0

        Else
            tlp.RowStyles(1).SizeType = SizeType.Percent
            tlp.RowStyles(1).Height = 0
            tlp.RowStyles(2).SizeType = SizeType.Percent
            tlp.RowStyles(2).Height = 100

        End If

    End Sub
End Class
