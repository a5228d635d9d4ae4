' Turns building elements that the user selects in a list into PCM elements in the document, and
' controls when that is allowed. The button handler looks up each selected item in myBECollection
' by its Tag. It skips null (ghost) elements and transparent ones with one warning of each kind.
' Otherwise it records the element in PCMBECollection, adds a default tdePCM when no PCM has its
' GUID, saves, and refreshes. The selection handler colours the items and enables the button based
' on what is selected.
Imports System.Collections.ObjectModel
Imports TBD
Imports libTDE

Public Class ctlTBDBE
    Private Sub buttonConSel_Click(sender As Object, e As EventArgs) Handles buttonConSel.Click
        Dim buildEl As buildingElement
        ' These counters let each kind of skipped element raise its warning only once per click,
        ' naming the first such element found.
        Dim transparentBuildingElement As Long = 0
        Dim nullBuildingElement As Long = 0


        For Each item In ListView1.Items

            If item.Selected Then
                buildEl = myBECollection(item.Tag)
                If Not buildEl.ghost Then
                    ' Filter tbd_transparent constructions.
                    If buildEl.GetConstruction.type <> ConstructionTypes.tbd_transparent Then
                        Dim addPCMListView As Boolean = True
                        ' The element goes into PCMBECollection only if neither that collection
                        ' nor the children of the explorer's RootPCMbe node already hold its GUID.
                        For Each pcmBEItem In PCMBECollection
                            If pcmBEItem.guid = buildEl.GUID Then
                                addPCMListView = False
                                Exit For
                            End If
                        Next pcmBEItem

                        Dim pcmNode As TreeNode = theExplorerForm.TreeView.Nodes.Item("RootPCMbe")
                        For Each pcmChildNode In pcmNode.Nodes
                            If pcmChildNode.Tag = buildEl.GUID Then
                                addPCMListView = False
                            End If
                        Next pcmChildNode

                        If addPCMListView = True Then
                            'Call BE add route
                            PCMBECollection.Add(buildEl, buildEl.GUID)

                        End If

                        ' Add check for existing PCMs with same GUID
                        Dim PCMalreadyExists As Boolean = False

                        ' This check is separate from the one above, so a PCM is still created for
                        ' an element that was already listed, as long as no PCM carries its GUID.
                        If myTDEDoc.PCMCollection.Count <> 0 Then
                            For Each pcm As tdePCM In myTDEDoc.PCMCollection
                                If pcm.guid = buildEl.GUID Then
                                    PCMalreadyExists = True
                                    Exit For
                                End If

                            Next
                        End If

                        If Not PCMalreadyExists Then


                            Dim new_element As tdePCM = New tdePCM
                            new_element.name = buildEl.Name
                            new_element.guid = buildEl.GUID
                            new_element.displayName = buildEl.name
                            new_element.splitConName = buildEl.GetConstruction.name
                            ' These are fixed starting values. innerBEGuid is set equal to guid,
                            ' which the selection handler reads as having no separate inner
                            ' element.
                            new_element.convectionCoefficient = -4
                            new_element.spaceHeight1 = 0.00526
                            new_element.spaceHeight2 = 0.00526
                            new_element.built = False
                            new_element.twoInsertionPoints = False
                            new_element.innerBEGuid = buildEl.GUID
                            myTDEDoc.PCMCollection.Add(new_element)
                            ' The document is saved after each new PCM, so selecting several
                            ' elements saves several times.
                            myTDEData.Save()
                        End If
                    Else
                        transparentBuildingElement += 1
                        If transparentBuildingElement = 1 Then
                            MsgBox("WARNING: Transparent construction applied to " & buildEl.Name & " building element." & vbCrLf & vbCrLf & "Building elements with transparent constructions not added to PCM Elements.", MsgBoxStyle.Exclamation, UtilityName)
                        End If


                    End If
                Else
                    nullBuildingElement += 1
                    If nullBuildingElement = 1 Then

                        MsgBox("WARNING: " & buildEl.name & " is a null building element." & vbCrLf & vbCrLf & "Null building elements not added to PCM Elements.", MsgBoxStyle.Exclamation, UtilityName)
                    End If
                End If


            End If

        Next item

        ' Both list-view flags are cleared before Refresh(True, True) runs.
        myTBDBElistview = False
        myPCMBElistview = False

        modMain.Refresh(True, True)

    End Sub

    Private Sub ListView1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListView1.SelectedIndexChanged

        Dim item As ListViewItem
        ' The PCMs are copied into a separate collection, so removing matched entries below does
        ' not change the document's own PCMCollection.
        Dim PCMCollection_SI As New Collection(Of tdePCM)
        For Each pcmCopy As tdePCM In myTDEDoc.PCMCollection
            PCMCollection_SI.Add(pcmCopy)
        Next pcmCopy

        For Each item In ListView1.Items

            If item.Selected Then
                item.ForeColor = Color.Blue

                ' A row whose fourth column holds this fixed GUID disables the button and ends the
                ' handler at once. Items after it keep their old colour.
                If item.SubItems(3).Text = "{PCMBEPCM-BEPC-MBEP-CMBEPCMBEPCM}" Then
                    buttonConSel.Enabled = False
                    Exit Sub
                Else

                    ' The button is enabled again for every selected item before it is checked, so
                    ' the last selected item reached decides the final state.
                    buttonConSel.Enabled = True

                    ' Proc 1005 Finds if PCM Element exists
                    '    1005.010 Does the PCM element already exist?

                    'Check if PCM Element exists if yes is it fully or partially visible
                    If myTDEDoc.PCMCollection.Count <> 0 Then
                        For Each Activepcm As tdePCM In PCMCollection_SI

                            ' The innerBEGuid match counts only when it differs from the PCM's own
                            ' GUID. A new PCM, whose two GUIDs are equal, never matches here.
                            If Activepcm.guid <> Activepcm.innerBEGuid Then
                                If item.Tag = Activepcm.innerBEGuid Then
                                    buttonConSel.Enabled = False
                                    ' The matched PCM is removed from the copy so no later item
                                    ' can match it. Exit For follows right away, so the loop never
                                    ' continues over the collection it just changed.
                                    PCMCollection_SI.Remove(Activepcm)
                                    Exit For
                                End If
                            End If

                            ' An item that is the outer element of any remaining PCM also disables
                            ' the button.
                            If item.Tag = Activepcm.outerBEGuid Then
                                buttonConSel.Enabled = False
                                PCMCollection_SI.Remove(Activepcm)
                                Exit For
                            End If

                        Next Activepcm
                    End If

                End If
            Else
                ' Unselected items are set back to black.
                item.ForeColor = Color.Black
            End If
        Next item

    End Sub

End Class
