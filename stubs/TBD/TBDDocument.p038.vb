' Stand-in for the host's TBD type library: a building document, kept in memory and saved to its file as plain XML.
Partial Public Class TBDDocument
    Private Const WM_PROGRESS As Integer = &H401

    ''' <summary>
    ''' A simulation without physics: writes the results document at resultsPath (a TSD with every zone of the
    ''' building, its dry bulb series taken from the weather year over the days firstDay to lastDay) and then posts
    ''' the progress messages start (0), simulating (3, 100) and end (5) to the message window hwnd, as the host
    ''' does: they arrive later on the caller's thread (its synchronisation context), or on a pool thread without one.
    ''' The other arguments are not used by this stand-in.
    ''' </summary>
    Public Function simulate(firstDay As Integer, lastDay As Integer, arg3 As Integer, arg4 As Integer, arg5 As Integer,
                             arg6 As Integer, resultsPath As String, arg8 As Integer, hwnd As Integer) As Integer
        Dim ok As Boolean = buildingField IsNot Nothing
        If ok Then
            Dim tsd As New TSD.TSDDocument()
            tsd.create(resultsPath)
            tsd.SimulationData.firstDay = firstDay
            tsd.SimulationData.lastDay = lastDay
            Dim wy As WeatherYear = buildingField.GetWeatherYear()
            Dim i As Integer = 0
            Dim z As zone = buildingField.GetZone(i)
            While z IsNot Nothing
                Dim zd = tsd.SimulationData.GetBuildingData().AddZoneData(z.name, z.GUID, z.floorArea)
                Dim dryBulb(8759) As Single
                If wy IsNot Nothing Then
                    For h = (firstDay - 1) * 24 To Math.Min(lastDay * 24, 8760) - 1
                        dryBulb(h) = wy.Series(0)(h)
                    Next
                End If
                zd.SetHourlyZoneResult(1, dryBulb)
                i += 1
                z = buildingField.GetZone(i)
            End While
            ok = tsd.save()
            tsd.close()
        End If
        Dim messages = If(ok, {New Integer() {0, 0}, New Integer() {3, 100}, New Integer() {5, 0}}, {New Integer() {0, 0}, New Integer() {11, 0}})
        Dim deliver As Threading.SendOrPostCallback =
            Sub(state)
                For Each m In messages
                    PostProgress(hwnd, m(0), m(1))
                Next
            End Sub
        Dim context = Threading.SynchronizationContext.Current
        If context IsNot Nothing Then
            context.Post(deliver, Nothing)
        Else
            Threading.ThreadPool.QueueUserWorkItem(Sub(state) deliver(state))
        End If
        Return If(ok, 1, 0)
    End Function

    ' The managed equivalent of posting the window message: hands it to the controls library's message window
    ' that owns the handle, when the program has one.
    Private Shared Sub PostProgress(hwnd As Integer, wParam As Integer, lParam As Integer)
        Dim interceptor As Type = AppDomain.CurrentDomain.GetAssemblies().
            Select(Function(a) a.GetType("EDSL.Controls.WinMessageInterceptor", False)).FirstOrDefault(Function(t) t IsNot Nothing)
        If interceptor Is Nothing Then Return
        interceptor.GetMethod("Send").Invoke(Nothing, New Object() {New IntPtr(hwnd), WM_PROGRESS, New IntPtr(wParam), New IntPtr(lParam)})
    End Sub
End Class
