Imports Microsoft.Reporting.WinForms

''' <summary>
''' A report the reports panel can fill (GenerateReportData) and hand to the report viewer or export.
''' </summary>
Public Interface IReportGen
    Sub GenerateReportData(ByVal progress As IProgress(Of Integer))
    ReadOnly Property ReportName As String
    ReadOnly Property ReportEmbeddedResource As String
    ReadOnly Property ParametersList As List(Of ReportParameter)
    ReadOnly Property DataSourceList As List(Of ReportDataSource)
End Interface
