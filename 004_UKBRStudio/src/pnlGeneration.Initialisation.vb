' Sets up the generation panel: a shared instance, the mapping from checkboxes to building types
' and tasks, the core-count choices and the list of existing runs. Init is the entry point: it
' raises bUpdating, rebuilds the checkbox mappings, fills cmbCores, resets the run options, then
' fills the source sets, runs, stages and tree before clearing the flag. PopulateRuns wraps each
' run in a Node whose Tag holds the run and selects the current run, or else the first. All data
' comes from frmMain.myProject, so a project must be loaded before Init runs.
Imports System.Threading
Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports HelperObjects
Imports UKBRData.Run
Imports UKBRData.Scene

Imports UKBRFunctionsEPC
Imports UKBRFunctionsTBD
Imports UKBRFunctionsTPD
Imports EDSL.Controls.Tree
Imports Karvonite40
Imports TBD
Imports UKBRFunctionsGenDoc


Partial Public Class pnlGeneration
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' True only while Init runs, so it brackets every control change Init makes.
    ''' </summary>
    Dim bUpdating As Boolean = False
    Dim delegates As New Collection

    Dim genModel As New TreeModel

    ''' <summary>
    ''' Filled by InitChecks with eighteen entries: six tasks for each of the three building types,
    ''' each starting as Perform.
    ''' </summary>
    Dim chkDetails As New Collection(Of CheckBoxDetails)
    Dim chkHighlighted As New Collection(Of CheckBox)

    Dim tasks As New Collection(Of generationObject)

    Private WithEvents prepThread As New BackgroundWorker
    Private WithEvents completedThread As New BackgroundWorker
    ''' <summary>
    ''' Creates a panel on the first read if none is set; Init also registers itself when the field
    ''' is empty, so whichever happens first becomes the shared instance.
    ''' </summary>
    Public Shared Property Instance() As pnlGeneration
        Get
            If InstanceField Is Nothing Then
                InstanceField = New pnlGeneration
            End If
            Return InstanceField
        End Get
        Set(ByVal value As pnlGeneration)
            InstanceField = value
        End Set
    End Property

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
    End Sub

    Public Sub Init()
        ' A panel already created through Instance is not replaced here.
        If InstanceField Is Nothing Then InstanceField = Me
        bUpdating = True
        Call InitChecks()
        '<------** Build cmbCores with cores up to Environment.ProcessorCount **--->
        Dim cores As Integer = Environment.ProcessorCount 'Threads per core
        'Starting number of tasks
        Dim taskForCore As Integer = 2 'TBD - 2 cores per room; 
        ' The task count per source set caps the core choices: with EPC on and 4 source sets,
        ' maxCores is 3 * 4 = 12, and on an 8-processor machine it drops to 8.
        If frmMain.myProject.Building.DoEPCCalcs Then taskForCore = 3 'CPI and TBD +1 for EPC
        Dim rooms As Integer = frmMain.myProject.Building.SourceSets.Count
        Dim maxCores As Integer = taskForCore * rooms
        ' With no source sets maxCores is 0, the loop below adds nothing and cmbCores stays empty.
        If cores < maxCores Then maxCores = cores

        cmbCores.Items.Clear()
        For i As Integer = 1 To maxCores
            cmbCores.Items.Add(i.ToString)
        Next
        ' Preselects the highest core count when there is at least one item, which here means at
        ' least one source set.
        If cmbCores.Items.Count > 0 Then cmbCores.SelectedItem = cmbCores.Items.Item(cmbCores.Items.Count - 1)
        ' Starts in new-run mode; PopulateRuns below enables cmbExistingRun from
        ' radOverwrite.Checked, which is False at this point.
        radNew.Checked = True
        radOverwrite.Checked = False
        cmbExistingRun.Enabled = False
        ' A name the user already typed survives a repeat call to Init.
        If txtNewRun.Text = "" Then txtNewRun.Text = "New Run"
        Call PopulateSourceSets()
        Call PopulateRuns()
        SetupStages(Nothing)
        PopulateTree()
        bUpdating = False
    End Sub

    Public Sub InitChecks()
        ' Clearing first lets InitChecks run again without duplicating entries.
        chkDetails.Clear()
        'Default is criteria
        'Actual
        chkDetails.Add(New CheckBoxDetails(chkActGenTbd, GenBuildingType.Actual, GenerationTask.TBDGenerate, CheckBoxState.Perform))
        chkDetails.Add(New CheckBoxDetails(chkActSimTbd, GenBuildingType.Actual, GenerationTask.TBDSimulate, CheckBoxState.Perform))
        chkDetails.Add(New CheckBoxDetails(chkActRes, GenBuildingType.Actual, GenerationTask.TBDResults, CheckBoxState.Perform))
        chkDetails.Add(New CheckBoxDetails(chkActGenSys, GenBuildingType.Actual, GenerationTask.TPDGenerate, CheckBoxState.Perform))
        chkDetails.Add(New CheckBoxDetails(chkActSimSys, GenBuildingType.Actual, GenerationTask.TPDSimulate, CheckBoxState.Perform))
        chkDetails.Add(New CheckBoxDetails(chkActGenDoc, GenBuildingType.Actual, GenerationTask.GenDoc, CheckBoxState.Perform))

        'Notional
        chkDetails.Add(New CheckBoxDetails(chkNotGenTbd, GenBuildingType.Notional, GenerationTask.TBDGenerate, CheckBoxState.Perform))
        chkDetails.Add(New CheckBoxDetails(chkNotSimTbd, GenBuildingType.Notional, GenerationTask.TBDSimulate, CheckBoxState.Perform))
        chkDetails.Add(New CheckBoxDetails(chkNotRes, GenBuildingType.Notional, GenerationTask.TBDResults, CheckBoxState.Perform))
        chkDetails.Add(New CheckBoxDetails(chkNotGenSys, GenBuildingType.Notional, GenerationTask.TPDGenerate, CheckBoxState.Perform))
        chkDetails.Add(New CheckBoxDetails(chkNotSimSys, GenBuildingType.Notional, GenerationTask.TPDSimulate, CheckBoxState.Perform))
        chkDetails.Add(New CheckBoxDetails(chkNotGenDoc, GenBuildingType.Notional, GenerationTask.GenDoc, CheckBoxState.Perform))

        'Reference
        chkDetails.Add(New CheckBoxDetails(chkRefGenTbd, GenBuildingType.Reference, GenerationTask.TBDGenerate, CheckBoxState.Perform))
        chkDetails.Add(New CheckBoxDetails(chkRefSimTbd, GenBuildingType.Reference, GenerationTask.TBDSimulate, CheckBoxState.Perform))
        chkDetails.Add(New CheckBoxDetails(chkRefRes, GenBuildingType.Reference, GenerationTask.TBDResults, CheckBoxState.Perform))
        chkDetails.Add(New CheckBoxDetails(chkRefGenSys, GenBuildingType.Reference, GenerationTask.TPDGenerate, CheckBoxState.Perform))
        chkDetails.Add(New CheckBoxDetails(chkRefSimSys, GenBuildingType.Reference, GenerationTask.TPDSimulate, CheckBoxState.Perform))
        chkDetails.Add(New CheckBoxDetails(chkRefGenDoc, GenBuildingType.Reference, GenerationTask.GenDoc, CheckBoxState.Perform))
    End Sub

    Public Sub ShowError(ByVal errorID As Integer)
        Dim E As New frmErr(errorID)
        E.Show()
    End Sub

    Private Function FileNameFromPath(ByVal path As String) As String
        ' Splits only on the platform's directory separator, so a path using the other slash kept
        ' whole.
        Dim p() As String = path.Split(IO.Path.DirectorySeparatorChar)
        Dim filename As String = p(p.Length - 1)
        ' Drops the last four characters, which assumes a dot and three-letter extension:
        ' "C:\Runs\model.tbd" gives "model". A name shorter than four characters makes the length
        ' negative and Left throws. A path with no separator is used whole.
        Return Microsoft.VisualBasic.Left(filename, filename.Length - 4)
    End Function

    Public Sub PopulateRuns()

        cmbExistingRun.Items.Clear()
        ' With no runs there is nothing to overwrite, so the overwrite choice is disabled.
        If frmMain.myProject.Runs.Count = 0 Then
            cmbExistingRun.Enabled = False
            radOverwrite.Enabled = False
        Else
            ' The run list is usable only while overwrite is chosen.
            cmbExistingRun.Enabled = radOverwrite.Checked
            radOverwrite.Enabled = True
        End If
        For Each r As UKBRData.Run In frmMain.myProject.Runs

            ' A Node is used as the item so the list shows RunDirectory while Tag keeps the run
            ' object for later lookup.
            Dim control As New Node
            control.Text = r.RunDirectory
            control.Tag = r
            cmbExistingRun.Items.Add(control)
        Next
        Dim selected As Boolean = False
        For Each c As Node In cmbExistingRun.Items
            ' Is compares references, so only the same run object as CurrentRun matches, not an
            ' equal copy.
            If c.Tag Is frmMain.myProject.CurrentRun Then
                cmbExistingRun.SelectedItem = c
                selected = True
                Exit For
            End If
        Next
        ' Falls back to the first run when the current run is not in the list.
        If Not selected And cmbExistingRun.Items.Count > 0 Then cmbExistingRun.SelectedIndex = 0

        ' With no runs, new-run mode is forced.
        If cmbExistingRun.Items.Count = 0 Then radNew.Checked = True

    End Sub

End Class
