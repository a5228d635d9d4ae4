' Stand-in for the host's TBD type library: how a simulation reports its progress to the caller's message window.
Partial Public Class TBDDocument
    Private Const WM_PROGRESS As Integer = &H401

    ' Posts the progress messages to the message window hwnd, as the host does: they arrive later on the caller's
    ' thread (its synchronisation context), or on a pool thread without one.
    Private Shared Sub PostAll(hwnd As Integer, messages As List(Of Integer()))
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
    End Sub

    ' The managed equivalent of posting the window message: hands it to the controls library's message window
    ' that owns the handle, when the program has one.
    Private Shared Sub PostProgress(hwnd As Integer, wParam As Integer, lParam As Integer)
        Dim interceptor As Type = AppDomain.CurrentDomain.GetAssemblies().
            Select(Function(a) a.GetType("EDSL.Controls.WinMessageInterceptor", False)).FirstOrDefault(Function(t) t IsNot Nothing)
        If interceptor Is Nothing Then Return
        interceptor.GetMethod("Send").Invoke(Nothing, New Object() {New IntPtr(hwnd), WM_PROGRESS, New IntPtr(wParam), New IntPtr(lParam)})
    End Sub
End Class
