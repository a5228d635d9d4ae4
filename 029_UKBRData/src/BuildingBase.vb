' Builds the per-run TBD model files for a building and checks a source TBD before it is imported.
' isSourceTBDOkay walks the source model's building elements, zone groups, zones and weather year,
' and reports every problem it finds rather than stopping at the first. GenerateActual and
' GenerateReference each copy a source TBD into a run directory and register the copy as a
' BuildingSet on the run's actual or reference file set. Each then opens the copy through COM,
' applies a fixed sequence of internal-condition, daylight, alpha and design-day steps, and saves
' it. Both record a numeric stage code before each step so a failure can be reported through the
' BackgroundWorker, and both poll for cancellation between steps; GenerateNotional hands its work
' to a NotionalGenerationObj.
Option Explicit On

Imports System.ComponentModel
Imports System.Collections.Generic
Imports System.IO
Imports EDSL.Controls
Imports Microsoft.Win32

Partial Public Class Building

	Implements TPDx.IXmlSerialise 

    ''' <summary>
    ''' Returns False if any check fails. Each failure message goes to the worker as progress value
    ''' -2 when a worker is given; otherwise it is written to Project.LastError, so without a worker
    ''' only the last failing message survives there. The method also sets the WeatherFile property
    ''' as a side effect, so code that reads WeatherFile depends on this running first.
    ''' </summary>
    Public Function isSourceTBDOkay(ByVal tbdBuilding As TBD.Building, _
                                    Optional ByVal thethread As System.ComponentModel.BackgroundWorker = Nothing) As Boolean
        ' bOK starts True and is only ever set to False, so every check runs to completion and all
        ' problems are reported in one pass.
        Dim bOK As Boolean = True
        Dim i As Integer = 0
        Dim j As Integer
        Dim tbdBE As TBD.buildingElement
        ' Each flag starts True, meaning "none found", and is cleared once its loop sees at least
        ' one qualifying item.
        Dim bNoBE As Boolean = True, bNoZG As Boolean = True, bNoZone As Boolean = True
        Dim strZGName1 As String, strZGName2 As String, strWeather As String

        'check the building elements
        Do While Not tbdBuilding.GetBuildingElement(i) Is Nothing
            ' Items are fetched by index until the getter returns Nothing, because the count is
            ' not known in advance. GetBuildingElement(i) is therefore called twice per pass, once
            ' in the loop test and once here.
            tbdBE = tbdBuilding.GetBuildingElement(i)
            ' The name is trimmed before testing, so " (Wall" is rejected as well as "(Wall". A
            ' name starting with either an opening or a closing bracket fails.
            If Left(Trim(tbdBE.name), 1) = "(" OrElse Left(Trim(tbdBE.name), 1) = ")" Then
                Dim strMsg As String = "Building element name """ & tbdBE.name & """ cannot begin with a bracket." & vbCrLf & "Change the building element name before loading the TBD again."
                If Not thethread Is Nothing Then
                    thethread.ReportProgress(-2, strMsg)
                Else
                    Me.Project.LastError.strMessage = strMsg
                End If
                bOK = False
            End If
            ' Only elements whose ghost flag is zero need a construction. Ghost elements skip this
            ' check but still count towards the model having at least one element.
            If tbdBE.ghost = 0 Then
                ' An exception from GetConstruction is treated exactly like a missing construction
                ' and produces the same message.
                Try
                    If tbdBE.GetConstruction() Is Nothing Then
                        Dim strMsg As String = "Assign a construction to the " & tbdBE.name & " building element."
                        If Not thethread Is Nothing Then
                            thethread.ReportProgress(-2, strMsg)
                        Else
                            Me.Project.LastError.strMessage = strMsg
                        End If
                        bOK = False
                    End If
                Catch ex As Exception
                    Dim strMsg As String = "Assign a construction to the " & tbdBE.name & " building element."
                    If Not thethread Is Nothing Then
                        thethread.ReportProgress(-2, strMsg)
                    Else
                        Me.Project.LastError.strMessage = strMsg
                    End If
                    bOK = False
                End Try
            End If
            ' This is cleared for every element, including ghosts and ones that failed a check, so
            ' bNoBE only records whether the element list is empty.
            bNoBE = False
            i = i + 1
        Loop

        'zone group names must be unique
        i = 0
        ' Each zone group is compared with every later group. With three groups all named "A", the
        ' pairs (0,1), (0,2) and (1,2) each match, giving three messages for the one duplicated
        ' name.
        Do While Not tbdBuilding.GetZoneGroup(i) Is Nothing
            strZGName1 = tbdBuilding.GetZoneGroup(i).name
            j = i + 1
            Do While Not tbdBuilding.GetZoneGroup(j) Is Nothing
                strZGName2 = tbdBuilding.GetZoneGroup(j).name
                If strZGName1 = strZGName2 Then
                    Dim strMsg As String = "Zone Group names must be unique. Duplicate zone group name " & strZGName1
                    If Not thethread Is Nothing Then
                        thethread.ReportProgress(-2, strMsg)
                    Else
                        Me.Project.LastError.strMessage = strMsg
                    End If
                    bOK = False
                End If
                j = j + 1
            Loop
            bNoZG = False
            i = i + 1
        Loop

        'at least one zone must be imported
        i = 0
        ' The scan stops at the first zone that ZoneOKToImport accepts. Rejected zones don't
        ' count, so a model whose zones are all rejected still fails the "at least one zone"
        ' check.
        Do While Not tbdBuilding.GetZone(i) Is Nothing
            If ZoneOKToImport(tbdBuilding.GetZone(i)) Then
                bNoZone = False
                Exit Do
            End If
            i = i + 1
        Loop

        ' The empty-model messages are raised after all three loops, so they arrive after any
        ' per-item errors.
        If bNoBE Then
            Dim strMsg As String = "Model must have at least one Building Element."
            If Not thethread Is Nothing Then
                thethread.ReportProgress(-2, strMsg)
            Else
                Me.Project.LastError.strMessage = strMsg
            End If
            bOK = False
        End If
        If bNoZG Then
            Dim strMsg As String = "Model must have at least one Zone Group."
            If Not thethread Is Nothing Then
                thethread.ReportProgress(-2, strMsg)
            Else
                Me.Project.LastError.strMessage = strMsg
            End If
            bOK = False
        End If
        If bNoZone Then
            Dim strMsg As String = "Model must have at least one Zone."
            If Not thethread Is Nothing Then
                thethread.ReportProgress(-2, strMsg)
            Else
                Me.Project.LastError.strMessage = strMsg
            End If
            bOK = False
        End If

        'weather file
        WeatherFile = WeatherFileEnum.Unknown
        ' WeatherFile was reset to Unknown just before this, so a model with no weather year never
        ' keeps a value left over from an earlier check.
        If Not tbdBuilding.GetWeatherYear() Is Nothing Then
            strWeather = tbdBuilding.GetWeatherYear().name
            ' The weather year's name is mapped by Functions.StringToWeatherFile, and a result of
            ' zero is treated as an unrecognised file.
            WeatherFile = Functions.StringToWeatherFile(strWeather)
            If WeatherFile = 0 Then
                Dim strMsg As String = "Unknown weather file for Part L calculations"
                If Not thethread Is Nothing Then
                    thethread.ReportProgress(-2, strMsg)
                Else
                    Me.Project.LastError.strMessage = strMsg
                End If
                bOK = False
            End If
        Else
            Dim strMsg As String = "No weather file for Part L calculations"
            If Not thethread Is Nothing Then
                thethread.ReportProgress(-2, strMsg)
            Else
                Me.Project.LastError.strMessage = strMsg
            End If
            bOK = False
        End If

        Return bOK
    End Function
   
#Region "Generate 3D Models"

#Region "Actual File Set"

   ''' <summary>
   ''' Creates the actual-building TBD for one SourceSet. It removes any earlier actual BuildingSet
   ''' for that source set, then copies the source into the run directory with an "_actual" suffix,
   ''' using the PCM variant when it has a path, and edits and saves the copy. Returns False on
   ''' cancellation, on a file that cannot be opened, or on any exception. Data that is not a
   ''' SourceSet does no work and returns True. runData replaces Project.CurrentRun only when it is
   ''' a Run, and bNV is passed through to AdjustICDesign.
   ''' </summary>
   Public Function GenerateActual(ByVal data As Object, _
                                  Optional ByVal bgw As System.ComponentModel.BackgroundWorker = Nothing, _
                                  Optional ByVal runData As Object = Nothing, _
                                  Optional ByVal bNV As Boolean = False) As Boolean
      '
      Dim bSuccess As Boolean = True
      Dim strProgress As String = ""
      ' strStage holds the code of the step in progress. The Catch block reports it with progress
      ' value -10, so the failing step can be identified.
      Dim strStage As String = 0
      ' Declared outside the Try so the Finally block can release the COM document on every exit
      ' path, including the early Returns.
      Dim tbdApp As TBD.TBDDocument = Nothing

        Try
            'get the source set or building run to process
            strProgress = "Opening TBD File"
            If Not bgw Is Nothing Then bgw.ReportProgress(1, strProgress)
            ' Every step is followed by this same cancellation check. Returning from inside the
            ' Try is fine because the Finally block still releases tbdApp.
            If Not bgw Is Nothing AndAlso bgw.CancellationPending Then
                Return False
            End If
            strStage = 2001

            Dim tbdBuilding As TBD.Building
            Dim strTBDFileString As String
            Dim mySourceSet As SourceSet,
                myRun As Run = Me.Project.CurrentRun
            '

            If Not runData Is Nothing Then
                ' The type test is exact, so a subclass of Run would not match and the current run
                ' would be used instead.
                If runData.GetType Is GetType(Run) Then
                    myRun = CType(runData, Run)
                End If
            End If

            '
            If data.GetType Is GetType(SourceSet) Then
                mySourceSet = CType(data, SourceSet)

                ' Walks backwards so that removing an item does not shift the indices still to be
                ' visited. A set is removed when its SourceSet is this same object; the inner loop
                ' repeats that test once per entry in SourceSets, so nothing is removed when
                ' SourceSets is empty.
                For i = myRun.ActualFileSet.BuildingSet.Count - 1 To 0 Step -1

                    Dim ss As Boolean = False
                    Dim bldgSet As BuildingSet = myRun.ActualFileSet.BuildingSet.Item(i)
                    For Each myBuilding As SourceSet In Me.SourceSets

                        If bldgSet.SourceSet Is mySourceSet Then
                            ss = True
                            Exit For
                        End If
                    Next

                    If ss Then myRun.ActualFileSet.BuildingSet.Remove(bldgSet)
                Next


                '
                'Copy the tbd file from source to run dir
                '
                If Not mySourceSet Is Nothing Then

                    'just do single source set
                    Dim singleDef As SourceSet
                    singleDef = mySourceSet

                    ' The stage code is updated before the source file is checked, so a failure
                    ' while building the path is reported as this stage.
                    strStage = 2002

                    'make sure the reference tbd file can be opened
                    'and append the name to create file path
                    If singleDef.PCMSourceTBD.FilePath = "" Then
                        ' Without a PCM path, the plain SourceTBD is used. ".tbd" is replaced
                        ' case-insensitively wherever it occurs, so C:\Src\Office.TBD becomes
                        ' C:\Src\Office_actual.tbd.
                        strTBDFileString = Replace(singleDef.SourceTBD.FilePath, ".tbd", "_actual.tbd", , , CompareMethod.Text)
                    Else
                        ' Only the PCM file is checked for openability before its name is derived;
                        ' if that check fails, the method returns False before anything is copied.
                        If Not EDSL.Controls.FileAccess.TryOpenFile(singleDef.PCMSourceTBD.FilePath) Then
                            Return False
                        Else
                            strTBDFileString = Replace(singleDef.PCMSourceTBD.FilePath, ".tbd", "_actual.tbd", , , CompareMethod.Text)
                        End If
                    End If

                    'copy the file to the run directory
                    'the file is called the same as the one used for the source set

                    Dim strBits() As String = strTBDFileString.Split("\")
                    ' Only the file name is kept and then re-rooted in the run directory, so
                    ' ...\Src\Office_actual.tbd becomes RunDirectory\Office_actual.tbd.
                    Dim strTBDFileName As String = strBits(strBits.Length - 1)
                    strTBDFileString = myRun.RunDirectory & "\" & strTBDFileName

                    If Not My.Computer.FileSystem.DirectoryExists(myRun.RunDirectory) Then
                        ' A missing run directory is turned into an exception, so the Catch block
                        ' reports stage 2055 and the method returns False.
                        strStage = 2055
                        Throw New System.Exception
                    Else

                        'copy the copy to the run dir and rename it
                        strStage = 2003
                        If singleDef.PCMSourceTBD.FilePath = "" Then
                            ' Overwrite is True, so a file left by an earlier run is replaced. The
                            ' copy is taken from the unrenamed source path; the "_actual" name
                            ' applies only to the destination.
                            File.Copy(singleDef.SourceTBD.FilePath, strTBDFileString, True)
                        Else
                            File.Copy(singleDef.PCMSourceTBD.FilePath, strTBDFileString, True)
                        End If

                        ' The BuildingSet is added to the run before the file is opened or edited,
                        ' so it stays in the file set even if a later step fails or is cancelled.
                        Dim myBuilding As New BuildingSet
                        myBuilding.SourceSet = singleDef
                        myBuilding.TBDFile = New FileDetails(strTBDFileString)
                        myRun.ActualFileSet.BuildingSet.Add(myBuilding)

                        'Open the tbd file
                        If Not bgw Is Nothing AndAlso bgw.CancellationPending Then
                            Return False
                        Else

                            'open the file
                            If Not EDSL.Controls.FileAccess.TryOpenFile(strTBDFileString) Then
                                Return False
                            End If

                            strStage = 2004
                            tbdApp = Nothing
                            ' The COM document is created through Retry.RetryAction. The lambda
                            ' assigns the captured tbdApp, so the outer variable holds the new
                            ' document after the call.
                            Retry.RetryAction(Sub() tbdApp = New TBD.TBDDocument, 5, 100)
                            ' A return of 0 from open means the file did not open. Returning here
                            ' still lets the Finally block release the document.
                            If tbdApp.open(strTBDFileString) = 0 Then
                                Return False
                            End If
                        End If

                        '
                        ' Check for cancellation before you start this mess.
                        '
                        If Not bgw Is Nothing AndAlso bgw.CancellationPending Then
                            Return False
                        End If
                        tbdBuilding = tbdApp.Building
                        ' Existing design days are cleared before any edits; the NCM heating
                        ' design day is created again near the end of the sequence.
                        tbdBuilding.ClearDesignDays()

                        'wind files
                        If tbdBuilding.GetGeneralDetails.windPressureCoeffFile <> "" Then
                            ' The wind pressure coefficient file is looked for beside the source
                            ' TBD: the source file name is stripped from its path and the stored
                            ' name is appended. For example, C:\Src\Office.tbd with Wind.csv gives
                            ' C:\Src\Wind.csv. The file is copied into the run directory only if
                            ' it exists.
                            Dim wndFromFile As String = Replace(singleDef.SourceTBD.FilePath, singleDef.SourceTBD.FileName, "", , , CompareMethod.Text) & tbdBuilding.GetGeneralDetails.windPressureCoeffFile
                            Dim wndToFile As String
                            If IO.File.Exists(wndFromFile) Then
                                wndToFile = myRun.RunDirectory & "\" & tbdBuilding.GetGeneralDetails.windPressureCoeffFile
                                IO.File.Copy(wndFromFile, wndToFile, True)
                            End If
                        End If

                        '
                        'Apply internal conditions by system type
                        '
                        strStage = 2005
                        strProgress = "Setting Internal Conditions by System Type"
                        ' Major steps send two reports: a numbered one carrying text, and a
                        ' NextLine one whose Collection holds a message and a ProgressStage value.
                        ' The numbers rise from 1 to 15 through the method.
                        If Not bgw Is Nothing Then
                            bgw.ReportProgress(2, strProgress)
                            Dim ProgressMsg As New Collection
                            ProgressMsg.Add("Setting internal conditions")
                            ProgressMsg.Add(Functions.ProgressStage.SETTING_IC)
                            bgw.ReportProgress(ReportType.NextLine, ProgressMsg)
                        End If
                        If Not bgw Is Nothing AndAlso bgw.CancellationPending = True Then
                            Return False
                        End If

                        strStage = 2054
                        ' Runs before the system-type step, so unused defaults are removed before
                        ' any conditions are split or edited.
                        ICRemoveUnused(tbdBuilding, bgw) 'remove unused ic defaults

                        If Not bgw Is Nothing AndAlso bgw.CancellationPending = True Then
                            Return False
                        End If

                        strStage = 2056
                        ' The rooflight U-value adjustment applies only when the building's
                        ' country is England or Wales; any other country skips it.
                        Select Case Me.Country
                            Case CountryType.England, CountryType.Wales
                                AdjustRooflightUValues(tbdBuilding, singleDef, bgw)
                        End Select

                        If Not bgw Is Nothing AndAlso bgw.CancellationPending Then
                            Return False
                        End If

                        strStage = 2009
                        Me.ICBySystemType(tbdBuilding, singleDef, bgw)
                        If Not bgw Is Nothing AndAlso bgw.CancellationPending Then
                            Return False
                        End If

                        '
                        'Apply internal conditions by daylight strategy
                        '
                        strStage = 2011
                        strProgress = "Setting Internal Conditions by Daylight Strategy"
                        If Not bgw Is Nothing Then bgw.ReportProgress(3, strProgress)
                        ' Unlike the neighbouring steps, no NextLine message is sent for this one.
                        ICByDaylightStrategy(tbdBuilding, singleDef, bgw)

                        If Not bgw Is Nothing AndAlso bgw.CancellationPending Then
                            Return False
                        End If

                        '
                        'Set Daylight factors
                        '
                        strProgress = "Setting Daylight Factors"
                        If Not bgw Is Nothing Then
                            bgw.ReportProgress(4, strProgress)
                            Dim ProgressMsg As New Collection
                            ProgressMsg.Add("Setting daylight factors")
                            ProgressMsg.Add(Functions.ProgressStage.DL_FACTOR_SET)
                            bgw.ReportProgress(ReportType.NextLine, ProgressMsg)
                        End If
                        strStage = 2015
                        ' The actual file uses BuildFileType.Design here. The reference path runs
                        ' CalcDF before its own SetDFTBDValues call, but this path does not.
                        SetDFTBDValues(tbdBuilding, BuildFileType.Design, singleDef, bgw)
                        If Not bgw Is Nothing AndAlso bgw.CancellationPending Then
                            Return False
                        End If

                        '
                        'Adjust Lighting Gain
                        '
                        strProgress = "Adjusting Lighting Gain"
                        If Not bgw Is Nothing Then bgw.ReportProgress(6, strProgress)
                        strStage = 2018
                        ICAdjustLightingGain(tbdBuilding, BuildFileType.Design, singleDef, bgw)
                        If Not bgw Is Nothing AndAlso bgw.CancellationPending = True Then
                            Return False
                        End If

                        '
                        'Adjust internal conditions to improve the building alpha
                        '
                        strProgress = "Adjusting Design Internal Conditions"
                        If Not bgw Is Nothing Then
                            bgw.ReportProgress(8, strProgress)
                            Dim ProgressMsg As New Collection
                            ProgressMsg.Add("Adjusting internal conditions")
                            ProgressMsg.Add(Functions.ProgressStage.ADJUSTING_IC)
                            bgw.ReportProgress(ReportType.NextLine, ProgressMsg)
                        End If
                        strStage = 2021
                        ' bNV is used only by this call in the whole sequence.
                        AdjustICDesign(tbdBuilding, singleDef, bNV)
                        If Not bgw Is Nothing AndAlso bgw.CancellationPending Then
                            Return False
                        End If

                        '
                        'Calculate the building alpha
                        '
                        strProgress = "Calculating Building Alpha"
                        If Not bgw Is Nothing Then
                            bgw.ReportProgress(10, strProgress)
                            Dim ProgressMsg As New Collection
                            ProgressMsg.Add("Calculating building alpha")
                            ProgressMsg.Add(Functions.ProgressStage.CALCULATING_ALPHA)
                            bgw.ReportProgress(ReportType.NextLine, ProgressMsg)
                        End If
                        strStage = 2022
                        ' The building alpha is calculated after every internal-condition
                        ' adjustment, so it sees the conditions as they will be saved.
                        CalcBuildingAlpha(tbdBuilding, BuildFileType.Design, singleDef)
                        If Not bgw Is Nothing AndAlso bgw.CancellationPending Then
                            Return False
                        End If

                        strProgress = "Performing External Zone Check"
                        If Not bgw Is Nothing Then bgw.ReportProgress(12, strProgress)
                        If singleDef.HasExternalZones = True Then
                        End If
                        If Not bgw Is Nothing AndAlso bgw.CancellationPending = True Then
                            Return False
                        End If

                        '
                        'Create the design day, and save the tbd file
                        '
                        strProgress = "Creating NCM Design Day"
                        If Not bgw Is Nothing Then
                            bgw.ReportProgress(14, strProgress)
                            Dim ProgressMsg As New Collection
                            ProgressMsg.Add("Creating NCM design day")
                            ProgressMsg.Add(Functions.ProgressStage.CREATING_NCM_DD)
                            bgw.ReportProgress(ReportType.NextLine, ProgressMsg)
                        End If
                        strStage = 2023
                        ' The design day is created last, after all edits, and just before the
                        ' save.
                        CreateNCMHeatingDesignDay(tbdBuilding)
                        If Not bgw Is Nothing AndAlso bgw.CancellationPending Then
                            Return False
                        End If
                        '
                        'Save the new tbd file
                        '
                        tbdApp.save()
                        ' The document is released and cleared right after saving, so the Finally
                        ' block finds Nothing and does not release it a second time.
                        EDSL.Controls.FileAccess.ClearCOMObject(tbdApp)
                        tbdApp = Nothing

                        '
                        ' Success
                        '
                    End If
                End If
            End If


        Catch ex As Exception
            ' Progress value -10 carries the stage code instead of text. Any exception ends here,
            ' including the one raised on purpose for a missing run directory.
            If Not bgw Is Nothing Then bgw.ReportProgress(-10, strStage)
            Return False
        Finally
            If Not tbdApp Is Nothing Then
                EDSL.Controls.FileAccess.ClearCOMObject(tbdApp)
                tbdApp = Nothing
            End If
        End Try
        '
        '
        If Not bgw Is Nothing Then
            ' Completion is reported for every path that did not return early, including the case
            ' where data is not a SourceSet.
            bgw.ReportProgress(15, strProgress)
            Dim ProgressMsg As New Collection
            ProgressMsg.Add("Completed")
            ProgressMsg.Add(Functions.ProgressStage.COMPLETED)
            bgw.ReportProgress(ReportType.NextLine, ProgressMsg)
        End If
        ' A cancellation that arrives after the work has finished still makes the result False,
        ' even though the file has already been saved.
        If Not bgw Is Nothing AndAlso bgw.CancellationPending Then
            Return False
        Else
            Return bSuccess
        End If
      '
    End Function

#End Region

    ''' <summary>
    ''' Passes the data, worker, project, handle, 3D document and run data to a
    ''' NotionalGenerationObj and returns the result of its Run method, which receives isEcobim.
    ''' </summary>
    Public Function GenerateNotional(ByVal [data] As Object, _
                                   Optional ByVal bgw As System.ComponentModel.BackgroundWorker = Nothing, _
                                   Optional ByVal handle As Integer = 0, _
                                   Optional ByVal _t3dDoc As TAS3D.T3DDocument = Nothing, _
                                   Optional ByVal _runData As Object = Nothing, _
                                   Optional ByVal isEcobim As Boolean = False) As Boolean
        Dim notionalThread As New NotionalGenerationObj([data], bgw, Me.Project, handle, _t3dDoc, _runData)
        GenerateNotional = notionalThread.Run(isEcobim)
    End Function
#End Region

    ''' <summary>
    ''' Creates the reference-building TBD for a SourceSet by copying its NotionalTBD into
    ''' Project.CurrentRun's directory with a "_reference" suffix, then replacing building elements
    ''' and conditions before saving. Unlike GenerateActual, it always uses the current run. An
    ''' exception sets bSuccess to False instead of returning at once, so completion progress is
    ''' still reported before False is returned.
    ''' </summary>
    Public Function GenerateReference(ByVal data As Object, _
                                         Optional ByVal bgw As System.ComponentModel.BackgroundWorker = Nothing) As Boolean
    '
        Dim strStage As Integer = 2043
        Dim strProgress As String = ""
        Dim bSuccess As Boolean = True
        Dim tbdApp As TBD.TBDDocument = Nothing

        Try
        Dim tbdBuilding As TBD.Building
        strProgress = "Opening TBD File"
        If Not bgw Is Nothing Then bgw.ReportProgress(1, strProgress)
        If Not bgw Is Nothing AndAlso bgw.CancellationPending Then
          Return False
        End If
      If data.GetType Is GetType(SourceSet) Then
        Dim myBuilding As BuildingSet
        Dim strTBDFileString As String
        Dim mySourceSet As SourceSet = CType(data, SourceSet)
        Dim ss As Boolean
        '
        ' Search the list of filesets and remove any already associated with this source set.
        '
        For i = Project.CurrentRun.ReferenceFileSet.BuildingSet.Count - 1 To 0 Step -1
          ss = False
          ' Same backward removal as in the actual path: a set is dropped when it belongs to this
          ' source set and Project.Building.SourceSets has at least one entry.
          myBuilding = Project.CurrentRun.ReferenceFileSet.BuildingSet.Item(i)
          For Each otherSourceSet As SourceSet In Project.Building.SourceSets
            If myBuilding.SourceSet Is mySourceSet Then
              ss = True
              Exit For
            End If
          Next
          If ss Then
            Project.CurrentRun.ReferenceFileSet.BuildingSet.Remove(myBuilding)
          End If
        Next
        '
        'make sure the reference tbd file can be opened
        'and append the name to create file path
        '
          If Not mySourceSet Is Nothing Then
          '
          '
          'Copy the tbd file from source to run dir
          If Not EDSL.Controls.FileAccess.TryOpenFile(mySourceSet.NotionalTBD.FilePath) Then
            ' NotionalTBD must be openable. There is no alternative source file here as there is
            ' in the actual path.
            Return False
        Else
          ' C:\Src\Office.tbd becomes C:\Src\Office_reference.tbd; only the file name part is kept
          ' below.
          strTBDFileString = Replace(mySourceSet.NotionalTBD.FilePath, ".tbd", "_reference.tbd", , , CompareMethod.Text)
        End If
        'copy the file to the run directory
        'the file is called the same as the one used for the source set
        Dim strBits() As String = strTBDFileString.Split("\")
        Dim strTBDFileName As String = strBits(strBits.Length - 1)
        strTBDFileString = Project.CurrentRun.RunDirectory & "\" & strTBDFileName
        If Not My.Computer.FileSystem.DirectoryExists(Project.CurrentRun.RunDirectory) Then
          ' A missing run directory raises an exception, so stage 2055 is reported and the result
          ' is False.
          strStage = 2055
          Throw New System.Exception
        Else
          'copy the copy to the run dir and rename it
          File.Copy(mySourceSet.NotionalTBD.FilePath, strTBDFileString, True)
          'Place the file on the run
          myBuilding = New BuildingSet
          myBuilding.SourceSet = mySourceSet
          myBuilding.TBDFile.FilePath = strTBDFileString
          ' Registered on the reference file set before opening, so the entry remains even if a
          ' later step fails.
          Project.CurrentRun.ReferenceFileSet.BuildingSet.Add(myBuilding)
          'Open the tbd file
          If Not EDSL.Controls.FileAccess.TryOpenFile(strTBDFileString) Then
            Return False
          End If
          If Not bgw Is Nothing AndAlso bgw.CancellationPending Then
            Return False
          Else
            strStage = 2044
            tbdApp = Nothing
            Retry.RetryAction(Sub() tbdApp = New TBD.TBDDocument, 5, 100)
            ' When open fails, the document is released here and the user also gets a modal
            ' message box; the actual path returns without one.
            If tbdApp.open(strTBDFileString) = 0 Then
              EDSL.Controls.FileAccess.ClearCOMObject(tbdApp)
              tbdApp = Nothing
              MsgBox("Unable to open reference tbd file.", MsgBoxStyle.OkOnly, "Error")
              Return False
            End If
            '
            ' Check for cancellation before you start this mess.
            '
            tbdBuilding = tbdApp.Building
            ' Design days are cleared straight after opening, before any cancellation check.
            tbdBuilding.ClearDesignDays()
            If Not bgw Is Nothing AndAlso bgw.CancellationPending Then
              Return False
            End If
            '
            'Remove AirSCoops
            '
            strProgress = "Removing Airscoops"
            strStage = 2045
            If Not bgw Is Nothing Then bgw.ReportProgress(2, strProgress)
            ' Airscoops are handled first, before the building elements are replaced.
            CheckAirscoops(tbdBuilding)

            If Not bgw Is Nothing AndAlso bgw.CancellationPending Then
              Return False
            End If

            '
            'Go get the reference building elements
            '
            strProgress = "Setting Reference Building Elements"
            If Not bgw Is Nothing Then
              bgw.ReportProgress(3, strProgress)
              Dim ProgressMsg As New Collection
              ProgressMsg.Add("Setting building elements")
              ProgressMsg.Add(Functions.ProgressStage.SETTING_BES)
              bgw.ReportProgress(ReportType.NextLine, ProgressMsg)
            End If
            strStage = 2046
            ' Building elements are replaced before unused conditions are removed and before
            ' conditions are split by system type.
            ReferenceBE(tbdBuilding, mySourceSet)
            If Not bgw Is Nothing AndAlso bgw.CancellationPending Then
              Return False
            End If
            '
            'Remove unused ic defaults
            '
            strStage = 2054
            ' Called on Project.Building rather than Me, unlike the actual path.
            Project.Building.ICRemoveUnused(tbdBuilding, bgw) 'remove unused ic defaults
            If Not bgw Is Nothing AndAlso bgw.CancellationPending Then
              Return False
            End If
            '
            'Apply internal conditions by system type
            '
            strProgress = "Setting Internal Conditions by System Type"
            If Not bgw Is Nothing Then
              bgw.ReportProgress(4, strProgress)
              Dim ProgressMsg As New Collection
              ProgressMsg.Add("Setting internal conditions")
              ProgressMsg.Add(Functions.ProgressStage.SETTING_IC)
              bgw.ReportProgress(ReportType.NextLine, ProgressMsg)
            End If
            strStage = 2047
            ' The split here is done by ICBySystemTypeOnly, defined below, instead of
            ' ICBySystemType.
            ICBySystemTypeOnly(tbdBuilding, mySourceSet)
            If Not bgw Is Nothing AndAlso bgw.CancellationPending Then
              Return False
            End If
            '
            'Calculate daylight factors
            '
            strProgress = "Calculating Daylight Factors"
            If Not bgw Is Nothing Then
              bgw.ReportProgress(6, strProgress)
              Dim ProgressMsg As New Collection
              ProgressMsg.Add("Calculating daylight factors")
              ProgressMsg.Add(Functions.ProgressStage.DL_FACTOR_SET)
              bgw.ReportProgress(ReportType.NextLine, ProgressMsg)
            End If
            strStage = 2048
            ' The reference file calculates its daylight factors before setting them into the TBD.
            CalcDF(tbdBuilding, BuildFileType.Reference, mySourceSet)   'For Reference
            If Not bgw Is Nothing AndAlso bgw.CancellationPending Then
              Return False
            End If

            strStage = 2049
            '
            'Set daylight factors
            '
            strProgress = "Setting Daylight Factors"
            If Not bgw Is Nothing Then bgw.ReportProgress(7, strProgress)
            ' No cancellation check follows this step; the next check comes after the lighting
            ' gain adjustment.
            SetDFTBDValues(tbdBuilding, BuildFileType.Reference, mySourceSet, bgw)
            '
            'Adjust internal conditions by lighting gain
            '
            strProgress = "Adjusting Internal Conditions by Lighting Gain"
            If Not bgw Is Nothing Then
              bgw.ReportProgress(8, strProgress)
              Dim ProgressMsg As New Collection
              ProgressMsg.Add("Adjusting internal conditions")
              ProgressMsg.Add(Functions.ProgressStage.ADJUSTING_IC)
              bgw.ReportProgress(ReportType.NextLine, ProgressMsg)
            End If
            strStage = 2050
            ICAdjustLightingGain(tbdBuilding, BuildFileType.Reference, mySourceSet, bgw)
            If Not bgw Is Nothing AndAlso bgw.CancellationPending Then
              Return False
            End If
            '
            'Adjust internal conditions to improve energy efficiency
            '
            strStage = 2051
            strProgress = "Adjusting Internal Conditions for Reference"
            If Not bgw Is Nothing Then bgw.ReportProgress(10, strProgress)
            ' The reference adjustment takes no natural-ventilation flag, unlike AdjustICDesign in
            ' the actual path.
            AdjustICReference(tbdBuilding, mySourceSet)

            If Not bgw Is Nothing AndAlso bgw.CancellationPending Then
              Return False
            End If
            '
            'Calculate building alpha
            '
            strProgress = "Calculating Building Alpha"
            If Not bgw Is Nothing Then
              bgw.ReportProgress(12, strProgress)

            Dim ProgressMsg As New Collection
                        ProgressMsg.Add("Calculating building alpha")
                        ProgressMsg.Add(Functions.ProgressStage.CALCULATING_ALPHA)

                        bgw.ReportProgress(ReportType.NextLine, ProgressMsg)
            End If
            strStage = 2052
            CalcBuildingAlpha(tbdBuilding, BuildFileType.Reference, mySourceSet)
            If Not bgw Is Nothing AndAlso bgw.CancellationPending Then
              Return False
            End If

      '
      'Create the design day, and save the tbd file
      '
      strProgress = "Creating NCM Design Day"
      If Not bgw Is Nothing Then
        bgw.ReportProgress(14, strProgress)
                        Dim ProgressMsg As New Collection
                        ProgressMsg.Add("Creating NCM design day")
                        ProgressMsg.Add(Functions.ProgressStage.CREATING_NCM_DD)
        bgw.ReportProgress(ReportType.NextLine, ProgressMsg)
      End If
      strStage = 2053
      ' Created last, just before the save, as in the actual path.
      CreateNCMHeatingDesignDay(tbdBuilding)
      If Not bgw Is Nothing AndAlso bgw.CancellationPending Then
        Return False
      End If

                    '
                    'Save the new tbd file
                    '

                    tbdApp.save()
            ' Released after saving so the Finally block does not release it again.
            EDSL.Controls.FileAccess.ClearCOMObject(tbdApp)
            tbdApp = Nothing

      '
      '
      End If
          End If
          End If
      End If

  Catch ex As Exception
      If Not bgw Is Nothing Then bgw.ReportProgress(-10, strStage)
    ' Unlike GenerateActual, execution continues after the Catch, so the completed messages below
    ' are still sent for a failed run.
    bSuccess = False
    Finally
      If Not tbdApp Is Nothing Then
        EDSL.Controls.FileAccess.ClearCOMObject(tbdApp)
        tbdApp = Nothing
      End If
    End Try


    If Not bgw Is Nothing Then
            bgw.ReportProgress(15, strProgress)

            Dim ProgressMsg As New Collection
            ProgressMsg.Add("Completed")
            ProgressMsg.Add(Functions.ProgressStage.COMPLETED)
            bgw.ReportProgress(ReportType.NextLine, ProgressMsg)
        End If
        ' Cancellation after the work is done still turns the result into False.
        If Not bgw Is Nothing AndAlso bgw.CancellationPending Then
            Return False
        Else
            Return bSuccess
        End If

    End Function

    ''' <summary>
    ''' Splits each internal condition so that every resulting condition serves zones of a single
    ''' system type. For each condition, it collects one representative zone per distinct system
    ''' type among its importable zones. The first type keeps the original condition; each further
    ''' type gets a copy, and the zones of that type are moved onto it. Zones missing from the TPDx
    ''' source field produce a message box and are skipped.
    ''' </summary>
    Private Sub ICBySystemTypeOnly(ByVal tbdBuilding As TBD.Building, ByVal mySourceSet As SourceSet)
        Dim tbdZone As TBD.zone
        Dim tbdIC As TBD.InternalCondition, tbdNewIC As TBD.InternalCondition
        Dim tpdxZone As TPDx.Zone
        Dim zoneCol As System.Collections.ObjectModel.Collection(Of TPDx.Zone)
        Dim i As Integer = 0
        Do While Not tbdBuilding.GetIC(i) Is Nothing
            tbdIC = tbdBuilding.GetIC(i)
            zoneCol = New System.Collections.ObjectModel.Collection(Of TPDx.Zone)
            Dim j As Integer = 0
            Dim k As Integer, m As Integer
            'collect one zone for each system type used by this internal condition
            Do While Not tbdIC.GetZone(j) Is Nothing
                ' Zones rejected by ZoneOKToImport are skipped by advancing j. Every branch of
                ' this loop advances j, which is what lets it end.
                tbdZone = tbdIC.GetZone(j)
                If Not ZoneOKToImport(tbdZone) Then
                    j = j + 1
                Else
                    tpdxZone = TPDxSourceField.ZoneByGUID(tbdZone.GUID)
                    If tpdxZone Is Nothing Then
                        MsgBox("Zone Name '" & tbdZone.name & "' assigned to Internal Condition '" & tbdIC.name & "' not found in zones list.", MsgBoxStyle.OkOnly, "Error")
                    Else
                        Dim bFound As Boolean = False
                        For k = 0 To zoneCol.Count - 1
                            ' -1 marks a zone with no system, so system-less zones compare equal
                            ' and form one group of their own. For example, zones of types A, B, A
                            ' and none give zoneCol [A, B, none], in order of first occurrence.
                            Dim sysType1 As TPDx.tpdxEnums.SystemType = -1
                            Dim sysType2 As TPDx.tpdxEnums.SystemType = -1
                            If Not zoneCol(k).System Is Nothing Then
                                sysType1 = zoneCol(k).System.Type
                            End If
                            If Not tpdxZone.System Is Nothing Then
                                sysType2 = tpdxZone.System.Type
                            End If
                            If sysType1 = sysType2 Then
                                bFound = True
                                Exit For
                            End If
                        Next
                        If Not bFound Then
                            zoneCol.Add(tpdxZone)
                        End If
                    End If
                    j = j + 1
                End If
            Loop
            'create a copy of the internal condition for every further system type
            For m = 0 To zoneCol.Count - 1
                ' Group 0 keeps the original condition; only groups 1 and up get copies.
                If m <> 0 Then
                    tbdNewIC = tbdBuilding.AddIC(tbdIC)
                    ' The copy's name gets "_st_" plus the condition index and the group index, so
                    ' the third group of condition 2 appends "_st_2-2".
                    tbdNewIC.name = tbdNewIC.name & "_st_" & i & "-" & m
                    j = 0
                    ' Rescans the original condition's zones. j is not advanced after a move: the
                    ' zone is taken off tbdIC, and the loop relies on that to bring the next zone
                    ' to index j.
                    Do While Not tbdIC.GetZone(j) Is Nothing
                        tbdZone = tbdIC.GetZone(j)
                        If Not ZoneOKToImport(tbdZone) Then
                            j = j + 1
                        Else
                            tpdxZone = TPDxSourceField.ZoneByGUID(tbdZone.GUID)
                            If tpdxZone Is Nothing Then
                                ' A missing zone is reported again on each extra group's rescan,
                                ' so one missing zone can produce several identical messages.
                                MsgBox("Zone Name '" & tbdZone.name & "' assigned to Internal Condition '" & tbdIC.name & "' not found in zones list.", MsgBoxStyle.OkOnly, "Error")
                                j = j + 1
                            Else
                                Dim sysType1 As TPDx.tpdxEnums.SystemType = -1
                                Dim sysType2 As TPDx.tpdxEnums.SystemType = -1
                                If Not zoneCol(m).System Is Nothing Then
                                    sysType1 = zoneCol(m).System.Type
                                End If
                                If Not tpdxZone.System Is Nothing Then
                                    sysType2 = tpdxZone.System.Type
                                End If
                                If sysType1 = sysType2 Then
                                    ' The zone gains the copy and then leaves tbdIC. Leaving tbdIC
                                    ' is what moves the scan forward, since j stays the same.
                                    tbdZone.AssignIC(tbdNewIC, True)
                                    tbdZone.AssignIC(tbdIC, False)
                                Else
                                    ' Zones of other system types stay on the original condition;
                                    ' a later group's pass may still move them.
                                    j = j + 1
                                End If
                            End If
                        End If
                    Loop
                End If
            Next
            ' Moves on to the next condition by index; the index also feeds the "_st_" names of
            ' this condition's copies.
            i = i + 1
        Loop
    End Sub
End Class
