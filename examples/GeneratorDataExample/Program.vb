' Example for the GeneratorData library: reads a building XML, computes the area-weighted U-values
' and the zones' lamp efficiencies, and writes the building back.
' Usage: GeneratorDataExample.exe in.xml [out.xml]   (out.xml defaults to in.xml)
Module Program

    Function Main(ByVal args() As String) As Integer
        If args.Length < 1 Then
            Console.WriteLine("Usage: GeneratorDataExample in.xml [out.xml]")
            Return 2
        End If

        Dim b As New Building
        b = b.readXML(args(0))
        If b.ErrorNumber <> 0 Then
            Console.WriteLine("Cannot read " & args(0) & ": " & b.ErrorMessage)
            Return 1
        End If

        b.CalcWeightedUValue()
        For Each w As WeightedUValueObj In b.WeightedUValueCollection
            Console.WriteLine("{0}: area {1:0.###} m2, weighted U {2:0.###}, worst {3:0.###} ({4})",
                              w.Type, w.TotalArea, w.WeightedUValue, w.MaxUValue, w.MaxSurfName)
            If w.Type = WeightedUValueObjType.AllElements Then
                b.DesTotExtArea = CSng(w.TotalArea)
                b.DesAvgUValue = CSng(w.WeightedUValue)
            End If
        Next

        For Each z As Zone In b.ZoneCollection
            z.LightingEfficiency = b.GetLampEfficiency(z.LampType, z.bLampTypeCom)
            Console.WriteLine("Zone {0}: {1}, lighting efficiency {2}", z.Name, b.LampTypeToText(z.LampType), z.LightingEfficiency)
        Next

        Dim outPath As String = If(args.Length > 1, args(1), args(0))
        b.writeXML(outPath)
        Console.WriteLine("Written " & outPath)
        Return 0
    End Function

End Module
