Imports System.Reflection
Imports TAS_SC_Exp

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Makes a building document with the TBD stand-in's own API and drives the program's forms as a user would:
''' handlers are called, the file dialog answered, Form2 worked on and message boxes closed by a timer.
''' </summary>
Friend Module Ui
    Friend Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public

    ''' <summary>
    ''' Six elements: 0 "Wand Nord" (external wall), 1 "Innenwand West" (internal wall), 2 "Fenster" (glazing),
    ''' 3 "Wand Süd" (external wall), 4 "Innenwand Ost" (internal wall), 5 "Verschattung" (shade, no code for it).
    ''' </summary>
    Function SampleTbd(Optional withShade As Boolean = True) As String
        Dim p = Path.Combine(Path.GetTempPath(), "tasscexp_" & Guid.NewGuid().ToString("N") & ".tbd")
        Dim doc As New TBD.TBDDocumentClass
        doc.create(p)
        Dim b = doc.Building

        Dim wall = b.AddConstruction(Nothing)
        wall.name = "Ziegelwand"
        Dim m = wall.AddMaterial()
        m.name = "Putz" : m.description = "Innenputz" : m.type = 2 : m.conductivity = 0.7F
        wall.materialWidth(1) = 0.015F
        m = wall.AddMaterial()
        m.name = "Ziegel" : m.description = "Hochlochziegel" : m.type = 2 : m.width = 0.3F : m.conductivity = 0.45F
        wall.materialWidth(2) = 0.24F

        Dim inner = b.AddConstruction(Nothing)
        inner.name = "Leichtbau"
        m = inner.AddMaterial()
        m.name = "Gips" : m.description = "Gipskarton" : m.type = 2 : m.conductivity = 0.25F
        inner.materialWidth(1) = 0.1F

        Dim glass = b.AddConstruction(Nothing)
        glass.name = "Doppelglas"
        m = glass.AddMaterial()
        m.name = "Glas" : m.description = "Floatglas" : m.type = 3 : m.width = 0.004F : m.conductivity = 1
        m = glass.AddMaterial()
        m.name = "Luft" : m.description = "Scheibenzwischenraum" : m.type = 4 : m.width = 0.016F : m.conductivity = 0.025F
        m = glass.AddMaterial()
        m.name = "Glas" : m.description = "Floatglas" : m.type = 3 : m.width = 0.004F : m.conductivity = 1

        AddElement(b, "Wand Nord", TBD.BuildingElementType.ExternalWall, wall)
        AddElement(b, "Innenwand West", TBD.BuildingElementType.InternalWall, inner)
        AddElement(b, "Fenster", TBD.BuildingElementType.Glazing, glass)
        AddElement(b, "Wand Süd", TBD.BuildingElementType.ExternalWall, wall)
        AddElement(b, "Innenwand Ost", TBD.BuildingElementType.InternalWall, inner)
        If withShade Then AddElement(b, "Verschattung", TBD.BuildingElementType.Shade, wall)
        doc.save()
        doc.close()
        Return p
    End Function

    Private Sub AddElement(b As TBD.Building, name As String, type As TBD.BuildingElementType, c As TBD.Construction)
        Dim be = b.AddBuildingElement()
        be.name = name
        be.BEType = type
        be.AssignConstruction(c)
    End Sub

    ''' <summary>A fresh default instance of Form1 (the one Form2 works on), shown.</summary>
    Function NewMain() As Form1
        TAS_SC_Exp.My.MyProject.Forms.Form1 = Nothing
        Dim frm = TAS_SC_Exp.My.MyProject.Forms.Form1
        frm.Show()
        Return frm
    End Function

    ''' <summary>Opens the file through Form1's open button; returns the messages shown.</summary>
    Function OpenTbd(frm As Form1, file As String) As List(Of String)
        Return Run(Sub() Click(frm, "Button1_Click"), fileName:=file)
    End Function

    Sub Choose(frm As Form1, ParamArray indices As Integer())
        frm.ListBox1.ClearSelected()
        For Each i In indices
            frm.ListBox1.SetSelected(i, True)
        Next
    End Sub

    ''' <summary>Opens Form2 through Form1's button for the selected rows; onForm2 works on it, and it is
    ''' closed afterwards if it is still open. Returns the messages shown.</summary>
    Function WithForm2(frm As Form1, onForm2 As Action(Of Form2), Optional answer As DialogResult = DialogResult.Yes) As List(Of String)
        Return Run(Sub() Click(frm, "Button2_Click"),
                   Sub(f)
                       onForm2(CType(f, Form2))
                       If f.Visible Then f.Close()
                   End Sub, answer)
    End Function

    Sub Click(target As Object, handler As String)
        Dim m = target.GetType().GetMethod(handler, Flags)
        Try
            m.Invoke(target, {target, EventArgs.Empty})
        Catch ex As TargetInvocationException
            Throw New Exception(handler & " failed", ex.InnerException)
        End Try
    End Sub

    ''' <summary>
    ''' Runs action; each message box it shows is answered with answer and its text returned, a file dialog gets
    ''' fileName and is accepted, and Form2 is handed to onForm2 (on the UI loop, once).
    ''' </summary>
    Function Run(action As Action, Optional onForm2 As Action(Of Form) = Nothing, Optional answer As DialogResult = DialogResult.Yes,
                 Optional fileName As String = Nothing) As List(Of String)
        Dim messages As New List(Of String)
        Dim handled As New HashSet(Of Form)
        Dim failure As Exception = Nothing
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick,
            Sub()
                For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                    If handled.Contains(f) OrElse Not f.Visible OrElse TypeOf f Is Form1 Then Continue For
                    If f.GetType().Name = "MessageBoxForm" Then
                        handled.Add(f)
                        messages.Add(CStr(f.GetType().GetField("msgbox_text", Flags).GetValue(f)))
                        f.DialogResult = answer
                    ElseIf TypeOf f Is Form2 Then
                        handled.Add(f)
                        f.BeginInvoke(Sub()
                                          Try
                                              onForm2(f)
                                          Catch ex As Exception
                                              failure = ex
                                              f.Close()
                                          End Try
                                      End Sub)
                    Else
                        Dim combo = AllControls(f).OfType(Of ComboBox).FirstOrDefault(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown)
                        If combo IsNot Nothing AndAlso f.AcceptButton IsNot Nothing Then
                            handled.Add(f)
                            combo.Text = fileName
                            f.AcceptButton.PerformClick()
                        End If
                    End If
                Next
            End Sub
        timer.Start()
        Try
            action()
        Finally
            timer.Stop()
            timer.Dispose()
        End Try
        If failure IsNot Nothing Then Throw New Exception("Form2 failed", failure)
        Return messages
    End Function

    Function AllControls(c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control).SelectMany(Function(x) {x}.Concat(AllControls(x)))
    End Function

    Function Rows(frm As Form1) As String()
        Return frm.ListBox1.Items.Cast(Of Object).Select(Function(o) CStr(o).Replace(vbTab, " | ")).ToArray()
    End Function

    Function Layers(f As Form2) As String()
        Return f.ListView1.Items.Cast(Of ListViewItem).Select(
            Function(i) String.Join(" | ", i.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text))).ToArray()
    End Function
End Module
