Imports System.Reflection
Imports TortaDor

''' <summary>Makes a building document and a systems document with the stand-ins' own API and runs frmMain
''' as the program does: its default instance is shown (its Load asks for the TPD and starts the worker),
''' its dialogs are answered and its messages closed by a timer.</summary>
Friend Module Harness

    Friend Const Flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.Static

    Friend Function NewDir() As String
        Return Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "tortador-" & Guid.NewGuid().ToString("N"))).FullName
    End Function

    ''' <summary>A TBD with the named zones; returns their guids by name.</summary>
    Friend Function MakeTbd(file As String, ParamArray names As String()) As Dictionary(Of String, String)
        Dim doc As New TBD.TBDDocumentClass
        doc.create(file)
        Dim guids As New Dictionary(Of String, String)
        For Each n In names
            Dim z = doc.Building.AddZone()
            z.name = n
            guids(n) = z.GUID
        Next
        doc.save()
        doc.close()
        Return guids
    End Function

    Friend Function ReadZone(file As String, name As String) As TBD.zone
        Dim doc As New TBD.TBDDocumentClass
        doc.openReadOnly(file)
        Dim z As TBD.zone = Nothing
        For i = 0 To Integer.MaxValue
            z = doc.Building.GetZone(i)
            If z Is Nothing OrElse z.name = name Then Exit For
        Next
        doc.close()
        Return z
    End Function

    Friend Function Hours(v As Single) As Single()
        Return Enumerable.Repeat(v, 8760).ToArray()
    End Function

    ''' <summary>A new TPD with one plant room; Save and Close are left to the caller.</summary>
    Friend Function NewTpd(file As String, ByRef doc As TPD.TPDDoc) As TPD.PlantRoom
        doc = New TPD.TPDDocClass
        doc.Create(file)
        Return doc.EnergyCentre.AddPlantRoom("Plant Room")
    End Function

    ''' <summary>A system zone serving the TBD zone of guid, with a radiator (heating duty) and a fan coil unit.</summary>
    Friend Function AddZone(owner As Object, name As String, guid As String, radiator As Double, fcuHeat As Double, fcuCool As Double) As TPD.SystemZone
        Dim z As TPD.SystemZone = owner.AddComponent(New TPD.SystemZone With {.Name = name})
        z.AddZoneLoad(name, guid)
        z.AddZoneComponent(New TPD.Radiator With {.Name = "Radiator"}).Duty.Value = radiator
        Dim fcu = z.AddZoneComponent(New TPD.FanCoilUnit With {.Name = "FCU"})
        fcu.HeatingDuty.Value = fcuHeat
        fcu.CoolingDuty.Value = fcuCool
        Return z
    End Function

    Friend Function Ctl(Of T As Control)(form As Form, name As String) As T
        Return CType(form.Controls.Find(name, True).Single(), T)
    End Function

    Private Function AllControls(c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control)().SelectMany(Function(x) {x}.Concat(AllControls(x)))
    End Function

    ''' <summary>The program's default instance of a form (My.Forms).</summary>
    Private Function DefaultInstance(name As String) As Form
        Dim myProject = GetType(frmMain).Assembly.GetType("TortaDor.My.MyProject")
        Dim forms = myProject.GetProperty("Forms", Flags).GetValue(Nothing)
        Return CType(forms.GetType().GetProperty(name, Flags).GetValue(forms), Form)
    End Function

    ''' <summary>Runs the program's frmMain on tpdFile: the open dialog gets the file, the results-set dialog
    ''' (if it comes) gets the entry chooseTbd selected and Continue, every other window is a message, added to
    ''' messages and closed; a main window left disabled is a message too. Returns when the worker has finished
    ''' (or the form closed itself); atEnd then sees the form before it is closed.</summary>
    Friend Function RunJob(tpdFile As String, Optional chooseTbd As String = Nothing, Optional atEnd As Action(Of frmMain) = Nothing) As List(Of String)
        Dim messages As New List(Of String)
        ' the host keeps its current project folder here; the open dialog starts in it
        SaveSetting("TasManager", "CurrentProject", "Path", Path.GetDirectoryName(tpdFile))
        Dim form = DefaultInstance("frmMain")
        Dim timer As New Timer With {.Interval = 150}
        AddHandler timer.Tick,
            Sub()
                For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                    If f Is form OrElse Not f.Visible Then Continue For
                    Dim combo = AllControls(f).OfType(Of ComboBox)().FirstOrDefault(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown)
                    If TypeOf f Is frmSelectTSD Then
                        Dim list = Ctl(Of ListBox)(f, "lbxTSDs")
                        messages.Add("Select: " & String.Join("|", list.Items.Cast(Of String)()))
                        list.SelectedItem = chooseTbd
                        Ctl(Of Button)(f, "btnContinue").PerformClick()
                    ElseIf combo IsNot Nothing AndAlso f.AcceptButton IsNot Nothing Then
                        combo.Text = Path.GetFileName(tpdFile)
                        f.AcceptButton.PerformClick()
                    Else
                        messages.Add(String.Join(" ", {f.Text}.Concat(AllControls(f).Select(Function(c) c.Text)).Concat(MessageText(f))))
                        f.Close()
                    End If
                Next
            End Sub
        timer.Start()
        Try
            form.Show()
            Dim btn = Ctl(Of Button)(form, "btnCancel")
            Dim until = DateTime.Now.AddSeconds(60)
            Do While Not form.IsDisposed AndAlso btn.Text <> "Close" AndAlso DateTime.Now < until
                Application.DoEvents()
                Threading.Thread.Sleep(10)
            Loop
            For i = 1 To 20
                Application.DoEvents()
                Threading.Thread.Sleep(10)
            Next
            If Not form.IsDisposed AndAlso Not form.Enabled Then messages.Add("Main window disabled")
            If atEnd IsNot Nothing AndAlso Not form.IsDisposed Then atEnd(CType(form, frmMain))
        Finally
            timer.Stop()
            If Not form.IsDisposed Then
                CType(form, frmMain).closeAll()
                form.Dispose()
            End If
        End Try
        Return messages
    End Function

    ''' <summary>A message box keeps its text in a field of its own (not a control).</summary>
    Private Function MessageText(f As Form) As IEnumerable(Of String)
        Return f.GetType().GetFields(BindingFlags.NonPublic Or BindingFlags.Instance).
            Where(Function(x) x.FieldType Is GetType(String)).Select(Function(x) CStr(x.GetValue(f))).Where(Function(s) s <> "")
    End Function
End Module
