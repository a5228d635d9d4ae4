' A user control that edits one airscoop: its name, length, north angle, model and porting type,
' plus eight image toggles. Fields are corrected when they lose focus, when Enter is pressed or
' when Set is clicked. The model and porting combos limit each other, and both refresh the note
' panel through SetAirscoopNote. The control's Tag links it to a node under "RootAir" in the
' explorer tree, and that node's text follows the name box. Hiding the control passes a non-empty
' Tag to UpdateAirscoop.
Imports System.Runtime.InteropServices
Imports TBD

Public Class ctlAir

    ''' <summary>
    ''' Each of the eight boxes carries a Tag from 0 to 7 that selects its image pair: checked shows
    ''' the plain resource and unchecked shows the "Un" variant. A Tag outside 0 to 7 matches no
    ''' case, so the image stays as it was.
    ''' </summary>
    Private Sub CheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged, CheckBox8.CheckedChanged, CheckBox7.CheckedChanged, CheckBox6.CheckedChanged, CheckBox5.CheckedChanged, CheckBox4.CheckedChanged, CheckBox3.CheckedChanged, CheckBox2.CheckedChanged
        Dim cb As CheckBox
        cb = sender

        If cb.Checked Then
            Select Case cb.Tag
                Case 0
                    cb.Image = My.Resources._0
                Case 1
                    cb.Image = My.Resources._1
                Case 2
                    cb.Image = My.Resources._2
                Case 3
                    cb.Image = My.Resources._3
                Case 4
                    cb.Image = My.Resources._4
                Case 5
                    cb.Image = My.Resources._5
                Case 6
                    cb.Image = My.Resources._6
                Case 7
                    cb.Image = My.Resources._7
            End Select
        Else
            Select Case cb.Tag
                Case 0
                    cb.Image = My.Resources._0Un
                Case 1
                    cb.Image = My.Resources._1Un
                Case 2
                    cb.Image = My.Resources._2Un
                Case 3
                    cb.Image = My.Resources._3Un
                Case 4
                    cb.Image = My.Resources._4Un
                Case 5
                    cb.Image = My.Resources._5Un
                Case 6
                    cb.Image = My.Resources._6Un
                Case 7
                    cb.Image = My.Resources._7Un
            End Select
        End If

    End Sub

    Private Sub cmdSet_Click(sender As Object, e As EventArgs) Handles cmdSet.Click
        ValidateNorthAngle()
    End Sub

    ''' <summary>
    ''' The Set button, the Enter key and losing focus all call this method. It first normalises the
    ''' text box and then picks one of eight compass images in 45 degree sectors. For example, 100
    ''' lands in 67.5 To 112.5 and shows the 90 degree image.
    ''' </summary>
    Public Sub ValidateNorthAngle()
        ' Val reads only the leading number, so non-numeric text becomes 0. Mod keeps any fraction,
        ' and adding 360 before the second Mod lifts a negative angle: 400 becomes 40, 370.5
        ' becomes 10.5, and -30 becomes 330.
        txtNorthAngle.Text = (Val(txtNorthAngle.Text) Mod 360 + 360) Mod 360
        With PictureBoxNorthAngle
            ' Ranges share their end points and the first matching case wins, so 22.5 shows the 0
            ' degree image. Angles from 337.5 up to 360 fall to Case Else.
            Select Case Val(txtNorthAngle.Text)
                Case 0 To 22.5
                    .Image = My.Resources._0_deg
                Case 22.5 To 67.5
                    .Image = My.Resources._45_deg
                Case 67.5 To 112.5
                    .Image = My.Resources._90_deg
                Case 112.5 To 157.5
                    .Image = My.Resources._135_deg
                Case 157.5 To 202.5
                    .Image = My.Resources._180_deg
                Case 202.5 To 247.5
                    .Image = My.Resources._225_deg
                Case 247.5 To 292.5
                    .Image = My.Resources._270_deg
                Case 292.5 To 337.5
                    .Image = My.Resources._315_deg
                ' This wraps the top sector back to north, so 350 shows the same image as 10.
                Case Else
                    .Image = My.Resources._0_deg
            End Select
        End With

    End Sub

    Private Sub txtNorthAngle_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtNorthAngle.KeyPress
        ' Character code 13 is the carriage return sent by the Enter key.
        If Asc(e.KeyChar) = 13 Then
            ValidateNorthAngle()
        End If
    End Sub

    Private Sub ctlAir_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If Not Me.Visible Then
            ' An empty Tag means no airscoop is linked, so nothing is passed on when the control
            ' hides.
            If Me.Tag <> "" Then
                UpdateAirscoop(Me.Tag)
            End If
        End If

    End Sub

    ''' <summary>
    ''' When the model is index 3, only porting indices 0 and 6 are allowed. Resetting the index to
    ''' 0 raises this handler again, and that inner call sets the image and note for index 0 before
    ''' this call repeats them.
    ''' </summary>
    Private Sub cmbPortingType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbPortingType.SelectedIndexChanged
        ' check combination is possible
        If Me.cmbModel.SelectedIndex = 3 Then
            Select Case Me.cmbPortingType.SelectedIndex
                Case 0, 6
                    ' these are available so ok
                Case Else
                    ' these are not available so set to Basic (at top of list)
                    Me.cmbPortingType.SelectedIndex = 0
            End Select
        End If

        With AirPicBox
            ' Indices 2 to 5 and anything above 6 all share the RAD image.
            Select Case Me.cmbPortingType.SelectedIndex
                Case 0
                    .Image = My.Resources.Basic_2

                Case 1
                    .Image = My.Resources.DAD

                Case 6
                    .Image = My.Resources.Basic

                Case Else
                    .Image = My.Resources.RAD
            End Select
        End With
        SetAirscoopNote()

    End Sub

    Private Sub txtNorthAngle_LostFocus(sender As Object, e As EventArgs) Handles txtNorthAngle.LostFocus
        ValidateNorthAngle()

    End Sub

    Private Sub txtHeight_LostFocus(sender As Object, e As EventArgs) Handles txtHeight.LostFocus

        ' The two checks run one after the other and clamp the length to 1 to 10 m. Text such as
        ' "abc" gives 0 from Val and is set to 1.
        If Val(txtHeight.Text) > 10 Then
            MsgBox("Airscoop length cannot be greater than 10m", vbExclamation, UtilityName)
            txtHeight.Text = 10
            txtHeight.SelectAll()
        End If

        If Val(txtHeight.Text) < 1 Then
            MsgBox("Airscoop length must be greater than or equal to 1m", vbExclamation, UtilityName)
            txtHeight.Text = 1
            txtHeight.SelectAll()
        End If

    End Sub

    Private Sub txtName_LostFocus(sender As Object, e As EventArgs) Handles txtName.LostFocus
        ' Putting back a default name raises TextChanged, which renames the tree node too.
        If txtName.Text = "" Then
            MsgBox("Please enter a name", vbExclamation, UtilityName)
            txtName.Text = "New Airscoop"
            txtName.SelectAll()
        End If

    End Sub

    Private Sub txtName_TextChanged(sender As Object, e As EventArgs) Handles txtName.TextChanged
        ' Edits made while the control is hidden leave the tree alone. Only the first child whose
        ' Tag equals this control's Tag is renamed.
        If Me.Visible Then
            Dim rootairfn As TreeNode
            rootairfn = theExplorerForm.TreeView.Nodes("RootAir")

            For Each n As TreeNode In rootairfn.Nodes
                If n.Tag = Me.Tag Then
                    n.Text = txtName.Text
                    Exit Sub
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Forcing the porting index to 0 here raises the porting handler, which sets its image and
    ''' calls SetAirscoopNote as well.
    ''' </summary>
    Private Sub cmbModel_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbModel.SelectedIndexChanged
        ' update porting type combo box if necessary
        Select Case Me.cmbModel.SelectedIndex
            Case 3
                Select Case Me.cmbPortingType.SelectedIndex
                    Case 0, 6
                        ' these are available so ok
                    Case Else
                        ' these are not available so set to Basic (at top of list)
                        Me.cmbPortingType.SelectedIndex = 0
                End Select
        End Select

        SetAirscoopNote()

    End Sub


    ''' <summary>
    ''' The note group is shown only for model index 3. Other models just hide it and leave the
    ''' label text as it was last set.
    ''' </summary>
    Public Sub SetAirscoopNote()
        'update note for airscoop selections
        If Me.cmbModel.SelectedIndex = 3 Then
            Me.GroupBox3.Visible = True
            Me.lblAirscoopNote.Text = "Jalritec Airscoop Size (1250x1250)" + vbCrLf + "         - The Airscoop system only allows 'Direct louvre (Basic)' or 'Mk3 insulated sub-base louvre' porting."
        Else
            Me.GroupBox3.Visible = False
        End If
    End Sub

End Class
