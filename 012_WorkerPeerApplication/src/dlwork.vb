' Runs a daylight calculation on a T3DDocument on a background thread and relays the progress
' messages that calculation sends to a message-only window. Hook creates a WinMessageInterceptor
' on the UI thread, keeps its handle in gHW, and routes every message it receives through
' myDelegate to WindowProc. runDaylightCalc passes gHW to DaylightCalculation, so progress
' messages reach WindowProc, which updates _CurrentJobPercentage and raises ProgressUpdate. On
' completion the handler logs any error, releases the COM document and sets isFinished, which
' callers can poll.
Imports EDSL.Controls

''' <summary>
''' Wrapper class around a backgroundworker, to make it easier to hook some events.
''' </summary>
Public Class dlwork

    ''' <summary>
    ''' Delegate for daylight progress updates.
    ''' </summary>
    Public Event ProgressUpdate(ByVal value As Integer)
    ''' <summary>
    ''' Released and set to Nothing when the worker completes, so an instance can run only one
    ''' calculation.
    ''' </summary>
    Dim t3ddoc As TAS3D.T3DDocument
    Public isFinished As Boolean = False
    Public isErrored As Boolean = False

    Public _CurrentJobPercentage As Integer = 0
    Dim msgcount As Integer = 0

    ''' <summary>
    ''' Stays IntPtr.Zero until Hook runs; it is both the progress target given to
    ''' DaylightCalculation and the filter WindowProc uses to accept messages.
    ''' </summary>
    Private gHW As IntPtr
    Public lpPrevWndProc As IntPtr
    Delegate Function WindowProcDelegate(ByVal hw As IntPtr, ByVal uMsg As IntPtr, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr

    Public Declare Function GetWindowLong Lib "user32.dll" Alias _
        "GetWindowLongA" _
        (ByVal hwnd As IntPtr, ByVal nIndex As Integer) As Integer
    Public Declare Function SetWindowLongPtrA Lib "user32.dll" _
        (ByVal hwnd As IntPtr, ByVal nIndex As Integer,
        ByVal dwNewLong As WindowProcDelegate) As IntPtr

    Declare Function CallWindowProc Lib "user32" _
 Alias "CallWindowProcA" (ByVal lpPrevWndFunc As IntPtr, ByVal hwnd As IntPtr,
 ByVal Msg As IntPtr, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr

    Public myDelegate As WindowProcDelegate = AddressOf WindowProc
    Private msgCtrl As WinMessageInterceptor
    Dim IsHooked As Boolean = False
    Dim lastUpdate As DateTime = Now

    Public Sub New(ByVal tdoc As TAS3D.T3DDocument)
        t3ddoc = tdoc
        bwWorker = New System.ComponentModel.BackgroundWorker
        bwWorker.WorkerReportsProgress = False
        bwWorker.WorkerSupportsCancellation = False

    End Sub

    Public Function Hook() As WindowProcDelegate
        ' Send blocks until the UI thread has created the interceptor, so msgCtrl is assigned
        ' before the next line reads its handle.
        LaunchApp.SyncContext.Send(Sub() msgCtrl = New WinMessageInterceptor, Nothing)
        gHW = msgCtrl.Handle
        ' The flag stops repeated Hook calls from adding duplicate handlers, although each call
        ' still creates a new interceptor and replaces gHW.
        If IsHooked = False Then
            Try
                ' The message window hands every message it receives to WindowProc.
                AddHandler msgCtrl.WindowMessageReceived, Sub(m) myDelegate(m.HWnd, New IntPtr(m.Msg), m.WParam, m.LParam)
            Catch e As Exception
                MsgBox(e.Message)
            End Try
            IsHooked = True
        End If
        Return myDelegate
    End Function


    Public Function WindowProc(ByVal hw As IntPtr,
                          ByVal uMsg As IntPtr,
                          ByVal wParam As IntPtr,
                          ByVal lParam As IntPtr) As IntPtr
        Try
            ' Messages for any other window are ignored and give a zero result.
            If hw = gHW Then
                Select Case uMsg
                    Case 1044
                        ' lParam carries the percentage itself, e.g. lParam 42 sets
                        ' _CurrentJobPercentage to 42 and raises ProgressUpdate(42).
                        _CurrentJobPercentage = CType(lParam, Integer)
                        RaiseEvent ProgressUpdate(CType(lParam, Integer))
                        msgcount = 0
                        msgcount += 1
                        Exit Select
                    Case 1074
                        Exit Select
                    Case 1075
                        Exit Select
                    Case 1076
                        If wParam = 1 Then
                        End If
                        Exit Select
                    Case Else
                        Exit Select
                End Select
                ' The message window itself passes every message on to its default procedure.
                Return IntPtr.Zero
            Else
                Return Nothing
            End If
        Catch e As Exception
            Console.WriteLine(e.Message)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' WithEvents lets the Handles clauses below bind DoWork and RunWorkerCompleted.
    ''' </summary>
    Private WithEvents bwWorker As System.ComponentModel.BackgroundWorker

    Public Sub run()
        ' BackgroundWorker throws if RunWorkerAsync is called while it is still busy.
        bwWorker.RunWorkerAsync()
    End Sub

    Public Sub runDaylightCalc(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bwWorker.DoWork
        ' These calls run in sequence on the worker thread; an exception in one skips the rest and
        ' arrives as e.Error in the completion handler.
        t3ddoc.DaylightCalculation(gHW)
        t3ddoc.DaylightSaveCalculation(1)
        t3ddoc.Save("")

    End Sub

    'Logging routine to record anything going wrong.
    Private Sub bw_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bwWorker.RunWorkerCompleted
        ' e.Error is set only when DoWork threw.
        If e.Error IsNot Nothing Then
            TasPeerWCFComm.logger.getLog.addEntry(My.Resources.str_DaylightCalcFailedBecause & vbCrLf & e.Error.Message.ToString, EventLogEntryType.Error, 21)
            isErrored = True
        End If
        ' Tidy up!!
        FileAccess.ClearCOMObject(t3ddoc)
        t3ddoc = Nothing
        _CurrentJobPercentage = 0
        ' Set last, so a caller polling isFinished also sees the final isErrored value and the
        ' reset percentage.
        isFinished = True
    End Sub


End Class
