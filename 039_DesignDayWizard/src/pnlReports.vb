Imports EDSL.Controls.Tree
Imports System.IO
Imports EDSL.Controls.Tree.NodeControls
Imports System.Text
Imports DesignDayWizard.Data.ASHRAE

Public Class pnlReports

    Private Enum ExportOptions
        PDF
        Excel
    End Enum

    ''' <summary>
    ''' A Private enum listing the various settings of the panel's layout (report or progress)
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Private Enum ResizeOptions
        displayReport
        displayProgress
    End Enum


    Dim model As EDSL.Controls.Tree.TreeModel

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        tvwReports.Columns.Item(0).Header = RM.GetString("pnlReports_tvwReports_Column0")
        GroupBox1.Text = RM.GetString("pnlReports_GroupBox1")
        lblTasks.Text = RM.GetString("pnlReports_lblTasks")
        lblReportFormat.Text = RM.GetString("pnlReports_lblReportFormat")
        radExcel.Text = RM.GetString("pnlReports_radExcel")
        radPDF.Text = RM.GetString("pnlReports_radPDF")
        btnExportReports.Text = RM.GetString("pnlReports_btnExportReports")

        'Set up the background worker to report progress.
        reportWorker.WorkerReportsProgress = True

    End Sub

    Public Overrides Function Initialise(ByRef panelArgs As frmMainPanelArgs) As Boolean

        model = New TreeModel

        Dim numCores As Integer = System.Environment.ProcessorCount

        ' Cleared so that running Initialise again does not duplicate the entries.
        cmbCores.Items.Clear()

        ' Offers 1 up to one fewer than the logical processor count, but never less than 1. For
        ' example, 8 processors give 1 to 7, and a single processor gives just 1.
        For i As Integer = 1 To Math.Max(numCores - 1, 1)
            cmbCores.Items.Add(i.ToString)
        Next
        ' Defaults to the largest value offered.
        cmbCores.SelectedItem = cmbCores.Items(cmbCores.Items.Count - 1)

        '~~~~~~~~~~~~~~~ ADD THE REPORTS NODES

        'Adds the report nodes to the model and then the model to the TreeView.

        '~~~~~~~~~~~~~~~ ADD HEATING REPORTS

        Dim heatingNode As New SingleDesignCondReportNode(RM.GetString("pnlReports_HeatingReports"), ASHRAEEnums.DesignConditionType.AnnualHeatingDB99p6, Nothing)

        For Each pair As KeyValuePair(Of ASHRAEEnums.DesignConditionType, WeatherDayForGraphs) In DesignDayGlobals.SelectedHeatingDesignWeatherDict
            heatingNode.Nodes.Add(New SingleDesignCondReportNode(ASHRAEEnums.ToFullString(pair.Key), pair.Key, pair.Value))
        Next


        '~~~~~~~~~~~~~~~ ADD COOLING REPORTS

        Dim coolingNode As New SingleDesignCondReportNode(RM.GetString("pnlReports_CoolingReports"), ASHRAEEnums.DesignConditionType.AnnualCoolingDB0p4, Nothing)

        For Each pair As KeyValuePair(Of ASHRAEEnums.DesignConditionType, WeatherDayForGraphs) In DesignDayGlobals.SelectedCoolingDesignWeatherDict
            coolingNode.Nodes.Add(New SingleDesignCondReportNode(ASHRAEEnums.ToFullString(pair.Key), pair.Key, pair.Value))
        Next

        ' The summary compares cooling conditions, so it is offered only when there are at least
        ' two.
        If DesignDayGlobals.SelectedCoolingDesignWeatherDict.Count > 1 Then _
            coolingNode.Nodes.Add(New SummaryReportNode(RM.GetString("CoolingSummaryReport_Title")))

        '~~~~~~~~~~~~~~~ ADD HEATING AND COOLING NODES TO THE MODEL AND THE TREEVIEW

        If heatingNode.Nodes.Count > 0 Then
            ' A heading is shown only when it has children.
            model.Nodes.Add(heatingNode)
        End If

        If coolingNode.Nodes.Count > 0 Then
            model.Nodes.Add(coolingNode)
        End If

        tvwReports.Model = model
        tvwReports.Refresh()
        tvwReports.ExpandAll()

        '~~~~~~~~~~~~~~~ GENERATE AND RUN THE FIRST REPORT IN THE TREEVIEW

        Dim firstNode As SingleDesignCondReportNode = Nothing

        If heatingNode.Nodes.Count > 0 Then
            ' The first child here is always a single-condition node, because the summary node is
            ' added after them.
            firstNode = TryCast(heatingNode.Nodes.First, SingleDesignCondReportNode)
        ElseIf coolingNode.Nodes.Count > 0 Then
            firstNode = TryCast(coolingNode.Nodes.First, SingleDesignCondReportNode)
        End If

        Try
            If firstNode IsNot Nothing Then
                ' Only failures raised before the worker starts land in this Catch. Errors during
                ' report generation arrive in reportWorker_RunWorkerCompleted instead.
                GenerateAndRunReport(firstNode)
            End If
        Catch ex As Exception
            MessageBox.Show(FmtStr("pnlReports_ErrorReportGen", ex.Message), RM.GetString("Error1"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Return True
    End Function

    Public Overrides Function ValidatePage() As Boolean

        Dim isValid As Boolean

        '~~~~~~~~~~~~~~~ IF REPORTS ARE OK
        If progress Is Nothing Then
            isValid = True
            '~~~~~~~~~~~~~~~ REPORTS NOT OK
        Else
            MessageBox.Show(RM.GetString("pnlReports_CannotCloseWhileReportBeingProducedWarning"), RM.GetString("Warning"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            isValid = False
        End If

        Return isValid
    End Function

    '~~~~~~~~~~~~~~~ AREA USED FOR EXPORTING REPORTS

    '~~~~~~~~~~~~~~~ RESIZING AREA FOR THE PANEL

    ''' <summary>
    ''' Changes the appearance and status of the ReportsPanel depending on the option selected
    ''' </summary>
    ''' <param name="opt"></param>
    ''' <remarks>
    ''' </remarks>
    Private Sub UIChanging(opt As ResizeOptions)
        Select Case opt

            Case ResizeOptions.displayReport
                ' Row 0 holds the progress bar and row 1 the viewer. Whichever is hidden is
                ' squeezed to 1 pixel while the other takes the remaining height.
                TableLayoutPanel1.RowStyles(1).SizeType = SizeType.Percent
                TableLayoutPanel1.RowStyles(1).Height = 100
                TableLayoutPanel1.RowStyles(0).SizeType = SizeType.Absolute
                TableLayoutPanel1.RowStyles(0).Height = 1
                rpvReports.Visible = True
                ProgressBar1.Visible = False
                tvwReports.Enabled = True
                btnExportReports.Enabled = True
                radExcel.Enabled = True
                radPDF.Enabled = True
                ' Reset so the next run starts from an empty bar.
                ProgressBar1.Value = 0
                cmbCores.Enabled = True
                btnCancelExport.Enabled = False

            Case ResizeOptions.displayProgress
                TableLayoutPanel1.RowStyles(1).SizeType = SizeType.Absolute
                TableLayoutPanel1.RowStyles(1).Height = 1
                TableLayoutPanel1.RowStyles(0).SizeType = SizeType.Percent
                TableLayoutPanel1.RowStyles(0).Height = 100
                rpvReports.Visible = False
                ProgressBar1.Visible = True
                ProgressBar1.Style = ProgressBarStyle.Continuous
                tvwReports.Enabled = False
                btnExportReports.Enabled = False
                radExcel.Enabled = False
                radPDF.Enabled = False
                cmbCores.Enabled = False
                btnCancelExport.Enabled = True

        End Select
    End Sub

    Private Function CreateDesignCondReportGenObj(ByVal node As SingleDesignCondReportNode) As IReportGen

        'In case the weather-data is nothing, don't attempt to create a ReportGen object
        If node?.WeatherData Is Nothing Then
            ' Group heading nodes are built with Nothing weather data, so they yield no report,
            ' and callers must accept a Nothing result.
            Return Nothing
        End If

        Select Case node.DesignCondition

            Case ASHRAEEnums.DesignConditionType.AnnualHeatingDB99p6, ASHRAEEnums.DesignConditionType.AnnualHeatingDB99, ASHRAEEnums.DesignConditionType.CustomHeatingDesignDay
                Return New GenerateHeatSizingReport(DesignDayGlobals.theTBD.Building, DesignDayGlobals.TSDFilePath, node.DesignCondition, node.WeatherData, DesignDayGlobals.ReportedHDDZones, DesignDayGlobals.ASHRAEWeatherDataName)

            ' Case ... To covers every enum value declared between these two members, so
            ' reordering or inserting members in DesignConditionType changes which conditions get
            ' a cooling report.
            Case ASHRAEEnums.DesignConditionType.AnnualCoolingDB0p4 To ASHRAEEnums.DesignConditionType.MonthlyCoolingWB10Dec, ASHRAEEnums.DesignConditionType.CustomCoolingDesignDay
                Return New GenerateCoolingSizingReport(DesignDayGlobals.theTBD.Building, DesignDayGlobals.TSDFilePath, node.DesignCondition, node.WeatherData, DesignDayGlobals.CoolingDDZones, DesignDayGlobals.ASHRAEWeatherDataName)

            Case Else
                Throw New NotImplementedException("This DesignConditionType does not have a corresponding IReportGen object!")

        End Select

    End Function

    Private Function CreateSummaryReportGenObj(ByVal node As SummaryReportNode) As IReportGen

        ' The summary is built from every selected cooling condition, not from the node itself.
        Return New GenerateCoolingSummaryReport(DesignDayGlobals.TSDFilePath, DesignDayGlobals.ASHRAEWeatherDataName, DesignDayGlobals.CoolingDDZones, DesignDayGlobals.SelectedCoolingDesignWeatherDict)

    End Function


    ''' <summary>
    ''' Creates a report gen object based on the type of node
    ''' </summary>
    ''' <param name="node">The node used to create the report</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateReportGenObj(ByVal node As EDSL.Controls.Tree.Node)

        ' Matches the exact runtime type, so a subclass of either node type falls to Case Else.
        Select Case node.GetType

            Case GetType(SingleDesignCondReportNode)
                Return CreateDesignCondReportGenObj(CType(node, SingleDesignCondReportNode))

            Case GetType(SummaryReportNode)
                Return CreateSummaryReportGenObj(CType(node, SummaryReportNode))

            Case Else
                Throw New NotImplementedException("Unexpected Report Node type has been passed to the CreateReportGenObj type.")

        End Select
    End Function

    ''' <summary>
    ''' Given a node from the treeview tree, creates a report gen object and renders the current report in the ReportsPanel
    ''' </summary>
    ''' <param name="node">The node used to generate the report gen object and run the current report</param>
    ''' <remarks>
    '''  
    ''' </remarks>
    Private Sub GenerateAndRunReport(ByVal node As EDSL.Controls.Tree.Node)

        ' reportData is read by the worker and cleared on completion. The tree is disabled while a
        ' run is in progress, which keeps a second double-click from starting the worker while it
        ' is busy.
        reportData = CreateReportGenObj(node)

        If reportData IsNot Nothing Then

            'Set the UI
            UIChanging(ResizeOptions.displayProgress)
            ' A preview cannot be cancelled. The Cancel button only acts on cancelToken, which
            ' exists only during an export.
            btnCancelExport.Enabled = False

            'Run the report
            Dim mProgress As New Action(Of Integer)(Sub(x) ProgressBar1.Value = x)
            ' Progress(Of Integer) captures the synchronization context of the thread that creates
            ' it, so it must be built here on the UI thread. Each value the worker reports is then
            ' posted back, and ProgressBar1 is only touched on the UI thread.
            progress = New Progress(Of Integer)(mProgress)
            reportWorker.RunWorkerAsync()
        End If
    End Sub

    Private WithEvents reportWorker As New System.ComponentModel.BackgroundWorker
    Private reportData As IReportGen = Nothing
    Private progress As IProgress(Of Integer) = Nothing

    Public cancelToken As System.Threading.CancellationTokenSource = Nothing
    Public cancellationFinished As Boolean = False

    ''' <summary>
    ''' Generates a PDF or Excel file in a background thread.
    ''' </summary>
    ''' <param name="report">The report which will be exported to excel or PDF</param>
    ''' <param name="exportOption">An option flag between PDF and Excel</param>
    ''' <param name="reportsFilepath">The filepath of the location in which we should save the reports</param>
    ''' <remarks>
    ''' 
    ''' </remarks>
    Private Sub GeneratePDFExcelInBackgroundThread(ByVal report As IReportGen, ByVal exportOption As ExportOptions, ByVal reportsFilepath As String)

        'The report argument cannot be null
        If report Is Nothing Then
            ' This runs on a pool thread inside Parallel.ForEach, and an exception thrown anywhere
            ' in it ends the whole loop, not just this report.
            Throw New ArgumentNullException("The report argument cannot be null.")
        End If

        'The reportsFilepath argument cannot be null
        If reportsFilepath Is Nothing Then
            Throw New ArgumentNullException("The reportsFilepath argument cannot be null")
        End If

        'Run the generate report data code here - since there should be no UI access
        report.GenerateReportData(Nothing)

        'We do UI access below here - so we're okay
        Dim localReport As New Microsoft.Reporting.WinForms.LocalReport

        'Declaring variables for the rendering of the export report
        Dim exportFormat As String = ""
        Dim mimeType As String = ""
        Dim encoding As String = ""
        Dim fileNameExtension As String = ""
        Dim deviceInfo As String = ""
        Dim warnings As Microsoft.Reporting.WinForms.Warning() = Nothing
        Dim streams() As String = Nothing
        Dim renderedBytes() As Byte

        'Attach the embedded report's definition
        localReport.DataSources.Clear()
        localReport.ReportEmbeddedResource = report.ReportEmbeddedResource

        'Change the ReportParameters to their correct value (e.g. radValues.checked)
        localReport.SetParameters(report.ParametersList)

        For Each rds As Microsoft.Reporting.WinForms.ReportDataSource In report.DataSourceList
            localReport.DataSources.Add(rds)
        Next


        'Obtain the actual data for the fields
        'Assign variables based on whether PDF or Excel was chosen.
        If exportOption = ExportOptions.Excel Then

            exportFormat = "Excel"
            ' Passing Nothing for deviceInfo leaves the Excel renderer on its defaults. Render
            ' fills mimeType, encoding, fileNameExtension, streams and warnings.
            renderedBytes = localReport.Render(exportFormat, Nothing, mimeType, encoding, fileNameExtension, streams, warnings)

        Else

            exportFormat = "PDF"

            'The deviceInfo line sets the page margins and page size. The other lines change the page
            'format to portrait and define the page size to A4 (595x842 points, method assumes 72 points = 1 inch)
            deviceInfo = "<DeviceInfo>" &
                        "  <OutputFormat>PDF</OutputFormat>" &
                        "  <PageWidth>210mm</PageWidth>" &
                        "  <PageHeight>297mm</PageHeight>" &
                        "  <MarginTop>11.94mm</MarginTop>" &
                        "  <MarginLeft>11.94mm</MarginLeft>" &
                        "  <MarginRight>11.94mm</MarginRight>" &
                        "  <MarginBottom>11.94mm</MarginBottom>" &
                        "</DeviceInfo>"

            renderedBytes = localReport.Render(exportFormat, deviceInfo, mimeType, encoding, fileNameExtension, streams, warnings)

        End If
        'render report

        Using fs As New System.IO.FileStream(reportsFilepath & Path.DirectorySeparatorChar & report.ReportName & "." & fileNameExtension, System.IO.FileMode.Create)
            ' FileMode.Create replaces any existing file of the same name, which is why the folder
            ' picker warns when the folder already holds files. The extension is the one Render
            ' returned for the chosen format.
            fs.Write(renderedBytes, 0, renderedBytes.Length)
            fs.Flush()
        End Using

        localReport.DataSources.Clear()
        ' Each export builds its own LocalReport, so each one releases its own sandbox app domain
        ' here once its file is written.
        localReport.ReleaseSandboxAppDomain()


    End Sub

    ''' <summary>
    ''' Shows the FolderBrowserDialogue to get the folder to which the report will be saved to, checks to see if its empty (if not
    ''' show a warning message)
    ''' </summary>
    ''' <returns>Returns the folder location in which to save the reports</returns>
    ''' <remarks></remarks>
    Private Function GetReportDirectoryFromUser() As String

        Dim folderBrowser As New Ookii.Dialogs.WinForms.VistaFolderBrowserDialog
        Dim fp As String = Nothing

        ' Returns Nothing when the dialog is dismissed, when the folder is missing, or when the
        ' user declines a non-empty folder.
        If folderBrowser.ShowDialog() = DialogResult.OK Then

            fp = folderBrowser.SelectedPath

            'Check if the filepath exists (Which it really should)
            If Not Directory.Exists(fp) Then
                MessageBox.Show(RM.GetString("pnlReports_FolderDoesNotExistError"))
                fp = Nothing
            End If

            'Check if the filepath's directory contains files or not (otherwise prompt the user for overwrite)
            If fp IsNot Nothing Then
                ' Directory.GetFiles without options lists only files directly in the folder, so
                ' subfolders alone do not trigger the overwrite warning.
                Dim exReports As String() = Directory.GetFiles(fp)
                If exReports IsNot Nothing AndAlso exReports.Length <> 0 Then
                    If MessageBox.Show(RM.GetString("pnlReports_FolderContainsFilesWarning"), RM.GetString("Warning"), MessageBoxButtons.YesNo, MessageBoxIcon.Warning) <> DialogResult.Yes Then
                        fp = Nothing
                    End If
                End If
            End If

        End If

        Return fp

    End Function


    ''' <summary>
    ''' Handles the Mouse_Double_Click event on the treeview, updating the reports window with the current report
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>
    ''' This code makes the assumption that the node-tag contains a report node that can be turned into an IReportGen to generate a new report.
    '''  
    ''' 
    ''' </remarks>
    Private Sub tvwReports_NodeMouseDoubleClick(ByVal sender As Object, ByVal e As TreeNodeAdvMouseEventArgs) Handles tvwReports.NodeMouseDoubleClick

        Try
            Dim retrievedNode = TryCast(e.Node.Tag, EDSL.Controls.Tree.Node)

            If retrievedNode IsNot Nothing Then
                GenerateAndRunReport(retrievedNode)
            End If

        Catch ex As Exception
            'Enable the UI
            MessageBox.Show(FmtStr("pnlReports_ErrorReportGen", ex.Message), RM.GetString("Error1"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' GenerateAndRunReport may already have switched to the progress layout before the
            ' failure, so the report layout is restored here.
            UIChanging(ResizeOptions.displayReport)
        End Try

    End Sub

    ''' <summary>
    ''' The main work done by the BackgoundWorker object
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub reportWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles reportWorker.DoWork

        'Fix Null Ref: Override the Thread's current culture when working in another Thread.

        System.Threading.Thread.CurrentThread.CurrentUICulture = System.Globalization.CultureInfo.GetCultureInfo(DesignDayGlobals.OurLanguage())

        reportData.GenerateReportData(progress)

    End Sub

    ''' <summary>
    ''' Right after the BackgroundWorker has completed
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub reportWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles reportWorker.RunWorkerCompleted

        ' Set to full whether or not generation succeeded.
        ProgressBar1.Value = 100

        ' An exception thrown in DoWork is not raised on the worker thread; it arrives here as
        ' e.Error.
        If e.Error IsNot Nothing Then
            'Generate Error Message
            MessageBox.Show(RM.GetString("bwReports_ErrorDuringReportCreation"), RM.GetString("Error1"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            UIChanging(ResizeOptions.displayReport)

        ElseIf reportData IsNot Nothing Then

            rpvReports.LocalReport.DataSources.Clear()
            ' Clearing the data sources and resetting the viewer before loading the new definition
            ' keeps the previous report's definition and data from carrying over.
            rpvReports.Reset()

            'Create the objects that will handle the data in our report as well as its rendering.
            rpvReports.LocalReport.ReportEmbeddedResource = reportData.ReportEmbeddedResource

            'Change the ReportParameters to their correct value (e.g. radValues.checked)
            rpvReports.LocalReport.SetParameters(reportData.ParametersList)

            For Each rds As Microsoft.Reporting.WinForms.ReportDataSource In reportData.DataSourceList
                rpvReports.LocalReport.DataSources.Add(rds)
            Next

            rpvReports.RefreshReport()

            UIChanging(ResizeOptions.displayReport)

        Else
            UIChanging(ResizeOptions.displayReport)
        End If

        ' Clearing progress marks the panel idle again for ValidatePage.
        reportData = Nothing
        progress = Nothing

    End Sub

    ''' <summary>
    ''' Event which handles the 'click' action on the cancelExport button
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>
    ''' The reason for checking to see if the canceltoken <> nothing is that the '&' key bypasses disabling the controls. As such,
    ''' the reportWorker must be checked to see if it is nothing (if it is then there is no cancelToken in the first place).
    ''' </remarks>
    Private Sub btnCancelExport_Click(sender As Object, e As System.EventArgs) Handles btnCancelExport.Click

        If cancelToken IsNot Nothing AndAlso MessageBox.Show(RM.GetString("pnlReports_CancelReportGeneration"), RM.GetString("Warning"), MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.Yes AndAlso cancelToken IsNot Nothing Then
            cancelToken.Cancel()
            ' Progress is no longer meaningful once cancellation is requested, so the bar switches
            ' to a marquee until the loop stops.
            ProgressBar1.Style = ProgressBarStyle.Marquee

            ProgressBar1.MarqueeAnimationSpeed = 1
            'cancellationFinished will be set to true after an OperationCanceled Exception
        End If

    End Sub


    '~~~~~~~~~~~~~~~ MULTIPROCESSING

    ''' <summary>
    ''' Runs various reports in parallel and exports their values into Excel or PDF files in a Task.Run
    ''' </summary>
    ''' <param name="reportList">A list of reports which will be generated and rendered to Excel or PDF</param>
    ''' <param name="reportsFilepath">The location where the reports will be saved once they are rendered</param>
    ''' <param name="exportOption">A flag holding the export option to save the reports as. We can 'expand' this later.</param>
    ''' <remarks>
    '''   
    ''' </remarks>
    Private Async Function GenerateMultipleReports(ByVal reportList As List(Of IReportGen), ByVal reportsFilepath As String, ByVal exportOption As ExportOptions) As Task

        ' Starts at 1 so each finished report counts itself. With 3 reports the bar reaches 33, 67
        ' and then 100.
        Dim progressCount As Integer = 1

        'cancelToken will be disposed and set to nothing once the exports have stopped.
        'Set it up for use!
        cancelToken = New Threading.CancellationTokenSource
        ' Reset for this run, so a flag from an earlier cancelled export does not carry over.
        cancellationFinished = False

        'Set up the options.
        Dim opt As New ParallelOptions()
        ' SelectedItem holds a string entry such as "4", which is converted to the degree of
        ' parallelism.
        opt.MaxDegreeOfParallelism = cmbCores.SelectedItem
        ' Once the token is cancelled, Parallel.ForEach stops starting new reports and throws
        ' OperationCanceledException. Reports already rendering still finish and write their
        ' files.
        opt.CancellationToken = cancelToken.Token

        'The queue will ultimately hold multiple exceptions.
        Dim exQueue As New Concurrent.ConcurrentQueue(Of Exception)

        'A local method which will handle the queue.
        Dim work = Sub()

                       Try

                           Parallel.ForEach(reportList, opt, Sub(report As IReportGen)

                                                                 'Set the current culture (since that does not propagate to another Thread).
                                                                 System.Threading.Thread.CurrentThread.CurrentUICulture = System.Globalization.CultureInfo.GetCultureInfo(DesignDayGlobals.OurLanguage())

                                                                 GeneratePDFExcelInBackgroundThread(report, exportOption, reportsFilepath)

                                                                 'increment progressCount by 1 (thread safe), keeping the value this report counts as.
                                                                 Dim finishedCount As Integer = Threading.Interlocked.Increment(progressCount) - 1

                                                                 'Report progress
                                                                 progress.Report(Math.Round(finishedCount / reportList.Count * 100, 0))

                                                             End Sub)

                       Catch ex As OperationCanceledException
                           'The cancellation has been handled, so mark cancellationFinished as true.
                           cancellationFinished = True
                       Catch ex As Exception
                           'If an error occurs, then enqueue the error object.
                           exQueue.Enqueue(ex)
                       End Try

                   End Sub


        ' Parallel.ForEach blocks the thread that calls it, so it is started on the thread pool.
        ' That leaves the UI thread free to apply progress updates and handle a Cancel click while
        ' the exports run.
        Dim t As Task = Task.Run(work)

        'Await the results.
        Await t

        'Always dispose the token source once the exports have stopped. This runs on the UI
        'thread, possibly while btnCancelExport_Click's dialog is open, so that handler checks
        'the field again after the dialog.
        cancelToken.Dispose()
        ' With the field cleared, a later Cancel click does nothing, since
        ' btnCancelExport_Click checks for Nothing first.
        cancelToken = Nothing

        'Check if there were any errors generated while the Task was running (which the queue would have collected). If so, then throw a new aggregate exception
        If exQueue.Count > 0 Then
            ' Await resumes on the UI thread, so this exception reaches the Catch in
            ' btnExportReports_Click. A cancelled run leaves the queue empty and ends without a
            ' message.
            Throw New AggregateException(exQueue)
        End If

        progress = Nothing

    End Function

    ''' <summary>
    ''' An Async Sub has no caller to observe its exceptions, so every failure must be handled in
    ''' this Try.
    ''' </summary>
    Private Async Sub btnExportReports_Click(sender As System.Object, e As System.EventArgs) Handles btnExportReports.Click

        Dim reportList As New List(Of IReportGen)

        Try
            If tvwReports.SelectedNodes.Count = 0 Then
                MessageBox.Show(RM.GetString("pnlReports_NoReportsSelectedWarning"), RM.GetString("Warning"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If

            Dim reportsFilepath As String = GetReportDirectoryFromUser()

            'reportsFilepath will be nothing if the user decides the folder is too unsuitable to use :-)
            If reportsFilepath Is Nothing Then
                Return
            End If

            'Otherwise, changes the UI to the 'exporting' mode.
            UIChanging(ResizeOptions.displayProgress)

            'Determine which exportOption was selected (PDF or Excel) and make exportOption equal to that value.
            Dim exportOption As ExportOptions
            If radExcel.Checked = True Then
                exportOption = ExportOptions.Excel
            Else
                exportOption = ExportOptions.PDF
            End If

            'Set up the progress reader hook
            Dim mProgress As New Action(Of Integer)(Sub(x) ProgressBar1.Value = x)
            progress = New Progress(Of Integer)(mProgress)

            For Each selectedNode As TreeNodeAdv In tvwReports.SelectedNodes

                Dim item As Node = TryCast(selectedNode.Tag, EDSL.Controls.Tree.Node)

                Dim report As IReportGen = CreateReportGenObj(item)

                ' Group heading nodes carry no weather data, so CreateReportGenObj returns Nothing
                ' for them and a selected heading is skipped. If only headings are selected the
                ' list is empty and no file is written.
                If report IsNot Nothing Then
                    reportList.Add(report)
                End If
            Next

            'Run the code.
            Await GenerateMultipleReports(reportList, reportsFilepath, exportOption)

        Catch ex As AggregateException

            Dim msg As New StringBuilder

            msg.Append(RM.GetString("pnlReports_ErrorReportGenMulti"))
            msg.Append(Environment.NewLine)
            msg.Append(Environment.NewLine)

            For Each exc As Exception In ex.InnerExceptions
                msg.Append("• " & exc.Message)
                msg.Append(Environment.NewLine)
            Next

            MessageBox.Show(msg.ToString, RM.GetString("Error1"), MessageBoxButtons.OK, MessageBoxIcon.Error)

        Catch ex As Exception
            MessageBox.Show(FmtStr("pnlReports_ErrorReportGen", ex.Message), RM.GetString("Error1"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            UIChanging(ResizeOptions.displayReport)

        Finally
            reportList.Clear()
            progress = Nothing
            ' Runs on every exit, including the early Returns, so the controls are always
            ' re-enabled and the busy flag is cleared.
            UIChanging(ResizeOptions.displayReport)
        End Try


    End Sub

End Class
