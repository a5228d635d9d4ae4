''' <summary>
''' The report group generationObject hands to pnlReports.Export: 1 is the building's own results
''' (PrepareReport's groups 1 to 3).
''' </summary>
Public Enum ReportType
    TBDResults = 1
End Enum
