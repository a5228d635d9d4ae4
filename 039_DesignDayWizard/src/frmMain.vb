' Runs the design-day wizard. On load it checks the active building document, reloads any saved
' report XML and builds one reusable panel per step, keyed by number. Moving forward validates the
' current page's panel, may jump two pages to skip heating or cooling zone setup, and initialises
' the target page's panel with a shared frmMainPanelArgs object that carries choices between
' steps. Moving back makes the same skips without reinitialising anything. Closing is refused
' while a report is running; otherwise it disposes the viewers, deletes the ASHRAE panel's
' temporary folder and releases the document and COM references.
Option Explicit On

Imports System.IO
Imports System.Globalization
Imports System.Xml.Serialization
Imports System.Threading

Public Class frmMain


    ''' <summary>
    ''' Panels keyed by step: 1 options, 2 custom weather, 102 ASHRAE weather (the alternative for
    ''' the same page), 3 heating zones, 4 cooling zones, 6 reports. Each is created once in Load
    ''' and reused on every visit, so it keeps its state between visits.
    ''' </summary>
    Private wizardControls As Dictionary(Of Integer, pnlBase)
    ''' <summary>
    ''' The same instance is passed to every panel's Initialise. Its usingAshraeAsWeatherDataSource
    ''' flag decides which weather panel is shown and validated.
    ''' </summary>
    Private panelArgs As frmMainPanelArgs = New frmMainPanelArgs

    Private Sub wzdDesignDay_Load(sender As System.Object, e As System.EventArgs) Handles wzdDesignDay.Load

        ' This is set first, before any title or message text below is fetched.
        Thread.CurrentThread.CurrentUICulture = CultureInfo.GetCultureInfo(OurLanguage())

        pgWelcome.Title = RM.GetString("WzdPgWelcome_Title")
        pgWelcome.Description2 = RM.GetString("Wzd_PgWelcome_Description2")
        Me.Text = RM.GetString("Me_Title")


        ' Copies the opened document's path and object into the working fields used below;
        ' FormClosing releases them again.
        TBDFilePath = Filepath
        theTBD = tbdActiveDoc


        ' Clears the heating and cooling selections and any loaded XML data, so the wizard starts
        ' with none.
        SelectedHeatingDesignWeatherDict.Clear()
        SelectedCoolingDesignWeatherDict.Clear()
        savedDataFromXML = Nothing
        ashraeXMLData = Nothing

        'Create all the panel controls we will add to the wizard pages. just do it once and re-use.
        wizardControls = New Dictionary(Of Integer, pnlBase)
        wizardControls.Add(0, New pnlBase)
        wizardControls.Add(1, New pnlOptions)
        wizardControls.Add(2, New pnlCustomWeatherSetup)
        wizardControls.Add(102, New pnlASHRAEWeatherSetup)
        wizardControls.Add(3, New pnlHDDZoneSetup)
        wizardControls.Add(4, New pnlCDDZoneSetup)
        wizardControls.Add(5, New pnlBase)
        wizardControls.Add(6, New pnlReports)

        ' The panels are built before these checks because each Close below raises FormClosing,
        ' which looks panels up in wizardControls.
        If Filepath = "" Then
            MessageBox.Show(RM.GetString("WzgPgWelcome_NoTBDFile"), RM.GetString("Error1"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Close()
            Exit Sub
        End If

        ' GetZone(0) returning Nothing is treated as a building without zones, and the wizard
        ' closes.
        If theTBD.Building.GetZone(0) Is Nothing Then
            MessageBox.Show(RM.GetString("WzgPgWelcome_NoZones"), RM.GetString("Error1"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Close()
            Exit Sub
        End If

        ' zoneindex here counts schedules. The loop walks them until GetSchedule returns Nothing,
        ' and a repeated name closes the form. For example, schedules A, B, A stop the wizard at
        ' the third.
        Dim zoneindex As Integer = 0
        Dim scheduleNames As New List(Of String)
        While Not (theTBD.Building.GetSchedule(zoneindex) Is Nothing)
            Dim sc As TBD.schedule = theTBD.Building.GetSchedule(zoneindex)
            If scheduleNames.Contains(sc.name) Then
                MessageBox.Show(RM.GetString("WzgPgWelcome_2Schedules1Name"), RM.GetString("Error1"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Me.Close()
                Exit Sub
            End If
            scheduleNames.Add(sc.name)
            zoneindex = zoneindex + 1
        End While

        'If there is an xml report save from a previous run, load it to update the UI in initialise
        Try
            ' For C:\Jobs\Office.tbd, tbdDirectory is 7. The Insert at index 7 appends to the
            ' 7-character substring, giving C:\Jobs\Report XMLs. The file name becomes
            ' OfficeDD.xml, because the .tbd match ignores case. A path with no separator gives
            ' -1, Substring throws, and the catch reports a read error.
            Dim tbdDirectory = TBDFilePath.LastIndexOf(Path.DirectorySeparatorChar)
            Dim xmlReportDirectory As String = TBDFilePath.Substring(0, tbdDirectory).Insert(tbdDirectory, Path.DirectorySeparatorChar & "Report XMLs")
            Dim xmlReportFilename As String = Replace(TBDFilePath.Replace("\", "/").Split("/"c).Last, ".tbd", "DD.xml", Compare:=CompareMethod.Text)

            XMLExists = File.Exists(xmlReportDirectory.Insert(xmlReportDirectory.Length, Path.DirectorySeparatorChar + xmlReportFilename))
            If XMLExists Then
                Dim xmlTextReader = New StreamReader(xmlReportDirectory.Insert(xmlReportDirectory.Length, Path.DirectorySeparatorChar + xmlReportFilename))
                Dim xmlFormatter As XmlSerializer = New XmlSerializer(GetType(DesignDayXML))
                savedDataFromXML = TryCast(xmlFormatter.Deserialize(xmlTextReader), DesignDayXML)
                xmlTextReader.Close()
            End If
        Catch ex As Exception
            ' Any failure, from building the path to deserialising, is reported, and the wizard
            ' carries on as if no saved XML exists.
            MessageBox.Show(RM.GetString("WzgPgWelcome_XmlReadError"), RM.GetString("Error1"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            XMLExists = False
        End Try

        ' Remove any design day records from the tbd that the user set up. this is to clean the file 
        Try
            ' Errors are swallowed so a failed cleanup does not stop the wizard opening.
            removeDesignDays(theTBD.Building)
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' The Next handler calls this with the page about to be shown. It titles the page, docks that
    ''' step's panel into its host and calls Initialise(panelArgs), closing the whole form if that
    ''' returns False.
    ''' </summary>
    Public Sub InitPage(ByVal page As EDSL.Controls.Wizard.WizardPageBase)
        Select Case True
            Case page Is pgWelcome
            'nothing is initialized as this is a static page
            Case page Is pgChooseDD
                page.Title = RM.GetString("Wzd_PgChooseDD_Title")
                page.Description = RM.GetString("Wzd_PgChooseDD_Description")
                Dim currentControl = wizardControls.Item(1)
                panelOptionsPage.Controls.Add(currentControl)
                currentControl.Dock = DockStyle.Fill
                If Not currentControl.Initialise(panelArgs) Then
                    Me.Close()
                    Exit Sub
                End If
            Case page Is pgCustomWeatherSelection
                page.Title = RM.GetString("WzgPgCustomWeatherSelection_Title")
                page.Description = RM.GetString("WzgPgCustomWeatherSelection_Desc")
                Dim currentControl As pnlBase
                ' The source is checked on every visit. The host is cleared first, so only the
                ' panel for the current source is shown.
                If panelArgs.usingAshraeAsWeatherDataSource Then
                    currentControl = wizardControls.Item(102)
                Else
                    currentControl = wizardControls.Item(2)
                End If
                panelPageCustomWeatherSource.Controls.Clear()
                panelPageCustomWeatherSource.Controls.Add(currentControl)
                currentControl.Dock = DockStyle.Fill
                If Not currentControl.Initialise(panelArgs) Then
                    Me.Close()
                    Exit Sub
                End If

            Case page Is pgHDDZoneSetup
                page.Title = RM.GetString("Wzg_PgHDDZoneSetup_Title")
                page.Description = RM.GetString("Wzg_PgHDDZoneSetup_Description")

                Dim currentControl = wizardControls.Item(3)
                pnlparamsHDDZones.Controls.Add(currentControl)
                currentControl.Dock = DockStyle.Fill
                If Not currentControl.Initialise(panelArgs) Then
                    Me.Close()
                    Exit Sub
                End If

            Case page Is pgCDDZoneSetup
                page.Title = RM.GetString("pnlCDDZoneSetup_Title")
                page.Description = RM.GetString("pnlCDDZoneSetup_Description")
                Dim currentControl = wizardControls.Item(4)
                pnlParamsCDDZone.Controls.Add(currentControl)
                currentControl.Dock = DockStyle.Fill
                If Not currentControl.Initialise(panelArgs) Then
                    Me.Close()
                    Exit Sub
                End If
            Case page Is pgGenerate
                page.Title = RM.GetString("pgGenerate_Title")
                page.Description = RM.GetString("pgGenerate_Description")
                lblProgress.Text = RM.GetString("Wzg_PgGenerate_lblProgress_StartProgress")
                ' The form's close box is hidden while generation runs; the report page restores
                ' it.
                Me.ControlBox = False
                generate()
                ' Once generate() returns, all wizard buttons are removed.
                wzdDesignDay.WizardButtons = EDSL.Controls.Wizard.WizardForm.TWizardsButtons.tbNone
            Case page Is pgReport
                page.Title = RM.GetString("WzgPgReports_Title")
                page.Description = RM.GetString("WzgPgReports_Description")
                Dim currentControl = wizardControls.Item(6)
                pnlPageReports.Controls.Add(currentControl)
                currentControl.Dock = DockStyle.Fill
                If Not currentControl.Initialise(panelArgs) Then
                    Me.Close()
                End If
                ' Restores the close box hidden on the generate page.
                Me.ControlBox = True
            Case page Is pgFinish
                page.Title = RM.GetString("Me_Title")
                page.Description = RM.GetString("WzgPgFinish_Description")
                ' The finish page offers Next, Close and Back. Pressing Back from it narrows this
                ' to Back alone.
                wzdDesignDay.WizardButtons = EDSL.Controls.Wizard.WizardForm.TWizardsButtons.tbNext _
                        Or EDSL.Controls.Wizard.WizardForm.TWizardsButtons.tbClose _
                        Or EDSL.Controls.Wizard.WizardForm.TWizardsButtons.tbBack
        End Select
    End Sub
    Private Sub frmMain_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing

        Try

            ' A non-null cancelToken on the report panel means a report is still being produced,
            ' so the close is cancelled.
            Dim reportControls As pnlReports = TryCast(wizardControls.Item(6), pnlReports)
            If reportControls IsNot Nothing Then
                If reportControls.cancelToken IsNot Nothing Then
                    MessageBox.Show(RM.GetString("pnlReports_CannotCloseWhileReportBeingProducedWarning"), RM.GetString("Warning"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    e.Cancel = True
                    Exit Sub
                Else
                    ' Releases the report viewer's sandbox AppDomain before disposing the viewer
                    ' itself.
                    reportControls.rpvReports.LocalReport.ReleaseSandboxAppDomain()
                    reportControls.rpvReports.Dispose()
                End If
            End If

            Dim cddWeatherControls As pnlCustomWeatherSetup = TryCast(wizardControls.Item(2), pnlCustomWeatherSetup)

            If cddWeatherControls IsNot Nothing Then
                cddWeatherControls.PegoWeather.Dispose()

            End If

            Dim ashraeCDDWeatherControls As pnlASHRAEWeatherSetup = TryCast(wizardControls.Item(102), pnlASHRAEWeatherSetup)
            If ashraeCDDWeatherControls IsNot Nothing Then
                ashraeCDDWeatherControls.PegoASHARECDDWeather.Dispose()
            End If
            ashraeCDDWeatherControls.DeleteTempDirectory()

            ' Drops both document references, then frees the COM object through ClearCOMObject
            ' before clearing its field.
            theTBD = Nothing
            tbdActiveDoc = Nothing

            EDSL.Controls.FileAccess.ClearCOMObject(theGALDAVIA)
            theGALDAVIA = Nothing


        Catch ex As Exception
            ' Cleanup errors are shown with full details. e.Cancel stays False, so the form still
            ' closes.
            MessageBox.Show(RM.GetString("frmMain_ClosingError") + String.Format(" {0}", ex.ToString()), RM.GetString("Error1"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ' WizardForm events



    Private Sub wzdDesignDay_Next(ByVal sender As System.Object, ByVal e As EDSL.Controls.Wizard.WizardForm.EventNextArgs) Handles wzdDesignDay.Next


        ' e.Step = 0 keeps the wizard on the current page when the panel's ValidatePage fails;
        ' e.Step = 2 skips the next page.
        Select Case True
            Case e.CurrentPage Is pgChooseDD
                Dim currentPageControls As pnlBase = wizardControls.Item(1)
                If Not currentPageControls.ValidatePage Then
                    e.Step = 0
                End If
            Case e.CurrentPage Is pgCustomWeatherSelection
                Dim currentPageControls As pnlBase
                If panelArgs.usingAshraeAsWeatherDataSource Then
                    currentPageControls = wizardControls.Item(102)
                Else
                    currentPageControls = wizardControls.Item(2)
                End If

                If Not currentPageControls.ValidatePage Then
                    e.Step = 0
                End If
                ' When the weather page is valid and no heating day is wanted, the wizard jumps
                ' over the heating zone page to the cooling zone page.
                If e.Step <> 0 Then
                    If Not createHDD Then
                        e.Step = 2
                    End If
                End If

            Case e.CurrentPage Is pgHDDZoneSetup
                Dim currentPageControls = wizardControls.Item(3)
                If Not currentPageControls.ValidatePage Then
                    e.Step = 0
                Else
                    ' Likewise, when no cooling day is wanted, the wizard goes from heating zones
                    ' straight to generation.
                    If Not createCDD Then
                        e.Step = 2
                    End If
                End If
            Case e.CurrentPage Is pgCDDZoneSetup
                Dim currentPageControls = wizardControls.Item(4)
                If Not currentPageControls.ValidatePage Then
                    e.Step = 0
                End If
            Case e.CurrentPage Is pgReport
                Dim currentPageControls = wizardControls.Item(6)
                If Not currentPageControls.ValidatePage Then
                    e.Step = 0
                End If
        End Select
        ' The target page is initialised before the wizard moves, at the current index plus the
        ' final step. Pages with no case above, such as the welcome page, keep e.Step as passed
        ' in.
        If e.Step <> 0 Then
            InitPage(wzdDesignDay.Pages(wzdDesignDay.PageIndex + e.Step))

        End If


    End Sub

    ''' <summary>
    ''' Back makes the same skips as Next but calls no InitPage, so panels keep the state they
    ''' already had.
    ''' </summary>
    Private Sub wzdDesignDay_Back(ByVal sender As System.Object, ByVal e As EDSL.Controls.Wizard.WizardForm.EventNextArgs) Handles wzdDesignDay.Back


        Select Case True
            Case e.CurrentPage Is pgCDDZoneSetup
                ' Without a heating day, Next skipped the heating zone page. Back from cooling
                ' zones therefore jumps two pages, to the weather page.
                If Not createHDD Then
                    e.Step = 2
                End If
            Case e.CurrentPage Is pgGenerate
                If Not createCDD Then
                    ' Going back from generation with no cooling day skips the cooling zone page
                    ' and lands on the heating zone page, as Next skipped it.
                    e.Step = 2
                End If
            Case e.CurrentPage Is pgFinish
                ' Leaves only Back. InitPage restores the full button set when the finish page is
                ' entered again.
                wzdDesignDay.WizardButtons = EDSL.Controls.Wizard.WizardForm.TWizardsButtons.tbBack
        End Select


    End Sub
    ''' <summary>
    ''' Closing raises FormClosing, which does all of the resource cleanup.
    ''' </summary>
    Private Sub wzdDesignDay_Finish(ByVal sender As System.Object, ByVal e As EDSL.Controls.Wizard.WizardForm.EventNextArgs) Handles wzdDesignDay.Finish


        'Nothing todo ,just let it close

        Me.Close()


    End Sub

End Class
