' Runs the manufacturer-data import wizard from the plug-in's start on a plant document whose
' database holds the boiler product HB-0 with one capacity row and no efficiency rows. The
' callback passed to Drive steps the wizard page by page. On the boiler page it drags HB-0 onto
' the plant's boiler, on the finish page it performs Finish, and on the next call it closes the
' form. The test then checks the summary message and the boiler's product name and duty.
Imports TPDi

''' <summary>The manufacturer-data wizard on the plant's boiler, from the plug-in's start.</summary>
Public Class BoilerTests

    ''' <summary>A boiler product listed with its capacity but no efficiency rows yet.</summary>
    <Fact>
    Public Sub Wizard_ImportsABoilerWithNoEfficiencyRows()
        Dim dir = NewFolder()
        Dim db = MakeDatabase(Path.Combine(dir, "plant.tpdi"), "tpdi.sql")
        ' The leading 2 in both rows ties the capacity row to the HB-0 boiler row; no efficiency
        ' rows are inserted.
        Execute(db, "INSERT INTO HeatPumpBoiler VALUES (2, 'HB-0', 1, 2, 1, 10); INSERT INTO HPB_Capacity VALUES (2, 7, 35, 30)")
        WriteInstallerKeys(db, "")
        Dim doc = MakePlant(Path.Combine(dir, "plant.tpd"), MakeBuilding(Path.Combine(dir, "building.tbd")))

        Dim messages As New List(Of String)
        Dim app As New TPDiApp()
        app.SetPointer(doc)
        ' Finish is performed on one call and the form is closed on a later one, so this flag
        ' carries that state between calls.
        Dim finished = False
        Drive(AddressOf app.LaunchImportWizard,
              Function(msgs)
                  Dim frm = OpenForm(Of frmMain)()
                  ' Until the form and its wizard control exist, the callback does nothing and
                  ' returns False.
                  If frm Is Nothing OrElse Not frm.wzdImport.Created Then Return False
                  If finished Then
                      frm.Close()
                      Return True
                  End If
                  Dim page = frm.wzdImport.Pages(frm.wzdImport.PageIndex)
                  If page Is frm.wzdPageBoilers Then
                      DragOnto(frm.PnlBoilers.tvaDatabase, Function(n) TypeOf n Is BoilerUnitNode AndAlso DirectCast(n, BoilerUnitNode).BoilerName = "HB-0",
                               frm.PnlBoilers.tvaBoilers, Function(n) TypeOf n Is BoilerCompNode)
                  ElseIf page Is frm.wzdFinish Then
                      frm.wzdImport.PerformFinish()
                      finished = True
                      Return False
                  End If
                  frm.wzdImport.PerformNext()
                  Return False
              End Function, messages)

        Assert.Equal({"Data import complete" & vbNewLine & "1 single boilers imported"}, messages)
        Dim boiler = CType(doc.EnergyCentre.GetPlantRoom(1).GetComponent(1), TPD.BoilerPlant)
        Assert.Equal("HB-0", boiler.ProductName)
        ' The capacity row's 30 arrives as a duty of 30000, a factor of 1000.
        Assert.Equal(30000.0, boiler.Duty.Value)
    End Sub
End Class
