' Holds a set of compliance result figures as strings and supports three operations on them:
' copying them into another instance, writing them as a "CHECK1" text block, and serialising them
' by name to an XML wrapper. Values stay as text and are converted with CDbl only when the text
' block is written, so non-numeric text fails there rather than when it is assigned. The
' regulation type passed to WriteCheck picks the key names for the regime-dependent figures.
Imports TPDx2021
Public Class BRUKL_CHECK1
  Implements IXmlSerialise

  ''' <summary>
  ''' Defaults are numeric text ("0.0", factors "1"), so WriteCheck can convert any value that was
  ''' never set.
  ''' </summary>
  Public Property KG_CO2_NOT_per_M2 As String = "0.0"
  Public Property BER As String = "0.0"
  Public Property TER As String = "0.0"
  Public Property strIF As String = "0.0"
  Public Property RB As String = "0.0"
  Public Property MODULAR_TER_FACTOR As String = "1"
  Public Property MODULAR_TPER_FACTOR As String = "1"
  Public Property KWH_PRIM_NOT_per_M2 As String = "0.0"
  Public Property BPER As String = "0.0"
  Public Property TPER As String = "0.0"

  ''' <summary>
  ''' Fills an existing target instead of returning a new object, so the caller must create the
  ''' target first; all ten properties are copied.
  ''' </summary>
  Public Sub Clone(ByVal newBRUKL_CHECK1 As BRUKL_CHECK1)
    newBRUKL_CHECK1.KG_CO2_NOT_per_M2 = Me.KG_CO2_NOT_per_M2
    newBRUKL_CHECK1.BER = BER
    newBRUKL_CHECK1.TER = TER
    newBRUKL_CHECK1.strIF = strIF
    newBRUKL_CHECK1.RB = RB
    newBRUKL_CHECK1.MODULAR_TER_FACTOR = MODULAR_TER_FACTOR
    newBRUKL_CHECK1.MODULAR_TPER_FACTOR = MODULAR_TPER_FACTOR
    newBRUKL_CHECK1.KWH_PRIM_NOT_per_M2 = KWH_PRIM_NOT_per_M2
    newBRUKL_CHECK1.BPER = BPER
    newBRUKL_CHECK1.TPER = TPER
  End Sub

  ''' <summary>
  ''' Each line is "KEY = value" with two decimals, so the factor default "1" is written as "1.00".
  ''' </summary>
  Public Sub WriteCheck(ByVal oWrite As IO.StreamWriter, ByVal regtyp As BuildingRegulationType)
    Dim strline As String = ""
    strline = """CHECK1"" = CHECK1"
    oWrite.WriteLine(strline)
    strline = "KG-CO2-NOT/M2 = " & Format(CDbl(KG_CO2_NOT_per_M2), "0.00")
    oWrite.WriteLine(strline)
    strline = "BER = " & Format(CDbl(BER), "0.00")
    oWrite.WriteLine(strline)
    strline = "TER = " & Format(CDbl(TER), "0.00")
    oWrite.WriteLine(strline)
    strline = "IF = " & Format(CDbl(strIF), "0.00")
    oWrite.WriteLine(strline)
    strline = "RB = " & Format(CDbl(RB), "0.00")
    oWrite.WriteLine(strline)
    strline = "MODULAR-TER-FACTOR = " & Format(CDbl(MODULAR_TER_FACTOR), "0.00")
    oWrite.WriteLine(strline)
    ' England and Wales write the factor as MODULAR-TPER-FACTOR, while Scotland writes the same
    ' value as MODULAR-TDER-FACTOR. Any other type writes no factor line.
    Select Case regtyp
      Case BuildingRegulationType.EnglandBuildingRegulationsPartL, BuildingRegulationType.WalesBuildingRegulationsPartL
        strline = "MODULAR-TPER-FACTOR = " & Format(CDbl(MODULAR_TPER_FACTOR), "0.00")
        oWrite.WriteLine(strline)
      Case BuildingRegulationType.ScottishBuildingRegulations
        strline = "MODULAR-TDER-FACTOR = " & Format(CDbl(MODULAR_TPER_FACTOR), "0.00")
        oWrite.WriteLine(strline)
    End Select
    strline = "KWH-PRIM-NOT/M2 = " & Format(CDbl(KWH_PRIM_NOT_per_M2), "0.00")
    oWrite.WriteLine(strline)
    ' BPER and TPER are relabelled BDER and TDER for Scotland, and any other type omits both
    ' lines.
    Select Case regtyp
      Case BuildingRegulationType.EnglandBuildingRegulationsPartL, BuildingRegulationType.WalesBuildingRegulationsPartL
        strline = "BPER = " & Format(CDbl(BPER), "0.00")
        oWrite.WriteLine(strline)
        strline = "TPER = " & Format(CDbl(TPER), "0.00")
        oWrite.WriteLine(strline)
      Case BuildingRegulationType.ScottishBuildingRegulations
        strline = "BDER = " & Format(CDbl(BPER), "0.00")
        oWrite.WriteLine(strline)
        strline = "TDER = " & Format(CDbl(TPER), "0.00")
        oWrite.WriteLine(strline)
    End Select
    ' Closes the CHECK1 block.
    strline = " .."
    oWrite.WriteLine(strline)
  End Sub

  ''' <summary>
  ''' Element names are the property names, written in a fixed order.
  ''' </summary>
  Public Sub Serialise(ByVal node As XmlWrapper) Implements IXmlSerialise.Serialise
    node.Serialise("KG_CO2_NOT_per_M2", KG_CO2_NOT_per_M2)
    node.Serialise("BER", BER)
    node.Serialise("TER", TER)
    node.Serialise("strIF", strIF)
    node.Serialise("RB", RB)
    node.Serialise("MODULAR_TER_FACTOR", MODULAR_TER_FACTOR)
    node.Serialise("MODULAR_TPER_FACTOR", MODULAR_TPER_FACTOR)
    node.Serialise("KWH_PRIM_NOT_per_M2", KWH_PRIM_NOT_per_M2)
    node.Serialise("BPER", BPER)
    node.Serialise("TPER", TPER)
  End Sub
End Class
