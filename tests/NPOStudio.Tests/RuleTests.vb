' Drives the main form and the geometry wizard through their own handlers, each test in a fresh
' project folder that FileDetails.ProjectDirectory points to. The checks count the messages shown
' and read back the proposed file list, and each test closes its project before the form goes.
Imports NPOData

''' <summary>The rules the jobs rest on: one file per type in a list, the library-year warning of the baseline wizard.</summary>
Public Class RuleTests

    <Fact>
    Public Sub Add_ASecondFileOfATypeIsOnlyTakenWhenTheUserAgrees_ResultsAlwaysAdd()
        ' A GUID-named folder under the temp path keeps each run's files apart from every other
        ' run's.
        Dim dir = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "npostudio-" & Guid.NewGuid().ToString("N"))).FullName
        FileDetails.ProjectDirectory = dir
        For Each name In {"a.tbd", "b.tbd", "a.tsd", "b.tsd"}
            IO.File.WriteAllText(Path.Combine(dir, name), "")
        Next
        Using f As New NPOStudio.frmMain()
            Click(f, "NewToolStripMenuItem_Click", Path.Combine(dir, "rule.npo"))
            Dim list = f.myProject.ProposedFiles
            For Each name In {"a.tbd", "b.tbd", "a.tsd", "b.tsd"}
                SelectNode(f, list)
                Dim messages As New List(Of String)
                Click(f, "AddToolStripMenuItem_Click", Path.Combine(dir, name), messages)   ' a question is answered No
                ' Traced: a.tbd is the first of its type and adds silently; b.tbd is a second TBD,
                ' so one question is shown and refused; a.tsd and b.tsd both add with no question
                ' although they share a type.
                Assert.Equal(If(name = "b.tbd", 1, 0), messages.Count)
            Next
            ' The list keeps the order of adding, without the refused b.tbd.
            Assert.Equal({"a.tbd", "a.tsd", "b.tsd"}, list.Select(Function(x) x.FileName).ToArray())
            f.myProject.CloseProject()
        End Using
    End Sub

    <Theory>
    <InlineData("lib 2010.tcd", 1)>
    <InlineData("lib 2013.tcd", 0)>
    Public Sub GeometryWizard_LeavingTheLibraryPage_WarnsWhenTheLibraryNamesAnotherYear(library As String, warnings As Integer)
        Dim dir = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "npostudio-" & Guid.NewGuid().ToString("N"))).FullName
        FileDetails.ProjectDirectory = dir
        Dim f = MainWithProposed(dir)
        ' The wizard's year is 2013, so "lib 2010.tcd" names another year and gives one warning,
        ' while "lib 2013.tcd" gives none.
        f.myProject.WzdGeometry.WzdGeometryRegYear = regYear.reg2013
        f.myProject.WzdGeometry.Building.TCDPath = Path.Combine(dir, library)
        Dim messages As New List(Of String)
        Using g As New NPOStudio.frmGeometryWzd()
            g.TheWizard.PageIndex = 4
            Drive(g.TheWizard, "PerformNext", {}, messages:=messages)
            ' The page moves from 4 to 5 in both cases, so the warning does not stop the wizard.
            Assert.Equal(5, g.TheWizard.PageIndex)
        End Using
        Assert.Equal(warnings, messages.Count)
        f.myProject.CloseProject()
        f.Dispose()
    End Sub

    <Theory>
    <InlineData("AdjustBaselineLightingToolStripMenuItem_Click")>
    <InlineData("CopyFreshAirRatesToolStripMenuItem_Click")>
    <InlineData("UpdateAllLuaToolStripMenuItem_Click")>
    Public Sub Tools_WithoutTheFilesTheyNeed_SayWhyAndOpenNothing(handler As String)
        Dim dir = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "npostudio-" & Guid.NewGuid().ToString("N"))).FullName
        FileDetails.ProjectDirectory = dir
        Dim f = MainWithProposed(dir)     ' a proposed TBD only: no baselines, no TPD
        Dim opened As New List(Of Form)
        Dim messages As New List(Of String)
        Click(f, handler, messages:=messages, respond:=
            Function(w)
                ' Either window is recorded and closed at once so the test cannot hang, and True
                ' tells the helper that the window was dealt with.
                If TypeOf w Is NPOStudio.frmLightingWzd OrElse TypeOf w Is NPOStudio.frmFAR Then opened.Add(w) : w.Close() : Return True
                Return False
            End Function)
        Assert.Single(messages)
        Assert.Empty(opened)
        f.myProject.CloseProject()
        f.Dispose()
    End Sub

End Class
