' Upgrades a TBD building file on a background worker by swapping every internal condition whose
' name ends in "_v4.1.4" for the "_v5.2.7" condition of the same base name from a TIC database.
' Run starts DoWork, which backs up the file, collects the old conditions, adds their
' replacements, carries over day types and zone assignments, removes the old ones and saves. Steps
' 1 to 7 are reported through ProgressChanged to the progress bar and label. Any exception aborts
' without saving, and callers should read ThreadResult and ThreadMessage once EvolveComplete
' fires.
Imports System.ComponentModel

Friend Class EvolveTBDThread
	Private WithEvents TheThread As BackgroundWorker
	Private sourceField As String
	''' <summary>
	''' Read late-bound in the progress handler, so the object passed in must expose a settable
	''' Text.
	''' </summary>
	Private labelField As Object
	Private progField As ProgressBar
	Private treeField As TreeView
    Public projField As UKBRData.Project
    ''' <summary>
    ''' Becomes Abort when DoWork catches any exception, so it is only meaningful after
    ''' EvolveComplete.
    ''' </summary>
    Public ThreadResult As DialogResult = DialogResult.OK
    Public ThreadMessage As String = ""
    Public Event EvolveComplete()

    Public Sub New(ByVal source As String, ByVal proj As UKBRData.Project, ByVal lbl As Object, ByVal prog As ProgressBar,
                   ByVal tree As TreeView)
        sourceField = source
        projField = proj
        labelField = lbl
        progField = prog
        treeField = tree

        TheThread = New BackgroundWorker
        TheThread.WorkerReportsProgress = True
    End Sub

    Public Sub Run()
        ' Reset so that a second run does not keep the Abort from an earlier failure.
        ThreadResult = DialogResult.OK
        TheThread.RunWorkerAsync()
    End Sub

	Private Sub evolveTBDthread_DoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs) Handles TheThread.DoWork
        Dim TBDDoc1 As TBD.TBDDocument = Nothing
        Dim icDoc As TIC.Document = Nothing
		Try
            TheThread.ReportProgress(1, "Backing up old TBD file")
            If Not EDSL.Controls.FileAccess.TryOpenFile(sourceField) Then
                Throw New Exception("Cannot open TBD file")
            End If
            Try
                ' File.Copy without overwrite throws IOException when the ".orig" file already
                ' exists, so an earlier backup is kept and the run carries on.
                System.IO.File.Copy(sourceField, sourceField & ".orig")
            Catch ex As System.IO.IOException

            End Try
            TheThread.ReportProgress(2, "Opening TBD file")
            TBDDoc1 = Nothing
            EDSL.Controls.Retry.RetryAction(Sub() TBDDoc1 = New TBD.TBDDocument(), 5, 100)
            TBDDoc1.open(sourceField)

            TheThread.ReportProgress(3, "Obtaining Internal Conditions")
            Dim tbdIC As TBD.InternalCondition
            Dim keepICs As New List(Of TBD.InternalCondition)
            Dim k As Integer
            k = 0
            tbdIC = TBDDoc1.Building.GetIC(k)
            While tbdIC IsNot Nothing
                ' The old conditions are gathered before any new one is added, so the replacement
                ' loop never walks a list it is changing.
                If tbdIC.name.EndsWith("_v4.1.4") Then
                    keepICs.Add(tbdIC)
                End If
                k += 1
                tbdIC = TBDDoc1.Building.GetIC(k)
            End While

            TheThread.ReportProgress(4, "Opening New TIC database")
            Dim NewTICFile As String = Application.UserAppDataRegistry.GetValue("NCMTICDatabase2013", "")
            If Not EDSL.Controls.FileAccess.TryOpenFileReadOnly(NewTICFile, frmMain.AutomatedTest) Then
                Throw New Exception("Cannot open IC database")
            End If
            icDoc = Nothing
            EDSL.Controls.Retry.RetryAction(Sub() icDoc = New TIC.Document(), 5, 100)
            icDoc.openReadOnly(NewTICFile)

            TheThread.ReportProgress(5, "Replacing Internal Conditions")
            'New templates
            For Each tbdIC In keepICs
                ' For example "Office_v4.1.4" is looked up as "Office_v5.2.7". A missing match
                ' aborts the run before anything is saved.
                Dim icObj As TIC.InternalCondition = icDoc.GetInternalCondition(tbdIC.name.Replace("_v4.1.4", "_v5.2.7"))
                If icObj Is Nothing Then
                    Throw New IO.InvalidDataException(tbdIC.name & " replacement not found")
                End If

                Dim gmem As Object = icDoc.ToGlobalMem(icObj)
                Dim newIC As TBD.InternalCondition = TBDDoc1.Building.AddInternalConditionFromGlobal(gmem)

                Dim dt As Integer
                dt = 0
                ' GetDayType and GetZone are read by index until they return Nothing, and dt is
                ' reused as the index for both.
                Dim thisDayType As TBD.dayType = tbdIC.GetDayType(dt)
                While thisDayType IsNot Nothing
                    newIC.SetDayType(thisDayType, True)
                    dt += 1
                    thisDayType = tbdIC.GetDayType(dt)
                End While
                'Change zone
                Dim thisZone As TBD.zone
                dt = 0
                thisZone = tbdIC.GetZone(dt)
                While thisZone IsNot Nothing
                    thisZone.AssignIC(newIC, True)
                    dt += 1
                    thisZone = tbdIC.GetZone(dt)
                End While
            Next

            'remove old
            TheThread.ReportProgress(6, "Removing old internal conditions")
            k = 0
            tbdIC = TBDDoc1.Building.GetIC(k)
            ' k only advances when a condition is kept, because removal shifts later ones down.
            ' For [A_v4.1.4, B, C_v4.1.4], A is removed at 0, B is kept, then C is removed at 1.
            While tbdIC IsNot Nothing
                If tbdIC.name.EndsWith("_v4.1.4") Then
                    'delete old
                    TBDDoc1.Building.RemoveIC(k)
                Else
                    k += 1
                End If
                tbdIC = TBDDoc1.Building.GetIC(k)
            End While
            keepICs.Clear()
            tbdIC = Nothing

            TheThread.ReportProgress(7, "Saving")
            TBDDoc1.save()
            TBDDoc1.close()
            TBDDoc1 = Nothing
            icDoc.close()
            icDoc = Nothing

        Catch ex As Exception
            ThreadResult = DialogResult.Abort
            ThreadMessage = ex.Message
            ' Each close has its own Try, so a failure closing one document still lets the other
            ' close. The TBD file is closed without saving.
            Try
                If icDoc IsNot Nothing Then icDoc.close()
            Catch
            End Try
            icDoc = Nothing
            Try
                If TBDDoc1 IsNot Nothing Then TBDDoc1.close()
            Catch
            End Try
            TBDDoc1 = Nothing
        End Try


	End Sub

	Private Sub evolveTBDObject_ProgressChanged(ByVal sender As Object, ByVal e As ProgressChangedEventArgs) Handles TheThread.ProgressChanged
		progField.Value = e.ProgressPercentage
		labelField.Text = e.UserState
	End Sub

	Private Sub evolveTBDObject_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles TheThread.RunWorkerCompleted
		' Raised on success and on failure alike.
		RaiseEvent EvolveComplete()
	End Sub
End Class
