' A user control that edits one zone, identified by the zone GUID held in its Tag, and its links
' to airscoop and sunscoop objects shown in two list views. Tree nodes dragged onto a list open a
' frmQuantity form for that zone, and the remove buttons drop the selected links from myScoopDoc
' before redisplaying the control for the same zone. Double-clicking a list item selects the
' matching node in the explorer tree. Hiding the control passes its zone GUID to UpdateZone.
Imports System.Xml.Serialization
Imports TasScoopLib

Public Class ctlZone

    Private Sub chkExistingDF_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkExistingDF.CheckedChanged

        txtExistingDF.Enabled = False

    End Sub

    ''' <summary>
    ''' Each selected item's Tag holds the airscoop GUID, which is passed with the zone GUID from
    ''' Me.Tag to RemoveAirAssociation. The Selected test is always true for items taken from
    ''' SelectedItems.
    ''' </summary>
    Private Sub cmdRemAir_Click(sender As System.Object, e As System.EventArgs) Handles cmdRemAir.Click

        Dim lvi As ListViewItem

        For Each lvi In lvAir.SelectedItems()
            If lvi.Selected = True Then
                myScoopDoc.RemoveAirAssociation(Me.Tag, lvi.Tag)
            End If

        Next


        ' Called once after the loop, so removing several items at once redisplays the control
        ' only a single time.
        DisplayZoneControl(Me.Tag)

    End Sub


    ''' <summary>
    ''' Mirrors cmdRemAir_Click for the sunscoop list, using RemoveSunAssociation.
    ''' </summary>
    Private Sub cmdRemSun_Click(sender As System.Object, e As System.EventArgs) Handles cmdRemSun.Click

        Dim lvi As ListViewItem

        For Each lvi In lvSun.SelectedItems()
            If lvi.Selected = True Then
                myScoopDoc.RemoveSunAssociation(Me.Tag, lvi.Tag)
            End If

        Next

        DisplayZoneControl(Me.Tag)

    End Sub

    ''' <summary>
    ''' Only the change to hidden triggers UpdateZone. An empty Tag means no zone is loaded, and
    ''' that case skips the call.
    ''' </summary>
    Private Sub ctlZone_VisibleChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged

        If Me.Visible = False Then
            If Me.Tag <> "" Then UpdateZone(Me.Tag)
        End If

    End Sub

    Private Sub lvAir_DragDrop(sender As System.Object, e As System.Windows.Forms.DragEventArgs) Handles lvAir.DragDrop

        Dim z As TasScoopLib.Zone

        System.Console.WriteLine("lvAir_DragDrop")

        ' Note: a listview item may only have one image.  In this case, I've placed the 
        ' Sunscoop or Airscoop GIF in the Collection associated with the Tree.

        If e.Data.GetDataPresent("System.Windows.Forms.TreeNode", True) Then
            Dim nd As TreeNode = CType(e.Data.GetData("System.Windows.Forms.TreeNode"), TreeNode)

            ' Only nodes with the "Airscoop" image key are handled here; any other node is ignored
            ' on drop.
            If nd.ImageKey = "Airscoop" Then

                Dim audAlt As New frmQuantity
                Dim zCol As New Collection
                ' Builds a collection holding just the zone whose GUID matches Me.Tag, keyed by
                ' that GUID. If no zone matches, frmQuantity receives an empty collection.
                For Each z In myScoopDoc.ZoneCollection
                    If z.ZoneGUID = Me.Tag Then
                        zCol.Add(z, z.ZoneGUID)
                        Exit For
                    End If
                Next

                With audAlt

                    .cmbExtIllklux.SelectedIndex = 0

                    .ZonesCol = zCol
                    ' The dropped node's Tag is the scoop object's GUID, as the lvSun_DragDrop
                    ' comment describes.
                    .ObjectGUID = nd.Tag
                    .Show()

                    ' CheckType runs after Show, once the collection and object GUID are set on
                    ' the form.
                    .CheckType()

                End With

            End If

        End If


    End Sub

    Private Sub lvAir_DragEnter(sender As System.Object, e As System.Windows.Forms.DragEventArgs) Handles lvAir.DragEnter

        System.Console.WriteLine("lvAir_DragEnter")

    End Sub

    ''' <summary>
    ''' Link is allowed only for a dragged TreeNode whose ImageKey is "Airscoop". No effect is
    ''' assigned for other tree nodes here.
    ''' </summary>
    Private Sub lvAir_DragOver(sender As System.Object, e As System.Windows.Forms.DragEventArgs) Handles lvAir.DragOver

        If Not e.Data.GetDataPresent("System.Windows.Forms.TreeNode", True) Then
            e.Effect = DragDropEffects.None
        Else

            Dim nd As TreeNode = CType(e.Data.GetData("System.Windows.Forms.TreeNode"), TreeNode)

            If nd.ImageKey = "Airscoop" Then
                e.Effect = DragDropEffects.Link
            End If

        End If

    End Sub

    ''' <summary>
    ''' Same flow as lvAir_DragDrop, but it accepts only "Sunscoop" nodes.
    ''' </summary>
    Private Sub lvSun_DragDrop(sender As System.Object, e As System.Windows.Forms.DragEventArgs) Handles lvSun.DragDrop

        Dim z As TasScoopLib.Zone

        System.Console.WriteLine("lvSun_DragDrop")

        ' Note: a listview item may only have one image.  In this case, I've placed the 
        ' Sunscoop or Airscoop GIF in the Collection associated with the Tree.

        ' The tree node is defined by: Tag = Object.GUID; ImageKey = "Sunscoop" [or "Airscoop"]

        If e.Data.GetDataPresent("System.Windows.Forms.TreeNode", True) Then
            Dim nd As TreeNode = CType(e.Data.GetData("System.Windows.Forms.TreeNode"), TreeNode)

            If nd.ImageKey = "Sunscoop" Then

                Dim audAlt As New frmQuantity
                Dim zCol As New Collection
                For Each z In myScoopDoc.ZoneCollection
                    If z.ZoneGUID = Me.Tag Then
                        zCol.Add(z, z.ZoneGUID)
                        Exit For
                    End If
                Next

                With audAlt

                    .cmbExtIllklux.SelectedIndex = 0

                    .ZonesCol = zCol
                    .ObjectGUID = nd.Tag
                    .Show()

                    .CheckType()

                End With

            End If

        End If

    End Sub

    Private Sub lvSun_DragEnter(sender As System.Object, e As System.Windows.Forms.DragEventArgs) Handles lvSun.DragEnter

        System.Console.WriteLine("lvSun_DragEnter")

    End Sub

    ''' <summary>
    ''' Mirrors lvAir_DragOver, allowing Link only for "Sunscoop" nodes.
    ''' </summary>
    Private Sub lvSun_DragOver(sender As System.Object, e As System.Windows.Forms.DragEventArgs) Handles lvSun.DragOver

        If Not e.Data.GetDataPresent("System.Windows.Forms.TreeNode", True) Then
            e.Effect = DragDropEffects.None
        Else

            Dim nd As TreeNode = CType(e.Data.GetData("System.Windows.Forms.TreeNode"), TreeNode)

            If nd.ImageKey = "Sunscoop" Then
                e.Effect = DragDropEffects.Link
            End If

        End If

    End Sub

    ''' <summary>
    ''' Both list views share this handler. A double-click on empty space gives no hit-test item and
    ''' does nothing.
    ''' </summary>
    Private Sub listviews_MouseDoubleClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles lvAir.MouseDoubleClick, lvSun.MouseDoubleClick

        Dim lv As ListView = sender
        Dim ht As ListViewHitTestInfo = lv.HitTest(e.Location)
        Dim myListItem As ListViewItem
        Dim myTNode As TreeNode
        Dim myTNodes As TreeNode
        Dim nd As TreeNode

        If Not (ht.Item Is Nothing) Then

            myListItem = ht.Item

            ' The RootAir children are searched first, then RootSun. The first node whose Tag
            ' equals the item's Tag is selected and its parent expanded, so the search ends at the
            ' first match. If no node matches, nothing changes.
            myTNode = theExplorerForm.TreeView.Nodes.Item("RootAir")
            For Each nd In myTNode.Nodes
                If nd.Tag = myListItem.Tag Then
                    myTNode.Expand()
                    theExplorerForm.TreeView.SelectedNode = nd
                    Exit Sub
                End If
            Next


            myTNodes = theExplorerForm.TreeView.Nodes.Item("RootSun")
            For Each nd In myTNodes.Nodes
                If nd.Tag = myListItem.Tag Then
                    myTNodes.Expand()
                    theExplorerForm.TreeView.SelectedNode = nd
                    Exit Sub
                End If
            Next

        End If
    End Sub

    Private Sub txtExistingDF_LostFocus(sender As System.Object, e As System.EventArgs) Handles txtExistingDF.LostFocus

        ' Val reads the leading number, so "150" prompts and resets to 0, while "12abc" passes as
        ' 12 and non-numeric text gives 0, which passes too.
        If Val(txtExistingDF.Text) > 100 Then
            MsgBox("Daylight factors cannot be greater than 100%", MsgBoxStyle.Exclamation, UtilityName)
            txtExistingDF.Text = 0
            txtExistingDF.SelectAll()
        End If

        ' Runs after the upper check. A value reset to 0 above cannot fail here, so "-5" is the
        ' kind of input this branch catches.
        If Val(txtExistingDF.Text) < 0 Then
            MsgBox("Dalight factors cannot be less than 0%", MsgBoxStyle.Exclamation, UtilityName)
            txtExistingDF.Text = 0
            txtExistingDF.SelectAll()
        End If

    End Sub

End Class
