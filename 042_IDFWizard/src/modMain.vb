Option Strict On
Option Explicit On

Imports System.Threading

Module modMain

    Public Sub ImportIDFtoTas(ByVal PM As clsProjectManager, ByVal theWeatherYear As GALDAVIA.WeatherYear)
        'Set Culture format in this thread
        System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("en-GB")

        Dim TotalStages As Integer 'Number of import Stages.

        'Calculate total number of stages.
        If PM.useTas3D = True Then
            If PM.useTBD Then
                TotalStages = 5
            Else
                TotalStages = 3
            End If
        Else
            TotalStages = 3
        End If


        'Setup Progress bar.
        ProgStepShow(PM, False)
        ProgFormShow(PM, True)

        ProgStatusText1(PM, FmtStr("STR_StageExtractingDataFromIDF"))
        ProgRefresh(PM)

        'Read in the IDF into a String
        Dim IDFdata As String = ReadIDFFileToString(PM)


        'Set progress bar to 50%
        ProgStageValue(PM, 50)
        ProgMainValue(PM, CInt(CalculateMainBarValue(1, TotalStages, 1, 1, 50)))
        ProgRefresh(PM)
        ' Lets the form repaint the progress bars during this long, single-threaded run.
        Application.DoEvents()

        'Trim "," now, do not remove these lines.
        Do While IDFdata.Contains(" ,")
            ' One Replace pass removes only one space before each comma, so "x  ," needs two
            ' passes. The loop runs until no space is left before any comma.
            IDFdata = Replace(IDFdata, " ,", ",")
        Loop

        'Trim ";" now, do not remove these lines.
        Do While IDFdata.Contains(" ;")
            IDFdata = Replace(IDFdata, " ;", ";")
        Loop

        ' Repeated until no double space is left, done before the separators are padded, so that
        ' the double space later used as the split delimiter comes only from that padding.
        Do While IDFdata.Contains("  ")
            IDFdata = Replace(IDFdata, "  ", " ")
        Loop


        'Set progress bar to 52%
        ProgStageValue(PM, 52)
        ProgMainValue(PM, CInt(CalculateMainBarValue(1, TotalStages, 1, 1, 52)))
        ProgRefresh(PM)
        Application.DoEvents()




        IDFdata = Replace(IDFdata, ",  ", ",")
        ' Every comma is first stripped of an existing double-space pad and then padded with two
        ' spaces, so that "  " marks element ends. Example: "A,B;" becomes "A,  B;  " and splits
        ' into "A,", "B;" and a blank.
        IDFdata = Replace(IDFdata, ",", ",  ")

        'Set progress bar to 54%
        ProgStageValue(PM, 54)
        ProgMainValue(PM, CInt(CalculateMainBarValue(1, TotalStages, 1, 1, 54)))
        ProgRefresh(PM)
        Application.DoEvents()

        ' Same padding for semicolons, so each element keeps its terminating separator.
        IDFdata = Replace(IDFdata, ";  ", ";")
        IDFdata = Replace(IDFdata, ";", ";  ")

        'Set progress bar to 56%
        ProgStageValue(PM, 56)
        ProgMainValue(PM, CInt(CalculateMainBarValue(1, TotalStages, 1, 1, 56)))
        ProgRefresh(PM)
        Application.DoEvents()


        'Remove Tabs.

        IDFdata = Replace(IDFdata, vbTab, "")

        'Set progress bar to 58%
        ProgStageValue(PM, 58)
        ProgMainValue(PM, CInt(CalculateMainBarValue(1, TotalStages, 1, 1, 58)))
        ProgRefresh(PM)
        Application.DoEvents()

        'Split into the different elements.
        Dim allVals As String() = Split(IDFdata, "  ")


        'Set progress bar to 60%
        ProgStageValue(PM, 60)
        ProgMainValue(PM, CInt(CalculateMainBarValue(1, TotalStages, 1, 1, 60)))
        ProgRefresh(PM)
        Application.DoEvents()


        'Remove any lines that have been made blank.
        allVals = RemoveBlankEntriesFromStringArray(PM, allVals)

        ProgRefresh(PM)

        Application.DoEvents()
        'Process the IDF info into classes
        ProgStageValue(PM, 70)
        ProgMainValue(PM, CInt(CalculateMainBarValue(1, TotalStages, 1, 1, 70)))
        ProgRefresh(PM)

        ' The split array is turned into the project's IDF classes here. Everything after this
        ' point reads those classes, not the raw text.
        IDFToClasses(PM, allVals)
        ProgRefresh(PM)
        Application.DoEvents()


        allVals = Nothing 'Clear from Memory

        If PM.Options.SurfaceShadingEP Then
            'Process Surface shading info.
            ProgStageValue(PM, 95)
            ProgMainValue(PM, CInt(CalculateMainBarValue(1, TotalStages, 1, 1, 95)))
            ProgRefresh(PM)

            ReadSurfaceShadingData(PM)
            ProgRefresh(PM)
            Application.DoEvents()
        End If


        '********* Merge Data *********************
        ProgStatusText1(PM, FmtStr("STR_StageProcessingInputData"))
        ProgStatusText2(PM, "")
        ProgStageValue(PM, 0)
        ProgMainValue(PM, CInt(CalculateMainBarValue(2, TotalStages, 1, 38, 0)))
        ProgRefresh(PM)

        ' Must follow IDFToClasses and the optional shading read, because it merges what they
        ' loaded.
        ProcessImportedData(PM)

        ProgRefresh(PM)
        Application.DoEvents()

        ' Stages 1 and 2 (extract and process) are done. Each output step below adds one.
        Dim Stage As Integer = 3 '= Number of stages already done at start.
        '********* Tas3D *********************
        If PM.useTas3D Then
            ProgStatusText1(PM, FmtStr("STR_StageWritingDataToTas3D"))
            ProgStageShow(PM, False)
            ProgMainValue(PM, CInt(CalculateMainBarValue(3, TotalStages, 1, 1, 0)))
            ProgRefresh(PM)
            CreateGeometry(PM)
            Application.DoEvents()
            Stage += 1
        End If

        '********* TBD *********************
        If PM.useTBD = True Then

            ProgStageShow(PM, False)

            PM.TBD.create(PM.TBDPath)

            Dim m_Bulding As TBD.Building = PM.TBD.Building
            Application.DoEvents()

            If PM.useTas3D Then
                ' Tas3D has already been written at this point, so the TBD building takes its
                ' GUID. This is what pairs the two files for the merge below.
                m_Bulding.GUID = PM.GUID3D 'Set TBD's GUID to whatever Tas3D has just given it (5.4+).
            End If


            ProgStatusText1(PM, FmtStr("STR_StageWritingDataToTBD"))
            ProgRefresh(PM)
            ProgMainValue(PM, CInt(CalculateMainBarValue(Stage, TotalStages, 1, 6, 0)))
            WriteTBDAll(PM, theWeatherYear)
            Application.DoEvents()
            ProgStageValue(PM, 100)
            ProgStepValue(PM, 100)

            Stage += 1

            Dim TBDdesc As String = FmtStr("FMT_ImportedFromX", IO.Path.GetFileName(PM.IDFPath))

            If PM.IDF.LogFileString <> "" Then
                TBDdesc &= vbCrLf & FmtStr("STR_SeeLogFile")
            End If
            m_Bulding.description = TBDdesc
            m_Bulding.maxBuildingAltitude = PM.IDF.BuildingHeight

            Application.DoEvents()
            'Save the TBD file.
            If Not PM.TBD.save() Then ErrorAndExit(PM, FmtStr("STR_FailedToSaveTBDFile"), "0148")

            ' Close the file, then release the COM object and clear the field before the merge
            ' step. This keeps later code from using the released object.
            PM.TBD.close()
            If Runtime.InteropServices.Marshal.IsComObject(PM.TBD) Then Runtime.InteropServices.Marshal.ReleaseComObject(PM.TBD)
            PM.TBD = Nothing
            Application.DoEvents()

            If PM.IDF.LogFileString <> "" Then
                WriteImportLogFile(PM.TBDPath, PM.IDF.LogFileString)
            End If

            If PM.useTas3D Then

                ProgStatusText1(PM, FmtStr("STR_StageMergingData"))
                ProgStatusText2(PM, "")
                ProgRefresh(PM)
                ProgMainValue(PM, CInt(CalculateMainBarValue(Stage, TotalStages, 1, 6, 6)))
                Export3DtoTBD(PM)
                Application.DoEvents()
                AssignTBDICsConstructions(PM)
                Application.DoEvents()

            End If

            ProgStatusText1(PM, FmtStr("STR_ImportComplete"))
            ProgMainValue(PM, 100)
            ProgRefresh(PM)

            If PM.Options.Automation = False Then
                If PM.IDF.LogFileString <> "" Then
                    MsgBox(FmtStr("STR_IssuesEncounteredSeeLogFile"), MsgBoxStyle.Exclamation, FmtStr("LBL_IDFConversionWizard"))
                End If
                MsgBox(FmtStr("STR_FileImportCompletedSuccessfully"), MsgBoxStyle.Information, FmtStr("LBL_IDFConversionWizard"))
            End If

            If PM.Options.OpenTasFile Then
                If Not PM.useTas3D Then
                    ' With Tas3D the Tas3D file is opened further down instead, so only a TBD-only
                    ' import opens the TBD here.
                    Process.Start(PM.TBDPath)
                End If
            End If

        End If 'EndIF PM.useTBD
        '********* End TBD *********************

        'Open Tas3D File (do here as TBD file may not be processed and generated)
        If PM.Options.OpenTasFile Then
            If PM.useTas3D Then
                If PM.Options.RunningFromTas3D Then
                    MsgBox(FmtStr("STR_Tas3DWillNowOpen"), MsgBoxStyle.Information, FmtStr("LBL_IDFConversionWizard"))
                End If
                Process.Start(PM.Tas3DPath)
            End If
        End If


        ' End stops the whole process at once. It is skipped when Tas3D hosts the wizard or
        ' automation drives it, so the caller keeps running.
        If PM.Options.RunningFromTas3D = False AndAlso PM.Options.Automation = False Then
            End ' VB.NET specific method to terminate program
        End If

    End Sub

End Module
