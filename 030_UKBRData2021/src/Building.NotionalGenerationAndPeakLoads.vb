' Prepares notional-building models and peak-load data for a building's plant simulation.
' SetupActualCoilSizing gives the plant, system and PV components of a TPDx model one of two
' shared design conditions, one for cooling and one for heating. NotionalGenerationObj copies a
' source set's notional TBD file into the current run directory and edits it in a fixed order of
' building-level steps: geometry, daylight factors, internal conditions, alpha and design day.
' Between steps it reports progress and checks for cancellation through a BackgroundWorker.
' DictionaryGenObj reads the model's TSD result files into per-zone and per-system dictionaries,
' after checking that zone GUIDs are unique across every file. ICHVACPair and CombinedZone are
' small value holders.
Option Strict Off
Option Explicit On

Imports TBD
Imports TAS3D
Imports TPDx = TPDx2021
Imports EDSL.Controls
Imports System.IO
Imports System.Windows.Forms
Imports System.Threading
Imports EDSL.Controls.FileAccess


Partial Public Class Building
    Implements TPDx.IXmlSerialise


#Region "Define UKBR variables"

#End Region

    ''' <summary>
    ''' Creates one cooling and one heating design condition, adds both to the plantroom, and
    ''' assigns these same two instances to the sized components, so sizing refers to just these two
    ''' conditions. Plant components are handled first, then system and system-member components,
    ''' then PV renewables. Components of any other type keep whatever design condition they already
    ''' had. Each CType cast relies on ComponentType matching the concrete class; a mismatch raises
    ''' InvalidCastException.
    ''' </summary>
    Private Sub SetupActualCoilSizing(tpdxModel As TPDx.Model)

        ' The numeric arguments go unchanged to the TPDx DesignCondition constructor. This
        ' "Summer" instance is the one that chillers, cooling coils, DHW-sized CHP and PV panels
        ' are pointed at.
        Dim coolDesignCond As New TPDx.DesignCondition(TPDx.tpdxEnums.DesignConditionType.CoolingDay, "Summer", 2881, 6552)
        tpdxModel.Plantroom.DesignConditions.Add(coolDesignCond)

        ' The heating instance is shared by boilers, unitary and zone heaters, heat coils and CHP
        ' units not sized for DHW.
        Dim heatDesignCond As New TPDx.DesignCondition(TPDx.tpdxEnums.DesignConditionType.HeatingDay, "NCM Design Day", 1, 24)
        tpdxModel.Plantroom.DesignConditions.Add(heatDesignCond)

        For Each circuit In tpdxModel.Plantroom.Circuits

            For Each tpdxComponent As TPDx.compBase In circuit.Components

                Dim type As TPDx.tpdxEnums.ComponentType
                type = tpdxComponent.ComponentType
                Select Case type
                    Case TPDx.tpdxEnums.ComponentType.Boiler
                        CType(tpdxComponent, TPDx.compBoiler).DesignCondition = heatDesignCond

                    Case TPDx.tpdxEnums.ComponentType.Chiller
                        CType(tpdxComponent, TPDx.compChiller).DesignCondition = coolDesignCond

                    Case TPDx.tpdxEnums.ComponentType.AbsChiller
                        CType(tpdxComponent, TPDx.compAbsChiller).DesignCondition = coolDesignCond

                    ' CHP follows its size method: a unit sized for DHW takes the cooling
                    ' condition, and every other size method takes the heating condition.
                    Case TPDx.tpdxEnums.ComponentType.CHP
                        Dim compCHP As TPDx.compCHP = CType(tpdxComponent, TPDx.compCHP)
                        If compCHP.SizeMethod = TPDx.tpdxEnums.CHPSizeMethod.DHW Then
                            compCHP.DesignCondition = coolDesignCond
                        Else
                            compCHP.DesignCondition = heatDesignCond
                        End If


                End Select
            Next
        Next

        For Each hvacSystem In tpdxModel.Systems

            ' Nothing entries in Systems are skipped rather than dereferenced, and so are their
            ' members.
            If hvacSystem IsNot Nothing Then

                For Each tpdxComponent As TPDx.compBase In hvacSystem.Components
                    Dim type As TPDx.tpdxEnums.ComponentType
                    type = tpdxComponent.ComponentType
                    Select Case type
                        Case TPDx.tpdxEnums.ComponentType.CoolCoil
                            CType(tpdxComponent, TPDx.compCoolCoil).DesignCondition = coolDesignCond

                        ' Both the unitary heater and the zone heating types are cast to
                        ' compZoneHeating, so both component types must be backed by that class.
                        Case TPDx.tpdxEnums.ComponentType.UnitaryHeater_Type, TPDx.tpdxEnums.ComponentType.ZoneHeating_Type
                            CType(tpdxComponent, TPDx.compZoneHeating).DesignCondition = heatDesignCond

                        Case TPDx.tpdxEnums.ComponentType.HeatCoil
                            CType(tpdxComponent, TPDx.compHeatCoil).DesignCondition = heatDesignCond
                    End Select
                Next
                ' Member components get the same assignments as the system's own components, so
                ' coils and heaters nested inside members also use the two shared conditions.
                For Each member As TPDx.HVACSystemMember In hvacSystem.Members

                    For Each tpdxComponent As TPDx.compBase In member.Components
                        Dim type As TPDx.tpdxEnums.ComponentType
                        type = tpdxComponent.ComponentType
                        Select Case type
                            Case TPDx.tpdxEnums.ComponentType.CoolCoil
                                CType(tpdxComponent, TPDx.compCoolCoil).DesignCondition = coolDesignCond

                            Case TPDx.tpdxEnums.ComponentType.UnitaryHeater_Type, TPDx.tpdxEnums.ComponentType.ZoneHeating_Type
                                CType(tpdxComponent, TPDx.compZoneHeating).DesignCondition = heatDesignCond

                            Case TPDx.tpdxEnums.ComponentType.HeatCoil
                                CType(tpdxComponent, TPDx.compHeatCoil).DesignCondition = heatDesignCond
                        End Select
                    Next
                Next

            End If

        Next

        'Setup any renewables installed with a PV panel
        For Each r As TPDx.Renewable In tpdxModel.Plantroom.Renewables

            ' Only PV renewables get a design condition; the cast to PVPanel assumes every
            ' renewable of type PV is that class.
            If r.Type = TPDx.tpdxEnums.RenewableType.PV Then

                Dim pv As TPDx.PVPanel = CType(r, TPDx.PVPanel)

                'Currently only rooftop PV is included in the UKBR builder, so use summer design condition.
                pv.DesignCondition = coolDesignCond

            End If

        Next

    End Sub

    ''' <summary>
    ''' Runs notional-model generation for one source set, usually on a worker thread. The
    ''' constructor captures the data object, worker, project, message handle and the optional live
    ''' 3D document and Run. Run forwards the stored data and worker to GenerateNotional.
    ''' GenerateNotional stores the opened TBD building and calls NotionalBE and the Building
    ''' methods on it in turn.
    ''' </summary>
    Private Class NotionalGenerationObj

        ''' <summary>
        ''' Assigned in GenerateNotional from the opened notional document. It is read only after
        ''' that assignment.
        ''' </summary>
        Private tbdBuilding As TBD.Building

        ''' <summary>
        ''' Expected to be a SourceSet. Any other type makes GenerateNotional skip all work and
        ''' still report success.
        ''' </summary>
        Private DataObj As Object
        Private BGWObj As Global.System.ComponentModel.BackgroundWorker
        Private Project As Project

        ''' <summary>
        ''' Passed on to ExportWithoutExternalZones when the source set is flagged for re-export.
        ''' </summary>
        Private MsgHandle As Integer


        'Live T3D model and Run data variables passed in from CalcUKBRNotional Task. Used when running generation from Export Dialog
        Private liveT3DDoc As TAS3D.T3DDocument = Nothing
        ''' <summary>
        ''' Declared as Run but filled from an Object parameter. Under Option Strict Off the
        ''' assignment converts at run time, and GenerateNotional uses the value only when its exact
        ''' type is Run.
        ''' </summary>
        Private runData As Run = Nothing

        '
        ' Constructor
        '
        Public Sub New(ByVal data As Object, ByVal bgw As System.ComponentModel.BackgroundWorker, ByVal proj As Project, ByVal handle As Integer,
                       Optional ByVal _t3dDoc As TAS3D.T3DDocument = Nothing, Optional ByVal _runData As Object = Nothing)

            DataObj = data
            BGWObj = bgw
            Project = proj
            MsgHandle = handle

            'Set new variables
            liveT3DDoc = _t3dDoc
            runData = _runData

        End Sub

        ''' <summary>
        ''' Uses the data and worker given to the constructor. Passing isEcobim as True skips the
        ''' airscoop removal step.
        ''' </summary>
        Public Function Run(Optional ByVal isEcobim As Boolean = False) As Boolean

            Return GenerateNotional(DataObj, BGWObj, isEcobim)

        End Function

        '
        ' Generate Notional building definitions
        '
        Public Function GenerateNotional(ByVal data As Object, Optional ByVal bgw As Global.System.ComponentModel.BackgroundWorker = Nothing, Optional ByVal isEcobim As Boolean = False) As Boolean
            ' ErrorLoc records the stage reached, and it is the value sent with progress code -10
            ' when any step throws. That is why each block sets it before doing its work; the
            ' first value covers failures before the first stage.
            Dim ErrorLoc As Integer = 2024
            Dim sucess As Boolean = True
            Dim progressMsg As String = ""
            ' Chosen by Project.Country. Here it only supplies the daylight-strategy comparer used
            ' when splitting internal conditions.
            Dim notionalData As INotionalBuilding = NotionalFactory.CreateNotionalBuilding(Project.Country)
            ' Declared as Object, so the document's open and save calls are late-bound under
            ' Option Strict Off.
            Dim tbdNotionalDoc As Object = Nothing
            ' A worker is created when none is given, so the later CancellationPending and
            ' ReportProgress calls never meet Nothing. WorkerReportsProgress must be True or
            ' ReportProgress throws InvalidOperationException. A new worker never has a
            ' cancellation pending, so in that case every cancellation check passes.
            If bgw Is Nothing Then bgw = New Global.System.ComponentModel.BackgroundWorker With {.WorkerReportsProgress = True}
            Try

                progressMsg = "Opening TBD File"
                If bgw IsNot Nothing Then bgw.ReportProgress(1, progressMsg)

                ' --------------------------------------------------------------------------------
                ' Check for cancellation
                If bgw.CancellationPending Then
                    ' Any Return False inside the Try still runs the Finally block, which releases
                    ' an open TBD document. It does skip the completion messages at the end of the
                    ' method.
                    Return False
                End If


                ErrorLoc = 2001

                ' Defaults to the project's current run. It is replaced only when a Run object was
                ' given to the constructor, which is the export-dialog re-export path.
                Dim currRun As Run = Project.CurrentRun

                'While in the Export Dialog we want to pass in the Run data object to either generate or re-generate the notional models. 
                'If data object passed in is our SourceSet, the Run Data object passed in to this function must be stored in the runData variable.
                'Currently the only way to call this from the export dialog is to re-export.
                If runData IsNot Nothing Then
                    If runData.GetType Is GetType(Run) Then
                        currRun = runData
                    End If
                End If

                ' This is an exact type comparison, so a subclass of SourceSet would not match.
                ' When data is not a SourceSet the whole procedure is skipped and the method
                ' returns True.
                If data.GetType Is GetType(SourceSet) Then

                    Dim notionalSourceSet As SourceSet = data

                    'Remove Any (Not Latest) buildings when we are generating

                    For i As Integer = currRun.NotionalFileSet.BuildingSet.Count - 1 To 0 Step -1

                        Dim hasLatest As Boolean = False
                        Dim bldgset As BuildingSet = currRun.NotionalFileSet.BuildingSet(i)
                        For Each existingSet As SourceSet In Project.Building.SourceSets

                            If bldgset.SourceSet Is notionalSourceSet Then
                                hasLatest = True
                                Exit For
                            End If

                        Next

                        If hasLatest Then
                            currRun.NotionalFileSet.BuildingSet.Remove(bldgset)
                        End If

                    Next

                    'If the notional source set exists
                    If notionalSourceSet IsNot Nothing Then

                        ' --------------------------------------------------------------------------------
                        ' Check for cancellation
                        If bgw.CancellationPending Then
                            Return False
                        End If

                        'If the stored Notional TBD file exists in Runs folder
                        Dim newFilePath As String
                        Dim newFileName As String


                        ' A source set flagged for re-export is first exported again without
                        ' external zones, using the live 3D document when one was passed in. A
                        ' failed export throws with ErrorLoc 2025.
                        If notionalSourceSet.ReExport Then
                            'Export Without External Zones

                            If bgw IsNot Nothing Then
                                ' Progress reports with percentage -1 carry a Collection holding a
                                ' message and an integer instead of a plain string. They are read
                                ' by whatever handles the worker's ProgressChanged event.
                                Dim argCol As Global.Microsoft.VisualBasic.Collection = New Global.Microsoft.VisualBasic.Collection()
                                argCol.Add("Preparing 3D model for re-export", Nothing, Nothing, Nothing)
                                argCol.Add(25, Nothing, Nothing, Nothing)
                                bgw.ReportProgress(-1, argCol)
                            End If


                            If Not Project.Building.ExportWithoutExternalZones(notionalSourceSet, MsgHandle, liveT3DDoc) Then
                                ErrorLoc = 2025
                                Throw New Exception()
                            End If

                        End If

                        ' --------------------------------------------------------------------------------
                        ' Check for cancellation
                        If bgw.CancellationPending Then
                            Return False
                        End If

                        ' If we can access the source tbd file
                        If TryOpenFile(notionalSourceSet.NotionalTBD.FilePath) Then

                            ErrorLoc = 2026

                            ' Replaces ".tbd" case-insensitively at every occurrence. For example,
                            ' "C:\Jobs\Office.TBD" becomes "C:\Jobs\Office_notional.tbd".
                            newFilePath = Replace(notionalSourceSet.NotionalTBD.FilePath, ".tbd", "_notional.tbd", 1, -1, CompareMethod.Text)

                            'Move the file path to the data directory
                            Dim fileParts() As String = newFilePath.Split(IO.Path.DirectorySeparatorChar)
                            ' Only the file name is kept and placed in the run directory. For
                            ' example, "Office_notional.tbd" with run directory "D:\Run1" gives
                            ' "D:\Run1\Office_notional.tbd".
                            newFileName = fileParts(fileParts.Length - 1)
                            newFilePath = currRun.RunDirectory & IO.Path.DirectorySeparatorChar & newFileName

                            If My.Computer.FileSystem.DirectoryExists(currRun.RunDirectory) Then

                                ' Copy overwrites any existing file, so each generation starts
                                ' again from the source set's current notional TBD.
                                System.IO.File.Copy(notionalSourceSet.NotionalTBD.FilePath, newFilePath, True)

                                ' The building set is registered before the copy is edited. It
                                ' therefore stays in the run's notional file set even if a later
                                ' step fails or is cancelled.
                                Dim bset As New BuildingSet
                                bset.SourceSet = notionalSourceSet

                                bset.TBDFile.FilePath = newFilePath

                                currRun.NotionalFileSet.BuildingSet.Add(bset)

                            Else

                                ' A missing run directory is a hard failure, reported with
                                ' ErrorLoc 2055.
                                ErrorLoc = 2055
                                Throw New Exception()

                            End If


                            ' --------------------------------------------------------------------------------
                            ' Check for cancellation
                            If bgw.CancellationPending Then
                                Return False
                            End If

                            If TryOpenFile(newFilePath) Then
                                ' --------------------------------------------------------------------------------
                                ' Open document

                                ErrorLoc = 2027

                                Retry.RetryAction(Sub()

                                                      tbdNotionalDoc = New TBD.TBDDocument

                                                  End Sub, 5, 100)

                                ' A failed open releases the document and shows a message box. It
                                ' then returns False without a -10 error report.
                                If tbdNotionalDoc.open(newFilePath) = False Then

                                    ClearCOMObject(tbdNotionalDoc)
                                    tbdNotionalDoc = Nothing

                                    MsgBox("Unable to open notional tbd file.", MsgBoxStyle.OkOnly, "Error")

                                    Return False

                                End If

                                ' --------------------------------------------------------------------------------
                                ' Check for cancellation
                                If bgw.CancellationPending Then
                                    Return False
                                End If

                                ' The building is kept in the field and passed to every following
                                ' step. The steps run in a fixed order: geometry, daylight
                                ' calculation and values, internal condition cleanup and
                                ' reassignment, lighting and notional adjustments, alpha, then the
                                ' design day.
                                tbdBuilding = tbdNotionalDoc.Building

                                'Remove design days from notional model
                                tbdBuilding.ClearDesignDays()

                                ErrorLoc = 2028
                                ' --------------------------------------------------------------------------------
                                ' Procedure begin ------------------------------------------------------


                                If Not isEcobim Then
                                    ' Airscoop removal is skipped for Ecobim generation.
                                    progressMsg = "Removing Airscoops"

                                    If bgw IsNot Nothing Then bgw.ReportProgress(2, progressMsg)
                                    Project.Building.CheckAirscoops(tbdBuilding)

                                End If

                                ' --------------------------------------------------------------------------------
                                ' Check for cancellation
                                If bgw.CancellationPending Then
                                    Return False
                                End If

                                progressMsg = "Setting Notional Building Elements"

                                If bgw IsNot Nothing Then
                                    bgw.ReportProgress(3, progressMsg)

                                    Dim argCol As Global.Microsoft.VisualBasic.Collection = New Global.Microsoft.VisualBasic.Collection()
                                    argCol.Add("Setting building elements", Nothing, Nothing, Nothing)
                                    argCol.Add(26, Nothing, Nothing, Nothing)
                                    bgw.ReportProgress(-1, argCol)
                                End If

                                ErrorLoc = 2029
                                'Create notional tbd data
                                NotionalBE(tbdBuilding, notionalSourceSet, bgw)

                                ' --------------------------------------------------------------------------------
                                ' Check for cancellation
                                If bgw.CancellationPending Then
                                    Return False
                                End If

                                progressMsg = "Calculating Daylight Factors"

                                If bgw IsNot Nothing Then
                                    bgw.ReportProgress(4, progressMsg)

                                    Dim argCol As Global.Microsoft.VisualBasic.Collection = New Global.Microsoft.VisualBasic.Collection()
                                    argCol.Add("Setting daylight factors", Nothing, Nothing, Nothing)
                                    argCol.Add(22, Nothing, Nothing, Nothing)
                                    bgw.ReportProgress(-1, argCol)
                                End If

                                ErrorLoc = 2035
                                ' Daylight factors are calculated here before SetDFTBDValues runs
                                ' for the same building and source set.
                                Project.Building.CalcDF(tbdBuilding, BuildFileType.Notional, notionalSourceSet)

                                ' --------------------------------------------------------------------------------
                                ' Check for cancellation
                                If bgw.CancellationPending Then
                                    Return False
                                End If

                                ErrorLoc = 2036

                                'Set the Daylight factors - NB - aperture setting removed
                                progressMsg = "Setting Daylight Factors"

                                If bgw IsNot Nothing Then
                                    bgw.ReportProgress(7, progressMsg)
                                End If

                                Project.Building.SetDFTBDValues(tbdBuilding, BuildFileType.Notional, notionalSourceSet, bgw)

                                ' --------------------------------------------------------------------------------
                                ' Check for cancellation
                                If bgw.CancellationPending Then
                                    Return False
                                End If

                                ErrorLoc = 2054

                                'Remove unused internal conditions
                                Project.Building.ICRemoveUnused(tbdBuilding, bgw)

                                ' --------------------------------------------------------------------------------
                                ' Check for cancellation
                                If bgw.CancellationPending Then
                                    Return False
                                End If

                                progressMsg = "Setting Internal Conditions by System Type"

                                If bgw IsNot Nothing Then
                                    bgw.ReportProgress(8, progressMsg)

                                    Dim argCol As Global.Microsoft.VisualBasic.Collection = New Global.Microsoft.VisualBasic.Collection()
                                    argCol.Add("Setting internal conditions", Nothing, Nothing, Nothing)
                                    argCol.Add(21, Nothing, Nothing, Nothing)
                                    bgw.ReportProgress(-1, argCol)
                                End If

                                ErrorLoc = 2037
                                'Set IC by principal activity matching
                                Project.Building.ICBySystemTypeOnly(tbdBuilding, notionalSourceSet)

                                ' --------------------------------------------------------------------------------
                                ' Check for cancellation
                                If bgw.CancellationPending Then
                                    Return False
                                End If

                                'Adjust IC by lighting gain
                                'Shell and Core will be split into daylight and core zones - these need to be 
                                'zones or otherwise excluded from the HHRs.
                                progressMsg = "Setting Internal Conditions by Daylight Strategy"

                                If bgw IsNot Nothing Then
                                    bgw.ReportProgress(6, progressMsg)
                                End If

                                ErrorLoc = 2038
                                'Adjust IC based upon split zones having shell
                                Project.Building.ICByDaylightStrategy(tbdBuilding, notionalSourceSet, AddressOf notionalData.Lighting.NotionalDaylightStrategyComparerForICSplitting)

                                ' --------------------------------------------------------------------------------
                                ' Check for cancellation
                                If bgw.CancellationPending Then
                                    Return False
                                End If

                                progressMsg = "Adjusting Internal Conditions by Lighting Gain"

                                If bgw IsNot Nothing Then
                                    bgw.ReportProgress(10, progressMsg)

                                    Dim argCol As Global.Microsoft.VisualBasic.Collection = New Global.Microsoft.VisualBasic.Collection()
                                    argCol.Add("Adjusting internal conditions", Nothing, Nothing, Nothing)
                                    argCol.Add(24, Nothing, Nothing, Nothing)
                                    bgw.ReportProgress(-1, argCol)
                                End If

                                ErrorLoc = 2039
                                Project.Building.ICAdjustLightingGain(tbdBuilding, BuildFileType.Notional, notionalSourceSet, bgw)

                                ' --------------------------------------------------------------------------------
                                ' Check for cancellation
                                If bgw.CancellationPending Then
                                    Return False
                                End If

                                progressMsg = "Adjusting Internal Conditions for Notional"

                                If bgw IsNot Nothing Then
                                    bgw.ReportProgress(10, progressMsg)
                                End If

                                ErrorLoc = 2040

                                '
                                ' Adjust internal condition for Notional Building
                                '

                                Project.Building.Project.Building.AdjustICNotional(tbdBuilding, notionalSourceSet)

                                ' --------------------------------------------------------------------------------
                                ' Check for cancellation
                                If bgw.CancellationPending Then
                                    Return False
                                End If

                                'Calculate building alpha value - depends on internal conditions & survey data 
                                progressMsg = "Calculating Building Alpha"

                                If bgw IsNot Nothing Then
                                    bgw.ReportProgress(12, progressMsg)

                                    Dim argCol As Global.Microsoft.VisualBasic.Collection = New Global.Microsoft.VisualBasic.Collection()
                                    argCol.Add("Calculating building alpha", Nothing, Nothing, Nothing)
                                    argCol.Add(23, Nothing, Nothing, Nothing)
                                    bgw.ReportProgress(-1, argCol)
                                End If

                                ErrorLoc = 2041
                                ' Runs after every internal condition change above, including the
                                ' notional adjustment.
                                Project.Building.CalcBuildingAlpha(tbdBuilding, BuildFileType.Notional, notionalSourceSet)

                                ' --------------------------------------------------------------------------------
                                ' Check for cancellation
                                If bgw.CancellationPending Then
                                    Return False
                                End If


                                progressMsg = "Creating NCM Design Day"
                                If bgw IsNot Nothing Then
                                    bgw.ReportProgress(14, progressMsg)

                                    Dim argCol As Global.Microsoft.VisualBasic.Collection = New Global.Microsoft.VisualBasic.Collection()
                                    argCol.Add("Creating NCM design day", Nothing, Nothing, Nothing)
                                    argCol.Add(15, Nothing, Nothing, Nothing)
                                    bgw.ReportProgress(-1, argCol)
                                End If

                                ErrorLoc = 2042
                                Project.Building.CreateNCMHeatingDesignDay(tbdBuilding)

                                ' --------------------------------------------------------------------------------
                                ' Check for cancellation
                                If bgw.CancellationPending Then
                                    Return False
                                End If

                                ' --------------------------------------------------------------------------------
                                ' Save document
                                tbdNotionalDoc.save()

                                ' Setting the variable to Nothing after ClearCOMObject stops the
                                ' Finally block from clearing it a second time.
                                ClearCOMObject(tbdNotionalDoc)
                                tbdNotionalDoc = Nothing

                            Else

                                Return False

                            End If

                        Else

                            Return False

                        End If

                    End If

                End If 'Source set

            Catch ex As Exception

                ' Every exception inside the Try ends here. It is reported as code -10 with the
                ' last ErrorLoc set, and the result becomes False.
                bgw.ReportProgress(-10, ErrorLoc)
                sucess = False

            Finally
                If tbdNotionalDoc IsNot Nothing Then
                    ClearCOMObject(tbdNotionalDoc)
                    tbdNotionalDoc = Nothing
                End If
            End Try

            ' Completion messages are sent after both success and a caught failure, but not after
            ' an early Return False.
            If bgw IsNot Nothing Then
                bgw.ReportProgress(15, progressMsg)
                Dim completedCol As Global.Microsoft.VisualBasic.Collection = New Global.Microsoft.VisualBasic.Collection()
                completedCol.Add("Completed", Nothing, Nothing, Nothing)
                completedCol.Add(7, Nothing, Nothing, Nothing)
                bgw.ReportProgress(-1, completedCol)
            End If

            ' A cancellation requested while the final messages were being sent still turns the
            ' result into False.
            If bgw.CancellationPending Then
                Return False
            End If


            Return sucess

        End Function

        ''' <summary>
        ''' Applies notional geometry to the TBD building through a notional object chosen by
        ''' Project.Building.Country. Any failure is reported as -10 with 2029 and rethrown for
        ''' GenerateNotional to catch.
        ''' </summary>
        Private Sub NotionalBE(ByVal tbdBuilding As TBD.Building, ByVal mySourceSet As SourceSet, ByVal bgw As Global.System.ComponentModel.BackgroundWorker)

            Dim ErrorLoc As Integer = 2029

            Dim notionalBuilding As INotionalBuilding = NotionalFactory.CreateNotionalBuilding(Project.Building.Country)

            Try

                notionalBuilding.Geometry.UpdateTBDGeometry(tbdBuilding, Project, mySourceSet)

            Catch ex As Exception

                bgw.ReportProgress(-10, ErrorLoc)
                ' Throw ex rethrows the same exception object, with its stack trace restarting at
                ' this line.
                Throw ex

            End Try

        End Sub

    End Class

    '' Combined zone object - links the Zone and UKBRData Zone object - not a permanent storage object
    Private Class CombinedZone
        ''' <summary>
        ''' Pairs a TPDx zone with the matching building-data zone and has no behaviour of its own.
        ''' </summary>
        Public Property tpdxZone As TPDx.Zone
        Public Property ukbrdataZone As Zone
    End Class

    ''' <summary>
    ''' Holds an activity ID, HVAC system type, multiplicity and excluded flag as one composite key.
    ''' </summary>
    Private Class ICHVACPair

        Public Property ActivityID As Integer
        Public Property hvacType As TPDx.tpdxEnums.SystemType
        Public Property multiplicity As Integer
        Public Property excluded As Boolean

        Public Sub New(ByVal aID As Integer, ByVal type As TPDx.tpdxEnums.SystemType, ByVal multi As Integer, ByVal excluded As Boolean)
            ActivityID = aID
            hvacType = type
            multiplicity = multi
            Me.excluded = excluded
        End Sub

        ''' <summary>
        ''' Returns True only when all four values are equal, and the order of the checks does not
        ''' change the result. For example, a pair built with (5, type, 2, False) matches a call
        ''' with (5, type, 2, False) but not one with (5, type, 3, False).
        ''' </summary>
        Public Function Matches(ByVal aID As Integer, ByVal type As TPDx.tpdxEnums.SystemType, ByVal multi As Integer, ByVal excluded As Boolean) As Boolean
            If type <> hvacType Then Return False
            If aID <> ActivityID Then Return False
            If multi <> multiplicity Then Return False
            If excluded <> Me.excluded Then Return False
            Return True
        End Function

    End Class

    Partial Private Class DictionaryGenObj

        ''' <summary>
        ''' Holds the TSD document currently open inside GenerateDictionaries. The generator methods
        ''' read from this field, and every exit path shown sets it back to Nothing.
        ''' </summary>
        Private tsddoc As TSD.TSDDocument

        ''' <summary>
        ''' Used only for the cancellation checks between dictionary builds.
        ''' </summary>
        Private _thread As System.ComponentModel.BackgroundWorker = Nothing

        'These dictionaries return a building level constant for all zones.
        Private pshDict As New Dictionary(Of String, Double) 'Peak Sensible Heat Demand
        Private pscDict As New Dictionary(Of String, Double) 'Peak Sensible Cooling Demand
        Private mscDict As New Dictionary(Of String, Double) 'Minimum Sensible Cooling Demand
        'These dictionaries return a object level constant for unique HVAC groups.
        Private pghDict As New Dictionary(Of String, Double) 'Peak Gross Heating Demand
        Private pgcDict As New Dictionary(Of String, Double) 'Peak Gross Cooling Demand

        ''' <summary>
        ''' Empties all five dictionaries in place. Because the getters return these same instances,
        ''' dictionaries that callers already hold are emptied too.
        ''' </summary>
        Public Sub Clear()
            pshDict.Clear()
            pscDict.Clear()
            mscDict.Clear()
            pghDict.Clear()
            pgcDict.Clear()
        End Sub

        ''' <summary>
        ''' Fills the five dictionaries for a TPDx model. When SkipFlowSizing is set it writes fixed
        ''' values. Otherwise it reads the TSD files in two passes: the first checks that zone GUIDs
        ''' are unique across all files, and the second runs the generators on each file. Errors are
        ''' caught and shown in a message box, and the dictionaries keep whatever was added before
        ''' the failure.
        ''' </summary>
        Public Sub GenerateDictionaries(model As TPDx.Model, Optional bgw As System.ComponentModel.BackgroundWorker = Nothing)

            Try


                ' A new worker never has a cancellation pending, so without bgw the cancellation
                ' checks never stop the loop.
                _thread = If(bgw, New Global.System.ComponentModel.BackgroundWorker)

                'clear dictionaries before generating them
                Clear()

                ' Read from the per-user application data registry with a default of False. Under
                ' Option Strict Off the returned Object is converted to Boolean.
                If Application.UserAppDataRegistry.GetValue("SkipFlowSizing", False) Then

                    For Each tpdxZone In model.Zones

                        ' Each zone gets 1000.0 for all three zone-level values. Add throws on a
                        ' repeated GUID, and the Catch below handles it.
                        pscDict.Add(tpdxZone.GUID, 1000.0)
                        mscDict.Add(tpdxZone.GUID, 1000.0)
                        pshDict.Add(tpdxZone.GUID, 1000.0)

                    Next

                    For Each hvacSystem In model.Systems

                        ' System totals scale with zone count. For example, a system serving 3
                        ' zones gets 3000.0 for both peak gross heating and peak gross cooling.
                        pghDict.Add(hvacSystem.TPDxGUID, 1000.0 * hvacSystem.Zones.Count)
                        pgcDict.Add(hvacSystem.TPDxGUID, 1000.0 * hvacSystem.Zones.Count)

                    Next

                    ' This mode returns without opening any TSD file.
                    Exit Sub

                End If

                ' These are parallel lists: zoneNames(i) is the name for zoneGUIDs(i), so both
                ' zones can be named in the duplicate message.
                Dim zoneGUIDs As New List(Of String)
                Dim zoneNames As New List(Of String)

                For Each tsdPath As String In model.TSDs

                    ' An unreadable TSD file ends generation without a message. In this first pass
                    ' the dictionaries are still empty.
                    If Not TryOpenFileReadOnly(tsdPath, Project.AutomatedTest) Then

                        Exit Sub

                    End If
                    tsddoc = Nothing
                    Retry.RetryAction(Sub()

                                          tsddoc = New TSD.TSDDocument

                                      End Sub, 5, 100)

                    tsddoc.openReadOnly(tsdPath)

                    ' Zone data is 1-based and is enumerated until GetZoneData returns Nothing.
                    Dim index As Integer = 1
                    Dim buildingData As TSD.BuildingData
                    buildingData = tsddoc.SimulationData.GetBuildingData
                    Do While buildingData.GetZoneData(index) IsNot Nothing

                        Dim zoneGUID As String = buildingData.GetZoneData(index).zoneGUID
                        Dim zoneName As String = buildingData.GetZoneData(index).name

                        ' GUIDs are collected across all TSD files, so one GUID appearing in two
                        ' files is also rejected. The exception is caught below and shown, and the
                        ' dictionaries are left empty.
                        If zoneGUIDs.Contains(zoneGUID) Then
                            Dim i As Integer = zoneGUIDs.IndexOf(zoneGUID)
                            Dim otherZoneName As String = zoneNames(i)
                            Throw New Exception(String.Format("Zones ""{0}"" and ""{1}"" have the same GUID. Cannot proceed.", otherZoneName, zoneName))
                        Else
                            zoneGUIDs.Add(zoneGUID)
                            zoneNames.Add(zoneName)
                        End If

                        index = index + 1

                    Loop

                    ClearCOMObject(tsddoc)
                    tsddoc = Nothing

                Next

                ' The second pass opens each file again and fills the dictionaries. The document
                ' must be open before the generators run, because they read it through the tsddoc
                ' field.
                For Each tsdPath As String In model.TSDs

                    ' An unreadable file here stops generation, leaving entries already added from
                    ' earlier files.
                    If Not TryOpenFileReadOnly(tsdPath, Project.AutomatedTest) Then
                        Exit Sub
                    End If

                    tsddoc = Nothing

                    Retry.RetryAction(Sub()

                                          tsddoc = New TSD.TSDDocument

                                      End Sub, 5, 100)


                    tsddoc.openReadOnly(tsdPath)
                    GenPSHDict()

                    ' After each generator, a pending cancellation releases the document and
                    ' stops, and the dictionaries keep their partial results.
                    If _thread.CancellationPending Then
                        ClearCOMObject(tsddoc)
                        tsddoc = Nothing
                        Exit Sub
                    End If

                    GenPSCDict()

                    If _thread.CancellationPending Then
                        ClearCOMObject(tsddoc)
                        tsddoc = Nothing
                        Exit Sub
                    End If

                    GenMSCDict()

                    If _thread.CancellationPending Then
                        ClearCOMObject(tsddoc)
                        tsddoc = Nothing
                        Exit Sub
                    End If

                    ' The model is passed to the two system-level generators but not to the
                    ' zone-level ones.
                    GenPGHDict(model)

                    If _thread.CancellationPending Then
                        ClearCOMObject(tsddoc)
                        tsddoc = Nothing
                        Exit Sub
                    End If

                    GenPGCDict(model)

                    If _thread.CancellationPending Then
                        ClearCOMObject(tsddoc)
                        tsddoc = Nothing
                        Exit Sub
                    End If

                    ClearCOMObject(tsddoc)
                    tsddoc = Nothing

                Next

            Catch ex As System.Exception
                If tsddoc IsNot Nothing Then
                    ClearCOMObject(tsddoc)
                    tsddoc = Nothing
                End If
                MsgBox("Unexpected error starting tasks: " & vbCrLf & vbCrLf & ex.TargetSite.Name & vbCrLf & vbCrLf & ex.StackTrace & vbCrLf & vbCrLf & ex.Message, MsgBoxStyle.OkOnly, "Error")
            End Try
        End Sub

        ''' <summary>
        ''' Each getter returns the live dictionary, not a copy, so a later Clear or
        ''' GenerateDictionaries call changes what callers hold.
        ''' </summary>
        Public Function GetPSHDict() As Dictionary(Of String, Double)
            Return pshDict
        End Function

        Public Function GetPSCDict() As Dictionary(Of String, Double)
            Return pscDict
        End Function

        Public Function GetMSCDict() As Dictionary(Of String, Double)
            Return mscDict
        End Function

        Public Function GetPGHDict() As Dictionary(Of String, Double)
            Return pghDict
        End Function

        Public Function GetPGCDict() As Dictionary(Of String, Double)
            Return pgcDict
        End Function

        ''' <summary>
        ''' Asks the open TSD document for peak zone gains over four group codes. The result is a
        ''' 2-D array where column i holds the key in row 0 and the value in row 1. The value is
        ''' read as a String and converted to Double by Add under Option Strict Off. A repeated key
        ''' makes Add throw, which GenerateDictionaries catches.
        ''' </summary>
        Private Sub GenPSCDict()
            Dim groupCodes(3) As Short
            groupCodes(0) = 14
            groupCodes(1) = 15
            groupCodes(2) = 8
            groupCodes(3) = 7
            Dim pzg As Object(,) = tsddoc.SimulationData.GetBuildingData.GetPeakZoneGains(groupCodes)
            For i = 0 To pzg.GetUpperBound(1)
                Dim GC As String = pzg(0, i)
                Dim Gain As String = pzg(1, i)
                pscDict.Add(GC, Gain)
            Next i
        End Sub

        ''' <summary>
        ''' Works like GenPSCDict but with a single group code, and fills mscDict instead.
        ''' </summary>
        Private Sub GenMSCDict()
            Dim groupCodes(0) As Short
            groupCodes(0) = 6
            Dim pzg As Object(,) = tsddoc.SimulationData.GetBuildingData.GetPeakZoneGains(groupCodes)
            For i = 0 To pzg.GetUpperBound(1)
                Dim GC As String = pzg(0, i)
                Dim Gain As String = pzg(1, i)
                mscDict.Add(GC, Gain)
            Next i
        End Sub

    End Class

End Class
