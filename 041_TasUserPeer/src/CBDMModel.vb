' Holds the state of one daylight (CBDM) run: wizard settings, paths to the master and
' per-calculation T3D files, the calculation objects and the zones whose results are combined.
' InterpolateValues starts a BackgroundWorker whose bwWork calls each zone's InterpolateValues,
' reports progress, writes the results into the active T3D document through SaveT3DCBDMResults and
' then deletes the per-calculation T3D files and the master copy. The completion handler either
' reports the error or calls bwFinished, and both branches unlock the wizard controls. The shared
' events progressUpdated and progressStatusUpdated carry percent and status text to whatever UI
' subscribes.
Imports TasPeerWCFComm
Imports TAS3D
Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports System.IO

Public Class CBDMModel

    Private WizardDataField As WizardData
    Private wrkDirField As String
    Private t3dMasterCopyField As String
    Private CalcObjColField As New Collection(Of CalcObj)
    Private cbdmZonesField As New Collection(Of CBDMZone)
    Private bwWorker As BackgroundWorker
    ''' <summary>
    ''' Last percentage seen by bwProgressUpdate, kept so the UI can poll it as well as listen to
    ''' progressUpdated; progress_status holds the matching text.
    ''' </summary>
    Public progress_interpolating As Integer = 0
    Public progress_status As String = ""
    ''' <summary>
    ''' Declared Shared, so a subscriber receives progress from any instance without holding a
    ''' reference to it.
    ''' </summary>
    Public Shared Event progressUpdated(percent As Integer)
    Public Shared Event progressStatusUpdated(status As String)
    ''' <summary>
    ''' startTime is written into the saved calculation as its timestamp and, together with endTime,
    ''' gives the elapsed time shown by bwFinished.
    ''' </summary>
    Public startTime, endTime As Date

    Public Property WzdData As WizardData
        Get
            Return WizardDataField
        End Get
        Set(value As WizardData)
            WizardDataField = value
        End Set
    End Property

    Public Property CalcObjCol As Collection(Of CalcObj)
        Get
            Return CalcObjColField
        End Get
        Set(value As Collection(Of CalcObj))
            CalcObjColField = value
        End Set
    End Property

    Public Property WrkDir As String
        Get
            Return wrkDirField
        End Get
        Set(value As String)
            wrkDirField = value
        End Set
    End Property

    Public Property t3dMasterCopy As String
        Get
            Return t3dMasterCopyField
        End Get
        Set(value As String)
            t3dMasterCopyField = value
        End Set
    End Property

    Private includedZonesGroupField As New List(Of IncludeZones)
    Public Property IncludedZonesGroup As List(Of IncludeZones)
        Get
            Return includedZonesGroupField
        End Get
        Set(value As List(Of IncludeZones))
            includedZonesGroupField = value
        End Set
    End Property

    ''' <summary>
    ''' IncludedZonesGroup is left untouched, so zone selections survive a reset.
    ''' </summary>
    Public Sub ClearAll()
        t3dMasterCopy = ""
        WrkDir = ""

        WzdData = Nothing

        CalcObjCol.Clear()
        Zones.Clear()
    End Sub

    ''' <summary>
    ''' False when there are no calculation objects; otherwise true only once every WorkerItem
    ''' reports isProcessed.
    ''' </summary>
    Public Function isFinished() As Boolean
        Dim bol As Boolean = True
        If CalcObjCol.Count = 0 Then bol = False

        For Each c As CalcObj In CalcObjCol
            If c.WorkerItem.isProcessed = False Then
                bol = False
                Exit For
            End If
        Next
        Return bol
    End Function

#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
    Public Property Zones As Collection(Of CBDMZone)
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
        Get
            Return cbdmZonesField
        End Get
        Set(value As Collection(Of CBDMZone))
            cbdmZonesField = value
        End Set
    End Property

    ''' <summary>
    ''' The worker runs bwWork off the UI thread; ProgressChanged and RunWorkerCompleted are raised
    ''' back on the thread that created it, which lets the handlers touch forms and message boxes.
    ''' </summary>
    Public Sub InterpolateValues()

        bwWorker = New BackgroundWorker()
        bwWorker.WorkerReportsProgress = True
        AddHandler bwWorker.DoWork,
            Sub()
                bwWork()
            End Sub
        AddHandler bwWorker.RunWorkerCompleted,
            Sub(sender As Object, e As RunWorkerCompletedEventArgs)
                ' e.Error is set when anything in bwWork throws, such as a zone interpolation or a
                ' file delete; bwFinished and its elapsed time then never run.
                If e.Error IsNot Nothing Then
                    progress_status = "Failed."
                    RaiseEvent progressStatusUpdated("Failed")
                    MessageBox.Show("Interpolation failed: " & e.Error.Message,
                                    "Tas P2P Wizard.", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    My.Forms.frmMain.wzdDaylight.UnlockControls()
                Else
                    bwFinished()
                End If
            End Sub
        AddHandler bwWorker.ProgressChanged, AddressOf bwProgressUpdate
        bwWorker.RunWorkerAsync()
        Application.DoEvents()
        progress_status = "Interpolating."
        RaiseEvent progressUpdated(0)
    End Sub
    ''' <summary>
    ''' Progress counts zones rather than points: with 4 zones it reports 25, 50, 75 and 100; with
    ''' no zones the loop body never runs, so the division is never reached.
    ''' </summary>
    Private Sub bwWork()

        Dim numberOfPoints As Integer = Zones.Count
        Dim pointsCalculated As Integer = 0
        For Each Z As CBDMZone In Zones
            Z.InterpolateValues()
            pointsCalculated += 1
            Dim progressPercent = pointsCalculated / numberOfPoints * 100
            bwWorker.ReportProgress(CInt(progressPercent))
        Next
        Dim excelPath As String = Path.GetDirectoryName(t3dMasterCopy) & "\..\"
        Dim excelFile As String = Path.GetFileNameWithoutExtension(t3dMasterCopy) + ".xlsx"
        ' A failed save only shows a message, so the temporary T3D files below are still deleted
        ' and the run still ends as finished.
        Try
            SaveT3DCBDMResults()
        Catch ex As Exception
            MsgBox("Could not put results back into T3D; is the file locked?")
        End Try
        ' Deleting each calculation's T3D file and then the master copy means a later run must
        ' recreate them.
        For Each Cal As CalcObj In CalcObjCol
            If File.Exists(Cal.WorkerItem.PathT3D.FilePathToUse) Then
                File.Delete(Cal.WorkerItem.PathT3D.FilePathToUse)
            End If
        Next
        If File.Exists(t3dMasterCopy) Then
            File.Delete(t3dMasterCopy)
        End If
    End Sub
    ''' <summary>
    ''' The elapsed time uses this instance's startTime and endTime while endTime is set on
    ''' theApp.cbdmData, so the figure is right only when this object is theApp.cbdmData.
    ''' </summary>
    Private Sub bwFinished()
        progress_status = "Finished."
        RaiseEvent progressUpdated(0)
        RaiseEvent progressStatusUpdated("Finished")
        theApp.cbdmData.endTime = Now
        Dim TimeItTook As TimeSpan = endTime.Subtract(startTime)
        ' Hours come from Math.Floor of TotalHours so runs over a day keep counting: 26 h 5 min 3
        ' s shows as 26:05:03.
        MessageBox.Show("Finished. (" & String.Format("{0:00}:{1:00}:{2:00}", _
                                        Math.Floor(TimeItTook.TotalHours), _
                                        TimeItTook.Minutes, _
                                        TimeItTook.Seconds) & ")", _
                        "Tas P2P Wizard.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        My.Forms.frmMain.wzdDaylight.UnlockControls()
    End Sub

    ''' <summary>
    ''' Runs on the thread that created the worker; it stores the percent and re-raises it as the
    ''' shared event.
    ''' </summary>
    Private Sub bwProgressUpdate(sender As Object, e As ProgressChangedEventArgs)
        progress_interpolating = e.ProgressPercentage
        RaiseEvent progressUpdated(e.ProgressPercentage)
    End Sub

    Public Sub SaveT3DCBDMResults()
        SaveT3DCBDMResults(T3dActiveDoc, Zones.ToList)
    End Sub

    ''' <summary>
    ''' Adds a new CBDM calculation record to the document, fills its metadata from theApp's wizard
    ''' and daylight settings, attaches each zone's result array to the building zone with the same
    ''' GUID, then saves.
    ''' </summary>
    Public Shared Sub SaveT3DCBDMResults(actDoc As T3DDocument, Zones As List(Of CBDMZone))
        If actDoc Is Nothing = False Then
            Dim cbdmData As IWrCBDM_Data = actDoc.GetCBDMData(-1)
            Dim actBuild As Building = actDoc.Building
            Dim cbdmCalc As WrCBDM_Calc

            cbdmCalc = cbdmData.AddCBDM_Calc()
            cbdmCalc.name = theApp.WzdData.strCBDMName
            cbdmCalc.description = theApp.WzdData.strCBDMDescription

            cbdmCalc.weatherFileName = theApp.WzdData.Weather.Name & " (Dir:" & theApp.WzdData.MapDirectEff & "/Diff:" & theApp.WzdData.MapDiffuseEff & ")"

            cbdmCalc.acceptableLuxLevel = theApp.WzdData.AcceptableIlluminanceLevel
            cbdmCalc.excessiveLuxLevel = theApp.WzdData.ExcessiveIlluminanceLevel
            cbdmCalc.targetLuxLevel = theApp.WzdData.TargetIlluminanceLevel
            ' The timestamp is the run's start time, not the save time.
            cbdmCalc.timeStamp = CStr(theApp.cbdmData.startTime)


            cbdmCalc.gridSize = theApp.cbdmData.WzdData.DaylightSettings.fGridSize
            cbdmCalc.areaMargin = theApp.cbdmData.WzdData.DaylightSettings.fGridMargin
            cbdmCalc.workingPlaneHeight = theApp.cbdmData.WzdData.DaylightSettings.fGridHeight
            cbdmCalc.accuracy = theApp.cbdmData.WzdData.DaylightSettings.Accuracy

            Dim vals As Array
            Dim i As Integer


            ' Each item is cast to NormalCBDMZone, so any other CBDMZone subtype in the list
            ' raises InvalidCastException here.
            For Each CBDMNZ As NormalCBDMZone In Zones
                i = 1
                ' Building zones are indexed from 1 until GetZone returns Nothing; the scan does
                ' not stop at a match, so it costs zone count times building zone count.
                While Not actBuild.GetZone(i) Is Nothing

                    Dim z As Zone = actBuild.GetZone(i)
                    Dim zGuid As Guid = New Guid(z.GUID)
                    Dim nZGuid As Guid = New Guid(CBDMNZ.GUID)

                    If Guid.Equals(zGuid, nZGuid) Then
                        vals = CBDMNZ.GetCBDMResults
                        Try
                            cbdmCalc.SetCBDMResult(z.GUID, vals)
                        Catch
                            MsgBox("Failed to SetCBDMResult!")
                        End Try
                    End If
                    i += 1
                End While
            Next

            ' The save goes through T3dActiveDoc, which is the document the instance overload
            ' passes in as actDoc.
            T3dActiveDoc.Save("")
        Else
            MsgBox("t3dActiveDoc is Nothing!")
        End If
    End Sub

    ''' <summary>
    ''' Waits up to 10 one-second polls for the file to appear, then for it to be released, showing
    ''' a message and returning False on timeout.
    ''' </summary>
    Private Function isFileUnlocked(filePath As String) As Boolean

        Dim attempts As Integer
        While Not File.Exists(filePath)
            System.Threading.Thread.Sleep(1000)
            attempts += 1
            If attempts = 10 Then
                attempts = 0
                MsgBox("File " & filePath & ". Does not exist.")
                Return False
            End If
        End While

        ' attempts is not reset after the file appears, so both waits share one budget: if the
        ' file shows up after 3 polls, only 7 more polls remain for the lock to clear.
        If File.Exists(filePath) Then
            'If the file exists, try to access it, if it is not accessible, wait for 10 seconds till it is unlocked. If not, it tries for 10 seconds and gives up.
            While EDSL.Controls.FileAccess.IsFileOpen(filePath)
                System.Threading.Thread.Sleep(1000)
                attempts += 1
                If attempts = 10 Then
                    attempts = 0
                    MsgBox("Cannot open file " & filePath)
                    Return False
                End If
            End While
        End If
        Return True
    End Function
End Class
