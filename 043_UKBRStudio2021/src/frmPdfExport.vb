Imports EDSL.Controls.Tree
Public Class frmPdfExport

    Private proj As UKBRData2021.Project
    Private treeNode As TreeNodeAdv
    Private type As String
    Private count As Integer = 0
    Private rptGen As pnlReports
    ''' <summary>
    ''' Pairs a report generator with the file node it exports.
    ''' </summary>
    Private Class ExportPair
        Public generator As pnlReports
        Public node As FileNode
        ''' <summary>
        ''' Creates a new object with a report generator and a fileNode to export.
        ''' </summary>
        ''' <param name="gen"></param>
        ''' <param name="nod"></param>
        Public Sub New(gen As pnlReports, nod As FileNode)
            generator = gen
            node = nod
        End Sub
    End Class
    ''' <summary>
    ''' Creates a new object
    ''' </summary>
    ''' <param name="_proj">Backstage Project object</param>
    ''' <param name="_node">The node containing the file(s) to be exported</param>
    ''' <param name="_type">"All" if node is the ProjectNode, "Category" if this node is a CategoryNode, "File" if a FileNode</param>
    ''' <param name="_rptGen"></param>
    Public Sub New(_proj As UKBRData2021.Project, _node As TreeNodeAdv, _type As String, _rptGen As pnlReports)
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        proj = _proj
        treeNode = _node
        type = _type
        rptGen = _rptGen


    End Sub

    Private Sub frmPdfExport_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' treeNode.Tag must hold a Node, or DirectCast throws InvalidCastException.
        Dim nod As Node = DirectCast(treeNode.Tag, Node)
        lblCurrent.Text = "Preparing..."
        'Create different objects for threaded export
        rptGen = New pnlReports()
        ' Reports go in a Reports folder under the current run directory, created here when it
        ' does not yet exist.
        If Not System.IO.Directory.Exists(IO.Path.Combine(proj.CurrentRun.RunDirectory, "Reports")) Then
            System.IO.Directory.CreateDirectory(IO.Path.Combine(proj.CurrentRun.RunDirectory, "Reports"))
        End If
        count = 0
        For Each nd As FileNode In nod.Nodes
            If nd.ReportType <> 0 Then count += 1
        Next

        ' ProgressChanged assigns ProgressPercentage straight to Value, so reported values must
        ' lie between 0 and count, or setting Value throws ArgumentOutOfRangeException.
        prog.Maximum = count
        prog.Style = ProgressBarStyle.Continuous

        ' WorkerReportsProgress must stay True, or ReportProgress throws
        ' InvalidOperationException.
        thread = New System.ComponentModel.BackgroundWorker
        thread.WorkerReportsProgress = True
        thread.WorkerSupportsCancellation = True
        ' rptGen is handed over as e.Argument, so DoWork reads it from there.
        thread.RunWorkerAsync(rptGen)
    End Sub

#Region " Worker Thread Stuff "
    Private WithEvents thread As System.ComponentModel.BackgroundWorker

    ''' <summary>
    ''' Occurs on Export Start
    ''' </summary>
    Private Sub thread_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles thread.DoWork

        Dim nod As Node = DirectCast(treeNode.Tag, Node)
        Dim gen As pnlReports = DirectCast(e.Argument, pnlReports)
        Dim cnt As Integer = count
        Dim worker = CType(sender, System.ComponentModel.BackgroundWorker)

        ' Each report of the node is written as "<folder> - <report>" so the building sets' reports of the same
        ' name stay apart.
        Dim done As Integer = 0
        For Each nd As FileNode In nod.Nodes
            If nd.ReportType = 0 Then Continue For
            If worker.CancellationPending Then
                e.Cancel = True
                Exit Sub
            End If
            worker.ReportProgress(done, "Exporting " & nd.Text & " (" & (done + 1) & " of " & cnt & ")")
            gen.Export(nd.BuildingType, nd.ReportType, nd.Tag, IO.Path.Combine(proj.CurrentRun.RunDirectory, "Reports", nod.Text & " - " & nd.Text), type)
            done += 1
        Next
        worker.ReportProgress(done, "Done")
    End Sub

    ''' <summary>
    ''' This runs on the UI thread, so controls are set directly. UserState is expected to hold the
    ''' status text.
    ''' </summary>
    Private Sub thread_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles thread.ProgressChanged
        'I should be used most likely to increment a progress bar
        lblCurrent.Text = CStr(e.UserState)
        prog.Value = e.ProgressPercentage
    End Sub

    ''' <summary>
    ''' The dialog closes whether the work finished, threw or was cancelled.
    ''' </summary>
    Private Sub thread_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles thread.RunWorkerCompleted
        'My use here is to close this Progress Frm and possibly display saving message
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Try
            thread.CancelAsync()
            thread.Dispose()
            thread = Nothing
        Catch ex As Exception
            ' Any exception is only written to the console, so the dialog still closes.
            Console.WriteLine(ex.Message)
        End Try
        Me.Close()
    End Sub
#End Region

#Region " Report Numbers "
    ''' <summary>
    ''' A FileNode's BuildingType: the report group pnlReports.PrepareReport selects on (1 to 3 one
    ''' building set, 4 the comparison of the sets).
    ''' </summary>
    Public Enum BuildingType
        Actual_Building = 1
        Notional_Building = 2
        Reference_Building = 3
        Part_L = 4
    End Enum

    ''' <summary>
    ''' A FileNode's ReportType: the report number PrepareReport selects on within its group (0: no
    ''' report). The document types (BRUKL, EPC, SFP) are opened as files by frmMain and never reach
    ''' PrepareReport.
    ''' </summary>
    Public Enum ReportType
        Cat_U = 1
        Fuel_usage = 2
        Annual_demand = 3
        Annual_consumption = 4
        Monthly_demand = 5
        Monthly_consumption = 6
        Hourly_demand = 7
        Hourly_consumption = 8
        AnnualCO2eEmissions = 9
        Criterion_3_Check = 30
        RenewableSummary = 40
        CO2_Emissions = 3
        Tabular_Results = 6
        BrukL = 201
        BruklPdf = 202
        Bruk_l2 = 203
        BruklErr = 204
        BruklLog = 205
        EquivalentSFP = 206
        EpcDoc = 207
        EpcEPCWPDF = 208
        EpcErr = 209
        EpcLog = 210
        EpcRec = 211
    End Enum

    ''' <summary>
    ''' The project-wide reports, passed as both group and type (PrepareReport's negative numbers).
    ''' </summary>
    Public Enum Constants
        SI_Input_Summary = -1
        SI_System_Summary = -2
        Zone_and_System_Assignments = -3
    End Enum
#End Region

End Class
