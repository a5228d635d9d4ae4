' Stand-in for the host's TBD type library: simulate, which does no physics: it writes the results document (TSD) that
' the callers open next, with the building's output zones (name, GUID, floor area, volume, surfaces by building element)
' and, for each heating and cooling design day, the same zones with plain (zero) 24-hour series; it reports its
' progress to the window handle given, as the host does (message WM_USER + 1: 13 per heating and 14 per cooling
' design-day repetition, 5 when done, 11 when it failed).
Imports System.Reflection
Imports System.Windows.Forms

Partial Public Class TBDDocument
    Private Const WM_PROGRESS As Integer = &H400 + 1

    Public Function simulate(firstDay As Integer, lastDay As Integer, checkHours As Integer, outputAll As Integer,
                             designDays As Integer, reserved As Integer, resultsFile As String,
                             outputDesignDays As Integer, progressWindow As Integer) As Boolean
        Try
            Dim tsd As New TSD.TSDDocument()
            tsd.create(resultsFile)
            tsd.SimulationData.firstDay = firstDay
            tsd.SimulationData.lastDay = lastDay
            Dim zones As New List(Of zone)
            Dim i As Integer = 0
            While buildingField.GetZone(i) IsNot Nothing
                If buildingField.GetZone(i).output <> 0 Then zones.Add(buildingField.GetZone(i))
                i += 1
            End While
            For Each z In zones
                AddZoneResults(tsd.SimulationData.GetBuildingData().AddZoneData(z.name, z.GUID, z.floorArea), z, 8760)
            Next
            i = 0
            While buildingField.GetHeatingDesignDay(i) IsNot Nothing
                Dim dd As HeatingDesignDay = buildingField.GetHeatingDesignDay(i)
                Dim data As TSD.HeatingDesignData = tsd.SimulationData.AddHeatingDesignData(dd.name)
                For Each z In zones
                    AddZoneResults(data.AddZoneData(z.name, z.GUID, z.floorArea), z, 24)
                Next
                Report(progressWindow, 13, dd.GetDesignDay(0).repetitions)
                i += 1
            End While
            i = 0
            While buildingField.GetCoolingDesignDay(i) IsNot Nothing
                Dim dd As CoolingDesignDay = buildingField.GetCoolingDesignDay(i)
                Dim data As TSD.CoolingDesignData = tsd.SimulationData.AddCoolingDesignData(dd.name)
                For Each z In zones
                    AddZoneResults(data.AddZoneData(z.name, z.GUID, z.floorArea), z, 24)
                Next
                Report(progressWindow, 14, dd.GetDesignDay(0).repetitions)
                i += 1
            End While
            tsd.save()
            tsd.close()
        Catch
            Report(progressWindow, 11, 1)
            Return False
        End Try
        Report(progressWindow, 5, 1)
        Return True
    End Function

    Private Shared Sub AddZoneResults(data As TSD.ZoneData, z As zone, hours As Integer)
        data.volume = z.volume
        For Each kind As Integer In [Enum].GetValues(GetType(TSD.tsdZoneArray))
            data.SetHourlyZoneResult(kind, New Single(hours - 1) {})
        Next
        Dim s As Integer = 0
        While z.GetSurface(s) IsNot Nothing
            Dim surface As zoneSurface = z.GetSurface(s)
            data.AddSurfaceData(If(surface.buildingElement Is Nothing, "", surface.buildingElement.name), surface.area).SetHourlySurfaceResult(9, New Single(hours - 1) {})
            s += 1
        End While
    End Sub

    ' The managed equivalent of sending the message: the window that owns the handle handles it at once.
    Private Shared Sub Report(progressWindow As Integer, kind As Integer, times As Integer)
        If progressWindow = 0 Then Return
        Dim target As NativeWindow = NativeWindow.FromHandle(New IntPtr(progressWindow))
        If target Is Nothing Then Return
        Dim wndProc As MethodInfo = GetType(NativeWindow).GetMethod("WndProc", BindingFlags.Instance Or BindingFlags.NonPublic)
        For n = 1 To times
            wndProc.Invoke(target, New Object() {Message.Create(New IntPtr(progressWindow), WM_PROGRESS, New IntPtr(kind), IntPtr.Zero)})
        Next
    End Sub
End Class
