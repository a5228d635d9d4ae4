''' <summary>
''' Opens a TBD building file and its matching .tde setup file, keeps both in shared module state,
''' and later saves, closes or deletes them. TBDStartup and OpenTBD follow the same path: optionally
''' copy the TBD, fill myBECollection from its building elements on TBDThread, then open the .tde
''' beside it on TDEThread or create one through NewSetUpFile. If the setup file shows PCM elements
''' already built, RestoreThread puts the split constructions back onto their elements and renames
''' the layer constructions with a _DELETE suffix. Each background worker is started and then waited
''' on with a DoEvents loop, so the steps run strictly in order while the window keeps repainting.
''' RunCheckdeleteTDEFile tells CloseFiles whether a setup file with no PCM elements may be deleted.
''' </summary>
Module modFileHandling

#Region "File handling"

    Public TBDPath As String 'path of file selected by openTBD
    ''' <summary>
    ''' Always the TBD path with its last four characters replaced by ".tde", so the setup file sits
    ''' beside the TBD it belongs to.
    ''' </summary>
    Private TDEPath As String
    ''' <summary>
    ''' File name part of TBDPath; NewSetUpFile stores it in a new setup document.
    ''' </summary>
    Private tbdName As String
    ''' <summary>
    ''' Declared WithEvents so each New worker assigned here is wired to its DoWork handler below
    ''' through Handles.
    ''' </summary>
    Private WithEvents TBDThread As System.ComponentModel.BackgroundWorker
    Private WithEvents TDEThread As System.ComponentModel.BackgroundWorker
    Private WithEvents SaveThread As System.ComponentModel.BackgroundWorker
    Private WithEvents RestoreThread As System.ComponentModel.BackgroundWorker
    ''' <summary>
    ''' Setup files whose last write date is earlier than this are treated as beta files that cannot
    ''' be loaded.
    ''' </summary>
    Private Const releaseDate As Date = #12/15/2010#

    ''' <summary>
    ''' Expects TBDPath to be set already, and unless a copy is made it relies on myTBDDoc already
    ''' holding the open document, because TBDThread_DoWork reads myTBDDoc.Building.
    ''' </summary>
    Sub TBDStartup()
        'Opens previously selected TBD file and loads new TDEdata
        If TBDPath = "" Then
            Exit Sub
        End If

        Dim lenPath As Long = Len(TBDPath)
        ' Position of the last separator, or 0 if there is none; e.g. for "proj\a.tbd" (length 10)
        ' it is 5, so Right keeps the 5 characters "a.tbd", and with no separator the whole path
        ' is kept.
        Dim lenName As Long = InStrRev(TBDPath, IO.Path.DirectorySeparatorChar, , CompareMethod.Text)
        tbdName = Right(TBDPath, lenPath - lenName) 'get the tbd file name
        ' Starts as True so that CloseFiles may delete an empty setup file; it is cleared once an
        ' existing .tde is found.
        RunCheckdeleteTDEFile = True

        If Not myTDEData Is Nothing Then 'if another tdefile is open...
            ' Cancel leaves everything open and returns; Yes saves the setup file first; any other
            ' answer closes the current files without saving.
            Select Case MsgBox("Do you want to save the current file before opening another?", MsgBoxStyle.OkCancel Or MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.Question, UtilityName)
                Case MsgBoxResult.Cancel
                    Exit Sub
                Case MsgBoxResult.Yes
                    SaveSetupFile()
            End Select
            CloseFiles()
        End If

        'clear existing tree
        theExplorerForm.TreeView.Nodes("RootTBDbe").Nodes.Clear()
        theExplorerForm.TreeView.Nodes("RootPCMbe").Nodes.Clear()
        'reset the itsacopy boolean
        itsacopy = False
        ' The copy flags are reset before the prompt, so declining the copy leaves the original
        ' TBD as the working file.
        FileNameCopy = ""

        'ask to create source tbd file
        If MsgBox("Create PCM source tbd file copy?" & vbNewLine & vbNewLine & "(This is required for PartL/EPC analysis.)", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, UtilityName) = MsgBoxResult.Yes Then
            Dim saveDialog As New SaveFileDialog
            saveDialog.InitialDirectory = IO.Path.GetDirectoryName(TBDPath)
            saveDialog.Filter = "TBD Files (*.tbd)|*.tbd"
            'get the filename
            If saveDialog.ShowDialog = DialogResult.OK Then
                FileNameCopy = saveDialog.FileName
                'if getting filename fails, then abort
                If FileNameCopy = "" Then
                    Exit Sub
                End If

                'copy the base file
                If Not System.IO.File.Exists(FileNameCopy) Then
                    'new file
                    System.IO.File.Copy(TBDPath, FileNameCopy)
                Else
                    'existing file
                    If Not CheckFileOpenable(FileNameCopy) Then
                        ShutDown()
                        Exit Sub
                    End If
                    ' Choosing the source file itself as the copy target abandons the open;
                    ' otherwise Kill would delete the source before File.Copy could read it.
                    If String.Equals(System.IO.Path.GetFullPath(FileNameCopy), System.IO.Path.GetFullPath(TBDPath), StringComparison.OrdinalIgnoreCase) Then
                        FileNameCopy = ""
                        Exit Sub
                    End If
                    Kill(FileNameCopy)
                    System.IO.File.Copy(TBDPath, FileNameCopy)
                End If
            Else
                ' Cancelling the save dialog aborts the whole open, and the previous files stay
                ' closed.
                Exit Sub
            End If
        End If
        If FileNameCopy <> "" Then
            'file copy was successfully created
            If Not CheckFileOpenable(FileNameCopy) Then ShutDown()
            ' From here on the copy is the working file, and the current document is replaced by
            ' the copy freshly opened.
            TBDPath = FileNameCopy
            'copy the base file
            myTBDDoc = Nothing
            myBuilding = Nothing
            myTBDDoc = New TBD.TBDDocument
            myTBDDoc.Open(TBDPath)
            myBuilding = myTBDDoc.Building
            itsacopy = True
        End If

        theExplorerForm.ShowProgress("Opening TBD file...")
        TBDThread = New System.ComponentModel.BackgroundWorker
        'open tbd file
        TBDThread.RunWorkerAsync()
        ' Blocks until the worker finishes while pumping messages, so myBECollection is complete
        ' before the setup file is read or restored.
        While TBDThread.IsBusy
            Application.DoEvents()
        End While

        ' E.g. "proj\a.tbd" becomes "proj\a.tde"; this assumes a four-character ".tbd" extension.
        TDEPath = Left(TBDPath, Len(TBDPath) - 4) & ".tde"

        If System.IO.File.Exists(TDEPath) Then
            RunCheckdeleteTDEFile = False
            ' Only the date part of the last write time is compared, so a file written on the
            ' release date itself counts as compatible.
            If System.IO.File.GetLastWriteTime(TDEPath).Date < releaseDate Then
                'non compatible tde file
                If MsgBox("Set up file created in beta version cannot be loaded." & vbNewLine & vbNewLine & _
                          "Replace set up file?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, UtilityName) = MsgBoxResult.Yes Then
                    Kill(TDEPath)
                    ' Set back to True because NewSetUpFile creates a new file whose contents are
                    ' flagged as valid.
                    RunCheckdeleteTDEFile = True
                    NewSetUpFile()
                Else
                    CloseFiles()
                    Exit Sub
                End If
            End If
            If Not RunCheckdeleteTDEFile Then
                theExplorerForm.ShowProgress("Opening setup file...")
                TDEThread = New System.ComponentModel.BackgroundWorker
                'open tde file
                If Not CheckFileOpenable(TDEPath) Then
                    CloseFiles()
                    Exit Sub
                End If
                TDEThread.RunWorkerAsync()
                While TDEThread.IsBusy
                    Application.DoEvents()
                End While
                ' TDEThread_DoWork swallows open failures and then leaves the Document unset, so
                ' this is the only sign that loading failed.
                If myTDEData.Document Is Nothing Then
                    CloseFiles()
                    Exit Sub
                End If
                'So we have a file open, are there any PCM elements
                Dim builtFlag As Boolean = checkBuildStatus()
                If builtFlag Then
                    ' Restoring is offered only when CanRestore accepts the building; otherwise
                    ' the user is told to re-export and the open is abandoned.
                    If CanRestore(myBuilding) Then
                        If MsgBox("Selected TBD has already been built. Remove PCM elements from TBD?", _
                                  MsgBoxStyle.Critical Or MsgBoxStyle.YesNo Or MsgBoxStyle.Question, UtilityName) = MsgBoxResult.Yes Then
                            theExplorerForm.ShowProgress("Removing PCM elements from TBD...")
                            RestoreThread = New System.ComponentModel.BackgroundWorker
                            RestoreThread.RunWorkerAsync()
                            While RestoreThread.IsBusy
                                Application.DoEvents()
                            End While
                            ' On a copy, the restored constructions are written back to the copied
                            ' TBD and the document is released.
                            If itsacopy Then
                                myTBDDoc.Save()
                                myTBDDoc.Close()
                                myTBDDoc = Nothing
                            End If
                        Else
                            CloseFiles()
                            Exit Sub
                        End If
                    Else
                        MsgBox("Selected TBD has PCM zones. Please re-export and merge your Tas 3D model.", MsgBoxStyle.Exclamation, UtilityName)
                        CloseFiles()
                        Exit Sub
                    End If

                End If
                Refresh(True, False)
            End If
        Else
            ' With no setup file beside the TBD, a new one is created, keeping
            ' RunCheckdeleteTDEFile True so it can be removed again if it stays empty.
            NewSetUpFile()
            'cretate new tde file flagged as valid
        End If

        theExplorerForm.ToolStripTBDTextBox.Text = GetFileName(TBDPath)

        theExplorerForm.HideProgress()
    End Sub

    ''' <summary>
    ''' Same sequence as TBDStartup, but it takes the path as an argument and opens myTBDDoc itself
    ''' just before loading the building elements.
    ''' </summary>
    Sub OpenTBD(ByVal FilePath As String)
        'Opens previously selected TBD file and loads new TDEdata

        TBDPath = FilePath
        If TBDPath = "" Then
            Exit Sub
        End If

        Dim lenPath As Long = Len(TBDPath)
        Dim lenName As Long = InStrRev(TBDPath, IO.Path.DirectorySeparatorChar, , CompareMethod.Text)
        tbdName = Right(TBDPath, lenPath - lenName) 'get the tbd file name
        RunCheckdeleteTDEFile = True

        If Not myTDEData Is Nothing Then 'if another tdefile is open...
            Select Case MsgBox("Do you want to save the current file before opening another?", MsgBoxStyle.OkCancel Or MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.Question, UtilityName)
                Case MsgBoxResult.Cancel
                    Exit Sub
                Case MsgBoxResult.Yes
                    SaveSetupFile()
            End Select
            CloseFiles()
        End If

        'clear existing tree
        theExplorerForm.TreeView.Nodes("RootTBDbe").Nodes.Clear()
        theExplorerForm.TreeView.Nodes("RootPCMbe").Nodes.Clear()

        itsacopy = False
        FileNameCopy = ""
        ''ask to create source tbd file
        If MsgBox("Create PCM source tbd file copy?" & vbNewLine & vbNewLine & "(This is required for PartL/EPC analysis.)", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, UtilityName) = MsgBoxResult.Yes Then
            Dim saveDialog As New SaveFileDialog
            saveDialog.InitialDirectory = IO.Path.GetDirectoryName(TBDPath)
            saveDialog.Filter = "TBD Files (*.tbd)|*.tbd"
            'get the filename
            If saveDialog.ShowDialog = DialogResult.OK Then
                FileNameCopy = saveDialog.FileName
                'if getting filename fails, then abort
                If FileNameCopy = "" Then
                    Exit Sub
                End If

                'copy the base file
                If Not System.IO.File.Exists(FileNameCopy) Then
                    'new file
                    System.IO.File.Copy(TBDPath, FileNameCopy)
                Else
                    'existing file
                    If String.Equals(System.IO.Path.GetFullPath(FileNameCopy), System.IO.Path.GetFullPath(TBDPath), StringComparison.OrdinalIgnoreCase) Then
                        FileNameCopy = ""
                        Exit Sub
                    End If
                    Kill(FileNameCopy)
                    System.IO.File.Copy(TBDPath, FileNameCopy)
                End If
            Else
                Exit Sub
            End If
        End If
        If FileNameCopy <> "" Then
            'file copy was successfully created
            TBDPath = FileNameCopy
            itsacopy = True
        End If

        theExplorerForm.ShowProgress("Opening TBD file...")
        TBDThread = New System.ComponentModel.BackgroundWorker
        'open tbd file
        If Not CheckFileOpenable(TBDPath) Then
            CloseFiles()
            Exit Sub
        End If
        ' The document must be open before the worker starts, because TBDThread_DoWork reads
        ' myTBDDoc.Building.
        myTBDDoc = New TBD.TBDDocument
        myTBDDoc.Open(TBDPath)
        myBuilding = myTBDDoc.Building
        TBDThread.RunWorkerAsync()
        While TBDThread.IsBusy
            Application.DoEvents()
        End While

        ' Derived from the final TBDPath, so when a copy was made the setup file is looked for
        ' beside the copy.
        TDEPath = Left(TBDPath, Len(TBDPath) - 4) & ".tde"

        If System.IO.File.Exists(TDEPath) Then
            RunCheckdeleteTDEFile = False
            If System.IO.File.GetLastWriteTime(TDEPath).Date < releaseDate Then
                'non compatible tde file
                If MsgBox("Set up file created in beta version cannot be loaded." & vbNewLine & vbNewLine & _
                          "Replace set up file?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, UtilityName) = MsgBoxResult.Yes Then
                    Kill(TDEPath)
                    RunCheckdeleteTDEFile = True
                    NewSetUpFile()
                Else
                    CloseFiles()
                    Exit Sub
                End If
            End If
            ' Still False only when the existing file passed the date check; a replaced file was
            ' already recreated by NewSetUpFile.
            If Not RunCheckdeleteTDEFile Then
                theExplorerForm.ShowProgress("Opening setup file...")
                TDEThread = New System.ComponentModel.BackgroundWorker
                'open tde file
                If Not CheckFileOpenable(TDEPath) Then
                    CloseFiles()
                    Exit Sub
                End If
                TDEThread.RunWorkerAsync()
                While TDEThread.IsBusy
                    Application.DoEvents()
                End While
                If myTDEData.Document Is Nothing Then
                    CloseFiles()
                    Exit Sub
                End If
                'So we have a file open, are there any PCM elements
                Dim builtFlag As Boolean = checkBuildStatus()
                If builtFlag Then
                    If CanRestore(myBuilding) Then
                        If MsgBox("Selected TBD has already been built. Remove PCM elements from TBD?", _
                                  MsgBoxStyle.Critical Or MsgBoxStyle.YesNo Or MsgBoxStyle.Question, UtilityName) = MsgBoxResult.Yes Then
                            theExplorerForm.ShowProgress("Removing PCM elements from TBD...")
                            RestoreThread = New System.ComponentModel.BackgroundWorker
                            RestoreThread.RunWorkerAsync()
                            While RestoreThread.IsBusy
                                Application.DoEvents()
                            End While
                            ' As in TBDStartup, only a copied TBD is saved and closed after the
                            ' restore.
                            If itsacopy Then
                                myTBDDoc.Save()
                                myTBDDoc.Close()
                                myTBDDoc = Nothing
                            End If
                        Else
                            CloseFiles()
                            Exit Sub
                        End If
                    Else
                        MsgBox("Selected TBD has PCM zones. Please re-export and merge your Tas 3D model.", MsgBoxStyle.Exclamation, UtilityName)
                        CloseFiles()
                        Exit Sub
                    End If
                End If
                Refresh(True, False)
            End If
        Else
            NewSetUpFile()
            'cretate new tde file flagged as valid
        End If

        theExplorerForm.ToolStripTBDTextBox.Text = GetFileName(TBDPath)

        theExplorerForm.HideProgress()
    End Sub

    ''' <summary>
    ''' Scans backwards for the last separator and returns the text after it, e.g. "proj\a.tbd"
    ''' gives "a.tbd"; unlike the tbdName calculation, a path with no separator gives an empty
    ''' string.
    ''' </summary>
    Private Function GetFileName(ByVal FilePath As String) As String
        Dim fileName As String = ""
        For i As Integer = Len(FilePath) To 1 Step -1
            If Mid(FilePath, i, 1) = IO.Path.DirectorySeparatorChar Then
                fileName = Mid(FilePath, i + 1, Len(FilePath) - i)
                Exit For
            End If
        Next
        Return fileName
    End Function

    ''' <summary>
    ''' Deletes the setup file only when the tree shows no PCM elements and the file exists,
    ''' returning True; otherwise returns False, the Boolean default when the first test fails.
    ''' </summary>
    Function CheckdeleteTDEfile() As Boolean
        'no pcm bes then delete tde file if it has no PCMbes.
        If theExplorerForm.TreeView.Nodes("RootPCMbe").Nodes.Count = 0 Then
            'so there are no PCM elements in the TBD file
            If IO.File.Exists(TDEPath) Then
                ' The open setup objects are released and collected before Kill, so nothing in
                ' this process still holds the file.
                myTDEData = Nothing
                myTDEDoc = Nothing
                GC.Collect()
                Kill(TDEPath)
                Return True
            End If
            Return False
        End If
    End Function

    ''' <summary>
    ''' The parameter shadows the module-level myTDEData; True only when the given document has an
    ''' empty PCMCollection.
    ''' </summary>
    Function NoPCMelements(ByVal myTDEData As libTDE.tdeData) As Boolean

        NoPCMelements = False
        If myTDEData.Document.PCMCollection.Count = 0 Then
            'means no PCM zones in the TDE file
            NoPCMelements = True
        Else
            'means TDE file contains PCM zones which are in the TBD file
            NoPCMelements = False
        End If

    End Function

    ''' <summary>
    ''' When a setup file already exists it expects myTDEDoc to hold that document, and refuses to
    ''' erase it if any of its PCM elements is marked built.
    ''' </summary>
    Sub NewSetUpFile()

        If IO.File.Exists(TDEPath) Then
            If MsgBox("Erase the current tas dynamic element setup file for this TBD and create a new one?", MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical Or MsgBoxStyle.Question, UtilityName) = MsgBoxResult.Ok Then
                Dim NoBuildPCMs As Boolean
                NoBuildPCMs = True
                For Each PCMpcm As libTDE.tdePCM In myTDEDoc.PCMCollection
                    If PCMpcm.built Then
                        NoBuildPCMs = False
                    End If
                Next
                If NoBuildPCMs Then
                    myTDEData.Close()
                    myTDEData = Nothing
                    myTDEDoc = Nothing
                    GC.Collect()
                    Kill(TDEPath)
                    RunCheckdeleteTDEFile = True
                Else
                    MsgBox("Current tas dynamic element setup file for this TBD has already been built." & vbNewLine & vbNewLine & _
                    "Tas dynamic element file has not been erased.", MsgBoxStyle.Exclamation, UtilityName)
                    Exit Sub
                End If

            Else
                ' Declining the erase leaves the existing setup file and the open state untouched.
                Exit Sub
            End If
        End If


        ' The new project is tied to the TBD by the building GUID, path and file name, so a later
        ' open can match the two.
        myTDEData = New libTDE.tdeData
        myTDEData.NewProject(TDEPath)
        myTDEDoc = myTDEData.Document
        With myTDEDoc
            .TBDguid = myBuilding.GUID
            .TBDpath = TBDPath
            .TBDname = tbdName
        End With

        Refresh(True, False)  'show the new TDE file in the TDE File tree node
    End Sub

    ''' <summary>
    ''' Saves on a background worker while the progress display is shown, returning only after the
    ''' save finishes.
    ''' </summary>
    Sub SaveSetupFile()
        theExplorerForm.ShowProgress("Saving setup file...")
        SaveThread = New System.ComponentModel.BackgroundWorker
        SaveThread.RunWorkerAsync()
        While SaveThread.IsBusy
            Application.DoEvents()
        End While
        theExplorerForm.HideProgress()
    End Sub

    Sub CloseFiles()
        ' The TDE data is closed first so that CheckdeleteTDEfile can delete the file if needed.
        If Not myTDEData Is Nothing Then Call myTDEData.Close()
        myTBDDoc = Nothing
        myBuilding = Nothing
        If RunCheckdeleteTDEFile Then
            ' When CheckdeleteTDEfile deletes the file it has already released the TDE objects;
            ' otherwise they are released here.
            If CheckdeleteTDEfile() = False Then
                myTDEData = Nothing
                myTDEDoc = Nothing
                GC.Collect()
            End If
        Else
            myTDEData = Nothing
            myTDEDoc = Nothing
            GC.Collect()

        End If
        ' Clears the element collections so the next open starts from empty lists.
        myBECollection.Clear()
        PCMBECollection.Clear()
        builtPCMCollection.Clear()
        ' The form check lets this run when the explorer form no longer exists, in which case the
        ' UI reset is skipped.
        If Not theExplorerForm Is Nothing Then
            theExplorerForm.ToolStripTBDTextBox.Text = ""
            theExplorerForm.HideProgress()
            Refresh(True, False)
        End If

    End Sub

    ''' <summary>
    ''' Keeps retrying until the file can be opened, asking the user to unlock it after each
    ''' failure; Cancel leaves the function without returning True.
    ''' </summary>
    Private Function CheckFileOpenable(ByVal FileName As String)
        'Returns true and can be opened 
        'Open the same file from the file system.
        Dim bOK As Boolean = False
        Dim bLoop As Boolean = True
        While bLoop = True
            Try
                ' Opening with FileMode.Open, and the default read-write access, fails while
                ' another program holds the file, which is what this test detects.
                Dim fs1 As System.IO.FileStream = _
                  System.IO.File.Open(FileName, System.IO.FileMode.Open)

                fs1.Close()
                fs1.Dispose()
                bLoop = False
            Catch ex As System.IO.IOException
                Debug.WriteLine(ex.Message)
                bLoop = True
            Catch ex As System.Exception
                Debug.WriteLine("Others " & ex.Message)
                bLoop = True
            End Try
            If bLoop = True Then
                If MsgBox("Ensure that the file is not open or locked: " & FileName, MsgBoxStyle.Critical Or MsgBoxStyle.OkCancel Or MsgBoxStyle.YesNo Or MsgBoxStyle.Question, UtilityName) = MsgBoxResult.Cancel Then
                    Exit Function
                End If
            End If
        End While
        Return True
    End Function

    ''' <summary>
    ''' Walks the building elements by index until GetBuildingElement returns Nothing, so the
    ''' elements must be numbered from 0 with no gaps.
    ''' </summary>
    Private Sub TBDThread_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles TBDThread.DoWork
        'so load all the elements in the TBD file with constructions
        'fill myBEcollection with elements in the TBD file
        Dim be As TBD.buildingElement

        myBuilding = myTBDDoc.Building
        Dim i As Long = 0
        While Not myBuilding.GetBuildingElement(i) Is Nothing
            be = myBuilding.GetBuildingElement(i)
            'skip the ghost elements which are only in t3d files
            If Not be.ghost Then
                ' Each element that is not a ghost must have a construction; if reading it throws,
                ' the user is told and the application shuts down.
                Try
                    Dim con As TBD.Construction
                    con = be.GetConstruction()
                Catch ex As Exception
                    Trace.WriteLine("Element Not Found")
                    MsgBox("Assign a construction to the " & be.name & " building element." & vbNewLine & vbNewLine & _
                           "Closing " & UtilityName & ".", MsgBoxStyle.Critical, UtilityName)
                    myTBDDoc = Nothing
                    myBuilding = Nothing
                    myTDEData = Nothing
                    myTDEDoc = Nothing
                    GC.Collect() 'definately deletes when shuttng down app
                    ShutDown()
                End Try
            End If
            ' Ghost elements are still added, keyed by their GUID, so RestoreThread can find every
            ' element by GUID.
            myBECollection.Add(be, be.GUID)
            i += 1
        End While
    End Sub

    Private Sub TDEThread_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles TDEThread.DoWork

        myTDEData = New libTDE.tdeData
        Try
            ' A failure leaves myTDEDoc unset and only shows a message; the caller detects it
            ' through myTDEData.Document.
            myTDEData.Open(TDEPath)
            myTDEDoc = myTDEData.Document
        Catch ex As Exception
            Trace.WriteLine("TDE setup file not compatible.")
            MsgBox("Cannot open a setup file from beta version of the utility.", MsgBoxStyle.Exclamation, UtilityName)
        End Try

    End Sub

    ''' <summary>
    ''' Runs on the worker only; it must be started through SaveSetupFile, which waits for it.
    ''' </summary>
    Private Sub SaveThread_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles SaveThread.DoWork
        myTDEData.Save()
    End Sub

    Private Sub RestoreThread_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles RestoreThread.DoWork
        Dim i As Long = 0
        ' Collected first so that every construction can be compared by name for each PCM element.
        Dim ConList As New Collection

        'First we fill a collection of all constructions in the TBD 

        While Not myBuilding.GetConstruction(i) Is Nothing
            ConList.Add(myBuilding.GetConstruction(i), i)
            i = i + 1
        End While

        ' For each PCM in the setup file, finds the building element with the same GUID, gives it
        ' back the construction named splitConName, and tags its layer constructions for deletion.
        For Each pcm As libTDE.tdePCM In myTDEDoc.PCMCollection  'in here the names are all uniqie in the collection and include _cfg
            'next, just look through the pcm be objects in the tde, loop through the BEcollection and assign constructions to the BEs
            'get pcm and be guid's then assign those constructions
            For Each be In myBECollection
                If pcm.guid = be.guid Then
                    For Each con As TBD.Construction In ConList
                        If con.name = pcm.splitConName Then
                            be.assignConstruction(con)
                        Else
                            'also check to see if a construction with inner outer center, if so, rename to delete.
                            If con.name = pcm.displayName & "_Inner" Then
                                con.name = con.name & "_DELETE"
                            ElseIf con.name = pcm.displayName & "_Central" Then
                                con.name = con.name & "_DELETE"
                            ElseIf con.name = pcm.displayName & "_Outer" Then
                                con.name = con.name & "_DELETE"
                            End If
                        End If
                    Next
                    ' GUIDs identify one element, so the search stops at the first element that
                    ' matches.
                    Exit For
                End If
            Next
        Next

    End Sub

#End Region

End Module
