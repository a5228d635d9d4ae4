' A user control where the user ticks up to two construction layer positions in ListView2 at which
' to insert phase change material layers, then confirms them for the current element. Each tick
' change reruns the ItemChecked handler, which recomputes the one-based positions into
' PCMSplitLayer1 and PCMSplitLayer2, gates the confirm button and swaps icons. Confirming checks
' the layer count box with NumericValues and then ValidationPCM. It then writes positions, heights
' and counts to the tdePCM whose guid matches currentPCMelement, locks the inputs and saves.
Imports libTDE
Imports TBD

Public Class ctlPCMBE


    Private Sub ListView2_CheckedIndexChanged(sender As Object, e As EventArgs) Handles ListView2.ItemChecked

        buttonConSel.Enabled = False

        enablePCMlv()

        ' Once the label ends with this suffix, the element is finished, so the list is locked
        ' again right after being enabled.
        If Microsoft.VisualBasic.Right(Me.lblpcmBEname.Text, 18) = " - Set up complete" Then
            disablePCMlv()
        End If

        Dim itX As ListViewItem = Nothing
        Dim numChecked As Int64 = 0
        Dim numIndex As Int64 = 0
        ' Positions are rebuilt from scratch on every tick change, and 0 means no position.
        PCMSplitLayer1 = 0
        PCMSplitLayer2 = 0

        For Each itX In ListView2.Items

            itX.Selected = False
            ' numIndex is one-based, so ticking the second and fifth items gives PCMSplitLayer1 =
            ' 2 and PCMSplitLayer2 = 5.
            numIndex = numIndex + 1

            If itX.Checked Then

                numChecked = numChecked + 1

                '----Enable confirm selection button
                If numChecked = 1 Then
                    buttonConSel.Enabled = True
                    itX.Selected = True
                    PCMSplitLayer1 = numIndex
                Else
                    ' A third ticked item passes neither branch that enables the button, so the
                    ' button ends up disabled.
                    buttonConSel.Enabled = False
                    itX.Selected = False
                End If

                If numChecked = 2 Then
                    buttonConSel.Enabled = True
                    itX.Selected = True
                    PCMSplitLayer2 = numIndex

                End If

            Else
                itX.Selected = False
            End If

        Next

        Try
            ' After the loop itX holds the last item, the outside layer, which is unticked if
            ' checked. Setting Checked raises this handler again, which recomputes without it. An
            ' empty list leaves itX Nothing and falls into the Catch.
            If itX.Checked Then
                buttonConSel.Enabled = False
                itX.Selected = False
                itX.Checked = False
            End If
        Catch ex As Exception
            Trace.WriteLine("External Interstitial Check Not Validated")
            MsgBox("Please make sure that the outside layer is not selected.", vbExclamation, UtilityName)
        End Try

        '----Allow at most two positions
        If numChecked > 2 Then
            ' Each untick raises this handler again, so the nested runs reset both positions to 0.
            For Each itX In ListView2.Items
                itX.Checked = False
            Next
            MsgBox("Up to two phase change material positions can be added to each PCM element.", vbInformation, UtilityName)
        End If

        '----Disable selection if one PCM sys on the BE
        For Each PCMBE As tdePCM In myTDEDoc.PCMCollection
            If PCMBE.guid = currentPCMelement.GUID Then
                ' For an integer, Nothing compares as 0, so any stored position blocks a second
                ' confirmation for this element.
                If PCMBE.splitLayer1 <> Nothing Then
                    buttonConSel.Enabled = False
                End If
            End If
        Next

        '----Set selected item image
        For Each it As ListViewItem In ListView2.Items

            If it.Checked Then
                ' The ticked icon is the unticked index plus 3, and a Tag outside "0" to "2" keeps
                ' its current icon.
                Select Case it.Tag
                    Case "0" 'pcm
                        it.ImageIndex = 3
                    Case "1" 'gas
                        it.ImageIndex = 4
                    Case "2" 'glass
                        it.ImageIndex = 5
                End Select
            Else
                Select Case it.Tag
                    Case "0" 'pcm
                        it.ImageIndex = 0
                    Case "1" 'gas
                        it.ImageIndex = 1
                    Case "2" 'glass
                        it.ImageIndex = 2
                End Select
            End If
        Next


    End Sub

    Private Sub buttonConSel_Click(sender As Object, e As EventArgs) Handles buttonConSel.Click

        Dim numCheck As Boolean = False
        Dim PCMval As Boolean = False

        numCheck = NumericValues()
        ' This only runs after the numeric check passes, because CDbl would throw on non-numeric
        ' text.
        If numCheck Then PCMval = ValidationPCM()

        If PCMval Then

            Dim currentPCMel As buildingElement = currentPCMelement
            buttonConSel.Enabled = False

            ' Count is used as a Boolean. If no entry matches, nothing is written, but the inputs
            ' are still locked and the data saved.
            If myTDEDoc.PCMCollection.Count Then
                For Each PCMBE As tdePCM In myTDEDoc.PCMCollection
                    If PCMBE.guid = currentPCMel.GUID Then
                        PCMBE.splitLayer1 = PCMSplitLayer1
                        ' The height scales with the layer count, so 2 layers give 0.01052.
                        PCMBE.spaceHeight1 = 0.00526 * CDbl(tbnumLayers.Text)
                        PCMBE.numPCMlayers1 = CInt(tbnumLayers.Text)

                        PCMBE.splitLayer2 = PCMSplitLayer2
                        PCMBE.spaceHeight2 = 0.00526 * CDbl(tbnumLayers.Text)
                        PCMBE.numPCMlayers2 = CInt(tbnumLayers.Text)

                        ' twoInsertionPoints is set only when both positions are nonzero, so
                        ' positions 2 and 0 exit before it.
                        If PCMSplitLayer1 = Nothing Then Exit For
                        If PCMSplitLayer2 = Nothing Then Exit For
                        PCMBE.twoInsertionPoints = True
                        Exit For
                    End If
                Next
            End If

            disablePCMlv()
            myTDEData.Save()

        Else
            buttonConSel.Enabled = True
        End If

    End Sub

    Private Function NumericValues() As Boolean

        Dim NumericCheck As Boolean = True

        If Not IsNumeric(tbnumLayers.Text) Then
            NumericCheck = False
            MsgBox("Please check input box only contains numeric values.", vbExclamation, UtilityName)
        Else
            Try
                ' Writing the CInt result back makes later parsing see a whole number. "1.5"
                ' becomes 2 and "2.5" becomes 2, because of banker's rounding.
                tbnumLayers.Text = CInt(tbnumLayers.Text)
            Catch ex As OverflowException
                NumericCheck = False
                MsgBox("Please enter a value of 1 or 2 for the number of phase change material layers to add at each position.", vbExclamation, UtilityName)
            End Try
        End If

        Return NumericCheck

    End Function

    Private Function ValidationPCM() As Boolean

        Dim numPCM As Boolean = True
        ' After rounding, only 1 or 2 pass, and the two range checks cannot both fail at once.
        Dim numLayers As Double = CDbl(tbnumLayers.Text)

        If numLayers <= 0 Then
            numPCM = False
            MsgBox("Please enter a value of 1 or 2 for the number of phase change material layers to add at each position.", vbExclamation, UtilityName)
        End If

        If numLayers > 2 Then
            numPCM = False
            MsgBox("Please enter a value of 1 or 2 for the number of phase change material layers to add at each position.", vbExclamation, UtilityName)
        End If

        Return numPCM

    End Function

    '----Enable construction layer list view
    Public Sub enablePCMlv()

        ListView2.Enabled = True
        tbnumLayers.Enabled = True
    End Sub


    '----Disable Construction layer listview
    Public Sub disablePCMlv()

        ListView2.Enabled = False
        tbnumLayers.Enabled = False
    End Sub
End Class
