' Sets up and validates the pages of a wizard form for a building-project workflow. Init merges
' stage pages from the main form's TPDXWizard collection into this wizard and renumbers pages so
' their Index values line up with the main form's page list. Each Next press runs ValidatePage,
' which picks checks by page identity, can prompt the user, and for the EPC page copies text box
' values into the shared frmMain.myProject data. PageShown keeps the main form's page list
' selection matching the page on screen.
Imports System.ComponentModel
Imports System.Text.RegularExpressions
Imports EDSL.Controls.Wizard
Imports UKBRData
Imports TPDx

Partial Public Class frmTBDWizard
    Inherits System.Windows.Forms.Form

    Public WithEvents tvaLighting As EDSL.Controls.Tree.TreeViewAdv

    ''' <summary>
    ''' Exposes the designer-created WizardForm1 so code outside the form can reach the wizard.
    ''' </summary>
    Public ReadOnly Property TheWizard As WizardForm
        Get
            Return WizardForm1
        End Get
    End Property
    ''' <summary>
    ''' Must run before the wizard is shown, because ValidatePage and PageShown both depend on the
    ''' page set and Index values it produces.
    ''' </summary>
    Public Sub Init()
        lblProg.Text = ""

        Dim WTPDx = frmMain.TPDXWizard

        Dim TPDXPages As New Collection

        Dim il As Integer
        ' Sets Index values from the page count before any TPDX pages are added. With 12 pages and
        ' 11 TPDX entries, WizardPageBase10 gets 12+11-8 = 15 and the generation page gets 16.
        For Each wpb As WizardPageBase In WizardForm1.Pages
            If wpb Is WizardPageBase10 Then
                wpb.Index = WizardForm1.Pages.Count + WTPDx.Count - 8
            End If
            If wpb.Controls(0).GetType Is GetType(pnlGeneration) Then
                wpb.Index = WizardForm1.Pages.Count + WTPDx.Count - 7
            End If
        Next


        ' Starts at entry 4, so the first four TPDXWizard entries are never merged. Entries 4 to
        ' 10 are the stage pages that ValidatePage checks by position.
        For il = 4 To WTPDx.Count - 1
            Dim wpb As WizardPageBase = WTPDx(il)

            ' Skips welcome and finish pages and the export and design-condition stages, so only
            ' data-entry stages join this wizard.
            If Not (wpb.WelcomePage Or wpb.FinishPage) AndAlso
                wpb.Controls(0).GetType IsNot GetType(pnlStageExport) AndAlso
                wpb.Controls(0).GetType IsNot GetType(pnlStageDesignConds) Then
                ' Pages.Count grows by one with each Add. Successive merged pages therefore get
                ' consecutive indexes: 10, then 11, and so on in the 12-page example.
                wpb.Index = WizardForm1.Pages.Count - 2
                WizardForm1.Pages.Add(wpb)
            End If

        Next
    End Sub
    Private WithEvents UValueThread As New BackgroundWorker
    Private WithEvents importTBDObject As ImportTBDThread

    ''' <summary>
    ''' Selects the main list item whose position equals the shown page's Index. Any exception, such
    ''' as an index with no matching item, is ignored so showing the page is never interrupted.
    ''' </summary>
    Private Sub WizardForm1_PageShown(sender As Object,
                                      e As WizardForm.EventNextArgs) Handles WizardForm1.PageShown
        Try
            If Not frmMain.lstPages.Items(e.CurrentPage.Index).Selected Then
                frmMain.lstPages.Items(e.CurrentPage.Index).Selected = True
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' A failed check sets the step to zero, which holds the wizard on the current page instead of
    ''' moving on.
    ''' </summary>
    Private Sub WizardForm1_Next(sender As Object,
                                 e As WizardForm.EventNextArgs) Handles WizardForm1.Next
        If Not ValidatePage(e.CurrentPage) Then
            e.Step = 0
        End If
    End Sub
    ''' <summary>
    ''' Returns the path of the first non-re-export source set whose notional TBD file is missing,
    ''' or an empty string when every such file exists. Source sets marked ReExport are not checked.
    ''' </summary>
    Private Function NotionalFilesExist() As String
        For Each x As SourceSet In frmMain.myProject.Building.SourceSets
            If Not x.ReExport AndAlso Not IO.File.Exists(x.NotionalTBD.FilePath) Then
                Return x.NotionalTBD.FilePath
            End If
        Next
        Return ""
    End Function
    ''' <summary>
    ''' Starts as True, so any page without a case, or with an empty case, always passes. Select
    ''' Case True runs only the first case whose page identity matches.
    ''' </summary>
    Public Function ValidatePage(page As WizardPageBase) As Boolean
        ValidatePage = True
        With frmMain.myProject
            Select Case True
                Case page Is WizardPageBase1
                    If .Building.SourceSets.Count = 0 Then
                        ValidatePage = False
                        MsgBox("Import a source .tbd file before proceeding")
                        Exit Function
                    End If
                    ' The scan runs a second time to build the message, so the path shown is the
                    ' first missing file found at that moment.
                    If NotionalFilesExist() <> "" Then
                        ValidatePage = False
                        MsgBox("Specified Notional TBD does not exist: " & NotionalFilesExist())
                        Exit Function
                    End If
                Case page Is WizardPageBase2

                Case page Is WizardPageBase3
                    ' Choosing No, or having no pending changes, clears the Changed flag without
                    ' applying anything. Leaving the page therefore discards the unapplied edits
                    ' rather than asking again.
                    If pnlInfiltration.Changed AndAlso
                        MsgBox("Unapplied changes have been made on the infiltration editor." & vbCrLf & "Apply changes?",
                               vbYesNo, "Warning") = MsgBoxResult.Yes Then
                        pnlInfiltration.ApplyChanges()
                    Else
                        pnlInfiltration.Changed = False
                    End If

                Case page Is WizardPageBase4, page Is WizardPageBase5

                ' Checks for a path that was never set before checking whether the file exists,
                ' which gives the user a separate message for each case.
                Case page Is WizardPageBase6
                    If .Building.TCDPath Is Nothing Then
                        ValidatePage = False
                        MsgBox("Locate the NCM Constructions database before proceeding")
                        Exit Function
                    ElseIf Not IO.File.Exists(.Building.TCDPath) Then
                        ValidatePage = False
                        MsgBox("Specified NCM Constructions database could not be found. Locate the database before proceeding.")
                        Exit Function
                    End If
                Case page Is WizardPageBase7
                    If pnlLighting.Changed AndAlso
                        MsgBox("Unapplied changes have been made on the lighting editor." & vbCrLf & "Apply changes?",
                               vbYesNo, "Warning") = MsgBoxResult.Yes Then
                        pnlLighting.ApplyChanges()
                    Else
                        pnlLighting.Changed = False
                    End If
                Case page Is WizardPageBase8

                ' Stage pages are matched by their fixed position in TPDXWizard and handed to
                ' their own panel's ValidatePage. The cast assumes the first control on each page
                ' is the panel type shown.
                Case page Is frmMain.TPDXWizard(4)
                    ValidatePage = CType(page.Controls(0), pnlStageZones).ValidatePage()
                Case page Is frmMain.TPDXWizard(5)
                    ValidatePage = CType(page.Controls(0), pnlStageSystems).ValidatePage()
                Case page Is frmMain.TPDXWizard(6)
                    ValidatePage = CType(page.Controls(0), pnlStageHeatCircs).ValidatePage()
                    ' The monitoring check runs only after the panel passes. It takes 1 for
                    ' heating, 2 for cooling and 3 for hot water circuits.
                    If ValidatePage Then ValidatePage = HVACMonitoringCheck(1)
                Case page Is frmMain.TPDXWizard(7)
                    ValidatePage = CType(page.Controls(0), pnlStageCoolCircs).ValidatePage()
                    If ValidatePage Then ValidatePage = HVACMonitoringCheck(2)
                Case page Is frmMain.TPDXWizard(8)
                    ValidatePage = CType(page.Controls(0), pnlStageDHWCircs).ValidatePage()
                    If ValidatePage Then ValidatePage = HVACMonitoringCheck(3)
                Case page Is frmMain.TPDXWizard(9)
                    ValidatePage = CType(page.Controls(0), pnlStageRenewables).ValidatePage()
                Case page Is frmMain.TPDXWizard(10)
                    ValidatePage = CType(page.Controls(0), pnlStageFuelSources).ValidatePage()
                Case page Is WizardPageBase10
                    ' Certifier checks apply only when EPC calculations are on. Each failure
                    ' returns False at once, so later checks and the copying of certifier fields
                    ' below are skipped.
                    If .Building.DoEPCCalcs Then
                        ' Accepts exactly four letters then six digits, for example ABCD123456.
                        ' Lower-case letters are allowed.
                        Dim rRegNum As New Regex("^[A-Za-z]{4}[0-9]{6}$")
                        If String.IsNullOrEmpty(.EPCData.GENERAL.C_REG_NUMBER) OrElse
                            Not rRegNum.Match(.EPCData.GENERAL.C_REG_NUMBER).Success Then
                            MsgBox("A correctly formatted assessor number has not been entered." & vbCrLf &
                                   "An assessor number should be 4 letters followed by 6 digits.")
                            Return False
                        End If

                        ' An empty reference is allowed. Otherwise it must be 10 or 12 plain
                        ' digits, or 20 digits in which each digit may be followed by any number
                        ' of hyphens, for example 1234-5678-9012-3456-7890.
                        Dim rRefNum As New Regex("^(\d{10}|\d{12}|(\d[-]*){20})$")
                        If Not String.IsNullOrEmpty(.EPCData.GENERAL.UPRN) AndAlso
                           Not rRefNum.Match(.EPCData.GENERAL.UPRN).Success Then
                            MsgBox("A correctly formatted property reference has not been entered." & vbCrLf &
                                   "A property reference should be 10 or 12 digits (UPRN) or 20 digits (RRN).")
                            Return False
                        End If
                        If .EPCData.EPC.NOS_LEVEL = epcNOSLevel.Undefined Then
                            MsgBox("NOS Level of Building has not been set.")
                            Return False
                        End If
                        If .EPCData.HaveEAC Then
                            If String.IsNullOrEmpty(.EPCData.EPCGEN_EAC) OrElse .EPCData.EPCGEN_EAC.Length <> 8 Then
                                MsgBox("An EPCgen.net activation code should be 8 characters if it is being used.")
                                Return False
                            End If
                        End If
                        ' The exact rating is checked only when the below-12kW band is chosen.
                        ' Zero passes and negative values fail.
                        If .EPCData.AIR_CON_QUESTIONNAIRE.AIR_CON_KW = epcAirConKw.BELOW_12KW AndAlso
                            .EPCData.AIR_CON_QUESTIONNAIRE.AIR_CON_KW_EXACT < 0.0 Then
                            MsgBox("Rated output cannot be less than 0kW.")
                            Return False
                        End If
                        ' Certifier fields are copied only after every check above has passed.
                        .EPCData.GENERAL.P_Name = txtProjName.Text
                        .EPCData.GENERAL.C_NAME = txtCertName.Text
                        .EPCData.GENERAL.C_TELEPHONE = txtCertTelephone.Text
                        .EPCData.GENERAL.C_ADDRESS = txtCertAddress.Text
                        .EPCData.GENERAL.C_CITY = txtCertCity.Text
                        .EPCData.GENERAL.C_POSTCODE = txtCertPostcode.Text
                    End If
                    ' Building address fields are copied whether or not EPC calculations are on.
                    frmMain.myProject.EPCData.GENERAL.B_ADDRESS_0 = txtAddress0.Text
                    frmMain.myProject.EPCData.GENERAL.B_ADDRESS_1 = txtAddress1.Text
                    frmMain.myProject.EPCData.GENERAL.B_ADDRESS_2 = txtAddress2.Text
                    frmMain.myProject.EPCData.GENERAL.B_ADDRESS_3 = txtAddress3.Text
                    frmMain.myProject.EPCData.GENERAL.B_ADDRESS_4 = txtProjCity.Text
                    frmMain.myProject.EPCData.GENERAL.B_ADDRESS_5 = txtProjPostcode.Text

                    ' Rebuilds the combined address from scratch, so stale text from an earlier
                    ' visit is never kept.
                    frmMain.myProject.BRUKLData.General.B_Address = ""

                    If Not String.IsNullOrEmpty(frmMain.myProject.EPCData.GENERAL.B_ADDRESS_0) Then frmMain.myProject.BRUKLData.General.B_Address += frmMain.myProject.EPCData.GENERAL.B_ADDRESS_0
                    If Not String.IsNullOrEmpty(frmMain.myProject.EPCData.GENERAL.B_ADDRESS_1) Then
                        If Not String.IsNullOrEmpty(frmMain.myProject.BRUKLData.General.B_Address) Then frmMain.myProject.BRUKLData.General.B_Address += ", "
                        frmMain.myProject.BRUKLData.General.B_Address += frmMain.myProject.EPCData.GENERAL.B_ADDRESS_1
                    End If
                    If Not String.IsNullOrEmpty(frmMain.myProject.EPCData.GENERAL.B_ADDRESS_2) Then
                        If Not String.IsNullOrEmpty(frmMain.myProject.BRUKLData.General.B_Address) Then frmMain.myProject.BRUKLData.General.B_Address += ", "
                        frmMain.myProject.BRUKLData.General.B_Address += frmMain.myProject.EPCData.GENERAL.B_ADDRESS_2
                    End If
                    If Not String.IsNullOrEmpty(frmMain.myProject.EPCData.GENERAL.B_ADDRESS_3) Then
                        If Not String.IsNullOrEmpty(frmMain.myProject.BRUKLData.General.B_Address) Then frmMain.myProject.BRUKLData.General.B_Address += ", "
                        frmMain.myProject.BRUKLData.General.B_Address += frmMain.myProject.EPCData.GENERAL.B_ADDRESS_3
                    End If
                    frmMain.myProject.BRUKLData.General.B_CITY = frmMain.myProject.EPCData.GENERAL.B_ADDRESS_4
                    frmMain.myProject.BRUKLData.General.B_POSTCODE = frmMain.myProject.EPCData.GENERAL.B_ADDRESS_5
                    ' Copies the building type from the BRUKL data into the EPC data, not the
                    ' other way round.
                    .EPCData.GENERAL.B_Type = .BRUKLData.General.B_Type


            End Select
        End With
    End Function

End Class
