' Hosts either one stage panel or a wizard built from frmHost's pages, filling this control with
' whichever is current. The wizard hands Project to each of its first seven pages as it is shown.
' Init passes Project and a path ending in ".temp.tpdx2021" to NewProject.
Imports EDSL.Controls
Imports EDSL.Controls.Wizard

<System.Runtime.InteropServices.ComVisible(False)>
Public Class pnlHost

    Private Project As Model
    Private pnl1 As pnlStageZones
    Private pnl2 As pnlStageSystems
    Private pnl3 As pnlStageExport
    ''' <summary>
    ''' Created once and reused; ShowForm refills its pages on each call.
    ''' </summary>
    Private WithEvents wzd As WizardForm = New WizardForm()

    Public Sub New(proj As Model)
        Project = proj
        InitializeComponent()
    End Sub

    Public Sub Init(tpdxPath As String)
        NewProject(Project, tpdxPath & ".temp.tpdx2021")
    End Sub

    ''' <summary>
    ''' Indexes 1 to 3 select a panel that is created on first use and cached, so its state survives
    ''' later calls; other values leave pnl as Nothing.
    ''' </summary>
    Public Sub ShowPanel(index As Integer)
        Dim pnl As Control = Nothing

        Select Case index
            Case 1
                If pnl1 Is Nothing Then pnl1 = New pnlStageZones()
                pnl = pnl1
            Case 2
                If pnl2 Is Nothing Then pnl2 = New pnlStageSystems()
                pnl = pnl2
            Case 3
                If pnl3 Is Nothing Then pnl3 = New pnlStageExport()
                pnl = pnl3
            Case Else
        End Select

        ' Clear removes controls without disposing them, so the cached panels can be added again.
        Controls.Clear()
        Controls.Add(pnl)
        Controls(0).Dock = DockStyle.Fill
    End Sub

    Public Sub ShowPanel()
        ShowForm()
    End Sub


    Public Sub ShowForm()
        Dim frm As New frmHost()

        wzd.Pages.Clear()
        Dim i As Integer = 0
        ' Pages are filtered by position in frmHost's list, which shifts indexes down by one: that
        ' list's page 1 becomes wizard page 0.
        For Each p As WizardPageBase In frm.GetWizardPages(LaunchClientType.UKBRStudio)
            Select Case i
                Case 0   ' Dont want project page.... still need this though
                Case 8, 9   ' Dont want final export page
                Case Else
                    wzd.Pages.Add(p)
            End Select
            i += 1
        Next

        Controls.Clear()
        Controls.Add(wzd)
        Controls(0).Dock = DockStyle.Fill
    End Sub


    Public Sub AddTBDPath(path As String)
        ' Contains guards against adding the same path twice.
        If Not Project.TBDFilePaths.Contains(path) Then Project.TBDFilePaths.Add(path)
    End Sub

    Public Sub AddTSDPath(path As String)
        If Not Project.TSDs.Contains(path) Then Project.TSDs.Add(path)
    End Sub

    Private Sub wzd_PageShown(sender As Object, e As WizardForm.EventNextArgs) Handles wzd.PageShown
        Dim pg = wzd.Pages(wzd.PageIndex)

        Select Case wzd.PageIndex
            Case 0 To 6  'assign project to each "panel"
                ' The page's first child must be a pnlBase, or CType throws; Initialise runs each
                ' time the page is shown, not only once.
                Dim pnl = CType(pg.Controls(0), pnlBase)
                pnl.Initialise(Me.Project)
            Case Else
        End Select
    End Sub

End Class
