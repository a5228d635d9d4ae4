''' <summary>
''' Asks the user whether to import internal conditions from a chosen day type and how new internal
''' conditions should map to zones, then returns that choice and stores the related options on
''' theMainForm. ChooseICImportOption creates a fresh instance of the form and fills its day-type
''' and zone-group lists from the TBD document. It shows the form modelessly and pumps messages
''' until a button handler sets Result to a nonzero value. Choosing a day stores its 1-based
''' position in PendingResult, which OK copies into Result. Cancel sets Result to -2, and "do not
''' import" sets it to -1.
''' </summary>
Public Class frmImport
    ''' <summary>
    ''' Zero means no decision yet, and the wait loop in ChooseICImportOption keeps running while it
    ''' stays zero.
    ''' </summary>
    Private Result As Integer = 0
    ''' <summary>
    ''' This is the 1-based day type last picked in comboDays, and it only becomes Result when OK
    ''' confirms an import.
    ''' </summary>
    Private PendingResult As Integer = 0
    Private Sub frmImport_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        btnOK.Text = FmtStr("LBL_OK")
        rbNo.Text = FmtStr("LBL_DoNotImportICData")
        rbYes.Text = FmtStr("LBL_ImportSelectedDay")
        Text = FmtStr("LBL_ImportInternalConditions")
        checkBoxSectionJ.Text = FmtStr("STR_UseForBCASectionJ")
        radioNewICs.Text = FmtStr("LBL_CreateNewMZICs")
        radioOneICperZone.Text = FmtStr("LBL_CreateOneICPerZone")
        btnCancel.Text = FmtStr("LBL_Cancel")

        'add tooltips
        Dim ToolTip1 As New ToolTip()
        ToolTip1.ShowAlways = True
        ToolTip1.SetToolTip(radioNewICs, FmtStr("STR_TooltipMZICa") & vbCrLf & FmtStr("STR_TooltipMZICb"))
        Dim ToolTip2 As New ToolTip()
        ToolTip2.ShowAlways = True
        ToolTip2.SetToolTip(radioOneICperZone, FmtStr("STR_TooltipOZICa") & vbCrLf & FmtStr("STR_TooltipOZICb"))
        RichTextBox1.Text = FmtStr("STR_ImportFormWarning")
    End Sub
    ''' <summary>
    ''' Let the user choose how they want the new internal condition rows to be created based on the existing zones
    ''' </summary>
    ''' <returns>Integer as follows:
    '''  -2 if user hits "cancel"
    '''  -1 if user elects not to import internal conditions
    '''   1 to import internal conditions from the first day type
    '''   2 iteratively for each succeeding day type
    ''' </returns>
    ''' <remarks></remarks>
    Public Function ChooseICImportOption(myTBD As TBD.TBDDocument) As Integer
        ' Day types are read from index 1 until a Nothing entry appears, so combo position 0 holds
        ' day type 1.
        Dim i As Integer = 1
        ' All later reads and writes use this new instance, not the one the method was called on.
        Dim mynewForm As New frmImport()

        If Not myTBD.Building.GetIC(0) Is Nothing Then 'there are ICs in the TBD
            While Not myTBD.Building.GetCalendar().dayTypes(i) Is Nothing
                mynewForm.comboDays.Items.Add(myTBD.Building.GetCalendar().dayTypes(i).name)
                i += 1
            End While
        Else 'there are no ICs in the TBD
            ' With no ICs present, import is forced off, so OK can only yield -1.
            mynewForm.rbNo.Checked = True
            mynewForm.rbYes.Checked = False
            mynewForm.rbYes.Enabled = False
            mynewForm.comboDays.Enabled = False
        End If
        ' Entry 0 is "All Zones", so zone group n sits at combo index n+1.
        mynewForm.comboZoneGroups.Items.Add(FmtStr("LBL_AllZones"))
        i = 0
        While Not myTBD.Building.GetZoneGroup(i) Is Nothing
            mynewForm.comboZoneGroups.Items.Add(myTBD.Building.GetZoneGroup(i).name)
            i += 1
        End While
        mynewForm.comboZoneGroups.SelectedItem = mynewForm.comboZoneGroups.Items(0)
        mynewForm.Show()
        mynewForm.BringToFront()
        ' Show returns at once, so this loop keeps the form responsive until a button handler sets
        ' Result.
        While mynewForm.Result = 0
            'wait
            Application.DoEvents()
        End While
        theMainForm.isSectionJ = mynewForm.checkBoxSectionJ.Checked
        theMainForm.MZIC = mynewForm.radioNewICs.Checked
        i = 0
        ' The list is cleared on every call, including cancel, and is refilled only when one IC
        ' per zone is chosen.
        theMainForm.ZonesToUse.Clear()
        If mynewForm.radioOneICperZone.Checked Then
            If mynewForm.comboZoneGroups.SelectedIndex = 0 Then   'All Zones option
                While Not myTBD.Building.GetZone(i) Is Nothing
                    theMainForm.ZonesToUse.Add(myTBD.Building.GetZone(i))
                    i += 1
                End While
            Else
                ' The combo index is shifted back past the "All Zones" entry, so combo index 2
                ' reads zone group 1.
                Dim myzoneGroup As TBD.ZoneGroup = myTBD.Building.GetZoneGroup(mynewForm.comboZoneGroups.SelectedIndex - 1)

                While Not myzoneGroup.GetZone(i) Is Nothing
                    theMainForm.ZonesToUse.Add(myzoneGroup.GetZone(i))
                    i += 1
                End While
            End If
        End If
        mynewForm.Close()
        Return mynewForm.Result
    End Function

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        If rbNo.Checked = True Then
            Result = -1
        Else
            ' PendingResult stays 0 until a day is picked, so Result stays 0 and the wait loop
            ' keeps the dialog open.
            If PendingResult < 1 Then ' box hasn't been checked
                MsgBox(FmtStr("STR_NoDayTypeSelected"), MsgBoxStyle.OkOnly, FmtStr("LBL_InternalConditionGenerationTool"))
            Else
                Result = PendingResult
            End If
        End If
    End Sub

    Private Sub comboDays_SelectedIndexChanged(sender As Object, e As EventArgs) Handles comboDays.SelectedIndexChanged
        ' For example, picking the second listed day gives 2, which matches day type index 2 from
        ' the loading loop.
        PendingResult = comboDays.SelectedIndex + 1
    End Sub

    Private Sub rbNo_CheckedChanged(sender As Object, e As EventArgs) Handles rbNo.CheckedChanged
        ' This handler and rbYes_CheckedChanged both set comboDays.Enabled, so the combo follows
        ' whichever button changed.
        comboDays.Enabled = Not rbNo.Checked
    End Sub

    Private Sub rbYes_CheckedChanged(sender As Object, e As EventArgs) Handles rbYes.CheckedChanged
        comboDays.Enabled = rbYes.Checked
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Result = -2
    End Sub

    Private Sub radioNewICs_CheckedChanged(sender As Object, e As EventArgs) Handles radioNewICs.CheckedChanged
        ' The zone group selection only applies to the one-IC-per-zone option, which is the only
        ' path that reads comboZoneGroups.
        comboZoneGroups.Enabled = Not radioNewICs.Checked
    End Sub

    Private Sub radioOneICperZone_CheckedChanged(sender As Object, e As EventArgs) Handles radioOneICperZone.CheckedChanged
        comboZoneGroups.Enabled = radioOneICperZone.Checked
    End Sub
End Class
