' Stand-in for the host's TPD type library: a plant room (plant components, pipes and air-side systems).
Partial Public Class PlantRoom
    Private Const WM_TPDPROGRESS As Integer = &H465

    ''' <summary>
    ''' A simulation without physics: stores a zero hourly series (number 1) for the hours firstHour to lastHour
    ''' on every system and component of the plant room, then posts the progress messages sizing (5),
    ''' simulating (4, then 7 with hour 24) and done (8) to the message window hwnd, as TBDDocument.simulate does.
    ''' </summary>
    Public Function Simulate(firstHour As Integer, lastHour As Integer, hwnd As Integer) As Integer
        For Each c In Children
            c.SetResultsData(1, New Single(Math.Max(lastHour - firstHour, 0)) {})
        Next
        Dim messages = {New Integer() {5, 0}, New Integer() {4, 0}, New Integer() {7, 24}, New Integer() {8, 0}}
        Dim deliver As Threading.SendOrPostCallback =
            Sub(state)
                Dim interceptor As Type = AppDomain.CurrentDomain.GetAssemblies().
                    Select(Function(a) a.GetType("EDSL.Controls.WinMessageInterceptor", False)).FirstOrDefault(Function(t) t IsNot Nothing)
                If interceptor Is Nothing Then Return
                For Each m In messages
                    interceptor.GetMethod("Send").Invoke(Nothing, New Object() {New IntPtr(hwnd), WM_TPDPROGRESS, New IntPtr(m(0)), New IntPtr(m(1))})
                Next
            End Sub
        Dim context = Threading.SynchronizationContext.Current
        If context IsNot Nothing Then
            context.Post(deliver, Nothing)
        Else
            Threading.ThreadPool.QueueUserWorkItem(Sub(state) deliver(state))
        End If
        Return 1
    End Function
End Class
