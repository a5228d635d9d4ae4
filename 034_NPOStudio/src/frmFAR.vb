' Shows a modal dialog where the user picks a copy direction and, for the baseline-to-proposed
' direction, one of four baseline sets, then calls CopyFARValues with a numeric choice code and
' the project. The constructor stores the project, Load fills the labels and defaults, the two
' radio handlers keep the combo enabled only when it matters, and Button1_Click checks the
' project's files before copying. Each path in the click handler ends by closing the form, so
' ChooseFARCopyOption returns once the dialog is done.
Imports NPOData
Imports System.Resources

Public Class frmFAR
    ''' <summary>
    ''' Every caption and message on the form is read from this resource manager by key.
    ''' </summary>
    Dim rm As System.Resources.ResourceManager = My.Resources.ResourceManager
    ''' <summary>
    ''' Set by Button1_Click: 1 means proposed to baseline, 2 to 5 mean baseline to proposed for
    ''' combo index 0 to 3, and 0 means nothing valid was selected.
    ''' </summary>
    Dim choice As Short = 0
    ''' <summary>
    ''' Set in the constructor and read by Button1_Click for its file lists and for CopyFARValues.
    ''' </summary>
    Public myProject As Project

    Public Sub New(ByVal proj As NPOData.Project)
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        myProject = proj
    End Sub

    Private Sub frmFAR_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Button1.Text = rm.GetString("LBL_Apply")
        Me.Text = rm.GetString("LBL_CopyFreshAirRates")
        radbutPropBase.Text = rm.GetString("LBL_ProposedToBaseline")
        radbutBaseProp.Text = rm.GetString("LBL_BaselineToProposed")
        ' The items are added in the order 0, 90, 180, 270, which Button1_Click relies on when it
        ' maps SelectedIndex to choice 2 to 5.
        comboBaseline.Items.Add(rm.GetString("LBL_Baseline0"))
        comboBaseline.Items.Add(rm.GetString("LBL_Baseline90"))
        comboBaseline.Items.Add(rm.GetString("LBL_Baseline180"))
        comboBaseline.Items.Add(rm.GetString("LBL_Baseline270"))
        tbNote.Text = rm.GetString("LBL_NoteFreshAirSizing")

        ' Proposed to baseline is the default, so the combo starts on its first item but disabled.
        radbutPropBase.Checked = True
        comboBaseline.SelectedItem = comboBaseline.Items.Item(0)
        comboBaseline.Enabled = False
    End Sub

    Private Sub radbutPropBase_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radbutPropBase.CheckedChanged
        RadioChanged()
    End Sub

    ''' <summary>
    ''' Both radio handlers call this, so the combo follows whichever button is checked.
    ''' </summary>
    Sub RadioChanged()
        If radbutPropBase.Checked = True Then
            comboBaseline.Enabled = False
        Else
            comboBaseline.Enabled = True
        End If
    End Sub

    Private Sub radbutBaseProp_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radbutBaseProp.CheckedChanged
        RadioChanged()
    End Sub

    ''' <summary>
    ''' ShowDialog blocks until the form closes, and the caller gets no result back.
    ''' </summary>
    Public Sub ChooseFARCopyOption()
        Me.ShowDialog()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' For example, baseline to proposed with the third combo item selected (index 2) gives
        ' choice 4.
        If radbutPropBase.Checked = True Then
            choice = 1
        Else
            If comboBaseline.SelectedIndex = 0 Then
                choice = 2
            ElseIf comboBaseline.SelectedIndex = 1 Then
                choice = 3
            ElseIf comboBaseline.SelectedIndex = 2 Then
                choice = 4
            ElseIf comboBaseline.SelectedIndex = 3 Then
                choice = 5
            End If
        End If

        ' The button is disabled before any checks run, so a second click can't start the work
        ' again while it is running.
        Button1.Text = rm.GetString("LBL_WorkingDotDotDot")
        Button1.Enabled = False
        Me.ActiveControl = Nothing

        ' Choice stays 0 only when baseline to proposed is checked and no combo item is selected.
        If choice = 0 Then
            Me.Close()
            Exit Sub
        End If

        Dim count As Integer = 0
        Dim theremultiplefilesforacell As Boolean

        ' Each of the four baseline sets is scanned for file names ending in ".tpd", using the
        ' case-sensitive String.EndsWith. If any such file is open in the project, the dialog
        ' stops at once.
        If choice = 1 Then

            Dim tpdfoundandnottasnpd As Boolean
            count = 0

            For Each fd As FileDetails In myProject.Baseline0Files
                If fd.FileName.EndsWith(".tpd") Then
                    count = count + 1
                    tpdfoundandnottasnpd = True
                    If myProject.IsFileOpen(fd.FilePath) Then
                        MsgBox(npostudioGlobals.FmtStr("FMT_TPDFileIsOpen", fd.FilePath))
                        Me.Close()
                        Exit Sub
                    End If
                End If
            Next fd
            ' Count is reset for each set, but the multiple-files flag carries over, so a single
            ' set with two .tpd files is enough to block the copy.
            If count > 1 Then theremultiplefilesforacell = True

            count = 0
            For Each fd As FileDetails In myProject.Baseline90Files
                If fd.FileName.EndsWith(".tpd") Then
                    count = count + 1
                    tpdfoundandnottasnpd = True
                    If myProject.IsFileOpen(fd.FilePath) Then
                        MsgBox(npostudioGlobals.FmtStr("FMT_TPDFileIsOpen", fd.FilePath))
                        Me.Close()
                        Exit Sub
                    End If
                End If
            Next fd
            If count > 1 Then theremultiplefilesforacell = True

            count = 0
            For Each fd As FileDetails In myProject.Baseline180Files
                If fd.FileName.EndsWith(".tpd") Then
                    count = count + 1
                    tpdfoundandnottasnpd = True
                    If myProject.IsFileOpen(fd.FilePath) Then
                        MsgBox(npostudioGlobals.FmtStr("FMT_TPDFileIsOpen", fd.FilePath))
                        Me.Close()
                        Exit Sub
                    End If
                End If
            Next fd
            If count > 1 Then theremultiplefilesforacell = True

            count = 0
            For Each fd As FileDetails In myProject.Baseline270Files
                If fd.FileName.EndsWith(".tpd") Then
                    count = count + 1
                    tpdfoundandnottasnpd = True
                    If myProject.IsFileOpen(fd.FilePath) Then
                        MsgBox(npostudioGlobals.FmtStr("FMT_TPDFileIsOpen", fd.FilePath))
                        Me.Close()
                        Exit Sub
                    End If
                End If
            Next fd
            If count > 1 Then theremultiplefilesforacell = True

            ' The copy goes ahead when at least one set has a .tpd file and no set has more than
            ' one. For example, one .tpd in Baseline0 and none in the other sets passes.
            If theremultiplefilesforacell = True OrElse tpdfoundandnottasnpd = False Then
                MsgBox(rm.GetString("STR_FAROptionBLWarn"), MsgBoxStyle.OkOnly, rm.GetString("LBL_Tas901Studio"))
                Me.Close()
                Exit Sub
            End If

        ElseIf choice = 2 Then
            ' Choices 2 to 5 each require exactly one .tpd file in the selected baseline set; zero
            ' or two files show a message and close the form.
            count = 0
            For Each fd As FileDetails In myProject.Baseline0Files
                If fd.FileName.EndsWith(".tpd") Then
                    count = count + 1
                End If
            Next fd

            If count <> 1 Then
                MsgBox(npostudioGlobals.FmtStr("FMT_ToolFARNeedsOneTPD", rm.GetString("LBL_Baseline0")), MsgBoxStyle.OkOnly, rm.GetString("LBL_Tas901Studio"))
                Me.Close()
                Exit Sub
            End If
        ElseIf choice = 3 Then
            count = 0
            For Each fd As FileDetails In myProject.Baseline90Files
                If fd.FileName.EndsWith(".tpd") Then
                    count = count + 1
                End If
            Next fd

            If count <> 1 Then
                MsgBox(npostudioGlobals.FmtStr("FMT_ToolFARNeedsOneTPD", rm.GetString("LBL_Baseline90")))
                Me.Close()
                Exit Sub
            End If
        ElseIf choice = 4 Then
            count = 0
            For Each fd As FileDetails In myProject.Baseline180Files
                If fd.FileName.EndsWith(".tpd") Then
                    count = count + 1
                End If
            Next fd

            If count <> 1 Then
                MsgBox(npostudioGlobals.FmtStr("FMT_ToolFARNeedsOneTPD", rm.GetString("LBL_Baseline180")), MsgBoxStyle.OkOnly, rm.GetString("LBL_Tas901Studio"))
                Me.Close()
                Exit Sub
            End If
        ElseIf choice = 5 Then
            count = 0
            For Each fd As FileDetails In myProject.Baseline270Files
                If fd.FileName.EndsWith(".tpd") Then
                    count = count + 1
                End If
            Next fd

            If count <> 1 Then
                MsgBox(npostudioGlobals.FmtStr("FMT_ToolFARNeedsOneTPD", rm.GetString("LBL_Baseline270")), MsgBoxStyle.OkOnly, rm.GetString("LBL_Tas901Studio"))
                Me.Close()
                Exit Sub
            End If
        End If

        ' This line is reached only after the checks for the chosen option pass; the success
        ' message follows and the form closes.
        CopyFARValues(choice, myProject)
        MsgBox(rm.GetString("STR_FARCopySuccess"), MsgBoxStyle.OkOnly, rm.GetString("LBL_Tas901Studio"))
        Me.Close()
    End Sub

End Class
