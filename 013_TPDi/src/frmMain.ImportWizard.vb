' Runs the manufacturer data import wizard. InitialiseForm localises every caption and removes
' component pages the model has nothing to receive. Each page's panel is initialised when the page
' is shown and validated on Next. Finish resets the shared ImportInfo and debug text, then hands
' bgwImport to a modal progress dialog. DoImport runs on the worker thread while progress events
' update that dialog, and on completion the counts in infoImport become a summary message and the
' dialog is closed.
Imports System.Text
Imports EDSL.Controls.Wizard
Imports EDSL.Controls
Imports EDSL.Controls.Tree
Imports EDSL.Controls.Tree.NodeControls

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Member Variable Declarations"

#End Region

#Region "Form Initialisation" '********************************************
    ''' <summary>
    ''' The UI culture is set before any lookup because rm.GetString(name) resolves against the
    ''' current thread's CurrentUICulture, so the captions below come out in the chosen language.
    ''' </summary>
    Public Sub InitialiseForm()
        Threading.Thread.CurrentThread.CurrentUICulture = Globalization.CultureInfo.GetCultureInfo(tpdiGlobals.OurLanguage)

        wzdWelcome.Description2 = rm.GetString("STR_ThisToolWillGuideYouThroughTheSteps")
        wzdWelcome.Title = rm.GetString("LBL_WelcomeToTheTasSystemsManufacturerDW")

        wzdPageDatabasePath.Description = rm.GetString("LBL_NavigateToTheLocationOfTheTPDIDatabase")
        wzdPageDatabasePath.Title = rm.GetString("LBL_SelectDatabasePath")
        wzdPagePlant.Description = rm.GetString("LBL_DragDatabaseEntriesHPComponents")
        wzdPagePlant.Title = rm.GetString("LBL_SelectHeatPumps")
        wzdPageAir.Description = rm.GetString("LBL_DragDatabaseEntriesDXCoilComponents")
        wzdPageAir.Title = rm.GetString("LBL_SelectDXCoils")
        wzdPageBoilers.Description = rm.GetString("LBL_DragDatabaseEntriesBoilerComponents")
        wzdPageBoilers.Title = rm.GetString("LBL_SelectBoilers")
        wzdPageExchangers.Description = rm.GetString("LBL_DragDatabaseEntriesRecoveryVentilatorComponents")
        wzdPageExchangers.Title = rm.GetString("LBL_SelectRecoveryVentilators")
        wzdPageChilledBeams.Description = rm.GetString("LBL_DragDatabaseEntriesChilledBeamComponents")
        wzdPageChilledBeams.Title = rm.GetString("LBL_SelectChilledBeams")

        wzdFinish.Description2 = rm.GetString("STR_ToCompleteFinishToCompleteBack")
        wzdFinish.Title = rm.GetString("LBL_Finish")

        'Panels are initialised in Page_Shown Event
        tcManufacturer.Header = rm.GetString("LBL_Manufacturer")
        tcDXCoil.Header = rm.GetString("LBL_DXCoilUnit")
        tcSize.Header = rm.GetString("LBL_SizekW")

        Me.Manufacturer.Header = rm.GetString("LBL_Manufacturer")
        Me.OutdoorUnit.Header = rm.GetString("LBL_AirSourceHeatPump")
        Me.CoolingCapacity.Header = rm.GetString("LBL_CoolingCapacity")
        Me.CoolingInput.Header = rm.GetString("LBL_CoolingPowerInput")
        Me.HeatingCapacity.Header = rm.GetString("LBL_HeatingCapacity")
        Me.HeatingInput.Header = rm.GetString("LBL_HeatingPowerInput")
        Me.Text = rm.GetString("LBL_TasSystemsManufacturerDataWizard")

        'Remove unnecessary pages
        Dim blnImportableComponents As Boolean = False
        ' Each component page is kept only when the model has that kind of component, and
        ' blnImportableComponents records whether at least one kind was found.
        If tpdiGlobals.tpdiModel.HasHeatPumps Then
            blnImportableComponents = True
        Else
            wzdImport.Pages.Remove(wzdPagePlant)
        End If

        If tpdiGlobals.tpdiModel.HasDXCoils Then
            blnImportableComponents = True
        Else
            wzdImport.Pages.Remove(wzdPageAir)
        End If

        If tpdiGlobals.tpdiModel.HasBoilers Then
            blnImportableComponents = True
        Else
            wzdImport.Pages.Remove(wzdPageBoilers)
        End If

        If tpdiGlobals.tpdiModel.HasExchangers Then
            blnImportableComponents = True
        Else
            wzdImport.Pages.Remove(wzdPageExchangers)
        End If

        If tpdiGlobals.tpdiModel.HasChilledBeams Then
            blnImportableComponents = True
        Else
            wzdImport.Pages.Remove(wzdPageChilledBeams)
        End If

        'Warn and remove the component pages if there are no plant rooms or importable components in the model
        If Not tpdiGlobals.tpdiModel.HasPlantRooms OrElse Not blnImportableComponents Then
            ' Plant rooms are required as well as components, so a model with heat pumps but no
            ' plant rooms still loses every component page, leaving only the pages not listed
            ' here.
            MsgBox(rm.GetString("LBL_NoImportableComponentsFoundInModel"))

            wzdImport.Pages.Remove(wzdPagePlant)
            wzdImport.Pages.Remove(wzdPageAir)
            wzdImport.Pages.Remove(wzdPageBoilers)
            wzdImport.Pages.Remove(wzdPageExchangers)
            wzdImport.Pages.Remove(wzdPageChilledBeams)
        End If
    End Sub

#End Region

#Region "Wizard Events" '**************************************************
    Private Sub wzdImport_PageShown(sender As Object, e As WizardForm.EventNextArgs) Handles wzdImport.PageShown
        ' Panels are initialised only once the page control has been created. TryCast lets pages
        ' whose first control is not a pnlBase, such as the welcome and finish pages, pass without
        ' error.
        If e.CurrentPage.Created Then
            'Call the initialise function of the search pages once the parent wizard page is shown
            Dim pnl = TryCast(e.CurrentPage.Controls(0), pnlBase)
            If pnl IsNot Nothing Then pnl.Initialise()
        End If
    End Sub

    Private Sub wzdImport_Next(sender As Object, e As WizardForm.EventNextArgs) Handles wzdImport.Next
        ' The first and last indexes are treated as the welcome and finish pages and are not
        ' validated. Every page in between must hold a pnlBase as its first control, or DirectCast
        ' throws. For example, with five pages only indexes 1 to 3 are checked.
        If e.CurrentPage.Index > 0 AndAlso e.CurrentPage.Index < wzdImport.Pages.Count - 1 Then
            Dim pnl = DirectCast(e.CurrentPage.Controls(0), pnlBase)

            If Not pnl.ValidatePage Then
                ' A step of zero keeps the wizard on the current page when the panel reports
                ' invalid input.
                e.Step = 0
            End If
        End If
    End Sub

    Private Sub wzdImport_Back(sender As Object, e As WizardForm.EventNextArgs) Handles wzdImport.Back
    End Sub

    ''' <summary>
    ''' The debug text and ImportInfo are reset so counts from an earlier run do not reach the
    ''' summary. ShowDialog blocks here until RunWorkerCompleted closes the dialog.
    ''' </summary>
    Private Sub wzdImport_Finish(sender As Object, e As WizardForm.EventNextArgs) Handles wzdImport.Finish
        strDebugMessages.Clear()

        infoImport = New ImportInfo()

        DlgProgress = New dlgProgress()
        DlgProgress.bgw = bgwImport
        DlgProgress.ShowDialog()
    End Sub

    Private Sub bgwImport_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bgwImport.DoWork
        ' Culture is per thread, so the UI culture set in InitialiseForm does not carry over to
        ' this worker thread and must be set again before DoImport builds any localised text.
        Threading.Thread.CurrentThread.CurrentUICulture = Globalization.CultureInfo.GetCultureInfo(tpdiGlobals.OurLanguage)
        DoImport()
    End Sub

    Private Sub bgwImport_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles bgwImport.ProgressChanged
        ' BackgroundWorker raises this on the UI thread, so the dialog's controls can be set
        ' directly. The percentage must lie within the progress bar's range.
        DlgProgress.pbProgress.Value = e.ProgressPercentage
        DlgProgress.lblMessage.Text = e.UserState
    End Sub

    Private Sub bgwImport_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgwImport.RunWorkerCompleted
        ' On failure the error is shown and the dialog closed without a summary, since infoImport
        ' may be only partly filled.
        If e.Error IsNot Nothing Then
            MsgBox(e.Error.Message, MsgBoxStyle.Critical)
            DlgProgress.Close()
            Exit Sub
        End If

        ' Only non-zero counts produce a line, and fan association failures are reported only
        ' under their parent count. For example, iDXC = 3 and iFanFails = 1 give two lines, while
        ' iFanFails alone gives none.
        Dim lstMessages As New List(Of String)
        If infoImport.iASHP > 0 Then lstMessages.Add(String.Format(rm.GetString("FMT_AirSourceHeatPumpsImported"), infoImport.iASHP.ToString))
        If infoImport.iWSHP > 0 Then lstMessages.Add(String.Format(rm.GetString("FMT_WaterSourceHeatPumpsImported"), infoImport.iWSHP.ToString))

        If infoImport.iDXCU > 0 Then
            lstMessages.Add(String.Format(rm.GetString("FMT_DXCoilUnitsImported"), infoImport.iDXCU.ToString))
        End If
        If infoImport.iDXC > 0 Then
            'Count any DX coils that cannot be associated with fan models
            lstMessages.Add(String.Format(rm.GetString("FMT_DXCoilsImported"), infoImport.iDXC.ToString))
            If infoImport.iFanFails > 0 Then lstMessages.Add(String.Format(rm.GetString("FMT_DXCoilsCouldNotBeAssociatedWithFan"), infoImport.iFanFails.ToString))
        End If

        If infoImport.iMB > 0 Then lstMessages.Add(String.Format(rm.GetString("FMT_MultiBoilersImported"), infoImport.iMB.ToString))
        If infoImport.iSB > 0 Then lstMessages.Add(String.Format(rm.GetString("FMT_SingleBoilersImported"), infoImport.iSB.ToString))

        If infoImport.iExchanger > 0 Then
            lstMessages.Add(String.Format(rm.GetString("FMT_RecoveryVentilatorsImported"), infoImport.iExchanger.ToString))
            If infoImport.iSupplyFanFails > 0 Then lstMessages.Add(String.Format(rm.GetString("FMT_RecoveryVentilatorNotAssociatedSupplyFan"), infoImport.iSupplyFanFails.ToString))
            If infoImport.iExtractFanFails > 0 Then lstMessages.Add(String.Format(rm.GetString("FMT_RecoveryVentilatorNotAssociatedExtractFan"), infoImport.iExtractFanFails.ToString))
        End If

        If infoImport.iChilledBeam > 0 Then lstMessages.Add(String.Format(rm.GetString("FMT_ChilledBeamsImported"), infoImport.iChilledBeam.ToString))

        ' A heading goes first: "complete" when any count was reported, otherwise the
        ' zero-components text, so the message is never empty.
        If lstMessages.Count > 0 Then
            lstMessages.Insert(0, rm.GetString("LBL_DataImportComplete"))
        Else
            lstMessages.Insert(0, rm.GetString("LBL_0ComponentsImported"))
        End If

        Dim strMessage As String = ""
        ' Lines are joined with newlines and no trailing separator. The heading plus two counts
        ' gives a three-line message.
        For Each Str As String In lstMessages
            If Not String.IsNullOrEmpty(strMessage) Then strMessage &= vbNewLine
            strMessage &= Str
        Next

        MsgBox(strMessage)

        ' Closing the dialog ends the ShowDialog call in wzdImport_Finish.
        DlgProgress.Close()
    End Sub
#End Region

#Region "Quick Methods"
    ''' <summary>
    ''' Cases are tried in order and the first case-insensitive prefix match wins, so "TasSystems"
    ''' maps to the Tas icon and any unlisted name to the unknown icon. strManuName must not be
    ''' Nothing, because ToLower is called on it.
    ''' </summary>
    Private Function GetManufacturerIconIndex(strManuName As String) As TPD.tpdManufacturerIcon
        'placed here in 0_Global because some imports are custom and depend on manufacturer
        Select Case True
            Case strManuName.ToLower.StartsWith("tas") : Return TPD.tpdManufacturerIcon.IDX_MANUFACTURER_TAS
            Case strManuName.ToLower.StartsWith("mitsubishi") : Return TPD.tpdManufacturerIcon.IDX_MANUFACTURER_MITSUBISHI
            Case strManuName.ToLower.StartsWith("zalmezo") : Return TPD.tpdManufacturerIcon.IDX_MANUFACTURER_ZALMEZO
            Case Else : Return TPD.tpdManufacturerIcon.IDX_MANUFACTURER_UNKNOWN
        End Select
    End Function

#End Region

End Class
