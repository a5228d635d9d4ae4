Option Explicit On
Imports libTDE

Public Class ctlPCMBE
    Private Sub ComboBox1_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles PCMComboBox.DrawItem

        ' The nine names are indexed by e.Index and must stay in the order of ProductImageList and
        ' of the product cases in the other handlers.
        Dim PCMBNames() As String = {("Armstrong        CoolZone"), ("Scherff            Acousic Plaster PCM"), ("Rigips CH        Alba balance 23"),
                                     ("Rigips CH        Alba balance 26"), ("RALLETEC               Elastocoat C - PCM"), ("SG Weber       weber.mur clima 23"),
                                     ("SG Weber       weber.mur clima 26"), ("EBB                 PCM Clay Board 23"), ("EBB                 PCM Clay Board 25")}
        ' Any exception while drawing is swallowed, so a failing item is left unpainted instead of
        ' breaking the combo box paint.
        Try
            ' Index -1 is raised when there is no item to draw, such as an empty selection, so
            ' nothing is painted then.
            If e.Index <> -1 Then
                If (e.Index <= 8) Then

                    ' The text area starts 15 px right of the item edge, so the fill does not
                    ' cover the image drawn at the left edge.
                    Dim ItemNamesRect As New RectangleF((e.Bounds.X + 15), e.Bounds.Y, e.Bounds.Width, e.Bounds.Height)
                    ' The highlight needs both focus and selected; a selected item without focus
                    ' draws like an unselected one.
                    If ((e.State And DrawItemState.Focus) = DrawItemState.Focus And (e.State And DrawItemState.Selected) = DrawItemState.Selected) Then
                        ' The image list is read through theExplorerForm.CtlPCMBE1, not Me, so
                        ' drawing depends on that instance being set.
                        e.Graphics.DrawImage(theExplorerForm.CtlPCMBE1.ProductImageList.Images(e.Index), e.Bounds.Left, e.Bounds.Top)
                        e.Graphics.FillRectangle(Brushes.LightBlue, ItemNamesRect)
                        e.Graphics.DrawString(PCMBNames(e.Index).ToString(), PCMComboBox.Font, SystemBrushes.ControlText, ItemNamesRect)
                        e.DrawFocusRectangle()
                    Else
                        e.Graphics.DrawImage(theExplorerForm.CtlPCMBE1.ProductImageList.Images(e.Index), e.Bounds.Left, e.Bounds.Top)
                        e.Graphics.FillRectangle(Brushes.White, ItemNamesRect)
                        e.Graphics.DrawString(PCMBNames(e.Index).ToString(), PCMComboBox.Font, SystemBrushes.ControlText, ItemNamesRect)
                        e.DrawFocusRectangle()
                    End If
                End If

                ' These sizes are reapplied on every item draw, so any size set elsewhere is
                ' overwritten at the next paint.
                PCMComboBox.Size = New Size(225, 21)
                PCMComboBox.DropDownHeight = 144
                PCMComboBox.DropDownWidth = 225

            End If
        Catch
        End Try
    End Sub

    Private Sub ComboBox1_MeasureItem(ByVal sender As Object, ByVal e As System.Windows.Forms.MeasureItemEventArgs) Handles PCMComboBox.MeasureItem
        e.ItemHeight = theExplorerForm.CtlPCMBE1.ProductImageList.ImageSize.Height
        e.ItemWidth = theExplorerForm.CtlPCMBE1.ProductImageList.ImageSize.Width
    End Sub

    Private Sub PCMComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles PCMComboBox.SelectedIndexChanged
        'Change defaults for different categories of PCM mats in combo box
        rbInsert.Enabled = True
        rbSubMat.Enabled = True
        rbSubCon.Enabled = True
        ' Each product's width below is the width of one layer.
        pcmLayers = 1
        ' The cases assume each item's value converts to its position 0–8, the same order as the
        ' name array and ProductImageList used when drawing.
        Select Case PCMComboBox.SelectedItem
            Case 0 'Armstrong CoolZone
                tbnumLayers.Enabled = False
                tbPCMwidth.Enabled = False
                rbInsert.Enabled = True
                rbSubMat.Enabled = True
                rbSubCon.Enabled = True
                ' The width must be written before the count. If the count text actually changes,
                ' tbnumLayers_TextChanged recomputes the width from it, and for variable products
                ' it scales the one-layer width the box holds.
                tbPCMwidth.Text = 0.023
                tbnumLayers.Text = 1
                pbProductImage.Image = My.Resources.Armstrong_CoolZone_152
                rtbProductInfo.Text = "Armstrong:" + vbCrLf + vbCrLf + "CoolZone is an innovative ceiling tile solution. The purpose of CoolZone is keeping living and work areas at a steady temperature around the clock with no " +
                    "need for AC. CoolZone is ideally suited to climates that drop below 20° at night. In the hot afternoon, the ceiling panels absorb the heat and keep the" +
                    " room pleasantly cool. Overnight, they release the energy throughout the room while using the cool night ventilation to change back to their solid state. "
            Case 1 'Scherff - Acoustic plaster
                tbnumLayers.Enabled = True
                tbPCMwidth.Enabled = True
                rbInsert.Enabled = True
                rbSubMat.Enabled = True
                rbSubCon.Enabled = True
                ' If the count handler runs for this product, 1 × 0.01 is raised to its 0.08
                ' minimum; otherwise confirming raises it.
                tbPCMwidth.Text = 0.01
                tbnumLayers.Text = 1
                pbProductImage.Image = My.Resources.Scherff_152
                rtbProductInfo.Text = "Scherff:" + vbCrLf + vbCrLf + "The Acoustic Plaster PCM from company Scherff combines sound absorption and climate control in the same material and is therefore able to provide two important physical properties in one product. Scherffs' ""all-rounder"" fulfils highest requirements for acoustics" +
                    " and pleasant temperatures in new buildings and refurbishment projects."
            Case 2, 3 'Rigips CH
                tbnumLayers.Enabled = True
                tbPCMwidth.Enabled = False
                rbInsert.Enabled = True
                rbSubMat.Enabled = True
                rbSubCon.Enabled = True
                tbPCMwidth.Text = 0.025
                tbnumLayers.Text = 1
                pbProductImage.Image = My.Resources.rigips_152
                rtbProductInfo.Text = "Rigips: " + vbCrLf + vbCrLf + "Micronal PCM-modified massive gypsum boards of the product family Alba are available at Saint Gobain Rigips in Switzerland. Thanks to a PCM load of 3 kg/m² PCM the dry wall" +
                    " boards are able to provide a constant and pleasant room temperature. Alba balance is 2,5 cm thick and comparable to a conventional double covered g" +
                    "ypsum plasterboard. These boards are ideal for use in partition walls, facings or suspended ceilings."
            Case 4 'RALLETEC Elastocoat C - PCM
                tbnumLayers.Enabled = True
                tbPCMwidth.Enabled = True
                rbInsert.Enabled = True
                rbSubMat.Enabled = True
                ' This product cannot replace the whole construction, so insert mode is forced.
                ' Each Checked change runs the radio handlers, which refresh the images and the
                ' confirm button.
                rbSubCon.Enabled = False
                rbInsert.Checked = True
                rbSubMat.Checked = False
                rbSubCon.Checked = False
                tbPCMwidth.Text = 0.005
                tbnumLayers.Text = 1
                pbProductImage.Image = My.Resources.ralletec_152
                rtbProductInfo.Text = "RALLETEC:" + vbCrLf + vbCrLf + "A unique polyurethane solution is provided by RALLETEC Polyurethanes GmbH. Elastocoat C - PCM can be applied in industrial applications on various surfaces like meta" +
                    "l or wood. Being a coating the layer thickness is variable (0,5 - 1,5 cm) and allows custom tailored end market products for walls and ceilings."
            Case 5, 6 'SG Weber weber.mur clima 23/26
                tbnumLayers.Enabled = True
                tbPCMwidth.Enabled = True
                rbInsert.Enabled = True
                rbSubMat.Enabled = True
                rbSubCon.Enabled = True
                tbPCMwidth.Text = 0.01
                tbnumLayers.Text = 1
                pbProductImage.Image = My.Resources.sg_weber_152
                rtbProductInfo.Text = "SG Weber:" + vbCrLf + vbCrLf + "The machine- applied PCM plaster ""weber.mur clima 23/26"" from Saint-Gobain Weber has a load of 20 % Micronal PCM. As a development product the former 'Maxit Clima' was the first produ" +
                    "ct at all which used Micronal PCM. Therefore processing experience has been available since 2001. Lead time for orders is approx. 4 weeks, minimum order volume is 10mt."
            Case 7, 8 'EBB PCM Clay Board 23/25
                tbnumLayers.Enabled = True
                tbPCMwidth.Enabled = False
                rbInsert.Enabled = True
                rbSubMat.Enabled = True
                rbSubCon.Enabled = True
                tbPCMwidth.Text = 0.01
                tbnumLayers.Text = 1
                pbProductImage.Image = My.Resources.ebb_152
                rtbProductInfo.Text = "EBB:" + vbCrLf + vbCrLf + "Eco Building Boards unfired clay lining boards are a sustainable & practical alternative to gypsum plasterboards and can be used in a wide range of new build and retro" +
                    "fit projects. The finished surface with a fine plaster coat is practically indistinguishable from standard drywall." + vbCrLf + vbCrLf +
                     "The EBB boards combine the advantages of drywall construction for internal walls and ceilings, with the amazing properties of clay as natural, l" +
                     "ow-carbon footprint building material. By incorporating Micronal® PCM from RALLETEC the products have significantly enhanced thermal mass." + vbCrLf + vbCrLf +
                     "The EBB PCM Clay Boards consist of a 4mm backing board, 10mm clay/Micronal® layer held within a paper honeycomb and can be finished with a 2-3m" +
                     "m plaster layer."
        End Select

        'If only one item on the list do not enable the 'Substitute material' radio button.
        If ListView2.Items.Count = 1 Then
            ' With a single layer listed, material substitution is never offered for any product.
            rbSubMat.Enabled = False
        End If

        If rbSubCon.Enabled = False AndAlso rbSubMat.Enabled = False AndAlso rbInsert.Enabled = False Then
            MsgBox("WARNING: Construction set up not appropriate for PCM product.", MsgBoxStyle.Exclamation, UtilityName)
        End If

        confirmSelectionReady()

    End Sub

    Private Sub ListView2_CheckedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView2.ItemChecked
        buttonConSel.Enabled = False
        enablePCMlv() 'Enable the borders for the layer list view box
        ' The " - Set up complete" suffix marks an element already configured. The list is locked
        ' again straight after being enabled, so a stored set-up cannot be edited by checking
        ' layers.
        If InStr(lblpcmBEname.Text, " - Set up complete") <> 0 Then
            disablePCMlv() 'Disable the borders for the layer list view box
        End If
        '*****************************************************************
        'Purpose: To ensure only one check box on the list is selected
        'Called From: Control holds the checkboxes for PCM layers
        'Subroutines Called: None
        '*****************************************************************

        'Define Variables
        Dim thisListItem As ListViewItem = Nothing
        Dim listItemsChecked As Long = 0
        Dim listItemCounter As Long = 0

        ' Both split positions are rebuilt from scratch on every check change. They are 1-based
        ' list positions, and 0 means no layer chosen; checking the third row gives PCMSplitLayer1
        ' = 3.
        PCMSplitLayer1 = 0
        PCMSplitLayer2 = 0

        'Find the checked items
        For Each thisListItem In Me.ListView2.Items
            thisListItem.Selected = False
            listItemCounter += 1
            If thisListItem.Checked = True Then
                listItemsChecked += 1
                If listItemsChecked = 1 Then
                    'Only one item in list selected thus far
                    rbSubCon.Checked = False
                    If Not rbInsert.Checked AndAlso Not rbSubMat.Checked Then
                        rbInsert.Checked = True
                    End If

                    confirmSelectionReady()

                    'Select the tick box of the checked item
                    thisListItem.Selected = True
                    PCMSplitLayer1 = listItemCounter

                Else
                    'More than one item in list selected - disable the confirm button
                    buttonConSel.Enabled = False
                    thisListItem.Selected = False
                End If
                If listItemsChecked = 2 Then
                    'Second item in list selected
                    rbSubCon.Checked = False
                    If Not rbInsert.Checked AndAlso Not rbSubMat.Checked Then
                        rbInsert.Checked = True
                    End If

                    confirmSelectionReady()

                    'Select the tick box of the checked item
                    thisListItem.Selected = True
                    PCMSplitLayer2 = listItemCounter
                End If
            Else
                thisListItem.Selected = False
            End If
        Next

        If listItemsChecked > 1 Then
            'More than one checked item in list
            MsgBox("Only one phase change material position can be added to each PCM element.", MsgBoxStyle.Information, UtilityName)
            ' Each uncheck raises ItemChecked again, so this handler reruns nested. Once the last
            ' item is cleared, the nested run leaves both split positions at 0.
            For Each thisListItem In Me.ListView2.Items
                thisListItem.Checked = False
            Next
        End If

        For Each PCMMaterial As tdePCM In myTDEDoc.PCMCollection
            ' An element whose stored record already has a first split layer keeps the confirm
            ' button off, even when the new check would otherwise enable it.
            If PCMMaterial.guid = currentPCMelement.GUID Then

                If PCMMaterial.splitLayer1 <> 0 Then
                    buttonConSel.Enabled = False
                End If

            End If
        Next


        'Load the images of the construction material list depending on whether it is checked, if not material is mapped and in insert mode then keep the state image
        '       of this row as reservered PCM material
        UpdateMaterialImages()


    End Sub

    ' The layer count the width box was last worked out for (0: none), and one layer's width of a
    ' variable product, kept while the count is cleared or out of range.
    Private pcmLayers As Single, pcmLayerWidth As Single

    Private Sub tbnumLayers_TextChanged(sender As Object, e As EventArgs) Handles tbnumLayers.TextChanged
        If pcmLayers > 0 AndAlso IsNumeric(tbPCMwidth.Text) Then pcmLayerWidth = tbPCMwidth.Text / pcmLayers
        pcmLayers = 0
        If tbnumLayers.Text <> "" Then
            If IsNumeric(tbnumLayers.Text) Then
                ' Under Option Strict Off these comparisons convert the text to a number. Counts
                ' above 0 and up to 2, including fractions such as 1.5, reach the product cases;
                ' anything else sets the width to 0.
                If tbnumLayers.Text > 0 Then
                    If tbnumLayers.Text <= 2 Then
                        Dim matSelected As Object = PCMComboBox.SelectedItem

                        Select Case matSelected
                            Case 0 'Armstrong CoolZone
                                ' Fixed per-layer thickness: 2 layers give 2 × 0.023 = 0.046 m.
                                Dim protTotal As Single = 0.023 'pills
                                tbPCMwidth.Text = tbnumLayers.Text * protTotal
                            Case 1 'Scherff Acoustic Plaster PCM
                                ' Variable products scale the one-layer width taken from the box
                                ' (over the count it held) rather than a fixed per-layer value.
                                Dim protTotal As Single = pcmLayerWidth 'variable
                                tbPCMwidth.Text = tbnumLayers.Text * protTotal
                                ' The result is held within 0.08–0.2 m; 1 × 0.05 becomes 0.08.
                                If tbPCMwidth.Text < 0.08 Then
                                    tbPCMwidth.Text = 0.08
                                ElseIf tbPCMwidth.Text > 0.2 Then
                                    tbPCMwidth.Text = 0.2
                                End If
                            Case 2 'Rigips Alba balance 23
                                ' 0.025 m per board: 2 boards give 0.05 m.
                                Dim protTotal As Single = 0.025 'board
                                tbPCMwidth.Text = tbnumLayers.Text * protTotal
                            Case 3 'Rigips Alba balance 26
                                Dim protTotal As Single = 0.025 'board
                                tbPCMwidth.Text = tbnumLayers.Text * protTotal
                            Case 4 'RALLETEC Elastocoat C - PCM
                                Dim protTotal As Single = pcmLayerWidth 'variable - coating
                                tbPCMwidth.Text = tbnumLayers.Text * protTotal
                            Case 5 'SG Weber weber.mur clima 23
                                Dim protTotal As Single = pcmLayerWidth 'plaster
                                tbPCMwidth.Text = tbnumLayers.Text * protTotal
                            Case 6 'SG Weber weber.mur clima 26
                                Dim protTotal As Single = pcmLayerWidth 'plaster
                                tbPCMwidth.Text = tbnumLayers.Text * protTotal
                            Case 7 'EBB PCM Clay Board 23
                                ' 0.01 m per layer: 2 layers give 0.02 m.
                                Dim protTotal As Single = 0.01 'plaster
                                tbPCMwidth.Text = tbnumLayers.Text * protTotal
                            Case 8 'EBB PCM Clay Board 25
                                Dim protTotal As Single = 0.01 'plaster
                                tbPCMwidth.Text = tbnumLayers.Text * protTotal
                            ' No selection or an unlisted item gives a width of 0.
                            Case Else
                                tbPCMwidth.Text = 0
                        End Select
                        pcmLayers = tbnumLayers.Text

                    Else
                        tbPCMwidth.Text = 0
                    End If
                Else
                    tbPCMwidth.Text = 0
                End If
            Else
                tbPCMwidth.Text = 0
            End If
        Else
            tbPCMwidth.Text = 0
        End If

        ' Writing tbPCMwidth here does not loop, because that box's handler is bound to LostFocus.
        tbPCMwidth.Text = SymArith(CDbl(tbPCMwidth.Text), 4)
    End Sub

    ''' <summary>
    ''' Bound to LostFocus, not TextChanged, so the product range limits apply only when the user
    ''' leaves the box. Widths written by code, such as by the layer-count handler, are not
    ''' re-clamped here.
    ''' </summary>
    Private Sub tbPCMwidth_TextChanged(sender As Object, e As EventArgs) Handles tbPCMwidth.LostFocus
        'Make sure any additional PCM inputs are only numeric or blank
        If tbPCMwidth.Text <> "" Then
            If IsNumeric(tbPCMwidth.Text) Then
                Dim matSelected As Object = PCMComboBox.SelectedItem
                If matSelected = 1 Then
                    'Min and max values for Scherff Acoustic plaster
                    If CDbl(tbPCMwidth.Text) < 0.08 Then
                        tbPCMwidth.Text = SymArith(0.08, 4)
                    ElseIf CDbl(tbPCMwidth.Text) > 0.2 Then
                        tbPCMwidth.Text = SymArith(0.2, 4)
                    End If
                ElseIf matSelected = 4 Then
                    'Range of 5mm to 15mm for RALLETEC Elastocoat C-PCM
                    Dim varPCMwidth As Single = CSng(tbPCMwidth.Text)
                    ' Example: 0.02 becomes 0.015 and 0.003 becomes 0.005.
                    If varPCMwidth < 0.005 Then
                        tbPCMwidth.Text = SymArith(0.005, 4)
                    ElseIf varPCMwidth > 0.015 Then
                        tbPCMwidth.Text = SymArith(0.015, 4)
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Switching modes raises CheckedChanged on both the old and the new button, so images and
    ''' button state are recomputed twice; the result depends only on the final checks.
    ''' </summary>
    Private Sub rbInsert_CheckedChanged(sender As Object, e As EventArgs) Handles rbInsert.CheckedChanged

        'If material layer is checked and in insert mode then give each material layer in the list view a new image
        'If material layer is checked and in replace mode then give each material layer in the list view a new and old image
        'If material layer is not checked and in insert mode then give each material layer in the list view the old image
        'If material layer is not checked and in replace mode then give each material layer in the list view a new image

        UpdateMaterialImages()
        confirmSelectionReady()
    End Sub

    Private Sub rbSubMat_CheckedChanged(sender As Object, e As EventArgs) Handles rbSubMat.CheckedChanged

        'If material layer is checked and in insert mode then give each material layer in the list view a new image
        'If material layer is checked and in replace mode then give each material layer in the list view a new and old image
        'If material layer is not checked and in insert mode then give each material layer in the list view the old image
        'If material layer is not checked and in replace mode then give each material layer in the list view a new image

        UpdateMaterialImages()
        confirmSelectionReady()
    End Sub

    Private Sub rbSubCon_CheckedChanged(sender As Object, e As EventArgs) Handles rbSubCon.CheckedChanged
        UpdateMaterialImages()

        'If rbSubCon.Checked is true deselect all the checked list view items
        If rbSubCon.Checked Then
            ' Each uncheck re-enters the ItemChecked handler, which disables the confirm button,
            ' so confirmSelectionReady must run after the loop to turn it back on.
            For Each liVw In Me.ListView2.Items
                liVw.Checked = False
            Next
            confirmSelectionReady()
        Else
            'If the substituted construction is set to false button confirm selection set to disable
            buttonConSel.Enabled = False
        End If

    End Sub

    Private Sub buttonConSel_Click(sender As Object, e As EventArgs) Handles buttonConSel.Click
        'Define variables
        Dim myBuildingElementGUID As TBD.buildingElement
        Dim validationOK As Boolean = False

        'Make sure values for number of layers and depth of PCM are numeric
        validationOK = NumericValues()
        If validationOK Then
            'Make sure values for number of layers and depth of PCM are between the limits
            validationOK = ValidationPCM()
        End If


        If validationOK Then
            ' Scherff plaster is held at its 0.08 minimum also when the count handler has not run.
            If PCMComboBox.SelectedItem = 1 AndAlso CDbl(tbPCMwidth.Text) < 0.08 Then tbPCMwidth.Text = SymArith(0.08, 4)
            'Give currentPCMelement properties to myBuildingElementGUID
            myBuildingElementGUID = currentPCMelement

            'Disable the set up button
            buttonConSel.Enabled = False

            'Change the labels to show what config'ns have already been set
            If myTDEDoc.PCMCollection.Count <> 0 Then


                ' Only the first record whose guid matches the current element is updated. With an
                ' empty collection nothing is stored, yet the list is still locked and the file
                ' saved.
                For Each PCMMaterial As tdePCM In myTDEDoc.PCMCollection
                    If PCMMaterial.guid = myBuildingElementGUID.GUID Then
                        'Check what option is selected - Insert, Substitute material or substitute construction
                        '               & add configuration to 
                        If rbInsert.Checked Then
                            'Insert
                            'PCM layer is inserted into the construction
                            PCMMaterial.pcmInserted = True
                            PCMMaterial.pcmSubMat = False
                            PCMMaterial.pcmSubCon = False
                            'pcm materia selected by user
                            PCMMaterial.pcmProductID = PCMComboBox.SelectedItem
                            'first insertion point
                            PCMMaterial.splitLayer1 = PCMSplitLayer1
                            'height of first PCM material
                            PCMMaterial.spaceHeight1 = tbPCMwidth.Text
                            'number of PCM layers to add at first insertion point
                            PCMMaterial.numPCMlayers1 = tbnumLayers.Text
                            'second insertion point
                            PCMMaterial.splitLayer2 = PCMSplitLayer2
                            'height of second PCM material
                            PCMMaterial.spaceHeight2 = tbPCMwidth.Text
                            'number of PCM layers to add at second insertion point
                            PCMMaterial.numPCMlayers2 = tbnumLayers.Text
                            If PCMSplitLayer1 <> 0 AndAlso PCMSplitLayer2 <> 0 Then
                                PCMMaterial.twoInsertionPoints = True
                            End If
                            Exit For

                        ElseIf rbSubMat.Checked Then
                            'Substitute material
                            'PCM layer substitutes the layer chosen by user
                            PCMMaterial.pcmInserted = False
                            PCMMaterial.pcmSubMat = True
                            PCMMaterial.pcmSubCon = False
                            'pcm materia selected by user
                            PCMMaterial.pcmProductID = PCMComboBox.SelectedItem
                            'insertion point (or position above the subsituted material)
                            PCMMaterial.splitLayer1 = PCMSplitLayer1
                            'height of first PCM material
                            PCMMaterial.spaceHeight1 = tbPCMwidth.Text
                            'number of PCM layers to add at first insertion point
                            PCMMaterial.numPCMlayers1 = tbnumLayers.Text
                            Exit For

                        ElseIf rbSubCon.Checked Then
                            'Substitute construction
                            'PCM layer substitutes layers in construction until PCM layer is added
                            PCMMaterial.pcmInserted = False
                            PCMMaterial.pcmSubMat = False
                            PCMMaterial.pcmSubCon = True
                            'pcm materia selected by user
                            PCMMaterial.pcmProductID = PCMComboBox.SelectedItem
                            'height of first PCM material
                            PCMMaterial.spaceHeight1 = tbPCMwidth.Text
                            'insertion point (or position above the subsituted material)
                            PCMMaterial.splitLayer1 = 1
                            'number of PCM layers to add at first insertion point
                            PCMMaterial.numPCMlayers1 = tbnumLayers.Text
                            Exit For

                        End If
                    End If
                Next
            End If

            'Disable the layer list view 
            disablePCMlv()


            'Save TBD file so material properties are not lost
            myTDEData.Save()
        Else
            ' After a failed check the button is re-evaluated, so the user can confirm again after
            ' correcting the input.
            confirmSelectionReady()
        End If

    End Sub

    'General Subrougines
    Private Sub UpdateMaterialImages()
        'If material layer is checked and in insert mode then give each material layer in the list view a new image
        'If material layer is checked and in replace mode then give each material layer in the list view a new and old image
        'If material layer is not checked and in insert mode then give each material layer in the list view the old image
        'If material layer is not checked and in replace mode then give each material layer in the list view a new image

        For Each liV As ListViewItem In Me.ListView2.Items
            ' Tag "0", "1" and "2" map to images 0, 1 and 2 when unchecked. When checked, they map
            ' to 6 and 7 in insert mode, 8 in substitute mode, and 5 for "2" in any mode. Any
            ' other Tag keeps its current image.
            If liV.Checked Then
                Select Case liV.Tag
                    Case "0"    'Check to see if there are any material layers selected
                        If rbInsert.Checked Then
                            liV.ImageIndex = 6
                        Else
                            liV.ImageIndex = 8
                        End If
                    Case "1"    'Check to see if there are any gas layers selected
                        If rbInsert.Checked Then
                            liV.ImageIndex = 7
                        Else
                            liV.ImageIndex = 8
                        End If
                    Case "2"
                        'Check to see if there are any transparent layers selected
                        liV.ImageIndex = 5
                End Select
            Else
                Select Case liV.Tag
                    Case "0"    'Check to see if there are any material layers selected
                        liV.ImageIndex = 0
                    Case "1"    'Check to see if there are any gas layers selected
                        liV.ImageIndex = 1
                    Case "2"
                        'Check to see if there are any transparent layers selected
                        liV.ImageIndex = 2
                End Select
            End If
        Next

    End Sub

    Private Function confirmSelectionReady() As Boolean
        confirmSelectionReady = True
        'Check to make sure good to go with selections for subdivide
        If PCMComboBox.SelectedItem = Nothing Then
            confirmSelectionReady = False
            buttonConSel.Enabled = False
        Else
            ' Whole-construction mode needs no checked layer, only a product.
            If rbSubCon.Checked Then
                'Deal with below substitute construction option
                'Allow user to hit the plit button
                buttonConSel.Enabled = True
            End If
            ' With zero or several checked layers the button is left as it was; callers such as
            ' the ItemChecked handler disable it beforehand.
            If ListView2.CheckedItems.Count = 1 Then
                'Make sure only ONE item is selected
                If rbSubMat.Checked Or rbInsert.Checked Then
                    'Allow user to hit the plit button
                    buttonConSel.Enabled = True
                Else
                    confirmSelectionReady = False
                    buttonConSel.Enabled = False
                End If
            End If
        End If
    End Function

    Private Function NumericValues() As Boolean

        NumericValues = True

        'Make sure numbers of layers and width of layer values are numeric

        If Not IsNumeric(tbnumLayers.Text) Then
            NumericValues = False
            MsgBox("Please check input boxes only contains numeric values.", MsgBoxStyle.Exclamation, UtilityName)
        Else
            ' CInt rounds half to even, so "2.5" becomes "2" and "0.5" becomes "0". Writing the
            ' Text also raises tbnumLayers_TextChanged, which recomputes the width from the
            ' rounded count.
            Try
                tbnumLayers.Text = CInt(tbnumLayers.Text)
            Catch ex As OverflowException
                NumericValues = False
                MsgBox("Please enter a value of 1 or 2 for the number of phase change material layers to add at each position.", MsgBoxStyle.Exclamation, UtilityName)
                Exit Function
            End Try
            If Not IsNumeric(tbPCMwidth.Text) Then
                NumericValues = False
                MsgBox("Please check input boxes only contains numeric values.", MsgBoxStyle.Exclamation, UtilityName)
            End If
        End If


    End Function

    Private Function ValidationPCM() As Boolean

        ValidationPCM = True
        'Make sure user is not trying to add less than one or more than two pcm layers
        Dim numLayers As Double = tbnumLayers.Text
        If numLayers <= 0 Then
            ValidationPCM = False
            MsgBox("Please enter a value of 1 or 2 for the number of phase change material layers to add at each position.", MsgBoxStyle.Exclamation, UtilityName)
        End If

        If numLayers > 2 Then
            ValidationPCM = False
            MsgBox("Please enter a value of 1 or 2 for the number of phase change material layers to add at each position.", MsgBoxStyle.Exclamation, UtilityName)
        End If

    End Function

    Public Sub enablePCMlv()
        ListView2.Enabled = True
        PCMComboBox.Enabled = True
        rbInsert.Enabled = True
        rbSubCon.Enabled = True
        rbSubMat.Enabled = True

        ' These enable states must stay in step with PCMComboBox_SelectedIndexChanged. Unlike that
        ' handler, this one does not force insert mode for product 4.
        Select Case PCMComboBox.SelectedItem
            Case 0 'Armstrong CoolZone
                tbnumLayers.Enabled = False
                tbPCMwidth.Enabled = False
            Case 1, 5, 6 'Scherff Acoustic Plaster PCM, SG Weber weber.mur clima 23/26
                tbnumLayers.Enabled = True
                tbPCMwidth.Enabled = True
            Case 2, 3, 7, 8 'Rigips Alba balance 23/26, EBB PCM Clay Board 23/25
                tbnumLayers.Enabled = True
                tbPCMwidth.Enabled = False
            Case 4 'RALLETEC Elastocoat C - PCM
                tbnumLayers.Enabled = True
                tbPCMwidth.Enabled = True
                rbSubCon.Enabled = False
                rbSubMat.Enabled = True
        End Select

        'If only one item on the list do not enable the 'Substitute material' radio button.
        If ListView2.Items.Count = 1 Then
            rbSubMat.Enabled = False
            rbSubMat.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' The confirm button is not touched here; its state is set by confirmSelectionReady and the
    ''' click handler.
    ''' </summary>
    Public Sub disablePCMlv()
        ListView2.Enabled = False
        tbnumLayers.Enabled = False
        tbPCMwidth.Enabled = False
        PCMComboBox.Enabled = False
        rbInsert.Enabled = False
        rbSubCon.Enabled = False
        rbSubMat.Enabled = False

    End Sub

End Class
