' Checks the branches the TAS_SC_Exp jobs depend on, using the same Ui helpers and SampleTbd as
' the job tests. It covers what Form2 shows for composites, glazing and multiple selections, which
' composites are refused, and how codes are numbered. It also covers when the unassigned list
' appears, what a No to reset keeps, and what export does with no TBD open.
Imports TAS_SC_Exp

''' <summary>The rules and branches the jobs rest on.</summary>
Public Class RuleTests

    <Fact>
    Sub Composite_ShowsTheLayersOfItsLastMemberWithAWarning()
        Dim frm = NewMain()
        OpenTbd(frm, SampleTbd())
        Choose(frm, 0, 3)
        WithForm2(frm, Sub(f) f.Button3.PerformClick())
        Choose(frm, 6)
        Dim label5 = "", warning = "", rows As String() = Nothing
        WithForm2(frm, Sub(f)
                           label5 = f.Label5.Text : warning = f.Label1.Text : rows = Layers(f)
                       End Sub)

        Assert.Equal("Ausgewähltes Bauteil: PLATZHALTER: AW1 + AW2" & vbNewLine & "Konstruktion: Ziegelwand", label5)
        Assert.StartsWith("ACHTUNG:" & vbNewLine & "Das ausgewählte Bauteil ist ein zusammengesetztes Bauteil", warning)
        ' tbdBElem is the element Form2 read layers from; for the placeholder of rows 0 and 3,
        ' that is row 3, its last member.
        Assert.Equal("Wand Süd", frm.tbdBElem.name)
        Assert.Equal({"innen | Putz | Innenputz | 15 | 0.7", "2 | Ziegel | Hochlochziegel | 240 | 0.45"}, rows)
    End Sub

    <Fact>
    Sub GlassAndGasLayers_TakeTheirThicknessFromTheMaterial()
        Dim frm = NewMain()
        OpenTbd(frm, SampleTbd())
        Choose(frm, 2)
        Dim rows As String() = Nothing
        WithForm2(frm, Sub(f) rows = Layers(f))

        ' Glass and gas layers (types 3 and 4 in SampleTbd) show the material's width, 4 and 16
        ' mm, as the glazing construction sets no layer widths.
        Assert.Equal({"innen | Glas | Floatglas | 4 | 1", "2 | Luft | Scheibenzwischenraum | 16 | 0.025", "3 | Glas | Floatglas | 4 | 1"}, rows)
    End Sub

    <Fact>
    Sub MultipleSelection_PresetsTheCodeOnlyWhenAllShareIt()
        Dim frm = NewMain()
        OpenTbd(frm, SampleTbd())
        Dim shared1 = "", mixed = ""
        Choose(frm, 1, 4)
        WithForm2(frm, Sub(f) shared1 = f.ComboBox1.Text)
        Choose(frm, 1, 2, 4)
        WithForm2(frm, Sub(f) mixed = f.ComboBox1.Text)

        Assert.Equal("01 = Innenwand", shared1)
        ' The three rows mix internal walls and glazing, so the combo falls back to its first
        ' entry.
        Assert.Equal("00 = Außenwand", mixed)
    End Sub

    <Fact>
    Sub Composite_RefusesMixedCodesUsedMembersAndComposites()
        Dim frm = NewMain()
        OpenTbd(frm, SampleTbd())
        Choose(frm, 0, 2)
        Dim mixed = WithForm2(frm, Sub(f) f.Button3.PerformClick())
        ' An external wall and a window carry different codes, so no placeholder is added and the
        ' list keeps six rows.
        Assert.Equal({"Bauteile müssen vom selben Typ sein"}, mixed)
        Assert.Equal(6, frm.ListBox1.Items.Count)

        Choose(frm, 0, 3)
        WithForm2(frm, Sub(f) f.Button3.PerformClick())
        Choose(frm, 3, 5)
        Dim used = WithForm2(frm, Sub(f) f.Button3.PerformClick())
        Choose(frm, 5, 6)
        Dim composite = WithForm2(frm, Sub(f) f.Button3.PerformClick())

        Assert.StartsWith("Eines (oder mehrere) der ausgewählten Bauteile wird bereits für ein zusammengesetztes Bauteil verwendet", used.Single())
        Assert.StartsWith("Eines (oder mehrere) der ausgewählten Bauteile ist bereits ein zusammengesetztes Bauteil", composite.Single())
        Assert.Equal(7, frm.ListBox1.Items.Count)
        ' Row 5 still holds its own row at index 2, since neither refused attempt linked it to a
        ' placeholder.
        Assert.Equal(5, frm.objBuildElFromTBD(5)(2))
    End Sub

    <Fact>
    Sub AssignedCodes_AreNumberedInListOrder()
        Dim frm = NewMain()
        OpenTbd(frm, SampleTbd())
        Choose(frm, 0)
        WithForm2(frm, Sub(f)
                           f.ComboBox1.SelectedIndex = 1
                           f.Button1.PerformClick()
                       End Sub)

        ' Changing row 0 to IW renumbers every IW code by list position, so Wand Nord takes IW1
        ' and Wand Süd drops from AW2 to AW1.
        Assert.Equal({"IW1 | Wand Nord | Ziegelwand", "IW2 | Innenwand West | Leichtbau", "AF1 | Fenster | Doppelglas",
                      "AW1 | Wand Süd | Ziegelwand", "IW3 | Innenwand Ost | Leichtbau", "AW2 | Verschattung | Ziegelwand"}, Rows(frm))
    End Sub

    <Fact>
    Sub EveryElementAssigned_NoListOfUnassignedOnOpenOrReset()
        Dim frm = NewMain()
        Dim onOpen = OpenTbd(frm, SampleTbd(withShade:=False))
        Choose(frm, 0)
        Dim onReset = WithForm2(frm, Sub(f) f.Button2.PerformClick())

        Assert.Empty(onOpen)
        ' With every element coded, the reset's second message ends right after its completion
        ' text.
        Assert.Equal("Zurücksetzen der Bauteile abgeschlossen", onReset(1))
    End Sub

    <Fact>
    Sub Reset_AnsweredNo_LeavesTheCodesAndTheDialog()
        Dim frm = NewMain()
        OpenTbd(frm, SampleTbd())
        Choose(frm, 0, 3)
        WithForm2(frm, Sub(f) f.Button3.PerformClick())
        Choose(frm, 0)
        Dim stillOpen As Boolean
        ' Answering No to the reset confirmation shows only that one message, keeps Form2 open and
        ' leaves the placeholder row in the list.
        Dim msgs = WithForm2(frm, Sub(f)
                                      f.Button2.PerformClick()
                                      stillOpen = f.Visible
                                  End Sub, DialogResult.No)

        Assert.Single(msgs)
        Assert.True(stillOpen)
        Assert.Equal(7, frm.ListBox1.Items.Count)
    End Sub

    <Fact>
    Sub Export_WithoutATbd_AsksForOneAndWritesNothing()
        Dim frm = NewMain()
        ' With no TBD opened, export shows one prompt and never writes the given file.
        Dim msgs = Run(Sub() Click(frm, "Button3_Click"), fileName:=Path.Combine(Path.GetTempPath(), "tasscexp_none.txt"))

        Assert.Equal({"Bitte zuerst eine TBD öffnen."}, msgs)
        Assert.False(IO.File.Exists(Path.Combine(Path.GetTempPath(), "tasscexp_none.txt")))
    End Sub
End Class
