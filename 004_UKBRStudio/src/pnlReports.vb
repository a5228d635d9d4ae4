' Hosts a report panel in a three-row table: a zero-height row holding hidden selection controls,
' the report view, and a Back button. Initialise and Export both clear the panel's data sources
' and parameters and call PrepareReport, then either show the report or export it as PDF or XLSX.
' A semaphore and a shared counter make exports run one at a time, and the constructor sets them
' up through ResetSem before any export.
Imports CYDAFEN.ReportGenerator
Imports System.Threading

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class pnlReports
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(pnlReports))
        Me.tlpReports = New System.Windows.Forms.TableLayoutPanel()
        Me.btnReturn = New System.Windows.Forms.Button()
        Me.flpReports = New System.Windows.Forms.FlowLayoutPanel()
        Me.lblRptGroup = New System.Windows.Forms.Label()
        Me.cmbRptGroup = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmbRptType = New System.Windows.Forms.ComboBox()
        Me.btnLighting = New System.Windows.Forms.Button()
        Me.pnlReport = New CYDAFEN.ReportGenerator.pnlMain()
        Me.tlpReports.SuspendLayout()
        Me.flpReports.SuspendLayout()
        Me.SuspendLayout()
        '
        'tlpReports
        '
        Me.tlpReports.ColumnCount = 1
        Me.tlpReports.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpReports.Controls.Add(Me.btnReturn, 0, 2)
        Me.tlpReports.Controls.Add(Me.flpReports, 0, 0)
        Me.tlpReports.Controls.Add(Me.pnlReport, 0, 1)
        Me.tlpReports.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpReports.Location = New System.Drawing.Point(0, 0)
        Me.tlpReports.Name = "tlpReports"
        Me.tlpReports.RowCount = 3
        Me.tlpReports.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 0.0!))
        Me.tlpReports.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpReports.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.tlpReports.Size = New System.Drawing.Size(678, 739)
        Me.tlpReports.TabIndex = 0
        '
        'btnReturn
        '
        Me.btnReturn.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.btnReturn.Image = CType(resources.GetObject("btnReturn.Image"), System.Drawing.Image)
        Me.btnReturn.Location = New System.Drawing.Point(547, 707)
        Me.btnReturn.Name = "btnReturn"
        Me.btnReturn.Size = New System.Drawing.Size(128, 23)
        Me.btnReturn.TabIndex = 0
        Me.btnReturn.Text = "Back"
        Me.btnReturn.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnReturn.UseVisualStyleBackColor = True
        '
        'flpReports
        '
        Me.flpReports.Controls.Add(Me.lblRptGroup)
        Me.flpReports.Controls.Add(Me.cmbRptGroup)
        Me.flpReports.Controls.Add(Me.Label2)
        Me.flpReports.Controls.Add(Me.cmbRptType)
        Me.flpReports.Controls.Add(Me.btnLighting)
        Me.flpReports.Dock = System.Windows.Forms.DockStyle.Fill
        Me.flpReports.Location = New System.Drawing.Point(0, 0)
        Me.flpReports.Margin = New System.Windows.Forms.Padding(0)
        Me.flpReports.Name = "flpReports"
        Me.flpReports.Size = New System.Drawing.Size(678, 1)
        Me.flpReports.TabIndex = 1
        '
        'lblRptGroup
        '
        Me.lblRptGroup.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblRptGroup.AutoSize = True
        Me.lblRptGroup.Location = New System.Drawing.Point(3, 8)
        Me.lblRptGroup.Name = "lblRptGroup"
        Me.lblRptGroup.Size = New System.Drawing.Size(74, 13)
        Me.lblRptGroup.TabIndex = 0
        Me.lblRptGroup.Text = "Report Group:"
        Me.lblRptGroup.Visible = False
        '
        'cmbRptGroup
        '
        Me.cmbRptGroup.FormattingEnabled = True
        Me.cmbRptGroup.Location = New System.Drawing.Point(83, 3)
        Me.cmbRptGroup.Name = "cmbRptGroup"
        Me.cmbRptGroup.Size = New System.Drawing.Size(121, 21)
        Me.cmbRptGroup.TabIndex = 1
        Me.cmbRptGroup.Visible = False
        '
        'Label2
        '
        Me.Label2.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(227, 8)
        Me.Label2.Margin = New System.Windows.Forms.Padding(20, 0, 3, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(34, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Type:"
        Me.Label2.Visible = False
        '
        'cmbRptType
        '
        Me.cmbRptType.FormattingEnabled = True
        Me.cmbRptType.Location = New System.Drawing.Point(267, 3)
        Me.cmbRptType.Name = "cmbRptType"
        Me.cmbRptType.Size = New System.Drawing.Size(120, 21)
        Me.cmbRptType.TabIndex = 3
        Me.cmbRptType.Visible = False
        '
        'btnLighting
        '
        Me.btnLighting.Location = New System.Drawing.Point(440, 3)
        Me.btnLighting.Margin = New System.Windows.Forms.Padding(50, 3, 3, 3)
        Me.btnLighting.Name = "btnLighting"
        Me.btnLighting.Size = New System.Drawing.Size(136, 23)
        Me.btnLighting.TabIndex = 4
        Me.btnLighting.Text = "Reimport Lighting"
        Me.btnLighting.UseVisualStyleBackColor = True
        Me.btnLighting.Visible = False
        '
        'pnlReport
        '
        Me.pnlReport.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlReport.Location = New System.Drawing.Point(3, 3)
        Me.pnlReport.Name = "pnlReport"
        Me.pnlReport.Size = New System.Drawing.Size(672, 693)
        Me.pnlReport.TabIndex = 2
        '
        'pnlReports
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.tlpReports)
        Me.Name = "pnlReports"
        Me.Size = New System.Drawing.Size(678, 739)
        Me.tlpReports.ResumeLayout(False)
        Me.flpReports.ResumeLayout(False)
        Me.flpReports.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tlpReports As TableLayoutPanel
    Friend WithEvents btnReturn As Button
    Friend WithEvents flpReports As FlowLayoutPanel
    Friend WithEvents lblRptGroup As Label
    Friend WithEvents cmbRptGroup As ComboBox
    Friend WithEvents Label2 As Label
    Friend WithEvents cmbRptType As ComboBox
    Friend WithEvents pnlReport As CYDAFEN.ReportGenerator.pnlMain
    Friend WithEvents btnLighting As Button

    Private rptAccess As Semaphore        'Pauses threads
    Public rptThreads As Integer          'Keeps track of the number of threads

    ''' <summary>
    ''' Creates the semaphore for handling multiple export threads
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        ResetSem()
    End Sub

    Public Sub ResetSem()
        ' The semaphore starts with no free slot and holds at most one, so a waiting export goes
        ' on only when DecrementSem releases it.
        rptAccess = New Semaphore(0, 1)
        rptThreads = 0
    End Sub

    Public Sub IncrementSem()
        ' With two exports, the first takes the count to 1 and runs. The second takes it to 2 and
        ' blocks until the first finishes.
        If Interlocked.Increment(rptThreads) > 1 Then
            rptAccess.WaitOne()
        End If
    End Sub

    Public Sub DecrementSem()
        ' The first export's finish drops the count from 2 to 1 and releases the waiter. The last
        ' export drops it to 0 and releases nothing, which keeps the semaphore within its maximum
        ' of one.
        If Interlocked.Decrement(rptThreads) > 0 Then
            rptAccess.Release(1)
        End If
    End Sub

    ''' <summary>
    ''' Returns the layout that holds the reports
    ''' </summary>
    Public ReadOnly Property ReportView() As pnlMain
        Get
            Return pnlReport
        End Get
    End Property

    ''' <summary>
    ''' Initiates the main view screen
    ''' </summary>
    Public Sub Initialise(ByVal group As Integer, ByVal type As Integer, ByVal obj As Object)
        SetReport(group, type, obj)
    End Sub

    ''' <summary>
    ''' Prepares and displays the chosen report
    ''' </summary>
    Private Sub SetReport(ByVal group As Integer, ByVal type As Integer, ByVal obj As Object)
        ' A type of 0 leaves the currently shown report untouched.
        If type = 0 Then Exit Sub    'No report, No Display

        'Set the current report to be presented
        ReportView.ClearDataSources()
        ReportView.ClearParameters()
        PrepareReport(group, type, obj)
        ReportView.ShowReport()
    End Sub

    ''' <summary>
    ''' Cleanly activates the results layout. 
    ''' </summary>
    Public Sub Activate()
        ReportView.SetActive()
    End Sub

    ''' <summary>
    ''' Exports the result set to the chosen type (if requested)
    ''' </summary>
    Public Sub Export(ByVal group As Integer, ByVal type As Integer, ByVal obj As Object, ByVal path As String, ByVal format As String)
        If type = 0 Then Exit Sub    'No report, No Display
        IncrementSem()
        Try

        'Set the report to be exported
        ReportView.ClearDataSources()
        ReportView.ClearParameters()
        PrepareReport(group, type, obj)
        Dim drilldown As Boolean = True
        ' Only this group and type pair is exported to PDF without drilldown.
        If group = 4 And type = 5 Then drilldown = False

        ' Format matching is case-sensitive. Any other value prepares the report but writes no
        ' file.
        Select Case format
            Case "pdf"
                ' The extension is appended here, so the path is expected without one.
                ReportView.ExportReportAsPDF(path & ".pdf", drilldown)
            Case "xls"
                ReportView.ExportReportAsXLS(path & ".xlsx")
        End Select
        Finally
            ' Running in Finally means a failed export still frees the next waiting export.
            DecrementSem()
        End Try
    End Sub

#Region "Event Handlers"
#End Region

End Class
