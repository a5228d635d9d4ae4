Imports System.Globalization
Imports System.ComponentModel

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form
    'frmMain is the main application window for the entire program.
    'It allows the user to define profiles and assign them to zones, and 
    'perform the IC building operations from there.

    'Required by the Windows Form Designer

#Region "Loading Form and Setting Up Data Grid Views"


#End Region

#Region "Background Worker Functions"
    Private Sub bgwGenerate_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles bgwGenerate.ProgressChanged
        ' Progress events run on the UI thread, so the controls are set directly. The percentage
        ' must lie within progBar's Minimum to Maximum, or setting Value throws.
        progBar.Value = e.ProgressPercentage
        lblProg.Text = CStr(e.UserState)
    End Sub

    Private Sub bgwGenerate_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgwGenerate.RunWorkerCompleted
        ' In the special workflow, the form is re-enabled and closed without showing the
        ' completion message.
        If bSpecialWorkflow Then
            Me.Enabled = True
            Me.Close()
            Return
        End If

        MsgBox(FmtStr("STR_NewICsCreated"), MsgBoxStyle.OkOnly, FmtStr("LBL_InternalConditionGenerationTool"))
        Me.Enabled = True
    End Sub
#End Region

#Region "frmData Sub-form Functions"

    ''' <summary>
    ''' Returns True when the two conditions share at least one day type object. The test is by
    ''' reference (Is), not by name. Each list is walked until GetDayType returns Nothing, so a
    ''' condition without day types gives False.
    ''' </summary>
    Private Function ShareDayTypes(ByVal IC1 As TBD.InternalCondition, ByVal IC2 As TBD.InternalCondition) As Boolean
        Dim index1 As Integer = 0
        Do While Not IC1.GetDayType(index1) Is Nothing
            Dim index2 As Integer = 0
            Do While Not IC2.GetDayType(index2) Is Nothing
                If IC1.GetDayType(index1) Is IC2.GetDayType(index2) Then Return True
                index2 = index2 + 1
            Loop
            index1 = index1 + 1
        Loop
        Return False
    End Function

#End Region

#Region "CSV Output/Input"
    Private Sub btnExcelOutput_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExcelOutput.Click
        'This is the CSV creator routine. This is a button on the main form of the tool, it goes through all the columns
        'and writes them to a CSV file.
        Dim fileWriter As System.IO.StreamWriter

        ' The culture's list separator is used so spreadsheet software on the same locale splits
        ' the columns. The filter text only reflects whether this is a comma.
        Dim strListSep As String = CultureInfo.CurrentCulture.TextInfo.ListSeparator
        Try
            If (strListSep = ",") Then
                dlgCSVOutput.Filter = FmtStr("FMT_CSVFilter", "(*.CSV)|*.CSV")
            Else
                dlgCSVOutput.Filter = FmtStr("FMT_CSVFilterSC", "(*.CSV)|*.CSV")
            End If

            ' The name is cleared first, so a cancelled dialog leaves it empty and the export
            ' stops.
            dlgCSVOutput.FileName = ""
            dlgCSVOutput.InitialDirectory = CurDir()
            dlgCSVOutput.ShowDialog()
            If dlgCSVOutput.FileName = "" Then Return

            fileWriter = New System.IO.StreamWriter(dlgCSVOutput.FileName)

            ' Only visible columns are written, so the emitter columns hidden by the checkbox are
            ' left out. Every field, including the last one, is followed by the separator.
            For Each dgv As DataGridViewColumn In dgvZones.Columns
                If (dgv.Visible = True) Then
                    fileWriter.Write(dgv.HeaderText)
                    fileWriter.Write(strListSep)
                End If
            Next

            For Each dgvr As DataGridViewRow In dgvZones.Rows
                ' Each row starts with a line break rather than ending with one, so the file has
                ' no trailing newline.
                fileWriter.Write(vbNewLine)

                For Each dgvc As DataGridViewColumn In dgvZones.Columns
                    If (dgvc.Visible = True) Then
                        fileWriter.Write(CsvField(dgvr.Cells(dgvc.Index).Value, strListSep))
                        fileWriter.Write(strListSep)
                    End If
                Next

            Next

            fileWriter.Close()

        Catch
            ' Any failure while choosing, opening or writing the file ends up here with a single
            ' generic message.
            MsgBox(FmtStr("STR_CSVFail"), MsgBoxStyle.Exclamation, FmtStr("LBL_InternalConditionGenerationTool"))
        End Try

    End Sub

    Private Function CsvField(ByVal value As Object, ByVal sep As String) As String
        ' Fields holding the separator, a quote or a line break are wrapped in quotes.
        Dim s As String = Convert.ToString(value)
        If s.Contains(sep) OrElse s.Contains("""") OrElse s.Contains(vbCr) OrElse s.Contains(vbLf) Then
            Return """" & s.Replace("""", """""") & """"
        End If
        Return s
    End Function

    Private Sub checkRadPropEmit_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles checkRadPropEmit.CheckedChanged
        ' The four emitter columns are always shown or hidden together. This also controls whether
        ' they appear in the CSV export.
        HeatEmitterRadProp.Visible = checkRadPropEmit.Checked
        HeatEmitterViewCoeff.Visible = checkRadPropEmit.Checked
        CoolEmitterRadProp.Visible = checkRadPropEmit.Checked
        CoolEmitterViewCoeff.Visible = checkRadPropEmit.Checked
    End Sub
#End Region

#Region "Profile Editing"
    Private Sub btnHrlyProf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHrlyProf.Click
        'Subroutine sets up display to edit the gains profiles, and then
        'shows that edit form. When the Gain Profiles form is closed, that's handled in a whole different
        'subroutine.

        UpdateProfileGUIDs()

        myGainProfForm.Show()
        ' The main form stays disabled while the profile form is open.
        Me.Enabled = False

        'Set names of all profiles in all profile lists to "None"
        SetAllProfileNamesToNone()

        'Gain Profile: None is not an option
        myGainProfForm.HideNone()

        'Finish
        myGainProfForm.Refresh()
    End Sub

    Public Function UsedGainProfileName(ByVal testName As String) As Boolean
        Return myGainProfForm.IsUsedName(testName)
    End Function

    Public Function UsedThermostatProfileName(ByVal testName As String) As Boolean
        Return myThermoProfForm.IsUsedName(testName)
    End Function

    Public Function UsedHumidistatProfileName(ByVal testName As String) As Boolean
        Return myHumidProfForm.IsUsedName(testName)
    End Function

    Private Sub btn_ThermoProf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ThermoProf.Click
        'Subroutine sets up display to edit the thermostat profiles, and then
        'shows that edit form. When the Thermostat Profiles form is closed, that's handled in a whole different
        'subroutine.

        UpdateProfileGUIDs()

        myThermoProfForm.Show()
        Me.Enabled = False

        'Set names of all profiles in all profile lists to "None"
        SetAllProfileNamesToNone()

        'Thermostat Profile: "None" is not an option
        myThermoProfForm.HideNone()

        'Finish
        myThermoProfForm.Refresh()
    End Sub

    Private Sub btn_HumidProf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_HumidProf.Click
        'Subroutine sets up display to edit the humidistat profiles, and then
        'shows that edit form. When the form is closed, that's handled in a whole different
        'subroutine.

        UpdateProfileGUIDs()

        myHumidProfForm.Show()
        Me.Enabled = False

        'Set names of all profiles in all profile lists to "None"
        SetAllProfileNamesToNone()

        'Humidistat Profile: "None" is not an option
        myHumidProfForm.HideNone()

        'Finish
        myHumidProfForm.Refresh()
    End Sub
#End Region

#Region "Running Couplers"
    Private Sub dgvZones_CellValueChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvZones.CellValueChanged
        ' RowIndex -1 is the header row, which has no cells to restyle.
        If e.RowIndex <> -1 AndAlso e.ColumnIndex = 37 Then
            RefreshRow(e.RowIndex)
        End If
    End Sub

    Public Sub RefreshRow(ByVal RowIndex As Integer)
        'Update widget colors
        Dim BackColor As Color
        Dim ForeColor As Color
        ' Column 37 is the checkbox that greys out the row. Columns 0 to 36 are restyled below, so
        ' adding or reordering grid columns means updating these indices.
        If CType(dgvZones.Rows.Item(RowIndex).Cells(37), DataGridViewCheckBoxCell).Value = True Then
            BackColor = System.Drawing.Color.LightGray
            ForeColor = System.Drawing.Color.Gray
        Else
            BackColor = System.Drawing.Color.White
            ForeColor = System.Drawing.Color.Black
        End If

        For i = 0 To 36
            Select Case i
                ' These indices must be exactly the combo box columns. CType on a cell of any
                ' other type throws InvalidCastException.
                Case 8, 11, 14, 19, 22, 26, 29, 32, 33, 34
                    'Combo boxes are weird, treat them specially
                    With CType(dgvZones.Rows.Item(RowIndex).Cells(i), DataGridViewComboBoxCell)
                        .Style.BackColor = BackColor
                        .Style.ForeColor = ForeColor
                    End With

                Case Else
                    With CType(dgvZones.Rows.Item(RowIndex).Cells(i), DataGridViewTextBoxCell)
                        .Style.BackColor = BackColor
                        .Style.ForeColor = ForeColor
                    End With

            End Select
        Next
    End Sub

    Private Sub btnAddIC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddIC.Click
        'Call ZoneIC constructor to make a ZoneIC object
        Dim zoneIC As New ZoneIC("", "", 0, 0)

        'Fill in the object
        If IsUsedName(FmtStr("LBL_NewCondition")) = False Then
            zoneIC.ZoneName = FmtStr("LBL_NewCondition")
        Else
            'Pick New Condition Num so that it is unused
            Dim i As Long = 1
            ' Tries the numbered name from 1 upward until no zone uses it. For example, if "New
            ' Condition" and numbers 1 and 2 are taken, 3 is used.
            While IsUsedName(FmtStr("FMT_NewConditionNum", CStr(i))) = True
                i = i + 1
            End While
            zoneIC.ZoneName = FmtStr("FMT_NewConditionNum", CStr(i))
        End If

        'And insert it into the collection with settings from the main form
        zoneIC.PollutantByVolume = PollutantByVolume

        zoneDataList.Add(zoneIC)

        'And refresh the list
        dgvZones.DataSource = Nothing
        dgvZones.DataSource = zoneDataList
        dgvZones.Refresh()
    End Sub

    Public Function IsUsedName(ByVal testName As String) As Boolean
        Dim thisZoneIC As ZoneIC

        ' Names are compared with "=" against every entry in zoneDataList, and the first match
        ' returns True.
        For Each thisZoneIC In Me.zoneDataList
            If (thisZoneIC.ZoneName = testName) Then
                Return True
            End If
        Next

        Return False
    End Function
#End Region

#Region "Profile Database Import and Export"
    Private Sub btnImportAllProfs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImportAllProfs.Click
        LoadAllProfiles()
    End Sub

    Public Sub LoadAllProfiles(Optional ByVal strPath As String = "")
        'Call private import routine on the individual tables
        Dim blImported = False

        ' With no path given, the user is asked for a file. A cancelled dialog leaves strPath
        ' empty and nothing is imported.
        If strPath = "" Then
            dlgOpen.Filter = FmtStr("FMT_TextFiles", "(*.txt)|*.txt")
            dlgOpen.FileName = ""
            dlgOpen.Title = FmtStr("LBL_SelectFileLoadProfiles")
            dlgOpen.InitialDirectory = CurDir()
            dlgOpen.ShowDialog()
            strPath = dlgOpen.FileName
        End If

        If strPath <> "" Then
            If (ImportFromDB(strPath, myGainProfForm) = True) Then
                blImported = True
                myGainProfForm.DataGridView1.DataSource = Nothing
                myGainProfForm.DataGridView1.DataSource = myGainProfForm.profileList
                myGainProfForm.HideNone()
                myGainProfForm.DataGridView1.Refresh()
            End If

            If (ImportFromDB(strPath, myThermoProfForm) = True) Then
                blImported = True
                myThermoProfForm.DataGridView1.DataSource = Nothing
                myThermoProfForm.DataGridView1.DataSource = myThermoProfForm.profileList
                myThermoProfForm.HideNone()
                myThermoProfForm.DataGridView1.Refresh()
            End If

            ' Humidistat profiles are only imported when the humidistat button is visible. The
            ' same condition controls whether they are saved.
            If (btn_HumidProf.Visible = True AndAlso ImportFromDB(strPath, myHumidProfForm) = True) Then
                blImported = True
                myHumidProfForm.DataGridView1.DataSource = Nothing
                myHumidProfForm.DataGridView1.DataSource = myHumidProfForm.profileList
                myHumidProfForm.HideNone()
                myHumidProfForm.DataGridView1.Refresh()
            End If
        End If


        If blImported = True Then

            theMainForm.UpdateAllProfCombos()
            theMainForm.UpdateProfileGUIDs()

            ' The success message is suppressed in the special workflow. The failure message is
            ' shown only when a file name was chosen in the dialog.
            If Not (bSpecialWorkflow) Then MsgBox(FmtStr("STR_DBImportSuccess"), MsgBoxStyle.OkOnly, FmtStr("LBL_InternalConditionGenerationTool"))
        ElseIf dlgOpen.FileName <> "" Then
            MsgBox(FmtStr("STR_DBImportFail"), MsgBoxStyle.OkOnly, FmtStr("LBL_InternalConditionGenerationTool"))
        End If
    End Sub

    Private Sub btnSaveAllProfs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveAllProfs.Click
        'Opens a dialog, then writes all profiles as semicolon-separated values to a .txt file.
        Dim thePickedFile As String
        dlgSave.Filter = "Text Files (*.txt)|*.txt"
        dlgSave.FileName = ""
        dlgSave.InitialDirectory = CurDir()
        dlgSave.ShowDialog()
        thePickedFile = dlgSave.FileName

        Const separator As String = ";"

        If thePickedFile <> "" Then
            Dim writer As System.IO.StreamWriter

            Dim headerLine As String
            Dim strType As String
            Dim strValue As String
            headerLine = "// Hourly Profile Database for IC Generation Tool"
            headerLine = headerLine & vbNewLine & "//"
            headerLine = headerLine & vbNewLine & "// Separate each profile with **"
            headerLine = headerLine & vbNewLine & "// Name first, then semicolon"
            headerLine = headerLine & vbNewLine & "// Then profile type, then semicolon"
            headerLine = headerLine & vbNewLine & "// Then 24 values with a semicolon after each one"
            headerLine = headerLine & vbNewLine & "// Lines beginning // are ignored"
            headerLine = headerLine & vbNewLine & "// Under other circumstances line breaks are ignored"
            headerLine = headerLine & vbNewLine & "// Start data with START_DATA"
            headerLine = headerLine & vbNewLine & "// End data with END_DATA"
            headerLine = headerLine & vbNewLine & "//"
            headerLine = headerLine & vbNewLine & vbNewLine & "START_DATA" & vbNewLine

            ' File layout per profile: "**", then the name and ";", then the type and ";", then 24
            ' values each followed by ";", with a line break after every 6th value, giving four
            ' lines of six.
            For Each thisHourlyProf As clsHourlyProfile In myGainProfForm.profileList
                ' Built-in rows are skipped here and below: Constant, No Cooling/No Heating and No
                ' Dehumidification/No Humidification.
                If (thisHourlyProf.Name <> FmtStr("LBL_Constant")) Then 'Do not output the constant rows.
                    headerLine = headerLine & "**"
                    'Name and Profile Type (For Doc Keeping)
                    headerLine = headerLine & vbNewLine & thisHourlyProf.Name & separator & vbNewLine
                    strType = "Gain"
                    headerLine = headerLine & strType & separator & vbNewLine
                    For i As Short = 1 To 24
                        strValue = CStr(thisHourlyProf.Value(CShort(i - 1)))
                        ' CStr formats with the current culture, so a decimal comma is replaced by
                        ' a point. For example, 21,5 is written as 21.5 and the file reads the
                        ' same on any locale.
                        headerLine = headerLine & strValue.Replace(",", ".") & separator
                        If (i Mod 6 = 0) Then
                            headerLine = headerLine & vbNewLine
                        End If
                    Next
                End If
            Next

            For Each thisHourlyProf As clsHourlyProfile In myThermoProfForm.profileList
                If ((thisHourlyProf.Name <> FmtStr("LBL_NoCooling")) AndAlso (thisHourlyProf.Name <> FmtStr("LBL_NoHeating"))) Then
                    headerLine = headerLine & "**"
                    'Name and Profile Type (For Doc Keeping)
                    headerLine = headerLine & vbNewLine & thisHourlyProf.Name & separator & vbNewLine
                    strType = "Thermostat"
                    headerLine = headerLine & strType & separator & vbNewLine
                    For i As Short = 1 To 24
                        strValue = CStr(thisHourlyProf.Value(CShort(i - 1)))
                        headerLine = headerLine & strValue.Replace(",", ".") & separator

                        If (i Mod 6 = 0) Then
                            headerLine = headerLine & vbNewLine
                        End If
                    Next
                End If
            Next

            If btn_HumidProf.Visible = True Then
                For Each thisHourlyProf As clsHourlyProfile In myHumidProfForm.profileList
                    If ((thisHourlyProf.Name <> FmtStr("LBL_NoDehumidification")) AndAlso (thisHourlyProf.Name <> FmtStr("LBL_NoHumidification"))) Then
                        headerLine = headerLine & "**"
                        'Name and Profile Type (For Doc Keeping)
                        headerLine = headerLine & vbNewLine & thisHourlyProf.Name & separator & vbNewLine
                        strType = "Humidistat"
                        headerLine = headerLine & strType & separator & vbNewLine
                        For i As Short = 1 To 24
                            strValue = CStr(thisHourlyProf.Value(CShort(i - 1)))
                            headerLine = headerLine & strValue.Replace(",", ".") & separator

                            If (i Mod 6 = 0) Then
                                headerLine = headerLine & vbNewLine
                            End If
                        Next
                    End If
                Next
            End If

            ' The last profile is also closed with "**" before END_DATA.
            headerLine = headerLine & "**"
            headerLine = headerLine & vbNewLine & "END_DATA"

            ' Encoding.Default is the system ANSI code page, so names are stored in that code page
            ' rather than UTF-8.
            writer = New System.IO.StreamWriter(dlgSave.FileName, False, System.Text.Encoding.Default)

            writer.Write(headerLine)
            writer.Close()

            MsgBox(FmtStr("STR_DBSaveSuccess"), MsgBoxStyle.OkOnly, FmtStr("LBL_InternalConditionGenerationTool"))
        End If
    End Sub
#End Region

#Region "Schedule Creation And Autofilling"
    ''' <summary>
    ''' Returns a schedule named after the profile, reusing an existing building schedule with that
    ''' exact name so repeated runs do not add duplicates; a new one is added only when no name
    ''' matches. The scan stops at the first index where GetSchedule returns Nothing.
    ''' </summary>
    Private Function CreateSchedule(ByVal thisHP As clsHourlyProfile, ByVal InvertValues As Boolean) As TBD.schedule
        Dim strName As String = thisHP.GenerateScheduleName(InvertValues)
        Dim flagFound As Boolean = False

        Dim myScheduleCount As Integer = 0
        Dim myNewSchedule As TBD.schedule = Nothing

        Do While Not (tbdActiveDoc.Building.GetSchedule(myScheduleCount) Is Nothing)
            'check to see if name matches ours
            If (tbdActiveDoc.Building.GetSchedule(myScheduleCount).name = strName) Then
                myNewSchedule = tbdActiveDoc.Building.GetSchedule(myScheduleCount)
                flagFound = True
                Exit Do
            End If
            myScheduleCount = myScheduleCount + 1
        Loop

        If flagFound = False Then
            myNewSchedule = tbdActiveDoc.Building.AddSchedule()
            myNewSchedule.name = strName
        End If

        ' This is the profile maximum, or the minimum when InvertValues is set. Hours holding
        ' exactly this value become 1 and all others 0. For example, a gain profile peaking at 1.0
        ' from hour 8 to 17 gives values 9 to 18 set to 1. A flat profile sets all 24 hours to 1.
        Dim MinMax As Single

        If InvertValues = True Then
            MinMax = thisHP.MinValue()
        Else
            MinMax = thisHP.MaxValue()
        End If

        ' Profile hours are indexed 0 to 23, but schedule values are written at i + 1, so index 1
        ' holds the first hour.
        For i = 0 To 23
            ' This is an exact Single comparison, so only hours equal to the extreme value are
            ' switched on; nearby values are not.
            If (thisHP.Value(CShort(i)) = MinMax) Then
                myNewSchedule.values(i + 1) = 1
            Else
                myNewSchedule.values(i + 1) = 0
            End If
        Next i

        'Return the object
        Return myNewSchedule
    End Function
#End Region

    Private Sub frmMain_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Importer_DoWork_Part2()
    End Sub

    Private Sub frmCleanup(sender As Object, e As EventArgs) Handles Me.FormClosing
        ' All sub-forms are closed and the references to them and to the TBD document are dropped.
        ' Forcing a collection lets the runtime finalize the now-unreferenced COM wrappers without
        ' waiting.
        myGainProfForm.Close()
        myThermoProfForm.Close()
        myHumidProfForm.Close()
        myImportForm.Close()

        myGainProfForm = Nothing
        myThermoProfForm = Nothing
        myHumidProfForm = Nothing
        myImportForm = Nothing

        tbdActiveDoc = Nothing

        Converter = Nothing

        GC.Collect()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
