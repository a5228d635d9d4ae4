' Tree node that shows one simulation job's status text and progress. It listens to the job's
' ProgressUpdate event (stage plus value) and to its TempT3DFile's NonLightworksProgressMessage
' event. Each handler stores the new state and raises FieldsUpdatedEvent so listeners can refresh.
Imports TAS3D
Imports EDSL.Controls

Public Class TaskNode
    Inherits Tree.Node
    Public Sub New(job As LocalCBDM.SimulationJob)
        _jobField = job
        ' Attached by hand rather than by Handles because the event belongs to the job's
        ' TempT3DFile, so the job and its TempT3DFile must already exist when the node is built.
        AddHandler _jobField.TempT3DFile.NonLightworksProgressMessage, AddressOf nonLightworksProgressUpdate
    End Sub

    'creates a user friendly name for the task
    Public ReadOnly Property TaskName As String
        Get
            If _jobField.TempT3DFile.IsDiffuse Then
                Return "Diffuse"
            Else
                Return String.Format("Day {0} Hour {1}", _jobField.TempT3DFile.Day, _jobField.TempT3DFile.Hour)
            End If
        End Get
    End Property

    Private WithEvents _jobField As LocalCBDM.SimulationJob 'the simualtion job this task uses, should already have a temp file
    Private _statusMessage As String
    Private _progressValue As Double

    'user friendly
    Public ReadOnly Property Status As String
        Get
            Return _statusMessage
        End Get
    End Property

    Public ReadOnly Property Progress As Double
        Get
            Return _progressValue
        End Get
    End Property

    'allows external objects to register to update events
    Public Event FieldsUpdatedEvent()

    Private Sub progressUpdatedHandler(stage As TasDaylightStage, value As Double) Handles _jobField.ProgressUpdate
        _statusMessage = EnumHelper.GetEnumDescription(stage)
        ' Only the completed stage at exactly 100 shows "Finished."; a completed stage below 100
        ' keeps the enum description.
        If stage = TasDaylightStage.TasDaylightCompleted AndAlso value = 100 Then
            _statusMessage = "Finished."
        End If
        _progressValue = value
        RaiseEvent FieldsUpdatedEvent()
    End Sub

    ''' <summary>
    ''' Changes only the text, so Progress keeps the last value from ProgressUpdate.
    ''' </summary>
    Private Sub nonLightworksProgressUpdate(message As String)
        _statusMessage = message
        RaiseEvent FieldsUpdatedEvent()
    End Sub

    Public Function getDebugStatusString() As String
        Return String.Format("{0} started: {1} reserved: {2} finished: {3}", _jobField.getHumanReadableJobName(), _jobField.IsStarted, _jobField.IsReserved, _jobField.IsFinished)
    End Function

    ''' <summary>
    ''' Typed as Object, so callers must cast it back to LocalCBDM.SimulationJob to use job members.
    ''' </summary>
    Public ReadOnly Property SimulationJob As Object
        Get
            Return _jobField
        End Get
    End Property
End Class
