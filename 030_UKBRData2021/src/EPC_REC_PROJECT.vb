' Holds one record of ratings and percentages for the DHW, HEAT, COOL, LIGHT and AUX groups, plus
' a CHP percentage and a heritage yes/no flag. The record can leave in three ways: Clone copies it
' into another instance, WriteComponent writes it as keyword text lines to a stream, and Serialise
' hands it to an XmlWrapper. The three methods list the properties in the same order and share
' nothing but the properties, so a property added to the class must be added to all three by hand.
Imports TPDx2021

''' <summary>
''' A new instance starts with every rating at NotApplicable, every percentage at zero and the
''' heritage flag at NO, and all three outputs write these defaults unless the caller sets values
''' first.
''' </summary>
Public Class EPC_REC_PROJECT
    Implements IXmlSerialise
    ''' <summary>
    ''' DHW, HEAT and COOL each carry four ratings: energy and CO2, with and without the SYSTEM
    ''' qualifier.
    ''' </summary>
    Public Property PERF_DHW_ENERGY As epcStandard = epcStandard.NotApplicable
    Public Property PERF_DHW_CO2 As epcStandard = epcStandard.NotApplicable
    Public Property PERF_DHW_SYSTEM_ENERGY As epcStandard = epcStandard.NotApplicable
    Public Property PERF_DHW_SYSTEM_CO2 As epcStandard = epcStandard.NotApplicable
    ''' <summary>
    ''' Left unset, this stays at the Double default of 0 and is written as "0.00" by
    ''' WriteComponent.
    ''' </summary>
    Public Property DHW_PERCENT_CO2 As Double
    Public Property PERF_HEAT_ENERGY As epcStandard = epcStandard.NotApplicable
    Public Property PERF_HEAT_CO2 As epcStandard = epcStandard.NotApplicable
    Public Property PERF_HEAT_SYSTEM_ENERGY As epcStandard = epcStandard.NotApplicable
    Public Property PERF_HEAT_SYSTEM_CO2 As epcStandard = epcStandard.NotApplicable
    Public Property HEAT_PERCENT_CO2 As Double
    Public Property PERF_COOL_ENERGY As epcStandard = epcStandard.NotApplicable
    Public Property PERF_COOL_CO2 As epcStandard = epcStandard.NotApplicable
    Public Property PERF_COOL_SYSTEM_ENERGY As epcStandard = epcStandard.NotApplicable
    Public Property PERF_COOL_SYSTEM_CO2 As epcStandard = epcStandard.NotApplicable
    Public Property COOL_PERCENT_CO2 As Double
    ''' <summary>
    ''' LIGHT and AUX have only the SYSTEM pair of ratings and no unqualified ENERGY or CO2 rating.
    ''' </summary>
    Public Property PERF_LIGHT_SYSTEM_ENERGY As epcStandard = epcStandard.NotApplicable
    Public Property PERF_LIGHT_SYSTEM_CO2 As epcStandard = epcStandard.NotApplicable
    Public Property LIGHT_PERCENT_CO2 As Double
    Public Property PERF_AUX_SYSTEM_ENERGY As epcStandard = epcStandard.NotApplicable
    Public Property PERF_AUX_SYSTEM_CO2 As epcStandard = epcStandard.NotApplicable
    Public Property AUX_PERCENT_CO2 As Double
    ''' <summary>
    ''' CHP has a percentage but no ratings.
    ''' </summary>
    Public Property CHP_PERCENT_CO2 As Double
    Public Property ENG_HERITAGE As epcYesNo = epcYesNo.NO

    ''' <summary>
    ''' Copies into an instance the caller supplies instead of returning a new one, so the target
    ''' must not be Nothing or the first assignment throws NullReferenceException. Each of the 23
    ''' properties is assigned once, and a property left out here keeps the target's old value.
    ''' </summary>
    Public Sub Clone(newEPC_REC_PROJECT As EPC_REC_PROJECT)

        newEPC_REC_PROJECT.PERF_DHW_ENERGY = Me.PERF_DHW_ENERGY
        newEPC_REC_PROJECT.PERF_DHW_CO2 = Me.PERF_DHW_CO2
        newEPC_REC_PROJECT.PERF_DHW_SYSTEM_ENERGY = Me.PERF_DHW_SYSTEM_ENERGY
        newEPC_REC_PROJECT.PERF_DHW_SYSTEM_CO2 = Me.PERF_DHW_SYSTEM_CO2
        newEPC_REC_PROJECT.DHW_PERCENT_CO2 = Me.DHW_PERCENT_CO2
        newEPC_REC_PROJECT.PERF_HEAT_ENERGY = Me.PERF_HEAT_ENERGY
        newEPC_REC_PROJECT.PERF_HEAT_CO2 = Me.PERF_HEAT_CO2
        newEPC_REC_PROJECT.PERF_HEAT_SYSTEM_ENERGY = Me.PERF_HEAT_SYSTEM_ENERGY
        newEPC_REC_PROJECT.PERF_HEAT_SYSTEM_CO2 = Me.PERF_HEAT_SYSTEM_CO2
        newEPC_REC_PROJECT.HEAT_PERCENT_CO2 = Me.HEAT_PERCENT_CO2
        newEPC_REC_PROJECT.PERF_COOL_ENERGY = Me.PERF_COOL_ENERGY
        newEPC_REC_PROJECT.PERF_COOL_CO2 = Me.PERF_COOL_CO2
        newEPC_REC_PROJECT.PERF_COOL_SYSTEM_ENERGY = Me.PERF_COOL_SYSTEM_ENERGY
        newEPC_REC_PROJECT.PERF_COOL_SYSTEM_CO2 = Me.PERF_COOL_SYSTEM_CO2
        newEPC_REC_PROJECT.COOL_PERCENT_CO2 = Me.COOL_PERCENT_CO2
        newEPC_REC_PROJECT.PERF_LIGHT_SYSTEM_ENERGY = Me.PERF_LIGHT_SYSTEM_ENERGY
        newEPC_REC_PROJECT.PERF_LIGHT_SYSTEM_CO2 = Me.PERF_LIGHT_SYSTEM_CO2
        newEPC_REC_PROJECT.LIGHT_PERCENT_CO2 = Me.LIGHT_PERCENT_CO2
        newEPC_REC_PROJECT.PERF_AUX_SYSTEM_ENERGY = Me.PERF_AUX_SYSTEM_ENERGY
        newEPC_REC_PROJECT.PERF_AUX_SYSTEM_CO2 = Me.PERF_AUX_SYSTEM_CO2
        newEPC_REC_PROJECT.AUX_PERCENT_CO2 = Me.AUX_PERCENT_CO2
        newEPC_REC_PROJECT.CHP_PERCENT_CO2 = Me.CHP_PERCENT_CO2
        newEPC_REC_PROJECT.ENG_HERITAGE = Me.ENG_HERITAGE


    End Sub
    ''' <summary>
    ''' Writes one block: a header line, then one "KEY = value" line per property in declaration
    ''' order, then a closing line. Keywords are the property names with underscores replaced by
    ''' hyphens.
    ''' </summary>
    Public Sub WriteComponent(oWrite As System.IO.StreamWriter)
        Dim sLine As String = ""
        ' Doubled quotes inside a VB string literal become single literal quotes, so the header
        ' written is "EPC-REC-PROJECT" = REC-PROJECT with the quotes included.
        sLine = """EPC-REC-PROJECT"" = REC-PROJECT"
        oWrite.WriteLine(sLine)
        ' Ratings are written as text through Functions.STANDARDToString, not as the numeric value
        ' of the enum.
        sLine = "PERF-DHW-ENERGY = " & Functions.STANDARDToString(PERF_DHW_ENERGY)
        oWrite.WriteLine(sLine)
        sLine = "PERF-DHW-CO2 = " & Functions.STANDARDToString(PERF_DHW_CO2)
        oWrite.WriteLine(sLine)
        sLine = "PERF-DHW-SYSTEM-ENERGY = " & Functions.STANDARDToString(PERF_DHW_SYSTEM_ENERGY)
        oWrite.WriteLine(sLine)
        sLine = "PERF-DHW-SYSTEM-CO2 = " & Functions.STANDARDToString(PERF_DHW_SYSTEM_CO2)
        oWrite.WriteLine(sLine)
        ' Format with "0.00" always gives two decimals, so 7.5 is written as "7.50" and 0 as
        ' "0.00". The decimal separator follows the current culture.
        sLine = "DHW-PERCENT-CO2 = " & Format(DHW_PERCENT_CO2, "0.00")
        oWrite.WriteLine(sLine)
        sLine = "PERF-HEAT-ENERGY = " & Functions.STANDARDToString(PERF_HEAT_ENERGY)
        oWrite.WriteLine(sLine)
        sLine = "PERF-HEAT-CO2 = " & Functions.STANDARDToString(PERF_HEAT_CO2)
        oWrite.WriteLine(sLine)
        sLine = "PERF-HEAT-SYSTEM-ENERGY = " & Functions.STANDARDToString(PERF_HEAT_SYSTEM_ENERGY)
        oWrite.WriteLine(sLine)
        sLine = "PERF-HEAT-SYSTEM-CO2 = " & Functions.STANDARDToString(PERF_HEAT_SYSTEM_CO2)
        oWrite.WriteLine(sLine)
        sLine = "HEAT-PERCENT-CO2 = " & Format(HEAT_PERCENT_CO2, "0.00")
        oWrite.WriteLine(sLine)
        sLine = "PERF-COOL-ENERGY = " & Functions.STANDARDToString(PERF_COOL_ENERGY)
        oWrite.WriteLine(sLine)
        sLine = "PERF-COOL-CO2 = " & Functions.STANDARDToString(PERF_COOL_CO2)
        oWrite.WriteLine(sLine)
        sLine = "PERF-COOL-SYSTEM-ENERGY = " & Functions.STANDARDToString(PERF_COOL_SYSTEM_ENERGY)
        oWrite.WriteLine(sLine)
        sLine = "PERF-COOL-SYSTEM-CO2 = " & Functions.STANDARDToString(PERF_COOL_SYSTEM_CO2)
        oWrite.WriteLine(sLine)
        sLine = "COOL-PERCENT-CO2 = " & Format(COOL_PERCENT_CO2, "0.00")
        oWrite.WriteLine(sLine)
        sLine = "PERF-LIGHT-SYSTEM-ENERGY = " & Functions.STANDARDToString(PERF_LIGHT_SYSTEM_ENERGY)
        oWrite.WriteLine(sLine)
        sLine = "PERF-LIGHT-SYSTEM-CO2 = " & Functions.STANDARDToString(PERF_LIGHT_SYSTEM_CO2)
        oWrite.WriteLine(sLine)
        sLine = "LIGHT-PERCENT-CO2 = " & Format(LIGHT_PERCENT_CO2, "0.00")
        oWrite.WriteLine(sLine)
        sLine = "PERF-AUX-SYSTEM-ENERGY = " & Functions.STANDARDToString(PERF_AUX_SYSTEM_ENERGY)
        oWrite.WriteLine(sLine)
        sLine = "PERF-AUX-SYSTEM-CO2 = " & Functions.STANDARDToString(PERF_AUX_SYSTEM_CO2)
        oWrite.WriteLine(sLine)
        sLine = "AUX-PERCENT-CO2 = " & Format(AUX_PERCENT_CO2, "0.00")
        oWrite.WriteLine(sLine)
        sLine = "CHP-PERCENT-CO2 = " & Format(CHP_PERCENT_CO2, "0.00")
        oWrite.WriteLine(sLine)
        ' The heritage flag goes through Functions.YESNOToString instead of the rating converter,
        ' because it has its own enum type.
        sLine = "ENG-HERITAGE = " & Functions.YESNOToString(ENG_HERITAGE)
        oWrite.WriteLine(sLine)
        ' Closes the block opened by the header line; every call ends its output with this line.
        sLine = " .."
        oWrite.WriteLine(sLine)
    End Sub

    ''' <summary>
    ''' Each property's key comes from NameOf, so renaming a property also renames its key in the
    ''' XML. Enum properties go through SerialiseEnum and Doubles through Serialise. Unlike
    ''' WriteComponent, no header or closing line is written.
    ''' </summary>
    Public Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise

        node.SerialiseEnum(NameOf(PERF_DHW_ENERGY), PERF_DHW_ENERGY)
        node.SerialiseEnum(NameOf(PERF_DHW_CO2), PERF_DHW_CO2)
        node.SerialiseEnum(NameOf(PERF_DHW_SYSTEM_ENERGY), PERF_DHW_SYSTEM_ENERGY)
        node.SerialiseEnum(NameOf(PERF_DHW_SYSTEM_CO2), PERF_DHW_SYSTEM_CO2)
        ' The percentage is passed as a raw Double, with none of the two-decimal formatting used
        ' in the text output.
        node.Serialise(NameOf(DHW_PERCENT_CO2), DHW_PERCENT_CO2)
        node.SerialiseEnum(NameOf(PERF_HEAT_ENERGY), PERF_HEAT_ENERGY)
        node.SerialiseEnum(NameOf(PERF_HEAT_CO2), PERF_HEAT_CO2)
        node.SerialiseEnum(NameOf(PERF_HEAT_SYSTEM_ENERGY), PERF_HEAT_SYSTEM_ENERGY)
        node.SerialiseEnum(NameOf(PERF_HEAT_SYSTEM_CO2), PERF_HEAT_SYSTEM_CO2)
        node.Serialise(NameOf(HEAT_PERCENT_CO2), HEAT_PERCENT_CO2)
        node.SerialiseEnum(NameOf(PERF_COOL_ENERGY), PERF_COOL_ENERGY)
        node.SerialiseEnum(NameOf(PERF_COOL_CO2), PERF_COOL_CO2)
        node.SerialiseEnum(NameOf(PERF_COOL_SYSTEM_ENERGY), PERF_COOL_SYSTEM_ENERGY)
        node.SerialiseEnum(NameOf(PERF_COOL_SYSTEM_CO2), PERF_COOL_SYSTEM_CO2)
        node.Serialise(NameOf(COOL_PERCENT_CO2), COOL_PERCENT_CO2)
        node.SerialiseEnum(NameOf(PERF_LIGHT_SYSTEM_ENERGY), PERF_LIGHT_SYSTEM_ENERGY)
        node.SerialiseEnum(NameOf(PERF_LIGHT_SYSTEM_CO2), PERF_LIGHT_SYSTEM_CO2)
        node.Serialise(NameOf(LIGHT_PERCENT_CO2), LIGHT_PERCENT_CO2)
        node.SerialiseEnum(NameOf(PERF_AUX_SYSTEM_ENERGY), PERF_AUX_SYSTEM_ENERGY)
        node.SerialiseEnum(NameOf(PERF_AUX_SYSTEM_CO2), PERF_AUX_SYSTEM_CO2)
        node.Serialise(NameOf(AUX_PERCENT_CO2), AUX_PERCENT_CO2)
        ' CHP is written straight after AUX, as in WriteComponent, because it has no ratings of
        ' its own.
        node.Serialise(NameOf(CHP_PERCENT_CO2), CHP_PERCENT_CO2)
        ' The heritage flag is the last entry, matching its position in Clone and WriteComponent.
        node.SerialiseEnum(NameOf(ENG_HERITAGE), ENG_HERITAGE)

    End Sub
End Class
