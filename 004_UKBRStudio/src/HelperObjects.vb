' Supports a generation panel's task tree. Each generationNode carries a name, an icon, a state
' shown as text, and a progress image chosen by index 0–16 from an ImageList. When a node's index
' changes, it swaps its image and asks its parent node to reset its own index to the average of
' its children's indices. That step repeats up the ancestors, and each change invalidates the
' panel's tvwTasks so it repaints. The enums list building kinds, tasks, prerequisite bit flags
' and output message kinds, and OutputNode tags a TreeNode with a building, a task and a source
' set.
Option Explicit On

Imports UKBRData
Imports EDSL.Controls.Tree
Public Module HelperObjects

    Public Class generationNode
        Inherits Node


        Private incrementCounterField As Integer
        ''' <summary>
        ''' Index of the current progress image. It starts at 0, matching the Images(0) picked in
        ''' the constructor.
        ''' </summary>
        Private countField As Integer

        Private parentFormField As pnlGeneration
        Public ReadOnly Property ParentForm() As pnlGeneration
            Get
                Return parentFormField
            End Get
        End Property
        ''' <summary>
        ''' A new node starts Queued with progress index 0. prog must hold at least one image,
        ''' because Images.Item(0) is read here.
        ''' </summary>
        Public Sub New(ByVal name As String, ByVal icon As Drawing.Image, ByVal prog As ImageList, ByVal parent As pnlGeneration)

            ' create a single blank icon if execution in automated test environment
            If frmMain.AutomatedTest = True AndAlso prog.Images.Count = 0 Then
                Dim dummyIcons As New Bitmap(10, 10)
                Using g As Graphics = Graphics.FromImage(dummyIcons)
                    Dim r As Rectangle = New Rectangle(0, 0, 10, 10)
                    g.FillRectangle(Brushes.White, r)
                End Using
                ' Adds 17 blank images to the shared list, covering every index SetProgImgIndex
                ' accepts (0–16).
                For a = 0 To 16
                    prog.Images.Add(dummyIcons)
                Next
            End If

            NameField = name
            MyBase.Image = icon
            StateField = GenerationState.Queued
            ProgListField = prog
            progressField = ProgListField.Images.Item(0)
            parentFormField = parent
            incrementCounterField = 0
        End Sub
        Private NameField As String
        Public Property Name() As String
            Get
                Return NameField
            End Get
            Set(ByVal Value As String)
                NameField = Value
            End Set
        End Property
        Private StateField As GenerationState
        Private ProgListField As ImageList
        Private progressField As Image
        Private CustomStateField As String
        ''' <summary>
        ''' Display text for the state. Custom returns the message stored by SetCustomState.
        ''' CannotProceed has no case, so it shows as an empty string.
        ''' </summary>
        Public ReadOnly Property [State]() As String
            Get
                Dim stateText As String = ""
                Select Case StateField
                    Case HelperObjects.GenerationState.None
                        stateText = ""
                    Case HelperObjects.GenerationState.Idle
                        stateText = "Idle"
                    Case HelperObjects.GenerationState.Ready
                        stateText = "Ready"
                    Case HelperObjects.GenerationState.Queued
                        stateText = "Queued"
                    Case HelperObjects.GenerationState.InProgress
                        stateText = "In Progress..."
                    Case HelperObjects.GenerationState.Completed
                        stateText = "Completed"
                    Case HelperObjects.GenerationState.Cancelled
                        stateText = "Cancelled"
                    Case HelperObjects.GenerationState.Errored
                        stateText = "Error!"
                    Case HelperObjects.GenerationState.Custom
                        stateText = CustomStateField
                End Select
                Return stateText
            End Get
        End Property
        Public ReadOnly Property StateEnum() As GenerationState
            Get
                Return StateField
            End Get
        End Property
        ''' <summary>
        ''' Invalidating the parent panel's tree makes the new state text repaint. ParentForm must
        ''' be set, or this throws.
        ''' </summary>
        Public Sub SetState(ByVal newState As GenerationState)
            StateField = newState
            ParentForm.tvwTasks.Invalidate()
        End Sub
        Public Sub SetCustomState(ByVal message As String)
            StateField = HelperObjects.GenerationState.Custom
            CustomStateField = message
            ParentForm.tvwTasks.Invalidate()
        End Sub

        ''' <summary>
        ''' An index outside 0–16 is ignored. An unchanged index does nothing, so there is no
        ''' repaint and no parent recompute, which also ends the upward chain once an average stops
        ''' changing.
        ''' </summary>
        Public Sub SetProgImgIndex(ByVal index As Integer)
            If index < 0 Or index > 16 Then
                Exit Sub
            End If

            If index = countField Then
                'theres no change compared to the existing one. So dont invalidate()
            ElseIf index <> countField Then
                countField = index
                progressField = ProgListField.Images.Item(index)
                IncrementParent()
                ParentForm.tvwTasks.Invalidate()
            End If
        End Sub

        Public ReadOnly Property Progress() As Image
            Get
                Return progressField
            End Get
        End Property

        ''' <summary>
        ''' Any exception, such as when Parent is Nothing or is not a generationNode, is swallowed,
        ''' so top-level nodes simply stop the chain.
        ''' </summary>
        Private Sub IncrementParent()
            Try
                Dim parentNode As generationNode = Me.Parent
                parentNode.Increment()
            Catch ex As Exception

            End Try
        End Sub
        ''' <summary>
        ''' Sets this node's progress to the mean of its children's indices. This is only reached
        ''' from a child, so Nodes holds at least one entry.
        ''' </summary>
        Public Sub Increment()
            Dim sum As Integer = 0
            For Each nd As generationNode In Nodes
                sum += nd.countField
            Next

            ' This is Double division stored into an Integer, so it rounds half to even. For
            ' example, children at 2 and 3 give 2.5, which becomes 2, while 5 and 6 give 5.5,
            ' which becomes 6.
            sum = sum / Nodes.Count

            SetProgImgIndex(sum)
        End Sub

        Public Sub ShowError(ByVal errorID As Integer)
            ParentForm.ShowError(errorID)
        End Sub

    End Class
    Public Enum GenBuildingType
        Actual
        Notional
        Reference
        Unknown
        Finalise
    End Enum
    Public Enum GenerationState
        None
        Idle
        Ready
        Queued
        InProgress
        Completed
        Cancelled
        Errored
        CannotProceed
        Custom
    End Enum
    Public Enum GenerationTask
        TBDGenerate
        TBDSimulate
        TBDResults
        TPDGenerate
        TPDSimulate
        GenDoc
        Prepare
        Finalise
    End Enum

    ''' <summary>
    ''' Each member is a distinct power of two, so prerequisites can be combined with Or and tested
    ''' with And. There are three flags per stage, one each for actual, notional and reference.
    ''' </summary>
    Public Enum TaskPrereq
        ActTBDGen = 1
        NotTBDGen = 2
        RefTBDGen = 4
        ActTBDSim = 8
        NotTBDSim = 16
        RefTBDSim = 32
        ActTBDRes = 64
        NotTBDRes = 128
        RefTBDRes = 256
        ActTPDGen = 512
        NotTPDGen = 1024
        RefTPDGen = 2048
        ActTPDSim = 4096
        NotTPDSim = 8192
        RefTPDSim = 16384
    End Enum
    ''' <summary>
    ''' A plain TreeNode tagged with the building kind, task and source set it reports on.
    ''' </summary>
    Public Class OutputNode
        Inherits TreeNode

        Public BuildingType As GenBuildingType
        Public TaskType As GenerationTask
        Public SourceSet As SourceSet

        Sub New(bld As GenBuildingType, tsk As GenerationTask, ss As SourceSet)
            BuildingType = bld
            TaskType = tsk
            SourceSet = ss


        End Sub

    End Class

    ''' <summary>
    ''' Message kinds for output entries, with explicit values starting at 1.
    ''' </summary>
    Public Enum OutputInfoType
        Info = 1
        Err = 2
        Pass = 3
        Fail = 4
        Lock = 5
        Save = 6
        Done = 7
        Start = 8
        Precon = 9
        Sim = 10
        TSD = 11
        ImpTSD = 12
        Zone = 13
        Cal = 14
        DDay = 15
        Size = 16
        ImpTPD = 17
        IntTPD = 18
        BRUKL = 19
        EPC = 20
        IC = 21
        DLF = 22
        Alpha = 23
        ICAlter = 24
        Export3D = 25
        BE = 26
    End Enum

End Module
