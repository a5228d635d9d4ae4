Imports System.Reflection
Imports EDSL.Controls.Tree
Imports NPOData

''' <summary>Drives frmMain as a user would: its handlers are called, its file dialogs answered, the forms it
''' opens handed to a responder and its messages closed by a timer.</summary>
Friend Module Harness

    Friend Const Flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance

    ''' <summary>Calls method on target while a timer answers the windows that open: a file dialog gets fileName
    ''' typed and accepted (Nothing: cancelled); a form respond returns True for is left to it; any other window
    ''' is a message, whose title and text are added to messages, and closed.</summary>
    Friend Sub Drive(target As Object, method As String, args As Object(), Optional fileName As String = Nothing,
                   Optional messages As List(Of String) = Nothing, Optional respond As Func(Of Form, Boolean) = Nothing)
        Dim timer As New Timer With {.Interval = 150}
        AddHandler timer.Tick,
            Sub()
                For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                    If f Is target OrElse Not f.Visible Then Continue For
                    If respond IsNot Nothing AndAlso respond(f) Then Continue For
                    Dim combo = AllControls(f).OfType(Of ComboBox)().FirstOrDefault(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown)
                    If combo IsNot Nothing AndAlso f.AcceptButton IsNot Nothing AndAlso f.GetType().Namespace.StartsWith("System.Windows.Forms") Then
                        If fileName Is Nothing Then
                            f.CancelButton.PerformClick()
                        Else
                            combo.Text = fileName
                            f.AcceptButton.PerformClick()
                        End If
                    Else
                        If messages IsNot Nothing Then messages.Add(f.Text & ": " & String.Join(" ", AllControls(f).Select(Function(c) c.Text)))
                        f.Close()
                    End If
                Next
            End Sub
        timer.Start()
        Try
            target.GetType().GetMethod(method, Flags).Invoke(target, args)
            For i = 1 To 20
                Application.DoEvents()
                Threading.Thread.Sleep(10)
            Next
        Finally
            timer.Stop()
        End Try
    End Sub

    Friend Function AllControls(c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control)().SelectMany(Function(x) {x}.Concat(AllControls(x)))
    End Function

    ''' <summary>Clicks a menu item or button handler of frmMain.</summary>
    Friend Sub Click(f As NPOStudio.frmMain, handler As String, Optional fileName As String = Nothing,
                     Optional messages As List(Of String) = Nothing, Optional respond As Func(Of Form, Boolean) = Nothing)
        Drive(f, handler, {Nothing, EventArgs.Empty}, fileName, messages, respond)
    End Sub

    ''' <summary>Selects the project tree's node whose model node is tagged with tag.</summary>
    Friend Sub SelectNode(f As NPOStudio.frmMain, tag As Object)
        f.tvaProject.SelectedNode = f.tvaProject.AllNodes.First(Function(n) CType(n.Tag, Node).Tag Is tag)
    End Sub

    ''' <summary>The program's own frmMain (My.Forms.frmMain), which the wizards and batch forms read the project from.</summary>
    Friend Function MainForm() As NPOStudio.frmMain
        Dim forms = GetType(NPOStudio.frmMain).Assembly.GetType("NPOStudio.My.MyProject").GetProperty("Forms", BindingFlags.Static Or BindingFlags.NonPublic).GetValue(Nothing)
        Return CType(forms.GetType().GetProperty("frmMain").GetValue(forms), NPOStudio.frmMain)
    End Function

    ''' <summary>My.Forms.frmMain with a new project (job.npo unless named) in dir holding the proposed TBD (Fixture.MakeTbd).</summary>
    Friend Function MainWithProposed(dir As String, Optional name As String = "job.npo") As NPOStudio.frmMain
        Dim f = MainForm()
        Click(f, "NewToolStripMenuItem_Click", Path.Combine(dir, name))
        f.myProject.ProposedFiles.Add(New FileDetails(MakeTbd(dir)) With {.NPOType = NPOType.Proposed})
        Return f
    End Function

    ''' <summary>A systems file at path (TPD stand-in API): one plant room with an air system holding a supply fan and
    ''' the zone "Office" (zone load GUID {Z1}) with the given fresh-air rate.</summary>
    Friend Function MakeTpd(path As String, Optional freshAir As Double = 0) As String
        Dim doc As TPD.TPDDoc = New TPD.TPDDocClass
        doc.Create(path)
        Dim sys = doc.EnergyCentre.AddPlantRoom("Plant Room").AddSystem("AHU 1")
        sys.AddComponent(New TPD.Fan With {.Name = "Supply fan"}).DesignFlowRate.Value = 2400
        Dim zone = sys.AddComponent(New TPD.SystemZone With {.Name = "Office"})
        zone.AddZoneLoad("Office", "{Z1}")
        zone.FreshAir.Value = freshAir
        doc.Save()
        doc.Close()
        Return path
    End Function

End Module
