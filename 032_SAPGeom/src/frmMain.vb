' These handlers drive the wizard's page transitions. On Next, the page being left is validated
' and the following page is prepared. On Back from page 4, the full button set is restored.
' Setting e.Step to 0 and exiting blocks the move. Pages share myElementKeyRing, HaveReadSetupFile
' and globalOptions, so the order of pages matters: the keyring is updated before the elements
' grid rebinds, and options are copied onto the generate panel just before it shows.
Partial Public Class frmMain
    Private Sub wizform_Next(ByVal sender As Object, ByVal e As EDSL.Controls.Wizard.WizardForm.EventNextArgs) Handles wizform.Next

        Select Case Me.wizform.PageIndex
            Case 0
                ' step 1

                If Not Me.PanelCreateDwellings.ValidatePage() Then
                    ' A zero step keeps the wizard on the dwellings page until it validates.
                    e.Step = 0
                    Exit Sub
                End If
                ' Update Keyring with any added coldareas/corrpaces
                UpdateKeyring()
                ' Refresh Datagrid showing building elements
                Me.PanelBuildingElements.dgvBE.CurrentCell = Nothing
                ' Rebinding after UpdateKeyring makes the grid show the cold areas and spaces just
                ' added. CurrentCell was cleared first so no selection refers to the old rows.
                Me.PanelBuildingElements.dgvBE.DataSource = myElementKeyRing
                Me.PanelBuildingElements.dgvBE.Refresh()
                ' Update ignore Constructs
                Me.PanelBuildingElements.HideUnused()

            Case 1
                ' step 2
                If Not Me.PanelBuildingElements.ValidatePage() Then
                    e.Step = 0
                    Exit Sub
                End If
                ' The first visit builds the living panel. Later visits only refresh it, so the
                ' existing panel state is updated rather than rebuilt.
                If Not Me.PanelLiving.isInitialised Then
                    Me.PanelLiving.Initialise()
                Else
                    Me.PanelLiving.UpdateLivingInfo()
                End If


            Case 2
                ' step 3 storeys
                If Not Me.PanelStoreys.isInitialised AndAlso Not HaveReadSetupFile Then
                    ' If a setup file was read, UpdateStoreyInfo runs even on the first visit, so
                    ' the loaded storeys are refreshed rather than replaced. Storey validation
                    ' happens only when leaving page 3.
                    Me.PanelStoreys.Initialise()
                Else
                    Me.PanelStoreys.UpdateStoreyInfo()
                End If
            Case 3
                ' step 4 checks
                If Not Me.PanelStoreys.ValidatePage() Then
                    e.Step = 0
                    Exit Sub
                End If

                ' need to set up bridging/image options on form
                ' done here in case options changed by some other means (XML)

                Me.PanelGenerate.RadioButtonSumBr.Checked = globalOptions.SummariseBridges
                ' The two radio buttons are always set to opposite states from the single
                ' SummariseBridges flag.
                Me.PanelGenerate.RadioButtonDetBr.Checked = Not globalOptions.SummariseBridges
                Me.PanelGenerate.chbxExtra.Checked = globalOptions.ExtraBridgingInfo
                ' Extra bridging info and wireframe are enabled only in detailed mode. For
                ' example, with SummariseBridges True, the summary option is checked and both
                ' boxes are disabled while keeping their stored checked values.
                Me.PanelGenerate.chbxExtra.Enabled = Not globalOptions.SummariseBridges
                Me.PanelGenerate.chbxWireframe.Checked = globalOptions.WireframeImages
                Me.PanelGenerate.chbxWireframe.Enabled = Not globalOptions.SummariseBridges


                ' Each export and zone-group checkbox mirrors its globalOptions flag one-to-one,
                ' picking up any values loaded from XML.
                Me.PanelGenerate.CheckBoxNHER.Checked = globalOptions.PlanAssessorXML
                Me.PanelGenerate.CheckBoxDesignSAP.Checked = globalOptions.DesignSAPXML
                Me.PanelGenerate.CheckBoxJPADesigner.Checked = globalOptions.JPADesignerXML
                Me.PanelGenerate.cbBEZERO.Checked = globalOptions.ReExport
                Me.PanelGenerate.CheckBoxCreateZoneGroups.Checked = globalOptions.CreateZoneGroups
        End Select

    End Sub

    Private Sub wizform_Back(ByVal sender As Object, ByVal e As EDSL.Controls.Wizard.WizardForm.EventNextArgs) Handles wizform.Back

        Select Case Me.wizform.PageIndex
            Case 4
                ' The Or combines the button flags, so Finish, Cancel, Back and Next are all shown
                ' when Back fires with PageIndex 4.
                wizform.WizardButtons = EDSL.Controls.Wizard.WizardForm.TWizardsButtons.btnFinish Or
                EDSL.Controls.Wizard.WizardForm.TWizardsButtons.btnCancel Or
                EDSL.Controls.Wizard.WizardForm.TWizardsButtons.btnBack Or
                EDSL.Controls.Wizard.WizardForm.TWizardsButtons.btnNext

        End Select


    End Sub


End Class
