''' <summary>
''' Builds a usage report split by energy category. After the group number resolves a file set,
''' title and EPC analysis, seven result collections are each reduced by the helper to an annual
''' total and a peak. Those collections are heating, cooling, auxiliary, DHW, lighting, equipment
''' and displaced electricity. Each becomes a row of a generic data source, labelled with file,
''' application and report-type parameters.
''' </summary>
Public Class CategoryUseageReportGenerator
    Inherits ReportGenBase

    Public Sub New(ByRef rptView As CYDAFEN.ReportGenerator.pnlMain)
        MyBase.New(rptView)

    End Sub

    Public Sub GenerateCategoryUseageReport(ByVal group As Integer, ByVal run As UKBRData2021.Run)
        ReportView.SetReportType(CYDAFEN.ReportGenerator.reportEnums.ReportType.rtCategoryUsage)
        Dim fs As UKBRData2021.FileSet = Nothing, title As String = ""
        Dim epc As UKBRData2021.EPCAnalysis
        GetBuildingInfoFromGroupInteger(group, run, fs, title, epc)

        Dim rpt As Microsoft.Reporting.WinForms.Report = ReportView.ReportViewer.LocalReport
        rpt.DisplayName = title & " Usage Report"

        Dim objHeating As CYDAFEN.ReportGenerator.objTPDGeneric = GenerateTPDGenericForCategoryUseageReport("Heating", 1, fs.ResultSet.Heating)
        Dim objCooling As CYDAFEN.ReportGenerator.objTPDGeneric = GenerateTPDGenericForCategoryUseageReport("Cooling", 2, fs.ResultSet.Cooling)
        Dim objAux As CYDAFEN.ReportGenerator.objTPDGeneric
        ' For the own-archetype analysis, the auxiliary row reads the reference auxiliary results;
        ' every other analysis reads the actual auxiliary results.
        If epc = UKBRData2021.EPCAnalysis.giOwnArchetype Then
            objAux = GenerateTPDGenericForCategoryUseageReport("Auxiliary", 3, fs.ResultSet.AuxiliaryReference)
        Else
            objAux = GenerateTPDGenericForCategoryUseageReport("Auxiliary", 3, fs.ResultSet.Auxiliary)
        End If
        Dim objDHW As CYDAFEN.ReportGenerator.objTPDGeneric = GenerateTPDGenericForCategoryUseageReport("DHW", 5, fs.ResultSet.DHW)
        Dim objLights As CYDAFEN.ReportGenerator.objTPDGeneric = GenerateTPDGenericForCategoryUseageReport("Lighting", 4, fs.ResultSet.Lighting)
        Dim objEquipment As CYDAFEN.ReportGenerator.objTPDGeneric = GenerateTPDGenericForCategoryUseageReport("Equipment", 6, fs.ResultSet.Equipment)
        Dim objDispElec As CYDAFEN.ReportGenerator.objTPDGeneric = GenerateTPDGenericForCategoryUseageReport("Disp. Elec.", 7, fs.ResultSet.DisplacedElectricity)

        'display displacedelectricity as a negative value
        objDispElec.Value = objDispElec.Value * -1

        'Add Data Source
        Dim source As String = "CYDAFEN_ReportGenerator_objTPDGeneric"
        ReportView.AddDataSource(source)

        ' Rows are added in ID order 1 to 7, so lighting (ID 4) comes before DHW (ID 5) even
        ' though DHW's object was built first.
        ReportView.AddDataSourceItem(1, objHeating)
        ReportView.AddDataSourceItem(1, objCooling)
        ReportView.AddDataSourceItem(1, objAux)
        ReportView.AddDataSourceItem(1, objLights)
        ReportView.AddDataSourceItem(1, objDHW)
        ReportView.AddDataSourceItem(1, objEquipment)
        ReportView.AddDataSourceItem(1, objDispElec)

        ReportView.AddParameter("FileName", fs.ParentRun.Parent.ProjectFile.FileName)
        ReportView.AddParameter("FilePath", fs.ParentRun.RunDirectory)
        ReportView.AddParameter("AppName", "Tas UK Regulations Studio")
        ReportView.AddParameter("ReportType", title & " Building Usage Report")
        ReportView.AddParameter("ValueType", "Annual Consumption")
    End Sub

    ''' <summary>
    ''' Takes element 0 of the annual sum and the peak annual result, divides each by 1000 and
    ''' stores them as strings in the current culture's format. For example, an annual sum of 12500
    ''' becomes "12.5", labelled kWh.
    ''' </summary>
    Private Shared Function GenerateTPDGenericForCategoryUseageReport(ByVal nameStr As String, ByVal theID As Integer, ByVal resColl As UKBRData2021.IResultItemCollection) As CYDAFEN.ReportGenerator.objTPDGeneric
        'return Sum
        Dim f As Double = resColl.SumResults(UKBRData2021.ResultTimeStepType.Annual)(0) / 1000
        Dim f2 As Double = resColl.PeakAnnualResult / 1000
        Dim res As New CYDAFEN.ReportGenerator.objTPDGeneric(nameStr, theID, "kWh", f.ToString, f2.ToString)
        Return res
    End Function


End Class
