' Moves tab-separated clipboard text into the dgvZones grid, loads internal conditions from the
' open building document into zoneDataList, and starts condition generation on a background
' worker. Import runs in two steps: Importer_DoWork_Part1 picks the zones or the day type to
' import from. Importer_DoWork_Part2 then builds one ZoneIC per zone or per condition, sorts them
' by name, binds them to the grid and may paste the clipboard. Profile names in the grid's combo
' columns and the GUIDs stored on each ZoneIC are kept in step by UpdateProfileGUIDs and
' UpdateProfileNames, and UpdateAllProfCombos refills the combo choices. LoadProfOption sets
' abortPasting on Cancel, and PasteClipboard checks it after each cell write to end a paste early.
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    '-----------------------------------------------------------------------------
    ' SUBROUTINE:       PasteClipboard
    ' ASSOCIATED VIEWS: None
    '
    ' SUBROUTINE DESCRIPTION:
    '   Paste the contents of the clipboard into the datagrid
    '-----------------------------------------------------------------------------

    Private Sub PasteClipboard()
        '
        ' Paste the contents of the clipboard into the datagrid
        '

        Dim cbText, arrRows() As String 'Clipboard text data
        Dim arrVals() As String 'Array of values
        Dim cntRows As Integer 'Number of rows
        Dim cntCols As Integer 'Number of columns
        Dim iStartRow As Integer 'Starting insert row
        Dim iStartCol As Integer 'Starting insert column
        Dim bFirstTime As Boolean 'Flag indicating first pass
        Dim strVal As String 'String to insert
        Dim toCell As DataGridViewCell 'Target cell
        Dim iOffset As Integer 'Colum offset in case some are hidden

        ' isPasting stays True while cells are written and is cleared at the end. abortPasting is
        ' reset so that only a request made during this paste can stop it.
        isPasting = True
        abortPasting = False
        Try
            cbText = Clipboard.GetText()
            ' Surrounding whitespace and line breaks are trimmed first, so a trailing newline
            ' copied from a spreadsheet adds no blank row. An empty clipboard leaves the grid
            ' unchanged.
            cbText = cbText.Trim
            If cbText = "" Then Exit Sub

            ' Rows are split on the line break and blank entries are dropped. The column count is
            ' read from the first row only, and together with the row count it chooses one of the
            ' three paste modes below.
            arrRows = cbText.Split(ControlChars.CrLf)
            RemoveBlankEntriesFromArray(arrRows)

            cntRows = UBound(arrRows) + 1
            arrVals = arrRows(0).Split(ControlChars.Tab)
            cntCols = UBound(arrVals) + 1
            ' Several rows paste as a block whose top-left corner is the smallest row and the
            ' smallest column among the selected cells, which may come from different cells. For
            ' example, a selection spanning rows 2-4 and columns 5-6 starts the block at row 2,
            ' column 5. With nothing selected, the block starts at row 0, column 0.
            If cntRows > 1 Then
                ' Figure out the upper left-most selected cell so pasting is
                ' insensitive to selection direction
                iStartRow = 0
                iStartCol = 0
                bFirstTime = True
                For i As Integer = 0 To (dgvZones.SelectedCells.Count - 1)
                    ' The first selected cell seeds both minimums, and later cells can only lower
                    ' them.
                    If bFirstTime Then
                        iStartRow = dgvZones.SelectedCells(i).RowIndex
                        iStartCol = dgvZones.SelectedCells(i).ColumnIndex
                        bFirstTime = False
                    End If
                    If dgvZones.SelectedCells(i).RowIndex < iStartRow Then
                        iStartRow = dgvZones.SelectedCells(i).RowIndex
                    End If
                    If dgvZones.SelectedCells(i).ColumnIndex < iStartCol Then
                        iStartCol = dgvZones.SelectedCells(i).ColumnIndex
                    End If
                Next
                'Insert the data into the datagrid but avoid overwriting
                'read-only cells
                For Each txtRow As String In arrRows
                    ' iOffset counts the hidden columns passed so far in this row and restarts at
                    ' zero for each clipboard row.
                    iOffset = 0
                    ' When MZIC is True, the grid grows to fit the block. Rows are appended until
                    ' iStartRow exists. Each new ZoneIC gets the LBL_NewCondition label, or, if
                    ' IsUsedName reports that name taken, FMT_NewConditionNum with the smallest
                    ' unused number starting at 1.
                    If MZIC = True Then
                        While (iStartRow >= dgvZones.RowCount)
                            Dim zNew As ZoneIC = New ZoneIC("", "", 0, 0)
                            If IsUsedName(FmtStr("LBL_NewCondition")) = False Then
                                zNew.ZoneName = FmtStr("LBL_NewCondition")
                            Else
                                Dim i As Long = 1
                                Do Until IsUsedName(FmtStr("FMT_NewConditionNum", i)) = False
                                    i = i + 1
                                Loop
                                zNew.ZoneName = FmtStr("FMT_NewConditionNum", i)
                            End If
                            zNew.PollutantByVolume = PollutantByVolume
                            zoneDataList.Add(zNew)
                            ' Setting DataSource to Nothing and back rebinds the grid so RowCount
                            ' includes the row just added to zoneDataList. The While test on
                            ' RowCount relies on it growing after each add.
                            dgvZones.DataSource = Nothing
                            dgvZones.DataSource = zoneDataList
                            dgvZones.Refresh()
                        End While
                    End If
                    ' Outside MZIC mode, clipboard rows past the grid's last row are dropped. An
                    ' empty row also ends the paste.
                    If iStartRow >= dgvZones.RowCount Then Exit For
                    If txtRow.Length <= 0 Then Exit For
                    arrVals = txtRow.Split(ControlChars.Tab)
                    For n As Integer = 0 To arrVals.GetLength(0) - 1
                        strVal = arrVals(n).Trim
                        ' Hidden columns are stepped over and use up no clipboard values. Example:
                        ' starting at column 3 with column 4 hidden, values 0, 1 and 2 land in
                        ' columns 3, 5 and 6, because iOffset becomes 1 at the second value.
                        While (iStartCol + n + iOffset) < dgvZones.ColumnCount AndAlso dgvZones.Columns.Item(iStartCol + n + iOffset).Visible = False
                            iOffset = iOffset + 1
                        End While

                        ' Values beyond the grid's last column are dropped for this row, and the
                        ' next row still starts from iStartCol.
                        If (iStartCol + n + iOffset) >= dgvZones.ColumnCount Then
                            ' We've pasted into the last column that is visible
                            Exit For
                        Else
                            toCell = dgvZones(iStartCol + n + iOffset, iStartRow)
                        End If

                        ' A read-only target ends the whole paste after the message. Cells written
                        ' in earlier steps keep their new values.
                        If toCell.ReadOnly Then
                            MsgBox(FmtStr("STR_DataCannotBePastedHere"), MsgBoxStyle.OkOnly, FmtStr("LBL_InternalConditionGenerationTool"))
                            Exit Sub
                        ElseIf toCell.Value.ToString <> strVal Then
                            toCell.Value = Convert.ChangeType(strVal, toCell.ValueType)
                            ' abortPasting is set to True by LoadProfOption when the user chooses
                            ' Cancel. It is checked after each write so that, if it was set while
                            ' the value was stored, the remaining cells are skipped.
                            If abortPasting Then
                                isPasting = False
                                dgvZones.Refresh()
                                Exit Sub
                            End If
                        End If
                    Next
                    ' Each clipboard row moves one grid row down, while the start column stays
                    ' fixed.
                    iStartRow += 1
                Next
            ElseIf cntCols > 1 Then
                ' Figure out the upper left-most selected cell so pasting is
                ' insensitive to selection direction
                Dim iStartColAbs As Integer = 9999, iStartRowAbs As Integer = 9999, iEndRowAbs As Integer = -9999
                For Each cellSelected As DataGridViewCell In (dgvZones.SelectedCells)
                    If cellSelected.RowIndex > iEndRowAbs Then iEndRowAbs = cellSelected.RowIndex
                    If cellSelected.RowIndex < iStartRowAbs Then iStartRowAbs = cellSelected.RowIndex
                    If cellSelected.ColumnIndex < iStartColAbs Then iStartColAbs = cellSelected.ColumnIndex
                Next
                'Insert the data into the datagrid but avoid overwriting
                'read-only cells
                arrVals = cbText.Split(ControlChars.Tab)
                For k As Integer = iStartRowAbs To iEndRowAbs
                    iOffset = 0

                    For n As Integer = 0 To arrVals.GetLength(0) - 1
                        strVal = arrVals(n).Trim
                        While (iStartColAbs + n + iOffset) < dgvZones.ColumnCount AndAlso dgvZones.Columns.Item(iStartColAbs + n + iOffset).Visible = False
                            iOffset = iOffset + 1
                        End While
                        If (iStartColAbs + n + iOffset) >= dgvZones.ColumnCount Then Exit For
                        toCell = dgvZones(iStartColAbs + n + iOffset, k)
                        If toCell.ReadOnly Then
                            MsgBox(FmtStr("STR_DataCannotBePastedHere"), MsgBoxStyle.OkOnly, FmtStr("LBL_InternalConditionGenerationTool"))
                            Exit Sub
                        ElseIf toCell.Value.ToString <> strVal Then
                            toCell.Value = Convert.ChangeType(strVal, toCell.ValueType)
                            If abortPasting Then
                                isPasting = False
                                dgvZones.Refresh()
                                Exit Sub
                            End If
                        End If
                    Next
                Next

            Else
                ' A single value fills every visible cell of the rectangle spanned by the
                ' selection, including unselected cells inside it. For a selection of rows 1-2 and
                ' columns 4-5, that is four cells. With no selection, both loops stay empty.
                Dim iStartColAbs As Integer = 9999, iStartRowAbs As Integer = 9999
                Dim iEndColAbs As Integer = -9999, iEndRowAbs As Integer = -9999
                For Each cellSelected As DataGridViewCell In (dgvZones.SelectedCells)
                    If cellSelected.RowIndex > iEndRowAbs Then iEndRowAbs = cellSelected.RowIndex
                    If cellSelected.RowIndex < iStartRowAbs Then iStartRowAbs = cellSelected.RowIndex
                    If cellSelected.ColumnIndex > iEndColAbs Then iEndColAbs = cellSelected.ColumnIndex
                    If cellSelected.ColumnIndex < iStartColAbs Then iStartColAbs = cellSelected.ColumnIndex
                Next

                For i As Integer = iStartRowAbs To iEndRowAbs
                    For j As Integer = iStartColAbs To iEndColAbs
                        ' Hidden columns inside the rectangle are left as they are.
                        If dgvZones.Columns.Item(j).Visible Then
                            toCell = dgvZones(j, i)

                            If toCell.ReadOnly Then
                                MsgBox(FmtStr("STR_DataCannotBePastedHere"), MsgBoxStyle.OkOnly, FmtStr("LBL_InternalConditionGenerationTool"))
                                Exit Sub
                            ElseIf toCell.Value.ToString <> cbText Then
                                toCell.Value = Convert.ChangeType(cbText, toCell.ValueType)
                                If abortPasting Then
                                    isPasting = False
                                    dgvZones.Refresh()
                                    Exit Sub
                                End If
                            End If
                        End If
                    Next
                Next
            End If

            ' Normal completion clears isPasting and repaints the grid.
            isPasting = False
            dgvZones.Refresh()

        Catch ex As FormatException
            MessageBox.Show(FmtStr("STR_PastedDataWrongFormat"), FmtStr("LBL_InternalConditionGenerationTool"))
        End Try

    End Sub
    '-----------------------------------------------------------------------------
    ' SUBROUTINE:       LoadProfOption
    ' ASSOCIATED VIEWS: None
    '
    ' SUBROUTINE DESCRIPTION:
    '   Load the profiles or not
    '-----------------------------------------------------------------------------

    Public Sub LoadProfOption(warnString As String)
        ' Shows warnString, then a blank line and the STR_LoadDBQ text, with OK and Cancel
        ' buttons. OK reloads the profiles by passing an empty string to LoadAllProfiles. Cancel
        ' sets abortPasting, which PasteClipboard reads after each cell write to stop the rest of
        ' a paste.
        Dim choice As Integer = MsgBox(warnString + ControlChars.CrLf + ControlChars.CrLf + FmtStr("STR_LoadDBQ"), MsgBoxStyle.OkCancel, FmtStr("LBL_InternalConditionGenerationTool"))

        If choice = MsgBoxResult.Ok Then
            'Load the profiles
            LoadAllProfiles("")
        Else
            abortPasting = True
        End If
    End Sub
#Region "Zone IC Grid Handling"

    Private Sub CopyToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CopyToolStripMenuItem.Click
        ' Copy the selected cells to the clipboard
        Try
            ' GetClipboardContent packs the selected cells. Any exception is swallowed, so a
            ' failed copy leaves no message.
            System.Windows.Forms.Clipboard.SetDataObject(dgvZones.GetClipboardContent)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub PasteToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PasteToolStripMenuItem.Click
        ' Paste the contents of the clipboard into the datagrid
        PasteClipboard()
    End Sub

#End Region

#Region "IC Generation"

    Private Sub btnGen_Click(sender As Object, e As EventArgs) Handles btnGen.Click
        ' Profile GUIDs are refreshed from the names currently in the grid before anything is
        ' checked or handed to the worker.
        UpdateProfileGUIDs()

        ' Rows marked Ignore skip validation. The first other row whose ValuesAreOK is False stops
        ' generation with a message naming that row.
        For Each zn As ZoneIC In zoneDataList
            If Not zn.Ignore Then
                If Not zn.ValuesAreOK Then
                    MsgBox(FmtStr("FMT_IllegalValues", zn.ZoneName))
                    Exit Sub
                End If
            End If
        Next
        Dim selectedDayType As List(Of DayType) = New List(Of DayType)
        ' check if user sets conditions to day type
        If bSpecialWorkflow AndAlso stringDayTypeName <> "" Then
            ' In the special workflow, the day types come from the semicolon-separated
            ' stringDayTypeName instead of a dialog. Calendar day types are walked from index 1
            ' until an empty slot, and each whose name exactly matches a listed name is added.
            ' Listed names absent from the calendar are ignored.
            Dim dayTypeNameList As List(Of String) = stringDayTypeName.Split(";"c).ToList
            Dim dayTypeList As Integer = 1
            Do While tbdActiveDoc.Building.GetCalendar.dayTypes(dayTypeList) IsNot Nothing
                If dayTypeNameList.Contains(tbdActiveDoc.Building.GetCalendar.dayTypes(dayTypeList).name) Then
                    Dim newDayType = New DayType(tbdActiveDoc.Building.GetCalendar.dayTypes(dayTypeList).name, "")
                    selectedDayType.Add(newDayType)
                End If
                dayTypeList += 1
            Loop
        Else

            ' Otherwise the user picks from dayList, which Importer_DoWork_Part2 builds. A Nothing
            ' result adds no day types.
            Dim frm As frmDayTypes = New frmDayTypes(dayList)
            frm.ShowDialog()

            If frm.result IsNot Nothing Then
                For Each selectedItem In frm.result
                    selectedDayType.Add(selectedItem)
                Next
            End If

            frm.Close()
            frm.Dispose()

            frm = Nothing
        End If

        ' Generation starts only if at least one day type was chosen; otherwise the click does
        ' nothing further.
        If selectedDayType.Count > 0 Then
            lblProg.Text = FmtStr("STR_StartingGeneration")
            progBar.Value = 0
            ' Item 1 is a copy of the grid's zone list (the same ZoneICs in the same order), so the
            ' worker never walks the Collection that the grid paints from; item 2 is the selected day types.
            Dim zonesToGenerate As New Collection
            ' dgvZones.DataSource is the zoneDataList Collection bound in Importer_DoWork_Part2,
            ' enumerated here as ZoneIC items.
            For Each zn As ZoneIC In dgvZones.DataSource
                zonesToGenerate.Add(zn)
            Next
            Dim args As New Collection
            args.Add(zonesToGenerate)
            args.Add(selectedDayType)

            ' Input stays off while the worker runs; RunWorkerCompleted re-enables the form.
            Me.Enabled = False
            bgwGenerate.RunWorkerAsync(args)
        End If
    End Sub

    ''' <summary>
    ''' Sets up the import choice before Importer_DoWork_Part2 runs. zoneDataList is replaced by an
    ''' empty Collection. ImportDayIndex ends up as -1 for no day type, -2 for cancel, or the
    ''' calendar index returned by ChooseICImportOption.
    ''' </summary>
    Private Sub Importer_DoWork_Part1()

        ' Step 1: Set up the data. Read in the current conditions and run toggles.
        noConvert = False
        zoneDataList = New Collection
        ' The special workflow fixes the options itself: no day type, not Section J, single-zone
        ' conditions, and ZonesToUse holding every zone of the building, read from index 0 until
        ' GetZone returns Nothing.
        If bSpecialWorkflow Then
            ' No user interaction is needed here.
            Me.ImportDayIndex = -1
            theMainForm.isSectionJ = False
            theMainForm.MZIC = False
            Dim idx As Integer = 0
            theMainForm.ZonesToUse.Clear()
            Do While tbdActiveDoc.Building.GetZone(idx) IsNot Nothing
                theMainForm.ZonesToUse.Add(tbdActiveDoc.Building.GetZone(idx))
                idx += 1
            Loop

        Else
            Me.ImportDayIndex = Me.myImportForm.ChooseICImportOption(tbdActiveDoc)
        End If
        If ImportDayIndex = -2 Then ' This means the user cancelled the import form.
            ' Setting Cancelled and returning leaves zoneDataList as the empty Collection created
            ' above.
            theMainForm.Cancelled = True
            Exit Sub
        End If
    End Sub
    Private Sub Importer_DoWork_Part2()
        ' Step 1 - set up the data. Read in the current conditions and run toggles
        If Me.ImportDayIndex <> -1 Then Me.myDayType = tbdActiveDoc.Building.GetCalendar.dayTypes(Me.ImportDayIndex)
        Dim schedIdx As Integer = 0
        ' Every schedule in the building is passed to ImportSchedule before any condition is
        ' copied.
        While tbdActiveDoc.Building.GetSchedule(schedIdx) IsNot Nothing
            ImportSchedule(tbdActiveDoc.Building.GetSchedule(schedIdx))
            schedIdx += 1
        End While
        Dim totICs As Integer = 0
        ' Step 2 - count the number of zones and possible zones. Get an accurate date on the number of conditions.
        If Me.MZIC Then ' When this is true the user selected import from multi zone condition
            If ImportDayIndex <> -1 Then
                Dim icIdx As Integer = 0
                While tbdActiveDoc.Building.GetIC(icIdx) IsNot Nothing
                    If ICAppliedOnDayType(tbdActiveDoc.Building.GetIC(icIdx), Me.myDayType) Then
                        totICs += 1
                    End If
                    icIdx += 1
                End While
            End If

        Else
            Dim zoneIdx As Integer = 0
            While tbdActiveDoc.Building.GetZone(zoneIdx) IsNot Nothing
                If ZonesToUse.Contains(tbdActiveDoc.Building.GetZone(zoneIdx)) Then
                    totICs += 1
                End If
                zoneIdx += 1
            End While
        End If
        Dim currInd As Integer = 0
        ' step 3-create an ZoneIC object for each zone or condition.
        If MZIC = False Then
            For Each myZone As TBD.zone In Me.ZonesToUse
                ' Report Progress
                Me.progBar.Value = (currInd / totICs) * 10
                Me.lblProg.Text = FmtStr("FMT_ImportingZoneNoOfCount", currInd.ToString, totICs.ToString)
                Me.lblProg.Refresh()
                ' Skipped zones still advance currInd, so progress counts them, but they get no
                ' row.
                If myZone.fixedConvectionCoefficient = -1 Then 'skip this zone. No thermal set points.
                    currInd += 1
                Else
                    Dim newZoneIC As ZoneIC = New ZoneIC(myZone.name, myZone.GUID, myZone.floorArea, myZone.volume)
                    ' Only the first internal condition of the zone that lists myDayType, compared
                    ' by reference, is copied. Both loops end as soon as bFound is set. With no
                    ' day type chosen, the row keeps the values the ZoneIC constructor gave it.
                    If Me.ImportDayIndex <> -1 Then
                        Dim i As Integer = 0
                        Dim j As Integer
                        Dim bFound As Boolean = False
                        While myZone.GetIC(i) IsNot Nothing AndAlso Not bFound
                            j = 0
                            While myZone.GetIC(i).GetDayType(j) IsNot Nothing AndAlso Not bFound
                                If myZone.GetIC(i).GetDayType(j) Is Me.myDayType Then
                                    CopyFromExistingIC(newZoneIC, myZone.GetIC(i), myZone)
                                    bFound = True '  We don't want to edit this after the first match
                                End If
                                j += 1
                            End While
                            i += 1
                        End While
                    End If

                    newZoneIC.PollutantByVolume = PollutantByVolume
                    zoneDataList.Add(newZoneIC)
                    currInd += 1
                End If
            Next
        Else
            ' In MZIC mode, each building condition applied on myDayType becomes one row, named
            ' through FMT_AdjustedICName and copied with no zone. currInd walks all conditions,
            ' while i counts only the matched ones for progress. With no day type, a single new
            ' condition row is created instead.
            If Me.ImportDayIndex <> -1 Then
                Dim i As Integer = 0
                While tbdActiveDoc.Building.GetIC(currInd) IsNot Nothing

                    If ICAppliedOnDayType(tbdActiveDoc.Building.GetIC(currInd), Me.myDayType) Then
                        Me.progBar.Value = (i / totICs) * 10
                        Me.lblProg.Text = FmtStr("FMT_ImportingICNoOfCount", i, totICs)
                        Me.lblProg.Refresh()
                        Dim curIC As TBD.InternalCondition = tbdActiveDoc.Building.GetIC(currInd)
                        Dim newZoneIC As ZoneIC = New ZoneIC(FmtStr("FMT_AdjustedICName", curIC.name), "", 0, 0)
                        newZoneIC.isMZIC = True ' Set the flag to true
                        CopyFromExistingIC(newZoneIC, curIC, Nothing)
                        newZoneIC.PollutantByVolume = PollutantByVolume
                        zoneDataList.Add(newZoneIC)
                        i += 1
                    End If
                    currInd += 1
                End While
            Else
                Dim newZoneIC As ZoneIC = New ZoneIC(FmtStr("LBL_NewCondition"), "", 0, 0)
                newZoneIC.PollutantByVolume = PollutantByVolume
                zoneDataList.Add(newZoneIC)
            End If
        End If
        'Sort the zoneDataList by the condition name - newzonedata list
        Dim sortList As Collection = New Collection
        ' zoneDataList is sorted by ZoneName with a selection sort into a new Collection. Each
        ' pass finds the smallest name by String.Compare, removes it by its 1-based position j and
        ' appends it. The strict < keeps the earliest of equal names, so duplicates stay in import
        ' order. Example: C, A, B gives A (j = 2), then B (j = 2 in C, B), then C.
        While zoneDataList.Count > 0
            Dim i As Integer = 1
            Dim j As Integer = 1
            ' lowest starts as item 1 and i as 1, so j stays 1 if no later name is smaller.
            Dim lowest As ZoneIC = zoneDataList(i)
            For Each thisNewCond As ZoneIC In zoneDataList
                If String.Compare(thisNewCond.ZoneName, lowest.ZoneName) < 0 Then
                    j = i
                    lowest = thisNewCond
                End If
                i += 1
            Next
            zoneDataList.Remove(j)
            sortList.Add(lowest)
        End While
        zoneDataList = sortList
        'Build the daytype list
        dayList = New List(Of DayType)
        ' dayList is rebuilt from the calendar day types, starting at index 1. btnGen_Click passes
        ' it to frmDayTypes.
        currInd = 1
        While tbdActiveDoc.Building.GetCalendar.dayTypes(currInd) IsNot Nothing
            Dim bDayType As TBD.dayType = tbdActiveDoc.Building.GetCalendar.dayTypes(currInd)
            dayList.Add(New DayType(bDayType.name, ""))
            currInd += 1
        End While
        Me.progBar.Value = 10
        Me.lblProg.Text = FmtStr("LBL_Complete")
        theMainForm.isPasting = False
        ' The combo columns are refilled before the grid is bound, so the profile names in the
        ' rows are among the column items when the grid first draws them.
        UpdateAllProfCombos()
        dgvZones.DataSource = zoneDataList
        Me.Enabled = True
        ' A non-empty strProfilesPath reloads profiles from that path after binding.
        If strProfilesPath <> "" Then
            theMainForm.LoadAllProfiles(strProfilesPath)
        End If
        ' GetCellCount with DataGridViewElementStates.None counts every cell, so this runs only
        ' when the grid has at least one row and one column. Rows.Item(0) below relies on that.
        If bPasteFlag AndAlso dgvZones.GetCellCount(Windows.Forms.DataGridViewElementStates.None) <> 0 Then
            ' check all parameters in the UI
            '***** this part is very important Do all the checking when in special workflow
            ' This special work flow presumes everything will be checked and replace existing
            ' If nothing is selected then users will not handle properly.
            theMainForm.checkReplaceExisting.Checked = True
            theMainForm.checkSolarMRT.Checked = True
            theMainForm.checkRadPropEmit.Checked = True
            ' clear the selection so that there is no copy paste operation
            dgvZones.ClearSelection()
            ' PasteClipboard takes its start from dgvZones.SelectedCells, so the selection state
            ' set here decides where the clipboard text lands.
            dgvZones.CurrentCell = Me.dgvZones.Rows.Item(0).Cells(3)
            PasteClipboard()
        End If
    End Sub

    ''' <summary>
    ''' Refills the profile choices of the grid's combo columns. Columns 8, 11, 14, 19, 22 and 26
    ''' list gain profiles, 29 and 32 list thermostat profiles, and 33 and 34 list humidity
    ''' profiles. Each list is cleared first, so repeated calls don't duplicate names. The column
    ''' numbers must match the grid's layout, and each of those columns has to be a
    ''' DataGridViewComboBoxColumn for the assignment to succeed.
    ''' </summary>
    Public Sub UpdateAllProfCombos()

        Dim list As DataGridViewComboBoxColumn
        list = dgvZones.Columns(8)
        list.Items.Clear()
        For Each prof As clsHourlyProfile In myGainProfForm.profileList
            list.Items.Add(prof.Name)
        Next
        list = dgvZones.Columns(11)
        list.Items.Clear()
        For Each prof As clsHourlyProfile In myGainProfForm.profileList
            list.Items.Add(prof.Name)
        Next
        list = dgvZones.Columns(14)
        list.Items.Clear()
        For Each prof As clsHourlyProfile In myGainProfForm.profileList
            list.Items.Add(prof.Name)
        Next
        list = dgvZones.Columns(19)
        list.Items.Clear()
        For Each prof As clsHourlyProfile In myGainProfForm.profileList
            list.Items.Add(prof.Name)
        Next
        list = dgvZones.Columns(22)
        list.Items.Clear()
        For Each prof As clsHourlyProfile In myGainProfForm.profileList
            list.Items.Add(prof.Name)
        Next
        list = dgvZones.Columns(26)
        list.Items.Clear()
        For Each prof As clsHourlyProfile In myGainProfForm.profileList
            list.Items.Add(prof.Name)
        Next
        list = dgvZones.Columns(29)
        list.Items.Clear()
        For Each prof As clsHourlyProfile In myThermoProfForm.profileList
            list.Items.Add(prof.Name)
        Next
        list = dgvZones.Columns(32)
        list.Items.Clear()
        For Each prof As clsHourlyProfile In myThermoProfForm.profileList
            list.Items.Add(prof.Name)
        Next
        list = dgvZones.Columns(33)
        list.Items.Clear()
        For Each prof As clsHourlyProfile In myHumidProfForm.profileList
            list.Items.Add(prof.Name)
        Next
        list = dgvZones.Columns(34)
        list.Items.Clear()
        For Each prof As clsHourlyProfile In myHumidProfForm.profileList
            list.Items.Add(prof.Name)
        Next
    End Sub

    ''' <summary>
    ''' Maps each row's profile names to GUIDs through the form that owns that kind of profile: six
    ''' gain profiles, two thermostat limits, and humidification and dehumidification.
    ''' UpdateProfileNames does the reverse mapping.
    ''' </summary>
    Public Sub UpdateProfileGUIDs()
        For Each zn As ZoneIC In zoneDataList
            zn.OccGUID = myGainProfForm.GUIDFromName(zn.OccProfile)
            zn.EqSensGUID = myGainProfForm.GUIDFromName(zn.EqSensProfile)
            zn.EqLatGUID = myGainProfForm.GUIDFromName(zn.EqLatProfile)
            zn.LightsGUID = myGainProfForm.GUIDFromName(zn.LightsProfile)
            zn.VentGUID = myGainProfForm.GUIDFromName(zn.VentProfile)
            zn.PollGUID = myGainProfForm.GUIDFromName(zn.PollProfile)
            zn.ThermLLGUID = myThermoProfForm.GUIDFromName(zn.ThermLLProfile)
            zn.ThermULGUID = myThermoProfForm.GUIDFromName(zn.ThermULProfile)
            zn.HumGUID = myHumidProfForm.GUIDFromName(zn.HumProfile)
            zn.DehumGUID = myHumidProfForm.GUIDFromName(zn.DehumProfile)
        Next
    End Sub

    ''' <summary>
    ''' Reverse of UpdateProfileGUIDs: names are looked up from the stored GUIDs, using the same
    ''' form for each kind of profile.
    ''' </summary>
    Public Sub UpdateProfileNames()
        For Each zn As ZoneIC In zoneDataList
            zn.OccProfile = myGainProfForm.NameFromGUID(zn.OccGUID)
            zn.EqSensProfile = myGainProfForm.NameFromGUID(zn.EqSensGUID)
            zn.EqLatProfile = myGainProfForm.NameFromGUID(zn.EqLatGUID)
            zn.LightsProfile = myGainProfForm.NameFromGUID(zn.LightsGUID)
            zn.VentProfile = myGainProfForm.NameFromGUID(zn.VentGUID)
            zn.PollProfile = myGainProfForm.NameFromGUID(zn.PollGUID)
            zn.ThermLLProfile = myThermoProfForm.NameFromGUID(zn.ThermLLGUID)
            zn.ThermULProfile = myThermoProfForm.NameFromGUID(zn.ThermULGUID)
            zn.HumProfile = myHumidProfForm.NameFromGUID(zn.HumGUID)
            zn.DehumProfile = myHumidProfForm.NameFromGUID(zn.DehumGUID)
        Next
    End Sub

    ''' <summary>
    ''' Resets all ten profile names on every row to the constant label, or to the no-heating,
    ''' no-cooling, no-humidification and no-dehumidification labels. GUID fields are left unchanged
    ''' until UpdateProfileGUIDs maps the new names.
    ''' </summary>
    Public Sub SetAllProfileNamesToNone()
        For Each zn As ZoneIC In zoneDataList
            zn.OccProfile = FmtStr("LBL_Constant")

            zn.EqSensProfile = FmtStr("LBL_Constant")
            zn.EqLatProfile = FmtStr("LBL_Constant")
            zn.LightsProfile = FmtStr("LBL_Constant")
            zn.VentProfile = FmtStr("LBL_Constant")
            zn.PollProfile = FmtStr("LBL_Constant")
            zn.ThermLLProfile = FmtStr("LBL_NoHeating")
            zn.ThermULProfile = FmtStr("LBL_NoCooling")
            zn.HumProfile = FmtStr("LBL_NoHumidification")
            zn.DehumProfile = FmtStr("LBL_NoDehumidification")
        Next
    End Sub
#End Region

End Class
