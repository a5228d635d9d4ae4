Imports System.Reflection
Imports DesignDayWizard

''' <summary>Test data made with the stand-ins' own API, and a runner that answers the wizard as a user would.</summary>
Public Module Harness

    Public Function NewDir() As String
        Return Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "ddw-" & Guid.NewGuid().ToString("N"))).FullName
    End Function

    ''' <summary>A building (office.tbd unless named) of two zones (one wall each), an "Office" IC on the weekday, and a weather year whose
    ''' dry bulb peaks in summer (day 172 hottest).</summary>
    Public Function MakeTbd(dir As String, Optional name As String = "office.tbd") As String
        Dim file = Path.Combine(dir, name)
        Dim doc As New TBD.TBDDocument : doc.create(file)
        Dim b = doc.Building : b.name = "Test building"
        b.latitude = 51.5F : b.longitude = -0.1F
        Dim cal = b.GetCalendar()
        cal.dayTypes(1).name = "Weekday" : cal.dayTypes(2).name = "Saturday" : cal.dayTypes(3).name = "Sunday"
        Dim ic = b.AddIC(Nothing) : ic.name = "Office"
        ic.SetDayType(cal.dayTypes(1), True)
        Dim ul = ic.GetThermostat().GetProfile(TBD.Profiles.ticUL) : ul.type = TBD.ProfileTypes.constant : ul.value = 24
        Dim lg = ic.GetInternalGain().GetProfile(TBD.Profiles.ticLG) : lg.type = TBD.ProfileTypes.constant : lg.value = 10
        Dim be = b.AddBuildingElement() : be.name = "External wall"
        For Each n In {"Zone 1", "Zone 2"}
            Dim z = b.AddZone() : z.name = n : z.floorArea = 50 : z.volume = 150
            z.AssignIC(ic, True)
            Dim s = z.AddSurface() : s.buildingElement = be : s.area = 20
        Next
        Dim wy = b.AddWeatherYear() : wy.latitude = 51.5F : wy.longitude = -0.1F
        Dim db(8759) As Single, rad(8759) As Single, hum(8759) As Single
        For h = 0 To 8759
            Dim day = h \ 24 + 1, hour = h Mod 24 + 1
            db(h) = CSng(10 + 12 * Math.Cos(2 * Math.PI * (day - 172) / 365) + 5 * Math.Sin(Math.PI * (hour - 6) / 12) - day / 1000.0)
            rad(h) = CSng(Math.Max(0, 600 * Math.Sin(Math.PI * (hour - 6) / 12)))
            hum(h) = 60
        Next
        wy.SetAnnualParameter(db, 0) : wy.SetAnnualParameter(hum, 1) : wy.SetAnnualParameter(rad, 2)
        doc.save() : doc.close()
        Return file
    End Function

    Public Function Field(Of T)(target As Object, name As String) As T
        Return CType(target.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(target), T)
    End Function

    Public Sub CallPrivate(target As Object, name As String, ParamArray args As Object())
        target.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, args)
    End Sub

    Public Function Panel(Of T)(form As frmMain, key As Integer) As T
        Return CType(CObj(Field(Of Dictionary(Of Integer, pnlBase))(form, "wizardControls")(key)), T)
    End Function

    ''' <summary>Runs the plug-in (SetPointer + RunDesignDayWizard) on the TBD, the way the host does, and plays the steps
    ''' one after the other from a timer: a step returning False is tried again on the next tick. Message boxes are
    ''' answered Yes/OK and their captions collected; the folder dialog is answered with reportDir.</summary>
    Public Sub RunWizard(tbdFile As String, steps As List(Of Func(Of frmMain, Boolean)), messages As List(Of String), Optional reportDir As String = Nothing)
        Dim doc As New TBD.TBDDocument : doc.open(tbdFile)
        Dim app As New DesignDayWizardApp()
        app.SetPointer(doc, tbdFile)
        Dim stepIndex = 0, busy = False, ticks = 0
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick,
            Sub()
                ticks += 1
                Dim form = Misc.theMainForm
                For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                    If f Is form OrElse Not f.Visible Then Continue For
                    If f.Text = "Select Folder" Then
                        f.Controls.Find("path", False)(0).Text = reportDir
                        CType(f.AcceptButton, Button).PerformClick()
                    Else
                        messages.Add(f.Text)
                        Dim yes = f.Controls.OfType(Of Button)().FirstOrDefault(Function(x) x.Text.Replace("&", "") = "Yes" OrElse x.Text = "OK")
                        If yes IsNot Nothing Then yes.PerformClick() Else f.Close()
                    End If
                Next
                If busy OrElse form Is Nothing OrElse Not form.Visible Then Return
                If stepIndex >= steps.Count OrElse ticks > 600 Then
                    If ticks > 600 Then messages.Add("timed out on page " & form.wzdDesignDay.PageIndex & ": " & form.lblProgress.Text)
                    form.Close() : Return
                End If
                busy = True
                Try
                    If steps(stepIndex)(form) Then stepIndex += 1
                Catch ex As Exception
                    messages.Add("step " & stepIndex & ": " & ex.ToString())
                    form.Close()
                Finally
                    busy = False
                End Try
            End Sub
        timer.Start()
        app.RunDesignDayWizard()
        timer.Stop()
        ' the host keeps the plug-in's changes in its open document
        doc.save() : doc.close()
        If stepIndex < steps.Count Then messages.Add("stopped at step " & stepIndex)
    End Sub

    ' ---- steps ----
    ''' <summary>A step that does something: posted to the form's message loop, so that a dialog it opens is
    ''' answered by the runner's timer.</summary>
    Public Function Act(action As Action(Of frmMain)) As Func(Of frmMain, Boolean)
        Return Function(form)
                   form.BeginInvoke(Sub() action(form))
                   Return True
               End Function
    End Function

    Public ReadOnly NextPage As Func(Of frmMain, Boolean) = Act(Sub(form) form.wzdDesignDay.PerformNext())

    Public ReadOnly Finish As Func(Of frmMain, Boolean) = Act(Sub(form) form.wzdDesignDay.PerformFinish())

    Public Function Choose(heating As Boolean, cooling As Boolean, ashrae As Boolean) As Func(Of frmMain, Boolean)
        Return Act(Sub(form)
                       Dim p = Panel(Of pnlOptions)(form, 1)
                       p.chkHeatingDD.Checked = heating : p.chkCoolingDD.Checked = cooling
                       p.radASHRAEWeather.Checked = ashrae : p.radCustomWeather.Checked = Not ashrae
                       form.wzdDesignDay.PerformNext()
                   End Sub)
    End Function

    ''' <summary>Moves every zone to the sized tree and sets the selected zones' values (heating page).</summary>
    Public Function SetHeatingZones(temp As String, inf As String, vent As String, size As String) As Func(Of frmMain, Boolean)
        Return Act(Sub(form)
                       Dim p = Panel(Of pnlHDDZoneSetup)(form, 3)
                       p.tvwAvailableZones.SelectedNode = p.tvwAvailableZones.AllNodes.First()
                       CallPrivate(p, "tvwSizedZones_DragDrop", Nothing, Nothing)
                       p.tvwSizedZones.ExpandAll()
                       For Each n In p.tvwSizedZones.AllNodes.ToList() : n.IsSelected = True : Next
                       p.ntxtZoneTemperature.Text = temp : p.ntxtInf.Text = inf : p.ntxtVent.Text = vent : p.ntxtSizeMargin.Text = size
                       p.btnSet.PerformClick()
                       form.wzdDesignDay.PerformNext()
                   End Sub)
    End Function

    ''' <summary>Moves every zone to the sized tree and gives them the IC and size factor (cooling page).</summary>
    Public Function SetCoolingZones(ic As String, size As String) As Func(Of frmMain, Boolean)
        Return Act(Sub(form)
                       Dim p = Panel(Of pnlCDDZoneSetup)(form, 4)
                       p.tvwAvailableZones.SelectedNode = p.tvwAvailableZones.AllNodes.First()
                       CallPrivate(p, "tvwSizedZones_DragDrop", Nothing, Nothing)
                       p.tvwSizedZones.ExpandAll()
                       For Each n In p.tvwSizedZones.AllNodes.ToList() : n.IsSelected = True : Next
                       p.radIcUserAssigned.Checked = True
                       p.cbxICs.SelectedItem = ic
                       p.ntxtSizeMargin.Text = size
                       p.btnSet.PerformClick()
                       form.wzdDesignDay.PerformNext()
                   End Sub)
    End Function

    ''' <summary>Waits for the report page with its first report shown.</summary>
    Public Function ReportsShown(form As frmMain) As Boolean
        If form.wzdDesignDay.Pages(form.wzdDesignDay.PageIndex) IsNot form.pgReport Then Return False
        Dim p = Panel(Of pnlReports)(form, 6)
        Return Field(Of Object)(p, "progress") Is Nothing AndAlso p.rpvReports.Visible
    End Function

    ''' <summary>Selects every report and exports them (the folder dialog is answered by the runner).</summary>
    Public Function ExportAll(pdf As Boolean) As Func(Of frmMain, Boolean)
        Return Act(Sub(form)
                       Dim p = Panel(Of pnlReports)(form, 6)
                       p.tvwReports.ExpandAll()
                       For Each n In p.tvwReports.AllNodes.ToList() : n.IsSelected = True : Next
                       p.radPDF.Checked = pdf : p.radExcel.Checked = Not pdf
                       CallPrivate(p, "btnExportReports_Click", Nothing, EventArgs.Empty)
                   End Sub)
    End Function

    Public Function WaitFor(condition As Func(Of Boolean)) As Func(Of frmMain, Boolean)
        Return Function(form) condition()
    End Function
End Module
