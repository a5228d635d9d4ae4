' Works out which of the expected result files in a data directory exist and hold daylight
' results, gathers their lux values into per-zone objects, and builds new work items for the files
' that are missing or invalid. The dataDirectory and sourceT3Dpath properties must be set before
' the other members are used, because every path is built from them. makeStrFileList gives the
' expected file names, getValidT3dFiles checks each one through a cbdmT3Dfile, and
' listInvalidFiles takes the difference. GetResults reads the zones of the source file and then
' the results of every valid file, while RemakeBrokenJobs turns each invalid name into a CalcObj
' that copies the source file into the data directory.
Imports System.Collections.ObjectModel
Imports TAS3D

Public Module DataRecovery
    ''' <summary>
    ''' Progress values are Double expressions passed to an Integer parameter, so they are rounded:
    ''' with 57 files the first step gives 1/57*100 = 1.75, which is reported as 2.
    ''' </summary>
    Public Event ProgressUpdate(ByVal progress As Integer)
    Public Event StatusUpdate(ByVal status As String)

    ''' <summary>
    ''' Both paths stay empty until set, and the setters check existence only at the moment of
    ''' assignment.
    ''' </summary>
    Private _dataDirectory As String = ""
    Private _sourceT3DPath As String = ""
    Public Property dataDirectory() As String
        Get
            Return _dataDirectory
        End Get
        Set(ByVal value As String)
            If IO.Directory.Exists(value) Then
                _dataDirectory = value
            Else
                Throw New Exception("Invalid directory")
            End If
        End Set
    End Property
    Public Property sourceT3Dpath() As String
        Get
            Return _sourceT3DPath
        End Get
        Set(ByVal value As String)
            If IO.File.Exists(value) Then
                _sourceT3DPath = value
            Else
                Throw New Exception("Invalid file path")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Returns full paths, in the order of makeStrFileList, of files that both exist and contain at
    ''' least one zone with nonzero ground lux. A file that does not exist is never opened, and an
    ''' exception from opening one propagates to the caller.
    ''' </summary>
    Public Function getValidT3dFiles() As List(Of String)
        Dim t3dFileStr As String = ""
        Dim t3dFilesCol As New Collection
        Dim listOfFiles As List(Of String) = makeStrFileList()
        For Each item In listOfFiles
            t3dFileStr = IO.Path.Combine(_dataDirectory, item)
            Dim t3dFileObj As New cbdmT3Dfile
            t3dFileObj.fpath = t3dFileStr
            t3dFilesCol.Add(t3dFileObj)
        Next


        RaiseEvent StatusUpdate("Validating Files")
        Dim i As Integer = 0
        For Each file As cbdmT3Dfile In t3dFilesCol
            i += 1
            RaiseEvent ProgressUpdate((i / t3dFilesCol.Count) * 100)
            file.DoIExist()
            If file.exists Then file.isMyDataValid()
        Next

        Dim result As New List(Of String)
        For Each file As cbdmT3Dfile In t3dFilesCol
            ' Both flags are plain fields, so evaluating them with a non-short-circuit And has no
            ' side effects.
            If file.containsValidData And file.exists Then
                result.Add(file.fpath)
            End If
        Next
        Return result
    End Function
    ''' <summary>
    ''' Yields "Diffuse.t3d" followed by 7 day values times hours 9 to 16 inclusive (8 hours), 57
    ''' names in all, such as "Day 22 Hour 9.t3d". GetResults depends on this count.
    ''' </summary>
    Private Function makeStrFileList() As List(Of String)
        Dim _list As New List(Of String)
        Dim tStr As String
        Dim DaysofMonth As Integer() = {356, 22, 52, 82, 112, 142, 172}
        tStr = "Diffuse.t3d"
        _list.Add(tStr)
        For i As Integer = 0 To UBound(DaysofMonth)
            For j As Integer = 9 To 16
                tStr = "Day " & DaysofMonth(i) & " Hour " & j & ".t3d"
                _list.Add(tStr)
            Next
        Next
        Return _list
    End Function

    ''' <summary>
    ''' Compares against paths built with the same Path.Combine call that getValidT3dFiles uses, so
    ''' plain string equality matches, and returns bare file names. Every file is opened and
    ''' validated again on each call.
    ''' </summary>
    Public Function listInvalidFiles() As Collection
        Dim allFilesCol As List(Of String) = makeStrFileList()

        Dim validFilesCol As List(Of String) = getValidT3dFiles()

        Dim compCol As New Collection
        Dim invalidFiles As New Collection
        For Each item In allFilesCol
            If Not validFilesCol.Contains(IO.Path.Combine(_dataDirectory, item)) Then
                invalidFiles.Add(item)
            End If
        Next
        Return invalidFiles
    End Function
    ''' <summary>
    ''' If the source file cannot be opened, the method exits without any message or event. Zones
    ''' are read from the source file, results are gathered only when all 57 files are valid, and
    ''' each result file is then matched to the zones by GUID.
    ''' </summary>
    Public Sub GetResults()
        Dim idx As Integer = 0
        theApp.cbdmData.WzdData = theApp.WzdData
        Dim t3dmaster As T3DDocument = Nothing
        Try
            t3dmaster = New T3DDocument
            t3dmaster.Open(_sourceT3DPath)
        Catch ex As Exception
            If t3dmaster IsNot Nothing Then EDSL.Controls.FileAccess.ClearCOMObject(t3dmaster)
            Exit Sub
        End Try
        Dim zonesCol As New Collection
        Dim i As Integer

        i = 1
        ' Zone indexes start at 1, and the loop ends at the first index for which GetZone returns
        ' Nothing.
        While t3dmaster.Building.GetZone(i) IsNot Nothing
            Dim zone = t3dmaster.Building.GetZone(i)
            Dim cbdmZone As New NormalCBDMZone(New Integer() {356, 22, 52, 82, 112, 142, 172})
            cbdmZone.GUID = zone.GUID
            cbdmZone.Name = zone.Name
            zonesCol.Add(cbdmZone)
            i += 1
        End While
        ' Only GUID and Name are kept, so the source document can be closed and released before
        ' the result files are opened.
        t3dmaster.Close()
        EDSL.Controls.FileAccess.ClearCOMObject(t3dmaster)
        t3dmaster = Nothing

        ' One Zone object per source zone, reused for every file; recoverReturnWork clears and
        ' refills its LuxResults each time it finds a match.
        Dim tempZoneDataStorage As New Collection
        For Each cbdmZone As NormalCBDMZone In zonesCol
            Dim tStarZone As New TasPeerWCFComm.TasPeerWCFComm.Zone
            tStarZone.GUID = cbdmZone.GUID
            tStarZone.Name = cbdmZone.Name
            tempZoneDataStorage.Add(tStarZone)
        Next

        Dim listValidFiles As List(Of String) = getValidT3dFiles()

        ' 57 is the diffuse file plus 7 days times 8 hours; if even one file is missing or
        ' invalid, nothing is extracted.
        If listValidFiles.Count <> 57 Then
            MsgBox("Not all files are present/valid! Aborting...", vbCritical)
            Exit Sub
        End If

        RaiseEvent StatusUpdate("Extracting data from T3Ds...")
        For Each fileLocation In listValidFiles
            idx += 1
            RaiseEvent ProgressUpdate((idx / listValidFiles.Count) * 100)
            Dim tempT3D As New T3DDocumentClass
            tempT3D.Open(fileLocation)
            Dim iDay As Integer = 0
            Dim iHour As Integer = 0
            ' The day and hour come from the file name, with the diffuse file mapped to day 1,
            ' hour 12.
            getiDayandiHourFromString(fileLocation, iDay, iHour)
            recoverReturnWork(tempT3D, tempZoneDataStorage, zonesCol, iDay, iHour)
            EDSL.Controls.FileAccess.ClearCOMObject(tempT3D)
        Next

        RaiseEvent StatusUpdate("Interpolating & Writing to sheet")

        idx = 0
        For Each worksheetName As NormalCBDMZone In zonesCol
            RaiseEvent ProgressUpdate((idx / zonesCol.Count) * 100)
        Next

        RaiseEvent StatusUpdate("Finished.")
        RaiseEvent ProgressUpdate(0)
    End Sub
    ''' <summary>
    ''' For each stored zone, searches the opened file's zones for the same GUID and refills that
    ''' zone's LuxResults, then copies those results into the NormalCBDMZone with the same GUID. Day
    ''' 1 fills Diffuse and the coordinate arrays, and every other day goes to setSamplePointResults
    ''' keyed by day and hour. The return value is always 0.
    ''' </summary>
    Private Function recoverReturnWork(
                                           ByVal t3dDoc As TAS3D.T3DDocument,
                                           ByVal tempZoneDataStorage As Collection,
                                           ByVal cbdmZonesCol As Collection,
                                           ByVal iDay As Integer,
                                           ByVal iHour As Integer)
        Dim zone As TAS3D.Zone
        Dim j As Integer
        For Each returnZone As TasPeerWCFComm.TasPeerWCFComm.Zone In tempZoneDataStorage
            j = 1
            While t3dDoc.Building.GetZone(j) IsNot Nothing
                zone = t3dDoc.Building.GetZone(j)
                ' Comparing parsed Guid values rather than strings ignores differences of case and
                ' format between the two sources; a string that is not a GUID throws here.
                Dim iGuid As New Guid(zone.GUID)
                Dim cbdmZoneGuid As New Guid(returnZone.GUID)
                If Guid.Equals(iGuid, cbdmZoneGuid) Then 'found it
                    returnZone.LuxResults.Clear()
                    returnZone.GroundLux = t3dDoc.GetGroundLux(zone)
                    Dim lres As Double(,) = t3dDoc.GetLuxResults(zone)
                    ' Each row of lres holds X, Y and Z in columns 0 to 2 and the lux value in
                    ' column 3.
                    Dim m As Integer = UBound(lres, 1)
                    For j = 0 To m
                        Dim iv As New TasPeerWCFComm.TasPeerWCFComm.LuxResult
                        iv.X = lres(j, 0)
                        iv.Y = lres(j, 1)
                        iv.Z = lres(j, 2)
                        iv.LuxValue = lres(j, 3)
                        ' The small offset keeps the division finite: 500 lux over 10000 ground
                        ' lux gives about 0.05, while a ground lux of 0 gives 500/0.0001 =
                        ' 5,000,000.
                        iv.luxValueOverGroundLux = iv.LuxValue / (returnZone.GroundLux + 0.0001)
                        returnZone.LuxResults.Add(iv)
                    Next
                    Exit While
                End If
                j += 1
            End While

        Next
        EDSL.Controls.FileAccess.ClearCOMObject(t3dDoc)


        For Each zoneCol As NormalCBDMZone In cbdmZonesCol
            For Each Returnzone As TasPeerWCFComm.TasPeerWCFComm.Zone In tempZoneDataStorage
                Dim cbdmZoneGuid As New Guid(zoneCol.GUID)
                Dim iGuid As New Guid(Returnzone.GUID)
                If Guid.Equals(cbdmZoneGuid, iGuid) Then
                    ' Day 1 is the value getiDayandiHourFromString assigns to the diffuse file,
                    ' and none of the listed day values is 1.
                    Select Case iDay
                        Case 1
                            'Diffuse t3d file.
                            zoneCol.Diffuse = Returnzone.GetLuxResultsOverGroundLux
                            zoneCol.Coordinates(0) = Returnzone.GetXPoints
                            zoneCol.Coordinates(1) = Returnzone.GetYPoints
                            zoneCol.Coordinates(2) = Returnzone.GetZPoints
                        Case Else
                            'Direct t3ds
                            zoneCol.setSamplePointResults(iDay, iHour, Returnzone.GetLuxResultsOverGroundLux)
                    End Select
                End If
            Next
        Next
        Return 0
    End Function
    ''' <summary>
    ''' Results come back through the ByRef arguments, and the return value is always 0. Only the
    ''' file name is parsed, so digits in folder names are ignored: "Day 142 Hour 13.t3d" gives
    ''' matches "142" and "13", so day 142 and hour 13. A name without two digit groups throws.
    ''' </summary>
    Private Function getiDayandiHourFromString(ByVal text As String, ByRef iDay As Integer, ByRef iHour As Integer) As Integer
        Dim filePath As String = IO.Path.GetFileName(text)
        If filePath.Contains("Diffuse") Then
            iDay = Integer.Parse(1)
            iHour = 12
        Else
            Dim pattern As New System.Text.RegularExpressions.Regex("\d+")
            Dim rMatches As System.Text.RegularExpressions.MatchCollection =
                System.Text.RegularExpressions.Regex.Matches(filePath, "\d+")
            iDay = Integer.Parse(rMatches(0).Value)
            iHour = Integer.Parse(rMatches(1).Value)
        End If

        Return 0
    End Function
    ''' <summary>
    ''' Returns Nothing, not an empty collection, when no file is invalid, so callers must check for
    ''' it. Each invalid name becomes one CalcObj with dynamic sky and cloud settings and the
    ''' remaining daylight settings taken from the wizard data.
    ''' </summary>
    Public Function RemakeBrokenJobs() As Collection(Of CalcObj)
        Dim baddies As Collection = listInvalidFiles()
        If baddies.Count = 0 Then
            RaiseEvent StatusUpdate("Nothing to recover!")
            RaiseEvent ProgressUpdate(0)
            Return Nothing
        End If
        Dim result As New Collection(Of CalcObj)
        Dim guids As List(Of Guid) = getZoneGuids()
        Dim counter As Integer = 0
        For Each val As String In baddies
            counter += 1
            RaiseEvent StatusUpdate("Creating file " & counter & "/" & baddies.Count)
            ' Dropping the last 4 characters removes ".t3d": "Day 22 Hour 9.t3d" becomes job name
            ' "Day 22 Hour 9".
            Dim calcObj As New CalcObj(val.Substring(0, val.Length - 4),
                                        guids,
                                        sourceT3Dpath,
                                        dataDirectory,
                                        TasPeerWCFComm.TasPeerWCFComm.WorkType.DistributedCalculation)
            Dim iDay As Integer
            Dim iHour As Integer
            getiDayandiHourFromString(val, iDay, iHour)

            calcObj.SetDLS(iDay,
                iHour,
                TAS3D.DaylightSkyCloudiness.dlCloud_Dynamic,
                TAS3D.DaylightSunSky.dlSky_Dynamic,
                theApp.WzdData.DaylightSettings.Accuracy,
                theApp.WzdData.DaylightSettings.fGridHeight,
                theApp.WzdData.DaylightSettings.fGridMargin,
                theApp.WzdData.DaylightSettings.fGridSize,
                theApp.WzdData.DaylightSettings.bOmitExternalSurfaces)
            result.Add(calcObj)
        Next
        Return result
    End Function
    ''' <summary>
    ''' Walks the source file's zones with the same 1-based loop as GetResults and releases the
    ''' document before returning.
    ''' </summary>
    Private Function getZoneGuids() As List(Of Guid)
        Dim res As New List(Of Guid)
        Dim doc As New T3DDocument
        doc.Open(_sourceT3DPath)
        Dim j As Integer = 1
        While doc.Building.GetZone(j) IsNot Nothing
            res.Add(New Guid(doc.Building.GetZone(j).GUID))
            j += 1
        End While
        doc.Close()
        EDSL.Controls.FileAccess.ClearCOMObject(doc)
        doc = Nothing
        Return res
    End Function
End Module

''' <summary>
''' Holds one expected file; both flags stay False until DoIExist and isMyDataValid run, in that
''' order.
''' </summary>
Public Class cbdmT3Dfile
    Public fpath As String = ""
    Public exists As Boolean = False
    Public containsValidData As Boolean = False

    Public Function DoIExist() As Boolean
        If IO.File.Exists(fpath) Then
            exists = True
            Return True
        End If
        exists = False
        Return False
    End Function

    ''' <summary>
    ''' A file counts as valid as soon as any zone has nonzero ground lux. If Open returns False,
    ''' the document is released without Close and the file is marked invalid. Any exception during
    ''' opening is replaced by a generic one.
    ''' </summary>
    Public Function isMyDataValid() As Boolean

        Dim t3d As TAS3D.T3DDocument = Nothing
        Try
            t3d = New TAS3D.T3DDocumentClass
            If Not t3d.Open(fpath) Then
                EDSL.Controls.FileAccess.ClearCOMObject(t3d)
                t3d = Nothing
            End If
        Catch ex As Exception
            Throw New Exception("Couldn't open t3d file")
        End Try
        Dim brRes As Boolean = False
        If t3d Is Nothing Then
            containsValidData = False
            Return brRes
        End If
        Dim i As Integer
        i = 1
        While t3d.Building.GetZone(i) IsNot Nothing
            If t3d.GetGroundLux(t3d.Building.GetZone(i)) <> 0 Then
                brRes = True
                containsValidData = True
                t3d.Close()
                EDSL.Controls.FileAccess.ClearCOMObject(t3d)
                t3d = Nothing
                Return brRes
            End If
            i += 1
        End While
        containsValidData = False
        t3d.Close()
        EDSL.Controls.FileAccess.ClearCOMObject(t3d)
        t3d = Nothing
        Return brRes
    End Function
End Class

''' <summary>
''' Wraps one WorkItem sent to a worker, together with the job name used for its file names.
''' </summary>
Public Class CalcObj
    Public Property Name As String

    ''' <summary>
    ''' The initializer runs before any constructor body, so every constructor can set fields on
    ''' WorkerItem directly.
    ''' </summary>
    Public Property WorkerItem As New TasPeerWCFComm.TasPeerWCFComm.WorkItem

    Public Property ToSend As Boolean = True

    ''' <summary>
    ''' Takes zone GUIDs, source path and working directory from the application's CBDM data and
    ''' defaults the work type.
    ''' </summary>
    Public Sub New(ByVal strName As String)
        Me.New(strName,
               zoneGuids:=theApp.cbdmData.WzdData.ZoneGuids.ToList,
               masterT3Dpath:=theApp.cbdmData.t3dMasterCopy,
               workDir:=theApp.cbdmData.WrkDir)
    End Sub


    ''' <summary>
    ''' Gives the item a fresh id. In Local sharing mode the T3D path is the full local path;
    ''' otherwise it is the working folder's own name joined with the file name, plus the server
    ''' endpoint. For example, working directory "work\run" and name "Day 22 Hour 9" give the local
    ''' path "work\run\Day 22 Hour 9.t3d" and the remote path "run\Day 22 Hour 9.t3d".
    ''' </summary>
    Public Sub New(strName As String, zoneGuids As List(Of Guid), masterT3Dpath As String, workDir As String,
                   Optional workType As TasPeerWCFComm.TasPeerWCFComm.WorkType =
                                        TasPeerWCFComm.TasPeerWCFComm.WorkType.DistributedCalculation)
        Name = strName
        WorkerItem.WorkItemId = Guid.NewGuid()
        WorkerItem.WorkType = workType

        If theApp.WzdData.FileShareMode = TasPeerWCFComm.TasPeerWCFComm.FileTransfers.Enums.FileSharingMode.Local Then
            WorkerItem.PathT3D = New TasPeerWCFComm.TasPeerWCFComm.FileTransfers.DynFilePath(IO.Path.Combine(workDir, strName) + ".t3d")
        Else
            Dim remoteFilePath As String = IO.Path.Combine(New IO.DirectoryInfo(IO.Path.Combine(workDir, strName) + ".t3d").Parent.Name,
                                                           strName + ".t3d")
            Dim endPointAddr = pnlStageCalcDistrib.Server.EndpointAddress
            WorkerItem.PathT3D = New TasPeerWCFComm.TasPeerWCFComm.FileTransfers.DynFilePath(remoteFilePath, endPointAddr)
        End If

        Try
            ' Overwrites any earlier copy of the same job. An IOException is rethrown unchanged,
            ' and other exceptions propagate as well.
            IO.File.Copy(masterT3Dpath, IO.Path.Combine(workDir, strName & ".t3d"), overwrite:=True)
        Catch ex As IO.IOException
            Throw
        End Try

        ' Zones carry only their GUID here; names and lux results are left empty.
        For Each zoneGuid As Guid In zoneGuids
            Dim zone As New TasPeerWCFComm.TasPeerWCFComm.Zone
            zone.GUID = zoneGuid.ToString
            WorkerItem.Zones.Add(zone)
        Next
    End Sub

    ''' <summary>
    ''' Builds a shading-model item from that model's working directory and copies both its T3D and
    ''' TBD files, overwriting older copies, then records the day range and step size.
    ''' </summary>
    Public Sub New(ByVal strName As String, ByVal intStartDay As Integer, ByVal intEndDay As Integer,
                   ByVal intStepSize As Integer)
        Name = strName
        WorkerItem.WorkItemId = Guid.NewGuid()
        WorkerItem.WorkItemId.ToString()
        WorkerItem.WorkType = 3
        WorkerItem.PathT3D =
            New TasPeerWCFComm.TasPeerWCFComm.FileTransfers.DynFilePath(
                IO.Path.Combine(theApp.shadingModel.WrkDir, strName & ".t3d"))
        IO.File.Copy(theApp.shadingModel.t3dMasterCopy, WorkerItem.PathT3D.FilePathToUse, overwrite:=True)
        WorkerItem.PathTBD =
            New TasPeerWCFComm.TasPeerWCFComm.FileTransfers.DynFilePath(
                IO.Path.Combine(theApp.shadingModel.WrkDir, strName & ".tbd"))
        IO.File.Copy(theApp.shadingModel.tbdMasterCopy, WorkerItem.PathTBD.FilePathToUse, overwrite:=True)
        WorkerItem.intStartDay = intStartDay
        WorkerItem.intEndDay = intEndDay
        WorkerItem.intStepSize = intStepSize
    End Sub

    ''' <summary>
    ''' Passes all arguments unchanged to the work item's daylight setup.
    ''' </summary>
    Public Sub SetDLS(ByVal yearDay As Integer, ByVal hour As Integer,
                      ByVal skyCloud As TAS3D.DaylightSkyCloudiness,
                      ByVal skySun As TAS3D.DaylightSunSky, ByVal acc As TAS3D.DaylightAccuracyType,
                      ByVal gridHeight As Single, ByVal gridMargin As Single, ByVal gridSize As Single,
                      ByVal omitExternalSurf As Boolean)
        WorkerItem.DaylightSetup.SetDaylightSettings(yearDay, hour, skyCloud, skySun, acc, gridHeight,
                                                     gridMargin, gridSize, omitExternalSurf)
    End Sub

    ''' <summary>
    ''' Reads the flag on the work item; this class never sets it itself.
    ''' </summary>
    Public Function IsFinished() As Boolean
        Return WorkerItem.isFinished
    End Function
End Class
