' Builds a tree report of the collected errors and warnings, shows it, and ends the application
' when the user dismisses it. createErrForm reads the shared numErrors count and the myErrorCol
' collection, then splits fatal errors from warnings. It sorts the warnings by ErrType into three
' collections and draws each non-empty group as a folder node with one child per entry. Closing
' the window by the button or the close box hides it and calls ShutDown.
Imports System.ComponentModel
Public Class errForm

    Dim myParentfrm As frmExplorer

    Private Sub errForm_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing 'handle closing to avoid app crash
        ' Cancelling the close keeps the form object alive. It is only hidden before ShutDown
        ' runs.
        e.Cancel = True
        Me.Hide()
        ShutDown()
    End Sub


    Public Sub createErrForm()
        myParentfrm = theExplorerForm
        Dim listItem As New ListViewItem
        ' These counts feed the root node captions and the summary label. Both stay 0 when
        ' numErrors is zero.
        Dim errcount As Int64 = 0
        Dim wrncount As Int64 = 0
        Text = UtilityName

        Dim errorcollectionerr As New Collection
        Dim errorcollectionwrn As New Collection

        Dim errorcollectionwrnEffArea As New Collection 'ErrType=1; effective area greater than base area
        Dim errorcollectionwrnTurretsize As New Collection 'ErrType=2: turret does not fit to input surface
        Dim errorcollectionwrnInput As New Collection 'ErrType=3: input surfaces without input turrets

        Try
            ' In this branch the tree is not cleared. A single RootWarn node is added, and the
            ' summary reads 0 error(s) and 0 warning(s).
            If numErrors = 0 Then
                Dim node As TreeNode
                node = TreeView1.Nodes.Add("RootWarn", "There are no errors or warnings in the tbd!", 4)
                node.Tag = "RootWarn"
            Else
                'build list with errors and warnings
                For Each e As clsErr In myErrorCol
                    If e.IsFatalError Then
                        errcount += 1
                        ' ErrRef is used as the Collection key. A second entry with the same
                        ' ErrRef in the same collection makes Add throw, which ends up in the
                        ' Catch and shuts down.
                        errorcollectionerr.Add(e, e.ErrRef)
                    Else
                        wrncount += 1
                        ' A warning whose ErrType is not 1, 2 or 3 is counted in wrncount but goes
                        ' into no group. It shows only in the totals.
                        Select Case e.ErrType 'write to specific collection... this way we can sort it by type
                            Case Is = 1
                                errorcollectionwrnEffArea.Add(e, e.ErrRef)
                            Case Is = 2
                                errorcollectionwrnTurretsize.Add(e, e.ErrRef)
                            Case Is = 3
                                errorcollectionwrnInput.Add(e, e.ErrRef)
                        End Select

                    End If
                Next

                'Add to treeview
                With TreeView1.Nodes
                    ' Clear runs only on this branch, so the tree is rebuilt from scratch each
                    ' time errors exist.
                    .Clear()
                    Dim objItem As TreeNode
                    Dim errDefFolder As TreeNode


                    If errcount <> 0 Then
                        objItem = .Add("RootError", errcount & " Error(s)", 5)
                        objItem.Tag = "RootError"
                        ' Every fatal error is listed under this one fixed folder caption,
                        ' whatever its own message says.
                        errDefFolder = objItem.Nodes.Add("RootSubErr", "No Airscoops/Sunscoops added.", 0)
                        errDefFolder.Tag = "RootErrSub"
                        For Each e As clsErr In errorcollectionerr
                            ' Leaf nodes are keyed by ErrRef and tagged fErr or wErr. This tells
                            ' them apart from folder nodes, which are tagged RootErrSub or
                            ' RootWarnSub.
                            With errDefFolder.Nodes.Add(e.ErrRef, e.ErrMsg, 2)
                                .Tag = "fErr"
                            End With
                        Next
                        objItem.ExpandAll()
                    End If

                    If wrncount <> 0 Then
                        objItem = .Add("RootWarn", wrncount & " Warning(s)", 6)
                        objItem.Tag = "RootWarn"
                        Dim wrnFolder As TreeNode
                        With objItem.Nodes
                            ' Count is treated as a Boolean here: any non-zero value adds the
                            ' folder. For example, three type-1 warnings give the caption "3x
                            ' Effective area greater than base area." and three children, with
                            ' image 1 on the folder and image 3 on each child.
                            If errorcollectionwrnEffArea.Count Then
                                wrnFolder = .Add("RootSubWarn", errorcollectionwrnEffArea.Count & "x Effective area greater than base area.", 1)
                                wrnFolder.Tag = "RootWarnSub"
                                For Each e As clsErr In errorcollectionwrnEffArea
                                    With wrnFolder.Nodes.Add(e.ErrRef, e.ErrMsg, 3)
                                        .Tag = "wErr"
                                    End With
                                Next
                            End If
                            If errorcollectionwrnTurretsize.Count Then
                                wrnFolder = .Add("RootSubWarn", errorcollectionwrnTurretsize.Count & "x Turret dimensions insufficient for free area.", 1)
                                wrnFolder.Tag = "RootWarnSub"
                                For Each e As clsErr In errorcollectionwrnTurretsize
                                    With wrnFolder.Nodes.Add(e.ErrRef, e.ErrMsg, 3)
                                        .Tag = "wErr"
                                    End With
                                Next
                            End If
                            If errorcollectionwrnInput.Count Then
                                wrnFolder = .Add("RootSubWarn", errorcollectionwrnInput.Count & "x No suitable input surface found", 1)
                                wrnFolder.Tag = "RootWarnSub"
                                For Each e As clsErr In errorcollectionwrnInput
                                    With wrnFolder.Nodes.Add(e.ErrRef, e.ErrMsg, 3)
                                        .Tag = "wErr"
                                    End With
                                Next
                            End If
                        End With
                        objItem.ExpandAll()
                    End If
                End With
            End If

            'Configure user form.

            lbsumErrWrn.Text = "Summary: " & errcount & " error(s) and " & wrncount & " warning(s)"

            TreeView1.Show()
            ' The form is shown through the base class and then raised with BringToFront, so the
            ' report appears above the explorer window.
            MyBase.Show()
            Me.BringToFront()

            'form may arise too often, so workaround with BringToFront() needed
            myParentfrm.ToolStripStatusLabel.Text = "Error report generated"

        Catch ex As Exception
            ' Any failure while building the report is traced, reported in a critical message box,
            ' and then ends the application.
            Trace.WriteLine("Error list failed to load")
            MsgBox("Error list failed.", MsgBoxStyle.Critical, UtilityName & ":")
            ShutDown()
        End Try
    End Sub


    Private Sub buttonOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles buttonOK.Click
        ' Close raises the Closing handler, which cancels the close, hides the form and calls
        ' ShutDown. ShutDown is then called a second time here.
        Me.Close()
        ShutDown()
    End Sub

End Class
