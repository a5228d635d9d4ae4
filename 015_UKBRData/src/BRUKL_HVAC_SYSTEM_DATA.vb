' Holds one HVAC system's results as text and emits them in two forms: WriteCheck prints a keyword
' = value block to a stream, and Serialise hands every field to an XmlWrapper. The numeric
' properties stay strings until WriteCheck parses them with CDbl, so bad text only surfaces when
' the block is written. Three efficiency values are optional and their lines are skipped when
' empty, while every other field is written unconditionally.
Imports Karvonite40
Imports TPDx

Public Class BRUKL_HVAC_SYSTEM_DATA
    Implements IXmlSerialise

    Public Property strName As String
    Public Property AREA As String
    Public Property TYPE As String
    Public Property HEAT_SOURCE As String
    Public Property FUEL_TYPE As String
    Public Property FUEL_TYPE_COOL As String
    ''' <summary>
    ''' Numeric values are kept as strings and only parsed by WriteCheck, so by the time it runs
    ''' they must hold a number in the current culture's format.
    ''' </summary>
    Public Property MJPerM2_HEAT_DEM As String
    Public Property MJPerM2_COOL_DEM As String
    Public Property KWHPerM2_HEAT As String
    Public Property KWHPerM2_COOL As String
    Public Property KWHPerM2_AUX As String
    Public Property HEAT_SSEFF As String
    Public Property COOL_SSEER As String
    Public Property HEAT_GEN_SEFF As String
    Public Property COOL_GEN_SEER As String
    Public Property ACT_AREA As String
    ''' <summary>
    ''' Only serialised; WriteCheck never prints it.
    ''' </summary>
    Public Property buildingType As epcAnalysis

    Public Sub WriteCheck(oWrite As System.IO.StreamWriter)
        Dim strWrite As String = ""

        strWrite = """" & strName & """ = HVAC-SYSTEM-DATA"
        oWrite.WriteLine(strWrite)
        ' CDbl followed by CInt rounds half to even, so an AREA of "12.5" prints as 12 and "13.5"
        ' as 14; an empty string makes CDbl throw.
        strWrite = "AREA = " & CInt(CDbl(AREA))
        oWrite.WriteLine(strWrite)
        strWrite = "TYPE = " & TYPE
        oWrite.WriteLine(strWrite)

        strWrite = "HEAT-SOURCE = " & HEAT_SOURCE
        oWrite.WriteLine(strWrite)

        strWrite = "FUEL-TYPE = " & FUEL_TYPE
        oWrite.WriteLine(strWrite)

        strWrite = "FUEL-TYPE-COOL = " & FUEL_TYPE_COOL
        oWrite.WriteLine(strWrite)

        ' Each demand and energy value is forced to two decimals, so "3.14159" becomes 3.14 and
        ' "2" becomes 2.00.
        strWrite = "MJ/M2-HEAT-DEM = " & Format(CDbl(MJPerM2_HEAT_DEM), "0.00")
        oWrite.WriteLine(strWrite)

        strWrite = "MJ/M2-COOL-DEM = " & Format(CDbl(MJPerM2_COOL_DEM), "0.00")
        oWrite.WriteLine(strWrite)

        strWrite = "KWH/M2-HEAT = " & Format(CDbl(KWHPerM2_HEAT), "0.00")
        oWrite.WriteLine(strWrite)

        strWrite = "KWH/M2-COOL = " & Format(CDbl(KWHPerM2_COOL), "0.00")
        oWrite.WriteLine(strWrite)

        strWrite = "KWH/M2-AUX = " & Format(CDbl(KWHPerM2_AUX), "0.00")
        oWrite.WriteLine(strWrite)

        strWrite = "HEAT-SSEFF = " & Format(CDbl(HEAT_SSEFF), "0.00")
        oWrite.WriteLine(strWrite)


        ' The line is left out when the string is empty, and VB string comparison treats Nothing
        ' as equal to "", so an unset property is skipped too.
        If COOL_SSEER <> "" Then
            strWrite = "COOL-SSEER = " & Format(CDbl(COOL_SSEER), "0.00")
            oWrite.WriteLine(strWrite)
        End If

        If HEAT_GEN_SEFF <> "" Then
            strWrite = "HEAT-GEN-SEFF = " & Format(CDbl(HEAT_GEN_SEFF), "0.00")
            oWrite.WriteLine(strWrite)
        End If

        If COOL_GEN_SEER <> "" Then
            strWrite = "COOL-GEN-SEER = " & Format(CDbl(COOL_GEN_SEER), "0.00")
            oWrite.WriteLine(strWrite)
        End If

        ' Written exactly as stored, with no parsing or rounding, unlike AREA.
        strWrite = "ACT-AREA = " & ACT_AREA
        oWrite.WriteLine(strWrite)

        ' Closes the block; every WriteCheck in this document ends its output with this line.
        strWrite = " .."
        oWrite.WriteLine(strWrite)
    End Sub

#Region "XML Serialisation"

    ''' <summary>
    ''' Element names match the property names, and every field is passed on even when it is empty.
    ''' </summary>
    Public Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.Serialise("strName", strName)

        node.Serialise("AREA", AREA)
        node.Serialise("TYPE", TYPE)
        node.Serialise("HEAT_SOURCE", HEAT_SOURCE)

        node.Serialise("FUEL_TYPE", FUEL_TYPE)
        node.Serialise("FUEL_TYPE_COOL", FUEL_TYPE_COOL)
        node.Serialise("MJPerM2_HEAT_DEM", MJPerM2_HEAT_DEM)
        node.Serialise("MJPerM2_COOL_DEM", MJPerM2_COOL_DEM)
        node.Serialise("KWHPerM2_HEAT", KWHPerM2_HEAT)
        node.Serialise("KWHPerM2_COOL", KWHPerM2_COOL)
        node.Serialise("KWHPerM2_AUX", KWHPerM2_AUX)
        node.Serialise("HEAT_SSEFF", HEAT_SSEFF)
        node.Serialise("COOL_SSEER", COOL_SSEER)
        node.Serialise("HEAT_GEN_SEFF", HEAT_GEN_SEFF)
        node.Serialise("COOL_GEN_SEER", COOL_GEN_SEER)
        node.Serialise("ACT_AREA", ACT_AREA)

        node.SerialiseEnum("buildingType", buildingType)


    End Sub

#End Region

End Class
