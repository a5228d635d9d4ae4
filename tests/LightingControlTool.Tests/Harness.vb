Imports LightingControlTool

''' <summary>Makes input TBDs with the stand-in's API and drives the plug-in's modal form as a user would.</summary>
Module Harness

    Function MakeTbd(path As String) As TBD.TBDDocument
        Dim doc As New TBD.TBDDocument()
        doc.create(path)
        Dim office As TBD.InternalCondition = doc.Building.AddIC(Nothing)
        office.name = "Office"
        Dim p As TBD.profile = office.GetInternalGain().GetProfile(TBD.Profiles.ticLG)
        p.type = TBD.ProfileTypes.HourlyChangeToKeepValue
        p.value = 12
        p.function = "mlclg,0,100,500,12,3,25"
        Dim corridor As TBD.InternalCondition = doc.Building.AddIC(Nothing)
        corridor.name = "Corridor"
        corridor.GetInternalGain().targetIlluminance = 200
        p = corridor.GetInternalGain().GetProfile(TBD.Profiles.ticLG)
        p.type = TBD.ProfileTypes.Hourly
        p.value = 8
        doc.save()
        Return doc
    End Function

    ''' <summary>
    ''' Runs the plug-in's start on doc; once its form is up, act runs on it. Every message box is answered OK
    ''' and its text collected; a file dialog gets fileName and is closed.
    ''' </summary>
    Function RunPlugin(doc As TBD.TBDDocument, act As Action(Of frmMain), Optional fileName As String = Nothing) As List(Of String)
        Return RunUi(Sub()
                         Dim app As New LCTApp()
                         app.SetPointer(doc)
                         app.RunLightingControlTool()
                     End Sub, act, fileName)
    End Function

    Function RunUi(start As Action, act As Action(Of frmMain), Optional fileName As String = Nothing) As List(Of String)
        Dim messages As New List(Of String)
        Dim done As Boolean = False
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick,
            Sub()
                For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                    If TypeOf f Is frmMain Then Continue For
                    If f.GetType().Name.Contains("MessageBox") Then
                        messages.Add(CStr(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)))
                    ElseIf fileName IsNot Nothing Then
                        Application.OpenForms.OfType(Of frmMain)().First().dlgCSVOutput.FileName = fileName
                    End If
                    f.DialogResult = DialogResult.OK
                    f.Close()
                Next
                Dim main As frmMain = Application.OpenForms.OfType(Of frmMain)().FirstOrDefault()
                If Not done AndAlso main IsNot Nothing AndAlso main.Visible Then
                    done = True
                    ' run outside the tick, so that the timer goes on answering the dialogs the action opens
                    main.BeginInvoke(Sub()
                                         act(main)
                                         If main.Visible Then main.Close()
                                     End Sub)
                End If
            End Sub
        timer.Start()
        start()
        timer.Stop()
        Return messages
    End Function
End Module
