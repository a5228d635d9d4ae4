' Stand-in for the host's TPD type library: the window a message is posted to, a message window of the controls library (which takes the message at once) or a control of the program.
Friend Module HostWindow
    ''' <summary>Hands msg to the controls library's message window with handle hwnd and returns Nothing, or returns
    ''' the program's control with that handle (Nothing when there is none).</summary>
    Friend Function ControlOf(hwnd As Integer, msg As Integer, wParam As Integer) As Global.System.Windows.Forms.Control
        Dim interceptor As Type = AppDomain.CurrentDomain.GetAssemblies().
            Select(Function(a) a.GetType("EDSL.Controls.WinMessageInterceptor", False)).FirstOrDefault(Function(t) t IsNot Nothing)
        If interceptor IsNot Nothing AndAlso CBool(interceptor.GetMethod("Send").Invoke(Nothing, New Object() {New IntPtr(hwnd), msg, New IntPtr(wParam), IntPtr.Zero})) Then Return Nothing
        Return Global.System.Windows.Forms.Control.FromHandle(New IntPtr(hwnd))
    End Function
End Module
