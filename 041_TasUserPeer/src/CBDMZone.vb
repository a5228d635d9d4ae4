' Stores one zone's lux results at sample points, keyed by sample day and hour 1–24, and reads and
' writes them in an .xlsx workbook through SpreadsheetLight. The constructor creates an empty
' entry for every day and hour pair, setSamplePointResults fills them, and StartHour, EndHour and
' Save read them back. Save writes a FileInfo sheet of key/value rows, then a Coordinates sheet, a
' Diffuse sheet and one "Day N" sheet per sample day. Load reverses this: it returns a new
' WizardData built from the FileInfo rows and, along the way, overwrites this zone's name, GUID,
' coordinates, diffuse values and sample results. Subclasses supply InterpolateValues.
Imports System.Xml.Serialization

Public MustInherit Class CBDMZone
    Private nameField As String = ""

    Private guidField As String = ""

    ''' <summary>
    ''' Drives both the constructor and Save's day sheets; Load never changes it, so a day read from
    ''' a file that is not in this array gets results but no sheet on the next Save.
    ''' </summary>
    Protected sampleDaysArray() As Integer

    Private Const fileVersion As Integer = 2
    ''' <summary>
    ''' Each value holds one lux per sample point. Nothing means the pair has not been set yet,
    ''' while readDays stores an empty array for an hour column with no cells.
    ''' </summary>
    Protected SamplePointResults As New Dictionary(Of DayHour, Double())

    Dim _GroundLux As Double
    Public Property GroundLux() As Double
        Get
            Return _GroundLux
        End Get
        Set(ByVal Value As Double)
            _GroundLux = Value
        End Set
    End Property


    Public MustOverride Sub InterpolateValues()


    ''' <summary>
    ''' Pre-creates a Nothing entry for hours 1 to 24 of each sample day, so two days give 48 keys,
    ''' all present before any results arrive.
    ''' </summary>
    Public Sub New(ByVal SampleDays() As Integer)
        sampleDaysArray = SampleDays
        For Each day In SampleDays
            For hour As Integer = 1 To 24
                SamplePointResults.Add(New DayHour(day, hour), Nothing)
            Next
        Next

    End Sub

    ''' <summary>
    ''' Returns Nothing for a pair that exists but has not been set yet; for a pair missing from the
    ''' dictionary the indexer throws KeyNotFoundException.
    ''' </summary>
    Public Function getSamplePointResults(ByVal day As Integer, ByVal hour As Integer) As Double()
        Return SamplePointResults(New DayHour(day, hour))
    End Function

    Public Sub setSamplePointResults(ByVal day As Integer, ByVal hour As Integer, luxArray As Double())
        ' Indexer assignment adds the key if it is absent, which is how readDays can store days
        ' outside sampleDaysArray.
        SamplePointResults(New DayHour(day, hour)) = luxArray
    End Sub


End Class

Partial Public MustInherit Class CBDMZone
    Public Overrides Function ToString() As String
        Return Name
    End Function

    Public Property Name() As String
        Get
            Return Me.nameField
        End Get
        Set(value As String)
            Me.nameField = value
        End Set
    End Property

    Public Property GUID() As String
        Get
            Return Me.guidField
        End Get
        Set(value As String)
            Me.guidField = value
        End Set
    End Property

    Protected diffuseField() As Double
    Public Property Diffuse() As Array
        Get
            Return Me.diffuseField
        End Get
        Set(value As Array)
            Me.diffuseField = value
        End Set
    End Property

    ''' <summary>
    ''' Starts as three inner slots that are each Nothing; Save reads every inner array's Length, so
    ''' all of them must be assigned before saving.
    ''' </summary>
    Protected coordinatesField As Double()() = New Double(2)() {}
    Public Property Coordinates() As Double()()
        Get
            Return Me.coordinatesField
        End Get
        Set(value As Double()())
            Me.coordinatesField = value
        End Set
    End Property

    Protected totalHoursField As Integer = 0
    Public Property totalHours() As Integer
        Get
            Return Me.totalHoursField
        End Get
        Set(value As Integer)
            Me.totalHoursField = value
        End Set
    End Property

    ''' <summary>
    ''' Walks the entries in the dictionary's enumeration order and returns the hour of the first
    ''' one with a non-empty array, or -1 if none has values. Only the hour is returned, not the
    ''' day; e.g. if hours 1–6 of the first day are Nothing and hour 7 has values, the result is 7.
    ''' </summary>
    Public ReadOnly Property StartHour() As Integer
        Get
            'The first direct hour starts at 1 (not 0)
            Dim kvpList As List(Of KeyValuePair(Of DayHour, Double())) = SamplePointResults.ToList
            For i As Integer = 0 To SamplePointResults.Count - 1
                Dim kvp As KeyValuePair(Of DayHour, Double()) = kvpList.Item(i)

                If kvp.Value IsNot Nothing AndAlso kvp.Value.Length > 0 Then
                    Return kvp.Key.Hour
                End If
            Next
            Return -1
        End Get

    End Property

    ''' <summary>
    ''' Same scan as StartHour but from the last entry backwards, so it returns the hour of the last
    ''' entry with a non-empty array, or -1.
    ''' </summary>
    Public ReadOnly Property EndHour() As Integer
        Get
            'the last hour starts at 1 
            Dim kvpList As List(Of KeyValuePair(Of DayHour, Double())) = SamplePointResults.ToList
            For i As Integer = SamplePointResults.Count - 1 To 0 Step -1
                Dim kvp As KeyValuePair(Of DayHour, Double()) = kvpList.Item(i)

                If kvp.Value IsNot Nothing AndAlso kvp.Value.Length > 0 Then
                    Return kvp.Key.Hour
                End If
            Next
            Return -1
        End Get

    End Property

    ''' <summary>
    ''' Clamps negatives to zero: -3.2 gives 0 and 5 gives 5.
    ''' </summary>
    Protected Shared Function posPart(ByVal inVal As Double) As Double
        If inVal < 0 Then
            Return 0
        Else
            Return inVal
        End If
    End Function

#Region "save & load"


    ''' <summary>
    ''' diffuseField must be set before this runs, because the For Each over it throws on Nothing.
    ''' </summary>
    Public Sub Save(FilePath As String, wzdData As WizardData)
        'For this file version, output .xlsx files from SpreadsheetLight
        '   FileInfo sheet: Dump everyting into here depending on row
        '   Coords     sheet: Dump the coordinates here
        '   Results     : Dump the results here
        Using sldoc As New SpreadsheetLight.SLDocument
            'First sheet is file information sheet
            sldoc.RenameWorksheet(sldoc.GetCurrentWorksheetName(), "FileInfo")
            ' Each writeInfo call writes key in column 1 and value in column 2 of this row, then
            ' advances it through ByRef, so the 15 keys land in rows 1–15.
            Dim rowCnt As Integer = 1
            writeInfo(sldoc, rowCnt, "FileVersion", fileVersion)
            writeInfo(sldoc, rowCnt, "DateCreated", Date.Now)
            writeInfo(sldoc, rowCnt, "Zone Name", Name)
            writeInfo(sldoc, rowCnt, "Zone GUID", GUID)
            writeInfo(sldoc, rowCnt, "Weather Name", wzdData.Weather.Name)
            writeInfo(sldoc, rowCnt, "Weather Long", wzdData.Weather.Longitude)
            writeInfo(sldoc, rowCnt, "Weather Lat", wzdData.Weather.Latitude)
            writeInfo(sldoc, rowCnt, "Daylight Accuracy", wzdData.DaylightSettings.Accuracy)
            writeInfo(sldoc, rowCnt, "Daylight WPH", wzdData.DaylightSettings.fGridHeight)
            writeInfo(sldoc, rowCnt, "Daylight Margin", wzdData.DaylightSettings.fGridMargin)
            writeInfo(sldoc, rowCnt, "Daylight GridSize", wzdData.DaylightSettings.fGridSize)
            writeInfo(sldoc, rowCnt, "Daylight OmitExternal", wzdData.DaylightSettings.bOmitExternalSurfaces)
            writeInfo(sldoc, rowCnt, "Timestep in Minutes", wzdData.InterpolationIntervalMinutes)
            writeInfo(sldoc, rowCnt, "DirectMap", wzdData.MapDirectEff)
            writeInfo(sldoc, rowCnt, "DiffuseMap", wzdData.MapDiffuseEff)

            sldoc.AddWorksheet("Coordinates")
            ' Coordinate array i becomes column i + 1, with its values running down rows 1, 2, …;
            ' readCoordinates reads the sheet back column by column.
            For i As Integer = 0 To Coordinates.Length - 1
                For j As Integer = 0 To Coordinates(i).Length - 1
                    sldoc.SetCellValue(j + 1, i + 1, Coordinates(i)(j))
                Next
            Next

            sldoc.AddWorksheet("Diffuse")
            Dim colCnt As Integer = 1
            ' Values go down column 1, one per row, which matches what readDays expects for the
            ' Diffuse sheet.
            For Each d As Double In diffuseField
                sldoc.SetCellValue(colCnt, 1, d)
                colCnt += 1
            Next


            'Next sheets are the values.
            For Each day In sampleDaysArray
                ' The "Day " prefix is what readDays uses to recognise this sheet and parse the
                ' day number.
                sldoc.AddWorksheet("Day " & day.ToString)

                For hour As Integer = 1 To 24
                    colCnt = 1
                    ' An hour whose entry is still Nothing leaves its column empty, and Load turns
                    ' that empty column into an empty array.
                    If SamplePointResults.Item(New DayHour(day, hour)) IsNot Nothing Then
                        For Each lux As Double In SamplePointResults(New DayHour(day, hour))
                            sldoc.SetCellValue(colCnt, hour, lux)
                            colCnt += 1
                        Next
                    End If
                Next

            Next
            sldoc.SaveAs(FilePath)
        End Using
    End Sub


    ''' <summary>
    ''' Keys are located by searching column 1, so row order in FileInfo does not matter. A missing
    ''' key throws, except for the three keys that are read with a default value.
    ''' </summary>
    Public Function Load(Stream As IO.Stream) As WizardData
        Using sldoc As New SpreadsheetLight.SLDocument(Stream)
            sldoc.SelectWorksheet("FileInfo")
            'Read FileInfo first.
            Dim toReturn As New WizardData
            ' Keys are searched only in rows 1–20; Save writes 15 rows, so they all fall within
            ' range.
            Dim maxRows As Integer = 20

            Dim v As Integer = 2

            readInfo(sldoc, "FileVersion", v, maxRows)

            readInfoStr(sldoc, "Zone Name", Name, maxRows)
            readInfoStr(sldoc, "Zone GUID", GUID, maxRows)

            readInfoStr(sldoc, "Weather Name", toReturn.Weather.Name, maxRows)
            readInfo(sldoc, "Weather Long", toReturn.Weather.Longitude, maxRows)
            readInfo(sldoc, "Weather Lat", toReturn.Weather.Latitude, maxRows)

            ' Files without these rows load as 60 minutes, 145 and 155 instead of failing.
            readInfo(sldoc, "Timestep in Minutes", toReturn.InterpolationIntervalMinutes, maxRows, 60)
            readInfo(sldoc, "DirectMap", toReturn.MapDirectEff, maxRows, 145)
            readInfo(sldoc, "DiffuseMap", toReturn.MapDiffuseEff, maxRows, 155)

            Dim accuracy As Integer
            readInfo(sldoc, "Daylight Accuracy", accuracy, maxRows)
            toReturn.DaylightSettings.Accuracy = accuracy

            readInfo(sldoc, "Daylight WPH", toReturn.DaylightSettings.fGridHeight, maxRows)
            readInfo(sldoc, "Daylight Margin", toReturn.DaylightSettings.fGridMargin, maxRows)
            readInfo(sldoc, "Daylight GridSize", toReturn.DaylightSettings.fGridSize, maxRows)
            readInfo(sldoc, "Daylight OmitExternal", toReturn.DaylightSettings.bOmitExternalSurfaces, maxRows)

            'Next, named ranges/tabs ("Day 15", "Coordinates", etc)
            coordinatesField = readCoordinates(sldoc)
            ' Each helper selects its own sheet, so the current sheet after this call is whatever
            ' sheet readDays selected last.
            readDays(sldoc)

            Return toReturn
        End Using
    End Function

    ''' <summary>
    ''' Writes the name in column 1 and the value in column 2, then moves currentRow to the next
    ''' row; the four overloads differ only in how they write the value.
    ''' </summary>
    Private Sub writeInfo(doc As SpreadsheetLight.SLDocument, ByRef currentRow As Integer, name As String, value As String)
        doc.SetCellValue(currentRow, 1, name)
        doc.SetCellValue(currentRow, 2, value)
        currentRow += 1
    End Sub

    Private Sub writeInfo(doc As SpreadsheetLight.SLDocument, ByRef currentRow As Integer, name As String, value As Single)
        doc.SetCellValue(currentRow, 1, name)
        ' Invariant culture keeps '.' as the decimal separator in the numeric text, whatever the
        ' machine's locale.
        doc.SetCellValueNumeric(currentRow, 2, value.ToString(System.Globalization.CultureInfo.InvariantCulture))
        currentRow += 1
    End Sub

    Private Sub writeInfo(doc As SpreadsheetLight.SLDocument, ByRef currentRow As Integer, name As String, value As Double)
        doc.SetCellValue(currentRow, 1, name)
        doc.SetCellValueNumeric(currentRow, 2, value.ToString(System.Globalization.CultureInfo.InvariantCulture))
        currentRow += 1
    End Sub
    Private Sub writeInfo(doc As SpreadsheetLight.SLDocument, ByRef currentRow As Integer, name As String, value As Boolean)
        doc.SetCellValue(currentRow, 1, name)
        doc.SetCellValue(currentRow, 2, value)
        currentRow += 1
    End Sub
    ''' <summary>
    ''' Returns the column-2 text of the first row among 1..MaxRowsToSearch whose column-1 text
    ''' equals key, and otherwise throws.
    ''' </summary>
    Private Sub readInfoStr(doc As SpreadsheetLight.SLDocument, key As String, ByRef value As String, MaxRowsToSearch As Integer)

        For rowCnt As Integer = 1 To MaxRowsToSearch
            If doc.GetCellValueAsString(rowCnt, 1) = key Then
                value = doc.GetCellValueAsString(rowCnt, 2)
                Return
            End If
        Next
        Throw New Exception("Key not found in file: " & key)

    End Sub

    Private Sub readInfo(doc As SpreadsheetLight.SLDocument, key As String, ByRef value As Integer, MaxRowsToSearch As Integer)

        For rowCnt As Integer = 1 To MaxRowsToSearch
            If doc.GetCellValueAsString(rowCnt, 1) = key Then
                value = doc.GetCellValueAsInt32(rowCnt, 2)
                Return
            End If
        Next
        Throw New Exception("Key not found in file: " & key)

    End Sub
    ''' <summary>
    ''' Any exception from the lookup, including a missing key, is swallowed and replaced by
    ''' defaultValue.
    ''' </summary>
    Private Sub readInfo(doc As SpreadsheetLight.SLDocument, key As String, ByRef value As Integer, MaxRowsToSearch As Integer, defaultValue As Integer)
        Try

            readInfo(doc, key, value, MaxRowsToSearch)
        Catch ex As Exception
            value = defaultValue
        End Try

    End Sub

    Private Sub readInfo(doc As SpreadsheetLight.SLDocument, key As String, ByRef value As Double, MaxRowsToSearch As Integer)

        For rowCnt As Integer = 1 To MaxRowsToSearch
            If doc.GetCellValueAsString(rowCnt, 1) = key Then
                value = doc.GetCellValueAsDouble(rowCnt, 2)
                Return
            End If
        Next
        Throw New Exception("Key not found in file: " & key)

    End Sub

    Private Sub readInfo(doc As SpreadsheetLight.SLDocument, key As String, ByRef value As Single, MaxRowsToSearch As Integer)

        For rowCnt As Integer = 1 To MaxRowsToSearch
            If doc.GetCellValueAsString(rowCnt, 1) = key Then
                ' The cell is read as Double and narrowed to Single on assignment.
                value = doc.GetCellValueAsDouble(rowCnt, 2)
                Return
            End If
        Next
        Throw New Exception("Key not found in file: " & key)

    End Sub

    Private Sub readInfo(doc As SpreadsheetLight.SLDocument, key As String, ByRef value As Boolean, MaxRowsToSearch As Integer)

        For rowCnt As Integer = 1 To MaxRowsToSearch
            If doc.GetCellValueAsString(rowCnt, 1) = key Then
                value = doc.GetCellValueAsBoolean(rowCnt, 2)
                Return
            End If
        Next
        Throw New Exception("Key not found in file: " & key)

    End Sub

    ''' <summary>
    ''' Rebuilds the Coordinates array by reading the sheet column by column, one column per array.
    ''' For example, three columns of four values return three arrays of four.
    ''' </summary>
    Private Function readCoordinates(doc As SpreadsheetLight.SLDocument) As Double()()
        doc.SelectWorksheet("Coordinates")
        Dim toRet As New List(Of Double())

        Dim colCnt As Integer = 1
        Dim rowCnt As Integer = 1
        While doc.GetCellValueAsString(1, rowCnt) Is Nothing = False
            colCnt = 1
            Dim Coordinate As New List(Of Double)
            ' GetCellValueAsString's first argument is the row, so this walks down column rowCnt
            ' until an empty cell.
            While doc.GetCellValueAsString(colCnt, rowCnt) <> ""
                Coordinate.Add(doc.GetCellValueAsDouble(colCnt, rowCnt))
                colCnt += 1
            End While

            toRet.Add(Coordinate.ToArray)
            rowCnt += 1

            ' Stops at the first column whose row-1 cell is empty.
            If doc.GetCellValueAsString(1, rowCnt) = "" Then Exit While
        End While


        Return toRet.ToArray
    End Function


    ''' <summary>
    ''' Day sheets fill SamplePointResults and the Diffuse sheet fills diffuseField; any other
    ''' sheet, such as FileInfo or Coordinates, is ignored.
    ''' </summary>
    Private Sub readDays(doc As SpreadsheetLight.SLDocument)
        For Each sheetName As String In doc.GetSheetNames
            If sheetName.Contains("Day") Then
                ' "Day 15" gives the substring " 15", and Integer.Parse accepts the leading space,
                ' giving 15.
                Dim day As Integer = Integer.Parse(sheetName.Substring(3, sheetName.Length - 3))
                doc.SelectWorksheet(sheetName)

                For hour As Integer = 1 To 24
                    Dim luxvalues As New List(Of Double)
                    Dim valcnt As Integer = 1
                    ' Reads down the hour's column until the first empty cell; an empty column
                    ' gives an empty array, not Nothing.
                    While doc.GetCellValueAsString(valcnt, hour) <> ""
                        luxvalues.Add(doc.GetCellValueAsDouble(valcnt, hour))
                        valcnt += 1
                    End While

                    setSamplePointResults(day, hour, luxvalues.ToArray)

                Next
            ElseIf sheetName.Contains("Diffuse") Then
                'Diffuse data is stored on its own sheet
                doc.SelectWorksheet("Diffuse")
                Dim luxvalues As New List(Of Double)

                Dim rowcnt As Integer = 1
                ' Reads down column 1 until the first empty cell, mirroring Save's layout.
                While doc.GetCellValueAsString(rowcnt, 1) <> ""
                    luxvalues.Add(doc.GetCellValueAsDouble(rowcnt, 1))
                    rowcnt += 1
                End While

                diffuseField = luxvalues.ToArray
            End If
        Next

    End Sub

#End Region

End Class
