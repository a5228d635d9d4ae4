' Runs a multi-page wizard in which each page is paired with a panel that initialises and
' validates that step, and the Next and Back handlers adjust the step count to skip pages before
' initialising the destination panel. The constructor reads command-line arguments to set the work
' type and paths, reads a shared directory from the current user's registry, and keeps a running
' 3D document only when its file name matches the requested path. A timer repeats a licence check
' on a background thread at random intervals, and a false result raised through the license object
' ends the process. The run-jobs panel is swapped between local and distributed implementations
' when the options panel reports a change of calculation method.
Imports EDSL.Controls
Imports EDSL.Controls.Wizard
Imports System.Collections.ObjectModel
Imports TasPeerWCFComm
Imports TAS3D

Public Class frmMain

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        lchecker = New Timer()
        rand = New Random()
        ' Random.Next excludes its upper bound, so the first check comes after 35 to 59 seconds;
        ' for example, Next returning 40 gives 40000 ms.
        lchecker.Interval = rand.Next(35,60)*1000

        ' Subscribed before ManualCheck runs, so any result event raised by that first check is
        ' handled.
        AddHandler license.ManualCheckResultChanged, AddressOf ManualCheckResultEvent
        lchecker.Start()
        ManualCheck()

        ' Add any initialization after the InitializeComponent() call.
        WizardPagePanels.Add(WizardWelcomePage, Nothing)
        ' The welcome page maps to Nothing; InitPage and ValidatePage treat a Nothing panel as
        ' success.
        WizardPagePanels.Add(WizardPageOptions, pnlOptions1)
        WizardPagePanels.Add(WizardPageWeather, pnlWeatherSelection)
        WizardPagePanels.Add(WizardPageZoneSelect, pnlZoneSelection)
        WizardPagePanels.Add(WizardPageRunJobs, pnlCalculation)
        WizardPagePanels.Add(WizardPageSaveCBDM, pnlSaveCBDM)
        WizardPagePanels.Add(WizardPageSummary, pnlDisplayReport)

        For Each pnl as pnlBase In WizardPagePanels.Values
            If Not pnl Is Nothing Then
                AddHandler pnl.UnlockControlsRequest, AddressOf unlockControlsRequestHandler
            End If

        Next

        theApp.wzdType = Nothing
        If CommandLineArgs.Count > 0 Then

            ' In the -cbdmPath form, the second argument is the document path, which is opened at
            ' once; a failed open throws out of the constructor.
            If CommandLineArgs.Item(0) = "-cbdmPath" Then
                theApp.WzdData.t3dRootPath = CommandLineArgs.Item(1)

                'Open T3DFile to retrieve param[0] if exist
                T3dActiveDoc = AutomationHelper.CreateInstanceT3D(10, 50)
                If T3dActiveDoc.Open(theApp.WzdData.t3dRootPath) = False Then
                    Throw New Exception("Couldn't open T3D")
                End If
                theApp.wzdType = WorkType.CBDM
            Else

                ' Otherwise the first argument is converted to a WorkType. CalcDistribution reads
                ' six further arguments in a fixed order: distribution mode, document path, tbd
                ' path, start day, end day and step size.
                theApp.wzdType = CommandLineArgs.Item(0)
                Select Case theApp.wzdType
                    Case WorkType.Config
                        theApp.WzdData.t3dRootPath = CommandLineArgs.Item(1)
                    Case WorkType.CBDM
                        theApp.WzdData.t3dRootPath = CommandLineArgs.Item(1)
                    Case WorkType.CalcDistribution
                        theApp.WzdData.Distribute = CType(CommandLineArgs.Item(1), WizardData.CalcDistribution)
                        theApp.WzdData.t3dRootPath = CommandLineArgs.Item(2)
                        theApp.WzdData.tbdRootPath = CommandLineArgs.Item(3)
                        theApp.WzdData.intStartDay = CInt(CommandLineArgs.Item(4))
                        theApp.WzdData.intEndDay = CInt(CommandLineArgs.Item(5))
                        theApp.WzdData.intStepSize = CInt(CommandLineArgs.Item(6))
                End Select
            End If

            If theApp.wzdType = WorkType.CBDM Then
                'CBDM Wizard
                'Turn on help pages
                For Each pg as WizardPageBase In WizardPagePanels.Keys
                    pg.HelpAvailable = True
                Next
            End If
        Else
            ' End stops the process here, so nothing after this point runs when there are no
            ' arguments.
            MessageBox.Show("By design this application is not run stand alone.", "Tas User Peer",
                             MessageBoxButtons.OK, MessageBoxIcon.Information)
            End
        End If

        Dim wizardSet As Microsoft.Win32.RegistryKey
        wizardSet = My.Computer.Registry.CurrentUser.OpenSubKey("Software\EDSL\TasManager\Directories")
        ' If the key is missing, UNCDirectory keeps whatever value it already had.
        If wizardSet IsNot Nothing Then
            theApp.WzdData.UNCDirectory = CStr(wizardSet.GetValue("SharedUNCDirectory"))
            wizardSet.Close()
        End If

        Try
            If T3dActiveDoc Is Nothing Then
                ' GetObject with a null path attaches to an already running instance; a failure is
                ' caught below.
                T3dActiveDoc = CType(GetObject(Nothing, "TAS3D.T3DDocument"), T3DDocument)
            End If
            If Not T3dActiveDoc Is Nothing Then
                Dim strWzdFileName As String = System.IO.Path.GetFileName(theApp.WzdData.t3dRootPath)
                Dim strT3dFileName As String = System.IO.Path.GetFileName(T3dActiveDoc.filePath)
                ' Only file names are compared, and the comparison is case-sensitive, so "a.t3d"
                ' against "A.t3d" drops the attached document.
                If (strWzdFileName.CompareTo(strT3dFileName) <> 0) Then
                    'Don't want to accident a open T3D with different name
                    T3dActiveDoc = Nothing
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("Failed to launch the wizard. Close all Tas3Ds/Ecobims and try again.", "Tas3D",
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Returning here skips InitialiseForm, so a CalcDistribution run does not jump to the
            ' run page.
            Return
        End Try

        InitialiseForm()
    End Sub

    ''' <summary>
    ''' Field initialisers run before the constructor body, so this Nothing does not overwrite the
    ''' Random created in New.
    ''' </summary>
    Dim rand as Random = Nothing

    Async Sub lchecker_tick() Handles lchecker.Tick
        ' Stopping the timer prevents a second tick from starting while the awaited check is still
        ' running; it restarts only after the check completes.
        lchecker.Stop()
        ' Later checks come every 62 to 191 seconds.
        lchecker.Interval = rand.Next(62,192)*1000

        'Do the check in a new thread. We don't want the peer app to open a new T3D this
        'will create a problem if the user is trying to save work.
        Await Task.Run(
            Sub()
                ' This local variable shadows the form's field, so the background check never
                ' replaces or releases the form's own document.
                Dim T3dActiveDoc As T3DDocument
                T3dActiveDoc = AutomationHelper.CreateInstanceT3D(50, 250)
                If T3dActiveDoc Is Nothing Then
                    ' No instance available counts as a failed check.
                    license.setOK(False)

                Else
                    license.setOK(T3dActiveDoc.SetProcessIdle("82f3f9fb-10bd-48d7-88cb-332c1312ab01"))
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(T3dActiveDoc)
                End If
            End Sub)

        lchecker.Start()
    End Sub

    ''' <summary>
    ''' Declared WithEvents so that lchecker_tick's Handles clause follows the instance assigned in
    ''' the constructor.
    ''' </summary>
    Private WithEvents lchecker As Timer = Nothing
    Sub HelpButtonEventHandler() Handles wzdDaylight.Help
        If theApp.wzdType = WorkType.CBDM Then
            ' The help file is expected next to the entry assembly; if it is absent, the button
            ' does nothing.
            Dim helpfilename As String = IO.Path.Combine(IO.Path.GetDirectoryName(System.Reflection.Assembly.GetEntryAssembly().Location), "cbdm.chm")

            If IO.File.Exists(helpfilename) Then
                Process.Start(helpfilename)
            End If
        End If
    End Sub

    Private Sub ManualCheck()
        ' Runs synchronously on the UI thread during construction, unlike the timer checks.
        Dim theT3d As T3DDocument = AutomationHelper.CreateInstanceT3D(10, 50)
        If theT3d IsNot Nothing Then
            license.LicenseCheck2 = theT3d.SetProcessIdle("82f3f9fb-10bd-48d7-88cb-332c1312ab01")
            System.Runtime.InteropServices.Marshal.ReleaseComObject(theT3d)
        Else
            license.LicenseCheck2 = False
        End If
    End Sub

    Private Sub ManualCheckResultEvent(ByVal r as Boolean)
        If Not r then
            MessageBox.Show("Licensing Error.", "Tas License Error",
                             MessageBoxButtons.OK, MessageBoxIcon.Error)
            Environment.Exit(0)
        End If
    End Sub

    ''' <summary>
    ''' A distribution job skips straight to the run page, initialises its panel and locks Back, so
    ''' the earlier pages cannot be reached.
    ''' </summary>
    Sub InitialiseForm()
        If theApp.wzdType = WorkType.CalcDistribution Then
            wzdDaylight.StepNext(WizardPageRunJobs.Index)
            InitPage(WizardPageRunJobs.Index)
            wzdDaylight.LockBackBtn()
        End If
    End Sub


    ''' <summary>
    ''' Read during field initialisation, before the constructor body that depends on it.
    ''' </summary>
    Private CommandLineArgs As ReadOnlyCollection(Of String) = My.Application.CommandLineArgs

    Private WithEvents WizardPagePanels As New Dictionary(Of WizardPageBase, pnlBase)

    ''' <summary>
    ''' Looks the page up by index. A page with no panel succeeds, and an index that matches no page
    ''' throws.
    ''' </summary>
    Private Function InitPage(ByVal index As Integer) As Boolean
        For Each pg In WizardPagePanels.Keys
            If pg.Index = index Then
                Dim pnl As pnlBase = WizardPagePanels(pg)
                If Not pnl Is Nothing Then
                    Return pnl.Initialise
                Else
                    Return True
                End If
            End If
        Next
        Throw New NotImplementedException("Panel not in page/panel lookup.")
    End Function

    Private Function InitPage(ByVal page As WizardPageBase) As Boolean
        ' The dictionary indexer throws if the page was never registered.
        Dim pnl As pnlBase = WizardPagePanels(page)
        If Not pnl Is Nothing Then
            Return pnl.Initialise
        Else
            Return True
        End If
    End Function

    Private Sub wzdDaylight_Back(ByVal sender As System.Object, ByVal e As WizardForm.EventNextArgs) Handles wzdDaylight.Back
        ' Back from the run page outside CBDM uses the same larger step as wzdDaylight_Next.
        If theApp.wzdType <> WorkType.CBDM AndAlso e.CurrentPage.Index = WizardPageRunJobs.Index Then
            ' For example, a step of 1 becomes 2, landing two indices back.
            e.Step += 1
        End If

        'Skipping the save CBDM page for LEED.
        If (e.CurrentPage.Index - 1) = WizardPageSaveCBDM.Index AndAlso theApp.WzdData.CBDMCalculationType = CBDMCalcType.Leed Then
            e.Step += 1
        End If

        ' Only the destination page's panel is initialised; the page being left is not validated
        ' on Back.
        InitPage(e.CurrentPage.Index - e.Step)
    End Sub

    ''' <summary>
    ''' Handles both FormClosing and the wizard's Finish, so closing the window by either route
    ''' disposes the weather graphs and ends the program.
    ''' </summary>
    Private Sub wzdDaylight_Finish(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.FormClosing, wzdDaylight.Finish
        ' Cleanup handled by the form closing event on the pole graphs
        If Not (pnlWeatherSelection Is Nothing) Then
            ' Dont try and dispose them if they were never asigned
            If Not (pnlWeatherSelection.PegoDirect Is Nothing) Then
                pnlWeatherSelection.PegoDirect.Dispose()
            End If
            If Not (pnlWeatherSelection.PegoDiffuse Is Nothing) Then
                pnlWeatherSelection.PegoDiffuse.Dispose()
            End If
        End If

        ' End the program
        Application.Exit()
        End
    End Sub

    Private Sub wzdDaylight_Next(ByVal sender As System.Object, ByVal e As WizardForm.EventNextArgs) Handles wzdDaylight.Next
        If Not ValidatePage(e.CurrentPage) Then
            ' A step of 0 keeps the wizard on the current page when validation fails.
            e.Step = 0
            Return
        End If

        ' Outside CBDM, leaving the weather page advances two indices instead of one, skipping the
        ' page after it.
        If theApp.wzdType <> WorkType.CBDM AndAlso e.CurrentPage.Index = WizardPageWeather.Index Then
            e.Step += 1
        End If

        If e.CurrentPage.Index = WizardPageRunJobs.Index AndAlso Not pnlCalculation.bFinished Then
            'Progress page & Not cleanning up
            'It would be better if pnlCalculation in GUI thread completed all the background work instead of prompt user with MsgBox.
            If TypeOf pnlCalculation Is pnlStageCalcDistrib AndAlso CType(pnlCalculation, pnlStageCalcDistrib).GetNextWorker() Is Nothing Then
                MsgBox("No workers found.", MsgBoxStyle.Exclamation)
            Else
                ' The controls stay locked until the panel raises UnlockControlsRequest, which
                ' reaches unlockControlsRequestHandler.
                wzdDaylight.LockControls()
                pnlCalculation.RunCalc()
            End If
            ' Lowering the step keeps Next from moving on while the calculation runs; a step of 1
            ' becomes 0.
            e.Step = e.Step - 1
            Return
        End If

        'Skipping the save CBDM page for LEED.
        If (e.CurrentPage.Index + 1) = WizardPageSaveCBDM.Index AndAlso theApp.WzdData.CBDMCalculationType = CBDMCalcType.Leed Then
            ' Forward counterpart of the LEED skip in the Back handler.
            e.Step += 1
        End If

        InitPage(e.CurrentPage.Index + e.Step)
    End Sub
    ''' <summary>
    ''' A page without a panel always passes.
    ''' </summary>
    Public Function ValidatePage(ByVal page As WizardPageBase) As Boolean
        If WizardPagePanels(page) Is Nothing Then
            Return True
        End If
        Return WizardPagePanels(page).ValidatePage()
    End Function

    Private Sub CalcImplementationMethodChangedHandler(ByVal method As CalcImplementationMethod) Handles pnlOptions1.CalculationMethodChanged
        If method = CalcImplementationMethod.Distributed Then
            ' A panel of the requested type is kept as is, with its state, and the method returns
            ' early.
            If Not (TypeOf (pnlCalculation) Is pnlStageCalcDistrib) Then
                pnlCalculation = New pnlStageCalcDistrib
            Else
                Return
            End If
        Else
            If Not (TypeOf (pnlCalculation) Is pnlLocalCalc) Then
                pnlCalculation = New pnlLocalCalc
            Else
                Return
            End If
        End If

        ' These layout values make the new panel fill the run page in the same way as the panel it
        ' replaces.
        Me.pnlCalculation.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or _
                                         System.Windows.Forms.AnchorStyles.Bottom) _
                                         Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.pnlCalculation.Location = New System.Drawing.Point(0, 0)
        Me.pnlCalculation.Name = "PnlPageBase4"
        Me.pnlCalculation.Size = New System.Drawing.Size(760, 424)
        Me.pnlCalculation.TabIndex = 0
        If (Me.WizardPageRunJobs.Controls.Count > 0) Then
            ' Assumes the panel being replaced is the page's first child control.
            Me.WizardPageRunJobs.Controls.RemoveAt(0)
        End If
        Me.WizardPageRunJobs.Controls.Add(Me.pnlCalculation)
        ' The dictionary must point at the new panel so that InitPage, ValidatePage and Next use
        ' it.
        Me.WizardPagePanels.Item(Me.WizardPageRunJobs) = Me.pnlCalculation
        ' The constructor hooked only the original panel, so each replacement needs its own
        ' handler.
        AddHandler pnlCalculation.UnlockControlsRequest, AddressOf unlockControlsRequestHandler
        WizardPageRunJobs.Description = pnlCalculation.getDescription
    End Sub

    Private Sub unlockControlsRequestHandler()
        wzdDaylight.UnlockControls()
    End Sub
End Class
