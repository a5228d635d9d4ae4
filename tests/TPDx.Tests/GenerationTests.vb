Imports TPDx

''' <summary>The whole wizard on a new project: the results file added, Next through every page, Generate on the
''' last: the plant document is made through the creation object, its progress coming back as window messages.</summary>
Public Class GenerationTests

    ''' <summary>Runs the wizard from its start to the export page, calls onPages(host) there, then Generate, and waits
    ''' until the wizard closes itself. Returns the pages passed and the message boxes shown.</summary>
    Public Shared Function RunToGenerate(host As frmHost, tsdPath As String, Optional onZones As Action(Of frmHost) = Nothing) As (Pages As List(Of Integer), Messages As List(Of String))
        Dim messages As New List(Of String)
        Dim pages As New List(Of Integer)
        Dim stage = 0
        Drive(AddressOf host.Launch,
              Function(msgs)
                  If Not host.Visible Then Return stage = 5
                  Select Case stage
                      Case 0
                          Wizard(host).PerformNext()
                          host.radNew.Checked = True
                          NextLater(host)
                          stage = 1
                      Case 1
                          If IsShowing(host.dlgOpen) Then AnswerFileDialog(host.dlgOpen, tsdPath) : stage = 2
                      Case 2
                          If host.lvwTSD.Items.Count = 1 AndAlso host.btnAddTSD.Enabled Then
                              Wizard(host).PerformNext()
                              If onZones IsNot Nothing Then onZones(host)
                              stage = 3
                          End If
                      Case 3
                          pages.Add(Wizard(host).PageIndex)
                          If Wizard(host).PageIndex = 12 Then
                              host.PnlStage31.btnGenerate.PerformClick()
                              stage = 5
                          Else
                              Wizard(host).PerformNext()
                              If pages.Count > 20 Then host.Close() : Return True
                          End If
                  End Select
                  Return False
              End Function, messages)
        Return (pages, messages)
    End Function

    <Fact>
    Public Sub Generate_NewProject_WritesThePlantDocument()
        Dim dir = NewFolder()
        Dim tsdPath = MakeResults(dir)
        Dim doc As New TPD.TPDDoc()
        doc.Create(Path.Combine(dir, "plant.tpd"))
        Dim host As New frmHost()
        host.SetPointer(doc, Path.Combine(dir, "plant.tpd"))

        Dim run = RunToGenerate(host, tsdPath)

        Assert.Empty(run.Messages)
        Assert.Equal({4, 6, 7, 8, 9, 10, 11, 12}, run.Pages)
        Assert.False(host.Visible)
        Dim back As New TPD.TPDDoc()
        Assert.True(back.Open(Path.Combine(dir, "results.tpd")))
        Dim data = back.EnergyCentre.GetTSDData(1)
        Assert.Equal(tsdPath, data.TSDPath)
        Assert.Equal({"Office", "Store"}, {1, 2}.Select(Function(i) data.GetZoneLoad(i).Name))
        Assert.Equal(300.0, data.GetZoneLoad(1).Volume)
        Assert.Equal({"Winter", "Summer"}, Enumerable.Range(1, back.EnergyCentre.GetDesignConditionCount()).Select(Function(i) back.EnergyCentre.GetDesignCondition(i).Name))
        Dim room = back.EnergyCentre.GetPlantRoom(1)
        Assert.Equal(2, room.GetComponentCount())
    End Sub
End Class
