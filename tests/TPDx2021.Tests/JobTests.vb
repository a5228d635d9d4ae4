Imports TPDx2021

''' <summary>Each job from the plug-in's start (SetPointer, Launch) on input made with the stand-ins, its result read back.</summary>
Public Class JobTests

    Private Shared Function Dialog(host As frmHost, name As String) As FileDialog
        Return Field(Of FileDialog)(host, "_" & name)
    End Function

    <Fact>
    Public Sub NewProjectFromTsd_WritesTpdx2021WithZonesAndDesignDays()
        Dim dir = NewDir()
        Dim tsdPath = MakeTsd(dir)
        Dim doc = MakeTpd(dir)
        Dim messages = RunWizard(doc, doc.FilePath,
            Function(h)
                Wizard(h).PerformNext()
                Return True
            End Function,
            Function(h)
                Field(Of RadioButton)(h, "_radNew").Checked = True
                Dialog(h, "dlgOpen").FileName = tsdPath
                Wizard(h).PerformNext()
                Return True
            End Function,
            Function(h) Field(Of ListView)(h, "_lvwTSD").Items.Count = 1,
            Function(h)
                ' on to the zones page: the project is saved with its TSD on every forward move
                Wizard(h).PerformNext()
                Return Wizard(h).PageIndex = 4
            End Function)
        Assert.Empty(messages)
        Dim project As Model = Nothing
        OpenProject(project, Path.Combine(dir, "b.tpdx2021"))
        Assert.Equal({"Office", "Hall"}, project.Zones.Select(Function(z) z.Name))
        Assert.Equal({"Winter", "Summer"}, project.Plantroom.DesignConditions.Select(Function(d) d.Name))
        Assert.Equal({tsdPath}, project.TSDs)
    End Sub
End Class
