''' <summary>
''' Builds a report window from the shared error list: each clsErr in myErrorCol is counted as an
''' error or a warning by IsFatalError, filed into a group collection by ErrType, and shown as a
''' two-level TreeView under an error root and a warning root. createErrForm reads numErrors and
''' theExplorerForm, so both must be set before it runs, and it ends by writing to the explorer
''' form's status label. Closing the window by any route is cancelled, the form is hidden and
''' ShutDown is called.
''' </summary>
Public Class errForm

    ''' <summary>
    ''' Set from theExplorerForm at the start of createErrForm and used only to post the final
    ''' status text, so it is Nothing until that method has run.
    ''' </summary>
    Private myParentfrm As SolvaRex.frmExplorer

    Private Sub errForm_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Cancelling keeps the form instance alive, so it is only hidden before ShutDown is
        ' called.
        e.Cancel = True
        Me.Hide()
        Call ShutDown()
    End Sub

    Public Sub createErrForm()

        'Populates the errForm with the errors/warnings found by the utility.
        'The warnings/errors are sorted into groups.
        'These are appended in respective collection
        'Checks are made to see if group has any members before group is added in the treeview.

        'Starting procedure
        myParentfrm = theExplorerForm

        Dim errCount As Long
        Dim warnCount As Long
        ' Both counters start at zero so that the no-errors branch, which never touches them,
        ' still yields a "0 error(s) and 0 warning(s)" summary.
        errCount = 0
        warnCount = 0
        Me.Text = UtilityName

        'Error groups
        Dim colerrGrpPC As New Collection
        Dim colerrGrpMD As New Collection
        Dim colerrGrpSO As New Collection
        'Warning groups
        Dim colWarnGrpPC As New Collection
        Dim colWarnGrpHB As New Collection
        Dim colWarnGrpAd As New Collection
        Dim colWarnGrpNull As New Collection
        Dim colwarnGrpfailed As New Collection
        Dim colWarngrpgas As New Collection

        Dim myerr As clsErr
        Dim myWarning As clsErr

        Try
            ' The branch is chosen by the numErrors value, not by the size of myErrorCol.
            If numErrors = 0 Then
                'Create Root node for the no errors treeview
                Dim parentNode As TreeNode = TreeView1.Nodes.Add("RootWarn", "There are no errors or warnings in the tbd!", 4)
                parentNode.Tag = "RootWarn"
            Else

                'Filter into group categories
                For Each myerr In myErrorCol
                    ' The count is taken before the Select Case, so an entry whose ErrType matches
                    ' no case still adds to errCount or warnCount but gets no node in the tree.
                    If myerr.IsFatalError Then
                        errCount = errCount + 1
                        Select Case myerr.ErrType
                            Case 9
                                ' Collection.Add uses ErrRef as the key, so two entries with the
                                ' same ErrRef in one group raise an exception, which goes to the
                                ' Catch block and shuts down. The same ErrRef later becomes the
                                ' leaf node key.
                                colerrGrpSO.Add(myerr, myerr.ErrRef)
                            Case 8
                                colerrGrpMD.Add(myerr, myerr.ErrRef)
                            Case 6
                                colerrGrpPC.Add(myerr, myerr.ErrRef)
                        End Select
                    Else
                        warnCount = warnCount + 1
                        Select Case myerr.ErrType
                            Case 7
                                colWarnGrpPC.Add(myerr, myerr.ErrRef)
                            Case 2
                                colWarnGrpHB.Add(myerr, myerr.ErrRef)
                            Case 4
                                colWarnGrpAd.Add(myerr, myerr.ErrRef)
                            Case 3
                                colWarnGrpNull.Add(myerr, myerr.ErrRef)
                            Case 5
                                colwarnGrpfailed.Add(myerr, myerr.ErrRef)
                            Case 1
                                colWarngrpgas.Add(myerr, myerr.ErrRef)

                        End Select
                    End If

                Next
                Dim collist As TreeNodeCollection
                collist = TreeView1.Nodes
                'clear the treeview
                collist.Clear()

                'Create and add the root nodes
                If errCount <> 0 Then
                    ' Image indexes set the icons. Errors use 5 for the root, 0 for groups and 2
                    ' for leaves. Warnings use 6, 1 and 3.
                    Dim parentNode As TreeNode = collist.Add("RootError", errCount & " Error(s)", 5)
                    parentNode.Tag = "RootError"
                    Dim ErrColList As TreeNodeCollection
                    ErrColList = parentNode.Nodes
                    If colerrGrpSO.Count <> 0 Then
                        ' Unlike the other groups, this label shows no count.
                        Dim Child_WarnNode As TreeNode = ErrColList.Add("RootSubWarn", "No PCM elements added.", 0)
                        ' Tags mark the node level: "RootError" or "RootWarn" for roots,
                        ' "RootWarnSub" for every group (error groups included), and "wErr" for
                        ' leaves.
                        Child_WarnNode.Tag = "RootWarnSub"
                        For Each myerr In colerrGrpSO
                            Child_WarnNode.Nodes.Add(myerr.ErrRef, myerr.ErrMsg, 2).Tag = "wErr"
                        Next
                    End If

                    If colerrGrpPC.Count <> 0 Then
                        ' For example, three fatal entries of ErrType 6 give the group "3x PCM
                        ' internal condition not validated." with three leaves, each keyed by its
                        ' ErrRef and showing its ErrMsg.
                        Dim Child_WarnNode As TreeNode = ErrColList.Add("RootSubWarn", colerrGrpPC.Count & "x PCM internal condition not validated.", 0)
                        Child_WarnNode.Tag = "RootWarnSub"
                        For Each myerr In colerrGrpPC
                            Child_WarnNode.Nodes.Add(myerr.ErrRef, myerr.ErrMsg, 2).Tag = "wErr"
                        Next
                    End If

                    If colerrGrpMD.Count <> 0 Then
                        Dim Child_WarnNode As TreeNode = ErrColList.Add("RootSubWarn", colerrGrpMD.Count & "x Zone surface orientation not validated.", 0)
                        Child_WarnNode.Tag = "RootWarnSub"
                        For Each myerr In colerrGrpMD
                            Child_WarnNode.Nodes.Add(myerr.ErrRef, myerr.ErrMsg, 2).Tag = "wErr"
                        Next
                    End If
                    ErrColList = Nothing
                    ' Expanding opens the group and leaf levels, so every error is visible without
                    ' clicking.
                    parentNode.ExpandAll()
                End If
                If warnCount <> 0 Then
                    Dim parentNode As TreeNode = collist.Add("RootWarn", warnCount & " Warning(s)", 6)
                    parentNode.Tag = "RootWarn"
                    Dim warnColList As TreeNodeCollection
                    warnColList = parentNode.Nodes
                    'Create and add the child nodes

                    If colWarnGrpHB.Count <> 0 Then
                        Dim Child_WarnNode As TreeNode = warnColList.Add("RootSubWarn", colWarnGrpHB.Count & "x PCM element found in ground building element.", 1)
                        Child_WarnNode.Tag = "RootWarnSub"
                        For Each myWarning In colWarnGrpHB
                            Child_WarnNode.Nodes.Add(myWarning.ErrRef, myWarning.ErrMsg, 3).Tag = "wErr"
                        Next
                    End If

                    If colWarnGrpAd.Count <> 0 Then
                        Dim Child_WarnNode As TreeNode = warnColList.Add("RootSubWarn", colWarnGrpAd.Count & "x PCM element found in adiabatic link.", 1)
                        Child_WarnNode.Tag = "RootWarnSub"
                        For Each myWarning In colWarnGrpAd
                            Child_WarnNode.Nodes.Add(myWarning.ErrRef, myWarning.ErrMsg, 3).Tag = "wErr"
                        Next
                    End If

                    If colWarngrpgas.Count <> 0 Then
                        Dim Child_WarnNode As TreeNode = warnColList.Add("RootSubWarn", colWarngrpgas.Count & "x Two PCM positions found in exposed surface.", 1)
                        Child_WarnNode.Tag = "RootWarnSub"
                        For Each myWarning In colWarngrpgas
                            Child_WarnNode.Nodes.Add(myWarning.ErrRef, myWarning.ErrMsg, 3).Tag = "wErr"
                        Next
                    End If
                    If colWarnGrpNull.Count <> 0 Then
                        Dim Child_WarnNode As TreeNode = warnColList.Add("RootSubWarn", colWarnGrpNull.Count & "x Two PCM posistions found in null link surface.", 1)
                        Child_WarnNode.Tag = "RootWarnSub"
                        For Each myWarning In colWarnGrpNull
                            Child_WarnNode.Nodes.Add(myWarning.ErrRef, myWarning.ErrMsg, 3).Tag = "wErr"
                        Next
                    End If

                    If colwarnGrpfailed.Count <> 0 Then
                        Dim Child_WarnNode As TreeNode = warnColList.Add("RootSubWarn", colwarnGrpfailed.Count & "x Failed adding PCM zone.", 1)
                        Child_WarnNode.Tag = "RootWarnSub"
                        For Each myWarning In colwarnGrpfailed
                            Child_WarnNode.Nodes.Add(myWarning.ErrRef, myWarning.ErrMsg, 3).Tag = "wErr"
                        Next
                    End If

                    If colWarnGrpPC.Count <> 0 Then
                        Dim Child_WarnNode As TreeNode = warnColList.Add("RootSubWarn", colWarnGrpPC.Count & "x Exposed gas layer found in PCM element.", 1)
                        Child_WarnNode.Tag = "RootWarnSub"
                        For Each myWarning In colWarnGrpPC
                            Child_WarnNode.Nodes.Add(myWarning.ErrRef, myWarning.ErrMsg, 3).Tag = "wErr"
                        Next
                    End If
                    warnColList = Nothing
                    parentNode.ExpandAll()
                End If
                collist = Nothing
            End If


            ' The summary comes from the counters, so it can exceed the number of leaves when some
            ' ErrType falls outside the cases.
            lbsumErrWrn.Text = "Summary: " & errCount & " error(s) and " & warnCount & " warning(s)"
            TreeView1.Show()
            Me.Show()
            Me.BringToFront()
            ' If theExplorerForm was Nothing, this line throws and the Catch block runs after the
            ' form is already shown.
            myParentfrm.ToolStripStatusLabel.Text = "Error report generated"
        Catch ex As Exception
            ' Any failure while grouping or building the tree reports through Trace and a message
            ' box, then calls ShutDown instead of showing a partial report.
            Trace.WriteLine("Error list failed to load")
            MsgBox("Error list failed.", MsgBoxStyle.Critical, UtilityName + ":")
            Call ShutDown()
        End Try


    End Sub

    Private Sub buttonOK_Click(sender As Object, e As EventArgs) Handles buttonOK.Click
        ' Close raises the Closing handler above, which cancels the close, hides the form and shuts down.
        Me.Close()
    End Sub
End Class
