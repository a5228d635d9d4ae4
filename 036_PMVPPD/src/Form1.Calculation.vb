' Runs on a background worker to turn simulated zone results into hourly thermal-comfort figures
' and a multi-sheet Excel workbook. It first writes the run settings to an XML file beside the
' .tsd model. It then reads each day's result rows into the ZoneLoads objects of the argument's
' dictionary, and computes per-hour PMV and PPD, frequency bins, cumulative counts and peaks,
' storing them back on the same ZoneLoads. The sheets are filled from those stored values in the
' order of zoneNameList, resolved through zoneNametoZoneGuidDict, whose values must therefore be
' keys of zoneLoadsDict. Progress goes out through bw1.ReportProgress, with -1 at phase
' boundaries, and cancellation is polled after each day read, each zone computed, each hourly
' column and just before saving, ending the method without a workbook.
Imports System.ComponentModel
Imports System.Globalization
Imports SpreadsheetLight
Imports SpreadsheetLight.Charts
Imports DocumentFormat.OpenXml.Spreadsheet
Imports System.Threading
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization
Imports TasConv

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private Sub bw1_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bw1.DoWork

        ' Sets the UI culture of the worker thread itself to the value OurLanguage returns, so
        ' culture-dependent text lookups made on this thread follow that language.
        Thread.CurrentThread.CurrentUICulture = CultureInfo.GetCultureInfo(OurLanguage())

        ' e.Argument must be an ArguementType; TryCast gives Nothing for anything else, and the
        ' next line would then throw a NullReferenceException.
        Dim argType As ArguementType = TryCast(e.Argument, ArguementType)
        Dim zoneLoadsDict As Dictionary(Of String, ZoneLoads) = argType.zoneLoadsDict
        Dim extWork, metRate, lowerAirVel, upperAirVel, lowerClo, upperClo As Double
        Dim SavePath, filepath As String
        Dim outputHourly, outputGraphs As Boolean
        Dim startDay, endDay As Integer
        Dim pmvIntervalIsPoint5 As Boolean

        extWork = argType.extWork
        metRate = argType.metRate
        lowerAirVel = argType.lowerAirVel
        upperAirVel = argType.upperAirVel
        lowerClo = argType.lowerClo
        upperClo = argType.upperClo
        SavePath = argType.SavePath
        filepath = argType.filepath
        outputHourly = argType.outputHourly
        outputGraphs = argType.outputGraphs
        startDay = argType.startDay
        endDay = argType.endDay
        pmvIntervalIsPoint5 = argType.pmvIntervalIsPoint5

        ' Keeps the hourly-output flag in a form field as well as in the local copy used below.
        pbOutputHourly = outputHourly

        '--- Create output list for XML
        Dim PMVPPDXmlList As PMVPPDXmlItem
        ' The XML record is filled and written before any results are read, so it holds the input
        ' settings plus whatever _listForXML contains at this moment, not the PMV or PPD results
        ' computed later.
        PMVPPDXmlList = New PMVPPDXmlItem
        PMVPPDXmlList.PMVPPDZoneItemList = _listForXML
        PMVPPDXmlList.StartDay = startDay
        PMVPPDXmlList.EndDay = endDay
        PMVPPDXmlList.MetRate = metRate
        PMVPPDXmlList.ExtWork = extWork
        PMVPPDXmlList.LowerAirSpeed = lowerAirVel
        PMVPPDXmlList.UpperAirSpeed = upperAirVel
        PMVPPDXmlList.LowerClo = lowerClo
        PMVPPDXmlList.UpperClo = upperClo
        PMVPPDXmlList.OutputGraphs = outputGraphs
        PMVPPDXmlList.OutputHourly = outputHourly
        PMVPPDXmlList.PMVIntervalIsPoint5 = pmvIntervalIsPoint5

        '--- Write XML file
        Dim lastDirectoryPosition As Integer = filepath.LastIndexOf("\")
        ' For a filepath of C:\Models\office.tsd the XML folder becomes C:\Models\Report XMLs.
        Dim directoryPath As String = Path.Combine(Path.GetDirectoryName(filepath), "Report XMLs")

        Dim XMLFilenameParts As String() = filepath.Replace("\", "/").Split("/"c)
        ' Takes the last path segment after normalising both slash kinds, then replaces ".tsd"
        ' with "PMVPPD.xml", so office.tsd becomes officePMVPPD.xml.
        Dim filenameForXml As String = XMLFilenameParts.Last.Replace(".tsd", "PMVPPD.xml")

        ' The folder is created first because StreamWriter throws when the target directory does
        ' not exist.
        If Not My.Computer.FileSystem.DirectoryExists(directoryPath) Then
            My.Computer.FileSystem.CreateDirectory(directoryPath)
        End If

        Dim XmlFilepath As String = Path.Combine(directoryPath, filenameForXml)

        ' This StreamWriter constructor overwrites any existing file of the same name rather than
        ' appending to it.
        Dim writer As New StreamWriter(XmlFilepath)  'This writes all the output list to the file
        ' The explicit XmlRootAttribute fixes the root element name to PMVPPDXmlItem.
        Dim PMVPPDXMLserial As New XmlSerializer(GetType(PMVPPDXmlItem), New XmlRootAttribute("PMVPPDXmlItem"))
        PMVPPDXMLserial.Serialize(writer, PMVPPDXmlList)
        writer.Close()

        ' -1 is sent at each phase boundary; the following phase then reports its own percentages
        ' from a low value again.
        bw1.ReportProgress(-1)

        Dim zoneCount As Integer = zoneLoadsDict.Count
        Dim n As Integer = 1

        '--- Read Results Values
        For i = startDay To endDay
            ' Days form the outer loop and zones the inner one, so each zone's arrays gain one day
            ' of rows per pass of the day loop.
            For Each kvPair In zoneLoadsDict
                Dim zname As String = kvPair.Key
                Dim zload As ZoneLoads = kvPair.Value

                Dim znum As Integer = zload.Index

                ' The zone's stored Index selects which zone's data is read from the simulation
                ' results.
                Dim zdata As TSD.ZoneData = simData.GetBuildingData.GetZoneData(znum)

                ' The four rows read for day i are handed to the matching add methods with the day
                ' number, so the zone's arrays are filled at that day's position.
                Dim DBrow As Array = CType(zdata.GetDailyZoneResult(i, 1), Array)
                Dim MRTrow As Array = CType(zdata.GetDailyZoneResult(i, 2), Array)
                Dim RHrow As Array = CType(zdata.GetDailyZoneResult(i, 17), Array)
                Dim Occrow As Array = CType(zdata.GetDailyZoneResult(i, 14), Array)

                zload.addToDBArray(DBrow, i)
                zload.addToMRTArray(MRTrow, i)
                zload.addToRHArray(RHrow, i)
                zload.addtoOccArray(Occrow, i)

                ' Floor area is read once per zone, on the last day only, since it is the same
                ' value for every day.
                If i = endDay Then zload.FloorArea = zdata.floorArea

            Next
            ' The percentage is relative to a full 365-day year, not to the chosen range: day 183
            ' gives 183 / 365 * 100 = 50.14, reported as 50.
            bw1.ReportProgress((i / 365) * 100)
            ' Cancellation is checked once per day, after every zone has been read for that day.
            If checkCancellation(e) Then
                Exit Sub
            End If
        Next

        bw1.ReportProgress(-1)

        ' Hour indices are 1-based hours of the year: startDay 1 and endDay 365 give hours 1 to
        ' 8760, and startDay 2 with endDay 2 gives hours 25 to 48.
        Dim StartDayHour As Integer = (startDay * 24) - 23
        Dim EndDayHour As Integer = endDay * 24

        '--- Calculate PMV and PPD
        For Each kvPair In zoneLoadsDict
            Dim zName As String = kvPair.Key
            Dim zone As ZoneLoads = kvPair.Value

            ' These arrays are indexed by the same 1-based hour of the year used in the loop
            ' below.
            Dim DBArray As Array = zone.DBArray
            Dim MRTArray As Array = zone.MRTArray
            Dim RHArray As Array = zone.RHArray
            Dim OccArray As Array = zone.OccArray

            Dim db As Double = 0
            Dim mrt As Double = 0
            Dim vp As Double = 0
            ' Declaring bound 8760 gives 8761 elements, 0 to 8760, so hour 8760 can be indexed
            ' directly; index 0 and hours outside the chosen range stay 0.
            Dim PMVArray(8760) As Double
            Dim PMV As Double = 0
            Dim PMVupper As Double = 0

            Dim PPDArray(8760) As Double

            '--- Summary Variables
            Dim PMVFreqArray(23) As Integer
            ' PMVFreqArray has 24 bins of width 0.25 covering -3 to 3, PMVCumFreqArray 12 nested
            ' ranges built from those bins, and both PPD arrays have 10 entries of width 10%.
            Dim PMVCumFreqArray(11) As Integer
            Dim PPDFreqArray(9) As Integer
            Dim PPDCumFreqArray(9) As Integer

            ' High starts at -3 and low at 3, so a zone with no occupied hour keeps exactly that
            ' pair, which the Peaks sheet tests. A zone whose every occupied hour is -3 keeps high
            ' at -3 but drops low to -3, so the pair appears only when no hour was processed.
            Dim HighestPMV As Double = -3
            Dim HighestPMVHour As Integer = 0 'This is index pos of HighestPMV in PMVArray
            Dim LowestPMV As Double = 3
            Dim LowestPMVHour As Integer = 0 'This is index pos of LowestPMV in PMVArray
            ' Best starts at the largest possible magnitude and worst at zero, so the first
            ' occupied hour with |PMV| below 3 becomes best and the first with a nonzero PMV
            ' becomes worst.
            Dim BestPMV As Double = 3
            Dim BestPMVHour As Integer = 0 'This is index pos of BestPMV in PMVArray
            Dim WorstPMV As Double = 0
            Dim WorstPMVHour As Integer = 0 'This is index pos of WorstPMV in PMVArray

            ' PPD extremes start at the ends of the 0 to 100 range so the first occupied hour
            ' replaces at least one of them.
            Dim HighestPPD As Double = 0
            Dim HighestPPDHour As Integer = 0 'This is index pos of HighestPPD in PPDArray
            Dim LowestPPD As Double = 100
            Dim LowestPPDHour As Integer = 0 'This is index pos of LowestPPD in PPDArray
            ' Running sum and count of occupied hours, used only for the average PPD.
            Dim sumPPD As Double = 0
            Dim countPPD As Integer = 0

            ' Only hours inside the chosen day range are visited; every other index keeps its
            ' default 0.
            For j = StartDayHour To EndDayHour
                ' An hour counts as occupied when its occupancy value converts to True, that is,
                ' is nonzero; only those hours get PMV, PPD and statistics.
                If OccArray(j) Then
                    db = (DBArray(j))
                    mrt = (MRTArray(j))
                    ' Vapour pressure is the relative humidity as a fraction times SVP of the
                    ' dry-bulb value, scaled by 1000; at 50% RH this is 0.5 * 1000 * SVP(db).
                    vp = ((CDbl(RHArray(j)) / 100) * 1000 * (SVP(db)))

                    ' Two bounding cases are evaluated: lower clothing with the upper air speed,
                    ' and upper clothing with the lower air speed.
                    PMV = Main_Code.PMV(lowerClo, metRate, extWork, db, mrt, upperAirVel, vp)
                    PMVupper = Main_Code.PMV(upperClo, metRate, extWork, db, mrt, lowerAirVel, vp)

                    ' Both results are clamped to -3 to 3 so every value falls into one of the 24
                    ' frequency bins below.
                    If PMV > 3 Then PMV = 3
                    If PMV < -3 Then PMV = -3
                    If PMVupper > 3 Then PMVupper = 3
                    If PMVupper < -3 Then PMVupper = -3

                    ' The hour keeps whichever result lies nearer to zero: for PMV = -0.8 and
                    ' PMVupper = 0.4 it stores 0.4; on equal magnitudes the first case, PMV, is
                    ' kept.
                    If Math.Abs(PMV) <= Math.Abs(PMVupper) Then
                        PMVArray(j) = PMV
                    Else
                        PMVArray(j) = PMVupper
                    End If

                    ' PPD = 100 - 95 * exp(-(0.03353 PMV^4 + 0.2179 PMV^2)). PMV 0 gives 5, PMV ±1
                    ' gives 100 - 95 * 0.7777 = 26.12, and PMV ±3 gives about 99.12, so PPD stays
                    ' between 5 and just over 99.
                    PPDArray(j) = 100 - 95 * (Math.Exp(-(0.03353 * (PMVArray(j) ^ 4) + 0.2179 * (PMVArray(j) ^ 2))))

                    ' Strict comparisons keep the earliest hour when a later hour ties the current
                    ' extreme.
                    If HighestPMV < PMVArray(j) Then
                        HighestPMVHour = j
                        HighestPMV = PMVArray(j)
                    End If
                    If LowestPMV > PMVArray(j) Then
                        LowestPMVHour = j
                        LowestPMV = PMVArray(j)
                    End If
                    ' Best is the value with the smallest magnitude and worst the one with the
                    ' largest, so either may be negative.
                    If Math.Abs(BestPMV) > Math.Abs(PMVArray(j)) Then
                        BestPMVHour = j
                        BestPMV = PMVArray(j)
                    End If
                    If Math.Abs(WorstPMV) < Math.Abs(PMVArray(j)) Then
                        WorstPMVHour = j
                        WorstPMV = PMVArray(j)
                    End If

                    ' PPD extremes follow the same earliest-hour-on-tie rule as the PMV ones.
                    If HighestPPD < PPDArray(j) Then
                        HighestPPDHour = j
                        HighestPPD = PPDArray(j)
                    End If
                    If LowestPPD > PPDArray(j) Then
                        LowestPPDHour = j
                        LowestPPD = PPDArray(j)
                    End If

                    ' Select Case True runs the first Case whose condition is True. Each bin is
                    ' 0.25 wide, and 3 itself goes into the last bin: PMV 0.6 lands in bin 14 (0.5
                    ' to 0.75) and PMV -3 in bin 0.
                    Select Case True
                        Case -3 <= PMVArray(j) And PMVArray(j) < -2.75
                            PMVFreqArray(0) += 1
                        Case -2.75 <= PMVArray(j) And PMVArray(j) < -2.5
                            PMVFreqArray(1) += 1
                        Case -2.5 <= PMVArray(j) And PMVArray(j) < -2.25
                            PMVFreqArray(2) += 1
                        Case -2.25 <= PMVArray(j) And PMVArray(j) < -2
                            PMVFreqArray(3) += 1
                        Case -2 <= PMVArray(j) And PMVArray(j) < -1.75
                            PMVFreqArray(4) += 1
                        Case -1.75 <= PMVArray(j) And PMVArray(j) < -1.5
                            PMVFreqArray(5) += 1
                        Case -1.5 <= PMVArray(j) And PMVArray(j) < -1.25
                            PMVFreqArray(6) += 1
                        Case -1.25 <= PMVArray(j) And PMVArray(j) < -1
                            PMVFreqArray(7) += 1
                        Case -1 <= PMVArray(j) And PMVArray(j) < -0.75
                            PMVFreqArray(8) += 1
                        Case -0.75 <= PMVArray(j) And PMVArray(j) < -0.5
                            PMVFreqArray(9) += 1
                        Case -0.5 <= PMVArray(j) And PMVArray(j) < -0.25
                            PMVFreqArray(10) += 1
                        Case -0.25 <= PMVArray(j) And PMVArray(j) < 0
                            PMVFreqArray(11) += 1
                        Case 0 <= PMVArray(j) And PMVArray(j) < 0.25
                            PMVFreqArray(12) += 1
                        Case 0.25 <= PMVArray(j) And PMVArray(j) < 0.5
                            PMVFreqArray(13) += 1
                        Case 0.5 <= PMVArray(j) And PMVArray(j) < 0.75
                            PMVFreqArray(14) += 1
                        Case 0.75 <= PMVArray(j) And PMVArray(j) < 1
                            PMVFreqArray(15) += 1
                        Case 1 <= PMVArray(j) And PMVArray(j) < 1.25
                            PMVFreqArray(16) += 1
                        Case 1.25 <= PMVArray(j) And PMVArray(j) < 1.5
                            PMVFreqArray(17) += 1
                        Case 1.5 <= PMVArray(j) And PMVArray(j) < 1.75
                            PMVFreqArray(18) += 1
                        Case 1.75 <= PMVArray(j) And PMVArray(j) < 2
                            PMVFreqArray(19) += 1
                        Case 2 <= PMVArray(j) And PMVArray(j) < 2.25
                            PMVFreqArray(20) += 1
                        Case 2.25 <= PMVArray(j) And PMVArray(j) < 2.5
                            PMVFreqArray(21) += 1
                        Case 2.5 <= PMVArray(j) And PMVArray(j) < 2.75
                            PMVFreqArray(22) += 1
                        Case 2.75 <= PMVArray(j) And PMVArray(j) <= 3
                            PMVFreqArray(23) += 1
                        ' After the clamp, only a value that fails every comparison, such as NaN,
                        ' reaches here; the message is shown and the whole worker ends without
                        ' saving a workbook.
                        Case Else
                            MessageBox.Show(RM.GetString("Error_PMV_Freq"), RM.GetString("Error1"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Exit Sub
                    End Select

                    ' Ten bins of 10% each, with 100 included in the last; PPD 26.12 from PMV ±1
                    ' falls in bin 2.
                    Select Case True
                        Case 0 <= PPDArray(j) And PPDArray(j) < 10
                            PPDFreqArray(0) += 1
                        Case 10 <= PPDArray(j) And PPDArray(j) < 20
                            PPDFreqArray(1) += 1
                        Case 20 <= PPDArray(j) And PPDArray(j) < 30
                            PPDFreqArray(2) += 1
                        Case 30 <= PPDArray(j) And PPDArray(j) < 40
                            PPDFreqArray(3) += 1
                        Case 40 <= PPDArray(j) And PPDArray(j) < 50
                            PPDFreqArray(4) += 1
                        Case 50 <= PPDArray(j) And PPDArray(j) < 60
                            PPDFreqArray(5) += 1
                        Case 60 <= PPDArray(j) And PPDArray(j) < 70
                            PPDFreqArray(6) += 1
                        Case 70 <= PPDArray(j) And PPDArray(j) < 80
                            PPDFreqArray(7) += 1
                        Case 80 <= PPDArray(j) And PPDArray(j) < 90
                            PPDFreqArray(8) += 1
                        Case 90 <= PPDArray(j) And PPDArray(j) <= 100
                            PPDFreqArray(9) += 1
                        ' As with the PMV bins, only a value failing every comparison, such as
                        ' NaN, gets here and ends the worker.
                        Case Else
                            MessageBox.Show(RM.GetString("Error_PPD_Freq"), RM.GetString("Error1"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Exit Sub
                    End Select

                    ' Only occupied hours add to the average.
                    sumPPD += PPDArray(j)
                    countPPD += 1

                Else
                    ' Unoccupied hours get sentinel values that the hourly sheets test for,
                    ' leaving those cells empty.
                    PMVArray(j) = Double.MinValue
                    PPDArray(j) = -1
                End If
            Next

            '--------- Cumulative Frequency
            'Sum up the freq ranges
            For bin = 0 To 23
                ' Entry m of PMVCumFreqArray sums bins m to 23 - m, the range symmetric about zero
                ' that drops m quarter-steps from each end; entry 0 counts every binned hour.
                PMVCumFreqArray(0) += PMVFreqArray(bin)
            Next
            ' Entry 1 covers -2.75 ≤ PMV < 2.75, entry 2 covers -2.5 ≤ PMV < 2.5, and so on
            ' inward.
            For bin = 1 To 22
                PMVCumFreqArray(1) += PMVFreqArray(bin)
            Next
            For bin = 2 To 21
                PMVCumFreqArray(2) += PMVFreqArray(bin)
            Next
            For bin = 3 To 20
                PMVCumFreqArray(3) += PMVFreqArray(bin)
            Next
            For bin = 4 To 19
                PMVCumFreqArray(4) += PMVFreqArray(bin)
            Next
            For bin = 5 To 18
                PMVCumFreqArray(5) += PMVFreqArray(bin)
            Next
            For bin = 6 To 17
                PMVCumFreqArray(6) += PMVFreqArray(bin)
            Next
            For bin = 7 To 16
                PMVCumFreqArray(7) += PMVFreqArray(bin)
            Next
            For bin = 8 To 15
                PMVCumFreqArray(8) += PMVFreqArray(bin)
            Next
            For bin = 9 To 14
                PMVCumFreqArray(9) += PMVFreqArray(bin)
            Next
            For bin = 10 To 13
                PMVCumFreqArray(10) += PMVFreqArray(bin)
            Next
            ' The innermost entry uses only bins 11 and 12, which is -0.25 ≤ PMV < 0.25.
            PMVCumFreqArray(11) = PMVFreqArray(11) + PMVFreqArray(12)

            'Sum the remaining freq ranges
            For bin = 0 To 9
                ' Each call passes the target index bin with the bounds 0 and 9 - bin, so bin 0
                ' passes 0 and 9 and bin 9 passes 0 and 0; the sheet shows entry l - 2 under the
                ' headers from "PPD ≤ 100%" down to "PPD ≤ 10%".
                Main_Code.CumFreq(PPDCumFreqArray, PPDFreqArray, bin, 0, 9 - bin)
            Next

            ' Results are stored on the ZoneLoads object so that every sheet below reads them from
            ' there rather than recomputing.
            zone.PMVArray = PMVArray
            zone.PPDArray = PPDArray
            zone.PMVFreqArray = PMVFreqArray
            zone.PMVCumFreqArray = PMVCumFreqArray
            zone.PPDFreqArray = PPDFreqArray
            zone.PPDCumFreqArray = PPDCumFreqArray

            zone.HighPMVValue = HighestPMV
            zone.HighPMVHour = HighestPMVHour
            zone.LowPMVValue = LowestPMV
            zone.LowPMVHour = LowestPMVHour
            zone.BestPMVValue = BestPMV
            zone.BestPMVHour = BestPMVHour
            zone.WorstPMVValue = WorstPMV
            zone.WorstPMVHour = WorstPMVHour

            zone.HighPPDValue = HighestPPD
            zone.HighPPDHour = HighestPPDHour
            zone.LowPPDValue = LowestPPD
            zone.LowPPDHour = LowestPPDHour
            ' With no occupied hours both operands are zero and the Double division gives NaN; the
            ' Peaks sheet skips such zones, so that value is never written.
            zone.AveragePPD = sumPPD / countPPD

            ' Progress here is the share of zones finished: after 3 of 12 zones it reports 25.
            bw1.ReportProgress((n / zoneCount) * 100)
            n = n + 1
            If checkCancellation(e) Then
                Exit Sub
            End If
        Next

        bw1.ReportProgress(-1)

        ' The new document's default sheet is renamed to the hourly PMV sheet so it is reused; if
        ' hourly output is off it stays empty and is deleted before saving.
        Dim aSLDoc As SLDocument = New SLDocument()

        aSLDoc.RenameWorksheet(SLDocument.DefaultFirstSheetName, RM.GetString("PMV_Hourly_Spreadsheet_Name"))

        '---- Create Generic Cell Styles for use later ----
        Dim aStyleZoneHeader As New SLStyle
        ' These three styles are reused on every sheet: bold centred headers, 90-degree rotated
        ' column headings, and bordered two-decimal value cells.
        aStyleZoneHeader.Alignment.Horizontal = HorizontalAlignmentValues.Center
        aStyleZoneHeader.Font.Bold = True
        aStyleZoneHeader.Font.FontName = "Calibri"
        aStyleZoneHeader.Border.RightBorder.BorderStyle = BorderStyleValues.Thin
        aStyleZoneHeader.Border.LeftBorder.BorderStyle = BorderStyleValues.Thin
        aStyleZoneHeader.Border.TopBorder.BorderStyle = BorderStyleValues.Thin
        aStyleZoneHeader.Border.BottomBorder.BorderStyle = BorderStyleValues.Thin

        Dim aStyleRotate90 As New SLStyle()
        aStyleRotate90.Font.Bold = True
        aStyleRotate90.Border.BottomBorder.BorderStyle = BorderStyleValues.Thin
        aStyleRotate90.Border.TopBorder.BorderStyle = BorderStyleValues.Thin
        aStyleRotate90.Border.LeftBorder.BorderStyle = BorderStyleValues.Thin
        aStyleRotate90.Border.RightBorder.BorderStyle = BorderStyleValues.Thin
        aStyleRotate90.Alignment.Horizontal = HorizontalAlignmentValues.Center
        ' Rotating header text lets the zone columns stay narrow (width 6) while showing long zone
        ' names.
        aStyleRotate90.Alignment.TextRotation = 90

        Dim aStyleBottomBlackBorder As New SLStyle()
        aStyleBottomBlackBorder.FormatCode = "#,##0.00"
        aStyleBottomBlackBorder.Border.BottomBorder.BorderStyle = BorderStyleValues.Thin
        aStyleBottomBlackBorder.Border.TopBorder.BorderStyle = BorderStyleValues.Thin
        aStyleBottomBlackBorder.Border.LeftBorder.BorderStyle = BorderStyleValues.Thin
        aStyleBottomBlackBorder.Border.RightBorder.BorderStyle = BorderStyleValues.Thin
        '-----------------------------------

        Dim k As Integer

        '--- Hourly PMV Spreadsheet
        If outputHourly = True Then

            'Row 1 headers
            aSLDoc.SetCellValue(1, 1, RM.GetString("Day_Hour"))
            ' Row labels read "day, hour", with hour counting 1 to 24 and the day advancing after
            ' hour 24.
            Dim DayNo2 As Integer = startDay
            Dim HourOfDay2 As Integer = 1

            ' Row DN shows hour StartDayHour + DN - 2, so row 2 is the first hour of startDay; for
            ' one day starting at day 1, rows 2 to 25 hold hours 1 to 24.
            For DN = 2 To (EndDayHour - StartDayHour) + 2
                aSLDoc.SetCellValue(DN, 1, DayNo2.ToString & ", " & HourOfDay2.ToString)
                If HourOfDay2 = 24 Then
                    DayNo2 = DayNo2 + 1
                    HourOfDay2 = 1
                Else
                    HourOfDay2 = HourOfDay2 + 1
                End If
            Next
            ' The hourly sheet reports progress as finished columns out of the zone count plus 2.
            bw1.ReportProgress((((1) / (zoneLoadsDict.Count + 2)) * 100))

            ' k is the next zone column; after the loop, k - 1 is the last filled column, which
            ' sets the table and style ranges.
            k = 2

            For Each zname In zoneNameList
                ' Both lookups throw KeyNotFoundException if a listed zone name has no matching
                ' key.
                Dim zGuid As String = zoneNametoZoneGuidDict(zname)
                Dim zone As ZoneLoads = zoneLoadsDict.Item(zGuid)
                Dim zValues = zone.PMVArray

                aSLDoc.SetCellValue(1, k, zone.ZoneName)

                For DN = 2 To (EndDayHour - StartDayHour) + 2
                    ' Unoccupied hours carry Double.MinValue and are skipped, leaving the cell
                    ' empty.
                    If zValues(StartDayHour + DN - 2) <> Double.MinValue Then
                        aSLDoc.SetCellValue(DN, k, zValues(StartDayHour + DN - 2))
                    End If
                Next

                bw1.ReportProgress((((k - 1) / (zoneLoadsDict.Count + 2)) * 100))

                k = k + 1

                If checkCancellation(e) Then
                    Exit Sub
                End If
            Next

            Dim tbl2 As SLTable

            ' The table covers the header row, every hour row and every zone column, which is why
            ' it can only be built after the loop.
            tbl2 = aSLDoc.CreateTable(1, 1, ((EndDayHour - StartDayHour) + 2), k - 1)
            tbl2.SetTableStyle(SLTableStyleTypeValues.Light21)
            tbl2.HasFirstColumnStyled = True
            aSLDoc.InsertTable(tbl2)

            aSLDoc.AutoFitColumn(1)
            ' The first column gets the bold centred header style, row 1 gets rotated headings,
            ' and the data area gets bordered two-decimal cells.
            aSLDoc.SetCellStyle(1, 1, ((EndDayHour - StartDayHour) + 2), 1, aStyleZoneHeader)
            aSLDoc.SetCellStyle(1, 2, 1, k - 1, aStyleRotate90)
            aSLDoc.AutoFitRow(1)
            aSLDoc.SetColumnWidth(2, k - 1, 6)
            aSLDoc.SetCellStyle(2, 2, ((EndDayHour - StartDayHour) + 2), k - 1, aStyleBottomBlackBorder)

            bw1.ReportProgress(100)
            ' Freezing at row 1, column 1 keeps the header row and the day-hour column in view
            ' while scrolling.
            aSLDoc.FreezePanes(1, 1)
            bw1.ReportProgress(-1)

            '--- Hourly PPD Spreadsheet
            aSLDoc.AddWorksheet(RM.GetString("PPD_Hourly_Spreadsheet_Name"))
            ' Selecting the new sheet makes the following cell, table and style calls apply to it.
            aSLDoc.SelectWorksheet(RM.GetString("PPD_Hourly_Spreadsheet_Name"))

            ' k restarts at column 2 for the new sheet.
            k = 2

            'Row 1 headers
            aSLDoc.SetCellValue(1, 1, RM.GetString("Day_Hour"))
            Dim DayNo As Integer = startDay
            Dim HourOfDay As Integer = 1

            For DN = 2 To (EndDayHour - StartDayHour) + 2
                aSLDoc.SetCellValue(DN, 1, DayNo.ToString & ", " & HourOfDay.ToString)
                If HourOfDay = 24 Then
                    DayNo = DayNo + 1
                    HourOfDay = 1
                Else
                    HourOfDay = HourOfDay + 1
                End If
            Next
            bw1.ReportProgress((((1) / (zoneLoadsDict.Count + 2)) * 100))

            For Each zname In zoneNameList
                Dim zGuid As String = zoneNametoZoneGuidDict(zname)
                Dim zone As ZoneLoads = zoneLoadsDict.Item(zGuid)
                Dim zValues = zone.PPDArray

                aSLDoc.SetCellValue(1, k, zone.ZoneName)

                For DN = 2 To (EndDayHour - StartDayHour) + 2
                    ' Unoccupied hours carry -1 in the PPD array and are left empty; real PPD
                    ' values are never below 5.
                    If zValues(StartDayHour + DN - 2) <> -1 Then
                        aSLDoc.SetCellValue(DN, k, zValues(StartDayHour + DN - 2))
                    End If
                Next

                bw1.ReportProgress((((k - 1) / (zoneLoadsDict.Count)) * 100))

                k = k + 1

                If checkCancellation(e) Then
                    Exit Sub
                End If
            Next

            Dim tbl3 As SLTable

            ' Same table and style layout as the hourly PMV sheet, sized by the final k.
            tbl3 = aSLDoc.CreateTable(1, 1, ((EndDayHour - StartDayHour) + 2), k - 1)
            tbl3.SetTableStyle(SLTableStyleTypeValues.Light21)
            tbl3.HasFirstColumnStyled = True
            aSLDoc.InsertTable(tbl3)

            aSLDoc.AutoFitColumn(1)
            aSLDoc.SetCellStyle(1, 1, ((EndDayHour - StartDayHour) + 2), 1, aStyleZoneHeader)
            aSLDoc.SetCellStyle(1, 2, 1, k - 1, aStyleRotate90)
            aSLDoc.AutoFitRow(1)
            aSLDoc.SetColumnWidth(2, k - 1, 6)
            aSLDoc.SetCellStyle(2, 2, ((EndDayHour - StartDayHour) + 2), k - 1, aStyleBottomBlackBorder)

            bw1.ReportProgress(100)

            aSLDoc.FreezePanes(1, 1)
        End If

        ' Checked once more before the summary sheets are built.
        If checkCancellation(e) Then
            Exit Sub
        End If

        '--- PMV Frequency Spreadsheet
        bw1.ReportProgress(-1)

        ' The frequency sheet shows each zone's hour counts per PMV band, one zone per row.
        aSLDoc.AddWorksheet(RM.GetString("PMV_Freq_Spreadsheet_Name"))
        aSLDoc.SelectWorksheet(RM.GetString("PMV_Freq_Spreadsheet_Name"))

        Dim x1 As Single = -3
        Dim intervaltype As Single
        Dim NumOfColumns As Integer

        ' With 0.5 steps the sheet has 12 band columns (columns 2 to 13), and with 0.25 steps 24
        ' band columns (2 to 25).
        If pmvIntervalIsPoint5 = True Then
            intervaltype = 0.5
            NumOfColumns = 13
        Else
            intervaltype = 0.25
            NumOfColumns = 25
        End If

        Dim x2 As Single = x1 + intervaltype
        'Row 1 headers
        aSLDoc.SetCellValue(1, 1, RM.GetString("Zone"))
        For hr1 = 2 To NumOfColumns
            ' Headers step from -3 by the interval: with 0.5 they run "-3 ≤ PMV < -2.5" up to "2.5
            ' ≤ PMV < 3".
            aSLDoc.SetCellValue(1, hr1, x1.ToString & " ≤ PMV < " & x2.ToString)
            x1 = x2
            x2 = x1 + intervaltype
        Next

        k = 2

        For Each zname In zoneNameList
            Dim zGuid As String = zoneNametoZoneGuidDict(zname)
            Dim zone As ZoneLoads = zoneLoadsDict.Item(zGuid)
            Dim zValues = zone.PMVFreqArray

            Dim p As Integer = 0
            Dim q As Integer = 0

            aSLDoc.SetCellValue(k, 1, zone.ZoneName)

            ' In 0.5 mode each column adds two adjacent 0.25 bins: column 2 is bins 0 and 1 (-3 to
            ' -2.5), column 3 bins 2 and 3, through bins 22 and 23.
            For l = 2 To NumOfColumns
                If pmvIntervalIsPoint5 = True Then
                    q = zValues(p) + zValues(p + 1)
                    aSLDoc.SetCellValue(k, l, q)
                    p = p + 2
                Else
                    ' In 0.25 mode column l shows bin l - 2 directly.
                    aSLDoc.SetCellValue(k, l, zValues(l - 2))
                End If
            Next
            k = k + 1
        Next

        'Has to be done after the KVP loop
        Dim tbl4 As SLTable
        ' Built after the zone loop because the last row, k - 1, is only known then.
        tbl4 = aSLDoc.CreateTable(1, 1, (k - 1), NumOfColumns)
        tbl4.SetTableStyle(SLTableStyleTypeValues.Light21)
        tbl4.HasFirstColumnStyled = True
        aSLDoc.InsertTable(tbl4)

        ' Rotated headings across row 1, a fixed 100-point row height for them, and narrow band
        ' columns.
        aSLDoc.SetCellStyle(1, 1, 1, NumOfColumns, aStyleRotate90)
        aSLDoc.SetRowHeight(1, 100)
        aSLDoc.SetColumnWidth(2, NumOfColumns, 6)
        aSLDoc.SetCellStyle(1, 1, (k - 1), 1, aStyleZoneHeader)
        aSLDoc.AutoFitColumn(1) 'have to do this after the kvp loop

        Dim aStyleWithBottomBlackBorder As New SLStyle()
        aStyleWithBottomBlackBorder.Border.BottomBorder.BorderStyle = BorderStyleValues.Thin
        aStyleWithBottomBlackBorder.Border.TopBorder.BorderStyle = BorderStyleValues.Thin
        aStyleWithBottomBlackBorder.Border.LeftBorder.BorderStyle = BorderStyleValues.Thin
        aStyleWithBottomBlackBorder.Border.RightBorder.BorderStyle = BorderStyleValues.Thin

        ' Data cells get plain thin borders without a number format, since these are whole-hour
        ' counts.
        aSLDoc.SetCellStyle(2, 2, (k - 1), NumOfColumns, aStyleWithBottomBlackBorder)

        If outputGraphs = True Then 'PMV Frequency Graph
            Dim chrt As SLChart
            ' The chart range includes the header row and zone-name column; False as the fifth
            ' argument keeps columns as series, so each zone is one stacked bar split by band.
            chrt = aSLDoc.CreateChart(1, 1, (k - 1), NumOfColumns, False, False)
            chrt.SetChartType(SLBarChartType.StackedBar)
            aSLDoc.InsertChart(chrt, RM.GetString("PMV_Freq_Graph"))
        End If

        aSLDoc.FreezePanes(1, 1)

        ' The summary sheets report fixed checkpoints (17, 33, 50, 67, 83, 100) rather than
        ' per-zone progress.
        bw1.ReportProgress(17)

        '--- PPD Frequency Spreadsheet
        aSLDoc.AddWorksheet(RM.GetString("PPD_Freq_Spreadsheet_Name"))
        aSLDoc.SelectWorksheet(RM.GetString("PPD_Freq_Spreadsheet_Name"))

        ' The PPD frequency sheet has the zone in column 1 and ten 10% bands in columns 2 to 11.
        aSLDoc.SetCellValue(1, 1, RM.GetString("Zone")) 'PPD Freq 1--- Row 1 PPD Freq

        aSLDoc.SetCellValue(1, 2, "0% ≤ PPD < 10%")
        aSLDoc.SetCellValue(1, 3, "10% ≤ PPD < 20%")
        aSLDoc.SetCellValue(1, 4, "20% ≤ PPD < 30%")
        aSLDoc.SetCellValue(1, 5, "30% ≤ PPD < 40%")
        aSLDoc.SetCellValue(1, 6, "40% ≤ PPD < 50%")
        aSLDoc.SetCellValue(1, 7, "50% ≤ PPD < 60%")
        aSLDoc.SetCellValue(1, 8, "60% ≤ PPD < 70%")
        aSLDoc.SetCellValue(1, 9, "70% ≤ PPD < 80%")
        aSLDoc.SetCellValue(1, 10, "80% ≤ PPD < 90%")
        aSLDoc.SetCellValue(1, 11, "90% ≤ PPD ≤ 100%")

        k = 2

        For Each zname In zoneNameList
            Dim zGuid As String = zoneNametoZoneGuidDict(zname)
            Dim zone As ZoneLoads = zoneLoadsDict.Item(zGuid)
            Dim zValues = zone.PPDFreqArray

            aSLDoc.SetCellValue(k, 1, zone.ZoneName) 'PPD Freq 1--- Setting each row with no of hours

            ' Column l shows PPD bin l - 2, so column 2 is 0% to 10% and column 11 is 90% to 100%.
            For l = 2 To 11
                aSLDoc.SetCellValue(k, l, zValues(l - 2))
            Next
            k = k + 1
        Next

        Dim tbl5 As SLTable
        ' Fixed width of 11 columns: zone name plus ten bands.
        tbl5 = aSLDoc.CreateTable(1, 1, (k - 1), 11)
        tbl5.SetTableStyle(SLTableStyleTypeValues.Light21)
        tbl5.HasFirstColumnStyled = True
        aSLDoc.InsertTable(tbl5)

        aSLDoc.SetCellStyle(1, 1, 1, 11, aStyleRotate90)
        aSLDoc.SetRowHeight(1, 100)
        aSLDoc.SetColumnWidth(2, 11, 6)
        aSLDoc.SetCellStyle(1, 1, (k - 1), 1, aStyleZoneHeader)
        aSLDoc.AutoFitColumn(1)

        aSLDoc.SetCellStyle(2, 2, (k - 1), 11, aStyleWithBottomBlackBorder)

        If outputGraphs = True Then 'PPD Freq Graph
            Dim chrt As SLChart
            chrt = aSLDoc.CreateChart(1, 1, (k - 1), 11, False, False)
            chrt.SetChartType(SLBarChartType.StackedBar)
            aSLDoc.InsertChart(chrt, RM.GetString("PPD_Freq_Graph"))
        End If

        aSLDoc.FreezePanes(1, 1)

        bw1.ReportProgress(33)

        '--- PPD Cumulative Frequency Spreadsheet
        aSLDoc.AddWorksheet(RM.GetString("PPD_Cum_Freq_Spreadsheet_Name"))
        aSLDoc.SelectWorksheet(RM.GetString("PPD_Cum_Freq_Spreadsheet_Name"))

        aSLDoc.SetCellValue(1, 1, RM.GetString("Zone")) 'PPD Cumulative Freq 1-- Row 1

        ' Column 2 holds entry 0 of PPDCumFreqArray and column 11 entry 9, matching these headers
        ' from left to right.
        aSLDoc.SetCellValue(1, 2, "PPD ≤ 100%")
        aSLDoc.SetCellValue(1, 3, "PPD ≤ 90%")
        aSLDoc.SetCellValue(1, 4, "PPD ≤ 80%")
        aSLDoc.SetCellValue(1, 5, "PPD ≤ 70%")
        aSLDoc.SetCellValue(1, 6, "PPD ≤ 60%")
        aSLDoc.SetCellValue(1, 7, "PPD ≤ 50%")
        aSLDoc.SetCellValue(1, 8, "PPD ≤ 40%")
        aSLDoc.SetCellValue(1, 9, "PPD ≤ 30%")
        aSLDoc.SetCellValue(1, 10, "PPD ≤ 20%")
        aSLDoc.SetCellValue(1, 11, "PPD ≤ 10%")

        k = 2

        For Each zname In zoneNameList
            Dim zGuid As String = zoneNametoZoneGuidDict(zname)
            Dim zone As ZoneLoads = zoneLoadsDict.Item(zGuid)
            Dim zValues = zone.PPDCumFreqArray

            aSLDoc.SetCellValue(k, 1, zone.ZoneName) 'PPD Cumulative Freq 1--Setting each row with no of hours
            For l = 2 To 11
                ' Column l shows entry l - 2, in the same order as the headers above.
                aSLDoc.SetCellValue(k, l, zValues(l - 2))
            Next
            k = k + 1
        Next

        Dim tbl6 As SLTable
        tbl6 = aSLDoc.CreateTable(1, 1, (k - 1), 11)
        tbl6.SetTableStyle(SLTableStyleTypeValues.Light21)
        tbl6.HasFirstColumnStyled = True
        aSLDoc.InsertTable(tbl6)

        aSLDoc.SetCellStyle(1, 1, 1, 11, aStyleRotate90)
        aSLDoc.SetRowHeight(1, 60)
        aSLDoc.SetColumnWidth(2, 11, 6)
        aSLDoc.SetCellStyle(1, 1, (k - 1), 1, aStyleZoneHeader)
        aSLDoc.AutoFitColumn(1)

        aSLDoc.SetCellStyle(2, 2, (k - 1), 11, aStyleWithBottomBlackBorder)

        If outputGraphs = True Then 'PPD acc frequency Line graph
            Dim chrt As SLChart
            ' True as the fifth argument takes each zone row as a data series, so every zone gets
            ' its own line across the cumulative bands.
            chrt = aSLDoc.CreateChart(1, 1, (k - 1), 11, True, False)
            chrt.SetChartType(SLLineChartType.Line)
            aSLDoc.InsertChart(chrt, RM.GetString("PPD_Cum_Freq_Graph"))
        End If

        aSLDoc.FreezePanes(1, 1)

        bw1.ReportProgress(50)

        '--- pmv cumulative freq spreadsheet
        aSLDoc.AddWorksheet(RM.GetString("PMV_Cum_Freq_Spreadsheet_Name"))
        aSLDoc.SelectWorksheet(RM.GetString("PMV_Cum_Freq_Spreadsheet_Name"))

        ' The cumulative sheet has 6 columns (2 to 7) in 0.5 mode and 12 columns (2 to 13) in 0.25
        ' mode, one per nested range.
        If pmvIntervalIsPoint5 = True Then
            intervaltype = 0.5
            NumOfColumns = 7
        Else
            intervaltype = 0.25
            NumOfColumns = 13
        End If

        x1 = -3
        Dim x3 As Single = 3

        'cumulative freq row 1
        aSLDoc.SetCellValue(1, 1, RM.GetString("Zone"))
        For hr1 = 2 To NumOfColumns
            'add step size
            aSLDoc.SetCellValue(1, hr1, x1.ToString & " ≤ PMV ≤ " & x3.ToString)
            x1 = x1 + intervaltype
            x3 = x3 - intervaltype
        Next

        k = 2

        For Each zname In zoneNameList
            Dim zGuid As String = zoneNametoZoneGuidDict(zname)
            Dim zone As ZoneLoads = zoneLoadsDict.Item(zGuid)
            Dim zValues = zone.PMVCumFreqArray

            Dim q As Integer = 0

            aSLDoc.SetCellValue(k, 1, zone.ZoneName) 'Cum Freq 1---Setting each row with no of hours

            ' In 0.5 mode only the even entries 0, 2, 4, 6, 8 and 10 are shown, since those ranges
            ' start on half steps; entry 10 counts bins 10 to 13, -0.5 ≤ PMV < 0.5.
            For l = 2 To NumOfColumns
                If pmvIntervalIsPoint5 = True Then
                    aSLDoc.SetCellValue(k, l, zValues(q))
                    q = q + 2
                Else
                    aSLDoc.SetCellValue(k, l, zValues(l - 2))
                End If
            Next
            k = k + 1
        Next

        Dim tbl7 As SLTable
        tbl7 = aSLDoc.CreateTable(1, 1, (k - 1), NumOfColumns)
        tbl7.SetTableStyle(SLTableStyleTypeValues.Light21)
        tbl7.HasFirstColumnStyled = True
        aSLDoc.InsertTable(tbl7)

        aSLDoc.SetCellStyle(1, 1, 1, NumOfColumns, aStyleRotate90)
        aSLDoc.SetRowHeight(1, 100)
        aSLDoc.SetColumnWidth(2, NumOfColumns, 6)
        aSLDoc.SetCellStyle(1, 1, (k - 1), 1, aStyleZoneHeader)
        aSLDoc.AutoFitColumn(1)

        aSLDoc.SetCellStyle(2, 2, (k - 1), NumOfColumns, aStyleWithBottomBlackBorder)

        If outputGraphs = True Then 'PMV acc frequency Line graph
            Dim chrt As SLChart
            chrt = aSLDoc.CreateChart(1, 1, (k - 1), NumOfColumns, True, False)
            chrt.SetChartType(SLLineChartType.Line)
            aSLDoc.InsertChart(chrt, RM.GetString("PMV_Cum_Freq_Graph"))
        End If

        aSLDoc.FreezePanes(1, 1)

        bw1.ReportProgress(67)

        '---- Peaks Spreadsheet
        aSLDoc.AddWorksheet(RM.GetString("Peaks_Spreadsheet_Name"))
        aSLDoc.SelectWorksheet(RM.GetString("Peaks_Spreadsheet_Name"))

        'Create SI unit object
        Dim si As TasUnit = New TasUnit
        ' The si object turns the stored floor area into a display value and supplies the unit
        ' text for the header below.
        si.Init(0, 81)

        'Row 1
        aSLDoc.SetCellValue(1, 1, RM.GetString("Zone"))
        aSLDoc.SetCellValue(1, 2, RM.GetString("Highest_PMV"))
        aSLDoc.SetCellValue(1, 3, RM.GetString("Highest_PMV_DayHour"))
        aSLDoc.SetCellValue(1, 4, RM.GetString("Lowest_PMV"))
        aSLDoc.SetCellValue(1, 5, RM.GetString("Lowest_PMV_DayHour"))
        aSLDoc.SetCellValue(1, 6, RM.GetString("Best_PMV"))
        aSLDoc.SetCellValue(1, 7, RM.GetString("Best_PMV_DayHour"))
        aSLDoc.SetCellValue(1, 8, RM.GetString("Worst_PMV"))
        aSLDoc.SetCellValue(1, 9, RM.GetString("Worst_PMV_DayHour"))
        aSLDoc.SetCellValue(1, 10, RM.GetString("Highest_PPD"))
        aSLDoc.SetCellValue(1, 11, RM.GetString("Highest_PPD_DayHour"))
        aSLDoc.SetCellValue(1, 12, RM.GetString("Lowest_PPD"))
        aSLDoc.SetCellValue(1, 13, RM.GetString("Lowest_PPD_DayHour"))
        aSLDoc.SetCellValue(1, 14, RM.GetString("AvgPPD"))
        ' The floor-area header carries the unit string from si so it matches the converted values
        ' in column 15.
        aSLDoc.SetCellValue(1, 15, FmtStr("FloorArea", si.GetUnitString))

        ' Hour indices on this sheet are shown as "day, hour", with day = Truncate((h - 1) / 24 + 1)
        ' and hour = (h - 1) Mod 24 + 1. For example, 25 gives "2, 1" and 48 gives "2, 24".
        k = 2
        For Each zname In zoneNameList
            Dim zGuid As String = zoneNametoZoneGuidDict(zname)
            Dim zone As ZoneLoads = zoneLoadsDict.Item(zGuid)

            'Column 1
            aSLDoc.SetCellValue(k, 1, zone.ZoneName)

            'Do not include a zone that only has unoccupied cells
            If zone.HighPMVValue = -3 And zone.LowPMVValue = 3 Then
                ' The zone keeps a row holding only its name, with columns 2 to 15 left blank, so
                ' its NaN average PPD and default hour indices never appear.
                k = k + 1
            Else
                'Column 2
                aSLDoc.SetCellValue(k, 2, zone.HighPMVValue)

                'Column 3
                aSLDoc.SetCellValue(k, 3, Math.Truncate((zone.HighPMVHour - 1) / 24 + 1) & ", " & ((zone.HighPMVHour - 1) Mod 24 + 1))

                'Column 4
                aSLDoc.SetCellValue(k, 4, zone.LowPMVValue)

                'Column 5
                aSLDoc.SetCellValue(k, 5, Math.Truncate((zone.LowPMVHour - 1) / 24 + 1) & ", " & ((zone.LowPMVHour - 1) Mod 24 + 1))

                'Column 6
                aSLDoc.SetCellValue(k, 6, zone.BestPMVValue)

                'Column 7
                aSLDoc.SetCellValue(k, 7, Math.Truncate((zone.BestPMVHour - 1) / 24 + 1) & ", " & ((zone.BestPMVHour - 1) Mod 24 + 1))

                'Column 8
                aSLDoc.SetCellValue(k, 8, zone.WorstPMVValue)

                'Column 9
                aSLDoc.SetCellValue(k, 9, Math.Truncate((zone.WorstPMVHour - 1) / 24 + 1) & ", " & ((zone.WorstPMVHour - 1) Mod 24 + 1))

                'Column 10
                aSLDoc.SetCellValue(k, 10, zone.HighPPDValue)

                'Column 11
                aSLDoc.SetCellValue(k, 11, Math.Truncate((zone.HighPPDHour - 1) / 24 + 1) & ", " & ((zone.HighPPDHour - 1) Mod 24 + 1))

                'Column 12
                aSLDoc.SetCellValue(k, 12, zone.LowPPDValue)

                'Column 13
                aSLDoc.SetCellValue(k, 13, Math.Truncate((zone.LowPPDHour - 1) / 24 + 1) & ", " & ((zone.LowPPDHour - 1) Mod 24 + 1))

                'Column 14
                aSLDoc.SetCellValue(k, 14, Math.Round(zone.AveragePPD, 2))

                'Column 15
                si.SetSIVal(zone.FloorArea)
                ' Floor area passes through si for display and is rounded to 2 decimal places,
                ' like the average PPD in column 14.
                aSLDoc.SetCellValue(k, 15, Math.Round(si.GetDisplayVal, 2))

                k = k + 1
            End If
        Next

        'Has to be done after the KVP loop
        Dim tbl8 As SLTable
        ' Fifteen columns: zone, six PMV and PPD value and day-hour pairs, average PPD and floor
        ' area.
        tbl8 = aSLDoc.CreateTable(1, 1, (k - 1), 15)
        tbl8.SetTableStyle(SLTableStyleTypeValues.Light21)
        tbl8.HasFirstColumnStyled = True
        aSLDoc.InsertTable(tbl8)

        aSLDoc.SetCellStyle(1, 1, 1, 15, aStyleRotate90)
        aSLDoc.AutoFitRow(1)
        aSLDoc.AutoFitColumn(2, 15, 9)
        aSLDoc.SetCellStyle(1, 1, (k - 1), 1, aStyleZoneHeader)
        aSLDoc.AutoFitColumn(1) 'have to do this after the kvp loop

        aSLDoc.SetCellStyle(2, 2, (k - 1), 15, aStyleWithBottomBlackBorder)

        Dim aStyle0dp As New SLStyle()
        aStyle0dp.FormatCode = "#,##0.00"

        ' Even columns 2 to 12 hold the PMV and PPD values and get a two-decimal format; odd
        ' columns hold the "day, hour" text.
        For col = 2 To 13 Step 2
            aSLDoc.SetCellStyle(1, col, (k - 1), col, aStyle0dp)
        Next

        Dim aStyleLeftBorder As New SLStyle
        aStyleLeftBorder.Border.LeftBorder.BorderStyle = BorderStyleValues.Thick
        ' Thick left borders on even columns and thick right borders on odd columns frame each
        ' value with its day-hour column, and columns 14 and 15 as a final pair.
        For row2 = 2 To 15 Step 2
            aSLDoc.SetCellStyle(1, row2, (k - 1), row2, aStyleLeftBorder)
        Next

        Dim aStyleRightBorder As New SLStyle
        aStyleRightBorder.Border.RightBorder.BorderStyle = BorderStyleValues.Thick
        For row3 = 3 To 15 Step 2
            aSLDoc.SetCellStyle(1, row3, (k - 1), row3, aStyleRightBorder)
        Next

        aSLDoc.FreezePanes(1, 1)

        bw1.ReportProgress(83)

        '--- Inputs Spreadsheet

        aSLDoc.AddWorksheet(RM.GetString("Inputs_Spreadsheets_Name"))
        ' The inputs sheet records the run settings in rows 1 to 9, label in column 1 and value in
        ' column 2.
        aSLDoc.SelectWorksheet(RM.GetString("Inputs_Spreadsheets_Name"))

        'Filepath
        aSLDoc.SetCellValue(1, 1, RM.GetString("TSD_Filepath"))
        aSLDoc.SetCellValue(1, 2, filepath)

        'Start Day
        aSLDoc.SetCellValue(2, 1, RM.GetString("lblStartDay"))
        aSLDoc.SetCellValue(2, 2, startDay)

        'End Day
        aSLDoc.SetCellValue(3, 1, RM.GetString("lblEndDay"))
        aSLDoc.SetCellValue(3, 2, endDay)

        'Met Rate (w/m2)
        aSLDoc.SetCellValue(4, 1, RM.GetString("Met_Rate"))
        aSLDoc.SetCellValue(4, 2, metRate)

        'Ext Rate (w/m2)
        aSLDoc.SetCellValue(5, 1, RM.GetString("Ext_Rate"))
        aSLDoc.SetCellValue(5, 2, extWork)

        'Lower air speed (m/s)
        aSLDoc.SetCellValue(6, 1, RM.GetString("Lower_ms"))
        aSLDoc.SetCellValue(6, 2, lowerAirVel)

        'Upper air speed (m/s)
        aSLDoc.SetCellValue(7, 1, RM.GetString("upper_ms"))
        aSLDoc.SetCellValue(7, 2, upperAirVel)

        'Lower Clo value
        aSLDoc.SetCellValue(8, 1, RM.GetString("Lower_Clo"))
        aSLDoc.SetCellValue(8, 2, lowerClo)

        'Upper Clo value
        aSLDoc.SetCellValue(9, 1, RM.GetString("Upper_Clo"))
        aSLDoc.SetCellValue(9, 2, upperClo)

        Dim styleFont As New SLStyle
        styleFont.Font.Bold = True
        styleFont.Font.FontName = "Calibri"

        ' A column style makes every label in column 1 bold Calibri.
        aSLDoc.SetColumnStyle(1, styleFont)

        aSLDoc.AutoFitColumn(1)

        ' Moving the inputs sheet to position 1 puts the settings first in the saved workbook.
        aSLDoc.MoveWorksheet(RM.GetString("Inputs_Spreadsheets_Name"), 1)

        If outputHourly = False Then
            ' Without hourly output the renamed default sheet was never filled, so it is removed
            ' here.
            aSLDoc.DeleteWorksheet(RM.GetString("PMV_Hourly_Spreadsheet_Name"))
        End If

        ' Cancelling at this point still leaves the XML file already written, but no workbook is
        ' saved.
        If checkCancellation(e) Then
            Exit Sub
        End If

        ' Saving happens only after every sheet is built, so any earlier Exit Sub leaves nothing
        ' at SavePath.
        aSLDoc.SaveAs(SavePath)

        ' Reports completion before the saved workbook is opened.
        bw1.ReportProgress(100)

        ' Opens the saved file with its associated program.
        Process.Start(SavePath)

    End Sub

End Class
