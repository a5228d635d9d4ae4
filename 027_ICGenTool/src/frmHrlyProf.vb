''' <summary>
''' Holds and edits one kind of hourly profile (gain, thermostat or humidistat, chosen by the
''' constructor's type) as a Collection keyed by GUID and bound to DataGridView1. Adding, importing
''' and purging each rebind the grid and then call HideNone, because rebinding brings the leading
''' built-in rows back into view. Other code resolves profiles through the GUID and name lookups,
''' and the purge checks each profile against the type-matching GUID fields of the main form's zone
''' list. Closing only hides the form and has the main form refresh its names, combos and GUIDs, so
''' the list stays in place for the next showing.
''' </summary>
Public Class frmHrlyProf

    ''' <summary>
    ''' Keyed by each profile's GUID and bound to the grid, so list order is row order and the
    ''' built-ins added in New are always the first rows.
    ''' </summary>
    Public profileList As Collection
    ''' <summary>
    ''' Holds an HrlyProfType value; it picks the built-ins, the rows HideNone hides, the zone
    ''' fields checked by the purge and the minimum count the purge keeps.
    ''' </summary>
    Public formType As Short
    Private theMainForm As frmMain

    ''' <summary>
    ''' Starts the list with the built-in profiles of this kind (the rows HideNone hides first), then
    ''' the ones the new zone rows name by default.
    ''' </summary>
    Public Sub New(ByVal profType As HrlyProfType, ByVal mainForm As frmMain)
        InitializeComponent()
        ' Set before any AddProfile call, because AddProfile stamps formType onto every profile it
        ' creates.
        formType = profType
        theMainForm = mainForm
        profileList = New Collection
        ' The global noConvert is forced True only while the built-ins are added, and its earlier
        ' value is restored afterwards.
        Dim keepConvert As Boolean = noConvert
        noConvert = True
        Select Case profType
            Case HrlyProfType.GainProf
                AddProfile(FmtStr("LBL_Constant"), 1, 0, 24)
                AddProfile(FmtStr("LBL_9to5"), 0, 1, 9, 17)
                AddProfile(FmtStr("LBL_8to6"), 0, 1, 8, 18)
            Case HrlyProfType.ThermoPrf
                AddProfile(FmtStr("LBL_NoCooling"), 150, 0, 24)
                AddProfile(FmtStr("LBL_NoHeating"), -50, 0, 24)
                ' The number shown in the label is 75 when myUnitsSystem is 1 and 24 otherwise,
                ' while the stored hourly value is 24 in both cases.
                AddProfile(FmtStr("FMT_ExampleCooling", If(myUnitsSystem = 1, 75, 24)), 24, 0, 24)
                AddProfile(FmtStr("FMT_ExampleHeating", If(myUnitsSystem = 1, 68, 20)), 20, 0, 24)
            Case HrlyProfType.HumidPrf
                AddProfile(FmtStr("LBL_NoDehumidification"), 100, 0, 24)
                AddProfile(FmtStr("LBL_NoHumidification"), 0, 0, 24)
                AddProfile(FmtStr("FMT_ExampleHumidity", 50), 50, 0, 24)
        End Select
        noConvert = keepConvert
        DataGridView1.DataSource = profileList
    End Sub

    ''' <summary>
    ''' Adds a profile holding offValue, and onValue from hour fromHr up to (not including) toHr.
    ''' </summary>
    Private Function AddProfile(ByVal profName As String, ByVal offValue As Single, ByVal onValue As Single, ByVal fromHr As Integer, Optional ByVal toHr As Integer = 24) As clsHourlyProfile
        Dim prof As New clsHourlyProfile
        prof.HPType = formType
        prof.Name = profName
        ' A fresh GUID per profile gives a unique Collection key, which lets the purge remove
        ' profiles by GUID with profileList.Remove.
        prof.GUID = System.Guid.NewGuid().ToString()
        For i As Short = 0 To 23
            ' For example, fromHr 9 and toHr 17 give onValue to hours 9 through 16 (eight hours)
            ' and offValue to the rest, while fromHr 24 matches no hour and leaves a flat offValue
            ' profile.
            prof.Value(i) = If(i >= fromHr AndAlso i < toHr, onValue, offValue)
        Next
        profileList.Add(prof, prof.GUID)
        Return prof
    End Function

    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click
        Dim i As Integer = 1
        ' Tries 1, 2, 3 and so on until the formatted name is free; if names for 1 and 2 already
        ' exist, the new profile gets the one for 3.
        While IsUsedName(FmtStr("FMT_NewProfileNum", CStr(i)))
            i += 1
        End While
        AddProfile(FmtStr("FMT_NewProfileNum", CStr(i)), 0, 0, 24)
        ' A Collection raises no change notifications, so the grid only shows the new row after it
        ' is unbound and bound again.
        DataGridView1.DataSource = Nothing
        DataGridView1.DataSource = profileList
        ' Rebinding recreates the rows as visible, so the built-in rows have to be hidden again.
        HideNone()
        DataGridView1.Refresh()
    End Sub

    ''' <summary>
    ''' Adds this kind's Section J profiles from the profile database shipped beside the assembly.
    ''' </summary>
    Public Sub AddSectionJProfiles()
        ' Looks for the file in the folder holding this assembly, taken from its CodeBase URI
        ' converted to a local path.
        ImportFromDB(IO.Path.Combine(IO.Path.GetDirectoryName(New Uri(GetType(frmHrlyProf).Assembly.CodeBase).LocalPath), "SectionJProfiles.txt"), Me)
        DataGridView1.DataSource = Nothing
        DataGridView1.DataSource = profileList
    End Sub

    Public Sub HideNone()
        If formType = HrlyProfType.GainProf Then
            ' The grid cannot hide the row that holds the current cell, so the current cell is
            ' first moved to the first row that stays visible. This needs at least two rows for
            ' gain and three for the other types, which the purge's count guard preserves.
            DataGridView1.CurrentCell = DataGridView1.Rows(1).Cells(1)
            DataGridView1.Rows.Item(0).Visible = False
        ElseIf formType = HrlyProfType.ThermoPrf Then
            DataGridView1.CurrentCell = DataGridView1.Rows(2).Cells(1)
            DataGridView1.Rows.Item(0).Visible = False
            DataGridView1.Rows.Item(1).Visible = False
        ElseIf formType = HrlyProfType.HumidPrf Then
            DataGridView1.CurrentCell = DataGridView1.Rows(2).Cells(1)
            DataGridView1.Rows.Item(0).Visible = False
            DataGridView1.Rows.Item(1).Visible = False
        End If
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Hiding rather than closing keeps this instance and its profileList alive for later use
        ' by the main form.
        Me.Hide()
        theMainForm.UpdateProfileNames()
        Call theMainForm.UpdateAllProfCombos()
        Call theMainForm.UpdateProfileGUIDs()
        theMainForm.Enabled = True
        theMainForm.BringToFront()
    End Sub

    Private Sub btnClose_Click_1(sender As Object, e As EventArgs) Handles btnClose.Click
        ' Only this handler is wired to the button; it forwards to btnClose_Click.
        Call btnClose_Click(sender, e)
    End Sub

    Public Function NameFromGUID(testGUID As String) As String
        ' Linear scan that returns the first match, or an empty string when no profile has that
        ' GUID.
        For Each testProf As clsHourlyProfile In profileList
            If testProf.GUID = testGUID Then
                Return testProf.Name
            End If
        Next
        Return ""
    End Function

    Public Function GUIDFromName(testName As String) As String
        ' If two profiles share a name, the one earlier in the list wins.
        For Each testProf As clsHourlyProfile In profileList
            If testProf.Name = testName Then
                Return testProf.GUID
            End If
        Next
        Return ""
    End Function

    Public Function ProfFromGUID(testGUID As String) As clsHourlyProfile
        For Each testProf As clsHourlyProfile In profileList
            If testProf.GUID = testGUID Then
                Return testProf
            End If
        Next
        Return Nothing
    End Function

    Public Function IsUsedName(testName As String) As Boolean
        ' btnAdd_Click relies on this to pick an unused default name.
        For Each testProf As clsHourlyProfile In profileList
            If testProf.Name = testName Then
                Return True
            End If
        Next
        Return False
    End Function

    '   Paste data from clipboard into the grid
    ' Code derived from demo protects from some cases of poor syntax and limitations from the MS code.
    Private Sub PasteClipboard()
        Dim s As String
        Dim r As Integer    '   Current row
        Dim c As Integer    '   Current column
        Dim j As Integer    '   Counter for columns
        Try
            'Get the text from clipboard
            s = System.Windows.Forms.Clipboard.GetText()
            ' Trim drops the trailing line break of copied text, so it does not count as an extra
            ' row; it also strips leading and trailing tabs from the whole text.
            s = s.Trim()
            ' An empty clipboard pastes nothing.
            If s = "" Then Exit Sub

            'Split it into lines
            Dim lines = s.Split(Chr(13))
            RemoveBlankEntriesFromArray(lines)
            '  Now lines(0) is the first line etc

            Dim iNumRows As Integer   '   Number of rows being pasted
            Dim iNumCols As Integer   '   Number of columns in top row of pasted data
            iNumRows = UBound(lines) + 1
            ' The column count comes from the first line only and is used just to pick the paste
            ' mode.
            iNumCols = UBound(lines(0).Split(vbTab)) + 1

            ' Several lines paste as a block from the current cell; one line with tabs repeats
            ' across every selected row; a single value fills the whole selection. For example,
            ' "1<tab>2" then "3<tab>4" pasted at row 2, column 5 puts 1 and 2 in columns 5 and 6
            ' of row 2, and 3 and 4 in row 3.
            If iNumRows > 1 Then
                '   COPY VERTICAL

                '   Proceed regardless of white space currently selected
                Dim line As String
                Dim items As String()
                Dim item As String
                Dim rr As Integer     '   Current row for pasting, this will increment by 1 for each lll
                Dim cc As Integer     '   Current column for pasting, this is held each lll constant, except when jumping known hidden cells
                Dim iSkipHiddenVertCount As Integer      '   Increment read column by this amount to account for known hidden rows

                '   Start cell that is selected may not be the first cell in selectedCells,
                '   which will now likely not be contaguous and not have a defined order, based on row/column index
                rr = Me.DataGridView1.CurrentCell.RowIndex
                cc = Me.DataGridView1.CurrentCell.ColumnIndex

                For j = 0 To lines.Length - 1
                    line = lines(j)
                    iSkipHiddenVertCount = 0
                    ' Pasting stops at the last grid row or at the first empty line; rows already
                    ' written keep their new values.
                    If rr < Me.DataGridView1.RowCount AndAlso line.Length > 0 Then
                        '   If the row in which to paste - do these things for each row
                        items = line.Split(vbTab)
                        For k = 0 To items.GetLength(0) - 1
                            '   For each column to which a value is to be pasted, do these things for each row and each column
                            item = items(k).Trim()

                            '   Check that next cell is not beyond last column
                            If (cc + k + iSkipHiddenVertCount) >= Me.DataGridView1.ColumnCount Then
                                Exit For
                            End If

                            ' Hidden columns are stepped over and the skip count keeps growing
                            ' along the line, so later items land after the skipped columns too.
                            ' It resets for each new line.
                            Do Until Me.DataGridView1.Columns.Item(cc + k + iSkipHiddenVertCount).Visible = True
                                iSkipHiddenVertCount += 1
                            Loop

                            Dim dgvC As DataGridViewCell
                            dgvC = Me.DataGridView1.Item(cc + k + iSkipHiddenVertCount, rr)

                            ' A read-only cell stops the whole paste with a message; cells written
                            ' before it keep their pasted values.
                            If dgvC.ReadOnly Then
                                MsgBox(FmtStr("STR_DataCannotBePastedHere"), , FmtStr("LBL_InternalConditionGenerationTool"))
                                Return
                            Else
                                ' The text is converted to the cell's ValueType; text that cannot
                                ' be converted raises a FormatException, which the Catch at the
                                ' end reports.
                                If dgvC.Value.ToString <> item Then
                                    dgvC.Value = Convert.ChangeType(item, dgvC.ValueType)
                                End If
                            End If
                        Next k
                        '   Add 1 to destination row for next read
                        rr = rr + 1
                    Else
                        Exit For
                    End If
                Next j
            ElseIf iNumCols > 1 Then
                '   COPY HORIZONTAL

                '   Proceed regardless of white space currently selected
                Dim item As String
                Dim rr As Integer     '   Current row for pasting, this will increment by 1 for each lll
                Dim cc As Integer     '   Current column for pasting, this is held each lll constant, except when jumping known hidden cells
                Dim iSkipHiddenHorizCount As Integer     '   Increment read column by this amount to account for known hidden columns

                '   Start cell that is selected may not be the first cell in selectedCells,
                '   which will now likely not be contaguous and not have a defined order, based on row/column index
                cc = 9999
                Dim cr As Integer = 9999
                Dim iEndCR As Integer = -9999
                For Each cellZ As DataGridViewCell In Me.DataGridView1.SelectedCells
                    If cellZ.RowIndex > iEndCR Then iEndCR = cellZ.RowIndex
                    If cellZ.RowIndex < cr Then cr = cellZ.RowIndex
                    If cellZ.ColumnIndex < cc Then cc = cellZ.ColumnIndex
                Next cellZ

                ' In this mode the single line is split on tabs and the same values go into every
                ' row.
                lines = s.Split(vbTab)
                ' Every row from the topmost to the bottommost selected row is filled, including
                ' unselected rows between them, always starting at the leftmost selected column.
                ' For example, "0<tab>0<tab>1" with rows 3 to 5 selected from column 2 writes 0,
                ' 0, 1 into columns 2 to 4 of each of those rows.
                For rr = cr To iEndCR
                    iSkipHiddenHorizCount = 0                                                '   New row
                    For k = 0 To lines.GetLength(0) - 1
                        '   For each column to which a value is to be pasted, do these things for each row and each column
                        item = lines(k).Trim()

                        '   Check that next cell is not beyond last column
                        If (cc + k + iSkipHiddenHorizCount) >= Me.DataGridView1.ColumnCount Then
                            Exit For
                        End If

                        Do Until Me.DataGridView1.Columns.Item(cc + k + iSkipHiddenHorizCount).Visible = True
                            iSkipHiddenHorizCount += 1
                        Loop
                        Dim dgvC As DataGridViewCell
                        dgvC = Me.DataGridView1.Item(cc + k + iSkipHiddenHorizCount, rr)

                        If dgvC.ReadOnly Then
                            MsgBox(FmtStr("STR_DataCannotBePastedHere"), , FmtStr("LBL_InternalConditionGenerationTool"))
                            Return
                        Else
                            If dgvC.Value.ToString <> item Then
                                dgvC.Value = Convert.ChangeType(item, dgvC.ValueType)
                            End If
                        End If
                    Next k
                Next rr
            Else
                '   COPY RECTANGLE OR A SINGLE VALUE
                '   Proceed regardless of white space currently selected

                '   Similar to code above, except this code is doing the switching/swapping
                Dim lr As Integer = -9999       '   Last row
                Dim fr As Integer = 9999        '   First row
                Dim lc As Integer = -9999       '   Last column
                Dim fc As Integer = 9999        '   First column
                For Each cellZ As DataGridViewCell In Me.DataGridView1.SelectedCells
                    If cellZ.RowIndex > lr Then lr = cellZ.RowIndex
                    If cellZ.RowIndex < fr Then fr = cellZ.RowIndex
                    If cellZ.ColumnIndex > lc Then lc = cellZ.ColumnIndex
                    If cellZ.ColumnIndex < fc Then fc = cellZ.ColumnIndex
                Next cellZ

                For r = fr To lr
                    For c = fc To lc
                        ' Hidden columns are skipped here, but hidden rows inside the rectangle
                        ' are not.
                        If Me.DataGridView1.Columns.Item(c).Visible = True Then
                            Dim dgvC As DataGridViewCell
                            dgvC = Me.DataGridView1.Item(c, r)

                            If dgvC.ReadOnly Then
                                MsgBox(FmtStr("STR_DataCannotBePastedHere"), , FmtStr("LBL_InternalConditionGenerationTool"))
                                Return
                            Else
                                ' The whole trimmed clipboard text is written as one value into
                                ' each cell.
                                If dgvC.Value.ToString <> s Then
                                    dgvC.Value = Convert.ChangeType(s, dgvC.ValueType)
                                End If
                            End If
                        End If
                    Next c
                Next r
            End If
        Catch ex As FormatException
            ' Only conversion failures are caught here; values pasted before the failure remain.
            MessageBox.Show(FmtStr("STR_PastedDataWrongFormat"), FmtStr("LBL_InternalConditionGenerationTool"))
        End Try


    End Sub    '   PasteClipboard

    Private Sub CopyItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyItem.Click
        Try
            ' GetClipboardContent builds data from the selected cells; any failure, such as having
            ' no content to copy, is ignored.
            System.Windows.Forms.Clipboard.SetDataObject(Me.DataGridView1.GetClipboardContent())
        Catch ex As System.Exception
            ' do nothing
        End Try
    End Sub

    Private Sub PasteItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PasteItem.Click
        PasteClipboard()
    End Sub

    Private Sub frmHrlyProf_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' All captions come from FmtStr; column 0 of the grid is the name column.
        btnAdd.Text = FmtStr("LBL_Add")
        btnClose.Text = FmtStr("LBL_Close")
        CopyItem.Text = FmtStr("LBL_Copy")
        PasteItem.Text = FmtStr("LBL_Paste")
        DataGridView1.Columns(0).HeaderText = FmtStr("LBL_Name")
        btnImport.Text = FmtStr("LBL_Import")
        btnSave.Text = FmtStr("LBL_Save")
        btnPurge.Text = FmtStr("LBL_DeleteUnused")
    End Sub

    Private Sub btnImport_Click(sender As Object, e As EventArgs) Handles btnImport.Click
        Dim strDBFN As String

        dlgOpen.Filter = FmtStr("FMT_TextFiles", "(*.txt)|*.txt")
        ' Clearing FileName first makes a cancelled dialog show up as an empty name.
        dlgOpen.FileName = ""
        dlgOpen.InitialDirectory = CurDir()
        dlgOpen.ShowDialog()
        If dlgOpen.FileName = "" Then Return
        strDBFN = dlgOpen.FileName
        ' Only a True result from ImportFromDB leads to rebinding the grid and hiding the built-in
        ' rows again.
        If ImportFromDB(strDBFN, Me) Then
            DataGridView1.DataSource = Nothing
            DataGridView1.DataSource = profileList
            HideNone()
            DataGridView1.Refresh()
            ' When bSpecialWorkflow is set, the success message is not shown.
            If Not bSpecialWorkflow Then MsgBox(FmtStr("STR_DBImportSuccess"), , FmtStr("LBL_InternalConditionGenerationTool"))
        Else
            ' A failed import gets a message specific to this form's profile type.
            Select Case formType
                Case HrlyProfType.GainProf
                    MsgBox(FmtStr("STR_DBImportFailGain"), , FmtStr("LBL_InternalConditionGenerationTool"))
                Case HrlyProfType.ThermoPrf
                    MsgBox(FmtStr("STR_DBImportFailThermostat"), , FmtStr("LBL_InternalConditionGenerationTool"))
                Case HrlyProfType.HumidPrf
                    MsgBox(FmtStr("STR_DBImportFailHumidistat"), , FmtStr("LBL_InternalConditionGenerationTool"))
            End Select

        End If
    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Dim strDBFN As String

        dlgSave.Filter = "Text Files (*.txt)|*.txt"
        dlgSave.FileName = ""
        dlgSave.InitialDirectory = CurDir()
        dlgSave.ShowDialog()
        If dlgSave.FileName = "" Then Return
        strDBFN = dlgSave.FileName
        ' The success message follows whenever SaveToDB returns without throwing.
        Call SaveToDB(strDBFN, Me)
        MsgBox(FmtStr("STR_DBSaveSuccess"), , FmtStr("LBL_InternalConditionGenerationTool"))

    End Sub

    Private Sub btnPurge_Click(sender As Object, e As EventArgs) Handles btnPurge.Click
        Dim bFoundSome As Boolean = False
        Dim bFlag As Boolean = False
        ' Profiles to delete are gathered by GUID first and removed in a separate pass after this
        ' scan.
        Dim purgeCol As Collection = New Microsoft.VisualBasic.Collection
        For Each ICP As clsHourlyProfile In profileList
            ' Profiles with these built-in names are never candidates for deletion.
            If ICP.Name <> FmtStr("LBL_Constant") AndAlso _
                ICP.Name <> FmtStr("LBL_NoCooling") AndAlso _
                ICP.Name <> FmtStr("LBL_NoHeating") AndAlso _
                ICP.Name <> FmtStr("LBL_NoDehumidification") AndAlso _
                ICP.Name <> FmtStr("LBL_NoHumidification") Then
                bFlag = False
                ' A profile counts as used if any zone refers to it; Exit For leaves only this
                ' zone loop.
                For Each testZoneIC As ZoneIC In theMainForm.zoneDataList
                    ' Only the GUID fields belonging to this form's type are compared: six for
                    ' gain, the two thermostat limits, or humidify and dehumidify.
                    Select Case formType
                        Case HrlyProfType.GainProf
                            If testZoneIC.OccGUID = ICP.GUID Then
                                bFlag = True
                                Exit For
                            End If
                            If testZoneIC.EqSensGUID = ICP.GUID Then
                                bFlag = True
                                Exit For
                            End If
                            If testZoneIC.EqLatGUID = ICP.GUID Then
                                bFlag = True
                                Exit For
                            End If
                            If testZoneIC.LightsGUID = ICP.GUID Then
                                bFlag = True
                                Exit For
                            End If
                            If testZoneIC.VentGUID = ICP.GUID Then
                                bFlag = True
                                Exit For
                            End If
                            If testZoneIC.PollGUID = ICP.GUID Then
                                bFlag = True
                                Exit For
                            End If
                        Case HrlyProfType.ThermoPrf
                            If testZoneIC.ThermLLGUID = ICP.GUID Then
                                bFlag = True
                                Exit For
                            End If
                            If testZoneIC.ThermULGUID = ICP.GUID Then
                                bFlag = True
                                Exit For
                            End If
                        Case HrlyProfType.HumidPrf
                            If testZoneIC.HumGUID = ICP.GUID Then
                                bFlag = True
                                Exit For
                            End If
                            If testZoneIC.DehumGUID = ICP.GUID Then
                                bFlag = True
                                Exit For
                            End If
                    End Select
                Next testZoneIC
                ' No zone refers to this profile, so it is queued for deletion.
                If Not bFlag Then   '   Did not find the profile in the existing IC
                    bFoundSome = True
                    purgeCol.Add(ICP.GUID)
                End If
            End If
        Next ICP

        If bFoundSome Then
            If CStr(MsgBox(FmtStr("STR_ConfirmToDeleteUnusedProfiles"), vbYesNo, FmtStr("LBL_InternalConditionGenerationTool"))) = vbYes Then
                For Each testGUID As String In purgeCol
                    '   We want to check that not deleting last profile from gain
                    Select Case formType
                        Case HrlyProfType.GainProf
                            If profileList.Count = 2 Then
                                MsgBox(FmtStr("STR_CannotDeleteLastProfile"), , FmtStr("LBL_InternalConditionGenerationTool"))
                                Exit For
                            End If
                        Case HrlyProfType.ThermoPrf, HrlyProfType.HumidPrf
                            If profileList.Count = 3 Then
                                MsgBox(FmtStr("STR_CannotDeleteLastProfile"), , FmtStr("LBL_InternalConditionGenerationTool"))
                                Exit For
                            End If
                    End Select
                    ' Removal uses the GUID key given to the Collection in AddProfile.
                    Call profileList.Remove(testGUID)
                Next testGUID
            End If
            '   Remove deleted profiles from datagrid
            DataGridView1.DataSource = Nothing
            DataGridView1.DataSource = profileList
            HideNone()
            DataGridView1.Refresh()
            ' Every remaining profile, built-ins included, is passed to the main form's name check
            ' for this type; a False result reports error 0002.
            For Each ICP As clsHourlyProfile In profileList
                Select Case formType
                    Case HrlyProfType.GainProf
                        If theMainForm.UsedGainProfileName(ICP.Name) Then
                        Else
                            UnexpectedError("0002", FmtStr("FMT_InvalidProfileNameDetected", ICP.Name))
                        End If
                    Case HrlyProfType.ThermoPrf
                        If theMainForm.UsedThermostatProfileName(ICP.Name) Then
                        Else
                            UnexpectedError("0002", FmtStr("FMT_InvalidProfileNameDetected", ICP.Name))
                        End If
                    Case HrlyProfType.HumidPrf
                        If theMainForm.UsedHumidistatProfileName(ICP.Name) Then
                        Else
                            UnexpectedError("0002", FmtStr("FMT_InvalidProfileNameDetected", ICP.Name))
                        End If
                End Select
            Next ICP
        Else
            ' In this branch the built-in names are excluded from the check, and a failed check
            ' reports error 0003.
            MsgBox(FmtStr("STR_DidNotFindAnyUnusedProfiles"), , FmtStr("LBL_InternalConditionGenerationTool"))
            For Each ICP As clsHourlyProfile In profileList
                If ICP.Name <> FmtStr("LBL_Constant") AndAlso _
                   ICP.Name <> FmtStr("LBL_NoCooling") AndAlso _
                   ICP.Name <> FmtStr("LBL_NoHeating") AndAlso _
                   ICP.Name <> FmtStr("LBL_NoDehumidification") AndAlso _
                   ICP.Name <> FmtStr("LBL_NoHumidification") Then
                    Select Case formType
                        Case HrlyProfType.GainProf
                            If theMainForm.UsedGainProfileName(ICP.Name) Then
                            Else
                                UnexpectedError("0003", FmtStr("FMT_InvalidProfileNameDetected", ICP.Name))
                            End If
                        Case HrlyProfType.ThermoPrf
                            If theMainForm.UsedThermostatProfileName(ICP.Name) Then
                            Else
                                UnexpectedError("0003", FmtStr("FMT_InvalidProfileNameDetected", ICP.Name))
                            End If
                        Case HrlyProfType.HumidPrf
                            If theMainForm.UsedHumidistatProfileName(ICP.Name) Then
                            Else
                                UnexpectedError("0003", FmtStr("FMT_InvalidProfileNameDetected", ICP.Name))
                            End If
                    End Select
                End If
            Next
        End If

    End Sub

    Public Function AProfileLikeThisExists(testProf As clsHourlyProfile) As clsHourlyProfile
        ' Returns the first profile whose IsTheSameAs returns True for testProf, or Nothing if
        ' none does.
        For Each checkProf As clsHourlyProfile In profileList
            If checkProf.IsTheSameAs(testProf) Then
                Return checkProf
            End If
        Next
        Return Nothing
    End Function
End Class
