' Builds a daylight (CBDM) report when the wizard's finish page opens, doing the heavy work on a
' background thread. Initialise locks the wizard's Back button and calls prepareReport, which
' clears the report viewer's data bindings and starts a BackgroundWorker. The worker picks the
' LEED or normal path from the wizard's calculation type. Both paths fill the
' objCBDMSettings.GetSettings object with results and file details, run GenerateTBD, and pass the
' worker to CreateCBDMReport. The completion handler shows either the error message or the report
' at page width.
Imports System.ComponentModel
Imports CYDAFEN.ReportGenerator
Public Class pnlStageFinish

    ''' <summary>
    ''' WithEvents lets the Handles clauses below bind to whichever worker instance is assigned;
    ''' prepareReport creates a new one on each call.
    ''' </summary>
    Private WithEvents worker As BackgroundWorker


    Public Overrides Function Initialise() As Boolean
        Initialise = True

        frmMain.wzdDaylight.LockBackBtn()
        prepareReport()


    End Function
    Public Overrides Function ValidatePage() As Boolean
        ValidatePage = True
    End Function
    Public Property bOutputSpreadsheet As Boolean = True
    Private Function prepareReport() As Boolean

        frmMain.wzdDaylight.LockBackBtn()

        ' Bindings are removed from index 0 until none remain, so nothing from an earlier run
        ' stays bound to the viewer.
        While Me.PnlMain1.ReportViewer.DataBindings.Count > 0
            Me.PnlMain1.ReportViewer.DataBindings.RemoveAt(0)
        End While
        Me.PnlMain1.ReportViewer.Refresh()
        worker = New BackgroundWorker
        ' Needed for progressUpdate to receive ProgressChanged events, because BackgroundWorker
        ' rejects ReportProgress calls while this is False.
        worker.WorkerReportsProgress = True
        worker.RunWorkerAsync()


    End Function

    ''' <summary>
    ''' Runs on the worker thread, so any exception thrown here reaches finishedPreparingReport as
    ''' completedArgs.Error.
    ''' </summary>
    Private Sub prepareReportAsyncBit(sender As Object, e As EventArgs) Handles worker.DoWork
        If theApp.WzdData.CBDMCalculationType = CBDMCalcType.Leed Then
            prepareLEEDReport()

        Else
            prepareNormalCBDMReport()
        End If

    End Sub
    Private Sub prepareLEEDReport()
        objCBDMSettings.GetSettings.TimeFraction = theApp.WzdData.TimeFraction
        Dim i As Integer = 1
        Dim currentCalc As TAS3D.ILW_GroupCalculation
        Dim cal As TAS3D.ILW_GroupCalculation
        Dim calcList As New List(Of TAS3D.ILW_GroupCalculation)
        ' Groups are read from index 1 upward until Nothing comes back. For example, if groups 1
        ' to 3 exist and groups 1 and 3 are LEED_Opt_2_V1, calcList holds two entries and group 3
        ' is the one used.
        While True
            currentCalc = CType(T3dActiveDoc, TAS3D.ITAS3D).GetDaylightCalculationGroup(i)
            If IsNothing(currentCalc) Then
                Exit While
            End If
            Select Case currentCalc.GetKeyword("CalculationType")
                Case "LEED_Opt_2_V1"
                    calcList.Add(currentCalc)
            End Select
            i += 1
        End While




        ' With no matching group, no report is built, yet the worker still completes without an
        ' error.
        If calcList.Count = 0 Then Return
        cal = calcList.Last
        Dim lr As New objLEEDCBDMCalc(CType(cal, TAS3D.WrLW_GroupCalculation), T3dActiveDoc)
        Dim t As objCBDMSettings = objCBDMSettings.GetSettings
        t.t3dDoc = T3dActiveDoc
        For Each c As objLEEDCBDMResult In lr.results
            t.addResult(c)
        Next
        t.WeatherFileName_Field = theApp.WzdData.Weather.Name
        t.T3DFileName_Field = theApp.WzdData.t3dRootPath
        t.FilePath_Field = theApp.WzdData.t3dRootPath
        t.DateCreated_Field = DateTime.Now
        ' The LEED path shows surfaces in its images, while the normal path shows the thermostat
        ' display.
        t.AutomaticImageOption = EDSL.Controls.TasDrawZones.ZoneResultDisplays.Surfaces
        t.tbdGen = New objTBDGen(T3dActiveDoc)
        t.tbdGen.GenerateTBD(openMode.nightVent, False)
        Me.PnlMain1.SetReportType(reportEnums.ReportType.CBDM)
        objCBDMReportCode.CreateCBDMReport(Me.worker)


    End Sub
    Private Sub prepareNormalCBDMReport()

        Dim cbdmResults As New List(Of objNormalCBDMResult)
        Dim surfProps As New List(Of objZoneSurfaceProperties)

        objCBDMSettings.GetSettings.TimeFraction = theApp.WzdData.TimeFraction

        ' Only CBDM data set 0 is read, and its calculations are indexed from 0, unlike the
        ' 1-based group scan above.
        Dim CBDMData As TAS3D.WrCBDM_Data = CType(CType(T3dActiveDoc, TAS3D.ITAS3D).GetCBDMData(0), TAS3D.WrCBDM_Data)
        Dim calcs As List(Of TAS3D.WrCBDM_Calc) = getCalcs(CBDMData)
        ' getCalcs returns Nothing both for missing data and for zero calculations, so one check
        ' skips the report in either case.
        If Not IsNothing(calcs) Then
            Dim currentCalc As TAS3D.WrCBDM_Calc = calcs.Last
            Dim lr As New objNormalCBDMCalc(currentCalc, T3dActiveDoc)
            Dim t As objCBDMSettings = objCBDMSettings.GetSettings
            t.t3dDoc = T3dActiveDoc
            For Each c As objNormalCBDMResult In lr.results
                t.addResult(c)
            Next

            t.WeatherFileName_Field = theApp.WzdData.Weather.Name
            t.T3DFileName_Field = theApp.WzdData.t3dRootPath
            t.FilePath_Field = theApp.WzdData.t3dRootPath
            t.DateCreated_Field = DateTime.Now
            t.AutomaticImageOption = EDSL.Controls.TasDrawZones.ZoneResultDisplays.Thermostat
            t.tbdGen = New objTBDGen(T3dActiveDoc)
            t.tbdGen.GenerateTBD(openMode.nightVent, False)
            Me.PnlMain1.SetReportType(reportEnums.ReportType.CBDM)
            objCBDMReportCode.CreateCBDMReport(Me.worker)

        End If
    End Sub
    Private Sub finishedPreparingReport(sender As Object, e As EventArgs) Handles worker.RunWorkerCompleted
        ' DirectCast is used because the handler is declared with plain EventArgs.
        Dim completedArgs As RunWorkerCompletedEventArgs = DirectCast(e, RunWorkerCompletedEventArgs)
        If completedArgs.Error IsNot Nothing Then
            Me.StatusStrip1.Visible = False
            System.Windows.Forms.MessageBox.Show(completedArgs.Error.Message)
            Return
        End If
        Me.PnlMain1.ShowReport()
        Me.PnlMain1.ReportViewer.ZoomMode = Microsoft.Reporting.WinForms.ZoomMode.PageWidth
        Me.StatusStrip1.Visible = False
    End Sub
    Private Sub progressUpdate(sender As Object, e As ProgressChangedEventArgs) Handles worker.ProgressChanged
        ' ProgressChanged is raised on the thread that started the worker, so the bar can be set
        ' here directly.
        Me.pbar.ProgressBar.Value = e.ProgressPercentage
    End Sub

    Private Function getCalcs(cbdmData As TAS3D.WrCBDM_Data) As List(Of TAS3D.WrCBDM_Calc)
        If IsNothing(cbdmData) Then Return Nothing
        Dim n As Integer = 0
        Dim calc As TAS3D.WrCBDM_Calc = Nothing
        Dim calcs As New List(Of TAS3D.WrCBDM_Calc)

        While True
            calc = CType(cbdmData.GetCBDM_Calc(n), TAS3D.WrCBDM_Calc)
            If IsNothing(calc) Then
                Exit While
            End If
            calcs.Add(calc)
            n += 1
        End While

        ' Returning Nothing instead of an empty list is what prepareNormalCBDMReport's IsNothing
        ' check relies on.
        If calcs.Count > 0 Then
            Return calcs
        Else
            Return Nothing
        End If
    End Function


End Class
