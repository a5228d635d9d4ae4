' Plain stand-in for the outside checker programs (brukl.exe, EPCgen.exe): reads the ini named by "/I <ini>" (checker
' folder, input file, project folder) and the input file it names, and writes plain pdfs listing the input's lines.
Friend Module PlainRun

    ''' <summary>The ini's three lines (checker folder, input file, project folder), from the argument after /I.</summary>
    Friend Function ReadIni(args As String()) As String()
        Dim i = Array.FindIndex(args, Function(a) a.Equals("/I", StringComparison.OrdinalIgnoreCase))
        If i < 0 OrElse i + 1 >= args.Length OrElse Not File.Exists(args(i + 1)) Then Return Nothing
        Dim lines = File.ReadAllLines(args(i + 1))
        If lines.Length < 3 Then Return Nothing
        Return lines
    End Function

    ''' <summary>The input file's non-empty lines: its sections ("name" = TYPE) and their values; Nothing when the
    ''' file is missing or empty.</summary>
    Friend Function ReadInput(inp As String) As String()
        If Not File.Exists(inp) Then Return Nothing
        Dim lines = File.ReadAllLines(inp).Select(Function(l) l.Trim()).Where(Function(l) l <> "" AndAlso l <> "..").ToArray()
        If lines.Length = 0 Then Return Nothing
        Return lines
    End Function

    ''' <summary>Writes a pdf of plain text lines (Courier, 60 lines a page).</summary>
    Friend Sub WritePdf(path As String, lines As IEnumerable(Of String))
        Dim pages = lines.Select(Function(l, n) New With {l, n}).GroupBy(Function(x) x.n \ 60, Function(x) x.l).ToList()
        Dim objs As New List(Of String)
        objs.Add("<< /Type /Catalog /Pages 2 0 R >>")
        objs.Add("<< /Type /Pages /Kids [" & String.Join(" ", pages.Select(Function(p, k) (4 + 2 * k) & " 0 R")) & "] /Count " & pages.Count & " >>")
        objs.Add("<< /Type /Font /Subtype /Type1 /BaseFont /Courier >>")
        For k = 0 To pages.Count - 1
            Dim text As New Text.StringBuilder("BT /F1 9 Tf 30 810 Td 12 TL")
            For Each l In pages(k)
                text.Append(" (" & l.Replace("\", "\\").Replace("(", "\(").Replace(")", "\)") & ") '")
            Next
            text.Append(" ET")
            objs.Add("<< /Type /Page /Parent 2 0 R /MediaBox [0 0 595 842] /Resources << /Font << /F1 3 0 R >> >> /Contents " & (5 + 2 * k) & " 0 R >>")
            objs.Add("<< /Length " & text.Length & " >>" & vbLf & "stream" & vbLf & text.ToString() & vbLf & "endstream")
        Next
        Dim pdf As New Text.StringBuilder("%PDF-1.4" & vbLf)
        Dim offsets As New List(Of Integer)
        For k = 0 To objs.Count - 1
            offsets.Add(pdf.Length)
            pdf.Append((k + 1) & " 0 obj" & vbLf & objs(k) & vbLf & "endobj" & vbLf)
        Next
        Dim xref = pdf.Length
        pdf.Append("xref" & vbLf & "0 " & (objs.Count + 1) & vbLf & "0000000000 65535 f " & vbLf)
        For Each o In offsets
            pdf.Append(o.ToString("0000000000") & " 00000 n " & vbLf)
        Next
        pdf.Append("trailer << /Size " & (objs.Count + 1) & " /Root 1 0 R >>" & vbLf & "startxref" & vbLf & xref & vbLf & "%%EOF" & vbLf)
        File.WriteAllText(path, pdf.ToString(), Text.Encoding.GetEncoding(28591))
    End Sub

End Module
