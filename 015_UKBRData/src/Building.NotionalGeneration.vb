' Builds the notional-building TBD file for one source set inside the current run. It copies the
' source set's notional TBD into the run directory and registers it as a new BuildingSet. It then
' opens the copy through the TBD COM document and applies a fixed sequence of Project.Building
' adjustments before saving. Progress goes to an optional BackgroundWorker, and cancellation is
' checked between every stage. Any exception is turned into a False result, reported with a stage
' code.
Imports UKBRData.CommonFunctions
Imports UKBRData.SharedFunctions.Project.Run.TBDTemplate
Imports UKBRData.NCMLibrary
Imports System.Math
Imports System.Windows.Forms
Imports System.ComponentModel
Imports TAS3D
Imports TPDx
Imports System.Linq
Imports EDSL.Controls

Partial Public Class Building
    Implements TPDx.IXmlSerialise

    Partial Private Class NotionalGenerationObj
        ''' <summary>
        ''' Acts only when data's runtime type is exactly SourceSet, since GetType Is does not match
        ''' subclasses. Any other object skips all work and returns True. Nothing in data makes
        ''' data.GetType throw inside the Try, so the Catch reports code 2024 and the result is
        ''' False.
        ''' </summary>
        Public Function GenerateNotional(ByVal data As Object, Optional ByVal bgw As BackgroundWorker = Nothing) As Boolean
            ' Stage code, updated before each risky step, so the Catch can report through
            ' ReportProgress(-10, lCert) which stage failed.
            Dim lCert As Integer = 2024
            Dim bSuccess As Boolean = True
            Dim tTBD As TBD.TBDDocument = Nothing
            ' Holds the last stage message; after the Try it is reported again with progress 15.
            Dim msg As String = ""
            Try
                msg = "Opening TBD File"
                If Not bgw Is Nothing Then bgw.ReportProgress(1, msg)

                ' Returning from inside the Try still runs the Finally, but skips the completion
                ' reports that follow the Try block.
                If bgw IsNot Nothing AndAlso bgw.CancellationPending Then
                    Return False
                End If

                If data.GetType Is GetType(SourceSet) Then
                    Dim tSourceSet As SourceSet = CType(data, SourceSet)
                    ' Walks the run's notional BuildingSet list from the end, so Remove does not
                    ' shift entries that have not been visited yet. Entries whose SourceSet is
                    ' this same instance are dropped, so a new one can be added below without a
                    ' duplicate.
                    For i As Integer = Project.CurrentRun.NotionalFileSet.BuildingSet.Count - 1 To 0 Step -1
                        Dim inSourceSet As Boolean = False
                        Dim BSet As BuildingSet = Project.CurrentRun.NotionalFileSet.BuildingSet.Item(i)
                        For Each pSourceSet As SourceSet In Project.Building.SourceSets
                            If BSet.SourceSet Is tSourceSet Then
                                inSourceSet = True
                                Exit For
                            End If
                        Next
                        If inSourceSet = True Then
                            Project.CurrentRun.NotionalFileSet.BuildingSet.Remove(BSet)
                        End If
                    Next i

                    ' Reads as (tSourceSet Is Nothing) = False, so the block runs only for a
                    ' non-null source set.
                    If tSourceSet Is Nothing = False Then
                        With tSourceSet

                            If bgw IsNot Nothing AndAlso bgw.CancellationPending Then
                                Return False
                            End If

                            ' When ReExport is set, the 3D model is exported again without
                            ' external zones before the TBD file is touched.
                            If .ReExport = True Then
                                If Not bgw Is Nothing Then
                                    Dim args As New Collection
                                    args.Add("Preparing 3D model for re-export")
                                    args.Add(25)
                                    bgw.ReportProgress(-1, args)
                                End If
                                ' A False result is turned into an exception so the Catch reports
                                ' stage code 2025 and the function returns False.
                                If Project.Building.ExportWithoutExternalZones(tSourceSet, MsgHandle, liveT3DDoc) = False Then
                                    lCert = 2025
                                    Throw New Exception
                                End If
                            End If

                            If bgw IsNot Nothing AndAlso bgw.CancellationPending Then
                                Return False
                            End If

                            ' If the source notional TBD cannot be opened, the function returns
                            ' False without raising an error or sending the completion report.
                            If FileAccess.TryOpenFile(tSourceSet.NotionalTBD.FilePath) = False Then
                                Return False
                            Else
                                lCert = 2026
                                ' Inserts "_notional" before every ".tbd", ignoring case. For
                                ' example, C:\jobs\Office.TBD becomes C:\jobs\Office_notional.tbd,
                                ' and the last path segment, Office_notional.tbd, is then placed
                                ' in the run directory.
                                Dim NotionalTBDFile As String = Replace(tSourceSet.NotionalTBD.FilePath, ".tbd", "_notional.tbd", , -1, CompareMethod.Text)
                                Dim parts As String() = NotionalTBDFile.Split(IO.Path.DirectorySeparatorChar)
                                Dim tName As String = parts(parts.Length - 1)
                                NotionalTBDFile = Project.CurrentRun.RunDirectory & IO.Path.DirectorySeparatorChar & tName
                                ' Overwrites any copy left by an earlier run, so each generation
                                ' starts from the unmodified source file.
                                System.IO.File.Copy(tSourceSet.NotionalTBD.FilePath, NotionalTBDFile, True)

                                ' The new BuildingSet is registered before the copy is opened and
                                ' processed. It stays in the run's list even if a later stage
                                ' fails or is cancelled.
                                Dim bfs As New BuildingSet
                                bfs.SourceSet = tSourceSet
                                bfs.TBDFile.FilePath = NotionalTBDFile
                                Project.CurrentRun.NotionalFileSet.BuildingSet.Add(bfs)

                                If bgw IsNot Nothing AndAlso bgw.CancellationPending Then
                                    Return False
                                End If

                                If FileAccess.TryOpenFile(NotionalTBDFile) = False Then
                                    Return False
                                Else
                                    lCert = 2027

                                    ' The COM document is created through a retry helper. If
                                    ' creation never succeeds, tTBD stays Nothing and the open
                                    ' call throws, which the Catch reports as stage 2027.
                                    Retry.RetryAction(Sub() tTBD = New TBD.TBDDocument(), 5, 100)

                                    ' An open result of 0 is treated as failure: the COM object is
                                    ' released at once, the user sees a message box, and False is
                                    ' returned.
                                    If tTBD.open(NotionalTBDFile) = 0 Then
                                        FileAccess.ClearCOMObject(tTBD)
                                        tTBD = Nothing
                                        MsgBox("Unable to open notional tbd file.", vbOKOnly, "Error")
                                        Return False
                                    Else
                                        If bgw IsNot Nothing AndAlso bgw.CancellationPending Then
                                            Return False
                                        End If

                                        ' tbdBuilding holds the opened building and is passed to
                                        ' every following stage.
                                        tbdBuilding = tTBD.Building
                                        ' Existing design days are cleared here; the NCM heating
                                        ' design day is created as the last stage before saving.
                                        tbdBuilding.ClearDesignDays()

                                        lCert = 2028
                                        msg = "Removing Airscoops"
                                        If bgw IsNot Nothing Then bgw.ReportProgress(2, msg)
                                        Project.Building.CheckAirscoops(tbdBuilding)

                                        If bgw IsNot Nothing AndAlso bgw.CancellationPending Then
                                            Return False
                                        End If

                                        msg = "Setting Notional Building Elements"
                                        If Not bgw Is Nothing Then
                                            bgw.ReportProgress(3, msg)
                                            Dim args As New Collection
                                            args.Add("Setting building elements")
                                            args.Add(26)
                                            bgw.ReportProgress(-1, args)
                                        End If

                                        lCert = 2029
                                        ' Applies the notional building elements to the opened
                                        ' building, with the worker passed on for progress and
                                        ' cancellation.
                                        NotionalBE(tbdBuilding, tSourceSet, bgw)

                                        If bgw IsNot Nothing AndAlso bgw.CancellationPending Then
                                            Return False
                                        End If

                                        msg = "Calculating Daylight Factors"
                                        If Not bgw Is Nothing Then
                                            bgw.ReportProgress(4, msg)
                                            Dim args As New Collection
                                            args.Add("Setting daylight factors")
                                            args.Add(22)
                                            bgw.ReportProgress(-1, args)
                                        End If

                                        lCert = 2035
                                        ' The daylight factors are calculated for the notional
                                        ' file type first. They are then written into the TBD by
                                        ' SetDFTBDValues in the next stage.
                                        Project.Building.CalcDF(tbdBuilding, BuildFileType.Notional, tSourceSet)

                                        If bgw IsNot Nothing AndAlso bgw.CancellationPending Then
                                            Return False
                                        End If

                                        lCert = 2036
                                        msg = "Setting Daylight Factors"
                                        If bgw IsNot Nothing Then bgw.ReportProgress(7, msg)
                                        Project.Building.SetDFTBDValues(tbdBuilding, BuildFileType.Notional, tSourceSet, bgw)

                                        If bgw IsNot Nothing AndAlso bgw.CancellationPending Then
                                            Return False
                                        End If

                                        msg = "Setting Internal Conditions by System Type"
                                        If Not bgw Is Nothing Then
                                            bgw.ReportProgress(8, msg)
                                            Dim args As New Collection
                                            args.Add("Setting internal conditions")
                                            args.Add(21)
                                            bgw.ReportProgress(-1, args)
                                        End If

                                        lCert = 2037
                                        ' The internal-condition stages run in a fixed order: by
                                        ' system type, by daylight strategy, lighting-gain
                                        ' adjustment, and then the notional adjustment.
                                        Project.Building.ICBySystemTypeOnly(tbdBuilding, tSourceSet)

                                        If bgw IsNot Nothing AndAlso bgw.CancellationPending Then
                                            Return False
                                        End If

                                        msg = "Setting Internal Conditions by Daylight Strategy"
                                        If Not bgw Is Nothing Then bgw.ReportProgress(6, msg)

                                        lCert = 2038
                                        Project.Building.ICByNotionalDaylightStrategy(tbdBuilding, tSourceSet)

                                        If bgw IsNot Nothing AndAlso bgw.CancellationPending Then
                                            Return False
                                        End If

                                        msg = "Adjusting Internal Conditions by Lighting Gain"
                                        If Not bgw Is Nothing Then
                                            bgw.ReportProgress(10, msg)
                                            Dim args As New Collection
                                            args.Add("Adjusting internal conditions")
                                            args.Add(24)
                                            bgw.ReportProgress(-1, args)
                                        End If

                                        lCert = 2039
                                        Project.Building.ICAdjustLightingGain(tbdBuilding, BuildFileType.Notional, tSourceSet, bgw)

                                        If bgw IsNot Nothing AndAlso bgw.CancellationPending Then
                                            Return False
                                        End If

                                        msg = "Adjusting Internal Conditions for Notional"
                                        If Not bgw Is Nothing Then bgw.ReportProgress(10, msg)

                                        lCert = 2040
                                        ' Reaches AdjustICNotional through the Project member of
                                        ' Project.Building.
                                        Project.Building.Project.Building.AdjustICNotional(tbdBuilding, tSourceSet)

                                        If bgw IsNot Nothing AndAlso bgw.CancellationPending Then
                                            Return False
                                        End If

                                        msg = "Calculating Building Alpha"
                                        If Not bgw Is Nothing Then
                                            bgw.ReportProgress(12, msg)
                                            Dim args As New Collection
                                            args.Add("Calculating building alpha")
                                            args.Add(23)
                                            bgw.ReportProgress(-1, args)
                                        End If

                                        lCert = 2041
                                        ' Building alpha is calculated after all
                                        ' internal-condition adjustments have been applied.
                                        Project.Building.CalcBuildingAlpha(tbdBuilding, BuildFileType.Notional, tSourceSet)

                                        If bgw IsNot Nothing AndAlso bgw.CancellationPending Then
                                            Return False
                                        End If

                                        msg = "Creating NCM Design Day"
                                        If Not bgw Is Nothing Then
                                            bgw.ReportProgress(14, msg)
                                            Dim args As New Collection
                                            args.Add("Creating NCM design day")
                                            args.Add(15)
                                            bgw.ReportProgress(-1, args)
                                        End If

                                        lCert = 2042
                                        Project.Building.CreateNCMHeatingDesignDay(tbdBuilding)
                                        If bgw IsNot Nothing AndAlso bgw.CancellationPending Then
                                            Return False
                                        End If

                                        ' Saving happens only when every stage has completed
                                        ' without cancellation or error. Otherwise the copied file
                                        ' on disk keeps its copied content, and the in-memory
                                        ' changes are released unsaved.
                                        tTBD.save()
                                        ' Releases the COM document and clears the reference, so
                                        ' the Finally does not release it a second time.
                                        FileAccess.ClearCOMObject(tTBD)
                                        tTBD = Nothing
                                    End If
                                End If
                            End If
                        End With
                    End If

                End If
            Catch ex As Exception
                ' Every exception is absorbed here. The stage code is sent with progress value
                ' -10, and the result becomes False while execution carries on to the completion
                ' reports.
                If bgw IsNot Nothing Then bgw.ReportProgress(-10, lCert)
                bSuccess = False
            Finally
                ' Runs on every exit path, including early returns and exceptions, so the COM
                ' document is released when it is still held.
                If tTBD IsNot Nothing Then
                    FileAccess.ClearCOMObject(tTBD)
                    tTBD = Nothing
                End If
            End Try
            ' Reached after normal completion or a caught exception, but not after the early
            ' returns inside the Try. The last stage message is sent again with progress 15,
            ' followed by the "Completed" entry.
            If Not bgw Is Nothing Then
                bgw.ReportProgress(15, msg)
                Dim args As New Collection
                args.Add("Completed")
                args.Add(7)
                bgw.ReportProgress(-1, args)
            End If

            ' A cancellation requested while the final reports were being sent still makes the
            ' result False, even if every stage succeeded.
            If bgw IsNot Nothing AndAlso bgw.CancellationPending Then
                Return False
            Else
                Return bSuccess
            End If
        End Function
    End Class

End Class
