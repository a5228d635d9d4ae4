' Holds daylight calculation settings and a job that runs one calculation on a temporary TAS3D
' document off the UI thread and reports back through events. SimulateAsync creates a message
' interceptor on the control's thread and hands its window handle to SimulateQuasiSync on a worker
' task. The interceptor's completion and progress messages are then forwarded as
' SimulationFinished and ProgressUpdate. IsStarted, IsFinished and SimulationError expose the
' job's state, while IsReserved is only ever set by callers.
Imports System.Windows.Forms

Namespace LocalCBDM


    ''' <summary>
    ''' Public mutable fields whose initialisers act as defaults; SimulateAsync passes the instance
    ''' straight through to SimulateQuasiSync.
    ''' </summary>
    Public Class CommonDaylightCalcSettings

        Public SkyType As TAS3D.DaylightSkyType = TAS3D.DaylightSkyType.DAY_GENERAL_SKY
        Public SkyCloudiness As TAS3D.DaylightSkyCloudiness = TAS3D.DaylightSkyCloudiness.CIE_CLEAR_SKY
        Public SkyAndSun As TAS3D.DaylightSunSky = TAS3D.DaylightSunSky.SKY_AND_SUN
        Public iMinutes As Integer = 30
        Public fGridHeight As Single = 0.7
        Public fGridMargin As Single = 0.5
        Public fGridSize As Single = 0.25
        Public bBuildingGridAngle As Boolean = False
        Public bOmitExternalSurfaces As Boolean = False

        Public Accuracy As TAS3D.DaylightAccuracyType = TAS3D.DaylightAccuracyType.DAY_DAYLIGHT_ACCURACY_AVERAGE

    End Class

    Public Class LocalSimulationOutput

    End Class

    Public Class SimulationJob

        Public Event SimulationFinished()
        Public Event ProgressUpdate(stage As EDSL.Controls.TasDaylightStage, value As Double)
        Public Event ErrorOccured(message As String)

        Private WithEvents _tempTas3DDoc As TempT3DFile = Nothing
        Private WithEvents _interceptor As EDSL.Controls.WinMessageInterceptor = Nothing

        Private _isStarted As Boolean = False
        Private _isFinished As Boolean = False
        Private _isReserved As Boolean = False
        Private _error As System.Exception = Nothing

        Public Sub New(TempTas3DDoc As TempT3DFile)
            _tempTas3DDoc = TempTas3DDoc
        End Sub

        ''' <summary>
        ''' IsStarted is set first, so it stays true even if a later step throws. Both Invoke calls
        ''' block until they run on the control's thread, so the interceptor exists there and its
        ''' handle is read before the task starts. The method returns once the task is queued;
        ''' success is reported by the interceptor's event, not by SimulateQuasiSync returning.
        ''' </summary>
        Public Sub SimulateAsync(control As Control, settings As CommonDaylightCalcSettings, IncludedZones As List(Of Guid))

            _isStarted = True

            Dim tas3dHandle = 0
            control.Invoke(Sub()
                               _interceptor = New EDSL.Controls.WinMessageInterceptor
                           End Sub)
            control.Invoke(Sub()
                               tas3dHandle = _interceptor.Handle
                           End Sub)
            Task.Run(Sub()
                         Try
                             _tempTas3DDoc.SimulateQuasiSync(settings, tas3dHandle, IncludedZones)
                         Catch ex As Exception
                             _error = ex
                             _isFinished = True
                             RaiseEvent ErrorOccured(ex.Message)
                         End Try
                     End Sub)

        End Sub

        ''' <summary>
        ''' IsFinished is set before raising, so handlers already see the finished state.
        ''' </summary>
        Private Sub DaylightCalcFinishedEventHandler() Handles _interceptor.T3DCompleteEvent

            _isFinished = True
            RaiseEvent SimulationFinished()

        End Sub

        Private Sub DaylightErrorEventHandler()

            _error = New Exception("Unknown error occured.")
            _isFinished = True
            RaiseEvent ErrorOccured("Not yet implemented")

        End Sub

        ''' <summary>
        ''' The integer progress is widened to Double for ProgressUpdate.
        ''' </summary>
        Private Sub DaylightProgressEvent(stage As EDSL.Controls.TasDaylightStage, progress As Integer) Handles _interceptor.T3DDaylightProgressEvent
            RaiseEvent ProgressUpdate(stage, progress)
        End Sub

        Public ReadOnly Property IsStarted As Boolean
            Get
                Return _isStarted
            End Get
        End Property

        Public ReadOnly Property IsFinished As Boolean
            Get
                Return _isFinished
            End Get
        End Property

        Public ReadOnly Property SimulationError As Exception
            Get
                Return _error
            End Get
        End Property

        Public ReadOnly Property TempT3DFile As TempT3DFile
            Get
                Return _tempTas3DDoc
            End Get
        End Property

        Public Property IsReserved As Boolean
            Get
                Return _isReserved
            End Get
            Set(value As Boolean)
                _isReserved = value
            End Set
        End Property

        Public Function getHumanReadableJobName() As String

            ' Returns Nothing without a document; otherwise Day 5 and Hour 12 give "Day 5 Hour
            ' 12".
            Return If(_tempTas3DDoc Is Nothing, Nothing, String.Format("Day {0} Hour {1}", _tempTas3DDoc.Day, _tempTas3DDoc.Hour))

        End Function

    End Class

End Namespace
