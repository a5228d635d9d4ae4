Imports System.Collections.ObjectModel

Module modMain
    ' Globals that need to be accessed each time

    Public mySGData As clsSGData   ' Holds all the information we need about the building
    Public myTBDDoc As TBD.TBDDocument ' Holds the survey data
    Public mySurveyData As Collection ' Stores all the imported information from the TBD file
    Public myFilepath As String
    Public myMainForm As frmMain
    Public myZoneData As Collection    ' Collection of Zones contained in the TBD
    Public myElementKeyRing As Collection  ' Collection of clsElementKey holding correlation between building element GUIDs and names of surveyed elements
    Public myDwellingData As Collection(Of clsSurveyDwelling) ' info that's not in the survey data -- dwelling and storey definitions etc.
    Public globalOptions As clsOptions ' Options set for the way the data will be processed
    Public myZGData As Collection
    Public myStoreyData As Collection(Of clsSurveyStorey)
    Public SuppressDebugMessageBoxes As Integer = 2 ' Value at which higher level debug messages are suppressed
    Public SuppressDebugLogComments As Boolean = True '  Debug comments don't make it into log file
    Public HaveReadSetupFile As Boolean = False
    Public myTargetFilepath As String
    Public myGlazElements As Collection
    Public myLivingGUIDs As Collection

    Public outputlog As String = ""
    Public HideUI As Boolean = False ' Flag for command-line options 
    Public ErrorState As Boolean = False
    Public DeleteTas3DPath As String = "" ' File path for any Tas3D files generated from Tas3D model that need to be deleted after they have been opened by TBD
    Public DeleteTBDPath As String = "" ' File path for any TBD files generated that need to be deleted after they have been opened

    Public Sub PrepareNewProject() 'USED WHEN NEW INPUT FILE IS SELECTED

        myElementKeyRing = New Collection ' Free the Data
        myDwellingData = New Collection(Of clsSurveyDwelling)
        globalOptions = New clsOptions
        mySGData = New clsSGData
        myStoreyData = New Collection(Of clsSurveyStorey)
        myGlazElements = New Collection
        myLivingGUIDs = New Collection
        HaveReadSetupFile = False
        ErrorState = False
        GC.Collect()
        ' Strips the last four characters, so this assumes a three-letter extension: "model.tbd"
        ' becomes "model_sapgeomtool.txt".
        Dim mySetupFilepath As String = Left(myFilepath, myFilepath.Length - 4) & "_sapgeomtool.txt"
        ' With no setup file, the fresh defaults above stand and HaveReadSetupFile stays False.
        If Dir(mySetupFilepath) = "" Then ' No setup file
            Exit Sub
        End If
        ' The version string read here is passed to every later reader, so each can parse the
        ' layout that version wrote.
        Dim VersionNumber As String = modSettings.ReadSettingsFile(mySetupFilepath)
        CheckVersionNumber(VersionNumber)
        If ErrorState Then Exit Sub
        ' Each reader may call ErrorAndExit, which only sets ErrorState, so the flag is checked
        ' after every step to stop before the next reader runs on partial data.
        Call modSettings.ReadElementKeyFromSettings(VersionNumber)
        If ErrorState Then Exit Sub
        Call modSettings.ReadDwellingSetupFromSettings(VersionNumber)
        If ErrorState Then Exit Sub
        Call modSettings.ReadLivingAreaSetupFromSettings(VersionNumber)
        If ErrorState Then Exit Sub
        Call modSettings.ReadStoreySetupFromSettings(VersionNumber)
        If ErrorState Then Exit Sub

        ' Set only once all four setup sections have been read without error; options are read
        ' after it and do not affect it.
        HaveReadSetupFile = True
        Call modSettings.ReadOptionsFromSettings(VersionNumber)


    End Sub

    Public Sub RunMainSub()

        ' We're all set to go. Carry out the following operations:
        '     Write the Control File -- at least IT gets an update
        '     Gen file
        '     TBD file via Tas3d file
        '     Survey Data
        '     Modification
        '     Export

        '     Then write output files...

        Dim SCTxtFilepath As String = Left(myFilepath, myFilepath.Length - 4) & "_sapgeomtool.txt"

        If Not HideUI Then myMainForm.PanelGenerate.progLabel.ForeColor = Color.Black
        Call UpdatePLabel("Starting.")
        ' Written before any processing, so the setup file is updated even if a later stage fails.
        Call WriteSettingsToFile(SCTxtFilepath)

        ' Must run before CalculateStoreyLevels and ImportEverything, since it replaces myTBDDoc
        ' with a re-exported copy.
        If globalOptions.ReExport Then
            If Not ReExportReImport() Then Exit Sub
        End If

        Call UpdateProg(1) ' 1) ' Doing a 5-point progress where import and export are each 10%.

        If ErrorState Then Exit Sub

        Call CalculateStoreyLevels()
        Call UpdateProg(2) ' Storey calculations
        Call UpdatePLabel("Reading TBD data.")

        If ErrorState Then Exit Sub

        Call ImportEverything()

        Call UpdatePLabel("Processing data.")

        If ErrorState Then Exit Sub

        Call AnalyseSurveyData()

        Call UpdateProg(90)
        Call UpdatePLabel("Writing output files.")

        If ErrorState Then Exit Sub

        ' Open target file first to see if it's locked
        ' -- if it is (in use) then wait for user to close it.

        If Dir(myTargetFilepath) <> "" Then
            Dim isLocked As Boolean = True
            ' Opening with FileShare.None fails while any other process holds the file, so this
            ' repeats until the file can be opened exclusively, prompting the user after each
            ' failed attempt; Cancel on the prompt ends the run.
            While isLocked
                Try
                    System.IO.File.Open(myTargetFilepath,
                                        IO.FileMode.Open,
                                        IO.FileAccess.Read,
                                        IO.FileShare.None).Close()
                Catch ex As Exception
                    If MsgBox("Target Excel file is currently in use. Please close file and press OK.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkCancel, "SAP Geometry Tool") = MsgBoxResult.Cancel Then Exit Sub
                    Continue While
                End Try
                isLocked = False
            End While
        End If

        Call mySGData.ReOrderBridges()

        Call modExport.ExportToExcel(myTargetFilepath)

        If globalOptions.PlanAssessorXML Then
            Call OutputPlanAssessorXMLs(System.IO.Path.GetDirectoryName(myTargetFilepath))
        End If
        If globalOptions.JPADesignerXML Then
            Call OutputJPADesignerXMLs(System.IO.Path.GetDirectoryName(myTargetFilepath))
        End If

        Call UpdateProg(99)
        If ErrorState Then Exit Sub
        If outputlog <> "" Then
            ' Drops five characters for ".xlsx": "out.xlsx" gives "out_log.txt".
            Call WriteExportLogFile(Left(myTargetFilepath, myTargetFilepath.Length - 5) & "_log.txt", outputlog)
            Call UpdateProg(100)
            Call UpdatePLabel("Completed successfully. See log file.")
            If Not HideUI Then MsgBox("Export complete, but issues were encountered. Please see log file.", MsgBoxStyle.Exclamation, "SAP Geometry Tool")
        Else
            Call UpdateProg(100)
            Call UpdatePLabel("Completed successfully.")
            If Not HideUI Then MsgBox("Export complete.", MsgBoxStyle.Information, "SAP Geometry Tool")
        End If

        ' Open the new file in Excel
        If Not HideUI Then
            ' Opens the workbook with whatever program the desktop associates with its extension. As
            ' with the Windows shell's ShellExecute, a file that no program opens raises no error here.
            Try
                Process.Start(myTargetFilepath)
            Catch ex As System.ComponentModel.Win32Exception
            End Try
        End If

    End Sub
    Public Sub UpdateProg(value As Integer)
        If HideUI Then Exit Sub
        ' The bar is set to 1, 2, 90, 99 and 100 during a run, so its range must allow 0 to 100.
        myMainForm.PanelGenerate.progBar.Value = value
        ' Refresh repaints now rather than waiting for the message loop.
        myMainForm.Refresh()
    End Sub
    Public Sub UpdatePLabel(value As String)
        If HideUI Then Exit Sub
        myMainForm.PanelGenerate.progLabel.Text = value
        myMainForm.Refresh()
    End Sub

    Public Function ReExportReImport() As Boolean

        ' Re-opens the Tas3D doc and resets elements specified to have zero width
        ' then exports both Tas3D and survey data to myFilepath.

        Dim tempTas3Dpath As String = myTBDDoc.Building.path3DFile
        If String.IsNullOrEmpty(tempTas3Dpath) OrElse Not System.IO.File.Exists(tempTas3Dpath) Then
            MsgBox("Tas3D file not found.")
            Return False
        End If

        ' Lower-casing lets the Replace calls below match ".T3D" and ".TBD" regardless of case.
        Dim lctempTas3D As String = tempTas3Dpath.ToLowerInvariant
        Dim lcmyFilepath As String = myFilepath.ToLowerInvariant

        ' Check path doesn't already exist
        ' Stick a "z" in after the .t3d

        Do While System.IO.File.Exists(lctempTas3D)
            ' Adds "z" until the name is unused: "model.t3d" becomes "modelz.t3d", then
            ' "modelzz.t3d".
            lctempTas3D = lctempTas3D.Replace(".t3d", "z.t3d")
        Loop

        Do While System.IO.File.Exists(lcmyFilepath)
            lcmyFilepath = lcmyFilepath.Replace(".tbd", "z.tbd")
        Loop

        ' Works on copies so the user's own Tas3D and TBD files are never modified.
        System.IO.File.Copy(tempTas3Dpath, lctempTas3D)
        System.IO.File.Copy(myFilepath, lcmyFilepath)
        ' Record the path so it can be deleted on exit
        DeleteTas3DPath = lctempTas3D
        DeleteTBDPath = lcmyFilepath

        Dim Tas3dDoc As New TAS3D.T3DDocument
        Tas3dDoc.Open(lctempTas3D)
        Dim eltNum As Integer = 1
        ' Element numbering starts at 1 and GetElement returns Nothing past the last one, which
        ' ends the loop.
        While Not Tas3dDoc.Building.GetElement(eltNum) Is Nothing
            Dim myElementKey As clsElementKey = FindElementKeyFromName(Tas3dDoc.Building.GetElement(eltNum).name)
            ' Only elements whose name matches an element key flagged Zero are changed, so the
            ' element keys must already be loaded.
            If (myElementKey IsNot Nothing) AndAlso myElementKey.Zero Then
                Tas3dDoc.Building.GetElement(eltNum).width = 0.0#
            End If
            eltNum += 1
        End While

        ' Export 3D model and Survey data to a new TBD
        Tas3dDoc.Export(1, 1, 15, -1, -1, 0, lcmyFilepath, 0)
        Tas3dDoc.Close()
        ' Releases the COM object once it has been closed, so the Tas3D copy is not held open.
        Runtime.InteropServices.Marshal.ReleaseComObject(Tas3dDoc)

        ' Then re-import this into the object. As in ShutDown, the document is closed only in hidden
        ' mode; with the form shown it is the host's own open document.
        If HideUI Then myTBDDoc.close()
        myTBDDoc = Nothing
        myTBDDoc = New TBD.TBDDocument
        ' Opened read-only, so the copy itself is never written to.
        myTBDDoc.openReadOnly(lcmyFilepath)
        Return True

    End Function

End Module
