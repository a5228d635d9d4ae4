' Holds project-level performance results grouped by end use and writes them either as a keyword =
' value block or through an XmlWrapper node. Domestic hot water, heating and cooling each carry
' four ratings (energy and CO2, for the end use and for its system) plus a CO2 percentage.
' Lighting and auxiliary carry only the two system ratings plus a percentage, and CHP has only a
' percentage. WriteComponent and Serialise walk the fields in the same order, so a field added to
' one belongs at the matching place in the other. The caller opens and closes the StreamWriter.
Imports EDSL.Controls
Imports TPDx

Public Class EPC_REC_PROJECT
    Implements IXmlSerialise

    Public Sub WriteComponent(oWrite As System.IO.StreamWriter)

        Dim oneline As String = ""
        ' This quoted name line opens the block and the " .." line at the end closes it; new
        ' keywords go between them.
        oneline = """EPC-REC-PROJECT"" = REC-PROJECT"
        oWrite.WriteLine(oneline)

        ' Each rating goes through STANDARDToString. Because every rating defaults to
        ' NotApplicable, an untouched instance writes that value's text for all of them.
        oneline = "PERF-DHW-ENERGY = " + STANDARDToString(Me.PERF_DHW_ENERGY)
        oWrite.WriteLine(oneline)

        oneline = "PERF-DHW-CO2 = " + STANDARDToString(Me.PERF_DHW_CO2)
        oWrite.WriteLine(oneline)

        oneline = "PERF-DHW-SYSTEM-ENERGY = " + STANDARDToString(Me.PERF_DHW_SYSTEM_ENERGY)
        oWrite.WriteLine(oneline)

        oneline = "PERF-DHW-SYSTEM-CO2 = " + STANDARDToString(Me.PERF_DHW_SYSTEM_CO2)
        oWrite.WriteLine(oneline)

        ' Percentages are formatted to two decimals with VB Format, which follows the current
        ' culture. For example, 12.3 becomes 12.30 and an unset 0 becomes 0.00, and some cultures
        ' use a comma as the decimal separator.
        oneline = "DHW-PERCENT-CO2 = " + Format(Me.DHW_PERCENT_CO2, "0.00")
        oWrite.WriteLine(oneline)

        oneline = "PERF-HEAT-ENERGY = " + STANDARDToString(Me.PERF_HEAT_ENERGY)
        oWrite.WriteLine(oneline)

        oneline = "PERF-HEAT-CO2 = " + STANDARDToString(Me.PERF_HEAT_CO2)
        oWrite.WriteLine(oneline)

        oneline = "PERF-HEAT-SYSTEM-ENERGY = " + STANDARDToString(Me.PERF_HEAT_SYSTEM_ENERGY)
        oWrite.WriteLine(oneline)

        oneline = "PERF-HEAT-SYSTEM-CO2 = " + STANDARDToString(Me.PERF_HEAT_SYSTEM_CO2)
        oWrite.WriteLine(oneline)

        oneline = "HEAT-PERCENT-CO2 = " + Format(Me.HEAT_PERCENT_CO2, "0.00")
        oWrite.WriteLine(oneline)

        oneline = "PERF-COOL-ENERGY = " + STANDARDToString(Me.PERF_COOL_ENERGY)
        oWrite.WriteLine(oneline)

        oneline = "PERF-COOL-CO2 = " + STANDARDToString(Me.PERF_COOL_CO2)
        oWrite.WriteLine(oneline)

        oneline = "PERF-COOL-SYSTEM-ENERGY = " + STANDARDToString(Me.PERF_COOL_SYSTEM_ENERGY)
        oWrite.WriteLine(oneline)

        oneline = "PERF-COOL-SYSTEM-CO2 = " + STANDARDToString(Me.PERF_COOL_SYSTEM_CO2)
        oWrite.WriteLine(oneline)

        oneline = "COOL-PERCENT-CO2 = " + Format(Me.COOL_PERCENT_CO2, "0.00")
        oWrite.WriteLine(oneline)

        ' Lighting has no end-use energy or CO2 rating lines, only the system-level pair followed
        ' by its percentage.
        oneline = "PERF-LIGHT-SYSTEM-ENERGY = " + STANDARDToString(Me.PERF_LIGHT_SYSTEM_ENERGY)
        oWrite.WriteLine(oneline)

        oneline = "PERF-LIGHT-SYSTEM-CO2 = " + STANDARDToString(Me.PERF_LIGHT_SYSTEM_CO2)
        oWrite.WriteLine(oneline)

        oneline = "LIGHT-PERCENT-CO2 = " + Format(Me.LIGHT_PERCENT_CO2, "0.00")
        oWrite.WriteLine(oneline)

        ' Auxiliary follows the same pattern as lighting: two system ratings, then a percentage.
        oneline = "PERF-AUX-SYSTEM-ENERGY = " + STANDARDToString(Me.PERF_AUX_SYSTEM_ENERGY)
        oWrite.WriteLine(oneline)

        oneline = "PERF-AUX-SYSTEM-CO2 = " + STANDARDToString(Me.PERF_AUX_SYSTEM_CO2)
        oWrite.WriteLine(oneline)

        oneline = "AUX-PERCENT-CO2 = " + Format(Me.AUX_PERCENT_CO2, "0.00")
        oWrite.WriteLine(oneline)

        ' CHP has a percentage only, with no ratings of its own.
        oneline = "CHP-PERCENT-CO2 = " + Format(Me.CHP_PERCENT_CO2, "0.00")
        oWrite.WriteLine(oneline)

        ' ENG-HERITAGE is converted by YESNOToString and defaults to NO.
        oneline = "ENG-HERITAGE = " + YESNOToString(Me.ENG_HERITAGE)
        oWrite.WriteLine(oneline)

        oneline = " .."
        oWrite.WriteLine(oneline)

    End Sub

    ''' <summary>
    ''' Ratings go through SerialiseEnum and the Double percentages through Serialise, in the same
    ''' order as WriteComponent.
    ''' </summary>
    Public Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.SerialiseEnum("PERF_DHW_ENERGY", PERF_DHW_ENERGY)
        node.SerialiseEnum("PERF_DHW_CO2", PERF_DHW_CO2)
        node.SerialiseEnum("PERF_DHW_SYSTEM_ENERGY", PERF_DHW_SYSTEM_ENERGY)
        node.SerialiseEnum("PERF_DHW_SYSTEM_CO2", PERF_DHW_SYSTEM_CO2)
        node.Serialise("DHW_PERCENT_CO2", DHW_PERCENT_CO2)
        node.SerialiseEnum("PERF_HEAT_ENERGY", PERF_HEAT_ENERGY)
        node.SerialiseEnum("PERF_HEAT_CO2", PERF_HEAT_CO2)
        node.SerialiseEnum("PERF_HEAT_SYSTEM_ENERGY", PERF_HEAT_SYSTEM_ENERGY)
        node.SerialiseEnum("PERF_HEAT_SYSTEM_CO2", PERF_HEAT_SYSTEM_CO2)
        node.Serialise("HEAT_PERCENT_CO2", HEAT_PERCENT_CO2)
        node.SerialiseEnum("PERF_COOL_ENERGY", PERF_COOL_ENERGY)
        node.SerialiseEnum("PERF_COOL_CO2", PERF_COOL_CO2)
        node.SerialiseEnum("PERF_COOL_SYSTEM_ENERGY", PERF_COOL_SYSTEM_ENERGY)
        node.SerialiseEnum("PERF_COOL_SYSTEM_CO2", PERF_COOL_SYSTEM_CO2)
        node.Serialise("COOL_PERCENT_CO2", COOL_PERCENT_CO2)
        node.SerialiseEnum("PERF_LIGHT_SYSTEM_ENERGY", PERF_LIGHT_SYSTEM_ENERGY)
        node.SerialiseEnum("PERF_LIGHT_SYSTEM_CO2", PERF_LIGHT_SYSTEM_CO2)
        node.Serialise("LIGHT_PERCENT_CO2", LIGHT_PERCENT_CO2)
        node.SerialiseEnum("PERF_AUX_SYSTEM_ENERGY", PERF_AUX_SYSTEM_ENERGY)
        node.SerialiseEnum("PERF_AUX_SYSTEM_CO2", PERF_AUX_SYSTEM_CO2)
        node.Serialise("AUX_PERCENT_CO2", AUX_PERCENT_CO2)
        node.Serialise("CHP_PERCENT_CO2", CHP_PERCENT_CO2)
        node.SerialiseEnum("ENG_HERITAGE", ENG_HERITAGE)

    End Sub

    ''' <summary>
    ''' Every rating property starts at NotApplicable rather than at the enum's zero value.
    ''' </summary>
    Public Property PERF_DHW_ENERGY As epcStandard = epcStandard.NotApplicable

    Public Property PERF_DHW_CO2 As epcStandard = epcStandard.NotApplicable

    Public Property PERF_DHW_SYSTEM_ENERGY As epcStandard = epcStandard.NotApplicable

    Public Property PERF_DHW_SYSTEM_CO2 As epcStandard = epcStandard.NotApplicable

    ''' <summary>
    ''' The percentage properties have no initializer, so they start at 0 and write as 0.00.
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

    Public Property PERF_LIGHT_SYSTEM_ENERGY As epcStandard = epcStandard.NotApplicable

    Public Property PERF_LIGHT_SYSTEM_CO2 As epcStandard = epcStandard.NotApplicable

    Public Property LIGHT_PERCENT_CO2 As Double

    Public Property PERF_AUX_SYSTEM_ENERGY As epcStandard = epcStandard.NotApplicable

    Public Property PERF_AUX_SYSTEM_CO2 As epcStandard = epcStandard.NotApplicable

    Public Property AUX_PERCENT_CO2 As Double

    Public Property CHP_PERCENT_CO2 As Double

    ''' <summary>
    ''' Defaults to NO, so the heritage line always has a value.
    ''' </summary>
    Public Property ENG_HERITAGE As epcYesNo = epcYesNo.NO

End Class
