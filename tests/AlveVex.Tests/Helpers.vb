Imports AlveVex

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Test documents made with the TPD stand-in's own API, and running a tool's modal window.</summary>
Friend Module Helpers

    Function NewDoc(ByRef pr As TPD.PlantRoom) As TPD.TPDDoc
        Dim dir = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "alvevex-" & Guid.NewGuid().ToString("N"))).FullName
        Dim doc As TPD.TPDDoc = New TPD.TPDDocClass
        doc.Create(Path.Combine(dir, "model.tpd"))
        pr = doc.EnergyCentre.AddPlantRoom("Plant Room")
        Return doc
    End Function

    ''' <summary>A VAV air system: 1 optimiser (min fresh air 1200), 2 exchanger, 3 supply fan (2400),
    ''' 4 group (supply damper, zone), 5 extract damper, 6 extract fan (2400); the duct from the extract damper
    ''' to the extract fan marks the extract fan.</summary>
    Function AddVavSystem(pr As TPD.PlantRoom, name As String, Optional withExtractDuct As Boolean = True) As TPD.System
        Dim sys = pr.AddSystem(name)
        Dim opt = sys.AddComponent(New TPD.Optimiser With {.Name = "Optimiser"})
        opt.MinFreshAirRate.Value = 1200
        sys.AddComponent(New TPD.Exchanger With {.Name = "Exchanger"})
        Dim supply = sys.AddComponent(New TPD.Fan With {.Name = "Supply fan"})
        supply.DesignFlowRate.Value = 2400
        supply.MinimumFlowRate.Value = 600
        Dim grp = sys.AddComponent(New TPD.ComponentGroup With {.Name = "Zones"})
        grp.AddComponent(New TPD.Damper With {.Name = "Supply damper"})
        grp.AddComponent(New TPD.SystemZone With {.Name = "Office"})
        Dim extDamper = sys.AddComponent(New TPD.Damper With {.Name = "Extract damper"})
        Dim extract = sys.AddComponent(New TPD.Fan With {.Name = "Extract fan"})
        extract.DesignFlowRate.Value = 2400
        If withExtractDuct Then sys.AddDuct(extDamper, 1, extract, 1)
        Return sys
    End Function

    ''' <summary>A boiler (200 kW), a water-source chiller (500 kW) and an air-source heat pump (10 kW cooling, 9 kW heating).</summary>
    Sub AddPlant(pr As TPD.PlantRoom)
        Dim boiler = pr.AddComponent(New TPD.MultiBoiler With {.Name = "Boiler"})
        boiler.Duty.Value = 200000
        boiler.GetBoilerEfficiency(1).Value = 0.85
        Dim chiller = pr.AddComponent(New TPD.WaterSourceChiller With {.Name = "Chiller"})
        chiller.Duty.Value = 500000
        chiller.Efficiency.Value = 4.5
        Dim ashp = pr.AddComponent(New TPD.AirSourceHeatPump With {.Name = "ASHP"})
        ashp.CoolingCapacity.Value = 10000
        ashp.CoolingPower.Value = 3000
        ashp.HeatingCapacity.Value = 9000
        ashp.HeatingPower.Value = 3000
    End Sub

    ''' <summary>Saves the document and opens the file anew.</summary>
    Function Reopen(doc As TPD.TPDDoc) As TPD.TPDDoc
        Assert.True(doc.Save())
        Dim again As TPD.TPDDoc = New TPD.TPDDocClass
        Assert.True(again.Open(doc.FilePath))
        Return again
    End Function

    ''' <summary>The code of a value's Lua modifiers, as the stand-in keeps it.</summary>
    Function Lua(pd As TPD.ProfileData) As String()
        Return If(pd.LuaModifiersText, "").Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(c) Text.Encoding.UTF8.GetString(Convert.FromBase64String(c))).ToArray()
    End Function

    ''' <summary>Runs a tool that shows its window of type T modally: once the window is up, act is called on it;
    ''' every other window (a message) is answered No / OK and its caption kept in messages.</summary>
    Sub RunTool(Of T As Form)(run As Action, act As Action(Of T), messages As List(Of String))
        Dim acted = False
        Dim failure As Exception = Nothing
        Dim started = DateTime.Now
        Dim actTimer As New Timer With {.Interval = 100}
        Dim closeTimer As New Timer With {.Interval = 100}
        AddHandler actTimer.Tick,
            Sub()
                Dim w = Application.OpenForms.OfType(Of T)().FirstOrDefault()
                If acted OrElse w Is Nothing OrElse Not w.Visible Then Return
                acted = True
                actTimer.Stop()
                Try
                    act(w)
                Catch ex As Exception
                    failure = ex
                    w.Close()
                End Try
            End Sub
        AddHandler closeTimer.Tick,
            Sub()
                For Each f In Application.OpenForms.Cast(Of Form)().ToList()
                    If TypeOf f Is T Then
                        If (DateTime.Now - started).TotalSeconds > 30 Then f.Close()
                        Continue For
                    End If
                    messages.Add(f.Text)
                    Dim answer = f.Controls.OfType(Of Button)().FirstOrDefault(Function(b) b.Text.Replace("&", "") = "No" OrElse b.Text.Replace("&", "") = "OK")
                    If answer IsNot Nothing Then answer.PerformClick() Else f.Close()
                Next
            End Sub
        actTimer.Start()
        closeTimer.Start()
        Try
            run()
        Finally
            actTimer.Stop()
            closeTimer.Stop()
        End Try
        If failure IsNot Nothing Then Throw New Exception("acting on the tool's window failed", failure)
        Assert.True(acted, "the tool's window never showed")
    End Sub
End Module
