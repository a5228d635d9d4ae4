Public Class workerNode
    Inherits EDSL.Controls.Tree.Node 'modified class for a custom node, base class is present in dll mentioned beforehand
    Public Enum iconState
        Included = 0
        Excluded = 1
        Errored = 2
        RecentlyAdded = 3
    End Enum
    Private NameField As String
    Private statusField As TasPeerWCFComm.TasPeerWCFComm.WorkerState = TasPeerWCFComm.TasPeerWCFComm.WorkerState.Validating
    Private totalJobsField As Integer
    Private currentJobProgressField As Integer
    Public workerNumber As Integer = 0 'keeps count of current # of cores in this pc
    Public currentDaylightStage As Integer = 0 'counter to refresh current progress value
    Private enable As Boolean = False 'used to disable progress updation
    Dim imglstNodeIcons As ImageList = Nothing
    Public workerIDField As Guid = Nothing

    Private myIconField As Image = Nothing
    Private Shared ReadOnly progressImageField As Image = New Bitmap(1, 1) 'dummy image

    Private iconStateField As iconState
    Public Sub New(workersNumber As Integer, nodeicons As ImageList, workerID As Guid)
        Me.workerNumber = workersNumber
        Me.imglstNodeIcons = nodeicons
        Me.workerIDField = workerID
        ' Every worker starts as Included until setIcon is called again.
        Me.setIcon(iconState.Included)
    End Sub
    Public Property Name As String
        Set(value As String)
            Me.NameField = value
        End Set
        Get
            Return Me.NameField
        End Get
    End Property
    Public Property Status As TasPeerWCFComm.TasPeerWCFComm.WorkerState
        Set(value As TasPeerWCFComm.TasPeerWCFComm.WorkerState)
            statusField = value
        End Set
        Get
            Return statusField
        End Get
    End Property
    Property TotalJobs As Integer
        Set(value As Integer)
            totalJobsField = value
        End Set
        Get
            Return totalJobsField
        End Get
    End Property

    ''' <summary>
    ''' computerNode.RefreshProgress reads this as a percentage and divides the sum by 100 per
    ''' worker.
    ''' </summary>
    Public Property ProgressText As Integer
        Set(value As Integer) 'set value for current job progress percentage
            ' A value of 100 stops updates, so 100 itself is never stored and the last earlier
            ' value stays. A later value of 0 or more, other than 100, turns storing back on.
            If value >= 0 And value <> 100 Then
                enable = True
            End If
            If value = 100 Then
                enable = False 'Once job completes, disable this nodes progress until it starts processing a job again
            End If
            If enable Then
                currentJobProgressField = value

            End If
        End Set
        Get
            Return currentJobProgressField
        End Get
    End Property
    Public ReadOnly Property Progress As Image
        Get
            ' Returns the same shared 1 by 1 bitmap on every read.
            Return progressImageField
        End Get
    End Property
    Public ReadOnly Property myIcon() As Object
        Get
            Return myIconField
        End Get
    End Property
    ''' <summary>
    ''' The node icon list needs at least 9 images, because index 8 is used.
    ''' </summary>
    Public Sub setIcon(ByVal istate As iconState)
        ' Stored before the switch, so IconName reports Errored even though Errored has no case
        ' and the previous icon stays.
        iconStateField = istate
        Select Case istate
            Case iconState.Excluded
                myIconField = imglstNodeIcons.Images(2)
            Case iconState.Included
                myIconField = imglstNodeIcons.Images(1)
            Case iconState.RecentlyAdded
                myIconField = imglstNodeIcons.Images(8)
        End Select
    End Sub

    Public ReadOnly Property IconName As iconState
        Get
            Return iconStateField
        End Get
    End Property

End Class
