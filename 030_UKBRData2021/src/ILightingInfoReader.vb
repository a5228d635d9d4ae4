''' <summary>
''' Contract for reading one spreadsheet row and setting its values onto a target.
''' </summary>
Public Interface ILightingInfoReader
    Sub ReadAndSetValue(Of K)(ByVal doc As SpreadsheetLight.SLDocument, ByVal rowIndex As Integer, ByVal target As K)

End Interface
