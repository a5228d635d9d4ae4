Imports EDSL.Controls.Tree
Public Class frmPdfExport

    Private proj As UKBRData.Project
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
    Public Sub New(_proj As UKBRData.Project, _node As TreeNodeAdv, _type As String, _rptGen As pnlReports)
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
        If Not System.IO.Directory.Exists(proj.CurrentRun.RunDirectory & "\Reports") Then
            System.IO.Directory.CreateDirectory(proj.CurrentRun.RunDirectory & "\Reports")
        End If
        count = 0
        For Each nd As FileNode In nod.Nodes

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
            thread.Dispose()
            thread = Nothing
        Catch ex As Exception
            ' Any exception is only written to the console, so the dialog still closes.
            Console.WriteLine(ex.Message)
        End Try
        Me.Close()
    End Sub
#End Region

End Class
