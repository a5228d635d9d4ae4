''' <summary>
''' Represents one computer in the tree and aggregates the workerNode children kept in
''' workerNodeCollection. The first instance copies the progress ImageList into a shared list, so
''' every computer node picks its progress bar from the same images. RefreshProgress averages the
''' workers' ProgressText values, picks one of 17 images from that average, and stores the summed
''' TotalJobs as PendingJobs. refreshIcon looks up each worker's state in a dictionary keyed by its
''' workerIDField and chooses the node icon from those states.
''' </summary>
Public Class computerNode
    Inherits EDSL.Controls.Tree.Node
    'this node represents a computer (computer running TasPeerIST instance) on the tree
    Public Enum iconState
        DefaultState = 0
        ModifiedState = 1
        AllExcluded = 2
        ErrorState = 3
        NewState = 4
    End Enum
    Private NameField As String
    Private Shared ProgListField As New List(Of Image) 'list of progress bitmap images
    Private ProgressField As Image
    Private incrementCounterField As Integer
    Private pendingJobsField As Integer = 0
    Dim imglstNodeIcons As ImageList = Nothing

    Private myIconField As Image = Nothing

    Public workerNodeCollection As Collection


    Public Sub New(name As String, prog As ImageList, ByVal nodeIcons As ImageList)
        Me.NameField = name
        workerNodeCollection = New Collection
        ' The shared list is filled only once, so ImageLists passed to later constructors are
        ' ignored.
        If ProgListField.Count = 0 Then
            For index As Integer = 0 To prog.Images.Count - 1     ' copy 17 progress bitmaps into local list
                ProgListField.Add(prog.Images(index))
            Next
        End If
        ProgressField = ProgListField(0) 'initially set progress bitmap to the empty ones at list index 0 
        imglstNodeIcons = nodeIcons
        'setting node's default icon
        Me.setIcon(iconState.DefaultState)
    End Sub
    Public Property Name As String
        Set(value As String)
            Me.NameField = value
        End Set
        Get
            Return Me.NameField
        End Get
    End Property
    Public Sub SetProgImgIndex(ByVal index As Integer)
        'chooses correct image from list of progress bitmaps
        If index >= 0 And index <= 16 Then
            Me.ProgressField = ProgListField(index)
        End If
    End Sub
    Public ReadOnly Property Progress As Image
        Get
            Return ProgressField
        End Get
    End Property
    Public Property PendingJobs As Integer
        Get
            Return pendingJobsField
        End Get
        Set(value As Integer)
            pendingJobsField = value
        End Set
    End Property
    Public ReadOnly Property myIcon() As Object
        Get
            Return myIconField
        End Get
    End Property
    Public Sub RefreshProgress()
        Dim total As Integer = 0
        Dim progress As Single = 0
        Dim sumJobs As Integer = 0
        For Each worker As workerNode In workerNodeCollection
            total = total + worker.ProgressText()
            sumJobs += worker.TotalJobs
        Next
        ' For example, workers at 50 and 100 give 150 / 200 = 0.75, so the index is CInt(11.25) =
        ' 11. Only an average of exactly 1 reaches index 15 or 16.
        progress = total / (100 * workerNodeCollection.Count) 'avg progress % calculation
        If progress = 1 And sumJobs <> 0 Then
            SetProgImgIndex(15) 'sets the full bitmap

        ElseIf progress = 1 And sumJobs = 0 Then
            SetProgImgIndex(16)
        Else
            SetProgImgIndex(CInt(progress * 15)) 'intermediate index chosen
        End If
        ' This overwrites any value set through the PendingJobs property.
        pendingJobsField = sumJobs
    End Sub
    ''' <summary>
    ''' Each state maps to a fixed image index (0, 5, 6, 4, 7), so nodeIcons must hold at least
    ''' eight images.
    ''' </summary>
    Public Sub setIcon(istate As iconState)
        Select Case istate
            Case iconState.DefaultState
                myIconField = imglstNodeIcons.Images(0)
            Case iconState.ModifiedState
                myIconField = imglstNodeIcons.Images(5)
            Case iconState.AllExcluded
                myIconField = imglstNodeIcons.Images(6)
            Case iconState.ErrorState
                myIconField = imglstNodeIcons.Images(4)
            Case iconState.NewState
                myIconField = imglstNodeIcons.Images(7)
        End Select
    End Sub
    Public Sub refreshIcon(_workers As Dictionary(Of Guid, TasPeerWCFComm.TasPeerWCFComm.WorkerStatus))

        Dim excludedNodes As Integer = 0
        Dim newNodes As Integer = 0
        For Each worker As workerNode In workerNodeCollection
            ' Each worker's ID must be a key in _workers, because the dictionary indexer throws on
            ' a missing key. Only excluded workers are checked for RecentlyAdded.
            If _workers(worker.workerIDField).State = TasPeerWCFComm.TasPeerWCFComm.WorkerState.Excluded Then
                excludedNodes += 1
                If worker.IconName = workerNode.iconState.RecentlyAdded Then newNodes += 1
            End If
        Next
        ' An empty collection also matches here, because 0 equals 0, and gives AllExcluded.
        If excludedNodes = workerNodeCollection.Count Then
            Me.setIcon(iconState.AllExcluded)
        ElseIf excludedNodes > 0 Then
            Me.setIcon(iconState.ModifiedState)
        Else
            Me.setIcon(iconState.DefaultState)
        End If

        ' This is checked last, so NewState overrides whichever icon was chosen above.
        If newNodes > 0 Then
            Me.setIcon(iconState.NewState)

        End If
    End Sub
End Class
