''' <summary>
''' Wizard page that runs the CBDM calculation on this computer (LocalSimulator) for the included zones of the
''' active document, showing the stage and progress, and unlocks the wizard when all results are in.
''' </summary>
Public Class pnlLocalCalc
    Inherits pnlStageCalcBase

    Friend WithEvents lblStage As New Label With {.Dock = DockStyle.Top, .Height = 30, .Text = "Press Next to start the calculation."}
    Friend WithEvents pbarProgress As New ProgressBar With {.Dock = DockStyle.Top, .Height = 24}
    ''' <summary>
    ''' Set once by RunCalc and never cleared here; WithEvents connects the two handlers below to
    ''' it.
    ''' </summary>
    Private WithEvents simulator As LocalCBDM.LocalSimulator

    Public Sub New()
        Controls.Add(pbarProgress)
        Controls.Add(lblStage)
    End Sub

    Public Overrides Function getDescription() As String
        Return "Calculate the zones' daylight on this computer."
    End Function

    Public Overrides Sub RunCalc()
        ' Once a simulation has been created, further calls do nothing, so the calculation starts
        ' only once per panel.
        If simulator IsNot Nothing Then Return
        ' GUIDs from every include group go into one flat list, and duplicates across groups are
        ' kept.
        Dim included As New List(Of Guid)
        For Each g As IncludeZones In theApp.cbdmData.IncludedZonesGroup
            included.AddRange(g.includedZonesGuids)
        Next
        theApp.cbdmData.WzdData = theApp.WzdData
        theApp.cbdmData.startTime = Now
        simulator = New LocalCBDM.LocalSimulator(New LocalCBDM.LocalSimulatorArgs With {
            .SourceT3D = T3dActiveDoc,
            .StartHour = theApp.WzdData.StartHour,
            .EndHour = theApp.WzdData.EndHour,
            .IncludedZoneGuids = included,
            .CBDMCalculationType = theApp.WzdData.CBDMCalculationType})
        simulator.SimulateAsync(Me)
    End Sub

    ''' <summary>
    ''' BeginInvoke queues the label and bar changes on the panel's UI thread and does not wait for
    ''' them.
    ''' </summary>
    Private Sub simulator_ProgressUpdated(stage As LocalCBDM.SimulationStage, percentage As Double) Handles simulator.ProgressUpdated
        BeginInvoke(Sub()
                        lblStage.Text = stage.ToString()
                        ' ProgressBar.Value throws outside its default 0 to 100 range, so the
                        ' value is clamped first: 104.6 becomes 100 and -3 becomes 0.
                        pbarProgress.Value = CInt(Math.Max(0, Math.Min(100, percentage)))
                    End Sub)
    End Sub

    Private Sub simulator_EverythingFinished() Handles simulator.EverythingFinished
        ' The end time and finished flag are set right away on the event's thread; only the UI
        ' updates are queued.
        theApp.cbdmData.endTime = Now
        bFinishedField = True
        BeginInvoke(Sub()
                        lblStage.Text = "Finished."
                        pbarProgress.Value = 100
                        RaiseUnlockControlsRequest()
                    End Sub)
    End Sub
End Class
