' Drives the lighting wizard's page changes. Next works out the following page index, clamped to
' the last page, sets that page up and saves the project. Back sets up the page the event
' arguments report as current. InitialisePage fills each page's controls from the project's
' lighting wizard settings, then picks the button set. On the report page it disables the form and
' calls InitialiseWzd, which hands the file and project to a background worker.
Imports EDSL.Controls.Tree
Imports NPOData

Partial Public Class frmLightingWzd
    Inherits System.Windows.Forms.Form

    Public ReadOnly Property TheWizard() As EDSL.Controls.Wizard.WizardForm
        Get
            Return wzdLighting
        End Get
    End Property

    Private Sub WizardForm1_Next(ByVal sender As System.Object, ByVal e As EDSL.Controls.Wizard.WizardForm.EventNextArgs) Handles wzdLighting.Next
        Dim NextPage As Integer = 0

        ' Clamped so Next on the last page never indexes past it: with 5 pages and PageIndex 4,
        ' 4+1 > 4, so NextPage stays 4.
        NextPage = wzdLighting.PageIndex + 1

        If wzdLighting.PageIndex + 1 > wzdLighting.Pages.Count - 1 Then NextPage = wzdLighting.Pages.Count - 1

        InitialisePage(wzdLighting.Pages(NextPage))

        ' The project is saved on every Next, after the new page is set up.
        frmMain.myProject.SaveProject(True)

    End Sub

    Private Sub WizardForm1_Back(ByVal sender As Object, ByVal e As EDSL.Controls.Wizard.WizardForm.EventNextArgs) Handles wzdLighting.Back
        InitialisePage(e.CurrentPage)
    End Sub

#Region "Initialise"
    Public Function InitialiseWzd(ByVal myFile As NPOData.FileDetails) As Boolean

        ' The wait cursor is set here and is not restored anywhere in this method.
        Cursor = Cursors.WaitCursor
        Dim col As New Collection


        ' The Collection is 1-based, so the worker finds the file at item 1 and the project at
        ' item 2.
        col.Add(myFile)
        col.Add(frmMain.myProject)

        bgwImport.RunWorkerAsync(col)

    End Function

    Public Sub InitialisePage(ByVal page As EDSL.Controls.Wizard.WizardPageBase)
        Dim bNextButtonIsFinsihButton As Boolean = False

        Select Case True
            Case page Is WizardWelcomePage1

            Case page Is WizardPageBase1
                'sets up reg year, lighting control method and prorata

                cmbRegulation.Items.Clear()
                ' The numbers 0 to 3 are matched against CInt(RegYear) below. If the project's
                ' value equals none of them, nothing is selected.
                cmbRegulation.Items.Add(New ComboItem(0, NPOData.Project.RegYearToString(regYear.reg2007)))
                cmbRegulation.Items.Add(New ComboItem(1, NPOData.Project.RegYearToString(regYear.reg2010)))
                cmbRegulation.Items.Add(New ComboItem(2, NPOData.Project.RegYearToString(regYear.reg2013)))
                cmbRegulation.Items.Add(New ComboItem(3, NPOData.Project.RegYearToString(regYear.reg2016)))

                For i = 0 To cmbRegulation.Items.Count - 1
                    If CType(cmbRegulation.Items(i), ComboItem).EnumValue = CInt(frmMain.myProject.WzdLighting.RegYear) Then
                        cmbRegulation.SelectedIndex = i
                        Exit For
                    End If
                Next

                ' Any method other than BuildingAreaMethod selects space-by-space.
                If frmMain.myProject.WzdLighting.Method = LightingMethod.BuildingAreaMethod Then
                    rbnBuildingArea.Checked = True
                    rbnSpaceBySpace.Checked = False
                Else
                    rbnBuildingArea.Checked = False
                    rbnSpaceBySpace.Checked = True
                End If

                If frmMain.myProject.WzdLighting.bProRata Then
                    chkProRata.Checked = True
                Else
                    chkProRata.Checked = False
                End If

            Case page Is WizardPageBase2
                'Zone/ Space Selector

                PopulateCombo()
                PopulateTree()

                ' The space-type menu follows the global regulation year, not the choice in
                ' cmbRegulation.
                Select Case NPOData.Project.globalRegYear
                    Case regYear.reg2007
                        PopulateSpaceTypeMenu()
                    Case regYear.reg2010
                        PopulateSpaceType2010Menu()
                    Case regYear.reg2013
                        PopulateSpaceType2013Menu()
                    Case regYear.reg2016
                        PopulateSpaceType2016Menu()
                End Select

                ShowRightStuff()

            Case page Is WizardPageBase3

            Case page Is WizardPageBase4
                'Reports
                txtProg.Text = ""
                ' The progress bar is reset to 0 and given 4 steps for the import started below.
                prgLoading.Maximum = 4
                prgLoading.Value = 0

                ' Input to the whole form is blocked before the asynchronous import starts.
                Me.Enabled = False

                txtTBDFile.Text = inFile.FilePath
                InitialiseWzd(inFile) 'calls functions to read data from tbd. 

        End Select


        ' Only the last page shows Back/Finish; every other page shows Back/Next.
        bNextButtonIsFinsihButton = page Is wzdLighting.Pages(wzdLighting.Pages.Count - 1)

        If bNextButtonIsFinsihButton Then
            TheWizard.WizardButtons = EDSL.Controls.Wizard.WizardForm.TWizardsButtons.BackFinish
        Else
            TheWizard.WizardButtons = EDSL.Controls.Wizard.WizardForm.TWizardsButtons.BackNext
        End If

        ' A full garbage collection is forced after every page set-up.
        GC.Collect()
        Console.WriteLine(page.Title) 'used for debugging to see which form is taking up most memory

    End Sub

#End Region

End Class
