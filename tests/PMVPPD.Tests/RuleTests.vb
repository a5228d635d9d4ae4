' Checks the comfort model and the job's rules: PMV against reference cases within ±0.06, the
' sheets written when hourly and graph output are off, the refusal of a clashing zone name, and
' the day checks of the form. Each job test works in a fresh folder from NewDir on a file from
' MakeTsd, and the tests run one at a time.
Imports ClosedXML.Excel
Imports PMV_PPD

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>The rules the jobs rest on: the comfort equation, the output options, the checks on zones and days.</summary>
Public Class RuleTests

    ''' <summary>ISO 7730 reference cases (air and radiant temperature, air speed, RH, met, clo → PMV), over both
    ''' clothing-area branches and both forced and natural convection.</summary>
    <Theory>
    <InlineData(22.0, 22.0, 0.1, 60.0, 1.2, 0.5, -0.75)>
    <InlineData(27.0, 27.0, 0.1, 60.0, 1.2, 0.5, 0.77)>
    <InlineData(27.0, 27.0, 0.3, 60.0, 1.2, 0.5, 0.44)>
    <InlineData(19.0, 19.0, 0.1, 40.0, 1.2, 1.0, -0.6)>
    <InlineData(22.0, 22.0, 0.1, 60.0, 1.6, 0.5, 0.05)>
    Public Sub Pmv_MatchesIso7730ReferenceCases(ta As Double, tr As Double, va As Double, rh As Double, met As Double, clo As Double, expected As Double)
        ' Relative humidity as a fraction, times SVP(ta), times 1000 gives the vapour pressure PMV
        ' takes. For the first case that is 0.6 × 1000 × SVP(22).
        Dim pa = rh / 100 * 1000 * Main_Code.SVP(ta)
        Assert.InRange(Main_Code.PMV(clo, met, 0, ta, tr, va, pa), expected - 0.06, expected + 0.06)
    End Sub

    <Fact>
    Public Sub Calculate_WithoutHourlyOrGraphs_LeavesThoseSheetsOut()
        Dim dir = NewDir()
        JobTests.Calculate(MakeTsd(dir), False, False, "Office 2")
        Using book As New XLWorkbook(Path.Combine(dir, "result.xlsx"))
            ' Only the frequency, cumulative and peaks sheets follow Inputs, in this order.
            ' Assert.Equal compares the whole sequence, so a reordered or extra sheet fails.
            Assert.Equal({"Inputs", "PMV Freq", "PPD Freq", "PPD Cum Freq", "PMV Cum Freq", "Peaks"}, book.Worksheets.Select(Function(w) w.Name))
        End Using
    End Sub

    <Fact>
    Public Sub Calculate_RefusesTwoReportedZonesOfOneName()
        Dim dir = NewDir()
        ' secondName gives a second zone the name "Office 2". The test expects this to clash with
        ' another reported zone, giving exactly one message starting "Error" and writing neither
        ' the workbook nor the Report XMLs folder.
        Dim messages = JobTests.Calculate(MakeTsd(dir, secondName:="Office 2"), True, False, "Offices")
        Assert.Equal(1, messages.Count)
        Assert.StartsWith("Error", messages(0))
        Assert.False(File.Exists(Path.Combine(dir, "result.xlsx")))
        Assert.False(Directory.Exists(Path.Combine(dir, "Report XMLs")))
    End Sub

    <Fact>
    Public Sub Days_OutsideTheFileAreReset_AndAReversedPairIsSwapped()
        Using form As New Form1
            Open(form, MakeTsd(NewDir()))
            Dim start = Ctl(Of TextBox)(form, "txtStartDay")
            Dim [end] = Ctl(Of TextBox)(form, "TxtEndDay")
            Dim messages As New List(Of String)
            start.Text = "5"
            ' A start day of 5 lies outside the file, so leaving the box resets it to 1 and adds
            ' the first message.
            Run(form, "txtStartDay_Leave", {Nothing, EventArgs.Empty}, messages:=messages)
            Assert.Equal("1", start.Text)
            start.Text = "2" : [end].Text = "1"
            ' Start 2 and end 1 are reversed, so leaving the end box swaps them to 1 and 2 and
            ' adds the second message.
            Run(form, "TxtEndDay_Leave", {Nothing, EventArgs.Empty}, messages:=messages)
            Assert.Equal({"1", "2"}, {start.Text, [end].Text})
            Assert.Equal(2, messages.Count)
        End Using
    End Sub
End Class
