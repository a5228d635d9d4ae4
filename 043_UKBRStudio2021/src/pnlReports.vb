' Fills a report viewer using report generators picked by a group number and a type number, then
' either shows the result on screen or exports it to a PDF or XLSX file. SetReport and Export
' follow the same order: clear the viewer's data sources and parameters, let PrepareReport have
' one generator fill it, then display or write it. Export wraps that work in IncrementSem and
' DecrementSem, which share a counter and a semaphore so that one export at a time uses the single
' viewer while later callers block. The constructor calls ResetSem, so the semaphore exists before
' any export.
Imports System.Threading
Imports CYDAFEN.ReportGenerator
Imports UKBRData2021

Public Class pnlReports

    ''' <summary>
    ''' Created with no free slot and a maximum of one, so a waiting caller only gets through when a
    ''' finishing export releases it.
    ''' </summary>
    Private rptAccess As Semaphore
    ''' <summary>
    ''' Counts exports that have entered and not yet finished, including the running one; it is
    ''' changed only through Interlocked.
    ''' </summary>
    Public rptThreads As Integer

    ''' <summary>
    ''' Gives a fresh semaphore and a zero count, which IncrementSem and DecrementSem both depend
    ''' on.
    ''' </summary>
    Public Sub ResetSem()
        rptAccess = New Semaphore(0, 1)
        rptThreads = 0
    End Sub

    Public Sub IncrementSem()
        ' For example, the first caller moves the count from 0 to 1 and goes on, while a second
        ' caller moves it from 1 to 2 and blocks until a release.
        If Interlocked.Increment(rptThreads) > 1 Then
            rptAccess.WaitOne()
        End If
    End Sub

    Public Sub DecrementSem()
        ' A count still above zero after the decrement means another caller is waiting, so one
        ' slot is released to wake it; going from 1 to 0 releases nothing.
        If Interlocked.Decrement(rptThreads) > 0 Then
            rptAccess.Release(1)
        End If
    End Sub

    Public Sub New()
        InitializeComponent()
        ResetSem()
    End Sub


    Public ReadOnly Property ReportView() As pnlMain
        Get
            Return pnlReport
        End Get
    End Property

    Public Sub Initialise(ByVal group As Integer, ByVal type As Integer, ByVal obj As Object)
        SetReport(group, type, obj)
    End Sub

    Private Sub SetReport(ByVal group As Integer, ByVal type As Integer, ByVal obj As Object)
        ' Type 0 means no report, so the viewer is left as it was.
        If type <> 0 Then
            ' Clearing first keeps data sources and parameters from the previous report out of the
            ' new one.
            ReportView.ClearDataSources()
            ReportView.ClearParameters()

            PrepareReport(group, type, obj)

            ReportView.ShowReport()
        End If
    End Sub

    Public Sub Activate()
        ReportView.SetActive()

    End Sub


    ''' <summary>
    ''' The path is given without an extension; "pdf" adds ".pdf" and "xls" adds ".xlsx". Any other
    ''' format still prepares the report but writes no file.
    ''' </summary>
    Public Sub Export(ByVal group As Integer, ByVal type As Integer, ByVal obj As Object, ByVal path As String, ByVal format As String)
        If type = 0 Then
            Return
        End If

        IncrementSem()
        ' The Finally block decrements the count even if generation or export throws, so a waiting
        ' export is still released.
        Try

        ReportView.ClearDataSources()
        ReportView.ClearParameters()

        PrepareReport(group, type, obj)

        Dim fitToSinglePage As Boolean = True
        ' Group 4 type 5 is the report built by AuxReportGenerator; it is the one export not
        ' fitted to a single PDF page.
        If (group = 4) And (type = 5) Then
            fitToSinglePage = False
        End If

        Select Case format
            Case "pdf"
                ReportView.ExportReportAsPDF(path & ".pdf", fitToSinglePage)
            Case "xls"
                ReportView.ExportReportAsXLS(path & ".xlsx")

        End Select

        Finally
            DecrementSem()
        End Try

    End Sub

    ''' <summary>
    ''' Two separate Select blocks run in turn. Negative types build project reports whatever the
    ''' group is, and they match no case in the second block. Positive types pick a generator by
    ''' group, then by type.
    ''' </summary>
    Private Sub PrepareReport(ByVal group As Integer, ByVal type As Integer, ByVal obj As Object)
        pnlReport.SetActive()

        Select Case type
            Case -1
                ' This conversion throws if obj is not a Project.
                Dim proj As Project = obj

                Dim rptgen As New InputSummaryReportGenerator(ReportView)
                rptgen.GenerateInputSummaryReport(proj)

            Case -2
                Dim proj As Project = obj
                Dim rptgen As New SystemSummaryReportGenerator(ReportView)
                rptgen.GenerateSystemSummaryReport(proj)

            Case -3
                Dim proj As Project = obj
                Dim rptgen As New ZonesAndSystemsAssignReportGen(ReportView)

                rptgen.GenerateZonesAndSystemsAssignmentReport(proj)

        End Select

        Dim run As Run = Nothing
        ' TryCast gives Nothing when obj is a Project or any other non-Run object, so the
        ' run-based generators then receive Nothing.
        run = TryCast(obj, Run)

        Select Case group
            ' Groups 1 to 3 share the same generators and pass the group on to them.
            Case 1, 2, 3
                Select Case type
                    ' Types 3 and 5 make identical calls, as do types 4 and 6; only the type
                    ' number tells them apart.
                    Case 1
                        Dim rptgen As New CategoryUseageReportGenerator(ReportView)
                        rptgen.GenerateCategoryUseageReport(group, run)
                    Case 2
                        Dim rptgen As New FuelUseReportGenerator(ReportView)
                        rptgen.GenerateFuelUseReport(group, run)
                    Case 3
                        Dim rptgen As New PeriodicConsumptionAndDemandReportGenerator(ReportView)
                        rptgen.GeneratePeriodicDemandReport(group, run, ResultTimeStepType.Monthly)
                    Case 4
                        Dim rptgen As New PeriodicConsumptionAndDemandReportGenerator(ReportView)
                        rptgen.GeneratePeriodicConsumptionReport(group, run, ResultTimeStepType.Monthly)
                    Case 5
                        Dim rptgen As New PeriodicConsumptionAndDemandReportGenerator(ReportView)
                        rptgen.GeneratePeriodicDemandReport(group, run, ResultTimeStepType.Monthly)
                    Case 6
                        Dim rptgen As New PeriodicConsumptionAndDemandReportGenerator(ReportView)
                        rptgen.GeneratePeriodicConsumptionReport(group, run, ResultTimeStepType.Monthly)
                    Case 7
                        Dim rptgen As New PeriodicConsumptionAndDemandReportGenerator(ReportView)
                        ' Types 7 and 8 use hourly steps where types 3 to 6 use monthly ones.
                        rptgen.GeneratePeriodicDemandReport(group, run, ResultTimeStepType.Hourly)
                    Case 8
                        Dim rptgen As New PeriodicConsumptionAndDemandReportGenerator(ReportView)
                        rptgen.GeneratePeriodicConsumptionReport(group, run, ResultTimeStepType.Hourly)
                    Case 9
                        Dim rptgen As New AnnualCO2ReportGenerator(ReportView)
                        rptgen.GenerateAnnualCO2Report(group, run)
                    Case 30
                        Dim proj As Project = obj
                        Dim rptgen As New SolarGainReportGenerator(ReportView)
                        rptgen.GenerateSolarGainReport(proj)
                    Case 40
                        Dim rptgen As New RenewablesReportGenerator(ReportView)
                        rptgen.GenerateRenewablesReport(group, run)
                    Case 50
                        Dim rptgen As New AnnualPrimaryEnergyReportGenerator(ReportView)
                        rptgen.GenerateAnnualPrimaryEnergyReport(group, run)
                    Case 51
                        Dim rptgen As New PeriodicConsumptionAndDemandReportGenerator(ReportView)
                        rptgen.GeneratePeriodicCO2Report(group, run, ResultTimeStepType.Monthly)
                    Case 52
                        Dim rptgen As New PeriodicConsumptionAndDemandReportGenerator(ReportView)
                        rptgen.GeneratePeriodicPEReport(group, run, ResultTimeStepType.Monthly)
                End Select
            ' Most group 4 generators take only the run; the tabular one also takes the group.
            ' Type 4 has no case here, so it leaves the viewer empty.
            Case 4
                Select Case type
                    Case 1
                        Dim rptgen As New AnnualConsumptionComparisonReportGenerator(ReportView)
                        rptgen.GenerateAnnualConsumptionComparisonReport(run)
                    Case 2
                        Dim rptgen As New FuelComparisionReportGenerator(ReportView)
                        rptgen.GenerateFuelComparisionReport(run)
                    Case 3
                        Dim rptgen As New EmissionsComparisonReport(ReportView)
                        rptgen.GenerateEmissionsComparisonReport(run)
                    Case 5
                        Dim rptgen As New AuxReportGenerator(ReportView)
                        rptgen.GenerateAuxiliaryCalculationReport(run)
                    Case 6
                        Dim rptgen As New TabularComparisonReport(ReportView)
                        rptgen.GenerateTabularComparisonReport(group, run)
                    Case 7
                        Dim rptgen As New ComparisonReportGenerator(ReportView)
                        rptgen.GenerateComparisonReport(run)
                    Case 8
                        Dim rptgen As New PrimaryEnergyComparisonReport(ReportView)
                        rptgen.GeneratePrimaryEnergyComparisonReport(run)
                End Select

        End Select

    End Sub

    Private Sub btnReturn_Click(sender As Object, e As EventArgs) Handles btnReturn.Click
        My.Forms.frmMain.SetMainView(ViewType.Wizard)
    End Sub

    Private Sub btnLighting_Click(sender As Object, e As EventArgs) Handles btnLighting.Click
        ' RetrieveTSDData runs on the current run's file set before the group 1 type 1 report is
        ' built from that run.
        frmMain.myProject.CurrentRun.ActualFileSet.RetrieveTSDData(Nothing)
        SetReport(1, 1, frmMain.myProject.CurrentRun)
    End Sub
End Class
