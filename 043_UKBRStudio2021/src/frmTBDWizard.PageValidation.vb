' Decides whether the TBD wizard may leave a given page by checking the project held in
' frmMain.myProject. It returns False to keep the user on that page. ValidatePage starts as True,
' and each page branch may clear it, show a warning that leaves it True, or Return False at once.
' Some branches also write into the project: the constructions database path, applied editor
' changes, EPC and Scotland rating values, and the building address joined for the BRUKL data.
' Pages taken from frmMain.TPDXWizard hand validation to the panel they host, and HVAC monitoring
' checks run only after that panel passes.
Imports System.Text.RegularExpressions
Imports EDSL.Controls
Imports EDSL.Controls.Wizard
Imports TPDx2021
Imports TPDx2021.tpdxEnums
Imports System.IO

Partial Public Class frmTBDWizard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The result defaults to True, so a page with no branch, or with an empty one, passes. A
    ''' message shown without clearing the result is only a warning. CurrentProject is read once
    ''' from frmMain.myProject, and the code below uses both names for the same project.
    ''' </summary>
    Public Function ValidatePage(page As WizardPageBase) As Boolean
        ValidatePage = True
        Dim validator As Regex
        Dim CurrentProject As UKBRData2021.Project = frmMain.myProject

        ' Select Case True takes the first Case whose page comparison holds, so each page is
        ' handled by one branch only.
        Select Case True
            Case page Is WizardPageBase1

                If CurrentProject.Building.SourceSets.Count = 0 Then
                    ValidatePage = False
                    MsgBox("Import a source .tbd file before proceeding")
                ElseIf NotionalFilesExist() <> "" Then
                    ValidatePage = False
                    MsgBox("Specified Notional TBD does not exist: " & NotionalFilesExist())
                End If

            Case page Is WizardPageBase2
                Select Case CurrentProject.Building.Country
                    Case UKBRData2021.CountryType.Wales
                        ' No Checks
                    Case UKBRData2021.CountryType.England, UKBRData2021.CountryType.Scotland
                        ' For England and Scotland these foundation checks only show a message and
                        ' leave the result True. The order matters: zero storeys is caught before
                        ' the question about a single storey.
                        If CurrentProject.Building.FoundationAreaMethod = UKBRData2021.FoundationAreaMethod.Specify_Value AndAlso CurrentProject.Building.FoundationArea = 0 Then
                            MsgBox("Building foundation area should be greater than zero.")
                        ElseIf (CurrentProject.Building.FoundationAreaMethod = UKBRData2021.FoundationAreaMethod.NumberOfStoreys) AndAlso (CurrentProject.Building.NumberOfStoreys = 0) Then
                            MsgBox("Number of storeys must be greater than zero.")
                        ElseIf CurrentProject.Building.FoundationAreaMethod = UKBRData2021.FoundationAreaMethod.NumberOfStoreys AndAlso CurrentProject.Building.NumberOfStoreys = 1 Then
                            MsgBox("Number of storeys is set to 1. Is this correct? See NCM Modelling Guide for definition of foundation area.")
                        End If
                    Case Else
                        ' Any country other than the three listed throws here, before the weather
                        ' file check is reached.
                        Throw New NotImplementedException
                End Select
                Select Case CurrentProject.Building.Country
                    ' England has no weather file requirement, so this branch is empty.
                    Case UKBRData2021.CountryType.England
                    Case UKBRData2021.CountryType.Wales
                        ' Wales and Scotland each need one specific weather file and block the
                        ' page if the source file uses any other.
                        If CurrentProject.Building.WeatherFile <> UKBRData2021.WeatherFile.Cardiff Then
                            MsgBox("The Cardiff weather file must be used in the source tbd file for Building Regulations in Wales.", MsgBoxStyle.Exclamation)
                            ValidatePage = False
                        End If
                    Case UKBRData2021.CountryType.Scotland
                        If CurrentProject.Building.WeatherFile <> UKBRData2021.WeatherFile.Glasgow Then
                            MsgBox("The Glasgow weather file must be used in the source tbd file for Building Regulations in Scotland.", MsgBoxStyle.Exclamation)
                            ValidatePage = False
                        End If
                    Case Else
                        Throw New NotImplementedException
                End Select

            Case page Is WizardPageBase3
                ' Because of AndAlso, the Yes/No prompt appears only when the infiltration panel
                ' has unapplied changes.
                If pnlInfiltration.Changed AndAlso MsgBox("Unapplied changes have been made on the infiltration editor." & vbCrLf & "Apply changes?", MsgBoxStyle.YesNo, "Warning") = MsgBoxResult.Yes Then
                    pnlInfiltration.ApplyChanges()
                Else
                    ' Reached when nothing changed or the user answered No. Clearing the flag
                    ' stops the prompt from being raised again, and ApplyChanges is not called, so
                    ' the edits stay unapplied.
                    pnlInfiltration.Changed = False
                End If
            ' WizardPageBase4, WizardPageBase5 and WizardPageBase8 have no checks and always pass.
            Case page Is WizardPageBase4
            Case page Is WizardPageBase5
            Case page Is WizardPageBase6
                ' When no path is set, the latest database found by NCMConstructionsDBLocator is
                ' taken without asking. If none is found, the page is blocked.
                If CurrentProject.Building.TCDPath Is Nothing Then
                    Dim location As String = NCMConstructionsDBLocator.GetLatestNCMConstructionsVersion()
                    If location IsNot Nothing Then
                        CurrentProject.Building.TCDPath = location
                    Else
                        ValidatePage = False
                        MsgBox("Locate the NCM Constructions database before proceeding")
                    End If
                ElseIf File.Exists(CurrentProject.Building.TCDPath) = False Then
                    ' A stored path that no longer exists is replaced only if the locator finds a
                    ' database and the user agrees to use it.
                    Dim location As String = NCMConstructionsDBLocator.GetLatestNCMConstructionsVersion()
                    If location Is Nothing Then
                        ValidatePage = False
                        MsgBox("Specified NCM Constructions database could not be found. Locate the database before proceeding.")
                    Else
                        Dim answer As MsgBoxResult
                        answer = MsgBox("Specified NCM Constructions database could not be found. Would you like to use the latest version found at " & location & "?", MsgBoxStyle.YesNo)
                        If answer = MsgBoxResult.Yes Then
                            CurrentProject.Building.TCDPath = location
                        Else
                            ValidatePage = False
                            MsgBox("Locate the NCM Constructions database before proceeding")
                        End If

                    End If


                ElseIf Not (CurrentProject.Building.TCDPath.Contains("6.1e") AndAlso CurrentProject.Building.TCDPath.Contains("2021")) Then
                    ' Reached only when the stored path exists. A path lacking either substring
                    ' "6.1e" or "2021" gets a warning, but the page still passes. A path just
                    ' filled in by the locator never reaches this check.
                    MsgBox("Specified NCM Constructions database may not be appropriate for 2021 regulations.")
                End If
            Case page Is WizardPageBase7
                If pnlLighting.Changed AndAlso MsgBox("Unapplied changes have been made on the lighting editor." & vbCrLf & "Apply changes?", MsgBoxStyle.YesNo, "Warning") = MsgBoxResult.Yes Then
                    pnlLighting.ApplyChanges()
                Else
                    pnlLighting.Changed = False
                End If
            Case page Is WizardPageBase8
            ' TPDx stage pages delegate to the ValidatePage of the panel that is their first
            ' control. The CType cast throws if that control is of another type.
            Case page Is frmMain.TPDXWizard(4)
                ValidatePage = CType(page.Controls(0), pnlStageZones).ValidatePage
            Case page Is frmMain.TPDXWizard(5)
                ValidatePage = CType(page.Controls(0), pnlStageSystems).ValidatePage
            Case page Is frmMain.TPDXWizard(6)
                ValidatePage = CType(page.Controls(0), pnlStageHeatCircs).ValidatePage
                ' HVACMonitoringCheck runs only when the panel has passed. It is given 1 on this
                ' heating circuit page, 2 on the cooling page and 3 on the DHW page.
                If ValidatePage Then ValidatePage = HVACMonitoringCheck(1)
            Case page Is frmMain.TPDXWizard(7)
                ValidatePage = CType(page.Controls(0), pnlStageCoolCircs).ValidatePage
                If ValidatePage Then ValidatePage = HVACMonitoringCheck(2)
            Case page Is frmMain.TPDXWizard(8)
                ValidatePage = CType(page.Controls(0), pnlStageDHWCircs).ValidatePage
                If ValidatePage Then ValidatePage = HVACMonitoringCheck(3)
            Case page Is frmMain.TPDXWizard(9)
                ValidatePage = CType(page.Controls(0), pnlStageRenewables).ValidatePage
            Case page Is frmMain.TPDXWizard(10)
                ValidatePage = CType(page.Controls(0), pnlStageFuelSources).ValidatePage


                ' In Scotland, each geothermal, ground-source or water-source fuel source gets its
                ' own warning. The page result is still the one the panel returned.
                If CurrentProject.Building.Country = UKBRData2021.CountryType.Scotland Then
                    For Each fuelsrc As IFuelSource In CurrentProject.Building.TPDxSource.Plantroom.FuelSources
                        Select Case fuelsrc.Type
                            Case FuelType.GeothermalEnergy, FuelType.HeatPumpGroundSource, FuelType.HeatPumpWaterSource
                                MsgBox($"Warning: {fuelsrc.Name} not included in Tables 7 or 8 of NCM Modelling Guide for Scotland, 2022.")
                        End Select

                    Next
                End If
                ' foundDH marks the first district heating source. The second one triggers the
                ' warning and Exit For, so the warning shows at most once. For example, sources
                ' [DH, gas, DH] warn on the third item. The result is not changed.
                Dim foundDH As Boolean = False
                For Each fuelsrc As IFuelSource In CurrentProject.Building.TPDxSource.Plantroom.FuelSources
                    If FuelIsDistrictHeating(fuelsrc.Type) Then
                        If foundDH Then
                            MsgBox("Warning: Only a single district heating fuel source is permitted.")
                            Exit For
                        End If
                        foundDH = True
                    End If
                Next


            Case page Is WizardPageBase10
                ' Each EPC check below Returns False at once. When one fails, the certifier and
                ' building address fields further down are not saved.
                If CurrentProject.Building.DoEPCCalcs Then
                    ' The assessor number must be four letters followed by six digits. For
                    ' example, ABCD123456 matches, while ABC1234567 fails.
                    validator = New Regex("^[A-Za-z]{4}[0-9]{6}$")
                    If String.IsNullOrEmpty(CurrentProject.EPCData.GENERAL.C_REG_NUMBER) OrElse Not validator.Match(CurrentProject.EPCData.GENERAL.C_REG_NUMBER).Success Then
                        MsgBox("A correctly formatted assessor number has not been entered." & vbNewLine & "An assessor number should be 4 letters followed by 6 digits.")
                        Return False
                    Else
                        If CurrentProject.Building.Country = UKBRData2021.CountryType.Scotland Then
                            ' Scotland requires exactly ten digits, and an empty reference fails.
                            validator = New Regex("^[0-9]{10}$")
                            If String.IsNullOrEmpty(CurrentProject.EPCData.GENERAL.UPRN) OrElse Not validator.Match(CurrentProject.EPCData.GENERAL.UPRN).Success Then
                                MsgBox("A correctly formatted property reference has not been entered." & vbNewLine & "A property reference should be 10 digits.")
                                Return False
                            Else

                                ' Save PER (Scotland) and England Rating (English TER)
                                Double.TryParse(txtPotentialCO2.Text, frmMain.myProject.EPCData.bw.PER)
                                ' These TryParse calls write straight into the EPC data, so text
                                ' that does not parse stores 0. When cbEnglandEPCRating is
                                ' unchecked, -7777 is stored instead of a parsed value.
                                If cbEnglandEPCRating.Checked Then Integer.TryParse(txtEnglandEPCRating.Text, frmMain.myProject.EPCData.bw.S_ENG_EPC_RATING) Else frmMain.myProject.EPCData.bw.S_ENG_EPC_RATING = (-7777)
                                Double.TryParse(txtSTER2002.Text, frmMain.myProject.EPCData.bw.S_TER_2002)
                            End If

                        Else
                            ' Outside Scotland the reference may be left empty. Otherwise it must
                            ' be 10 or 12 digits, or 20 digits each optionally followed by
                            ' hyphens, such as 1234-5678-9012-3456-7890.
                            validator = New Regex("^(\d{10}|\d{12}|(\d[-]*){20})$")
                            If Not String.IsNullOrEmpty(CurrentProject.EPCData.GENERAL.UPRN) AndAlso Not validator.Match(CurrentProject.EPCData.GENERAL.UPRN).Success Then
                                MsgBox("A correctly formatted property reference has not been entered." & vbNewLine & "A property reference should be 10 or 12 digits (UPRN) or 20 digits (RRN).")
                                Return False
                            End If

                        End If
                    End If
                    ' The NOS level must be chosen whatever the country.
                    If CurrentProject.EPCData.bw.NOS_LEVEL = UKBRData2021.epcNOSLevel.NoInput Then
                        MsgBox("NOS Level of Building has not been set.")
                        Return False
                    End If
                    If CurrentProject.EPCData.HaveEAC Then
                        ' The activation code is checked only when HaveEAC is set, and it must
                        ' then be exactly 8 characters.
                        If String.IsNullOrEmpty(CurrentProject.EPCData.EPCGEN_EAC) OrElse CurrentProject.EPCData.EPCGEN_EAC.Length <> 8 Then
                            MsgBox("An EPCgen.net activation code should be 8 characters if it is being used.")
                            Return False
                        End If
                    End If
                    ' The exact kW value is checked only when no rated output band has been
                    ' chosen.
                    If CurrentProject.EPCData.AIR_CON_QUESTIONNAIRE.AIR_CON_KW = UKBRData2021.epcAirConKw.NoInput AndAlso CurrentProject.EPCData.AIR_CON_QUESTIONNAIRE.AIR_CON_KW_EXACT < 0 Then
                        MsgBox("Rated output cannot be less than 0kW.")
                        Return False
                    End If
                    ' Certifier details are copied from the text boxes only once every EPC check
                    ' above has passed.
                    CurrentProject.EPCData.GENERAL.P_Name = txtProjName.Text
                    CurrentProject.EPCData.GENERAL.C_NAME = txtCertName.Text
                    CurrentProject.EPCData.GENERAL.C_TELEPHONE = txtCertTelephone.Text
                    CurrentProject.EPCData.GENERAL.C_ADDRESS = txtCertAddress.Text
                    CurrentProject.EPCData.GENERAL.C_CITY = txtCertCity.Text
                    CurrentProject.EPCData.GENERAL.C_POSTCODE = txtCertPostcode.Text
                    CurrentProject.EPCData.GENERAL.C_EMAIL = txtCertEmail.Text
                    CurrentProject.EPCData.GENERAL.C_PROTOCOL_ORG = txtAccreditationScheme.Text
                    CurrentProject.EPCData.GENERAL.C_PROTOCOL_ORG_WEB = txtAccreditationSchemeWeb.Text
                End If

                ' The building address fields are saved whether or not EPC calculations are
                ' switched on.
                frmMain.myProject.EPCData.GENERAL.B_ADDRESS_0 = txtAddress0.Text
                frmMain.myProject.EPCData.GENERAL.B_ADDRESS_1 = txtAddress1.Text
                frmMain.myProject.EPCData.GENERAL.B_ADDRESS_2 = txtAddress2.Text
                frmMain.myProject.EPCData.GENERAL.B_ADDRESS_3 = txtAddress3.Text
                frmMain.myProject.EPCData.GENERAL.B_ADDRESS_4 = txtProjCity.Text
                frmMain.myProject.EPCData.GENERAL.B_ADDRESS_5 = txtProjPostcode.Text

                ' B_Address is rebuilt from an empty string. Non-empty B_ADDRESS_0 to B_ADDRESS_3
                ' values are joined with ", ", so "1 High St", "" and "Leeds" give "1 High St,
                ' Leeds" with no doubled separator.
                frmMain.myProject.BRUKLData.General.B_Address = ""
                If Not String.IsNullOrEmpty(frmMain.myProject.EPCData.GENERAL.B_ADDRESS_0) Then frmMain.myProject.BRUKLData.General.B_Address &= frmMain.myProject.EPCData.GENERAL.B_ADDRESS_0
                If Not String.IsNullOrEmpty(frmMain.myProject.EPCData.GENERAL.B_ADDRESS_1) Then
                    If Not String.IsNullOrEmpty(frmMain.myProject.BRUKLData.General.B_Address) Then frmMain.myProject.BRUKLData.General.B_Address &= ", "
                    frmMain.myProject.BRUKLData.General.B_Address &= frmMain.myProject.EPCData.GENERAL.B_ADDRESS_1
                End If
                If Not String.IsNullOrEmpty(frmMain.myProject.EPCData.GENERAL.B_ADDRESS_2) Then
                    If Not String.IsNullOrEmpty(frmMain.myProject.BRUKLData.General.B_Address) Then frmMain.myProject.BRUKLData.General.B_Address &= ", "
                    frmMain.myProject.BRUKLData.General.B_Address &= frmMain.myProject.EPCData.GENERAL.B_ADDRESS_2
                End If
                If Not String.IsNullOrEmpty(frmMain.myProject.EPCData.GENERAL.B_ADDRESS_3) Then
                    If Not String.IsNullOrEmpty(frmMain.myProject.BRUKLData.General.B_Address) Then frmMain.myProject.BRUKLData.General.B_Address &= ", "
                    frmMain.myProject.BRUKLData.General.B_Address &= frmMain.myProject.EPCData.GENERAL.B_ADDRESS_3
                End If
                ' B_ADDRESS_4 and B_ADDRESS_5 hold the city and postcode, and they go to their own
                ' BRUKL fields instead of into B_Address.
                frmMain.myProject.BRUKLData.General.B_CITY = frmMain.myProject.EPCData.GENERAL.B_ADDRESS_4
                frmMain.myProject.BRUKLData.General.B_POSTCODE = frmMain.myProject.EPCData.GENERAL.B_ADDRESS_5
                ' B_Type flows from the BRUKL data into the EPC data, not the other way round.
                CurrentProject.EPCData.GENERAL.B_Type = CurrentProject.BRUKLData.General.B_Type

                ' This check runs after the address has been saved, so a negative load blocks the
                ' page but the address edits are kept. Or evaluates both comparisons, which has no
                ' side effects here.
                If (CurrentProject.Building.AncillaryFanLoad < 0) Or (CurrentProject.Building.AncillaryPumpLoad < 0) Then
                    MsgBox("Ancillary loads cannot be less than 0")
                    Return False
                End If

        End Select

    End Function

End Class
