' Exports the dwellings held in mySGData as XML files through the PlanAssessor, JPA Designer and
' Design SAP modules, as an Excel workbook built with SpreadsheetLight, and as a plain-text log.
' The XML and workbook routines walk the dwellings by index and skip any dwelling flagged
' ColdArea. globalOptions sets the XML item flag, whether thermal bridges are summarised and
' whether wireframe sheets are drawn. In the workbook, ExportToExcel calls ExportDwellingDetails
' for a dwelling before ExportDwellingImages, so each details sheet comes before its images sheet,
' and the first dwelling renames the default sheet instead of adding one. ExportDwellingImages
' writes projected bridge coordinates into cells and charts them, and CustomFormatChart strips
' each chart down to its lines and markers.
Imports System.Text
Imports System.IO
Imports System.Xml
Imports SpreadsheetLight

Imports SAPGeom.modMisc
Imports SAPGeom.modSAPEnums

Module modExport

  ''' <summary>
  ''' Walks mySGData's dwellings by index, skips those flagged ColdArea, and hands each remaining
  ''' dwelling to modPlanAssessorXML.ExportPlanAssessorXML with the target directory. There is no
  ''' Try here, so an exception from one dwelling ends the loop and reaches the caller; the JPA
  ''' Designer routine below catches such failures instead.
  ''' </summary>
  Public Sub OutputPlanAssessorXMLs(ByVal directorypath As String)
    'Outputs the multiple PlanAssessor XML files to disk, one for each non-cold dwelling.

    Dim nDwel As Integer
    Dim tempDwel As clsSGDwelling
    Dim i As Integer
    Dim ItemOutput As Boolean

    Dim pabuildingname As String

    nDwel = mySGData.NumDwellings
    i = 0
    While i < nDwel
      tempDwel = mySGData.Dwelling(i)
      If tempDwel.ColdArea Then
        i = i + 1
      Else
        ' ItemOutput is reset for every dwelling and then taken from globalOptions.JPADesignerXML,
        ' so the flag passed on follows that option.
        ItemOutput = False
        If globalOptions.JPADesignerXML = True Then
          ItemOutput = True
        End If
        ' Strings.Right keeps the last 20 characters of the name, and a name of 20 characters or
        ' fewer passes through whole; a 30-character name loses its first 10 characters.
        pabuildingname = Strings.Right(tempDwel.Name, 20)
        modPlanAssessorXML.ExportPlanAssessorXML(directorypath, pabuildingname, tempDwel, ItemOutput)
        i += 1
      End If
    End While
  End Sub

  ''' <summary>
  ''' A thin wrapper: which dwellings are written and how the directory is used are decided inside
  ''' modDesignSAPXML.ExportDesignSAPXML.
  ''' </summary>
  Public Sub OutputDesignSAPXMLs(ByVal directoryPath As String)
    Call modDesignSAPXML.ExportDesignSAPXML(directoryPath)
  End Sub

  ''' <summary>
  ''' Follows the same walk as OutputPlanAssessorXMLs, but each dwelling's export sits in its own
  ''' Try. A failure shows a message box and the loop moves on to the next dwelling.
  ''' </summary>
  Public Sub OutputJPADesignerXMLs(ByVal directoryPath As String)

    Dim nDwel As Integer
    Dim tempDwel As clsSGDwelling
    Dim i As Integer
    Dim ItemOutput As Boolean

    Dim pabuildingname As String

    nDwel = mySGData.NumDwellings
    i = 0
    While i < nDwel
      tempDwel = mySGData.Dwelling(i)
      If tempDwel.ColdArea Then
        i = i + 1
      Else
        ItemOutput = False
        ' Here the flag comes from globalOptions.PlanAssessorXML, the reverse of the pairing in
        ' OutputPlanAssessorXMLs.
        If globalOptions.PlanAssessorXML = True Then
          ItemOutput = True
        End If
        Try
          modJPADesignerXML.ExportJPADesignerXML(directoryPath, tempDwel, ItemOutput)
        Catch
          ' This path always shows a message box, even when HideUI is set, unlike the image error
          ' path in ExportToExcel.
          MsgBox("Failed to export JPA Designer XML for dwelling " & tempDwel.Name & ".", MsgBoxStyle.Exclamation, "SAP Geometry Tool")
        End Try
        i = i + 1
      End If
    End While
  End Sub

  ''' <summary>
  ''' Builds a single workbook in memory. For each non-cold dwelling, ExportDwellingDetails adds a
  ''' sheet, and the ByRef FirstDwel flag lets the first dwelling take over the default sheet. An
  ''' optional images sheet may follow each details sheet. The file is saved only after every
  ''' dwelling has been written.
  ''' </summary>
  Public Sub ExportToExcel(ByVal filepath As String)

    Dim myDoc As SpreadsheetLight.SLDocument
    myDoc = New SLDocument
    Dim tempDwel As clsSGDwelling
    Dim i, nDwel As Integer
    Dim FirstDwel As Boolean
    FirstDwel = True
    nDwel = mySGData.NumDwellings
    i = 0
    ' The Finally disposes the document whether or not the save succeeds. An exception from
    ' ExportDwellingDetails or SaveAs still reaches the caller after disposal, and no file is
    ' written in that case.
    Try
    While i < nDwel
      tempDwel = mySGData.Dwelling(i)
      If tempDwel.ColdArea Then
        i = i + 1
      Else
        Call ExportDwellingDetails(myDoc, tempDwel, FirstDwel)
        ' Wireframes are drawn only when bridges are listed individually and the wireframe option
        ' is on. A failure while drawing is reported, but it stops neither the other dwellings nor
        ' the save.
        If globalOptions.SummariseBridges = False AndAlso globalOptions.WireframeImages = True Then
          Try
            Call ExportDwellingImages(myDoc, tempDwel)
          Catch
            ' With HideUI set the message goes to the console, so no dialog blocks a run without a
            ' user interface.
            If HideUI = True Then
              Console.WriteLine("    Failed to add dwelling images to Excel document.")
            Else
              MsgBox("Failed to add dwelling images to Excel document.", MsgBoxStyle.Exclamation, "SAP Geometry Tool")
            End If
          End Try
        End If
        i = i + 1
      End If
    End While
    myDoc.SaveAs(filepath)
    Finally
    myDoc.Dispose()
    End Try
    myDoc = Nothing
  End Sub

  ''' <summary>
  ''' Writes every plotted bridge's end points for eight compass views into blocks of cells from row
  ''' 100 down, then points eight scatter charts at those blocks. Column 2 holds the projected x for
  ''' all bridges. Each bridge type gets its own y column from column 3 onward, so each type becomes
  ''' a separate chart series, and rows that belong to other types stay blank in that column.
  ''' </summary>
  Public Sub ExportDwellingImages(ByRef myDoc As SpreadsheetLight.SLDocument, ByVal myDwel As clsSGDwelling)
    'Writes bridge coordinates to a worksheet and plots wireframe views of the dwelling.


    Dim dwelname As String
    ' The sheet name is the dwelling name plus " Images", which keeps it apart from the details
    ' sheet added under the plain name.
    dwelname = myDwel.Name & " Images"
    myDoc.AddWorksheet(dwelname)
    myDoc.SelectWorksheet(dwelname)
    Dim bdg As Long
    Dim j As Long
    Dim rw As Integer
    Dim lastrw As Integer

    ' Holds forty-four type codes at indices 0 to 43. Their order sets the column order and so the
    ' series order in the charts. Bridges whose type is not in this list are never plotted.
    Dim dwelbridges(43) As Integer
    Dim i, nbrdg As Integer
    i = 0
    'lists all bridge types which should come up
    dwelbridges(0) = 1
    dwelbridges(1) = 2
    dwelbridges(2) = 3
    dwelbridges(3) = 4
    dwelbridges(4) = 5
    dwelbridges(5) = 6
    dwelbridges(6) = 7
    dwelbridges(7) = 8
    dwelbridges(8) = 9
    dwelbridges(9) = 10
    dwelbridges(10) = 11
    dwelbridges(11) = 12
    dwelbridges(12) = 13
    dwelbridges(13) = 14
    dwelbridges(14) = 15
    dwelbridges(15) = 16
    dwelbridges(16) = 17
    dwelbridges(17) = 18
    dwelbridges(18) = 19
    dwelbridges(19) = 20
    dwelbridges(20) = 21
    dwelbridges(21) = 22
    dwelbridges(22) = 23
    dwelbridges(23) = 24
    dwelbridges(24) = 25
    dwelbridges(25) = 41
    dwelbridges(26) = 42
    dwelbridges(27) = 43
    dwelbridges(28) = 44
    dwelbridges(29) = 45
    dwelbridges(30) = 46
    dwelbridges(31) = 47
    dwelbridges(32) = 48
    dwelbridges(33) = 61
    dwelbridges(34) = 62
    dwelbridges(35) = 63
    dwelbridges(36) = 64
    dwelbridges(37) = 65
    dwelbridges(38) = 66
    dwelbridges(39) = 67
    dwelbridges(40) = 68
    dwelbridges(41) = 69
    dwelbridges(42) = 98
    dwelbridges(43) = 99

    ' rw starts at 99. Each bridge advances it by 2, then 1, then 1, so bridges take groups of
    ' four rows with one blank row between them: the first bridge uses rows 101 to 103 and the
    ' second uses rows 105 to 107.
    rw = 99
    'Counts the number of x0 coordinates
    Dim number0 As Integer
    number0 = 0
    ' number0 uses the same filter as the writing loop below, so it equals the number of bridges
    ' actually plotted. Each view block needs 5 + 4 * number0 rows; with 3 bridges the blocks
    ' start at rows 100, 117, 134 and so on.
    nbrdg = myDwel.NumBridges
    For i = 0 To 43
      bdg = dwelbridges(i)
      For j = 0 To nbrdg - 1
        Dim nextbrdg As clsSGBridge
        nextbrdg = myDwel.Bridges(j)
        If nextbrdg.BridgeType = bdg AndAlso nextbrdg.Ignore = False Then
          If nextbrdg.StartPoint IsNot Nothing Then
            number0 = number0 + 1
          End If
        End If
      Next
    Next

    Dim rwstart As Integer
    ' rwstart is incremented before it is first used, so the first bridge type's y values land in
    ' column 3 and each new type moves one column to the right.
    rwstart = 2
    Dim prevbdgtype As Integer
    Dim x1, y1, z0 As Single
    Dim x2, y2, z1 As Single
    ' 9999 is not in the type list, so the first plotted bridge always opens a new column.
    prevbdgtype = 9999
    Dim sqt2 As Single
    ' The diagonal views rotate the plan by 45 degrees and use this factor. For a start point (1,
    ' 0, 0), the northeast x is √2 * (0 − 1) = −1.414, stored as 8998.586 once the 9000 offset is
    ' added.
    sqt2 = Math.Sqrt(2.0)


    For i = 0 To 43
      bdg = dwelbridges(i)
      For j = 0 To nbrdg - 1
        Dim nextbrdg As clsSGBridge
        nextbrdg = myDwel.Bridges(j)
        If nextbrdg.BridgeType = bdg AndAlso nextbrdg.Ignore = False Then
          If nextbrdg.StartPoint IsNot Nothing Then
            ' The outer loop runs one type at a time, so all bridges of a type arrive together,
            ' and comparing with the previous type is enough to detect a change. The type name
            ' goes into the header row of all eight blocks, at 100 + k * (5 + 4 * number0) for k
            ' from 0 to 7.
            If bdg <> prevbdgtype Then
              rwstart = rwstart + 1
              myDoc.SetCellValue(100, rwstart, EnumToStringShortBridgeType(nextbrdg.BridgeType))
              myDoc.SetCellValue(105 + number0 * 4, rwstart, EnumToStringShortBridgeType(nextbrdg.BridgeType))
              myDoc.SetCellValue(110 + 2 * (number0 * 4), rwstart, EnumToStringShortBridgeType(nextbrdg.BridgeType))
              myDoc.SetCellValue(115 + 3 * (number0 * 4), rwstart, EnumToStringShortBridgeType(nextbrdg.BridgeType))
              myDoc.SetCellValue(120 + 4 * (number0 * 4), rwstart, EnumToStringShortBridgeType(nextbrdg.BridgeType))
              myDoc.SetCellValue(125 + 5 * (number0 * 4), rwstart, EnumToStringShortBridgeType(nextbrdg.BridgeType))
              myDoc.SetCellValue(130 + 6 * (number0 * 4), rwstart, EnumToStringShortBridgeType(nextbrdg.BridgeType))
              myDoc.SetCellValue(135 + 7 * (number0 * 4), rwstart, EnumToStringShortBridgeType(nextbrdg.BridgeType))
            End If
            prevbdgtype = bdg
            ' Only StartPoint is checked for Nothing; EndPoint is read without a check.
            x1 = nextbrdg.StartPoint(0)
            y1 = nextbrdg.StartPoint(1)
            z0 = nextbrdg.StartPoint(2)
            x2 = nextbrdg.EndPoint(0)
            y2 = nextbrdg.EndPoint(1)
            z1 = nextbrdg.EndPoint(2)
            ' Each bridge is written as start, end, then start again. A straight-line series
            ' therefore draws the segment and returns, and the following blank row breaks the
            ' line. In the north view, x is −x and y is the height plus a quarter of −y. Every
            ' value is passed through Rnd3 and then offset by 9000, so the point (1, 0, 0) gives
            ' 8999 and 9000 in the north cells.
            rw = rw + 2
            'north x
            myDoc.SetCellValue(rw, 2, Rnd3(-x1) + 9000)
            'north y
            myDoc.SetCellValue(rw, rwstart, Rnd3(-0.25 * y1 + z0) + 9000)
            'northeast x
            myDoc.SetCellValue(rw + 5 + (4 * number0), 2, Rnd3(sqt2 * (y1 - x1)) + 9000)
            'northeast y
            myDoc.SetCellValue(rw + 5 + 4 * number0, rwstart, Rnd3(0.25 * sqt2 * (-x1 - y1) + z0) + 9000)
            'east x
            myDoc.SetCellValue(rw + 2 * (5 + 4 * number0), 2, Rnd3(y1) + 9000)
            'east y
            myDoc.SetCellValue(rw + 2 * (5 + 4 * number0), rwstart, Rnd3(-0.25 * x1 + z0) + 9000)
            'southeast x
            myDoc.SetCellValue(rw + 3 * (5 + 4 * number0), 2, Rnd3(sqt2 * (y1 + x1)) + 9000)
            'southeast y
            myDoc.SetCellValue(rw + 3 * (5 + 4 * number0), rwstart, Rnd3(0.25 * sqt2 * (y1 - x1) + z0) + 9000)
            'south x
            myDoc.SetCellValue(rw + 4 * (5 + 4 * number0), 2, Rnd3(x1) + 9000)
            'south y
            myDoc.SetCellValue(rw + 4 * (5 + 4 * number0), rwstart, Rnd3(0.25 * y1 + z0) + 9000)
            'southwest x
            myDoc.SetCellValue(rw + 5 * (5 + 4 * number0), 2, Rnd3(sqt2 * (x1 - y1)) + 9000)
            'southwest y
            myDoc.SetCellValue(rw + 5 * (5 + 4 * number0), rwstart, Rnd3(0.25 * sqt2 * (y1 + x1) + z0) + 9000)
            'West x
            myDoc.SetCellValue(rw + 6 * (5 + 4 * number0), 2, Rnd3(-y1) + 9000)
            'West y
            myDoc.SetCellValue(rw + 6 * (5 + 4 * number0), rwstart, Rnd3(0.25 * x1 + z0) + 9000)
            'northwest x
            myDoc.SetCellValue(rw + 7 * (5 + 4 * number0), 2, Rnd3(sqt2 * (-y1 - x1)) + 9000)
            'northwest y
            myDoc.SetCellValue(rw + 7 * (5 + 4 * number0), rwstart, Rnd3(0.25 * sqt2 * (x1 - y1) + z0) + 9000)
            ' The end point uses the same eight formulas with x2, y2 and z1, one row below the
            ' start.
            rw = rw + 1
            'north x
            myDoc.SetCellValue(rw, 2, Rnd3(-x2) + 9000)
            'north y
            myDoc.SetCellValue(rw, rwstart, Rnd3(-0.25 * y2 + z1) + 9000)
            'northeast x
            myDoc.SetCellValue(rw + 5 + (4 * number0), 2, Rnd3(sqt2 * (y2 - x2)) + 9000)
            'northeast y
            myDoc.SetCellValue(rw + 5 + 4 * number0, rwstart, Rnd3(0.25 * sqt2 * (-x2 - y2) + z1) + 9000)
            'east x
            myDoc.SetCellValue(rw + 2 * (5 + 4 * number0), 2, Rnd3(y2) + 9000)
            'east y
            myDoc.SetCellValue(rw + 2 * (5 + 4 * number0), rwstart, Rnd3(-0.25 * x2 + z1) + 9000)
            'southeast x
            myDoc.SetCellValue(rw + 3 * (5 + 4 * number0), 2, Rnd3(sqt2 * (y2 + x2)) + 9000)
            'southeast y
            myDoc.SetCellValue(rw + 3 * (5 + 4 * number0), rwstart, Rnd3(0.25 * sqt2 * (y2 - x2) + z1) + 9000)
            'south x
            myDoc.SetCellValue(rw + 4 * (5 + 4 * number0), 2, Rnd3(x2) + 9000)
            'south y
            myDoc.SetCellValue(rw + 4 * (5 + 4 * number0), rwstart, Rnd3(0.25 * y2 + z1) + 9000)
            'southwest x
            myDoc.SetCellValue(rw + 5 * (5 + 4 * number0), 2, Rnd3(sqt2 * (x2 - y2)) + 9000)
            'southwest y
            myDoc.SetCellValue(rw + 5 * (5 + 4 * number0), rwstart, Rnd3(0.25 * sqt2 * (y2 + x2) + z1) + 9000)
            'West x
            myDoc.SetCellValue(rw + 6 * (5 + 4 * number0), 2, Rnd3(-y2) + 9000)
            'West y
            myDoc.SetCellValue(rw + 6 * (5 + 4 * number0), rwstart, Rnd3(0.25 * x2 + z1) + 9000)
            'northwest x
            myDoc.SetCellValue(rw + 7 * (5 + 4 * number0), 2, Rnd3(sqt2 * (-y2 - x2)) + 9000)
            'northwest y
            myDoc.SetCellValue(rw + 7 * (5 + 4 * number0), rwstart, Rnd3(0.25 * sqt2 * (x2 - y2) + z1) + 9000)
            ' The third row repeats the start point. After it, rw is the last row of this bridge
            ' in the north block.
            rw = rw + 1
            'north x
            myDoc.SetCellValue(rw, 2, Rnd3(-x1) + 9000)
            'north y
            myDoc.SetCellValue(rw, rwstart, Rnd3(-0.25 * y1 + z0) + 9000)
            'northeast x
            myDoc.SetCellValue(rw + 5 + (4 * number0), 2, Rnd3(sqt2 * (y1 - x1)) + 9000)
            'northeast y
            myDoc.SetCellValue(rw + 5 + 4 * number0, rwstart, Rnd3(0.25 * sqt2 * (-x1 - y1) + z0) + 9000)
            'east x
            myDoc.SetCellValue(rw + 2 * (5 + 4 * number0), 2, Rnd3(y1) + 9000)
            'east y
            myDoc.SetCellValue(rw + 2 * (5 + 4 * number0), rwstart, Rnd3(-0.25 * x1 + z0) + 9000)
            'southeast x
            myDoc.SetCellValue(rw + 3 * (5 + 4 * number0), 2, Rnd3(sqt2 * (y1 + x1)) + 9000)
            'southeast y
            myDoc.SetCellValue(rw + 3 * (5 + 4 * number0), rwstart, Rnd3(0.25 * sqt2 * (y1 - x1) + z0) + 9000)
            'south x
            myDoc.SetCellValue(rw + 4 * (5 + 4 * number0), 2, Rnd3(x1) + 9000)
            'south y
            myDoc.SetCellValue(rw + 4 * (5 + 4 * number0), rwstart, Rnd3(0.25 * y1 + z0) + 9000)
            'southwest x
            myDoc.SetCellValue(rw + 5 * (5 + 4 * number0), 2, Rnd3(sqt2 * (x1 - y1)) + 9000)
            'southwest y
            myDoc.SetCellValue(rw + 5 * (5 + 4 * number0), rwstart, Rnd3(0.25 * sqt2 * (y1 + x1) + z0) + 9000)
            'West x
            myDoc.SetCellValue(rw + 6 * (5 + 4 * number0), 2, Rnd3(-y1) + 9000)
            'West y
            myDoc.SetCellValue(rw + 6 * (5 + 4 * number0), rwstart, Rnd3(0.25 * x1 + z0) + 9000)
            'northwest x
            myDoc.SetCellValue(rw + 7 * (5 + 4 * number0), 2, Rnd3(sqt2 * (-y1 - x1)) + 9000)
            'northwest y
            myDoc.SetCellValue(rw + 7 * (5 + 4 * number0), rwstart, Rnd3(0.25 * sqt2 * (x1 - y1) + z0) + 9000)
            ' lastrw ends as the final bridge's last north-block row. Each other block's range is
            ' found by adding that block's offset to it.
            lastrw = rw
          End If
        End If
      Next
    Next

    Dim IsoChart As SpreadsheetLight.Charts.SLChart
    Dim ChartTextTitle As SLRstType
    ' Each chart covers its block from the header row to the last data row, and from column 2 to
    ' the last y column. SetChartPosition places the eight charts in a two-by-four grid between
    ' rows 2 and 80, above the data blocks.
    IsoChart = myDoc.CreateChart(100, 2, lastrw, rwstart)
    IsoChart.SetChartType(Charts.SLScatterChartType.ScatterWithStraightLinesAndMarkers)
    IsoChart.SetChartPosition(2, 2, 20, 8)
    ' Blank cells become gaps. This keeps one bridge's segment apart from the next and keeps other
    ' types' rows out of each series.
    IsoChart.ShowEmptyCellsAs = DocumentFormat.OpenXml.Drawing.Charts.DisplayBlanksAsValues.Gap
    ChartTextTitle = myDoc.CreateRstType()
    ChartTextTitle.SetText(myDwel.Name & " - North")
    IsoChart.Title.SetTitle(ChartTextTitle)
    ' CustomFormatChart runs after the title is set, and it turns the title display off.
    Call CustomFormatChart(IsoChart)
    myDoc.InsertChart(IsoChart)
    ' Each later chart shifts both ends of the north range by k * (5 + 4 * number0). With 3
    ' bridges, the northeast chart covers rows 117 to lastrw + 17.
    IsoChart = myDoc.CreateChart(105 + 4 * number0, 2, lastrw + 5 + 4 * number0, rwstart)
    IsoChart.SetChartType(Charts.SLScatterChartType.ScatterWithStraightLinesAndMarkers)
    IsoChart.SetChartPosition(2, 9, 20, 15)
    IsoChart.ShowEmptyCellsAs = DocumentFormat.OpenXml.Drawing.Charts.DisplayBlanksAsValues.Gap
    ChartTextTitle = myDoc.CreateRstType()
    ChartTextTitle.SetText(myDwel.Name & " - North East")
    IsoChart.Title.SetTitle(ChartTextTitle)
    Call CustomFormatChart(IsoChart)
    myDoc.InsertChart(IsoChart)
    IsoChart = myDoc.CreateChart(100 + 2 * (5 + 4 * number0), 2, lastrw + 2 * (5 + 4 * number0), rwstart)
    IsoChart.SetChartType(Charts.SLScatterChartType.ScatterWithStraightLinesAndMarkers)
    IsoChart.SetChartPosition(22, 2, 40, 8)
    IsoChart.ShowEmptyCellsAs = DocumentFormat.OpenXml.Drawing.Charts.DisplayBlanksAsValues.Gap
    ChartTextTitle = myDoc.CreateRstType()
    ChartTextTitle.SetText(myDwel.Name & " - East")
    IsoChart.Title.SetTitle(ChartTextTitle)
    Call CustomFormatChart(IsoChart)
    myDoc.InsertChart(IsoChart)
    IsoChart = myDoc.CreateChart(100 + 3 * (5 + 4 * number0), 2, lastrw + 3 * (5 + 4 * number0), rwstart)
    IsoChart.SetChartType(Charts.SLScatterChartType.ScatterWithStraightLinesAndMarkers)
    IsoChart.SetChartPosition(22, 9, 40, 15)
    IsoChart.ShowEmptyCellsAs = DocumentFormat.OpenXml.Drawing.Charts.DisplayBlanksAsValues.Gap
    ChartTextTitle = myDoc.CreateRstType()
    ChartTextTitle.SetText(myDwel.Name & " - South East")
    IsoChart.Title.SetTitle(ChartTextTitle)
    Call CustomFormatChart(IsoChart)
    myDoc.InsertChart(IsoChart)
    IsoChart = myDoc.CreateChart(100 + 4 * (5 + 4 * number0), 2, lastrw + 4 * (5 + 4 * number0), rwstart)
    IsoChart.SetChartType(Charts.SLScatterChartType.ScatterWithStraightLinesAndMarkers)
    IsoChart.SetChartPosition(42, 2, 60, 8)
    IsoChart.ShowEmptyCellsAs = DocumentFormat.OpenXml.Drawing.Charts.DisplayBlanksAsValues.Gap
    ChartTextTitle = myDoc.CreateRstType()
    ChartTextTitle.SetText(myDwel.Name & " - South")
    IsoChart.Title.SetTitle(ChartTextTitle)
    Call CustomFormatChart(IsoChart)
    myDoc.InsertChart(IsoChart)
    IsoChart = myDoc.CreateChart(100 + 5 * (5 + 4 * number0), 2, lastrw + 5 * (5 + 4 * number0), rwstart)
    IsoChart.SetChartType(Charts.SLScatterChartType.ScatterWithStraightLinesAndMarkers)
    IsoChart.SetChartPosition(42, 9, 60, 15)
    IsoChart.ShowEmptyCellsAs = DocumentFormat.OpenXml.Drawing.Charts.DisplayBlanksAsValues.Gap
    ChartTextTitle = myDoc.CreateRstType()
    ChartTextTitle.SetText(myDwel.Name & " - South West")
    IsoChart.Title.SetTitle(ChartTextTitle)
    Call CustomFormatChart(IsoChart)
    myDoc.InsertChart(IsoChart)
    IsoChart = myDoc.CreateChart(100 + 6 * (5 + 4 * number0), 2, lastrw + 6 * (5 + 4 * number0), rwstart)
    IsoChart.SetChartType(Charts.SLScatterChartType.ScatterWithStraightLinesAndMarkers)
    IsoChart.SetChartPosition(62, 2, 80, 8)
    IsoChart.ShowEmptyCellsAs = DocumentFormat.OpenXml.Drawing.Charts.DisplayBlanksAsValues.Gap
    ChartTextTitle = myDoc.CreateRstType()
    ChartTextTitle.SetText(myDwel.Name & " - West")
    IsoChart.Title.SetTitle(ChartTextTitle)
    Call CustomFormatChart(IsoChart)
    myDoc.InsertChart(IsoChart)
    IsoChart = myDoc.CreateChart(100 + 7 * (5 + 4 * number0), 2, lastrw + 7 * (5 + 4 * number0), rwstart)
    IsoChart.SetChartType(Charts.SLScatterChartType.ScatterWithStraightLinesAndMarkers)
    IsoChart.SetChartPosition(62, 9, 80, 15)
    IsoChart.ShowEmptyCellsAs = DocumentFormat.OpenXml.Drawing.Charts.DisplayBlanksAsValues.Gap
    ChartTextTitle = myDoc.CreateRstType()
    ChartTextTitle.SetText(myDwel.Name & " - North West")
    IsoChart.Title.SetTitle(ChartTextTitle)
    Call CustomFormatChart(IsoChart)
    myDoc.InsertChart(IsoChart)
  End Sub

  ''' <summary>
  ''' Strips the chart down to bare lines, with no title, axes or gridlines. Series 1 to 49 get a
  ''' marker symbol chosen by i Mod 7 from seven shapes, so series 8 repeats the diamond of series
  ''' 1. The 49 series cover the 44 type columns ExportDwellingImages can create.
  ''' </summary>
  Public Sub CustomFormatChart(ByRef myChart As SpreadsheetLight.Charts.SLChart)

    myChart.ShowChartTitle(False)
    myChart.HidePrimaryValueAxis()
    myChart.HidePrimaryTextAxis()
    myChart.PrimaryValueAxis.ShowMajorGridlines = False
    myChart.PrimaryTextAxis.ShowMajorGridlines = False
    Dim i As Integer
    Dim asdo As SpreadsheetLight.Charts.SLDataSeriesOptions
    For i = 1 To 49
      asdo = myChart.GetDataSeriesOptions(i)
      Select Case i Mod 7
        Case 1
          asdo.Marker.Symbol = DocumentFormat.OpenXml.Drawing.Charts.MarkerStyleValues.Diamond
        Case 2
          asdo.Marker.Symbol = DocumentFormat.OpenXml.Drawing.Charts.MarkerStyleValues.Square
        Case 3
          asdo.Marker.Symbol = DocumentFormat.OpenXml.Drawing.Charts.MarkerStyleValues.Triangle
        Case 4
          asdo.Marker.Symbol = DocumentFormat.OpenXml.Drawing.Charts.MarkerStyleValues.X
        Case 5
          asdo.Marker.Symbol = DocumentFormat.OpenXml.Drawing.Charts.MarkerStyleValues.Star
        Case 6
          asdo.Marker.Symbol = DocumentFormat.OpenXml.Drawing.Charts.MarkerStyleValues.Circle
        Case 0
          asdo.Marker.Symbol = DocumentFormat.OpenXml.Drawing.Charts.MarkerStyleValues.Plus
      End Select
      myChart.SetDataSeriesOptions(i, asdo)
    Next i

  End Sub

  ''' <summary>
  ''' Writes one dwelling's sheet in this order: storeys by height, floor area and volume totals,
  ''' the main heat loss elements, the cold-link, party and internal elements, fabric totals,
  ''' thermal bridges, and window details. Derived cells are Excel formulas that refer to rows
  ''' recorded along the way, so editing inputs in the sheet updates the totals. FirstDwelling is
  ''' cleared here, which makes later calls add new sheets instead of renaming.
  ''' </summary>
  Public Sub ExportDwellingDetails(ByRef myDoc As SpreadsheetLight.SLDocument, ByVal myDwel As clsSGDwelling,
                                   ByRef FirstDwelling As Boolean)
    'Exports dwelling details to a worksheet

    Dim rw, StoreyStart, HLStart, HLEnd, BridgeStart, BridgeEnd, OpenStart, OpenEnd As Long

    Dim normalstyle As SpreadsheetLight.SLStyle
    Dim redstyle As SpreadsheetLight.SLStyle
    normalstyle = New SpreadsheetLight.SLStyle
    ' Both styles show three decimals; redstyle only adds a red font, used on cells the code
    ' flags.
    normalstyle.FormatCode = "#,##0.000"
    redstyle = New SpreadsheetLight.SLStyle
    redstyle.FormatCode = "#,##0.000"
    redstyle.SetFontColor(Drawing.Color.Red)

    If FirstDwelling = True Then
      ' The first dwelling reuses the default sheet. Later dwellings get a new sheet, which is
      ' then selected so that the writes below go to it.
      myDoc.RenameWorksheet(SpreadsheetLight.SLDocument.DefaultFirstSheetName, myDwel.Name)
    Else
      myDoc.AddWorksheet(myDwel.Name)
      myDoc.SelectWorksheet(myDwel.Name)
    End If
    FirstDwelling = False
    ' The three-decimal format covers columns 1 to 14 only; column 15, the frame U-value of
    ' windows, falls outside it.
    myDoc.SetColumnStyle(1, 14, normalstyle)

    Dim StyleBoldBorder As SpreadsheetLight.SLStyle
    StyleBoldBorder = New SpreadsheetLight.SLStyle
    StyleBoldBorder.SetFontBold(True)
    myDoc.SetColumnWidth(2, 30)
    myDoc.SetColumnWidth(3, 10, 15)
    myDoc.SetCellValue("B2", "Dwelling Name")
    myDoc.SetCellStyle(2, 2, 3, 2, StyleBoldBorder)
    myDoc.SetCellValue("C2", myDwel.Name)

    myDoc.SetCellValue("B4", "Overall Building Dimensions")
    myDoc.SetCellStyle("B4", StyleBoldBorder)
    myDoc.SetCellValue("B6", "Storey Name")
    myDoc.SetCellValue("C6", "Area (m²)")
    myDoc.SetCellValue("D6", "Av. Height (m)")
    myDoc.SetCellValue("E6", "Volume (m³)")
    myDoc.SetCellStyle(6, 2, 6, 5, StyleBoldBorder)
    rw = 6
    StoreyStart = rw + 1

    Dim NumStoreys, minorderstoreyind, orderstoreyind As Long
    Dim nextstorey, minorderstorey As clsSGStorey
    Dim sumstart, sumend As Long

    NumStoreys = myDwel.NumStoreys
    ' A repeated selection. Each pass scans every storey not yet marked MarkExported, picks the
    ' one with the lowest VerticalIndex, writes it and marks it; the loop ends when a pass finds
    ' none. The comparison is strict, so ties keep the earlier storey in list order. Storeys
    ' already marked before this call are left out, and the marks stay set afterwards.
    Do
      minorderstoreyind = 999999
      minorderstorey = Nothing
      For orderstoreyind = 0 To NumStoreys - 1
        nextstorey = myDwel.Storeys(orderstoreyind)
        If nextstorey.MarkExported = True Then
          'Do nothing
        Else
          If nextstorey.VerticalIndex < minorderstoreyind Then
            minorderstoreyind = nextstorey.VerticalIndex
            minorderstorey = nextstorey
          End If
        End If
      Next orderstoreyind
      If minorderstorey Is Nothing Then
        Exit Do 'Tests for no more storeys at the end.
      Else
        rw = rw + 1
        myDoc.SetCellValue(rw, 2, minorderstorey.Name)
        myDoc.SetCellValue(rw, 3, Rnd3(minorderstorey.FloorArea))
        ' Average height is a formula of volume over area; for example, 125 m³ over 50 m² gives
        ' 2.5 m.
        myDoc.SetCellValue(rw, 4, "=E" & CStr(rw) & "/C" & CStr(rw))
        myDoc.SetCellValue(rw, 5, Rnd3(minorderstorey.Volume))
        minorderstorey.MarkExported = True
        ' sumend ends as the last storey row and closes the SUM ranges below.
        sumend = rw
      End If
    Loop

    rw = rw + 2
    myDoc.SetCellValue(rw, 2, "Dwelling Floor Area (m²)")
    myDoc.SetCellStyle(rw, 2, StyleBoldBorder)
    myDoc.SetCellValue(rw, 3, "=SUM(C" & CStr(StoreyStart) & ":C" & CStr(sumend) & ")")
    ' sumstart keeps the row of the floor area total, which the thermal mass parameter later
    ' divides by.
    sumstart = rw
    rw = rw + 1
    myDoc.SetCellValue(rw, 2, "Dwelling Volume (m³)")
    myDoc.SetCellStyle(rw, 2, StyleBoldBorder)
    myDoc.SetCellValue(rw, 5, "=SUM(E" & CStr(StoreyStart) & ":E" & CStr(sumend) & ")")

    rw = rw + 2
    myDoc.SetCellValue(rw, 2, "Living Areas (m²)")
    myDoc.SetCellStyle(rw, 2, StyleBoldBorder)
    myDoc.SetCellValue(rw, 3, Rnd3(myDwel.LivingAreaArea))
    rw = rw + 1
    myDoc.SetCellValue(rw, 2, "Living Area Fraction")
    myDoc.SetCellStyle(rw, 2, StyleBoldBorder)
    ' rw − 1 is the living area row and rw − 4 is the floor area total. The layout is floor area
    ' at row R, volume at R + 1, a blank row, living area at R + 3 and the fraction at R + 4.
    myDoc.SetCellValue(rw, 3, "=C" & CStr(rw - 1) & "/C" & CStr(rw - 4))

    rw = rw + 2
    myDoc.SetCellValue(rw, 2, "Heat Loss")
    myDoc.SetCellStyle(rw, 2, StyleBoldBorder)

    rw = rw + 2
    myDoc.SetCellValue(rw, 2, "Element")
    myDoc.SetCellValue(rw, 3, "Type")
    myDoc.SetCellValue(rw, 4, "Gross Area (m²)")
    myDoc.SetCellValue(rw, 5, "Openings (m²)")
    myDoc.SetCellValue(rw, 6, "Net Area (m²)")
    myDoc.SetCellValue(rw, 7, "U-value (W/m²K)")
    myDoc.SetCellValue(rw, 8, "A*U (W/K)")
    myDoc.SetCellValue(rw, 9, "κ-value (kJ/m²K)")
    myDoc.SetCellValue(rw, 10, "A*κ (kJ/K)")
    myDoc.SetCellStyle(rw, 2, rw, 10, StyleBoldBorder)
    ' HLStart is the first element row. HLEnd starts at sumend and moves to each element row as it
    ' is written.
    HLStart = rw + 1
    HLEnd = sumend

    Dim NumHL, orderHLind, ordersapHLtype, SAPHLTypes(9) As Integer
    Dim nextHL As clsSGHeatLossElement
    NumHL = myDwel.NumHLElements

    ' Ten types in a fixed order. Each pass scans all elements, so rows come out grouped by type
    ' in this order. Elements of other types appear only in the second table, if their type is
    ' listed there.
    ReDim SAPHLTypes(9)
    SAPHLTypes(0) = sapHeatLossType.SolidDoor
    SAPHLTypes(1) = sapHeatLossType.SemiGlazedDoor
    SAPHLTypes(2) = sapHeatLossType.Window
    SAPHLTypes(3) = sapHeatLossType.RoofWindow
    SAPHLTypes(4) = sapHeatLossType.BasementFloor
    SAPHLTypes(5) = sapHeatLossType.GroundFloor
    SAPHLTypes(6) = sapHeatLossType.ExposedFloor
    SAPHLTypes(7) = sapHeatLossType.BasementWall
    SAPHLTypes(8) = sapHeatLossType.ExternalWall
    SAPHLTypes(9) = sapHeatLossType.Roof

    For ordersapHLtype = 0 To 9

      For orderHLind = 0 To NumHL - 1
        nextHL = myDwel.HLElements(orderHLind)
        If nextHL.HLType = SAPHLTypes(ordersapHLtype) Then
          rw = rw + 1
          myDoc.SetCellValue(rw, 2, nextHL.Name)
          myDoc.SetCellValue(rw, 3, EnumToStringHLType(nextHL.HLType))
          myDoc.SetCellValue(rw, 4, Rnd3(nextHL.GrossArea))
          myDoc.SetCellValue(rw, 5, Rnd3(nextHL.OpeningArea))
          ' Net area is gross area minus openings. The A*U and A*κ columns multiply this net area
          ' in F by G and by I.
          myDoc.SetCellValue(rw, 6, "=D" & CStr(rw) & "-E" & CStr(rw))
          If nextHL.HLType = sapHeatLossType.Window OrElse nextHL.HLType = sapHeatLossType.RoofWindow Then
            ' Window U-values are written as a formula adding 0.04 to the resistance, for example
            ' U 2.0 gives 1 / (0.5 + 0.04) = 1.852. The number is put into the formula text
            ' using the invariant culture.
            myDoc.SetCellValue(rw, 7, "=1/((1/" & Rnd3(nextHL.UValue).ToString(System.Globalization.CultureInfo.InvariantCulture) & ")+0.04)")
          Else
            myDoc.SetCellValue(rw, 7, Rnd3(nextHL.UValue))
          End If
          myDoc.SetCellValue(rw, 8, "=F" & CStr(rw) & "*G" & CStr(rw))
          myDoc.SetCellValue(rw, 9, Rnd3(nextHL.KappaValue))
          myDoc.SetCellValue(rw, 10, "=F" & CStr(rw) & "*I" & CStr(rw))
          ' Roof U-values are shown in red whatever their value.
          If nextHL.HLType = sapHeatLossType.Roof Then
            myDoc.SetCellStyle(rw, 7, redstyle)
          End If
          ' A U-value of exactly −1 turns columns G to J red.
          If nextHL.UValue = -1 Then
            myDoc.SetCellStyle(rw, 7, rw, 10, redstyle)
          End If
          HLEnd = rw
        End If
      Next orderHLind

    Next ordersapHLtype

    rw = rw + 2
    myDoc.SetCellValue(rw, 2, "Total Area of External Elements (m²)")
    myDoc.SetCellStyle(rw, 2, StyleBoldBorder)
    myDoc.SetCellValue(rw, 6, "=SUM(F" & CStr(HLStart) & ":F" & CStr(HLEnd) & ")")

    rw = rw + 1
    ' OpenEnd starts one row above OpenStart, so the later test OpenStart > OpenEnd shows whether
    ' this table received any element.
    OpenStart = rw + 1
    OpenEnd = OpenStart - 1

    ' Nine types for a second table, written directly below the area total with no heading row of
    ' its own.
    Dim NCLSapHLTypes(8) As Integer

    NCLSapHLTypes(0) = sapHeatLossType.ColdLinkFloor
    NCLSapHLTypes(1) = sapHeatLossType.ColdLinkWall
    NCLSapHLTypes(2) = sapHeatLossType.ColdLinkCeiling
    NCLSapHLTypes(3) = sapHeatLossType.PartyWall
    NCLSapHLTypes(4) = sapHeatLossType.PartyFloor
    NCLSapHLTypes(5) = sapHeatLossType.PartyCeiling
    NCLSapHLTypes(6) = sapHeatLossType.InternalWall
    NCLSapHLTypes(7) = sapHeatLossType.InternalFloor
    NCLSapHLTypes(8) = sapHeatLossType.InternalCeiling

    Dim openwriteheaderrow As Long

    Dim OpenStartWriteFlag As Boolean
    OpenStartWriteFlag = False
    Dim ThermalResistancePresent As Boolean
    ThermalResistancePresent = False
    ' openwriteheaderrow becomes the row just above this table's first element. If needed, the
    ' Thermal Resistance heading goes there in column L.
    openwriteheaderrow = -1

    For ordersapHLtype = 0 To 8

      For orderHLind = 0 To NumHL - 1
        nextHL = myDwel.HLElements(orderHLind)
        If nextHL.HLType = NCLSapHLTypes(ordersapHLtype) Then
          If OpenStartWriteFlag = False Then
            OpenStartWriteFlag = True
            openwriteheaderrow = rw
          End If
          rw = rw + 1
          myDoc.SetCellValue(rw, 2, nextHL.Name)
          myDoc.SetCellValue(rw, 3, EnumToStringHLType(nextHL.HLType))
          myDoc.SetCellValue(rw, 4, Rnd3(nextHL.GrossArea))
          myDoc.SetCellValue(rw, 5, Rnd3(nextHL.OpeningArea))
          myDoc.SetCellValue(rw, 6, "=D" & CStr(rw) & "-E" & CStr(rw))
          If nextHL.HLType = sapHeatLossType.ColdLinkFloor OrElse nextHL.HLType = sapHeatLossType.ColdLinkWall OrElse nextHL.HLType = sapHeatLossType.ColdLinkCeiling Then
            ' The cold-link U-value formula adds the resistance in column L. That cell is seeded
            ' with a red 0 for manual entry, and with 0 the formula returns the U-value unchanged.
            ' For example, U 0.5 with L 0.2 gives 1 / (2 + 0.2) = 0.455.
            myDoc.SetCellValue(rw, 7, "=1/((1/" & Rnd3(nextHL.UValue).ToString(System.Globalization.CultureInfo.InvariantCulture) & ")+L" & CStr(rw) & ")")
            myDoc.SetCellValue(rw, 12, 0)
            myDoc.SetCellStyle(rw, 12, redstyle)
            ThermalResistancePresent = True
          ElseIf nextHL.HLType = sapHeatLossType.Roof Then
            myDoc.SetCellValue(rw, 7, 0)
            myDoc.SetCellStyle(rw, 7, redstyle)
          Else
            ' Party and internal elements get a U of 0. They add no heat loss, but their κ still
            ' counts towards heat capacity.
            myDoc.SetCellValue(rw, 7, 0)
          End If
          myDoc.SetCellValue(rw, 8, "=F" & CStr(rw) & "*G" & CStr(rw))
          myDoc.SetCellValue(rw, 9, Rnd3(nextHL.KappaValue))

          myDoc.SetCellValue(rw, 10, "=F" & CStr(rw) & "*I" & CStr(rw))
          If nextHL.KappaValue = -1 Then
            myDoc.SetCellStyle(rw, 9, rw, 10, redstyle)
          End If

          OpenEnd = rw
        End If
      Next orderHLind
    Next ordersapHLtype
    If ThermalResistancePresent = True Then
      myDoc.SetCellValue(openwriteheaderrow, 12, "Thermal Resistance")
      myDoc.SetCellStyle(openwriteheaderrow, 12, StyleBoldBorder)
    End If

    ' With an empty table, rw is still on the blank row after the area total and moves one row.
    ' Otherwise it is on the last element and moves two rows, leaving a blank row.
    If OpenStart > OpenEnd Then
      rw = rw + 1
    Else
      rw = rw + 2
    End If
    myDoc.SetCellValue(rw, 2, "Fabric Heat Loss (W/K)")
    myDoc.SetCellValue(rw + 1, 2, "Heat Capacity (kJ/K)")
    myDoc.SetCellValue(rw + 2, 2, "Thermal Mass Parameter (kJ/m²K)")
    myDoc.SetCellStyle(rw, 2, rw + 2, 2, StyleBoldBorder)

    ' The second range is added only when it holds rows, so an empty table never places an
    ' inverted range in the formula.
    If OpenStart > OpenEnd Then
      myDoc.SetCellValue(rw, 8, "=SUM(H" & CStr(HLStart) & ":H" & CStr(HLEnd) & ")")
      myDoc.SetCellValue(rw + 1, 10, "=SUM(J" & CStr(HLStart) & ":J" & CStr(HLEnd) & ")")
    Else
      myDoc.SetCellValue(rw, 8, "=SUM(H" & CStr(HLStart) & ":H" & CStr(HLEnd) & ")+SUM(H" & CStr(OpenStart) &
              ":H" & CStr(OpenEnd) & ")")
      myDoc.SetCellValue(rw + 1, 10, "=SUM(J" & CStr(HLStart) & ":J" & CStr(HLEnd) & ")+SUM(J" & CStr(OpenStart) &
              ":J" & CStr(OpenEnd) & ")")
    End If
    ' The thermal mass parameter is heat capacity over the floor area total; for example, 25000
    ' kJ/K over 100 m² gives 250 kJ/m²K.
    myDoc.SetCellValue(rw + 2, 9, "=J" & CStr(rw + 1) & "/C" & CStr(sumstart))

    Dim FabricHeatLossRow As Long
    FabricHeatLossRow = rw
    ' BridgeStart first marks the title row, two rows below the thermal mass parameter. It is
    ' reused below for the first bridge data row.
    BridgeStart = rw + 4
    If globalOptions.SummariseBridges = True Then
      myDoc.SetCellValue(BridgeStart, 2, "Thermal Bridges (Summarised)")
    Else
      myDoc.SetCellValue(BridgeStart, 2, "Thermal Bridges")
    End If

    myDoc.SetCellStyle(BridgeStart, 2, StyleBoldBorder)

    rw = rw + 5
    myDoc.SetCellValue(rw, 2, "Location")
    myDoc.SetCellValue(rw, 3, "Type")
    myDoc.SetCellStyle(rw, 2, rw, 3, StyleBoldBorder)
    myDoc.SetCellValue(rw, 6, "Length (m)")
    myDoc.SetCellValue(rw, 7, "Ψ (W/mK)")
    myDoc.SetCellValue(rw, 8, "L*Ψ (W/K)")
    myDoc.SetCellStyle(rw, 6, rw, 8, StyleBoldBorder)
    BridgeStart = rw + 1
    ' BridgeEnd starts at the first data row, so with no bridges the total sums a single blank row
    ' and gives 0.
    BridgeEnd = BridgeStart

    Dim NumBridges, b As Long
    Dim tempbridge As clsSGBridge
    NumBridges = myDwel.NumBridges
    For b = 0 To NumBridges - 1
      tempbridge = myDwel.Bridges(b)
      If tempbridge.Ignore = True Then
        'Do nothing
      Else
        ' Types 0, 91, 98 and 99 get no row in this table; types 98 and 99 are still plotted on
        ' the images sheet.
        Select Case tempbridge.BridgeType
          Case 0 'Do nothing
          Case 91
          Case 98
          Case 99
          Case Else ' do all the usual processing
            rw = rw + 1
            myDoc.SetCellValue(rw, 2, tempbridge.Description)
            myDoc.SetCellValue(rw, 3, EnumToStringBridgeType(tempbridge.BridgeType))
            myDoc.SetCellValue(rw, 6, Rnd3(tempbridge.Length))
            ' Ψ is looked up from the bridge type alone through EnumToValueBridgePSI, not read
            ' from the bridge object.
            myDoc.SetCellValue(rw, 7, EnumToValueBridgePSI(tempbridge.BridgeType))
            myDoc.SetCellValue(rw, 8, "= F" & CStr(rw) & "*G" & CStr(rw))
            ' Extra details go in column J, and only when bridges are listed individually.
            If globalOptions.SummariseBridges = False AndAlso globalOptions.ExtraBridgingInfo = True Then
              myDoc.SetCellValue(rw, 10, tempbridge.ExtraDetails)
            End If
            BridgeEnd = rw
        End Select
      End If
    Next b
    rw = rw + 2
    myDoc.SetCellValue(rw, 2, "Total Thermal Bridge Loss (W/K)")
    myDoc.SetCellStyle(rw, 2, StyleBoldBorder)
    myDoc.SetCellValue(rw, 8, "=SUM(H" & CStr(BridgeStart) & ":H" & CStr(BridgeEnd) & ")")
    rw = rw + 2
    myDoc.SetCellValue(rw, 2, "Total Heat Loss (W/K)")
    myDoc.SetCellStyle(rw, 2, StyleBoldBorder)
    ' Total heat loss adds the fabric heat loss cell to the bridge total written two rows above.
    myDoc.SetCellValue(rw, 8, "=H" & CStr(FabricHeatLossRow) & "+H" & CStr(rw - 2))

    Dim NumWin As Long
    NumWin = myDwel.WindowDetails.Count
    ' The window section is written only when WindowDetails has entries.
    If NumWin > 0 Then
      rw = rw + 2
      myDoc.SetCellValue(rw, 2, "Window Details")
      myDoc.SetCellStyle(rw, 2, StyleBoldBorder)
      rw = rw + 1
      myDoc.SetCellValue(rw, 2, "Name")
      myDoc.SetCellValue(rw, 3, "Type")
      myDoc.SetCellValue(rw, 4, "Orientation (°)")
      myDoc.SetCellValue(rw, 6, "Inclination (°)")
      myDoc.SetCellValue(rw, 7, "Total Area (m²)")
      myDoc.SetCellValue(rw, 8, "Width (m)")
      myDoc.SetCellValue(rw, 9, "Height (m)")
      myDoc.SetCellValue(rw, 10, "Pane Construction")
      myDoc.SetCellValue(rw, 11, "Frame Construction")
      myDoc.SetCellValue(rw, 12, "Fraction Pane")
      myDoc.SetCellValue(rw, 13, "Pane U-Value (W/m²K)")
      myDoc.SetCellValue(rw, 14, "Pane g-Value")
      myDoc.SetCellValue(rw, 15, "Frame U-value (W/m²K)")
      myDoc.SetCellStyle(rw, 2, rw, 15, StyleBoldBorder)
      Dim winind As Long
      winind = 1
      Dim tempwin As clsWindowDetails
      Do Until winind > NumWin
        tempwin = myDwel.WindowDetails.Item(winind) 'Collection starts from 1.
        rw = rw + 1
        myDoc.SetCellValue(rw, 2, tempwin.Name)
        If tempwin.IsDoor Then
          myDoc.SetCellValue(rw, 3, "Door")
        Else
          myDoc.SetCellValue(rw, 3, "Window")
        End If
        myDoc.SetCellValue(rw, 4, Rnd3(tempwin.Orientation))
        ' Column 5 has no heading; it holds the compass text from CompassFromOrient beside the
        ' orientation in degrees.
        myDoc.SetCellValue(rw, 5, CompassFromOrient(tempwin.Orientation))
        myDoc.SetCellValue(rw, 6, Rnd3(tempwin.Inclination))
        myDoc.SetCellValue(rw, 7, Rnd3(tempwin.TotalArea))
        myDoc.SetCellValue(rw, 8, Rnd3(tempwin.Width))
        myDoc.SetCellValue(rw, 9, Rnd3(tempwin.Height))
        myDoc.SetCellValue(rw, 10, tempwin.PaneConstructionName)
        myDoc.SetCellValue(rw, 11, tempwin.FrameConstructionName)
        myDoc.SetCellValue(rw, 12, Rnd3(tempwin.FractionPane))
        ' Pane and frame U-values use the same added 0.04 resistance as windows in the heat loss
        ' table.
        myDoc.SetCellValue(rw, 13, "=1/((1/" & Rnd3(tempwin.PaneUValue).ToString(System.Globalization.CultureInfo.InvariantCulture) & ")+0.04)")
        myDoc.SetCellValue(rw, 14, Rnd3(tempwin.GValue))
        myDoc.SetCellValue(rw, 15, "=1/((1/" & Rnd3(tempwin.FrameUValue).ToString(System.Globalization.CultureInfo.InvariantCulture) & ")+0.04)")
        ' Only the exact string "N/A" flags the pane or frame cells in red.
        If tempwin.PaneConstructionName = "N/A" Then
          myDoc.SetCellStyle(rw, 10, redstyle)
          myDoc.SetCellStyle(rw, 13, redstyle)
          myDoc.SetCellStyle(rw, 14, redstyle)
        End If
        If tempwin.FrameConstructionName = "N/A" Then
          myDoc.SetCellStyle(rw, 11, redstyle)
          myDoc.SetCellStyle(rw, 15, redstyle)
        End If
        winind = winind + 1
      Loop
    End If

  End Sub

  ''' <summary>
  ''' Overwrites any existing file with LogString, since append is False, using the platform's
  ''' default encoding. Close writes out the text and releases the file, and the Dispose after it
  ''' has nothing left to release.
  ''' </summary>
  Public Sub WriteExportLogFile(ByVal FilePath As String, ByVal LogString As String)
    Dim asdw As StreamWriter
    asdw = New StreamWriter(FilePath, False, System.Text.Encoding.Default)
    asdw.Write(LogString)
    asdw.Close()
    asdw.Dispose()
  End Sub

End Module
