''' <summary>
''' Opens a building file and its companion ".pas" setup file, checks the building, and closes both
''' again. TBDStartup and OpenTBD follow the same order of steps. Each first offers to save and
''' close any open setup. Each then opens the building document and loads its building on one
''' background worker, then runs the checks on a second worker. Last, it opens or creates the setup
''' file and deals with scoops built earlier. Every step reads module-level state set by the step
''' before it (myTBDDoc, myBuilding, myScoopData, myScoopDoc, TBDOK, AlreadyCreatedAir), so the
''' order cannot change, and CloseFiles is the shared exit that drops all of that state.
''' </summary>
Module modFileHandling
    ''' <summary>
    ''' Set by the checks worker before each open continues: it is False when GetDiffRatio throws,
    ''' and the callers report that as a missing weather file.
    ''' </summary>
    Private TBDOK As Boolean = True
    Public TBDPath As String
    Public ScoopPath As String
    ''' <summary>
    ''' Declared WithEvents so that the DoWork handlers below attach to whichever new instance is
    ''' assigned; each open creates fresh workers.
    ''' </summary>
    Private WithEvents ChecksAirThread, TBDThread, ScoopThread As System.ComponentModel.BackgroundWorker

#Region "TBD Loading"
    ''' <summary>
    ''' Opens the file already held in TBDPath. Unlike OpenTBD, it offers no copy and does not test
    ''' the building file for locks before loading it.
    ''' </summary>
    Public Sub TBDStartup()

        ' A non-Nothing myScoopData is taken as the sign that a setup is currently open.
        If Not myScoopData Is Nothing Then
            ' an existing setup already exists - close it and reload if that is what the user wishes?
            Select Case MsgBox("Do you want to save the current file before opening another?", MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel, UtilityName)
                Case MsgBoxResult.Cancel
                    Exit Sub
                Case MsgBoxResult.Yes
                    ' save first
                    SaveSetupFile()
            End Select
            ' release com objects
            CloseFiles()
        End If
        ' CloseFiles has released the document, so the file is opened again.
        If myTBDDoc Is Nothing Then
            myTBDDoc = New TBD.TBDDocument
            myTBDDoc.open(TBDPath)
        End If
        theExplorerForm.ShowProgress("Opening TBD file...")
        ' Each worker is started and then waited on by pumping Application.DoEvents, so the form
        ' keeps repainting while this method blocks until TBDThread_DoWork has set myBuilding.
        TBDThread = New System.ComponentModel.BackgroundWorker()
        TBDThread.RunWorkerAsync()
        While TBDThread.IsBusy
            Application.DoEvents()
        End While
        ' now do the checks
        theExplorerForm.ShowProgress("Checking TBD file...")
        ' The checks read myBuilding, so they can only start after the loading worker has
        ' finished.
        ChecksAirThread = New System.ComponentModel.BackgroundWorker()
        ChecksAirThread.RunWorkerAsync()
        While ChecksAirThread.IsBusy
            Application.DoEvents()
        End While
        If Not TBDOK Then
            MsgBox("The selected TBD file does not have a weather file assigned. Please assign one and re-run this utility", MsgBoxStyle.Exclamation, UtilityName)
            CloseFiles()
            ShutDown()
            Exit Sub
        End If
        ' Set by the checks worker when any building element is pure red and named "Airscoop
        ' housing".
        If AlreadyCreatedAir Then
            MsgBox("Airscoops have already been created in this TBD file. " & vbCrLf & vbCrLf & "Please re-export from the T3D and re-run this utility.", MsgBoxStyle.Exclamation, UtilityName)
            CloseFiles()
            ShutDown()
            Exit Sub
        End If
        ' now check if a setup file is already in existence - if so, load it
        ScoopPath = Left(TBDPath, Len(TBDPath) - 4) & ".pas"
        If System.IO.File.Exists(ScoopPath) Then
            theExplorerForm.ShowProgress("Opening setup file...")
            ScoopThread = New System.ComponentModel.BackgroundWorker()
            ' Cancelling the lock prompt closes everything, so the method ends with nothing
            ' loaded.
            If Not CheckFileOpenable(ScoopPath) Then
                CloseFiles() ' release COM objects
                Exit Sub
            Else
                ScoopThread.RunWorkerAsync()
                While ScoopThread.IsBusy
                    Application.DoEvents()
                End While
            End If
            Refresh()
        Else
            ' run new pas file procedure
            NewSetUpFile()
        End If
        ' Either branch above has set myScoopDoc by this point. Count is used as a Boolean, so any
        ' nonzero number of sunscoops means they were applied. The user must then either restore
        ' the daylight factors or the program shuts down.
        If myScoopDoc.ScoopsBuilt Then
            If myScoopDoc.SunscoopCollection.Count Then
                Select Case MsgBox("Sunscoops have already been created in this TBD file. " & vbCrLf & vbCrLf & "Restore original TBD daylight factors to re-run utility?.", MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, UtilityName)
                    Case MsgBoxResult.Yes
                        RestoreTBDzoneDaylightFactors()
                    Case Else
                        ' Releases the document's COM wrapper fully before CloseFiles drops the
                        ' reference to it.
                        ClearCOMObject(myTBDDoc)
                        CloseFiles()
                        ShutDown()
                        Exit Sub
                End Select
            Else
                ' hasnt actually created any sunscoop objects, so it must have previously built them, aborted and retried?
                myScoopDoc.ScoopsBuilt = False
            End If
        End If
        theExplorerForm.ToolStripTBDTextBox.Text = GetFileName(TBDPath)
        theExplorerForm.HideProgress()
    End Sub


    ''' <summary>
    ''' Follows the same sequence as TBDStartup, but takes the path as an argument and does nothing
    ''' for an empty one. It can work on a copy of the file and tests the building file for locks
    ''' before loading.
    ''' </summary>
    Public Sub OpenTBD(ByVal FilePath As String)
        TBDPath = FilePath
        If TBDPath <> "" Then
            If Not myScoopData Is Nothing Then
                ' an existing setup already exists - close it and reload if that is what the user wishes?
                Select Case MsgBox("Do you want to save the current file before opening another?", MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel, UtilityName)
                    Case MsgBoxResult.Cancel
                        Exit Sub
                    Case MsgBoxResult.Yes
                        ' save first
                        SaveSetupFile()
                End Select
                ' release com objects
                CloseFiles()

            End If

            Dim strAnswer As String = ""
            Select Case MsgBox("Create scoop source tbd file copy?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, UtilityName)
                Case MsgBoxResult.Yes
                    Dim SaveFileDialog1 As New SaveFileDialog()
                    ' The folder of the TBD, e.g. "C:\m\site.tbd" gives "C:\m".
                    SaveFileDialog1.InitialDirectory = System.IO.Path.GetDirectoryName(TBDPath)
                    SaveFileDialog1.Filter = "TBD Files (*.tbd)|*.tbd"

                    ' Any setup that was open has already been closed above, so cancelling here
                    ' leaves nothing loaded.
                    Select Case SaveFileDialog1.ShowDialog()
                        Case DialogResult.Cancel
                            Exit Sub
                    End Select
                    strAnswer = SaveFileDialog1.FileName
                    If strAnswer = "" Then Exit Sub
                    ' File.Copy without an overwrite flag throws when the target exists, so an
                    ' existing target is deleted first.
                    If Not System.IO.File.Exists(strAnswer) Then
                        System.IO.File.Copy(TBDPath, strAnswer)
                    Else
                        Kill(strAnswer)
                        System.IO.File.Copy(TBDPath, strAnswer)
                    End If
                    ' forget the setup file, as it contained base details for a tbd that isnt scooped yet?
            End Select
            ' strAnswer stays empty when the user declines the copy, so the original file is
            ' used instead: the host's document, or the file opened again once CloseFiles has
            ' released it.
            If strAnswer <> "" Then
                TBDPath = strAnswer
                ' A copy always gets a fresh document, which replaces any document still held.
                myTBDDoc = New TBD.TBDDocument
                myTBDDoc.open(TBDPath)
            ElseIf myTBDDoc Is Nothing Then
                myTBDDoc = New TBD.TBDDocument
                myTBDDoc.open(TBDPath)
            End If
            ' Records whether the working file is the copy.
            itsacopy = strAnswer <> ""
            theExplorerForm.ShowProgress("Opening TBD file...")
            TBDThread = New System.ComponentModel.BackgroundWorker()
            ' The user may retry until the file opens or cancel; cancelling closes everything.
            If Not CheckFileOpenable(TBDPath) Then
                CloseFiles() ' release COM objects
                Exit Sub
            End If
            TBDThread.RunWorkerAsync()
            While TBDThread.IsBusy
                System.Windows.Forms.Application.DoEvents()
            End While
            ' now do the checks
            theExplorerForm.ShowProgress("Checking TBD file...")
            ChecksAirThread = New System.ComponentModel.BackgroundWorker()
            ChecksAirThread.RunWorkerAsync()
            While ChecksAirThread.IsBusy
                System.Windows.Forms.Application.DoEvents()
            End While
            If Not TBDOK Then
                MsgBox("The selected TBD file does not have a weather file assigned. Please assign one and re-run this utility", MsgBoxStyle.Exclamation, UtilityName)
                CloseFiles()
                ShutDown()
                Exit Sub
            End If
            If AlreadyCreatedAir Then
                MsgBox("Airscoops have already been created in this TBD file. " & vbCrLf & vbCrLf & "Please re-export from the T3D and re-run this utility.", MsgBoxStyle.Exclamation, UtilityName)
                CloseFiles()
                ShutDown()
                Exit Sub
            End If
            ' now check if a setup file is already in existence - if so, load it
            ScoopPath = Left(TBDPath, Len(TBDPath) - 4) & ".pas"
            If System.IO.File.Exists(ScoopPath) Then
                theExplorerForm.ShowProgress("Opening setup file...")
                ScoopThread = New System.ComponentModel.BackgroundWorker()
                If Not CheckFileOpenable(ScoopPath) Then
                    CloseFiles() ' release COM objects
                    Exit Sub
                Else
                    ScoopThread.RunWorkerAsync()
                    While ScoopThread.IsBusy
                        System.Windows.Forms.Application.DoEvents()
                    End While
                End If
                Refresh()
            Else
                ' run new pas file procedure
                NewSetUpFile()
            End If
            If myScoopDoc.ScoopsBuilt Then
                If myScoopDoc.SunscoopCollection.Count Then
                    Select Case MsgBox("Sunscoops have already been created in this TBD file. " & vbCrLf & vbCrLf & "Restore original TBD daylight factors to re-run utility?.", MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, UtilityName)
                        Case MsgBoxResult.Yes
                            RestoreTBDzoneDaylightFactors()
                        Case Else
                            ClearCOMObject(myTBDDoc)
                            CloseFiles()
                            ShutDown()
                            Exit Sub
                    End Select
                Else
                    ' hasnt actually created any sunscoop objects, so it must have previously built them, aborted and retried?
                    myScoopDoc.ScoopsBuilt = False
                End If
            End If

            theExplorerForm.ToolStripTBDTextBox.Text = GetFileName(TBDPath)
            theExplorerForm.HideProgress()
        End If
    End Sub

    ''' <summary>
    ''' Returns the text after the last directory separator, e.g. "C:\m\site.tbd" gives "site.tbd".
    ''' Returns an empty string when the path has no separator.
    ''' </summary>
    Private Function GetFileName(ByVal FilePath As String) As String
        Dim i As Integer
        Dim strFileName As String = ""
        For i = Len(FilePath) To 1 Step -1
            If Mid(FilePath, i, 1) = System.IO.Path.DirectorySeparatorChar Then
                ' For "C:\m\site.tbd" (13 characters) the separator is found at position 5, so Mid
                ' takes 13 - 5 = 8 characters starting at position 6, giving "site.tbd".
                strFileName = Mid(FilePath, i + 1, Len(FilePath) - i)
                Exit For
            End If
        Next
        GetFileName = strFileName
    End Function
#End Region

#Region "Scoop file handling"
    ''' <summary>
    ''' Creates a setup file at ScoopPath and stamps it with the building GUID, the building file
    ''' path, the terrain type and ScoopsBuilt = False. If a file already exists, the user is asked
    ''' first, and Cancel leaves the current state untouched. The open paths only call this when no
    ''' file exists, so they never see the prompt.
    ''' </summary>
    Public Sub NewSetUpFile()
        ' create scoop file - first delete existing one if it exists
        If System.IO.File.Exists(ScoopPath) Then
            Select Case MsgBox("Erase the current Jalritec setup file for this TBD and create a new one?", MsgBoxStyle.OkCancel + MsgBoxStyle.Exclamation, UtilityName)
                Case MsgBoxResult.Cancel
                    ' do nothing
                    Exit Sub
                Case MsgBoxResult.Ok
                    ' The open setup is closed and every reference to it is dropped, with a forced
                    ' collection, so that nothing here still holds it when Kill deletes the file.
                    myScoopData.Close()
                    myScoopData = Nothing
                    myScoopDoc = Nothing
                    GC.Collect()
                    ' kill the file
                    Kill(ScoopPath)
            End Select
        End If
        ' now create a new pas file
        myScoopData = New TasScoopLib.TasScoopData
        myScoopData.NewProject(ScoopPath)
        myScoopDoc = myScoopData.Document
        With myScoopDoc
            .BuildingGUID = myBuilding.GUID
            .TBDPath = TBDPath
            .TerrainType = myBuilding.GetGeneralDetails.TerrainType
            .ScoopsBuilt = False
        End With
        Refresh()

    End Sub

    ''' <summary>
    ''' Before saving, it pushes the contents of each visible editor panel into the setup document,
    ''' passing the panel's Tag as a string. It then stores the terrain choice, saves, and copies
    ''' the terrain back to the building.
    ''' </summary>
    Public Sub SaveSetupFile()
        ' save zone airflows and other relevant data to our setup file
        With theExplorerForm
            If .ZoneControl.Visible Then
                UpdateZone(CStr(.ZoneControl.Tag))
            End If
            If .AirControl.Visible Then
                UpdateAirscoop(CStr(.AirControl.Tag))
            End If
            If .SunControl.Visible Then
                UpdateSunscoop(CStr(.SunControl.Tag))

            End If
        End With
        ' The combo box's SelectedIndex is stored directly as the terrain type, so the order of
        ' the combo items must match the terrain values.
        myScoopDoc.TerrainType = theExplorerForm.ToolStripComboTerrain.SelectedIndex
        myScoopData.Save()
        myBuilding.GetGeneralDetails.TerrainType = myScoopDoc.TerrainType
        ' update data held at database level, so that Xtract to HTML also saves updated data.

    End Sub

    ''' <summary>
    ''' Only the setup data is closed explicitly; the building document and the building are just
    ''' dereferenced, and GC.Collect follows so their COM wrappers can be finalized. It can be
    ''' called repeatedly, and it skips the form updates when no form exists.
    ''' </summary>
    Public Sub CloseFiles()
        If Not myScoopData Is Nothing Then
            myScoopData.Close()
        End If

        myTBDDoc = Nothing
        myBuilding = Nothing
        myScoopData = Nothing
        myScoopDoc = Nothing
        GC.Collect()
        If Not theExplorerForm Is Nothing Then
            theExplorerForm.ToolStripTBDTextBox.Text = ""
            theExplorerForm.HideProgress()
            Refresh()
        End If
    End Sub
#End Region

#Region "Threading"
    ''' <summary>
    ''' Any exception from GetDiffRatio marks the file as not OK. Elements are read from index 0
    ''' upward until GetBuildingElement returns Nothing, and the flag is never reset inside the
    ''' loop, so a single match anywhere is enough.
    ''' </summary>
    Private Sub ChecksAirThread_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles ChecksAirThread.DoWork
        Dim thisElement As TBD.buildingElement
        Dim i As Long

        Try
            GetDiffRatio()
            TBDOK = True
        Catch ex As Exception
            TBDOK = False
        End Try

        AlreadyCreatedAir = False
        i = 0
        Do While Not myBuilding.GetBuildingElement(i) Is Nothing
            thisElement = myBuilding.GetBuildingElement(i)
            ' RGB(255, 0, 0) is pure red. "And" does not short-circuit, so the name is compared
            ' for every element.
            If thisElement.colour = RGB(255, 0, 0) And thisElement.name = "Airscoop housing" Then
                AlreadyCreatedAir = True
            End If
            i += 1
        Loop

    End Sub
    ''' <summary>
    ''' ReleaseComObject returns the wrapper's remaining reference count, so looping until it
    ''' reaches zero drops every reference this wrapper holds. The method does nothing for Nothing
    ''' or for objects that are not COM objects.
    ''' </summary>
    Public Sub ClearCOMObject(ByVal obj As Object)
        Dim referenceCount As Integer = 0

        If Not obj Is Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(obj) Then
            Do
                referenceCount = System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            Loop While referenceCount > 0
            obj = Nothing
        End If

    End Sub

    Private Sub TBDThread_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles TBDThread.DoWork
        ' Reading the Building property is the whole of the loading work; its only result is
        ' myBuilding.
        myBuilding = myTBDDoc.Building
    End Sub

    Private Sub ScoopThread_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles ScoopThread.DoWork
        ' open existing scoop file
        myScoopData = New TasScoopLib.TasScoopData
        ' Sets both myScoopData and myScoopDoc, which the caller then reads once the worker
        ' finishes.
        myScoopData.Open(ScoopPath)
        myScoopDoc = myScoopData.Document
    End Sub

    ''' <summary>
    ''' Returns True (as an Object) once the file opens, or False if the user cancels. File.Open
    ''' with only a mode asks for read-write access with no sharing, so it fails whenever any other
    ''' process has the file open. Every exception, including a missing file, is treated as a lock
    ''' and prompts again.
    ''' </summary>
    Private Function CheckFileOpenable(ByVal FileName As String)
        Dim RetCode As Object = False
        Dim NoAns As Boolean = True
        Dim TestFStr As System.IO.FileStream

        While NoAns
            Try
                TestFStr = System.IO.File.Open(FileName, IO.FileMode.Open)
                TestFStr.Close()
                TestFStr.Dispose()
                NoAns = False
            Catch tstEx As IO.IOException
                NoAns = True
            Catch ex As Exception
                NoAns = True
            End Try

            If NoAns Then
                ' Every answer other than Cancel loops back and tries to open the file again.
                Select Case MsgBox("Ensure that the file is not open or locked: " & FileName, MsgBoxStyle.OkCancel + MsgBoxStyle.YesNo + MsgBoxStyle.Exclamation, UtilityName)
                    Case MsgBoxResult.Cancel
                        Return RetCode
                End Select
            End If
        End While

        RetCode = True
        Return RetCode
    End Function
#End Region

End Module
