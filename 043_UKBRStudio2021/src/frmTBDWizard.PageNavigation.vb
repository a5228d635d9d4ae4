' Drives a wizard form whose page list is extended at Init with pages taken from
' frmMain.TPDXWizard, and keeps it in step with frmMain.lstPages. Init must run before the wizard
' is used, since it sets page indices and appends pages. PageShown mirrors the current page index
' into the list box, Next stops the wizard advancing when ValidatePage fails, and
' NotionalFilesExist reports the first missing notional TBD file.
Imports EDSL.Controls.Wizard
Imports TPDx2021
Imports UKBRData2021

Partial Public Class frmTBDWizard
    Inherits System.Windows.Forms.Form

    Private WithEvents importTBDObject As ImportTBDThread
    Private WithEvents evolveTBDObject As EvolveTBDThread


    Public ReadOnly Property TheWizard() As WizardForm
        Get
            Return Me.WizardForm1
        End Get
    End Property
    Public Sub Init()

        lblProg.Text = ""

        Dim wpColl As WizardForm.WizardPagesCollection
        wpColl = frmMain.TPDXWizard

        ' This loop runs before any pages are appended, so Pages.Count here is the form's own
        ' count; e.g. 5 own pages and 12 shared pages put WizardPageBase10 at 9 and the generation
        ' page at 10.
        For Each wp As WizardPageBase In Me.WizardForm1.Pages
            If wp Is WizardPageBase10 Then
                wp.Index = Me.WizardForm1.Pages.Count + wpColl.Count - 8
            End If
            If wp Is WizardPageBase11 Then
                wp.Index = 6


            ElseIf wp.Controls(0).GetType Is GetType(pnlGeneration) Then
                wp.Index = Me.WizardForm1.Pages.Count + wpColl.Count - 7
            End If
        Next

        ' Shared pages from index 4 upward are appended, except welcome, finish, export and
        ' design-condition pages.
        For i As Integer = 4 To wpColl.Count - 1
            Dim targetPage As WizardPageBase = wpColl.Item(i)
            If targetPage.WelcomePage Or targetPage.FinishPage Then

            ElseIf targetPage.Controls(0).GetType Is GetType(pnlStageExport) Then

            ElseIf targetPage.Controls(0).GetType Is GetType(pnlStageDesignConds) Then
            Else
                ' Count grows with each Add, so appended pages take consecutive indices.
                targetPage.Index = Me.WizardForm1.Pages.Count - 2
                Me.WizardForm1.Pages.Add(targetPage)
            End If
        Next


    End Sub

    Private Sub WizardForm1_PageShown(ByVal sender As Object, ByVal e As EDSL.Controls.Wizard.WizardForm.EventNextArgs) Handles WizardForm1.PageShown
        Try
            ' Guards against pages that have no matching list entry.
            If frmMain.lstPages.Items.Count > e.CurrentPage.Index Then
                If frmMain.lstPages.SelectedIndex <> e.CurrentPage.Index Then
                    frmMain.lstPages.SelectedIndex = e.CurrentPage.Index
                End If
            End If

        Catch ex As Exception

        End Try
    End Sub

    Private Sub WizardForm1_Next(ByVal sender As Object, ByVal e As EDSL.Controls.Wizard.WizardForm.EventNextArgs) Handles WizardForm1.Next

        If ValidatePage(e.CurrentPage) Then
        Else
            ' A zero step keeps the wizard on the current page.
            e.Step = 0
        End If

    End Sub



    Private Function NotionalFilesExist() As String
        Dim badFilePath As String
        'enumerate through all notional files to check they exist
        For Each ss As UKBRData2021.SourceSet In frmMain.myProject.Building.SourceSets
            If ss.ReExport = False Then
                Dim tbdFile As String = ss.NotionalTBD.FilePath
                If System.IO.File.Exists(tbdFile) = False Then
                    badFilePath = tbdFile
                    Return badFilePath
                End If
            End If

        Next

        ' Only sets with ReExport False are checked; an empty result means each checked file
        ' exists, including when there are no source sets.
        Return ""
    End Function

End Class
