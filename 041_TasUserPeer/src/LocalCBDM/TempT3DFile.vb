' Copies a master T3D model into a working directory so that each daylight calculation runs
' against its own file, either for one sampled day and hour or as a single diffuse case. The COM
' document is opened lazily by openT3D and kept in _doc, which SimulateQuasiSync, its background
' calculation, T3DDoc, getZoneResults and closeT3D all share. SimulateQuasiSync configures the
' calculation on the calling thread, then runs it on a background task that saves the copy and
' releases the document before raising DaylightCalculationFinished. getZoneResults reopens the
' saved copy to read lux values, and Dispose deletes the copy.
Imports System.IO
Imports EDSL.Controls.FileAccess
Imports TasPeerWCFComm.TasPeerWCFComm
Imports TAS3D
Imports TasPeerWCFComm
Imports System.Runtime.InteropServices.Marshal
Imports System.Threading

Namespace LocalCBDM
''' <summary>
''' Helper class that manages locations used for making copies of the master T3D file for 
''' daylight calculations where multiple threads cannot share access to the same T3D file.
''' </summary>
Public Class TempT3DFile
    Implements IDisposable
    Private _day As Integer
    Private _hour As Integer
    Private _path As String
    Private _isDiffuse As Boolean

    ''' <summary>
    ''' Helper class that manages locations used for making copies of the master T3D file for 
    ''' daylight calculations where multiple threads cannot share access to the same T3D file.
    ''' </summary>
    Public Sub New(ByVal WorkingDirectory As String, ByVal MasterT3DPath As String, ByVal Day As Integer, ByVal Hour As Integer)
        Me.Day = Day
        Me.Hour = Hour
        ' The name comes from day and hour, so Day 172 and Hour 14 give Day172-Hour14.t3d; a
        ' second instance for the same pair in the same directory overwrites the copy because
        ' File.Copy is called with overwrite set.
        _path = Path.Combine(WorkingDirectory, "Day" & Day & "-Hour" & Hour & ".t3d")
        File.Copy(MasterT3DPath, _path, True)

    End Sub

    ''' <summary>
    ''' Helper class that manages locations used for making copies of the master T3D file for 
    ''' daylight calculations where multiple threads cannot share access to the same T3D file.
    ''' </summary>
    Public Sub New(ByVal WorkingDirectory As String, ByVal MasterT3DPath As String)
        ' Every diffuse instance in a directory shares Diffuse.t3d. Day 1 and Hour 12 are fixed so
        ' a calculation time can still be set, and Day 1 also triggers the startup delay in
        ' SimulateQuasiSync.
        _path = Path.Combine(WorkingDirectory, "Diffuse.t3d")
        Me.IsDiffuse = True
        Me.Day = 1
        Me.Hour = 12
        File.Copy(MasterT3DPath, _path, True)
    End Sub

    Private _doc As T3DDocument = Nothing
    Private Sub openT3D()
        Dim docLoaded As Boolean = False
        ' Reading Building.name checks whether the held COM document still answers; if it throws,
        ' the reference is released and a fresh instance is opened below.
        If _doc IsNot Nothing Then
            Try
                Dim tmp = _doc.Building.name
                docLoaded = True
            Catch ex As Exception
                ' Doc is very definitely not loaded.
                ReleaseComObject(_doc)
            End Try
        End If

        If Not docLoaded Then
            _doc = TasPeerWCFComm.AutomationHelper.CreateInstanceT3D(10, 50)
            ' The instance opens _path, its own copy, never the master file.
            If _doc.Open(_path) = False Then
                Throw New IOException($"Couldn't open T3D document {_path}")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns as soon as the calculation is configured and the task started, so results must be
    ''' read only after DaylightCalculationFinished has been raised.
    ''' </summary>
    Public Sub SimulateQuasiSync(ByVal settings As CommonDaylightCalcSettings, ByVal InterceptorHWND As Integer, ByVal IncludedZones As List(Of Guid))

        openT3D()
        RaiseEvent NonLightworksProgressMessage("Initialising Daylight Engine")
        If Not _doc.DaylightInitCalculation(-1, -1, -1, 0) Then
            Throw New Exception($"Failed to initialise daylight calc for {_path}")
        End If

        _doc.DaylightCalculationTime(_day, Me.Hour, settings.iMinutes)
        ' A diffuse copy always uses an overcast sky whatever settings.SkyCloudiness holds; the
        ' other sky settings still come from settings.
        If _isDiffuse Then
            _doc.DaylightSkyCloudiness(DaylightSkyCloudiness.daylightOvercast)
        Else
            _doc.DaylightSkyCloudiness(settings.SkyCloudiness)
        End If

        _doc.DaylightSkyandSun(settings.SkyAndSun)
        _doc.DaylightSkyType(settings.SkyType)
        _doc.DaylightAccuracy(settings.Accuracy, 0)
        _doc.DaylightGrid(settings.fGridSize, settings.fGridMargin,
                        settings.fGridHeight, settings.bBuildingGridAngle)


        ' Zones are walked from index 1 until GetZone returns Nothing. A zone whose parsed GUID
        ' matches any entry in IncludedZones is left as it is, and every other zone is passed to
        ' DaylightIncludeZone with 0. An empty IncludedZones list therefore passes every zone.
        Dim index As Integer = 1
        Dim zone As TAS3D.Zone = _doc.Building.GetZone(index)
        While zone IsNot Nothing
            Dim allZones As Boolean = False
            For Each thisGuid As Guid In IncludedZones
                If Guid.Equals(New Guid(zone.GUID), thisGuid) Then
                    allZones = True
                End If
            Next
            If Not allZones Then
                _doc.DaylightIncludeZone(zone, 0)
            End If
            index += 1
            zone = _doc.Building.GetZone(index)
        End While
        _doc.SetProcessIdle("")

        ' This runs unawaited, so an exception here is not seen by the caller; it is reported
        ' as a progress message and DaylightCalculationFinished is still raised.
        Task.Run(
          Sub()
              Try
                  ' The loop runs 11 times, so a day 1 calculation, which includes every diffuse
                  ' copy, starts about eleven seconds after the task begins.
                  If _day = 1 Then
                      For i As Integer = 0 To 10
                          Thread.Sleep(1000)
                      Next
                  End If

                  RaiseEvent NonLightworksProgressMessage("Starting Calculation")

                  _doc.DaylightCalculation(InterceptorHWND)
                  RaiseEvent NonLightworksProgressMessage("Saving Calculation")
                  ' T3DDoc calls openT3D, which finds _doc still answering and returns that same
                  ' document, so the calculation just run is the one saved.
                  T3DDoc.DaylightSaveCalculation(1)
                  _doc.Save("")
                  ' From here _doc is Nothing, so a later T3DDoc or getZoneResults call opens the
                  ' saved file again from _path.
                  ClearCOMObject(_doc)
                  _doc = Nothing
                  Thread.Sleep(100)
                  RaiseEvent NonLightworksProgressMessage("Finished.")
              Catch ex As Exception
                  RaiseEvent NonLightworksProgressMessage("Calculation failed: " & ex.Message)
              End Try
              RaiseEvent DaylightCalculationFinished()
          End Sub
          )

    End Sub

    Private Sub FreeResources()
        ' Called only from Dispose(True), where a failed deletion, for example while the copy is
        ' still held open, is caught and written to the console.
        If File.Exists(_path) Then
            File.Delete(_path)
        End If
    End Sub

    Private ReadOnly Property T3DDoc() As TAS3D.T3DDocument
        Get
            openT3D()
            Return _doc
        End Get
    End Property

    Public Property Day() As Integer
        Get
            Return _day
        End Get
        Set(ByVal value As Integer)
            _day = value
        End Set
    End Property

    Public Property Hour() As Integer
        Get
            Return _hour
        End Get
        Set(ByVal value As Integer)
            _hour = value
        End Set
    End Property

    Public Property FilePath() As String
        Get
            Return _path
        End Get
        Set(ByVal value As String)
            _path = value
        End Set
    End Property

    Public Property IsDiffuse() As Boolean
        Get
            Return _isDiffuse
        End Get
        Set(ByVal value As Boolean)
            _isDiffuse = value
        End Set
    End Property

    ''' <summary>
    ''' Every zone in the document is first keyed by its parsed GUID, and results are then built
    ''' only for the requested GUIDs. A requested GUID absent from the building makes the dictionary
    ''' lookup throw KeyNotFoundException, and two zones sharing a GUID make Add throw.
    ''' </summary>
    Public Function getZoneResults(ByVal Zones As List(Of Guid)) As Dictionary(Of Guid, TasPeerWCFComm.TasPeerWCFComm.Zone)
        Dim T3DZones As New Dictionary(Of Guid, TAS3D.Zone)
        Dim index As Integer = 1
        Dim doc As TAS3D.T3DDocument = T3DDoc
        Dim zone As TAS3D.Zone = doc.Building.GetZone(index)
        While zone IsNot Nothing
            T3DZones.Add(New Guid(zone.GUID), zone)
            index += 1
            zone = doc.Building.GetZone(index)
        End While

        Dim result As New Dictionary(Of Guid, TasPeerWCFComm.TasPeerWCFComm.Zone)
        For Each zoneGuid As Guid In Zones
            Dim j3DZone As TAS3D.Zone = T3DZones(zoneGuid)
            Dim newZ As New TasPeerWCFComm.TasPeerWCFComm.Zone
            newZ.Name = T3DZones(zoneGuid).name
            newZ.GUID = T3DZones(zoneGuid).GUID
            newZ.LuxResults.Clear()
            newZ.GroundLux = doc.GetGroundLux(j3DZone)

            Dim lux(,) As Double = doc.GetLuxResults(j3DZone)
            Dim luxR As LuxResult
            ' UBound gives the last row index of the first dimension; each row holds X, Y and Z in
            ' columns 0 to 2 and the lux value in column 3.
            For i As Integer = 0 To UBound(lux)
                luxR = New LuxResult
                luxR.X = lux(i, 0)
                luxR.Y = lux(i, 1)
                luxR.Z = lux(i, 2)
                luxR.LuxValue = lux(i, 3)
                ' The small offset keeps the division defined when ground lux is zero: GroundLux
                ' 10000 and LuxValue 200 give about 0.02, while GroundLux 0 and LuxValue 50 give
                ' 500000.
                luxR.luxValueOverGroundLux = luxR.LuxValue / (newZ.GroundLux + 0.0001)
                newZ.LuxResults.Add(luxR)
            Next
            result.Add(zoneGuid, newZ)
        Next

        Return result
    End Function

    Public Sub closeT3D(ByVal save As Boolean)
        If _doc IsNot Nothing Then
            If save Then
                ' Saves to the document's own filePath, which is the copy opened from _path.
                _doc.Save(_doc.filePath)
            End If
            ' The COM object is released and the reference dropped.
            ClearCOMObject(_doc)
            _doc = Nothing
        End If
    End Sub


    Private disposedValue As Boolean
    Public Event DaylightCalculationFinished()


    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Only the temporary file is deleted here. disposedValue is set even when disposing is
        ' False, so after the first call any later Dispose does nothing.
        If Not Me.disposedValue Then
            If disposing Then
                Try
                    FreeResources()
                Catch ex As Exception
                    Console.WriteLine("Could not free resources.")
                End Try

            End If
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
    End Sub

    Public Event NonLightworksProgressMessage(ByVal message As String)

End Class
End Namespace
