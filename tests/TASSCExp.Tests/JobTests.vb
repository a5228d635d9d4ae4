' Runs each job of the TAS_SC_Exp program from a fresh Form1 on the six-element TBD made by
' SampleTbd. The Ui helpers call the button handlers, answer the file dialog and message boxes,
' and hand Form2 to a callback. Opening fills ListBox1 with rows of code, element and
' construction. Form2 shows layers, assigns codes, resets them from the TBD or makes a composite
' placeholder, and export writes a tab-separated file. Form1's ListBox1, strCODE and
' objBuildElFromTBD carry each step into the next, so the order of calls inside a test matters.
Imports TAS_SC_Exp

''' <summary>Each job of the program, run from Form1 on a building document made here, results read back.</summary>
Public Class JobTests

    <Fact>
    Sub OpenTbd_ListsElementsWithCodesAndReportsTheUnassigned()
        Dim file = SampleTbd()
        Dim frm = NewMain()
        ' OpenTbd returns the text of every message box the open shows, each answered Yes.
        Dim msgs = OpenTbd(frm, file)

        Assert.Equal(file, frm.Label1.Text)
        Assert.Equal({"AW1 | Wand Nord | Ziegelwand", "IW1 | Innenwand West | Leichtbau", "AF1 | Fenster | Doppelglas",
                      "AW2 | Wand Süd | Ziegelwand", "IW2 | Innenwand Ost | Leichtbau", "AW3 | Verschattung | Ziegelwand"}, Rows(frm))
        Assert.Single(msgs)
        ' Only the shade element has no code, so the single message ends with an unassigned list
        ' naming it.
        Assert.EndsWith("Nicht zugeordnete Bauteile:" & vbNewLine & "Verschattung", msgs(0))
    End Sub

    <Fact>
    Sub Form2_ShowsTheLayersOfTheSelectedElement()
        Dim frm = NewMain()
        OpenTbd(frm, SampleTbd())
        Choose(frm, 3)
        Dim label5 = "", warning = "", combo = "", rows As String() = Nothing
        WithForm2(frm, Sub(f)
                           ' Values are copied out inside the callback because Form2 is closed
                           ' once it returns.
                           label5 = f.Label5.Text : warning = f.Label1.Text : combo = f.ComboBox1.Text : rows = Layers(f)
                       End Sub)

        Assert.Equal("Ausgewähltes Bauteil: Wand Süd" & vbNewLine & "Konstruktion: Ziegelwand", label5)
        Assert.Equal("", warning)
        Assert.Equal("00 = Außenwand", combo)
        ' The first layer is labelled innen and later layers by position. Thicknesses are the
        ' construction's widths in millimetres (0.015 to 15, 0.24 to 240), not the brick
        ' material's own 0.3.
        Assert.Equal({"innen | Putz | Innenputz | 15 | 0.7", "2 | Ziegel | Hochlochziegel | 240 | 0.45"}, rows)
    End Sub

    <Fact>
    Sub Form2_AssignsTheChosenCode()
        Dim frm = NewMain()
        OpenTbd(frm, SampleTbd())
        Choose(frm, 1)
        Dim afterApply As String() = Nothing, openAfterApply As Boolean
        WithForm2(frm, Sub(f)
                           f.ComboBox1.SelectedIndex = 5
                           f.Apply.PerformClick()
                           ' Read after Apply but before Button1, to show that Apply sets the code
                           ' and renumbers the list while Form2 stays open.
                           afterApply = Rows(frm) : openAfterApply = f.Visible
                           f.ComboBox1.SelectedIndex = 3
                           f.Button1.PerformClick()
                       End Sub)

        Assert.True(openAfterApply)
        Assert.Equal("IT1 | Innenwand West | Leichtbau", afterApply(1))
        ' strCODE keeps the last chosen code, so index 3 given before Button1 replaces the 05 set
        ' by Apply.
        Assert.Equal("03", frm.strCODE(1))
        Assert.Equal("IF1 | Innenwand West | Leichtbau", Rows(frm)(1))
        ' Codes are numbered per prefix in list order, so once row 1 leaves IW, Innenwand Ost
        ' moves from IW2 to IW1.
        Assert.Equal("IW1 | Innenwand Ost | Leichtbau", Rows(frm)(4))
    End Sub

    <Fact>
    Sub Form2_ResetReloadsTheCodesFromTheTbd()
        Dim file = SampleTbd()
        Dim frm = NewMain()
        OpenTbd(frm, file)
        Choose(frm, 0, 3)
        ' A placeholder of rows 0 and 3 is made and a code is changed, so the reset below has both
        ' to undo.
        WithForm2(frm, Sub(f) f.Button3.PerformClick())
        Choose(frm, 1)
        WithForm2(frm, Sub(f)
                           f.ComboBox1.SelectedIndex = 5
                           f.Button1.PerformClick()
                       End Sub)
        Assert.Equal(7, frm.ListBox1.Items.Count)

        Choose(frm, 1)
        frm.Label1.Text = ""
        ' Label1 is cleared first, so the assert shows that reset reopens the file and writes its
        ' path back.
        Dim msgs = WithForm2(frm, Sub(f) f.Button2.PerformClick())

        Assert.Equal(file, frm.Label1.Text)
        Assert.Equal({"AW1 | Wand Nord | Ziegelwand", "IW1 | Innenwand West | Leichtbau", "AF1 | Fenster | Doppelglas",
                      "AW2 | Wand Süd | Ziegelwand", "IW2 | Innenwand Ost | Leichtbau", "AW3 | Verschattung | Ziegelwand"}, Rows(frm))
        ' Reset shows the confirmation first, answered Yes, and then the completion report with
        ' the unassigned list.
        Assert.Equal(2, msgs.Count)
        Assert.StartsWith("Sollen die Solar-Computer Codes", msgs(0))
        Assert.StartsWith("Zurücksetzen der Bauteile abgeschlossen" & vbNewLine, msgs(1))
        Assert.EndsWith("Nicht zugeordnete Bauteile:" & vbNewLine & "Verschattung", msgs(1))
    End Sub

    <Fact>
    Sub Form2_MakesACompositePlaceholder()
        Dim frm = NewMain()
        OpenTbd(frm, SampleTbd())
        Choose(frm, 0, 3)
        Dim label5 = "", layersShown As Boolean = True
        Dim msgs = WithForm2(frm, Sub(f)
                                      label5 = f.Label5.Text : layersShown = f.ListView1.Visible
                                      f.Button3.PerformClick()
                                  End Sub)

        Assert.Equal("Anzahl ausgewählter Bauteile: 2", label5)
        Assert.False(layersShown)
        Assert.Single(msgs)
        Assert.StartsWith("ACHTUNG: Das neu erstellte zusammengesetzte Bauteil", msgs(0))
        Assert.Equal(7, frm.ListBox1.Items.Count)
        Assert.Equal("AW4 | PLATZHALTER: AW1 + AW2 | Ziegelwand", Rows(frm)(6))
        ' Both members' entries hold 6 at index 2, the placeholder's row, which links each member
        ' to it.
        Assert.Equal({"PLATZHALTER: AW1 + AW2", 3, 6, False}, CType(frm.objBuildElFromTBD(6), Object()))
        Assert.Equal(6, frm.objBuildElFromTBD(0)(2))
        Assert.Equal(6, frm.objBuildElFromTBD(3)(2))
    End Sub

    <Fact>
    Sub Export_WritesEachEntryWithItsLayersAndMarksThePlaceholder()
        Dim frm = NewMain()
        OpenTbd(frm, SampleTbd())
        Choose(frm, 1)
        WithForm2(frm, Sub(f)
                           f.ComboBox1.SelectedIndex = 5
                           f.Button1.PerformClick()
                       End Sub)
        Choose(frm, 0, 3)
        WithForm2(frm, Sub(f) f.Button3.PerformClick())
        Dim file = Path.Combine(Path.GetTempPath(), "tasscexp_" & Guid.NewGuid().ToString("N") & ".txt")
        ' Form1's Button3_Click is the export, and the file dialog is answered with the temp path.
        Dim msgs = Run(Sub() Click(frm, "Button3_Click"), fileName:=file)

        Assert.Equal({"Export abgeschlossen: " & file}, msgs)
        Dim lines = IO.File.ReadAllLines(file).Select(Function(l) l.Replace(vbTab, "|")).ToArray()
        Assert.Equal({"Funktion|Code|Bauteil|Konstruktion|Schicht|Material|Beschreibung|Dicke [mm]|Lambda [W/mK]",
                      "00|AW1|Wand Nord|Ziegelwand",
                      "||||innen|Putz|Innenputz|15|0.7",
                      "||||2|Ziegel|Hochlochziegel|240|0.45",
                      "05|IT1|Innenwand West|Leichtbau",
                      "||||innen|Gips|Gipskarton|100|0.25",
                      "02|AF1|Fenster|Doppelglas",
                      "||||innen|Glas|Floatglas|4|1",
                      "||||2|Luft|Scheibenzwischenraum|16|0.025",
                      "||||3|Glas|Floatglas|4|1"}, lines.Take(10))
        Assert.Equal("00|AW4|PLATZHALTER: AW1 + AW2|Ziegelwand|zusammengesetztes Bauteil (Platzhalter)", lines.Last())
        ' The placeholder line has no layer lines under it, so only the six real elements add
        ' layers.
        Assert.Equal(1 + 7 + 3 * 2 + 2 * 1 + 3, lines.Length)    ' header, entries, layers of the walls, inner walls, window
    End Sub
End Class
