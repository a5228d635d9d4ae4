' Describes one HVAC system, with its area, type, heat source, fuel types, demand and energy
' figures per square metre, efficiency ratios and activity area, all held as text. WriteCheck
' converts the numeric text with CDbl and writes an HVAC-SYSTEM-DATA block labelled with the
' system's name. Clone copies every property into a target the caller supplies, and Serialise
' hands each one to an XmlWrapper. buildingType goes through Clone and Serialise only and never
' appears in the check-file block.
Imports TPDx2021


''' <summary>
''' Define a single HVAC System
''' </summary>
Public Class BRUKL_HVAC_SYSTEM_DATA
    Implements IXmlSerialise

    ''' <summary>
    ''' None of these properties has a default, so each holds Nothing until the caller sets it.
    ''' </summary>
    Public Property strName As String
    Public Property AREA As String
    Public Property TYPE As String
    Public Property HEAT_SOURCE As String
    Public Property FUEL_TYPE As String
    Public Property FUEL_TYPE_COOL As String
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
    ''' WriteCheck never writes this value, but Clone copies it and Serialise passes it through
    ''' SerialiseEnum.
    ''' </summary>
    Public Property buildingType As EPCAnalysis

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Fills an existing target instead of returning a new object, assigning all seventeen
    ''' properties.
    ''' </summary>
    Public Sub Clone(newBRUKL_HVAC_SYSTEM_DATA As BRUKL_HVAC_SYSTEM_DATA)
        newBRUKL_HVAC_SYSTEM_DATA.strName = strName
        newBRUKL_HVAC_SYSTEM_DATA.AREA = AREA
        newBRUKL_HVAC_SYSTEM_DATA.TYPE = TYPE
        newBRUKL_HVAC_SYSTEM_DATA.HEAT_SOURCE = HEAT_SOURCE
        newBRUKL_HVAC_SYSTEM_DATA.FUEL_TYPE = FUEL_TYPE
        newBRUKL_HVAC_SYSTEM_DATA.FUEL_TYPE_COOL = FUEL_TYPE_COOL
        newBRUKL_HVAC_SYSTEM_DATA.MJPerM2_HEAT_DEM = MJPerM2_HEAT_DEM
        newBRUKL_HVAC_SYSTEM_DATA.MJPerM2_COOL_DEM = MJPerM2_COOL_DEM
        newBRUKL_HVAC_SYSTEM_DATA.KWHPerM2_HEAT = KWHPerM2_HEAT
        newBRUKL_HVAC_SYSTEM_DATA.KWHPerM2_COOL = KWHPerM2_COOL
        newBRUKL_HVAC_SYSTEM_DATA.KWHPerM2_AUX = KWHPerM2_AUX
        newBRUKL_HVAC_SYSTEM_DATA.HEAT_SSEFF = HEAT_SSEFF
        newBRUKL_HVAC_SYSTEM_DATA.COOL_SSEER = COOL_SSEER
        newBRUKL_HVAC_SYSTEM_DATA.HEAT_GEN_SEFF = HEAT_GEN_SEFF
        newBRUKL_HVAC_SYSTEM_DATA.COOL_GEN_SEER = COOL_GEN_SEER
        newBRUKL_HVAC_SYSTEM_DATA.ACT_AREA = ACT_AREA
        newBRUKL_HVAC_SYSTEM_DATA.buildingType = buildingType
    End Sub

    Public Sub WriteCheck(oWrite As System.IO.StreamWriter)
        Dim strWrite As String
        ' The block label is the system name in quotes, so a system "AHU1" opens with "AHU1" =
        ' HVAC-SYSTEM-DATA.
        strWrite = "" + Chr(34) & strName & Chr(34) & " = HVAC-SYSTEM-DATA"
        oWrite.WriteLine(strWrite)
        ' CInt rounds the parsed area to a whole number using banker's rounding, so "12.5" gives
        ' 12, "13.5" gives 14, and "40.2" gives 40.
        strWrite = "AREA = " + CStr(CInt(CDbl(AREA)))
        oWrite.WriteLine(strWrite)
        strWrite = "TYPE = " + TYPE
        oWrite.WriteLine(strWrite)
        strWrite = "HEAT-SOURCE = " + HEAT_SOURCE
        oWrite.WriteLine(strWrite)
        strWrite = "FUEL-TYPE = " + FUEL_TYPE
        oWrite.WriteLine(strWrite)
        strWrite = "FUEL-TYPE-COOL = " + FUEL_TYPE_COOL
        oWrite.WriteLine(strWrite)
        ' Each figure is parsed with CDbl and formatted to two decimals, so "3.456" becomes 3.46.
        ' Parsing follows the current culture, and a value that does not parse throws, leaving the
        ' lines already written in the file.
        strWrite = "MJ/M2-HEAT-DEM = " + Format(CDbl(MJPerM2_HEAT_DEM), "0.00")
        oWrite.WriteLine(strWrite)
        strWrite = "MJ/M2-COOL-DEM = " + Format(CDbl(MJPerM2_COOL_DEM), "0.00")
        oWrite.WriteLine(strWrite)
        strWrite = "KWH/M2-HEAT = " + Format(CDbl(KWHPerM2_HEAT), "0.00")
        oWrite.WriteLine(strWrite)
        strWrite = "KWH/M2-COOL = " + Format(CDbl(KWHPerM2_COOL), "0.00")
        oWrite.WriteLine(strWrite)
        strWrite = "KWH/M2-AUX = " + Format(CDbl(KWHPerM2_AUX), "0.00")
        oWrite.WriteLine(strWrite)
        strWrite = "HEAT-SSEFF = " + Format(CDbl(HEAT_SSEFF), "0.00")
        oWrite.WriteLine(strWrite)
        ' These three ratios are optional: a line is written only when the text is not empty. VB
        ' string comparison treats Nothing as equal to "", so an unset value is also skipped.
        If COOL_SSEER <> "" Then
            strWrite = "COOL-SSEER = " + Format(CDbl(COOL_SSEER), "0.00")
            oWrite.WriteLine(strWrite)
        End If
        If HEAT_GEN_SEFF <> "" Then
            strWrite = "HEAT-GEN-SEFF = " + Format(CDbl(HEAT_GEN_SEFF), "0.00")
            oWrite.WriteLine(strWrite)
        End If
        If COOL_GEN_SEER <> "" Then
            strWrite = "COOL-GEN-SEER = " + Format(CDbl(COOL_GEN_SEER), "0.00")
            oWrite.WriteLine(strWrite)
        End If
        ' Unlike AREA, this value is written as stored, with no parsing or rounding.
        strWrite = "ACT-AREA = " + ACT_AREA
        oWrite.WriteLine(strWrite)
        strWrite = " .."
        oWrite.WriteLine(strWrite)
    End Sub

    ''' <summary>
    ''' Element names are the property names, not the hyphenated check-file keys. Optional ratios
    ''' are passed even when empty.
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
End Class
