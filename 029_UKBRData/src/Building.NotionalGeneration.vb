' Builds the notional model for one source set. The source set's notional TBD file is copied into
' the run directory under a "_notional" name and registered as a BuildingSet of the run's notional
' file set. The copy is then opened through the TBD COM server and passed through a fixed sequence
' of Building methods: notional elements, daylight factors, internal conditions, lighting-gain and
' notional adjustments, building alpha and the NCM heating design day. After that it is saved.
' Progress and cancellation go through an optional BackgroundWorker between stages. errorNo is
' updated before each stage so a caught exception reports where it failed. GetExternalArea is a
' separate surface-area helper.
Imports Ionic
Imports System.IO
Imports UKBRData.SharedFunctions
Imports System.ComponentModel
Imports UKBRData.UKBRUserMsg
Imports UKBRData.DADSCalcAnnualOutput
Imports UKBRData.DADSCalcMonDayTSOutput
Imports UKBRData.DADSCalcMonDaySHOutput
Imports System.Math
Imports System.Linq
Imports System.Xml.Serialization
Imports EDSL.Controls

Partial Public Class Building
    Implements TPDx.IXmlSerialise

    Partial Private Class NotionalGenerationObj


        ''' <summary>
        ''' Returns True when the run finishes or when data is not a SourceSet. Returns False on
        ''' cancellation, on a file that can't be opened, or on a caught exception. Only an object
        ''' whose exact runtime type is SourceSet is processed; any other value, including a
        ''' subclass, skips straight to the final progress report.
        ''' </summary>
        Function GenerateNotional(ByVal data As Object, Optional ByVal bgw As BackgroundWorker = Nothing, Optional isEcobim As Boolean = False) As Boolean
            ' errorNo is reassigned before each stage. Its last value is what the Catch block
            ' reports, so a new stage needs its own assignment placed before the call that can
            ' fail.
            Dim errorNo As Integer = 2024
            Dim complete As Boolean = True
            Dim msg As String = ""

            Try
                msg = "Opening TBD File"
                If Not bgw Is Nothing Then bgw.ReportProgress(1, msg)
                If bgw.CancellationPending Then
                    Return False
                End If

                errorNo = 2001
                ' Starts from the project's current run, but a runData field holding a Run takes
                ' its place, so the copy and registration below go to that run instead.
                Dim r As Run = Project.CurrentRun
                If Not runData Is Nothing AndAlso runData.GetType = GetType(Run) Then
                    r = runData
                End If

                'remove old notional buildingset
                Dim newSS As SourceSet
                If data.GetType = GetType(SourceSet) Then
                    newSS = data

                    ' remove old notional buildingset (for repeated runs)
                    For ssindex As Integer = r.NotionalFileSet.BuildingSet.Count - 1 To 0 Step -1
                        Dim on_ssFound = False
                        Dim ssObj As BuildingSet = r.NotionalFileSet.BuildingSet(ssindex)
                        For Each ss As SourceSet In Project.Building.SourceSets
                            ' A building set is dropped when it refers to this same SourceSet
                            ' object. A repeated run therefore does not keep the earlier entry
                            ' next to the one added below.
                            If ssObj.SourceSet Is newSS Then
                                on_ssFound = True
                                Exit For
                            End If
                        Next
                        If on_ssFound Then
                            r.NotionalFileSet.BuildingSet.Remove(ssObj)
                        End If
                    Next


                    If Not newSS Is Nothing Then
                        If bgw.CancellationPending Then
                            Return False
                        End If
                        Dim newNotionalTbd As String
                        Dim newNotionalTbdFileName As String
                        Dim NewRunNotionalTbdFilePath As String

                        ' Re-export rebuilds the model without external zones before the notional
                        ' file is used. A False result sets errorNo 2025 and throws, which ends in
                        ' the Catch block.
                        If newSS.ReExport Then
                            If Not bgw Is Nothing Then
                                Dim collA As New Microsoft.VisualBasic.Collection
                                collA.Add("Preparing 3D model for re-export")
                                collA.Add(25)
                                ' The -1 progress value carries a two-item collection of label and
                                ' number instead of a plain message. The other ReportProgress
                                ' calls in this method follow the same pattern.
                                bgw.ReportProgress(-1, collA)
                            End If
                            'rebuild the amendents to the model following reprocessing of internal zones
                            If Not Project.Building.ExportWithoutExternalZones(newSS, MsgHandle, liveT3DDoc) Then
                                errorNo = 2025
                                Throw New Exception
                            End If
                        End If
                        If bgw.CancellationPending Then
                            Return False
                        End If
                        'attempt to open the tbd file
                        If Not EDSL.Controls.FileAccess.TryOpenFile(newSS.NotionalTBD.FilePath) Then
                            Return False
                        End If

                        errorNo = 2026
                        'copy notional tbd file into run directory
                        newNotionalTbd = Replace(newSS.NotionalTBD.FilePath, ".tbd", "_notional.tbd", , ,
                                                  CompareMethod.Text)
                        newNotionalTbdFileName = newNotionalTbd.Split("\")(newNotionalTbd.Split("\").Length - 1)
                        NewRunNotionalTbdFilePath = r.RunDirectory & "\" & newNotionalTbdFileName
                        ' A missing run directory raises errorNo 2055 before any copy is
                        ' attempted.
                        If Not My.Computer.FileSystem.DirectoryExists(r.RunDirectory) Then
                            errorNo = 2055
                            Throw New Exception
                        End If
                        ' Overwrite is True, so a copy left by an earlier run of the same source
                        ' set is replaced. The source file itself is never edited; every later
                        ' change goes to the copy.
                        System.IO.File.Copy(newSS.NotionalTBD.FilePath,
                                            NewRunNotionalTbdFilePath,
                                            True)

                        'Add to source set manager
                        Dim newBs As New BuildingSet
                        With newBs
                            .SourceSet = newSS

                            .TBDFile.FilePath = NewRunNotionalTbdFilePath
                        End With
                        ' The new building set is registered before the copy is opened. It
                        ' therefore stays in the run's notional file set even if a later stage
                        ' fails or is cancelled.
                        r.NotionalFileSet.BuildingSet.Add(newBs)


                        If bgw.CancellationPending Then
                            Return False
                        End If
                        'attempt to open the tbd file
                        If Not EDSL.Controls.FileAccess.TryOpenFile(NewRunNotionalTbdFilePath) Then
                            Return False
                        End If

                        'open the tbd file
                        errorNo = 2027
                        Dim tbdApp2 As Object
                        tbdApp2 = Nothing
                        ' Fills tbdApp2 with a late-bound TBD COM object. The open, Building and
                        ' save calls below are resolved at run time.
                        EDSL.Controls.FileAccess.Retry_ComObjectCreation(tbdApp2, ProgID.TBD)
                        ' If open fails, the COM object is released and the user is shown a
                        ' message box. Exit Function then returns the Boolean default, False, and
                        ' skips the final progress report.
                        If tbdApp2.open(NewRunNotionalTbdFilePath) = False Then
                            EDSL.Controls.FileAccess.ClearCOMObject(tbdApp2)
                            tbdApp2 = Nothing
                            MsgBox("Unable to open notional tbd file.", MsgBoxStyle.OkOnly, "Error")
                            Exit Function
                        End If

                        If bgw.CancellationPending Then
                            Return False
                        End If

                        'Now set all notional building elements
                        'Create building object
                        tbdBuilding = tbdApp2.Building

                        ' Existing design days are cleared so that the only design day left is the
                        ' NCM heating design day created at the end of this sequence.
                        tbdBuilding.ClearDesignDays()

                        'remove airscoops from tbd
                        errorNo = 2028
                        ' Airscoop checking is skipped for EcoBIM runs; every other stage runs for
                        ' both.
                        If Not isEcobim Then
                            msg = "Removing Airscoops"
                            If Not bgw Is Nothing Then bgw.ReportProgress(2, msg)
                            Project.Building.CheckAirscoops(tbdBuilding)
                        End If

                        If bgw.CancellationPending Then
                            Return False
                        End If
                        'Set notional building elements
                        msg = "Setting Notional Building Elements"
                        If Not bgw Is Nothing Then
                            bgw.ReportProgress(3, msg)

                            Dim collA As New Microsoft.VisualBasic.Collection
                            collA.Add("Setting building elements")
                            collA.Add(26)
                            bgw.ReportProgress(-1, collA)
                        End If

                        errorNo = 2029
                        ' From here each Building call receives the same tbdBuilding, already
                        ' modified by the calls before it. The order of the stages is therefore
                        ' part of the result.
                        NotionalBE(tbdBuilding, newSS, bgw)

                        If bgw.CancellationPending Then
                            Return False
                        End If

                        'Calc daylight factors
                        msg = "Calculating Daylight Factors"
                        If Not bgw Is Nothing Then
                            bgw.ReportProgress(4, msg)

                            Dim collA As New Microsoft.VisualBasic.Collection
                            collA.Add("Setting daylight factors")
                            collA.Add(22)
                            bgw.ReportProgress(-1, collA)
                        End If

                        errorNo = 2035
                        Project.Building.CalcDF(tbdBuilding, BuildFileType.Notional, newSS)

                        ' Parasitic power is calculated per zone from its wall-to-floor area
                        ' ratio, target illuminance, the project country and the zone itself. It
                        ' is stored on the source set's zone lighting data, not in the TBD file.
                        For Each tbdZone In newSS.Zones
                            tbdZone.CurrentLights.NotionalParasiticPower =
                                CDbl(newSS.Building.CalcNotionalParasiticPower(tbdZone.WallFloorAreaRatio,
                                                                               tbdZone.CurrentLights.
                                                                                   TargetIlluminance, Project.Building.
                                                                                   Country,
                                                                               tbdZone))
                        Next

                        If bgw.CancellationPending Then
                            Return False
                        End If
                        'Set DF
                        errorNo = 2036
                        msg = "Setting Daylight Factors"
                        If Not bgw Is Nothing Then bgw.ReportProgress(7, msg)
                        Project.Building.SetDFTBDValues(tbdBuilding, BuildFileType.Notional, newSS, bgw)

                        If bgw.CancellationPending Then
                            Return False
                        End If
                        'remove unused ics
                        errorNo = 2054
                        ' Internal conditions left unused in the notional file are removed before
                        ' conditions are reassigned by system type and daylight strategy.
                        Project.Building.ICRemoveUnused(tbdBuilding, bgw)

                        If bgw.CancellationPending Then
                            Return False
                        End If
                        'Set initial internal conditions by system type
                        msg = "Setting Internal Conditions by System Type"
                        If Not bgw Is Nothing Then
                            bgw.ReportProgress(8, msg)

                            Dim collA As New Microsoft.VisualBasic.Collection
                            collA.Add("Setting internal conditions")
                            collA.Add(21)
                            bgw.ReportProgress(-1, collA)
                        End If

                        errorNo = 2037
                        Project.Building.ICBySystemTypeOnly(tbdBuilding, newSS)

                        If bgw.CancellationPending Then
                            Return False
                        End If

                        msg = "Setting Internal Conditions by Daylight Strategy"
                        If Not bgw Is Nothing Then bgw.ReportProgress(6, msg)

                        errorNo = 2038
                        Project.Building.ICByNotionalDaylightStrategy(tbdBuilding, newSS)

                        If bgw.CancellationPending Then
                            Return False
                        End If

                        'Adjust ics based on lighting gain
                        msg = "Adjusting Internal Conditions by Lighting Gain"
                        If Not bgw Is Nothing Then
                            bgw.ReportProgress(10, msg)

                            Dim collA As New Microsoft.VisualBasic.Collection
                            collA.Add("Adjusting internal conditions")
                            collA.Add(24)
                            bgw.ReportProgress(-1, collA)
                        End If

                        errorNo = 2039
                        Project.Building.ICAdjustLightingGain(tbdBuilding, BuildFileType.Notional, newSS, bgw)

                        If bgw.CancellationPending Then
                            Return False
                        End If

                        msg = "Adjusting Internal Conditions for Notional"
                        If Not bgw Is Nothing Then bgw.ReportProgress(10, msg)

                        errorNo = 2040
                        Project.Building.Project.Building.AdjustICNotional(tbdBuilding, newSS)

                        If bgw.CancellationPending Then
                            Return False
                        End If


                        msg = "Calculating Building Alpha"
                        If Not bgw Is Nothing Then
                            bgw.ReportProgress(12, msg)

                            Dim collA As New Microsoft.VisualBasic.Collection
                            collA.Add("Calculating building alpha")
                            collA.Add(23)
                            bgw.ReportProgress(-1, collA)
                        End If

                        errorNo = 2041
                        Project.Building.CalcBuildingAlpha(tbdBuilding, BuildFileType.Notional, newSS)

                        If bgw.CancellationPending Then
                            Return False
                        End If

                        'Create NCM design day
                        msg = "Creating NCM Design Day"
                        If Not bgw Is Nothing Then
                            bgw.ReportProgress(14, msg)

                            Dim collA As New Microsoft.VisualBasic.Collection
                            collA.Add("Creating NCM design day")
                            collA.Add(15)
                            bgw.ReportProgress(-1, collA)
                        End If

                        errorNo = 2042
                        ' The heating design day is the last change written to the file; saving
                        ' follows immediately after the cancellation check.
                        Project.Building.CreateNCMHeatingDesignDay(tbdBuilding)

                        If bgw.CancellationPending Then
                            Return False
                        End If

                        ' Saving writes every stage's changes into the run copy. The COM object is
                        ' then released and the reference cleared.
                        tbdApp2.save()
                        EDSL.Controls.FileAccess.ClearCOMObject(tbdApp2)
                        tbdApp2 = Nothing

                    End If
                End If
            Catch ex As Exception
                ' The error status is reported with the stage's errorNo as user state, and
                ' complete becomes False. Execution then continues to the final progress report.
                bgw.ReportProgress(ReportMessageStatus.Error, errorNo)
                complete = False
            End Try

            ' Reached after success or a caught exception, so listeners always get a closing step
            ' 15 and a "Completed" item.
            If Not bgw Is Nothing Then
                bgw.ReportProgress(15, msg)
                Dim collection As New Microsoft.VisualBasic.Collection
                collection.Add("Completed")
                collection.Add(7)
                bgw.ReportProgress(-1, collection)
            End If

            ' A pending cancellation wins over complete, so a cancelled run returns False even
            ' when all stages finished.
            If bgw.CancellationPending Then
                Return False
            Else
                Return complete
            End If
        End Function
        ''' <summary>
        ''' Calculate External Area of a tbd zone surface
        ''' </summary>
        ''' <param name="tbdSurf">Input zone surface</param>
        ''' <returns>External Area</returns>
        Function GetExternalArea(tbdSurf As TBD.zoneSurface) As Double
            ' internalArea is the surface's inner face area; the code treats the rest of area as
            ' the offset to the outer side.
            Dim intA As Double = tbdSurf.internalArea
            Dim offset As Double = tbdSurf.area - intA
            ' The offset is doubled. For example, internalArea 10 and area 12 give an offset of 2,
            ' doubled to 4, and a result of 14, which equals 2 × area − internalArea.
            Dim extOffset As Double = offset * 2
            ' If area equals internalArea the result is internalArea. An area smaller than
            ' internalArea gives a result below it.
            Return intA + extOffset
        End Function
    End Class
End Class
