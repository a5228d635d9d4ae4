' Builds the solar gain report. For each source set of the project's building, it opens that set's
' source TBD file read-only through COM and adds one objSolarGain row per zone, giving the zone's
' solar gain against its limit and its daylight factor. It then releases the COM object. Finally
' it sets the file-name, file-path and weather-file parameters. The report type and data source
' are registered before any rows are added.
Imports EDSL.Controls
Imports CYDAFEN.ReportGenerator
Public Class SolarGainReportGenerator
    Inherits ReportGenBase

    Public Sub New(ByRef rptView As pnlMain)
        MyBase.New(rptView)
    End Sub

    Public Sub GenerateSolarGainReport(proj As UKBRData2021.Project)
        'Load the report
        ReportView.SetReportType(reportEnums.ReportType.SolarGain)
        ReportView.AddDataSource("EDSL_ReportGenerator_objSolarGain")
        ReportView.ReportViewer.LocalReport.DisplayName = "Solar Gain Report"
        For Each _set As UKBRData2021.SourceSet In proj.Building.SourceSets
            Dim tbd As TBD.TBDDocument = Nothing
            ' Creation of the COM document is retried, with the count and delay given here.
            Retry.RetryAction(Sub() tbd = New TBD.TBDDocumentClass, 5, 100)

            ' If a file cannot be opened, the whole method returns, so any remaining sets and the
            ' trailing parameters are skipped.
            If Not FileAccess.TryOpenFileReadOnly(_set.SourceTBD.FilePath, frmMain.AutomatedTest) Then
                FileAccess.ClearCOMObject(tbd)
                tbd = Nothing
                Return
            End If
            tbd.openReadOnly(_set.SourceTBD.FilePath)
            'report on each zone when reporting on the actual
            For Each zn As UKBRData2021.Zone In _set.Zones
                ' Looks the zone up by GUID without creating it; the zone is used only for its
                ' facade length.
                Dim tbdZone As TBD.zone = tbd.Building.FindZoneNoCreate(zn.GUID)

                Dim solargainratio As Double = 0
                ' The percentage above the limit is computed as ratio minus 1, times 100. For
                ' example, a gain of 120 against a limit of 100 gives 20, and any negative value
                ' means the zone is under the limit.
                solargainratio = zn.ActualSolarGain / zn.SolarLimit

                solargainratio -= 1
                solargainratio *= 100

                Dim daylightfactor As Double
                ' A user-entered daylight factor overrides the design value when its flag is set.
                If zn.CurrentLights.bUserDaylightFactor Then
                    daylightfactor = zn.CurrentLights.UserDaylightFactor
                Else
                    daylightfactor = zn.CurrentLights.DesignDaylightFactor
                End If

                ReportView.AddDataSourceItem(1, New objSolarGain(zn.Name, CDbl(tbdZone.facadeLength), zn.Area, CInt(zn.TopLitSideLit), zn.ActualSolarGain, zn.SolarLimit, zn.InternalBlinds, zn.bSolarGainCheck, solargainratio, Math.Round(daylightfactor, 2)))
            Next
            ' The document is released at the end of each set so the file is freed before the next
            ' one opens.
            FileAccess.ClearCOMObject(tbd)
            tbd = Nothing
        Next

        'Set non repeating parameter values
        ReportView.AddParameter("FileName", proj.ProjectFile.FileName)
        ReportView.AddParameter("FilePath", proj.ProjectFile.FilePath)
        ReportView.AddParameter("WeatherFile", UKBRData2021.WeatherFileHelperMethods.ToBRUKLString(proj.Building.WeatherFile))
    End Sub

End Class
