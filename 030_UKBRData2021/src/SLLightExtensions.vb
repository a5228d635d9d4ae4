' Adds SLDocument helpers: one writes a cell as a number when its text parses, and one searches
' the sheet for a cell containing given text, returning an ExcelCellReference. A mapping from
' FileVersionEnum to labels sits alongside them. The search builds its exclusion list from the
' full and short strings of APDType and DaylightControlType.
Imports SpreadsheetLight

Module SLLightExtensions

    ''' <summary>
    ''' Text that Double.TryParse accepts under the current culture becomes a numeric cell; anything
    ''' else, including empty or null, is written as text.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Sub WriteNumericIfNumeric(doc As SLDocument, row As Integer, column As Integer, value As String)
        Dim f As Double
        If Double.TryParse(value, f) Then
            doc.SetCellValue(row, column, f)
        Else
            doc.SetCellValue(row, column, value)
        End If
    End Sub

    ''' <summary>
    ''' Scans row by row from row 0, column 0 and returns the first cell whose text contains text
    ''' but is not exactly an excluded enum label. A row ends once ten empty cells have been read in
    ''' it, and the search returns Nothing after more than ten rows whose first ten cells were all
    ''' empty.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function LocateCell(doc As SpreadsheetLight.SLDocument, text As String) As ExcelCellReference
        Dim check As Integer = 0
        Dim iteration As Integer = 0
        Dim row As Integer = 0
        Dim column As Integer = 0

        ' Exclusion is by exact match, so a cell whose whole value equals an APDType or
        ' DaylightControlType label is skipped even though it contains text.
        Dim nocells As New List(Of String)
        For Each o As APDType In [Enum].GetValues(GetType(APDType))
            nocells.Add(o.ToFullString)
            nocells.Add(o.ToShortString)
        Next

        For Each o As DaylightControlType In [Enum].GetValues(GetType(DaylightControlType))
            nocells.Add(o.ToFullString)
            nocells.Add(o.ToShortString)
        Next

        While (True)
            Dim currentvalue As String
            currentvalue = doc.GetCellValueAsString(row, column)
            If String.IsNullOrEmpty(currentvalue) Then
                iteration += 1
            End If
            If String.IsNullOrEmpty(currentvalue) Then
            ElseIf currentvalue.Contains(text) AndAlso nocells.Contains(currentvalue) = False Then
                Return New ExcelCellReference(row, column)
            End If
            column += 1
            ' column has already been advanced, so column = 10 holds here only when the row's
            ' first ten cells were all empty; a row with values in columns 0 to 2 reaches its
            ' tenth empty at column 13 and does not add to check.
            If iteration = 10 Then
                If column = iteration Then
                    check += 1
                End If
                iteration = 0
                row += 1
                column = 0
                If check <= 10 Then
                Else
                    Exit While
                End If
            End If
        End While
        Return Nothing
    End Function
End Module


''' <summary>
''' Position found by LocateCell, in the same row and column numbering it passed to
''' GetCellValueAsString.
''' </summary>
Public Class ExcelCellReference
    Public row As Integer
    Public column As Integer

    Public Sub New(row As Integer, column As Integer)
        Me.row = row
        Me.column = column
    End Sub

End Class

Public Module FileVersionEnumExtension

    <System.Runtime.CompilerServices.Extension()>
    Public Function ToFullString(type As FileVersionEnum) As String
        Select Case type
            Case FileVersionEnum.v9_2_0
                Return "v9.2.0"
            Case FileVersionEnum.v9_2_1
                Return "v9.2.1"
            Case FileVersionEnum.v9_2_1_1
                Return "v9.2.1.1"
            Case FileVersionEnum.v9_2_1_2
                Return "v9.2.1.2"
            Case FileVersionEnum.v9_2_4
                Return "v9.2.4"
            Case FileVersionEnum.v9_2_5
                Return "v9.2.5"
            Case FileVersionEnum.v9_3
                Return "v9.3"
            Case FileVersionEnum.v9_4
                Return "v9.4"
            Case FileVersionEnum.v9_4_2
                Return "v9.4.2"
            Case FileVersionEnum.v9_4_4
                Return "v9.4.4"
            Case FileVersionEnum.v9_5_4
                Return "v9.5.4"
            Case FileVersionEnum.v9_5_6
                Return "v9.5.6"
            Case FileVersionEnum.v9_5_7
                Return "v9.5.7"
            Case Else
                Return "Unknown"
        End Select
    End Function
End Module
