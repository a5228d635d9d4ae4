Public Class ctlSun
    ''' <summary>
    ''' Blocks re-entry while a warning is up: the MsgBox takes focus from the angle box, which
    ''' would fire LostFocus again before the first check ends.
    ''' </summary>
    Private BeingToldOff As Boolean = False

    Private Sub ctlSun_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.VisibleChanged
        'Set displayed summary data

        If Me.Visible = False Then
            ' Tag names the unit this panel edits. Values are pushed back only when the panel is
            ' hidden, and only if a unit is bound.
            If Me.Tag <> "" Then
                UpdateSunscoop(Me.Tag)
            End If
        End If

    End Sub
    Private Sub txtBenDangle_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txtBenDangle.LostFocus
        If BeingToldOff = False Then
            BeingToldOff = True
            'to avoid Windoze calling this sub in a loop
            If Not RadioButtonNoBends.Checked Then
                ' Val reads only a leading number and gives 0 for blank or non-numeric text, so
                ' such input falls through to the second check and becomes 15.
                If Val(txtBenDangle.Text) > 30 Then
                    MsgBox("Sunscoop bends cannot be greater than 30 degrees", vbExclamation, UtilityName)
                    txtBenDangle.Text = CStr(30)
                    txtBenDangle.SelectAll()
                End If
                ' This runs after the upper clamp, so a value of 45 ends as 30, and 0, -5 or "abc"
                ' ends as 15.
                If Val(txtBenDangle.Text) <= 0 Then
                    MsgBox("Sunscoop bends must be greater than 0 degrees", vbExclamation, UtilityName)
                    txtBenDangle.Text = CStr(15)
                    txtBenDangle.SelectAll()
                End If
            End If
            BeingToldOff = False
        End If
    End Sub
    Private Sub txtLength_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txtLength.LostFocus
        ' Allowed height is 1 to 10 m inclusive; blank text reads as 0 and is set to 1.
        If Val(txtLength.Text) > 10 Then
            MsgBox("Sunscoop length cannot be greater than 10m", vbExclamation, UtilityName)
            txtLength.Text = CStr(10)
            txtLength.SelectAll()
        End If
        If Val(txtLength.Text) < 1 Then
            MsgBox("Sunscoop length must be greater than or equal to 1m", vbExclamation, UtilityName)
            txtLength.Text = CStr(1)
            txtLength.SelectAll()
        End If
    End Sub
    Private Sub txtCleanliness_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txtCleanliness.LostFocus
        ' Allowed range is above 0 up to 1. Both out-of-range cases reset to 1, so 0 or a blank
        ' box becomes 1, not a small value.
        If Val(txtCleanliness.Text) > 1 Then
            MsgBox("Sunscoop cleanliness factor cannot be greater than 1", vbExclamation, UtilityName)
            txtCleanliness.Text = CStr(1)
            txtCleanliness.SelectAll()
        End If
        If Val(txtCleanliness.Text) <= 0 Then
            MsgBox("Sunscoop cleanliness factor must be greater than 0", vbExclamation, UtilityName)
            txtCleanliness.Text = CStr(1)
            txtCleanliness.SelectAll()
        End If
    End Sub
    Private Sub txtName_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txtName.LostFocus
        If txtName.Text = "" Then
            MsgBox("Please enter a name", vbExclamation, UtilityName)
            txtName.Text = "New Sunscoop"
            txtName.SelectAll()
        End If
    End Sub
    Private Sub cmbModel_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbModel.SelectedIndexChanged
        CheckModelSelection()
    End Sub
    Private Sub cmbDomeType_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbDomeType.SelectedIndexChanged
        CheckDomeSelection()
    End Sub
    Public Sub CheckModelSelection()
        'some models aren't allowed more than 1 bend
        'puts the dangle controls in a sensible state for the current sunscoop model
        Select Case cmbModel.SelectedIndex
            ' Indexes follow the Items order in the designer: 4 is "885mm square" and 5 is "885mm
            ' Sunstract". Reordering the list breaks every index test here.
            Case 4
                'square - only allowed no dangles (wouldn't be square otherwise!)
                RadioButtonNoBends.Checked = True

                ' Changing the dome index fires CheckDomeSelection. It does not loop, because the
                ' rule already holds on that second pass.
                If cmbDomeType.SelectedIndex = 2 Then
                    'triple dome not allowed
                    cmbDomeType.SelectedIndex = 0
                End If

                ' Checking the no-bends button can fire CheckBendSelection(0), which shows the
                ' no-bends diagram. This assignment must come after it so the model's own picture
                ' wins.
                SunPicBox.Image = My.Resources._885_Sunscoop_Shaded

            Case 5
                'Sunstract - only allowed no dangles
                RadioButtonNoBends.Checked = True

                If cmbDomeType.SelectedIndex = 0 Then
                    'single dome not allowed
                    cmbDomeType.SelectedIndex = 1
                End If

                SunPicBox.Image = My.Resources.Sunstract_shaded

            Case Else
                'allow all choices
                If cmbDomeType.SelectedIndex = 2 Then
                    'triple dome not allowed
                    cmbDomeType.SelectedIndex = 0
                End If

                If RadioButtonTwoBends.Checked Then
                    SunPicBox.Image = My.Resources.TwoBendsWithLine
                ElseIf RadioButtonOneBend.Checked Then
                    SunPicBox.Image = My.Resources.OneBendWithLine
                Else
                    SunPicBox.Image = My.Resources.NoBendsWithLine
                End If
        End Select

        ' With nothing selected, SelectedIndex is -1, which counts as below 4, so bends stay
        ' enabled.
        RadioButtonOneBend.Enabled = (cmbModel.SelectedIndex < 4) 'disable the bends option for custom models
        RadioButtonTwoBends.Enabled = (cmbModel.SelectedIndex < 4) 'disable the bends option for custom models
        ' When no bends are chosen, the angle box keeps the disabled state set by
        ' CheckBendSelection.
        If Not RadioButtonNoBends.Checked Then
            txtBenDangle.Enabled = (cmbModel.SelectedIndex < 4) 'disable the bends option for custom models
            LabelBenDangle.Enabled = (cmbModel.SelectedIndex < 4) 'disable the bends option for custom models
        End If

        Call SetSunscoopNote()
    End Sub
    Public Sub CheckDomeSelection()
        'checks if sunscoop model and dome type combination are allowed
        'changes them to the default if not.

        If cmbModel.SelectedIndex <> 5 Then
            If cmbDomeType.SelectedIndex = 2 Then
                cmbDomeType.SelectedIndex = 0
            End If
        Else
            If cmbDomeType.SelectedIndex = 0 Then
                cmbDomeType.SelectedIndex = 1
            End If
        End If

        Call SetSunscoopNote()
    End Sub
    Public Sub SetSunscoopNote()
        If cmbModel.SelectedIndex = 5 Then
            GroupBox2.Visible = True
            lblSunscoopNote.Text = "Jalritec Sunscoop Size (885mm Sunstract)" + vbNewLine + "         - The Sunstract system only allows a 'Twin Dome' or 'Triple Dome' dome type." + vbNewLine + "         - For a Sunstract only the light performance is modelled, the ventilation performance is not included."
        Else
            GroupBox2.Visible = False
        End If
    End Sub
    Private Sub RadioButton_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButtonOneBend.CheckedChanged, RadioButtonNoBends.CheckedChanged, RadioButtonTwoBends.CheckedChanged
        'this event called one sunscoop dangle option has been selected by the user.
        Dim sndr As RadioButton
        sndr = CType(sender, RadioButton)
        ' Each bend button's Tag holds its bend count as text, "0" to "2".
        Call CheckBendSelection(CType(sndr.Tag, Integer))

        'If the number of bends is 0, txtBenDangle gets disabled. this caused the focus to be lost until user clicks the mouse 
        'so now transfer focus if user selects more dangles
        If sndr.Checked AndAlso sndr.Tag > 0 Then
            ' CheckBendSelection has just enabled the box. Focus must come after that, or a
            ' disabled box would not take it.
            txtBenDangle.Focus()
        End If
    End Sub
    Public Sub CheckBendSelection(ByVal _NumBends As Integer)
        'puts control in a sensible state for the number of dangles of selected sunscoop.
        'also selects suitable image for sunscoop diagram
        Select Case _NumBends
            Case 0
                SunPicBox.Image = My.Resources.NoBendsWithLine
                txtBenDangle.Enabled = False
                LabelBenDangle.Enabled = False
            Case 1
                SunPicBox.Image = My.Resources.OneBendWithLine
                txtBenDangle.Enabled = True
                LabelBenDangle.Enabled = True
            Case 2
                SunPicBox.Image = My.Resources.TwoBendsWithLine
                txtBenDangle.Enabled = True
                LabelBenDangle.Enabled = True

            ' Any other count leaves the diagram and angle controls unchanged.
            Case Else
        End Select
    End Sub
    Private Sub txtName_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtName.TextChanged

        Dim lp As TreeNode
        ' While hidden, name changes do not rename the tree node. Only the first node whose Tag
        ' matches this panel's Tag is renamed.
        If Me.Visible Then
            'update the sunscoop list so the changes are reflected in the explorer
            lp = theExplorerForm.TreeView.Nodes("RootSun")
            For Each node As TreeNode In lp.Nodes
                If node.Tag = Me.Tag Then
                    node.Text = Me.txtName.Text
                    Exit For
                End If
            Next

        End If

    End Sub
End Class
