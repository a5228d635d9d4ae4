' Drives the plug-in's setup wizard the way the host does. Each test calls SetPointer with a plant
' document and its path, then runs Launch under Drive. Drive is given a callback that does one
' step per call while the host is visible, moves a stage counter on, and returns True once it has
' closed the host. The new-project test and OpenThroughWizard each pick a page-1 option, answer
' file dialogs and press Next. The tests that read a project back close it in Finally.
' OpenThroughWizard is shared by both import tests and reports whether the import-done label was
' showing when Next was pressed.
Imports TPDx

''' <summary>The wizard's setup pages, from the plug-in's start as the host calls it: SetPointer(document, path), Launch.</summary>
Public Class ProjectTests

    ''' <summary>Page 1 "create a new project", page 2 adds the results file, Next: its zones, surfaces and design days
    ''' go into a new project saved beside it as results.tpdx.</summary>
    <Fact>
    Public Sub NewProject_FromResultsFile_ImportsZonesSurfacesAndDesignDays()
        Dim dir = NewFolder()
        Dim tsdPath = MakeResults(dir)
        Dim doc As New TPD.TPDDoc()
        doc.Create(Path.Combine(dir, "plant.tpd"))
        ' Drive fills this list during the run, and the test requires it to be empty once the
        ' wizard has closed.
        Dim messages As New List(Of String)
        Dim host As New frmHost()
        host.SetPointer(doc, Path.Combine(dir, "plant.tpd"))
        ' The counter lives outside the callback, so it keeps its value between calls. Returning
        ' False after a step makes Drive call back for the next one.
        Dim stage = 0
        Drive(AddressOf host.Launch,
              Function(msgs)
                  ' Until Launch has shown the host there is nothing to drive, so the call just
                  ' asks to be polled again.
                  If Not host.Visible Then Return False
                  Select Case stage
                      Case 0
                          Wizard(host).PerformNext()
                          host.radNew.Checked = True
                          ' Next is handed to NextLater here rather than performed directly, and
                          ' the next stage polls for the open-file dialog it leads to.
                          NextLater(host)
                          stage = 1
                      Case 1
                          ' The stage moves on only in the poll that finds dlgOpen showing; polls
                          ' made before it opens do nothing.
                          If IsShowing(host.dlgOpen) Then AnswerFileDialog(host.dlgOpen, tsdPath) : stage = 2
                      Case 2
                          ' Next is pressed only when the list holds exactly one results file and
                          ' the add button is enabled.
                          If host.lvwTSD.Items.Count = 1 AndAlso host.btnAddTSD.Enabled Then Wizard(host).PerformNext() : stage = 3
                      Case 3
                          ' The Next from the results page must land on page index 4, the same
                          ' page the import tests expect.
                          Assert.Equal(4, Wizard(host).PageIndex)
                          host.Close()
                          Return True
                  End Select
                  Return False
              End Function, messages)

        Assert.Empty(messages)
        ' The results file's name is in the first column, and the building file it was added with
        ' is in the second.
        Assert.Equal({"results.tsd", "building.tbd"}, {host.lvwTSD.Items(0).Text, host.lvwTSD.Items(0).SubItems(1).Text})
        ' The project is read back from results.tpdx, which is named after the results file.
        ' Finally closes it even when an assertion fails.
        OpenProject(Path.Combine(dir, "results.tpdx"))
        Try
            Assert.Equal({tsdPath}, TheProject.TSDs)
            Assert.Equal({"Office", "Store"}, TheProject.Zones.Select(Function(z) z.Name))
            Assert.Equal(24.0F, TheProject.Zones(0).UpperLimit)
            Assert.Equal(150.0F, TheProject.Zones(1).UpperLimit)
            Assert.Equal({"Floor 1"}, TheProject.Zones(0).ZoneGroups.Select(Function(g) g.Name))
            Assert.Equal(12.0F, TheProject.Surfaces.Single().Area)
            Assert.Equal({"Winter", "Summer"}, TheProject.Plantroom.DesignConditions.Select(Function(c) c.Name))
        Finally
            CloseProject()
        End Try
    End Sub

    ''' <summary>Page 1 "import an existing project", page 3 opens it (Next, then the file dialog); a file the project
    ''' names that is missing is located through the second file dialog with relocate; then Next.</summary>
    Private Shared Function OpenThroughWizard(host As frmHost, tpdxPath As String, Optional relocate As String = Nothing) As Boolean
        Dim messages As New List(Of String)
        Dim stage = 0
        ' Captured from lblImportDone at the moment Next is pressed, before the page changes.
        Dim importDone = False
        Drive(AddressOf host.Launch,
              Function(msgs)
                  If Not host.Visible Then Return False
                  Select Case stage
                      Case 0
                          Wizard(host).PerformNext()
                          host.radOld.Checked = True
                          NextLater(host)
                          stage = 1
                      Case 1
                          If IsShowing(host.dlgTPDx) Then AnswerFileDialog(host.dlgTPDx, tpdxPath) : stage = 2
                      Case 2
                          ' A visible form of type DialogForm stands for the second file dialog,
                          ' and its "owner" field holds the FileDialog to answer.
                          Dim dlg = Application.OpenForms.OfType(Of Form)().FirstOrDefault(Function(f) f.Visible AndAlso f.GetType().Name = "DialogForm")
                          If relocate IsNot Nothing AndAlso dlg IsNot Nothing Then
                              AnswerFileDialog(CType(GetField(dlg, "owner"), FileDialog), relocate)
                              ' Clearing relocate stops the dialog from being answered twice and
                              ' lets the Next branch below run on a later poll.
                              relocate = Nothing
                          ElseIf dlg Is Nothing AndAlso relocate Is Nothing AndAlso host.txtImport.Text <> "" Then
                              importDone = host.lblImportDone.Visible
                              Wizard(host).PerformNext()
                              stage = 3
                          End If
                      Case 3
                          host.Close()
                          Return True
                  End Select
                  Return False
              End Function, messages)
        Return importDone
    End Function

    <Fact>
    Public Sub OpenProject_NamingTheActiveDocument_LoadsItAndGoesOnToTheZones()
        Dim dir = NewFolder()
        Dim tsdPath = MakeResults(dir)
        Dim tpdPath = Path.Combine(dir, "plant.tpd")
        Dim doc As New TPD.TPDDoc()
        doc.Create(tpdPath)
        ' The project names tpdPath, the same path handed to SetPointer, so it points at the
        ' active document.
        MakeProject(Path.Combine(dir, "p.tpdx"), tpdPath, tsdPath, Path.Combine(dir, "building.tbd"))
        Dim host As New frmHost()
        host.SetPointer(doc, tpdPath)

        Assert.True(OpenThroughWizard(host, Path.Combine(dir, "p.tpdx")))
        Assert.Equal(4, Wizard(host).PageIndex)
    End Sub

    ''' <summary>The results file was moved: the user locates it under the same name; the project and the plant
    ''' document's results set both take the new path.</summary>
    <Fact>
    Public Sub OpenProject_MovedResultsFile_IsRelocatedInProjectAndDocument()
        Dim dir = NewFolder()
        Dim tsdPath = MakeResults(dir)
        Dim oldTsd = Path.Combine(dir, "old", "results.tsd")
        Dim tpdPath = Path.Combine(dir, "plant.tpd")
        Dim doc As New TPD.TPDDoc()
        doc.Create(tpdPath)
        ' The document's results set also starts at the old path, so both it and the project need
        ' the new one.
        doc.EnergyCentre.AddTSDData(oldTsd, Path.Combine(dir, "building.tbd"))
        MakeProject(Path.Combine(dir, "p.tpdx"), tpdPath, oldTsd, Path.Combine(dir, "building.tbd"))
        Dim host As New frmHost()
        host.SetPointer(doc, tpdPath)
        ' The reply has to be in Answers before Launch, since the callback never queues one
        ' itself.
        SyncLock Answers
            Answers.Enqueue("OK")
        End SyncLock

        Assert.True(OpenThroughWizard(host, Path.Combine(dir, "p.tpdx"), tsdPath))
        ' GetTSDData(1) is the single results set added above.
        Assert.Equal(tsdPath, doc.EnergyCentre.GetTSDData(1).TSDPath)
        OpenProject(Path.Combine(dir, "p.tpdx"))
        Try
            Assert.Equal({tsdPath}, TheProject.TSDs)
        Finally
            CloseProject()
        End Try
    End Sub
End Class
