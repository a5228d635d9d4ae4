Imports TasPeerWCFComm

Module OtherMethods
    Private PF As PopupForm

    ''' <summary>
    ''' Ends the application; stopping any workers.
    ''' </summary>
    ''' <param name="force">If True, will not ask if jobs are still running.</param>
    Public Sub ExitApplication(ByVal force As Boolean)
        ' force skips the prompt. Otherwise the app exits only when no worker has jobs or the user
        ' confirms.
        If force = True OrElse ConfirmCloseBecauseBusy() = True Then

            ' Stop all the Workers
            For Each w As WorkerPeerApplication.Worker In LaunchApp.workers.Values
                ' Each worker is stopped on its own. A failure is logged and does not prevent
                ' stopping the rest or exiting.
                Try
                    w.Stop()
                Catch e As Exception
                    logger.getLog.addEntry(My.Resources.str_FailedToStopWorkerBecause &
                                           ":" & vbCrLf & e.ToString, EventLogEntryType.Warning, 74)
                End Try
            Next
            Try
                System.Windows.Forms.Application.Exit()
            Catch e As Exception
                logger.getLog.addEntry(My.Resources.str_AppExitFailure &
                                       ":" & vbCrLf & e.ToString, EventLogEntryType.Warning, 76)
            End Try
        End If

    End Sub


    ''' <summary>
    ''' Displays a dialog form for an unmet requirement.
    ''' </summary>
    ''' <remarks>The suppliers of these dialog should
    ''' ensure that the dialogs themselves have a checklist and a Cancel button.</remarks>
    Public Sub ShowDialog()

        ' Only one popup is shown at a time. A call made while one is open does nothing.
        If PF Is Nothing OrElse PF.IsDisposed = True Then
            PF = New PopupForm

            PF.ShowDialog()

            ' An Abort result means the user cannot start without solving the problem, so the
            ' application exits.
            Dim userCannotContinue As Boolean = (PF.DialogResult = DialogResult.Abort)
            PF.Dispose()
            ' Clearing this lets the next call create a fresh form.
            PF = Nothing

            If userCannotContinue Then
                'if a form returns 'abort', we'll take this to mean the user cannot start
                'an app without solving the problem. We'll just shut down
                Application.Exit()
            End If

        End If
    End Sub

    ''' <summary>
    ''' Determines if the task is too busy to exit.
    ''' </summary>
    ''' <returns>True if busy but user still wants to exit, false otherwise.</returns>

    Private Function ConfirmCloseBecauseBusy() As Boolean
        Dim AppBusy As Boolean = False
        For Each w As WorkerPeerApplication.Worker In LaunchApp.workers.Values
            ' Any worker with a job count above zero makes the application busy.
            If w.totalJobCount > 0 Then
                AppBusy = True
                Exit For
            End If
        Next
        If AppBusy Then
            If MessageBox.Show(My.Resources.str_Workers_Busy, My.Resources.str_WorkerBusyTitle,
                    MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then
                ' Any answer other than Yes keeps the application running.
                Return False
            End If
        End If
        Return True
    End Function

End Module ' OtherMethods
