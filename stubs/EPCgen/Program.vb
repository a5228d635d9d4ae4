' Plain stand-in for EPCgen.exe (the outside certificate generator that 015's EPC.RunEPCGen runs as
' "EPCgen.exe /I <ini> [eac=...]"): no rating calculation; from input "<tpd>_epc.inp" writes "<tpd>_epc[epc].pdf",
' "_epc[rec].pdf" and "_epc[srec].pdf" listing the input's sections and values, or, when the input is missing or empty,
' "<project folder>_EPC.err" and "<project folder>gen.log" saying so.
Module Program

    Function Main(args As String()) As Integer
        Dim ini = ReadIni(args)
        If ini Is Nothing Then
            Console.Error.WriteLine("EPCgen: no ini given (/I <ini>) or the ini lacks its three lines")
            Return 1
        End If
        Dim inp = ini(1).Trim()
        Dim project = ini(2).Trim()
        Dim lines = ReadInput(inp)
        If lines Is Nothing Then
            Dim msg = "EPC input file " & inp & If(File.Exists(inp), " is empty", " not found")
            File.WriteAllText(project & "_EPC.err", msg & Environment.NewLine)
            File.WriteAllText(project & "gen.log", msg & Environment.NewLine)
            Return 1
        End If
        Dim stem = Path.Combine(Path.GetDirectoryName(inp), Path.GetFileNameWithoutExtension(inp))
        For Each doc In {"epc", "rec", "srec"}
            WritePdf(stem & "[" & doc & "].pdf", {"EPC " & doc & " (plain stand-in: no rating calculation)", "Input: " & inp,
                     "Arguments: " & String.Join(" ", args), ""}.Concat(lines))
        Next
        Return 0
    End Function

End Module
