Imports ClosedXML.Excel
Imports PMV_PPD

''' <summary>Each job of the program once, from its own handlers, on a results file made with the TSD stand-in.</summary>
Public Class JobTests

    <Fact>
    Public Sub Open_BuildsZoneTreeWithGroupsAndUngroupedZones()
        Dim dir = NewDir()
        Dim tsd = MakeTsd(dir)
        Using form As New Form1
            Open(form, tsd)
            Assert.Equal(tsd, Ctl(Of TextBox)(form, "txtFilePath").Text)
            Assert.Equal({"model.tsd", "model.tsd/Offices", "model.tsd/Offices/Office 2", "model.tsd/Offices/Office 10",
                          "model.tsd/<No Zone Group>", "model.tsd/<No Zone Group>/Store"}, Paths(form, "tvwAvailableZones"))
            Assert.Empty(Paths(form, "tvwReportZones"))
            Assert.Equal("1", Ctl(Of TextBox)(form, "txtStartDay").Text)
            Assert.Equal("2", Ctl(Of TextBox)(form, "TxtEndDay").Text)
        End Using
    End Sub

End Class
