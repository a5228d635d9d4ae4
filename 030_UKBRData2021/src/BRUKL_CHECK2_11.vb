''' <summary>
''' Holds one HVAC system's check figures and passes them on in three ways. Clone copies them into
''' another instance, WriteCheck writes a text block of "KEY = value" lines, and Serialise writes
''' them through the XML wrapper. The block starts with the quoted name and ends with " ..". Each
''' method only reads the current property values, so the methods can be called in any order.
''' </summary>
Public Class BRUKL_CHECK2_11
    Implements TPDx2021.IXmlSerialise
    Public Property strName As String
    Public Property HEAT_GEN_SEFF As Single
    Public Property RADIANT_EFF As Single
    Public Property HEAT_REC_SEFF As Single
    Public Property COOL_GEN_EER As Single
    Public Property SFP_ACT As Single
    Public Property METERING As Single
    ''' <summary>
    ''' The guide strings default to "0". So a guide whose matching figure is positive but that was
    ''' never assigned prints as 0.
    ''' </summary>
    Public Property HVACGUIDE_HEAT As String = "0"
    Public Property HVACGUIDE_COOL As String = "0"
    Public Property HVACGUIDE_SFP As String = "0"
    Public Property HVACGUIDE_HEAT_REC As String = "0"

    Public Property HEAT_MIN_EFF As Single
    Public Property COOL_MIN_EFF As Single
    Public Property SFP_MIN As Single
    ''' <summary>
    ''' Fills an instance the caller supplies rather than returning a new one. Every property is
    ''' copied, so any new property needs a line here and in Serialise.
    ''' </summary>
    Public Sub Clone(ByVal newBRUKL_CHECK2_11 As BRUKL_CHECK2_11)
        newBRUKL_CHECK2_11.HEAT_GEN_SEFF = HEAT_GEN_SEFF
        newBRUKL_CHECK2_11.RADIANT_EFF = RADIANT_EFF
        newBRUKL_CHECK2_11.COOL_GEN_EER = COOL_GEN_EER
        newBRUKL_CHECK2_11.HEAT_REC_SEFF = HEAT_REC_SEFF
        newBRUKL_CHECK2_11.SFP_ACT = SFP_ACT
        newBRUKL_CHECK2_11.METERING = METERING
        newBRUKL_CHECK2_11.HVACGUIDE_HEAT = HVACGUIDE_HEAT
        newBRUKL_CHECK2_11.HVACGUIDE_COOL = HVACGUIDE_COOL
        newBRUKL_CHECK2_11.HVACGUIDE_SFP = HVACGUIDE_SFP
        newBRUKL_CHECK2_11.HVACGUIDE_HEAT_REC = HVACGUIDE_HEAT_REC
        newBRUKL_CHECK2_11.HEAT_MIN_EFF = HEAT_MIN_EFF
        newBRUKL_CHECK2_11.COOL_MIN_EFF = COOL_MIN_EFF
        newBRUKL_CHECK2_11.SFP_MIN = SFP_MIN


        newBRUKL_CHECK2_11.strName = strName

    End Sub
    ''' <summary>
    ''' Writes the lines in a fixed key order and leaves out the three MIN values. Figures of zero
    ''' or less print -6666 in place of a number, except HEAT-GEN-SEFF and METERING.
    ''' </summary>
    Public Sub WriteCheck(ByVal oWrite As System.IO.StreamWriter)
        Dim strWrite As String = "", strTmp As String = ""
        strWrite = Chr(34) & strName & Chr(34) & " = CHECK2-HVAC"
        oWrite.WriteLine(strWrite)
        ' No sentinel here, so a HEAT_GEN_SEFF of 0 prints as 0.00.
        strWrite = "HEAT-GEN-SEFF = " & Format(HEAT_GEN_SEFF, "0.00")
        oWrite.WriteLine(strWrite)
        If RADIANT_EFF > 0 Then
            strWrite = "RADIANT-EFF = " & Format(RADIANT_EFF, "0.00")
        Else
            strWrite = "RADIANT-EFF = " & "-6666"
        End If
        oWrite.WriteLine(strWrite)
        If COOL_GEN_EER > 0 Then
            ' COOL_GEN_EER is written under the key COOL-GEN-SEER.
            strWrite = "COOL-GEN-SEER = " & Format(COOL_GEN_EER, "0.00")
        Else
            strWrite = "COOL-GEN-SEER = " & "-6666"
        End If
        oWrite.WriteLine(strWrite)
        If SFP_ACT > 0 Then
            strWrite = "SFP-ACT = " & Format(SFP_ACT, "0.00")
        Else
            strWrite = "SFP-ACT = " & "-6666"
        End If
        oWrite.WriteLine(strWrite)
        If HEAT_REC_SEFF > 0 Then
            strWrite = "HEAT-REC-SEFF = " & Format(HEAT_REC_SEFF, "0.00")
        Else
            strWrite = "HEAT-REC-SEFF = " & "-6666"
        End If
        oWrite.WriteLine(strWrite)
        ' METERING is rounded, not formatted, so 0.5 prints as 0.5 and not 0.50.
        strWrite = "METERING = " & Math.Round(METERING, 2)
        oWrite.WriteLine(strWrite)
        ' Each guide line depends on its matching figure, not on the guide itself. For example,
        ' with HEAT_GEN_SEFF at 0 the line prints -1111 whatever HVACGUIDE_HEAT holds.
        If HEAT_GEN_SEFF > 0 Then
            strWrite = "HVACGUIDE-HEAT = " & HVACGUIDE_HEAT
        Else
            strWrite = "HVACGUIDE-HEAT = " & "-1111"
        End If
        oWrite.WriteLine(strWrite)
        If COOL_GEN_EER > 0 Then
            strWrite = "HVACGUIDE-COOL = " & HVACGUIDE_COOL
        Else
            strWrite = "HVACGUIDE-COOL = " & "-1111"
        End If
        oWrite.WriteLine(strWrite)
        If SFP_ACT > 0 Then
            strWrite = "HVACGUIDE-SFP = " & HVACGUIDE_SFP
        Else
            strWrite = "HVACGUIDE-SFP = " & "-1111"
        End If
        oWrite.WriteLine(strWrite)


        If HEAT_REC_SEFF > 0 Then
            strWrite = "HVACGUIDE-HEAT-REC = " & HVACGUIDE_HEAT_REC
        Else
            strWrite = "HVACGUIDE-HEAT-REC = " & "-1111"
        End If
        oWrite.WriteLine(strWrite)

        ' This terminator line closes the block.
        strWrite = " .."
        oWrite.WriteLine(strWrite)
    End Sub
    ''' <summary>
    ''' Writes all fourteen properties by name, including the minimums that WriteCheck leaves out.
    ''' </summary>
    Public Sub Serialise(node As TPDx2021.XmlWrapper) Implements TPDx2021.IXmlSerialise.Serialise
        node.Serialise("HEAT_GEN_SEFF", HEAT_GEN_SEFF)
        node.Serialise("RADIANT_EFF", RADIANT_EFF)
        node.Serialise("COOL_GEN_EER", COOL_GEN_EER)
        node.Serialise("HEAT_REC_SEFF", HEAT_REC_SEFF)
        node.Serialise("SFP_ACT", SFP_ACT)
        node.Serialise("METERING", METERING)
        node.Serialise("HVACGUIDE_HEAT", HVACGUIDE_HEAT)
        node.Serialise("HVACGUIDE_COOL", HVACGUIDE_COOL)
        node.Serialise("HVACGUIDE_SFP", HVACGUIDE_SFP)
        node.Serialise("HVACGUIDE_HEAT_REC", HVACGUIDE_HEAT_REC)
        node.Serialise("HEAT_MIN_EFF", HEAT_MIN_EFF)
        node.Serialise("COOL_MIN_EFF", COOL_MIN_EFF)
        node.Serialise("SFP_MIN", SFP_MIN)
        node.Serialise("strName", strName)

    End Sub
End Class
