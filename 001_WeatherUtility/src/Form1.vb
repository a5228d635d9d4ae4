' Holds one year of hourly weather, 8760 rows of 365 days by 24 hours, in a string-typed DataTable
' shown in an editable grid, with location metadata in text boxes beside it. Import methods fill
' the table and boxes from an EPW file or from a weather year in a TBD document, and the GALDAVIA
' import hands the chosen path to frmSelectWY together with this form. Write methods copy the same
' boxes and seven data columns into a GALDAVIA or TBD document, and OutputToExcel builds a
' workbook from them. Every reader and writer maps day d and hour h to table row (d - 1) * 24 + h
' - 1, and looks up columns by the same FmtStr key text the constructor used to name them. Ctrl+V
' and the context menu paste tab-separated clipboard text into the grid, and the two psychrometric
' buttons derive relative humidity or wet bulb row by row from the other columns.
Imports System.IO
Imports SpreadsheetLight
Imports System.Math

Public Class Form1

    ''' <summary>
    ''' Shared by every import, export, calculation and paste path. Its columns are added without a
    ''' data type, so each one holds strings: numbers written into it are stored as text and
    ''' converted back to numbers when they are read.
    ''' </summary>
    Public DataTable As New DataTable

    ''' <summary>
    ''' Builds everything before the form is shown: captions, the 8760-row table, its binding to the
    ''' grid, grid behaviour and tooltips. Every method below assumes this setup is already in
    ''' place.
    ''' </summary>
    Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.

        lblMiscInfo.Text = ""
        Me.Text = FmtStr("LBL_TasWeatherUtility")
        lblName.Text = FmtStr("LBL_Name")
        lblDescription.Text = FmtStr("LBL_Description")
        lblLatitude.Text = FmtStr("LBL_LatitudeDegN")
        lblLongitude.Text = FmtStr("LBL_LongitudeDegE")
        lblTimeZone.Text = FmtStr("LBL_TimeZoneHrs")
        lblYear.Text = FmtStr("LBL_Year")
        lblAltitude.Text = FmtStr("LBL_Altitude")
        lblGroundTemp.Text = FmtStr("LBL_GroundTempDegC")
        btnCalcGroundTemp.Text = FmtStr("LBL_CalculateGroundTemp")
        btnCalcRHfromWBDB.Text = FmtStr("LBL_CalculateRH")
        btnCalcWBfromRHDB.Text = FmtStr("LBL_CalculateWetBulb")
        btnImportEPWTMY2.Text = FmtStr("LBL_ImportEPW")
        btnImportTasWYTBD.Text = FmtStr("LBL_ImportFromTBD")
        btnImportTasWYTWD.Text = FmtStr("LBL_ImportFromGALDAVIA")
        btnWriteExistingGALDAVIA.Text = FmtStr("LBL_WriteWeatherToExistingGALDAVIA")
        btnWriteNewGALDAVIA.Text = FmtStr("LBL_WriteWeatherToNewGALDAVIA")
        btnWriteTBD.Text = FmtStr("LBL_WriteWeatherToTBD")
        btnExcelOutput.Text = FmtStr("LBL_OutputWeatherDataToExcel")

        'creates the table and populates the rows

        DataTable.Columns.Add(FmtStr("LBL_ColumnHour"))
        ' Columns are named by FmtStr text, and every later read or write finds a column by
        ' calling FmtStr with the same key. A key's text must therefore stay the same while the
        ' form lives, and the ten keys must give distinct texts, because DataTable rejects a
        ' duplicate column name.
        DataTable.Columns(FmtStr("LBL_ColumnHour")).ReadOnly = True 'read only Hour column
        DataTable.Columns.Add(FmtStr("LBL_ColumnDayHour"))
        DataTable.Columns(FmtStr("LBL_ColumnDayHour")).ReadOnly = True 'read only Day,Hour column

        ' The seven data columns below start as DBNull in every row. Until an import or paste
        ' fills them, a calculation that converts them to Double raises an error and shows its
        ' failure message.
        DataTable.Columns.Add(FmtStr("LBL_ColumnGlobalRad"))
        DataTable.Columns.Add(FmtStr("LBL_ColumnDiffuseRad"))
        DataTable.Columns.Add(FmtStr("LBL_CloudCover"))
        DataTable.Columns.Add(FmtStr("LBL_DryBulb"))
        DataTable.Columns.Add(FmtStr("LBL_RH"))
        DataTable.Columns.Add(FmtStr("LBL_WindSpeed"))
        DataTable.Columns.Add(FmtStr("LBL_WindDirection"))
        DataTable.Columns.Add(FmtStr("LBL_Wetbulb"))

        ' Creates all 8760 rows in advance, one per hour of a 365-day year, so later code can
        ' index Rows(0 To 8759) without adding rows. Row i holds hour i + 1.
        For Hour As Integer = 1 To 8760
            Dim r = DataTable.NewRow
            r.Item(FmtStr("LBL_ColumnHour")) = Hour
            ' The Day,Hour text comes from YD_Day_From_Hour and YD_Hour_From_Hour for the same
            ' hour number, and the Excel export builds identical text for its second column.
            r.Item(FmtStr("LBL_ColumnDayHour")) = YD_Day_From_Hour(Hour) & "," & YD_Hour_From_Hour(Hour)
            DataTable.Rows.Add(r)
        Next

        ' Clearing the source first makes the grid drop its old columns before it binds to the
        ' table again.
        DataGridView1.DataSource = Nothing
        DataGridView1.DataSource = Me.DataTable

        'Prevent sorting
        For Each column As DataGridViewColumn In DataGridView1.Columns
            ' Sorting would reorder only the grid's view. Keeping rows in hour order means a
            ' pasted block lands on consecutive hours, and the grid stays lined up with the table
            ' rows that the other methods index by position.
            column.SortMode = DataGridViewColumnSortMode.NotSortable
        Next

        'grey-out wet bulb column
        Dim visibleStyle = New DataGridViewCellStyle(DataGridView1.DefaultCellStyle)
        visibleStyle.BackColor = Color.LightGray
        ' Wet bulb comes from the wet bulb calculation and is not written by any of the GALDAVIA or TBD
        ' writers; only the Excel export uses it.
        DataGridView1.Columns(FmtStr("LBL_Wetbulb")).DefaultCellStyle = visibleStyle

        'Allow multiple selection, copy from clipboard
        DataGridView1.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText

        Dim toolTip = New ToolTip()
        toolTip.SetToolTip(btnCalcGroundTemp, FmtStr("STR_TooltipCalcGT"))
        Dim toolTip3 = New ToolTip()
        toolTip3.SetToolTip(btnCalcRHfromWBDB, FmtStr("STR_TooltipCalcRH"))
        Dim toolTip2 = New ToolTip()
        toolTip2.SetToolTip(btnCalcWBfromRHDB, FmtStr("STR_TooltipCalcWB"))

    End Sub

    'This makes Excel-like copy-paste possible
    Private Sub PasteClipboard()
        ' Only a FormatException from the conversions is caught here. It shows a message, and
        ' cells already changed keep their new values because nothing is rolled back.
        Try
            ' Lines may end in CR, LF or both; splitting on either character and dropping empty
            ' pieces treats CRLF as a single break.
            Dim rowSplitter As Char() = {vbCr, vbLf}
            Dim columnSplitter As Char() = {vbTab}
            ' get the text from clipboard 
            Dim dataInClipboard As String = Clipboard.GetText()
            ' Trimming drops any trailing line break, so a single copied cell is not mistaken for
            ' a two-line block.
            dataInClipboard = dataInClipboard.Trim()
            If dataInClipboard = "" Then
                Return
            End If
            ' split it into lines 
            Dim rowsInClipboard As String() = dataInClipboard.Split(rowSplitter, StringSplitOptions.RemoveEmptyEntries)
            RemoveBlankEntriesFromArray(rowsInClipboard)

            ' get the row and column count 
            Dim rowCount As Int32 = rowsInClipboard.Length
            ' The column count is read from the first line only. Together with the line count it
            ' picks one of three modes: several lines, one line with tabs, or one plain value.
            Dim columnCount As Int32 = rowsInClipboard(0).Split(columnSplitter).Length

            ' Block paste: the first clipboard value goes to the current cell, each line fills the
            ' next grid row, and each tab-separated value fills the next visible column. For
            ' example, with the current cell at row 5, column 2, and text of 1, tab, 2 on one line
            ' and 3, tab, 4 on the next, rows 5 and 6 get values in columns 2 and 3.
            If rowCount > 1 Then
                Dim iCurrentRow As Integer = DataGridView1.CurrentCell.RowIndex
                Dim iCurrentCol As Integer = DataGridView1.CurrentCell.ColumnIndex
                Dim dgvCell As DataGridViewCell
                For Each line As String In rowsInClipboard
                    Dim sCurrentLine As String = line
                    Dim iColShift As Integer = 0
                    ' Stops once the lines run past the last grid row, so extra clipboard rows are
                    ' dropped and no rows are added.
                    If iCurrentRow >= DataGridView1.RowCount OrElse line.Length <= 0 Then
                        Exit For
                    End If

                    ' Split keeps empty pieces, so two tabs in a row still advance one column and
                    ' write an empty value there.
                    Dim saLine As String() = sCurrentLine.Split(vbTab)
                    For i = 0 To saLine.GetLength(0) - 1
                        Dim sCurrentValue As String = saLine(i).Trim()
                        ' Hidden columns are skipped by growing iColShift. The shift carries over
                        ' to the later values on the same line, so they keep their order among the
                        ' visible columns.
                        While (iCurrentCol + i + iColShift) < DataGridView1.ColumnCount AndAlso Not DataGridView1.Columns(iCurrentCol + i + iColShift).Visible
                            iColShift += 1
                        End While
                        ' Values past the last column are dropped for this line only; the next
                        ' line starts again at iCurrentCol.
                        If (iCurrentCol + i + iColShift) >= DataGridView1.ColumnCount Then Exit For
                        dgvCell = DataGridView1.Item(iCurrentCol + i + iColShift, iCurrentRow)
                        ' Any read-only cell, such as one in the Hour or Day,Hour column, ends the
                        ' whole paste with a message. Values already written stay in place.
                        If dgvCell.ReadOnly Then
                            MsgBox(FmtStr("STR_DataCannotBePastedHere"), , FmtStr("LBL_TasWeatherUtility"))
                            Return
                        End If
                        ' A cell is written only when its text differs, and the value is converted
                        ' to the column's type, which in this string-typed table leaves it as
                        ' text. A DBNull cell's ToString is empty, so it is written unless the
                        ' pasted value is empty too.
                        If dgvCell.Value.ToString <> sCurrentValue Then
                            dgvCell.Value = Convert.ChangeType(sCurrentValue, dgvCell.ValueType)
                        End If
                    Next
                    iCurrentRow += 1
                Next
            ElseIf columnCount > 1 Then 'paste within a single cell
                ' One line with tabs: the same values are written into every row of the selection,
                ' starting at its leftmost column. For instance, with rows 10 to 12 selected in
                ' column 2, text of a, tab, b gives each of those rows a in column 2 and b in
                ' column 3.
                Dim leftColumn As Integer = 9999
                Dim lowerRow As Integer = 9999
                Dim upperRow As Integer = -9999
                ' The 9999 and -9999 starting bounds are replaced by the first selected cell,
                ' because the grid has fewer rows and columns than that. With nothing selected,
                ' lowerRow stays above upperRow and the loop below writes nothing.
                For Each cell As DataGridViewCell In DataGridView1.SelectedCells
                    If (cell.RowIndex > upperRow) Then
                        upperRow = cell.RowIndex
                    End If
                    If (cell.RowIndex < lowerRow) Then
                        lowerRow = cell.RowIndex
                    End If
                    If (cell.ColumnIndex < leftColumn) Then
                        leftColumn = cell.ColumnIndex
                    End If
                Next

                ' The whole trimmed text is split here, which is the single line, since rowCount
                ' is 1 in this branch.
                Dim value As String() = dataInClipboard.Split(vbTab)
                Dim dgvCell As DataGridViewCell

                ' Every row between the top and bottom of the selection is filled, including
                ' unselected rows inside that span.
                For iCurrentRow = lowerRow To upperRow

                    ' iColShift restarts for each row, so every row places its values starting
                    ' from leftColumn.
                    Dim iColShift As Integer = 0
                    For j = 0 To value.GetLength(0) - 1
                        Dim sCurrentValue As String = value(j).Trim()
                        While (leftColumn + j + iColShift) < DataGridView1.ColumnCount AndAlso Not DataGridView1.Columns(leftColumn + j + iColShift).Visible
                            iColShift += 1
                        End While
                        If (leftColumn + j + iColShift) >= DataGridView1.ColumnCount Then Exit For
                        dgvCell = DataGridView1.Item(leftColumn + j + iColShift, iCurrentRow)
                        If dgvCell.ReadOnly Then
                            MsgBox(FmtStr("STR_DataCannotBePastedHere"), , FmtStr("LBL_TasWeatherUtility"))
                            Return
                        End If
                        If dgvCell.Value.ToString() <> sCurrentValue Then
                            dgvCell.Value = Convert.ChangeType(sCurrentValue, dgvCell.ValueType)
                        End If
                    Next

                Next

            Else 'If multiple cells of the same value are selected and the pasted value is a single value

                ' One plain value: it is copied into every visible cell of the rectangle spanned
                ' by the selection. Selecting hours 1 to 24 of the dry-bulb column and pasting 20
                ' sets all 24 cells to 20.
                Dim leftColumn As Integer = 9999
                Dim rightColumn As Integer = -9999
                Dim lowerRow As Integer = 9999
                Dim upperRow As Integer = -9999
                For Each cell As DataGridViewCell In DataGridView1.SelectedCells
                    If (cell.RowIndex > upperRow) Then
                        upperRow = cell.RowIndex
                    End If
                    If (cell.RowIndex < lowerRow) Then
                        lowerRow = cell.RowIndex
                    End If
                    If (cell.ColumnIndex > rightColumn) Then
                        rightColumn = cell.ColumnIndex
                    End If
                    If (cell.ColumnIndex < leftColumn) Then
                        leftColumn = cell.ColumnIndex
                    End If
                Next

                For iCurrentRow = lowerRow To upperRow
                    For iCurrentCol = leftColumn To rightColumn
                        ' Hidden columns inside the rectangle are passed over without being
                        ' written or checked.
                        If DataGridView1.Columns(iCurrentCol).Visible Then
                            Dim dgvCell = DataGridView1.Item(iCurrentCol, iCurrentRow)
                            If dgvCell.ReadOnly Then
                                MsgBox(FmtStr("STR_DataCannotBePastedHere"), , FmtStr("LBL_TasWeatherUtility"))
                                Return
                            End If
                            ' The value is compared and converted from the whole trimmed clipboard
                            ' text, as there is no tab or line break to split on.
                            If dgvCell.Value.ToString() <> dataInClipboard Then
                                dgvCell.Value = Convert.ChangeType(dataInClipboard, dgvCell.ValueType)
                            End If
                        End If
                    Next
                Next


            End If

        Catch ex As FormatException
            MessageBox.Show(FmtStr("STR_PastedDataWrongFormat"), FmtStr("LBL_TasWeatherUtility"))
            Exit Sub
        End Try
    End Sub

    'For Excel-like copying paste
    Private Sub Form1_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyBase.KeyDown
        ' Ctrl+V on the form, or forwarded from the grid, runs the paste; other keys pass through
        ' untouched.
        If (e.KeyCode = Keys.V AndAlso e.Control) Then
            Me.PasteClipboard()
        End If
    End Sub

    ''' <summary>
    ''' Puts the selected cells on the clipboard as tab- and line-separated text without headers, as
    ''' ClipboardCopyMode set in the constructor requires. Any exception here is swallowed and no
    ''' message is shown.
    ''' </summary>
    Private Sub CopyToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CopyToolStripMenuItem.Click
        Try
            Clipboard.SetDataObject(DataGridView1.GetClipboardContent())
        Catch ex As Exception

        End Try
    End Sub

    Private Sub PasteToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PasteToolStripMenuItem.Click
        Me.PasteClipboard()
    End Sub

    ''' <summary>
    ''' Forwards the grid's key presses, so Ctrl+V works while the grid has focus and shares one
    ''' handler with the form.
    ''' </summary>
    Private Sub DataGridView1_KeyDown(sender As Object, e As KeyEventArgs) Handles DataGridView1.KeyDown
        Form1_KeyDown(sender, e)
    End Sub

    ''' <summary>
    ''' Removes empty strings by shifting later entries left one place and shrinking the array by
    ''' one each time; for example, {"a", "", "b"} becomes {"a", "b"}. ByRef is needed because ReDim
    ''' Preserve replaces the array. cnt is not advanced after a removal, so the entry shifted into
    ''' that slot is checked as well.
    ''' </summary>
    Public Sub RemoveBlankEntriesFromArray(ByRef thisArray() As String)
        'Remove blank entries from array
        'This is for the case that data in clipboard has CRLF at the end of each line

        Dim start As Long = UBound(thisArray)
        Dim cnt As Long = 0
        While cnt <= start
            If thisArray(cnt) = "" Then
                For i As Long = cnt To start - 1
                    thisArray(i) = thisArray(i + 1)
                Next
                ReDim Preserve thisArray(start - 1)
                start = start - 1
            Else
                cnt = cnt + 1
            End If
        End While

    End Sub

    Private Sub btnImportEPWTMY2_Click(sender As Object, e As EventArgs) Handles btnImportEPWTMY2.Click
        Dim CurrentFolder As String = CurDir()

        OpenFileDialog.Filter = FmtStr("FMT_EPWFiles", "(*.EPW)|*.EPW")
        ' Resetting FileName to empty makes it the cancel test, because ShowDialog's result is not
        ' checked and a cancelled dialog leaves the name empty. CurDir gives the starting folder,
        ' and the same variable then holds the picked path.
        OpenFileDialog.FileName = ""
        OpenFileDialog.InitialDirectory = CurrentFolder
        OpenFileDialog.ShowDialog() 'open the selection window to get the .epw file
        If (OpenFileDialog.FileName <> "") Then
            lblMiscInfo.Text = FmtStr("STR_LoadingWeatherData")

            CurrentFolder = OpenFileDialog.FileName 'get the complete path
            ImportFromEPW(CurrentFolder)

        End If

        ' Cleared in every case, including a cancelled dialog.
        lblMiscInfo.Text = ""
    End Sub

    ''' <summary>
    ''' Reads an EPW file by fixed positions. The LOCATION line gives latitude, longitude, time zone
    ''' and elevation in fields 6 to 9, four header lines are skipped, field 1 of the next line
    ''' becomes the description, two more lines are skipped, and then exactly 8760 hourly lines are
    ''' read. The table and boxes are written only after the whole file has been read, so a parse
    ''' error leaves the grid as it was.
    ''' </summary>
    Private Sub ImportFromEPW(epwpath As String)

        Dim Sr As New StreamReader(epwpath, System.Text.Encoding.Default)

        Dim sp = Split(Sr.ReadLine(), ",", Compare:=vbTextCompare) 'Reads the location line
        ' The name box gets the file name with its extension, not the city from the LOCATION line.
        Dim al_lat = Path.GetFileName(epwpath)
        ' EPW numbers are written with a point, whatever the user's culture.
        Dim inv = Globalization.CultureInfo.InvariantCulture
        Dim lat = Double.Parse(sp(6), inv)
        Dim lon = Double.Parse(sp(7), inv)
        Dim tzone = Double.Parse(sp(8), inv)
        Dim elev = Double.Parse(sp(9), inv)
        ' Skips the four EPW header lines between LOCATION and the first comments line: design
        ' conditions, typical/extreme periods, ground temperatures and holidays/daylight saving.
        Sr.ReadLine()
        Sr.ReadLine()
        Sr.ReadLine()
        Sr.ReadLine()

        ' In EPW this is the first COMMENTS line. sp(1) is the text after the keyword, cut off at
        ' its first comma because the line is split on commas.
        sp = Split(Sr.ReadLine(), ",", Compare:=vbTextCompare)
        Dim datasource = sp(1)

        ' Each array is filled at index (Day - 1) * 24 + Hour - 1, which runs from 0 to 8759.
        Dim GlobalHorizIrrad(8760) As Double
        Dim DiffuseHorizIrrad(8760) As Double
        Dim CloudCover(8760) As Double
        Dim temp(8760) As Double
        Dim yr(8760) As Double
        Dim so(8760) As Double
        Dim wd(8760) As Double

        ' Skips the second comments line and the data periods line, so the next line read is the
        ' first data hour.
        Sr.ReadLine()
        Sr.ReadLine()
        Dim SumYear As Double = 0
        Dim SumGlobalHorzIrrad As Double = 0
        Dim Dbtemp As Double = 0

        ' Exactly 365 × 24 lines are read, whatever the file's own date fields say. A file with
        ' fewer data lines throws while parsing the first missing line.
        For Day As Integer = 1 To 365

            For Hour As Integer = 1 To 24
                sp = Split(Sr.ReadLine(), ",", Compare:=vbTextCompare)
                ' The year field is summed so that its mean, rounded by CInt, becomes the Year
                ' box. When every line carries the same year, the box shows that year.
                SumYear = SumYear + CInt(sp(0))
                GlobalHorizIrrad((Day - 1) * 24 + Hour - 1) = Double.Parse(sp(13), inv)
                SumGlobalHorzIrrad = SumGlobalHorzIrrad + GlobalHorizIrrad((Day - 1) * 24 + Hour - 1)
                DiffuseHorizIrrad((Day - 1) * 24 + Hour - 1) = Double.Parse(sp(15), inv)
                ' Field 22 is total sky cover in tenths, so dividing by 10 gives a fraction: 7
                ' becomes 0.7.
                CloudCover((Day - 1) * 24 + Hour - 1) = Double.Parse(sp(22), inv) / 10
                ' Field 6 is dry bulb. Its annual sum gives the mean that is used as the ground
                ' temperature below.
                temp((Day - 1) * 24 + Hour - 1) = Double.Parse(sp(6), inv)
                Dbtemp = Dbtemp + temp((Day - 1) * 24 + Hour - 1)
                ' In the EPW data layout, fields 8, 21 and 20 are relative humidity, wind speed
                ' and wind direction.
                yr((Day - 1) * 24 + Hour - 1) = Double.Parse(sp(8), inv)
                so((Day - 1) * 24 + Hour - 1) = Double.Parse(sp(21), inv)
                wd((Day - 1) * 24 + Hour - 1) = Double.Parse(sp(20), inv)
            Next


        Next
        Sr.Close()

        Dim aveGT = SumGlobalHorzIrrad / 8760
        Dim aveTemp = Dbtemp / 8760
        Dim yearTEMP = CInt(SumYear / 8760)
        ' Ground temperature is the annual mean dry bulb rounded to three decimals; a sum of 87600
        ' over 8760 hours gives 10.
        aveTemp = System.Math.Round(aveTemp, 3)

        'Name, Description, Latitude, Longitude, Altitude, Ground Temp, Timezone, Year
        tbName.Text = al_lat
        tbDescription.Text = datasource
        ' Numbers reach the boxes through implicit conversion to text in the current culture, so a
        ' value parsed with a point may display with a comma.
        tbLatitude.Text = lat
        tbLongitude.Text = lon
        tbAltitude.Text = elev
        tbGroundTemp.Text = aveTemp
        tbTimeZone.Text = tzone
        tbYear.Text = yearTEMP

        'Measured Weather Data
        For i As Integer = 0 To 8759
            ' Rows are overwritten by position, with row i taking hour i + 1. Wet bulb is reset to
            ' an empty string so that it cannot disagree with the new dry bulb and humidity.
            DataTable.Rows(i).Item(FmtStr("LBL_ColumnGlobalRad")) = GlobalHorizIrrad(i)
            DataTable.Rows(i).Item(FmtStr("LBL_ColumnDiffuseRad")) = DiffuseHorizIrrad(i)
            DataTable.Rows(i).Item(FmtStr("LBL_CloudCover")) = CloudCover(i)
            DataTable.Rows(i).Item(FmtStr("LBL_DryBulb")) = temp(i)
            DataTable.Rows(i).Item(FmtStr("LBL_RH")) = yr(i)
            DataTable.Rows(i).Item(FmtStr("LBL_WindSpeed")) = so(i)
            DataTable.Rows(i).Item(FmtStr("LBL_WindDirection")) = wd(i)
            DataTable.Rows(i).Item(FmtStr("LBL_Wetbulb")) = ""

        Next

        MsgBox(FmtStr("LBL_ImportComplete"), , FmtStr("LBL_TasWeatherUtility"))

    End Sub

    Private Sub btnImportTasWYTWD_Click(sender As Object, e As EventArgs) Handles btnImportTasWYTWD.Click

        Dim CurrentFolder As String = CurDir()

        OpenFileDialog.Filter = FmtStr("FMT_GALDAVIAFiles", "(*.GALDAVIA)|*.GALDAVIA")
        OpenFileDialog.FileName = ""
        OpenFileDialog.InitialDirectory = CurrentFolder
        OpenFileDialog.ShowDialog() 'open the selection window to get the .galdavia file
        If (OpenFileDialog.FileName <> "") Then
            lblMiscInfo.Text = FmtStr("STR_LoadingWeatherData")
            CurrentFolder = OpenFileDialog.FileName 'get the complete path
            ' The chosen GALDAVIA path and this form go to frmSelectWY, shown modally. The status
            ' label stays set until that dialog closes.
            Dim selWYForm As New frmSelectWY(Me, CurrentFolder)
            selWYForm.ShowDialog()
        End If
        lblMiscInfo.Text = ""
    End Sub

    Private Sub btnImportTasWYTBD_Click(sender As Object, e As EventArgs) Handles btnImportTasWYTBD.Click

        Dim CurrentFolder As String = CurDir()

        OpenFileDialog.Filter = FmtStr("FMT_TBDFiles", "(*.TBD)|*.TBD")
        OpenFileDialog.FileName = ""
        OpenFileDialog.InitialDirectory = CurrentFolder
        OpenFileDialog.ShowDialog() 'open the selection window to get the .tbd file
        If (OpenFileDialog.FileName <> "") Then
            lblMiscInfo.Text = FmtStr("STR_LoadingWeatherData")
            CurrentFolder = OpenFileDialog.FileName 'get the complete path
            ImportFromTBD(CurrentFolder)
        End If
        lblMiscInfo.Text = ""
    End Sub

    ''' <summary>
    ''' Opens the TBD document read-only and takes its building's weather year. When there is none,
    ''' it reports this and closes the document without touching the table.
    ''' </summary>
    Private Sub ImportFromTBD(path As String)

        Dim tbd As New TBD.TBDDocument
        tbd.openReadOnly(path)

        Dim weatherYear As TBD.WeatherYear = tbd.Building.GetWeatherYear
        If weatherYear Is Nothing Then
            MsgBox(FmtStr("STR_NoWeatherDataInSelectedTBD"), , FmtStr("LBL_TasWeatherUtility"))
            tbd.close()
            Exit Sub
        End If

        ' Metadata
        tbName.Text = weatherYear.name
        tbDescription.Text = weatherYear.description
        tbLatitude.Text = weatherYear.latitude
        tbLongitude.Text = weatherYear.longitude
        tbAltitude.Text = weatherYear.altitude
        tbGroundTemp.Text = weatherYear.groundTemperature
        tbTimeZone.Text = weatherYear.timeZone
        tbYear.Text = weatherYear.year

        ' Actual weather data
        Dim layoutSuspended As Boolean = False
        Try
            SuspendLayout()
            layoutSuspended = True

            For d As Integer = 1 To 365
                ' Days are indexed from 1 to 365 and hours from 1 to 24, while table rows start at
                ' 0; day 2, hour 1 maps to row 24.
                Dim wd As TBD.WeatherDay = weatherYear.weatherDays(d)
                For h As Integer = 1 To 24
                    Dim r = (d - 1) * 24 + h - 1
                    ' wd(h) goes through the default member of TBD.WeatherDay, while the other
                    ' columns use named members.
                    DataTable.Rows(r).Item(FmtStr("LBL_ColumnGlobalRad")) = wd(h)
                    DataTable.Rows(r).Item(FmtStr("LBL_ColumnDiffuseRad")) = wd.diffuseRadiation(h)
                    DataTable.Rows(r).Item(FmtStr("LBL_CloudCover")) = wd.cloudCover(h)
                    DataTable.Rows(r).Item(FmtStr("LBL_DryBulb")) = wd.dryBulb(h)
                    DataTable.Rows(r).Item(FmtStr("LBL_RH")) = wd.humidity(h)
                    DataTable.Rows(r).Item(FmtStr("LBL_WindSpeed")) = wd.windSpeed(h)
                    DataTable.Rows(r).Item(FmtStr("LBL_WindDirection")) = wd.windDirection(h)
                    DataTable.Rows(r).Item(FmtStr("LBL_Wetbulb")) = ""

                Next
            Next
        Finally
            If layoutSuspended Then
                ResumeLayout()
            End If
        End Try

        tbd.close()

        MsgBox(FmtStr("LBL_ImportComplete"), , FmtStr("LBL_TasWeatherUtility"))
    End Sub

    ''' <summary>
    ''' Derives relative humidity for all 8760 rows from dry bulb and wet bulb: first humidity ratio
    ''' via HUMRAT_FROM_WETBULB, then RELATIVE_HUMIDITY_FROM_HUMRAT, rounded to three decimals. A
    ''' cell that cannot convert to Double, such as a wet bulb cleared by an import, stops the loop
    ''' with a message, and the rows before it keep their new values.
    ''' </summary>
    Private Sub CalcRHfromWBDB_Click(sender As Object, e As EventArgs) Handles btnCalcRHfromWBDB.Click

        Try
            For r As Integer = 0 To 8759
                Dim wetbulb As Double = DataTable.Rows(r).Item(FmtStr("LBL_Wetbulb"))
                Dim db As Double = DataTable.Rows(r).Item(FmtStr("LBL_DryBulb"))
                Dim HumRat As Double = HUMRAT_FROM_WETBULB(db, wetbulb)
                Dim RH As Double = RELATIVE_HUMIDITY_FROM_HUMRAT(db, HumRat)
                RH = System.Math.Round(RH, 3)
                DataTable.Rows(r).Item(FmtStr("LBL_RH")) = RH
            Next
        Catch ex As Exception
            MsgBox(FmtStr("STR_CalcFailedIllegal"), , FmtStr("LBL_TasWeatherUtility"))
        End Try
    End Sub

    ''' <summary>
    ''' Takes the reverse route: humidity ratio from dry bulb and relative humidity, then wet bulb
    ''' from that ratio, rounded to three decimals. The result goes into the column the imports
    ''' clear. A failing row stops the loop the same way.
    ''' </summary>
    Private Sub btnCalcWBfromRHDB_Click(sender As Object, e As EventArgs) Handles btnCalcWBfromRHDB.Click

        Try
            For r As Integer = 0 To 8759
                Dim RH As Double = DataTable.Rows(r).Item(FmtStr("LBL_RH"))
                Dim db As Double = DataTable.Rows(r).Item(FmtStr("LBL_DryBulb"))
                Dim HumRat As Double = HUMRAT_FROM_RH(db, RH)
                Dim wb As Double = WETBULB_FROM_HUMRAT(db, HumRat)
                wb = System.Math.Round(wb, 3)
                DataTable.Rows(r).Item(FmtStr("LBL_Wetbulb")) = wb
            Next
        Catch ex As Exception
            MsgBox(FmtStr("STR_CalcFailedIllegal"), , FmtStr("LBL_TasWeatherUtility"))
        End Try
    End Sub

    Private Sub btnWriteNewGALDAVIA_Click(sender As Object, e As EventArgs) Handles btnWriteNewGALDAVIA.Click

        SaveFileDialog.Filter = FmtStr("FMT_GALDAVIAFiles", "(*.GALDAVIA)|*.GALDAVIA")
        SaveFileDialog.FileName = FmtStr("LBL_NewWeatherDatabase")
        SaveFileDialog.InitialDirectory = CurDir()

        SaveFileDialog.ShowDialog()

        If (SaveFileDialog.FileName <> "") Then
            lblMiscInfo.Text = FmtStr("STR_ExportingWeatherData")
            WriteToNewGALDAVIA(SaveFileDialog.FileName)
        End If
        lblMiscInfo.Text = ""

    End Sub

    Private Sub btnWriteExistingGALDAVIA_Click(sender As Object, e As EventArgs) Handles btnWriteExistingGALDAVIA.Click

        Dim CurrentFolder As String = CurDir()
        OpenFileDialog.Filter = FmtStr("FMT_GALDAVIAFiles", "(*.GALDAVIA)|*.GALDAVIA")
        OpenFileDialog.FileName = ""
        OpenFileDialog.InitialDirectory = CurrentFolder
        OpenFileDialog.ShowDialog() 'open the selection window to get the .galdavia file
        If (OpenFileDialog.FileName <> "") Then
            lblMiscInfo.Text = FmtStr("STR_ExportingWeatherData")
            CurrentFolder = OpenFileDialog.FileName 'get the complete path
            WriteToExistingGALDAVIA(CurrentFolder)
        End If
        lblMiscInfo.Text = ""
    End Sub

    Private Sub btnWriteTBD_Click(sender As Object, e As EventArgs) Handles btnWriteTBD.Click

        Dim CurrentFolder As String = CurDir()
        OpenFileDialog.Filter = FmtStr("FMT_TBDFiles", "(*.TBD)|*.TBD")
        OpenFileDialog.FileName = ""
        OpenFileDialog.InitialDirectory = CurrentFolder
        OpenFileDialog.ShowDialog() 'open the selection window to get the .tbd file
        If (OpenFileDialog.FileName <> "") Then
            lblMiscInfo.Text = FmtStr("STR_ExportingWeatherData")
            CurrentFolder = OpenFileDialog.FileName 'get the complete path
            WriteToTBD(CurrentFolder)
        End If
        lblMiscInfo.Text = ""
    End Sub


    ''' <summary>
    ''' Creates a GALDAVIA document at the path, adds a folder named by the custom-weather text
    ''' under the weather root and one weather year inside it, then copies the boxes and the seven
    ''' data columns into that year. Values pass through implicit conversion to each property's
    ''' type, so an empty or non-numeric box or cell raises an exception. The catch reports it and
    ''' closes the document without calling save.
    ''' </summary>
    Private Sub WriteToNewGALDAVIA(path As String)
        Dim galdavia As New GALDAVIA.Document
        galdavia.create(path)
        Dim wfolder As GALDAVIA.WeatherFolder = galdavia.weatherRoot.AddChildFolder
        wfolder.name = FmtStr("LBL_CustomWeather")
        Dim wy As GALDAVIA.WeatherYear = wfolder.AddWeatherYear

        'Writes the meta data
        Try
            wy.name = tbName.Text
            wy.description = tbDescription.Text
            wy.latitude = tbLatitude.Text
            wy.longitude = tbLongitude.Text
            wy.altitude = tbAltitude.Text
            wy.groundTemperature = tbGroundTemp.Text
            wy.timeZone = tbTimeZone.Text
            wy.year = tbYear.Text

            'weather data
            For d As Integer = 1 To 365
                ' Day d, hour h reads table row (d - 1) * 24 + h - 1, the inverse of the import
                ' mapping.
                Dim wd As GALDAVIA.WeatherDay = wy.weatherDays(d)
                For h As Integer = 1 To 24
                    Dim r = (d - 1) * 24 + h - 1
                    wd.globalRadiation(h) = DataTable.Rows(r).Item(FmtStr("LBL_ColumnGlobalRad"))
                    wd.diffuseRadiation(h) = DataTable.Rows(r).Item(FmtStr("LBL_ColumnDiffuseRad"))
                    wd.cloudCover(h) = DataTable.Rows(r).Item(FmtStr("LBL_CloudCover"))
                    wd.dryBulb(h) = DataTable.Rows(r).Item(FmtStr("LBL_DryBulb"))
                    wd.humidity(h) = DataTable.Rows(r).Item(FmtStr("LBL_RH"))
                    wd.windSpeed(h) = DataTable.Rows(r).Item(FmtStr("LBL_WindSpeed"))
                    wd.windDirection(h) = DataTable.Rows(r).Item(FmtStr("LBL_WindDirection"))
                Next
            Next
        Catch ex As Exception
            MsgBox(FmtStr("STR_ExportFailedIllegal"), , FmtStr("LBL_TasWeatherUtility"))
            galdavia.close()
            Exit Sub 'Terminates when error occured
        End Try

        ' save runs only after every value has been assigned; the document is then closed.
        galdavia.save()
        galdavia.close()
        MsgBox(FmtStr("LBL_ExportComplete"), , FmtStr("LBL_TasWeatherUtility"))
        lblMiscInfo.Text = ""
    End Sub

    ''' <summary>
    ''' Opens an existing GALDAVIA document and reuses the first child folder of the weather root
    ''' whose name equals the custom-weather text, creating one when there is no match. A new
    ''' weather year is added on every call, so exporting twice to one file leaves two years in that
    ''' folder.
    ''' </summary>
    Private Sub WriteToExistingGALDAVIA(path As String)

        Dim galdavia As New GALDAVIA.Document
        galdavia.open(path)
        Dim wfolder As GALDAVIA.WeatherFolder = Nothing
        ' Scans child folders from index 1 and stops at the first Nothing, the first matching
        ' name, or index 100.
        For i = 1 To 100
            If galdavia.weatherRoot.childFolders(i) Is Nothing Then
                Exit For
            End If
            If galdavia.weatherRoot.childFolders(i).name = FmtStr("LBL_CustomWeather") Then
                'If the custom weather folder is already existing
                wfolder = galdavia.weatherRoot.childFolders(i)
                Exit For
            End If
        Next
        If wfolder Is Nothing Then
            'Only if the custom weather folder is not existing
            wfolder = galdavia.weatherRoot.AddChildFolder
            wfolder.name = FmtStr("LBL_CustomWeather")
        End If
        Dim wy As GALDAVIA.WeatherYear = wfolder.AddWeatherYear

        'Writes the meta data
        Try
            wy.name = tbName.Text
            wy.description = tbDescription.Text
            wy.latitude = tbLatitude.Text
            wy.longitude = tbLongitude.Text
            wy.altitude = tbAltitude.Text
            wy.groundTemperature = tbGroundTemp.Text
            wy.timeZone = tbTimeZone.Text
            wy.year = tbYear.Text

            'weather data
            For d As Integer = 1 To 365
                Dim wd As GALDAVIA.WeatherDay = wy.weatherDays(d)
                For h As Integer = 1 To 24
                    Dim r = (d - 1) * 24 + h - 1
                    wd.globalRadiation(h) = DataTable.Rows(r).Item(FmtStr("LBL_ColumnGlobalRad"))
                    wd.diffuseRadiation(h) = DataTable.Rows(r).Item(FmtStr("LBL_ColumnDiffuseRad"))
                    wd.cloudCover(h) = DataTable.Rows(r).Item(FmtStr("LBL_CloudCover"))
                    wd.dryBulb(h) = DataTable.Rows(r).Item(FmtStr("LBL_DryBulb"))
                    wd.humidity(h) = DataTable.Rows(r).Item(FmtStr("LBL_RH"))
                    wd.windSpeed(h) = DataTable.Rows(r).Item(FmtStr("LBL_WindSpeed"))
                    wd.windDirection(h) = DataTable.Rows(r).Item(FmtStr("LBL_WindDirection"))
                Next
            Next
        Catch ex As Exception
            MsgBox(FmtStr("STR_ExportFailedIllegal"), , FmtStr("LBL_TasWeatherUtility"))
            galdavia.close()
            Exit Sub 'Terminates when error occured
        End Try

        galdavia.save()
        galdavia.close()
        MsgBox(FmtStr("LBL_ExportComplete"), , FmtStr("LBL_TasWeatherUtility"))
        lblMiscInfo.Text = ""
    End Sub

    ''' <summary>
    ''' Opens the TBD document for writing and overwrites its building's weather year, adding one
    ''' only when the building has none. Failure handling matches the GALDAVIA writers: a message,
    ''' then close with no save.
    ''' </summary>
    Private Sub WriteToTBD(path As String)

        Dim tbd As New TBD.TBDDocument
        tbd.open(path)

        Dim wyear As TBD.WeatherYear = tbd.Building.GetWeatherYear
        If wyear Is Nothing Then
            wyear = tbd.Building.AddWeatherYear
        End If

        Try
            wyear.name = tbName.Text
            wyear.description = tbDescription.Text
            wyear.latitude = tbLatitude.Text
            wyear.longitude = tbLongitude.Text
            wyear.altitude = tbAltitude.Text
            wyear.groundTemperature = tbGroundTemp.Text
            wyear.timeZone = tbTimeZone.Text
            wyear.year = tbYear.Text

            'weather data
            For d As Integer = 1 To 365
                Dim wd As TBD.WeatherDay = wyear.weatherDays(d)
                For h As Integer = 1 To 24
                    Dim r = (d - 1) * 24 + h - 1
                    wd.globalRadiation(h) = DataTable.Rows(r).Item(FmtStr("LBL_ColumnGlobalRad"))
                    wd.diffuseRadiation(h) = DataTable.Rows(r).Item(FmtStr("LBL_ColumnDiffuseRad"))
                    wd.cloudCover(h) = DataTable.Rows(r).Item(FmtStr("LBL_CloudCover"))
                    wd.dryBulb(h) = DataTable.Rows(r).Item(FmtStr("LBL_DryBulb"))
                    wd.humidity(h) = DataTable.Rows(r).Item(FmtStr("LBL_RH"))
                    wd.windSpeed(h) = DataTable.Rows(r).Item(FmtStr("LBL_WindSpeed"))
                    wd.windDirection(h) = DataTable.Rows(r).Item(FmtStr("LBL_WindDirection"))
                Next
            Next
        Catch ex As Exception
            MsgBox(FmtStr("STR_ExportFailedIllegal"), , FmtStr("LBL_TasWeatherUtility"))
            tbd.close()
            Exit Sub 'Terminates when error occured
        End Try

        tbd.save()
        tbd.close()
        MsgBox(FmtStr("LBL_ExportComplete"), , FmtStr("LBL_TasWeatherUtility"))
    End Sub

    ''' <summary>
    ''' Averages dry bulb and global radiation over the 8760 rows and opens frmGroundTemp modally
    ''' with both averages as Single; no result from that form is read back here. An empty or
    ''' non-numeric cell raises the conversion error and shows the failure message instead of the
    ''' dialog.
    ''' </summary>
    Private Sub btnCalcGroundTemp_Click(sender As Object, e As EventArgs) Handles btnCalcGroundTemp.Click
        Dim SumDryBulb As Double = 0
        Dim SumGlobalHorz As Double = 0

        Try
            For r As Integer = 0 To 8759
                SumDryBulb += DataTable.Rows(r).Item(FmtStr("LBL_DryBulb"))
                SumGlobalHorz += DataTable.Rows(r).Item(FmtStr("LBL_ColumnGlobalRad"))
            Next

            Dim AveDryBulb As Single = SumDryBulb / 8760
            Dim AveGlobalHorz As Single = SumGlobalHorz / 8760
            Dim frm As frmGroundTemp = New frmGroundTemp(AveDryBulb, AveGlobalHorz)
            frm.ShowDialog()

        Catch ex As Exception
            MsgBox(FmtStr("STR_CalcFailedIllegal"), , FmtStr("LBL_TasWeatherUtility"))
        End Try
    End Sub

    Private Sub btnExcelOutput_Click(sender As Object, e As EventArgs) Handles btnExcelOutput.Click
        ' Opens frmOutput modally, passing only the name box text.
        Dim frm As New frmOutput(tbName.Text)
        frm.ShowDialog()
    End Sub

    ''' <summary>
    ''' Writes the location metadata and the chosen weather columns into a new SpreadsheetLight
    ''' workbook saved at eos.Path. Rows 1 to 8 hold label and value pairs, row 9 holds the solar
    ''' vertical factor when requested, row 11 holds the column titles, and rows 12 to 8771 hold one
    ''' hour each. The title block and the body loop must add columns in the same order under the
    ''' same flags, because each one counts col up from 3 on its own.
    ''' </summary>
    Public Sub OutputToExcel(eos As clsExcelOutputSettings)

        'START - Check whether the target Excel file is open ---------------------------------------------

        If Dir(eos.Path) <> "" Then
            ' The loop ends when the file can be opened with no sharing, or when the user
            ' cancels the message, which ends the export.
            Dim locked As Boolean = True
            ' This is reached only when Dir finds the file, so a new target file is not checked.
            While locked
                Try
                    'If the file IS NOT locked, then this line will open it and close it, then clear the locked flag and proceed
                    File.Open(eos.Path, FileMode.Open, FileAccess.Read, FileShare.None).Close()
                    locked = False
                Catch ex As Exception
                    'If the file IS locked, either OPEN or CLOSE will cause an exception

                    If MsgBox(FmtStr("STR_TargetExcelFileInUse"), MsgBoxStyle.Exclamation + MsgBoxStyle.OkCancel, FmtStr("LBL_TasWeatherUtility")) = MsgBoxResult.Cancel Then Exit Sub
                    'After the user takes some action, go back up and try again
                End Try
            End While
        End If

        'START - Write to Excel spreadsheet -------------------------------------------

        Dim sheet = New SLDocument()
        ' The name box text becomes the worksheet tab's name.
        sheet.RenameWorksheet(SLDocument.DefaultFirstSheetName, Me.tbName.Text)

        'Row 1
        sheet.SetCellValue("A1", FmtStr("LBL_Name"))
        sheet.SetCellValue("B1", Me.tbName.Text)
        'Row 2
        sheet.SetCellValue("A2", FmtStr("LBL_Description"))
        sheet.SetCellValue("B2", Me.tbDescription.Text)
        'Row 3
        sheet.SetCellValue("A3", FmtStr("LBL_LatitudeDegN"))
        sheet.SetCellValue("B3", Me.tbLatitude.Text)
        'Row 4
        sheet.SetCellValue("A4", FmtStr("LBL_LongitudeDegE"))
        sheet.SetCellValue("B4", Me.tbLongitude.Text)
        'Row 5
        sheet.SetCellValue("A5", FmtStr("LBL_TimeZoneHrs"))
        sheet.SetCellValue("B5", Me.tbTimeZone.Text)
        'Row 6
        sheet.SetCellValue("A6", FmtStr("LBL_Year"))
        sheet.SetCellValue("B6", Me.tbYear.Text)

        'Row 7
        sheet.SetCellValue("A7", FmtStr("LBL_Altitude"))
        sheet.SetCellValue("B7", Me.tbAltitude.Text)

        'Row 8
        sheet.SetCellValue("A8", FmtStr("LBL_GroundTempDegC"))
        sheet.SetCellValue("B8", Me.tbGroundTemp.Text)

        If eos.SolarVertical Then
            'Row 9
            sheet.SetCellValue("A9", FmtStr("LBL_GSRforVertical"))
            ' GSR is written only when solar vertical output is on, the same flag that adds the
            ' four vertical columns.
            sheet.SetCellValue("B9", eos.GSR)
            sheet.SetCellValue("C9", FmtStr("STR_TSDResultsMayNotMatch"))
        End If

        'Row 11 -- Titles

        sheet.SetCellValue("A11", FmtStr("LBL_ColumnHour"))
        sheet.SetCellValue("B11", FmtStr("LBL_ColumnDayHour"))

        ' col tracks the next free column; columns 1 and 2 hold Hour and Day,Hour.
        Dim col As Int32 = 3   'Start of body; note two leading columns

        'Body time!

        If eos.Temperature Then
            sheet.SetCellValue(11, col, FmtStr("LBL_DryBulb"))
            col += 1
            ' The wet bulb title is added only when the first row's wet bulb is non-empty, while
            ' the body writes wet bulb for each row whose value is non-empty. The two agree when
            ' the column has been wholly filled by the wet bulb calculation or wholly cleared by
            ' an import.
            If Me.DataTable.Rows(0).Item(FmtStr("LBL_Wetbulb")) <> "" Then
                'If wetbulb column is not empty
                sheet.SetCellValue(11, col, FmtStr("LBL_Wetbulb"))
                col += 1
            End If
        End If

        If eos.Humidity Then
            sheet.SetCellValue(11, col, FmtStr("LBL_RH"))
            col += 1
        End If

        If eos.Cloud Then
            sheet.SetCellValue(11, col, FmtStr("LBL_CloudCover"))
            col += 1
        End If

        If eos.Wind Then
            sheet.SetCellValue(11, col, FmtStr("LBL_WindSpeed"))
            col += 1
            sheet.SetCellValue(11, col, FmtStr("LBL_WindDirection"))
            col += 1
        End If

        If eos.SolarHorizontal Then
            sheet.SetCellValue(11, col, FmtStr("LBL_ColumnGlobalRad"))
            col += 1
            sheet.SetCellValue(11, col, FmtStr("LBL_ColumnDiffuseRad"))
            col += 1
        End If

        If eos.SolarVertical Then
            sheet.SetCellValue(11, col, FmtStr("LBL_SolarVerticalSurfaceNorth"))
            col += 1
            sheet.SetCellValue(11, col, FmtStr("LBL_SolarVerticalSurfaceEast"))
            col += 1
            sheet.SetCellValue(11, col, FmtStr("LBL_SolarVerticalSurfaceSouth"))
            col += 1
            sheet.SetCellValue(11, col, FmtStr("LBL_SolarVerticalSurfaceWest"))
            col += 1
        End If

        ' clsSun is built once from the latitude, longitude and time zone box text and the GSR
        ' setting, then queried hour by hour in the body loop.
        Dim sun As New clsSun(Me.tbLatitude.Text, Me.tbLongitude.Text, Me.tbTimeZone.Text, eos.GSR)

        ' Sheet row i holds hour i - 11 and reads table row i - 12. Row 12 is hour 1 from table
        ' row 0, and row 8771 is hour 8760 from table row 8759.
        For i As Integer = 12 To 8771
            Dim hour As Integer = i - 11

            'First, Hour and Day,Hour
            sheet.SetCellValue(i, 1, hour)
            Dim daydothour As String
            daydothour = YD_Day_From_Hour(hour) & "," & YD_Hour_From_Hour(hour)
            sheet.SetCellValue(i, 2, daydothour)

            col = 3
            ' result is a String, so the weather values reach the sheet through the text overload
            ' of SetCellValue and are stored as text cells, unlike the hour number in column 1.
            Dim result As String
            If eos.Temperature Then
                result = Me.DataTable.Rows(hour - 1).Item(FmtStr("LBL_DryBulb"))
                sheet.SetCellValue(i, col, result)
                col += 1
                result = Me.DataTable.Rows(hour - 1).Item(FmtStr("LBL_Wetbulb"))
                If result <> "" Then
                    sheet.SetCellValue(i, col, result)
                    col += 1
                End If

            End If
            If eos.Humidity Then
                result = Me.DataTable.Rows(hour - 1).Item(FmtStr("LBL_RH"))
                sheet.SetCellValue(i, col, result)
                col += 1
            End If
            If eos.Cloud Then
                result = Me.DataTable.Rows(hour - 1).Item(FmtStr("LBL_CloudCover"))
                sheet.SetCellValue(i, col, result)
                col += 1
            End If
            If eos.Wind Then
                result = Me.DataTable.Rows(hour - 1).Item(FmtStr("LBL_WindSpeed"))
                sheet.SetCellValue(i, col, result)
                col += 1
                result = Me.DataTable.Rows(hour - 1).Item(FmtStr("LBL_WindDirection"))
                sheet.SetCellValue(i, col, result)
                col += 1
            End If
            If eos.SolarHorizontal Then
                result = Me.DataTable.Rows(hour - 1).Item(FmtStr("LBL_ColumnGlobalRad"))
                sheet.SetCellValue(i, col, result)
                col += 1
                result = Me.DataTable.Rows(hour - 1).Item(FmtStr("LBL_ColumnDiffuseRad"))
                sheet.SetCellValue(i, col, result)
                col += 1
            End If
            If eos.SolarVertical Then
                ' Global radiation decides the path. With a positive value, the sun position for
                ' the hour is computed, the hour's diffuse and global values are set, and then the
                ' four vertical values are read in north, east, south, west order. Otherwise four
                ' zeros keep the columns aligned.
                Dim globalRadiation As Single = Me.DataTable.Rows(hour - 1).Item(FmtStr("LBL_ColumnGlobalRad"))
                If globalRadiation > 0 Then
                    sun.CalculateAzimuthElevation(hour)
                    sun.SetThisHourHorizontalGlobal(Me.DataTable.Rows(hour - 1).Item(FmtStr("LBL_ColumnDiffuseRad")), globalRadiation)

                    result = sun.GetVerticalSolarNorth()
                    sheet.SetCellValue(i, col, result)
                    col += 1
                    result = sun.GetVerticalSolarEast()
                    sheet.SetCellValue(i, col, result)
                    col += 1
                    result = sun.GetVerticalSolarSouth()
                    sheet.SetCellValue(i, col, result)
                    col += 1
                    result = sun.GetVerticalSolarWest()
                    sheet.SetCellValue(i, col, result)
                    col += 1
                Else
                    sheet.SetCellValue(i, col, 0)
                    col += 1
                    sheet.SetCellValue(i, col, 0)
                    col += 1
                    sheet.SetCellValue(i, col, 0)
                    col += 1
                    sheet.SetCellValue(i, col, 0)
                    col += 1
                End If
            End If

        Next

        ' The workbook is saved, disposed and released before the completion message is shown.
        sheet.SaveAs(eos.Path)
        sheet.Dispose()
        sheet = Nothing

        MsgBox(FmtStr("LBL_ExportComplete"), , FmtStr("LBL_TasWeatherUtility"))

    End Sub


End Class
