' Drives hover highlighting for a grid of check boxes, where the rows are Act, Not and Ref and the
' columns are GenTbd, SimTbd, Res, GenSys, SimSys and GenDoc. Hovering a row or column label
' highlights that group and records it in chkHighlighted. Hovering a single box resets the group
' to nothing. When a box's check state changes, every box in the recorded group is inverted under
' the bUpdating guard, then stages and the tree are rebuilt once and the group is cleared. The
' group that counts is whichever the last hover set up.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ToolBar
Imports System.Collections.ObjectModel


Partial Public Class pnlGeneration
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Builds the hover group for one label. A row label (lblAct, lblNot or lblRef) covers that
    ''' row's six boxes, and a column label covers one column's three boxes. lblBuilding covers the
    ''' parents of chkDetails. Each box in the group gets DoHighlight(True) on its Tag and is added
    ''' once to chkHighlighted.
    ''' </summary>
    Private Sub LabelHighlight(sender As Label)
        ' Drops the previous group so only the boxes of the label now under the mouse are
        ' recorded.
        chkHighlighted.Clear()
        Select Case True
            Case sender Is lblBuilding
                ' Highlights each detail itself but records its parent. The Contains test keeps a
                ' parent that several details share from being added, and later toggled, more than
                ' once.
                For Each chk As CheckBoxDetails In chkDetails
                    chk.DoHighlight(True)
                    If Not chkHighlighted.Contains(chk.parent) Then
                        chkHighlighted.Add(chk.parent)
                    End If
                Next
            ' The SetHighlight call below clears chkHighlighted again. The Add calls must
            ' therefore follow it, or the group would be wiped.
            Case sender Is lblAct
                ' Picks which box SetHighlight marks first. For example, if chkActGenTbd is
                ' checked, it is chkActGenTbd; otherwise it is chkActGenDoc. All six are then
                ' highlighted anyway.
                If chkActGenTbd.Checked Then
                    SetHighlight(chkActGenTbd)
                Else
                    SetHighlight(chkActGenDoc)
                End If
                ' Tag is an Object, so DoHighlight is found by late binding at run time. Every box
                ' in the grid needs a Tag that exposes this method.
                chkActGenDoc.Tag.DoHighlight(True)
                chkActSimSys.Tag.DoHighlight(True)
                chkActGenSys.Tag.DoHighlight(True)
                chkActRes.Tag.DoHighlight(True)
                chkActSimTbd.Tag.DoHighlight(True)
                chkActGenTbd.Tag.DoHighlight(True)
                ' Records the whole Act row, so a check change inverts all six Act boxes together.
                If Not chkHighlighted.Contains(chkActGenDoc) Then
                    chkHighlighted.Add(chkActGenDoc)
                End If
                If Not chkHighlighted.Contains(chkActSimSys) Then
                    chkHighlighted.Add(chkActSimSys)
                End If
                If Not chkHighlighted.Contains(chkActGenSys) Then
                    chkHighlighted.Add(chkActGenSys)
                End If
                If Not chkHighlighted.Contains(chkActRes) Then
                    chkHighlighted.Add(chkActRes)
                End If
                If Not chkHighlighted.Contains(chkActSimTbd) Then
                    chkHighlighted.Add(chkActSimTbd)
                End If
                If Not chkHighlighted.Contains(chkActGenTbd) Then
                    chkHighlighted.Add(chkActGenTbd)
                End If
            ' Same pattern as the Act row, applied to the six Not boxes.
            Case sender Is lblNot
                If chkNotGenTbd.Checked Then
                    SetHighlight(chkNotGenTbd)
                Else
                    SetHighlight(chkNotGenDoc)
                End If
                chkNotGenDoc.Tag.DoHighlight(True)
                chkNotSimSys.Tag.DoHighlight(True)
                chkNotGenSys.Tag.DoHighlight(True)
                chkNotRes.Tag.DoHighlight(True)
                chkNotSimTbd.Tag.DoHighlight(True)
                chkNotGenTbd.Tag.DoHighlight(True)
                If Not chkHighlighted.Contains(chkNotGenDoc) Then
                    chkHighlighted.Add(chkNotGenDoc)
                End If
                If Not chkHighlighted.Contains(chkNotSimSys) Then
                    chkHighlighted.Add(chkNotSimSys)
                End If
                If Not chkHighlighted.Contains(chkNotGenSys) Then
                    chkHighlighted.Add(chkNotGenSys)
                End If
                If Not chkHighlighted.Contains(chkNotRes) Then
                    chkHighlighted.Add(chkNotRes)
                End If
                If Not chkHighlighted.Contains(chkNotSimTbd) Then
                    chkHighlighted.Add(chkNotSimTbd)
                End If
                If Not chkHighlighted.Contains(chkNotGenTbd) Then
                    chkHighlighted.Add(chkNotGenTbd)
                End If
            ' Same pattern as the Act row, applied to the six Ref boxes.
            Case sender Is lblRef
                If chkRefGenTbd.Checked Then
                    SetHighlight(chkRefGenTbd)
                Else
                    SetHighlight(chkRefGenDoc)
                End If
                chkRefGenDoc.Tag.DoHighlight(True)
                chkRefSimSys.Tag.DoHighlight(True)
                chkRefGenSys.Tag.DoHighlight(True)
                chkRefRes.Tag.DoHighlight(True)
                chkRefSimTbd.Tag.DoHighlight(True)
                chkRefGenTbd.Tag.DoHighlight(True)
                If Not chkHighlighted.Contains(chkRefGenDoc) Then
                    chkHighlighted.Add(chkRefGenDoc)
                End If
                If Not chkHighlighted.Contains(chkRefSimSys) Then
                    chkHighlighted.Add(chkRefSimSys)
                End If
                If Not chkHighlighted.Contains(chkRefGenSys) Then
                    chkHighlighted.Add(chkRefGenSys)
                End If
                If Not chkHighlighted.Contains(chkRefRes) Then
                    chkHighlighted.Add(chkRefRes)
                End If
                If Not chkHighlighted.Contains(chkRefSimTbd) Then
                    chkHighlighted.Add(chkRefSimTbd)
                End If
                If Not chkHighlighted.Contains(chkRefGenTbd) Then
                    chkHighlighted.Add(chkRefGenTbd)
                End If
            ' Column labels cover one column across the Act, Not and Ref rows. lblGenTBD covers
            ' the three GenTbd boxes.
            Case sender Is lblGenTBD
                ' Each SetHighlight clears chkHighlighted, so after these three calls the list is
                ' empty until the Add calls below.
                SetHighlight(chkActGenTbd)
                SetHighlight(chkNotGenTbd)
                SetHighlight(chkRefGenTbd)
                chkActGenTbd.Tag.DoHighlight(True)
                chkNotGenTbd.Tag.DoHighlight(True)
                chkRefGenTbd.Tag.DoHighlight(True)
                If Not chkHighlighted.Contains(chkActGenTbd) Then
                    chkHighlighted.Add(chkActGenTbd)
                End If
                If Not chkHighlighted.Contains(chkNotGenTbd) Then
                    chkHighlighted.Add(chkNotGenTbd)
                End If
                If Not chkHighlighted.Contains(chkRefGenTbd) Then
                    chkHighlighted.Add(chkRefGenTbd)
                End If
            Case sender Is lblSimTBD
                SetHighlight(chkActSimTbd)
                SetHighlight(chkNotSimTbd)
                SetHighlight(chkRefSimTbd)
                chkActSimTbd.Tag.DoHighlight(True)
                chkNotSimTbd.Tag.DoHighlight(True)
                chkRefSimTbd.Tag.DoHighlight(True)
                If Not chkHighlighted.Contains(chkActSimTbd) Then
                    chkHighlighted.Add(chkActSimTbd)
                End If
                If Not chkHighlighted.Contains(chkNotSimTbd) Then
                    chkHighlighted.Add(chkNotSimTbd)
                End If
                If Not chkHighlighted.Contains(chkRefSimTbd) Then
                    chkHighlighted.Add(chkRefSimTbd)
                End If
            ' lblRetRes maps to the Res column.
            Case sender Is lblRetRes
                SetHighlight(chkActRes)
                SetHighlight(chkNotRes)
                SetHighlight(chkRefRes)
                chkActRes.Tag.DoHighlight(True)
                chkNotRes.Tag.DoHighlight(True)
                chkRefRes.Tag.DoHighlight(True)
                If Not chkHighlighted.Contains(chkActRes) Then
                    chkHighlighted.Add(chkActRes)
                End If
                If Not chkHighlighted.Contains(chkNotRes) Then
                    chkHighlighted.Add(chkNotRes)
                End If
                If Not chkHighlighted.Contains(chkRefRes) Then
                    chkHighlighted.Add(chkRefRes)
                End If
            ' lblGenTPD maps to the GenSys boxes, not to any box named Tpd.
            Case sender Is lblGenTPD
                SetHighlight(chkActGenSys)
                SetHighlight(chkNotGenSys)
                SetHighlight(chkRefGenSys)
                chkActGenSys.Tag.DoHighlight(True)
                chkNotGenSys.Tag.DoHighlight(True)
                chkRefGenSys.Tag.DoHighlight(True)
                If Not chkHighlighted.Contains(chkActGenSys) Then
                    chkHighlighted.Add(chkActGenSys)
                End If
                If Not chkHighlighted.Contains(chkNotGenSys) Then
                    chkHighlighted.Add(chkNotGenSys)
                End If
                If Not chkHighlighted.Contains(chkRefGenSys) Then
                    chkHighlighted.Add(chkRefGenSys)
                End If
            ' lblSimTPD maps to the SimSys boxes.
            Case sender Is lblSimTPD
                SetHighlight(chkActSimSys)
                SetHighlight(chkNotSimSys)
                SetHighlight(chkRefSimSys)
                chkActSimSys.Tag.DoHighlight(True)
                chkNotSimSys.Tag.DoHighlight(True)
                chkRefSimSys.Tag.DoHighlight(True)
                If Not chkHighlighted.Contains(chkActSimSys) Then
                    chkHighlighted.Add(chkActSimSys)
                End If
                If Not chkHighlighted.Contains(chkNotSimSys) Then
                    chkHighlighted.Add(chkNotSimSys)
                End If
                If Not chkHighlighted.Contains(chkRefSimSys) Then
                    chkHighlighted.Add(chkRefSimSys)
                End If
            ' lblGenDoc covers the GenDoc column in all three rows.
            Case sender Is lblGenDoc
                SetHighlight(chkActGenDoc)
                SetHighlight(chkNotGenDoc)
                SetHighlight(chkRefGenDoc)
                chkActGenDoc.Tag.DoHighlight(True)
                chkNotGenDoc.Tag.DoHighlight(True)
                chkRefGenDoc.Tag.DoHighlight(True)
                If Not chkHighlighted.Contains(chkActGenDoc) Then
                    chkHighlighted.Add(chkActGenDoc)
                End If
                If Not chkHighlighted.Contains(chkNotGenDoc) Then
                    chkHighlighted.Add(chkNotGenDoc)
                End If
                If Not chkHighlighted.Contains(chkRefGenDoc) Then
                    chkHighlighted.Add(chkRefGenDoc)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' One handler for all eighteen grid boxes. A change applies to the whole group recorded by the
    ''' last hover rather than only to the sender.
    ''' </summary>
    Private Sub chkActGenTbd_CheckStateChanged(sender As Object, e As EventArgs) _
        Handles chkActGenTbd.CheckStateChanged, chkActGenSys.CheckStateChanged,
                chkNotGenTbd.CheckStateChanged, chkNotGenSys.CheckStateChanged, chkNotSimTbd.CheckStateChanged, chkNotSimSys.CheckStateChanged,
                chkRefGenTbd.CheckStateChanged, chkRefGenSys.CheckStateChanged, chkRefSimTbd.CheckStateChanged, chkRefSimSys.CheckStateChanged,
                chkActSimTbd.CheckStateChanged, chkActSimSys.CheckStateChanged, chkActGenDoc.CheckStateChanged, chkNotGenDoc.CheckStateChanged,
                chkRefGenDoc.CheckStateChanged, chkActRes.CheckStateChanged, chkNotRes.CheckStateChanged, chkRefRes.CheckStateChanged

        ' Inverting boxes below raises this same event for each of them. The flag makes those
        ' nested calls return at once, so the group is not inverted again and again.
        If bUpdating Then Exit Sub

        bUpdating = True
        ' Inverts each recorded box. For example, after hovering lblSimTBD, chkActSimTbd,
        ' chkNotSimTbd and chkRefSimTbd all flip. After hovering a single box the list is empty
        ' and nothing flips here.
        For Each cbx As CheckBox In chkHighlighted
            cbx.Checked = Not cbx.Checked
        Next
        bUpdating = False
        ' Runs after bUpdating is reset, so the rebuild happens once for the whole group rather
        ' than once per flipped box.
        SetupStages(Nothing)
        PopulateTree()
        ' Empties chkHighlighted, so a further change without a new hover inverts no group.
        ' Because Nothing is not a CheckBox, no box is highlighted by this call.
        SetHighlight(Nothing)
    End Sub

    ''' <summary>
    ''' Shared hover handler for the row and column labels. The sender is cast to Label, so only
    ''' Label controls may be wired here.
    ''' </summary>
    Private Sub lblRef_MouseEnter(sender As Object, e As EventArgs) _
            Handles lblRef.MouseEnter, lblNot.MouseEnter, lblAct.MouseEnter, lblBuilding.MouseEnter, lblGenDoc.MouseEnter,
                    lblGenTBD.MouseEnter, lblGenTPD.MouseEnter, lblSimTBD.MouseEnter, lblSimTPD.MouseEnter, lblRetRes.MouseEnter
        ' Marks the label with the system hot-track colours while the mouse is over it.
        With CType(sender, Label)
            .BackColor = SystemColors.HotTrack
            .ForeColor = SystemColors.HighlightText
        End With
        ' Sets up the group that the next check change will invert.
        LabelHighlight(CType(sender, Label))
    End Sub

    ''' <summary>
    ''' Hovering a single grid box replaces any label group.
    ''' </summary>
    Private Sub chkActGenTbd_MouseEnter(sender As Object, e As EventArgs) _
        Handles chkActGenTbd.MouseEnter, chkActGenSys.MouseEnter,
                chkNotGenTbd.MouseEnter, chkNotGenSys.MouseEnter, chkNotSimTbd.MouseEnter, chkNotSimSys.MouseEnter,
                chkRefGenTbd.MouseEnter, chkRefGenSys.MouseEnter, chkRefSimTbd.MouseEnter, chkRefSimSys.MouseEnter,
                chkActSimTbd.MouseEnter, chkActSimSys.MouseEnter, chkActGenDoc.MouseEnter, chkNotGenDoc.MouseEnter,
                chkRefGenDoc.MouseEnter, chkActRes.MouseEnter, chkNotRes.MouseEnter, chkRefRes.MouseEnter
        ' Leaves chkHighlighted empty, so the box's own check change stands and no other box is
        ' inverted.
        SetHighlight(sender)
    End Sub

    ''' <summary>
    ''' Starts a new hover group: clears chkHighlighted and highlights the given check box (none for
    ''' Nothing). The label cases add their boxes to the group after this call.
    ''' </summary>
    Private Sub SetHighlight(ByVal chk As Object)
        ' Every call starts a new, empty group. Callers add members only afterwards.
        chkHighlighted.Clear()
        ' The type test lets Nothing, or a sender that is not a CheckBox, just clear the list
        ' without any late-bound call.
        If TypeOf chk Is CheckBox Then CType(chk, CheckBox).Tag.DoHighlight(True)
    End Sub

End Class
