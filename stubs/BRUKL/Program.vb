' Plain stand-in for brukl.exe (the outside compliance checker that 015's BRUKL.RunBRUKL runs as "brukl.exe /I <ini>"):
' no compliance calculation; writes <input>.pdf (input "<tpd>_brukl.inp" gives "<tpd>_brukl.pdf") listing the input's
' sections and values, or, when the input is missing or empty, <input>.err and <project folder>/brukl.log saying so.
Module Program

    Function Main(args As String()) As Integer
        Dim ini = ReadIni(args)
        If ini Is Nothing Then
            Console.Error.WriteLine("brukl: no ini given (/I <ini>) or the ini lacks its three lines")
            Return 1
        End If
        Dim inp = ini(1).Trim()
        Dim lines = ReadInput(inp)
        If lines Is Nothing Then
            Dim msg = "BRUKL input file " & inp & If(File.Exists(inp), " is empty", " not found")
            File.WriteAllText(Path.ChangeExtension(inp, ".err"), msg & Environment.NewLine)
            File.WriteAllText(Path.Combine(ini(2).Trim(), "brukl.log"), msg & Environment.NewLine)
            Return 1
        End If
        WritePdf(Path.ChangeExtension(inp, ".pdf"), {"BRUKL (plain stand-in: no compliance calculation)", "Input: " & inp, ""}.Concat(lines))
        Return 0
    End Function

End Module
