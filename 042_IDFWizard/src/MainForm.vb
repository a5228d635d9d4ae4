''' <summary>
''' Wizard window that stacks an export control and an import control in Panel1 and brings one of
''' them to the front depending on ExportIDF. The constructor reads command-line arguments to pick a
''' launch mode, presets and locks the matching import or export options, then calls UpdateMode. A
''' caller such as IDFApp can instead set LaunchFromTas3D and App after construction but before
''' showing the form. Load then locks the import options, and Shown hands App to the import control.
''' </summary>
Public Class MainForm
    Dim ExportIDF As Boolean = False
    Dim SCE As New SCExport
    Public SCI As New SCImport(Me)
    Public LaunchFromTas3D As Boolean = False
    Public LaunchFromTBDExport As Boolean = False
    Public LaunchFromTBDImport As Boolean = False

    Public App As IDFApp = Nothing


    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Panel1.Controls.Add(SCE)
        Panel1.Controls.Add(SCI)

        Dim sArgs As String()
        sArgs = System.Environment.GetCommandLineArgs()
        ' Index 0 holds the executable path, so Count = 2 means exactly one argument. "prog.exe -e
        ' file.tbd" gives Count = 3 and takes the export branch, while any other input leaves
        ' every flag False and opens in import mode.
        If sArgs.Count = 2 AndAlso sArgs(1) = "-t" Then
            LaunchFromTas3D = True
        ElseIf sArgs.Count = 2 AndAlso sArgs(1) = "-i" Then 'launched from tbd
            LaunchFromTBDImport = True
            modeButton.Enabled = False
            SCI.cbAutoOpen.Checked = True
            SCI.cbTas3D.Checked = False
            SCI.cbTBD.Checked = True
            SCI.cbAutoOpen.Enabled = False
            SCI.cbTas3D.Enabled = False
            SCI.cbTBD.Enabled = False
        ElseIf sArgs.Count = 3 AndAlso sArgs(1) = "-e" Then
            ExportIDF = True
            LaunchFromTBDExport = True
            SCE.textboxSourceTBD.Text = sArgs(2)
            SCE.textboxSourceTBD.Enabled = False
            modeButton.Enabled = False
            SCE.SourceButton.Enabled = False
            SCE.GuessOutputs()
        End If

        AddTooltip(modeButton, FmtStr("STR_TOOLTIP_SwitchMode"))
        modeButton.Text = FmtStr("LBL_ChangeMode")
        LabelModeTitle.Text = FmtStr("LBL_TitleIDFToTBD")

        ' Runs after the title is set, so in -e mode the export title replaces the import title.
        UpdateMode()
    End Sub

    Private Sub DisableControlsForTas3DLaunch()
        modeButton.Enabled = False
        SCI.cbTas3D.Checked = True
        SCI.cbTas3D.Enabled = False
        SCI.cbTBD.Checked = False
        SCI.cbAutoOpen.Checked = True
        SCI.cbAutoOpen.Enabled = False
    End Sub

    Private Sub AddTooltip(ctrl As Control, caption As String)
        Dim t As New ToolTip()
        t.ShowAlways = True
        t.SetToolTip(ctrl, caption)
    End Sub

    Private Sub modeButton_Click(sender As Object, e As EventArgs) Handles modeButton.Click
        ExportIDF = Not ExportIDF
        UpdateMode()
    End Sub

    Private Sub UpdateMode()
        If ExportIDF Then
            LabelModeTitle.Text = FmtStr("LBL_TitleTBDToIDF")
            SCE.BringToFront()
        Else
            LabelModeTitle.Text = FmtStr("LBL_TitleIDFToTBD")
            SCI.BringToFront()
        End If
    End Sub

    Private Sub MainForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        If LaunchFromTas3D = True Then
            SCI.App = App
        End If
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        If LaunchFromTas3D = True Then
            DisableControlsForTas3DLaunch()
        End If
    End Sub

End Class
